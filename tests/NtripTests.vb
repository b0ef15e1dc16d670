Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports NTRIP_MMce
Imports Xunit

''' <summary>
''' The NTRIP client against the caster (str2str: user "user", password "pass") and the receiver
''' stand-in linked as GPS1 in this folder, which must be running.
''' </summary>
Public Class NtripTests
    ''' <summary>
    ''' Tests build Form1 windows, or an NtripSkt.Skt with no window, fill their text boxes, press
    ''' buttons with PerformClick and check controls, files beside the program and private fields
    ''' reached by reflection. The constructor makes the test binaries' folder the working
    ''' directory, so relative paths such as the receiver's log resolve there. Peer answers on a
    ''' free loopback port when a test needs replies the shared caster does not give, and Until
    ''' waits on timers and threads while pumping messages.
    ''' </summary>
    Public Sub New()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
    End Sub

    ''' <summary>
    ''' A peer on this machine: answers its n-th connection with the n-th reply (closing after a
    ''' source table) and keeps all it receives.
    ''' </summary>
    Private Class Peer
        ''' <summary>
        ''' Port 0 lets the system pick a free port; Address reads the chosen one back, which works
        ''' because the constructor has already started the listener.
        ''' </summary>
        Private ReadOnly Listener As New TcpListener(IPAddress.Loopback, 0)
        ''' <summary>
        ''' Appended by the serving thread and read by tests that poll it with Until.
        ''' </summary>
        Public Received As String = ""

        Public Sub New(ByVal ParamArray Replies() As String)
            Listener.Start()
            Dim Serve As New Thread(
                Sub()
                    ' Each accepted connection takes the next reply; after the last one the thread
                    ' ends and no later connection is accepted.
                    For Each Reply As String In Replies
                        Using Client As TcpClient = Listener.AcceptTcpClient()
                            Dim Bytes() As Byte = Text.Encoding.ASCII.GetBytes(Reply)
                            Client.GetStream.Write(Bytes, 0, Bytes.Length)
                            Dim Buffer(4095) As Byte
                            Dim Count As Integer = 1
                            ' Count starts at 1 so the first Read runs. A reply holding
                            ' ENDSOURCETABLE skips the loop and its connection closes at once; any
                            ' other reply, such as "RAW 1", keeps reading until the client closes
                            ' and Read returns 0.
                            While Not Reply.Contains("ENDSOURCETABLE") And Count > 0
                                Count = Client.GetStream.Read(Buffer, 0, Buffer.Length)
                                Received &= Text.Encoding.ASCII.GetString(Buffer, 0, Count)
                            End While
                        End Using
                    Next
                End Sub)
            Serve.IsBackground = True
            Serve.Start()
        End Sub

        Public ReadOnly Property Address As String
            Get
                Return "127.0.0.1:" & CType(Listener.LocalEndpoint, IPEndPoint).Port
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Show comes first because loading the window fills the three boxes from GallaraCli.INI, as
    ''' the saving test shows, and would overwrite values set earlier.
    ''' </summary>
    Private Shared Function Client(ByVal Ip As String, ByVal Pwd As String) As Form1
        Dim Window As New Form1
        Window.Show()
        Window.TextBox1.Text = Ip
        Window.TextBox2.Text = "user"
        Window.TextBox3.Text = Pwd
        Return Window
    End Function

    ''' <summary>
    ''' Connect with no mount point chosen: the caster's table.
    ''' </summary>
    Private Shared Function WithTable(ByVal Ip As String) As Form1
        Dim Window As Form1 = Client(Ip, "pass")
        Window.Button2.PerformClick()
        Return Window
    End Function

    ''' <summary>
    ''' A private field of Form1.
    ''' </summary>
    Private Shared Function Field(ByVal Name As String) As Reflection.FieldInfo
        Return GetType(Form1).GetField(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
    End Function

    ''' <summary>
    ''' The caster's table, then what Output does for GPS1, without its dialogs, with the receiver on
    ''' the device file Device.
    ''' </summary>
    Private Shared Function OnGps1(ByVal Device As String) As Form1
        Dim Window As Form1 = WithTable("127.0.0.1")
        Form1.setPort("GPS1:", "9600")
        ' setPort is given "GPS1:"; the port name is then replaced by Device, so the same setup
        ' can point at a receiver that never answers.
        Window.m_Port.PortName = Device
        Window.m_Port.Open()
        ' CommStatus is private, so it is set by reflection once the port is open.
        Field("CommStatus").SetValue(Window, True)
        Return Window
    End Function

    ''' <summary>
    ''' A file beside the program, where it keeps GallaraCli.INI and tamod.txt.
    ''' </summary>
    Private Shared Function Beside(ByVal Name As String) As String
        Return Path.Combine(Path.GetDirectoryName(GetType(Form1).Assembly.Location), Name)
    End Function

    <Fact>
    Public Sub ConnectionFieldsAreSavedOnCloseAndReadOnStart()
        ' Closing saves the fields; the INI holds address, user and password, one per line in that
        ' order.
        Client("127.0.0.9:2999", "saved pwd").Close()
        Assert.Equal({"127.0.0.9:2999", "user", "saved pwd"}, File.ReadAllLines(Beside("GallaraCli.INI")))
        Dim Window As New Form1
        Window.Show()
        Assert.Equal({"127.0.0.9:2999", "user", "saved pwd"}, {Window.TextBox1.Text, Window.TextBox2.Text, Window.TextBox3.Text})
        Window.Dispose()
    End Sub

    <Fact>
    Public Sub TableFromTheCasterFillsTheListsInfoAndVrs()
        Dim Window As Form1 = WithTable("127.0.0.1")
        ' A table without NET records leaves the network list disabled on "No NET", while the
        ' stream list shows the STR record's third field, "Gallara".
        Assert.Equal("No NET", Window.ComboBox1.Text)
        Assert.False(Window.ComboBox1.Enabled)
        Assert.Equal("Gallara", Window.ComboBox2.Text)
        Assert.True(Window.CheckBox1.Checked)
        Assert.Contains("STR;GALLARA;Gallara;RTCM 3", File.ReadAllText(Beside("tamod.txt")))
        Window.Button3.PerformClick()
        Dim Shown As Info = Application.OpenForms.OfType(Of Info).Last
        Assert.Equal({"GALLARA", "Gallara", "1", "9600"}, {Shown.Label19.Text, Shown.Label20.Text, Shown.Label29.Text, Shown.Label35.Text})
        Shown.Close()
        Window.Dispose()
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim Conn As New NtripSkt.Skt
        Conn.SetParam("user", "wrong", "127.0.0.1", False)
        Conn.SetFlux("", "GALLARA")
        Assert.False(Conn.StartNtrip())
        Assert.False(Conn.ConnectionAvailable())
    End Sub

    <Fact>
    Public Sub StreamForwardsCorrectionsToTheReceiverAndSendsItsPosition()
        Dim Log As String = Path.Combine(Environment.CurrentDirectory, "gps-receiver.log")
        File.Delete(Log)
        Dim Window As Form1 = OnGps1("GPS1:")
        Window.Button2.PerformClick()
        Assert.Equal("Close", Window.Button2.Text)
        ' Until gives up after 15 s and returns False, failing the assertion instead of waiting
        ' on.
        Assert.True(Until(Function() Window.Label6.Text.StartsWith("bytes send: ")))
        Dim Gga As String = Field("GGA").GetValue(Window)
        ' Expected: time as six digits and .00, 4807.0380 N, 01131.0000 E, then a two-digit hex
        ' checksum and CRLF.
        Assert.Matches("^\$GPGGA,\d{6}\.00,4807\.0380,N,01131\.0000,E,.*\*[0-9A-F]{2}\r\n$", Gga)
        Window.Button2.PerformClick()
        Assert.Equal("Connect", Window.Button2.Text)
        Assert.False(Window.Timer1.Enabled)
        Window.m_Port.Close()
        Dim Received As String = File.ReadAllText(Log)
        Assert.Contains("$PASHQ,GGA", Received)
        Assert.Contains("BASE ", Received)
        Window.Dispose()
    End Sub

    <Fact>
    Public Sub ReceiverThatNeverAnswersLeavesTheStreamRunning()
        Dim Window As Form1 = OnGps1("/dev/null")
        ' Ends an endless wait for the position, so that the test fails rather than hangs.
        Using Late As New Threading.Timer(Sub(State) Field("GGA").SetValue(Window, "late"), Nothing, 30000, Timeout.Infinite)
            ' The 20 s bound lies below the timer's 30 s, so a click that only returns because the
            ' timer supplied a position still fails.
            Dim Started As Date = Date.Now
            Window.Button2.PerformClick()
            Assert.InRange((Date.Now - Started).TotalSeconds, 0, 20)
        End Using
        Assert.True(Until(Function() Window.Label6.Text.StartsWith("bytes send: ")))
        Window.Button2.PerformClick()
        Window.m_Port.Close()
        Window.Dispose()
    End Sub

    <Fact>
    Public Sub TableWithNetRecordsFillsNetworkAndLeavesVrsOff()
        Dim Caster As New Peer("SOURCETABLE 200 OK" & vbCrLf & "NET;NetA;x" & vbCrLf & "NET;NetB;y" & vbCrLf &
                               "STR;MPA;Stream A;RTCM 3;;2;GPS;NetA;FRA;0;0;0;0" & vbCrLf & "ENDSOURCETABLE" & vbCrLf)
        Dim Window As Form1 = WithTable(Caster.Address)
        ' Items follow the order of the NET records; with them present the network list is enabled
        ' and VRS stays off.
        Assert.Equal({"NetA", "NetB"}, Window.ComboBox1.Items.Cast(Of String))
        Assert.True(Window.ComboBox1.Enabled)
        Assert.Equal("Stream A", Window.ComboBox2.Text)
        Assert.False(Window.CheckBox1.Checked)
        Window.Dispose()
    End Sub

    <Fact>
    Public Sub TypedPositionReadsBackAtTheIndicesGetGgaUses()
        Dim Position As New Form5
        Position.TextBox1.Text = "4510.5000"
        Position.ComboBox1.SelectedIndex = 1
        Position.TextBox2.Text = "07330.2500"
        Position.ComboBox2.SelectedIndex = 1
        Dim Sentence As String = Position.GgA
        Dim Data() As String = Sentence.Split(","c)
        ' GGA fields 2 to 5 are latitude, its hemisphere, longitude and its hemisphere; field 1,
        ' the time, is not checked.
        Assert.Equal({"$GPGGA", "4510.5000", "S", "07330.2500", "W"}, {Data(0), Data(2), Data(3), Data(4), Data(5)})
        Dim Sum As Integer = 0
        ' The checksum is the XOR of every character between $ and *, written as two uppercase hex
        ' digits.
        For Each C As Char In Sentence.Substring(1, Sentence.IndexOf("*") - 1)
            Sum = Sum Xor AscW(C)
        Next
        Assert.EndsWith("*" & Sum.ToString("X2"), Sentence)
    End Sub

    <Fact>
    Public Sub DirectIpConnectsWithoutLoginAndSendDataReachesThePeer()
        ' "RAW 1" and the line feed make six bytes, the count the loop below waits for.
        Dim Peer As New Peer("RAW 1" & vbLf)
        Dim Conn As New NtripSkt.Skt
        Conn.SetParam("", "", Peer.Address, True)
        Conn.SetFlux("", "")
        Assert.True(Conn.StartNtrip())
        Dim Corr As New List(Of Byte)
        ' RecCorr can give Nothing before data arrives, so parts are gathered until six bytes are
        ' in; a shortfall shows in the comparison below.
        Until(Function()
                  Dim Part() As Byte = Conn.RecCorr()
                  If Part IsNot Nothing Then Corr.AddRange(Part)
                  Return Corr.Count >= 6
              End Function)
        Assert.Equal("RAW 1" & vbLf, Text.Encoding.ASCII.GetString(Corr.ToArray))
        Conn.SendData("$PASHS,CMD")
        Assert.True(Until(Function() Peer.Received <> ""))
        Assert.Equal("$PASHS,CMD", Peer.Received)
        Conn.CloseConn()
    End Sub
End Class
