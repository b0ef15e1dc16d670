Imports System.Net.Sockets

Namespace NtripSkt
    ''' <summary>
    ''' NTRIP 1.0 client over TCP: the caster's source table, a mount point's stream, or with
    ''' Direct IP a plain TCP stream.
    ''' </summary>
    Public Class Skt
        Private User, Pwd, Host As String
        Private PortNo As Integer
        Private Direct As Boolean
        Private Stream As String
        Private Client As TcpClient
        ''' <summary>
        ''' Stream bytes that came with the caster's answer, handed out by the next RecCorr.
        ''' </summary>
        Private Pending() As Byte

        ''' <summary>
        ''' Ip is "host" or "host:port"; without a port the caster's 2101.
        ''' </summary>
        Public Sub SetParam(ByVal U As String, ByVal P As String, ByVal Ip As String, ByVal D As Boolean)
            User = U
            Pwd = P
            Dim Parts() As String = Ip.Split(":"c)
            Host = Parts(0)
            PortNo = If(Parts.Length > 1, CInt(Parts(1)), 2101)
            Direct = D
        End Sub

        Public Sub SetFlux(ByVal Network As String, ByVal Strm As String)
            Stream = Strm
        End Sub

        ''' <summary>
        ''' Connects, with reads waiting 10 s at most, and sends Request; False when the caster cannot
        ''' be reached.
        ''' </summary>
        Private Function Connect(ByVal Request As String) As Boolean
            CloseConn()
            Try
                Client = New TcpClient(Host, PortNo)
                Client.ReceiveTimeout = 10000
            Catch ex As Exception
                Return False
            End Try
            If Request <> "" Then SendData(Request & "User-Agent: NTRIP GALLARA-Client/1.0" & vbCrLf & vbCrLf)
            Return True
        End Function

        ''' <summary>
        ''' Asks for the source table: True when the caster answers within 10 s.
        ''' </summary>
        Public Function OpenConnection() As Boolean
            Return Connect("GET / HTTP/1.0" & vbCrLf) AndAlso Client.Client.Poll(10000000, SelectMode.SelectRead)
        End Function

        ''' <summary>
        ''' The caster's answer up to ENDSOURCETABLE; the connection is closed after it.
        ''' </summary>
        Public Function GetTable() As String
            Dim Table As New System.Text.StringBuilder
            Dim Buffer(4095) As Byte
            Do
                Dim Count As Integer = Client.GetStream.Read(Buffer, 0, Buffer.Length)
                If Count = 0 Then Exit Do
                Table.Append(System.Text.Encoding.ASCII.GetString(Buffer, 0, Count))
            Loop Until Table.ToString.Contains("ENDSOURCETABLE")
            CloseConn()
            Return Table.ToString
        End Function

        ''' <summary>
        ''' Logs in to the mount point: True on "ICY 200 OK". With Direct IP, only connects.
        ''' </summary>
        Public Function StartNtrip() As Boolean
            If Direct Then Return Connect("")
            If Not Connect("GET /" & Stream & " HTTP/1.0" & vbCrLf & "Authorization: Basic " &
                           Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(User & ":" & Pwd)) & vbCrLf) Then Return False
            Dim Answer As New List(Of Byte)
            Dim Buffer(4095) As Byte
            Try
                Do
                    Dim Count As Integer = Client.GetStream.Read(Buffer, 0, Buffer.Length)
                    If Count = 0 Then Exit Do
                    Answer.AddRange(Buffer.Take(Count))
                    Dim Text As String = System.Text.Encoding.ASCII.GetString(Answer.ToArray)
                    Dim EndOfLine As Integer = Text.IndexOf(vbCrLf)
                    If EndOfLine >= 0 Then
                        If Not Text.StartsWith("ICY 200 OK") Then Exit Do
                        Pending = Answer.Skip(EndOfLine + 2).ToArray
                        Return True
                    End If
                Loop
            Catch ex As System.IO.IOException
            End Try
            CloseConn()
            Return False
        End Function

        Public Function ConnectionAvailable() As Boolean
            Return Client IsNot Nothing AndAlso Client.Connected
        End Function

        ''' <summary>
        ''' The bytes that arrived since the last call, Nothing when none; never waits. A connection
        ''' closed by the other end throws.
        ''' </summary>
        Public Function RecCorr() As Byte()
            Dim Received As New List(Of Byte)
            If Pending IsNot Nothing Then Received.AddRange(Pending)
            Pending = Nothing
            Dim Sock As Socket = Client.Client
            If Sock.Poll(0, SelectMode.SelectRead) Then
                If Sock.Available = 0 Then
                    CloseConn()
                    Throw New System.IO.IOException("Connection closed")
                End If
                Dim Buffer(Sock.Available - 1) As Byte
                Received.AddRange(Buffer.Take(Sock.Receive(Buffer)))
            End If
            Return If(Received.Count = 0, Nothing, Received.ToArray)
        End Function

        ''' <summary>
        ''' Sends the text over the open connection; without one, nothing is sent.
        ''' </summary>
        Public Sub SendData(ByVal Data As String)
            If Not ConnectionAvailable() Then Return
            Dim Bytes() As Byte = System.Text.Encoding.ASCII.GetBytes(Data)
            Client.GetStream.Write(Bytes, 0, Bytes.Length)
        End Sub

        Public Sub CloseConn()
            If Client IsNot Nothing Then Client.Close()
            Client = Nothing
        End Sub
    End Class
End Namespace
