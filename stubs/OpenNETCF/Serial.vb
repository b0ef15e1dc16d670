' Stand-in for the Windows CE serial library (OpenNETCF.IO.Serial), for Linux: a port reads and
' writes its device file and sets its line with stty, since Mono's SerialPort cannot open a
' pseudo-terminal. A CE name ends in ':' ("COM1:", "GPS1:") and names the device file of that name
' in the working folder; any other name is the device file itself ("/dev/ttyUSB0").
Imports System.IO
Imports System.Threading

Namespace OpenNETCF.IO.Serial
    Public Enum BaudRates
        CBR_1200 = 1200
        CBR_2400 = 2400
        CBR_4800 = 4800
        CBR_9600 = 9600
        CBR_19200 = 19200
        CBR_38400 = 38400
        CBR_57600 = 57600
        CBR_115200 = 115200
    End Enum

    Public Enum Parity
        NONE
    End Enum

    Public Enum StopBits
        One
    End Enum

    Public Class BasicPortSettings
        Public BaudRate As BaudRates = BaudRates.CBR_9600
        Public ByteSize As Byte = 8
        Public Parity As Parity = Parity.NONE
        Public StopBits As StopBits = StopBits.One
    End Class

    Public Class DetailedPortSettings
        Public ReplaceErrorChar As Boolean
    End Class

    Public Class Port
        Public PortName As String
        Public ReadOnly Settings As New BasicPortSettings
        Public ReadOnly DetailedSettings As New DetailedPortSettings
        Public InputLen, SThreshold, RThreshold As Integer
        Public Event DataReceived()
        Public Event TxDone()
        Public Event RxOverrun()
        Public Event OnError(ByVal Description As String)

        Private Reader, Writer As FileStream
        Private ReadOnly Received As New List(Of Byte)

        Public Sub New(ByVal PortName As String)
            Me.PortName = PortName
        End Sub

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return Writer IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Opens the device file and sets its line: baud rate, 8N1, raw. Reads return after a
        ''' tenth of a second without data, so the reader thread sees Close.
        ''' </summary>
        Public Function Open() As Boolean
            Dim FileName As String = If(PortName.EndsWith(":"), PortName.TrimEnd(":"c), PortName)
            Writer = New FileStream(FileName, FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            Reader = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            Process.Start("stty", "-F """ & FileName & """ " & CInt(Settings.BaudRate) & " cs" & Settings.ByteSize & " -parenb -cstopb raw -echo min 0 time 1").WaitForExit()
            Dim Context As SynchronizationContext = If(SynchronizationContext.Current, New SynchronizationContext)
            Dim Input As FileStream = Reader
            Dim ReadThread As New Thread(
                Sub()
                    Dim Buffer(4095) As Byte
                    Try
                        While Input Is Reader
                            Dim Count As Integer = Input.Read(Buffer, 0, Buffer.Length)
                            If Count > 0 Then
                                SyncLock Received
                                    Received.AddRange(Buffer.Take(Count))
                                End SyncLock
                                Context.Post(Sub(State) RaiseEvent DataReceived(), Nothing)
                            End If
                        End While
                    Catch ex As Exception When Input Is Reader
                        Context.Post(Sub(State) RaiseEvent OnError(ex.Message), Nothing)
                    Catch ex As Exception
                    End Try
                End Sub)
            ReadThread.IsBackground = True
            ReadThread.Start()
            Return True
        End Function

        Public Function Close() As Boolean
            If Writer Is Nothing Then Return False
            Writer.Close()
            Reader.Close()
            Writer = Nothing
            Reader = Nothing
            Return True
        End Function

        ''' <summary>
        ''' Writes the bytes, then raises TxDone.
        ''' </summary>
        Public WriteOnly Property Output As Byte()
            Set(ByVal Value As Byte())
                Writer.Write(Value, 0, Value.Length)
                Writer.Flush()
                RaiseEvent TxDone()
            End Set
        End Property

        Public ReadOnly Property InBufferCount As Integer
            Get
                SyncLock Received
                    Return Received.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' What has been received since the last call, an empty array when nothing.
        ''' </summary>
        Public ReadOnly Property Input As Byte()
            Get
                SyncLock Received
                    Input = Received.ToArray
                    Received.Clear()
                End SyncLock
            End Get
        End Property
    End Class
End Namespace
