#Region " Imports "
Imports System.Text
Imports Microsoft.VisualBasic.ControlChars
Imports NTRIP_MMce.NtripSkt
Imports System.IO
Imports System.Threading
Imports OpenNETCF.IO.Serial
Imports System.Reflection
#End Region

Public Class Form1

	Friend WithEvents m_Port As OpenNETCF.IO.Serial.Port = New OpenNETCF.IO.Serial.Port("COM1")

    Private Reseau(10), Stram(50) As String
    Dim CommStatus As Boolean = False

    ''' <summary>
    ''' Shared so that the Shared setPort can fill them before Ocomm reads them.
    ''' </summary>
    Private Shared Port As String
    Private Shared Bauds As Int32
    Private ThON As Boolean = False
    Private Lpp As Boolean = True
    Private TxEnd As Boolean = False

	Private Conn As Skt = New Skt()  'NTRIP_MMce.NtripSkt.Skt

    Private GGA As String = ""

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

    'Proc. Principale
    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub

#Region "Base connection"

    'Initialisation du form
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'lecture du fichier INI
		Dim lpath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        ' LastIndexOf never returns Length, so a backslash is always appended.
        If (lpath.LastIndexOf("\") <> lpath.Length) Then lpath = lpath & "\"
        Dim nomfic As String = lpath & "GallaraCli.INI"
        If File.Exists(nomfic) Then
            Dim MonFichier As StreamReader = New StreamReader(nomfic)
            TextBox1.Text = MonFichier.ReadLine
            TextBox2.Text = MonFichier.ReadLine
            TextBox3.Text = MonFichier.ReadLine
            MonFichier.Close()
        End If
        Timer1.Enabled = False

    End Sub
	
	'connexion
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		Dim cpt As Integer = 0
		Dim cpt1 As Integer = 0
		Dim Last As Integer


		' The button caption is the connection state. "Close" means a stream is running.
		If Button2.Text = "Close" Then

            Timer1.Enabled = False

			Conn.CloseConn()
			Button2.Text = "Connect"
			Exit Sub
		End If

	    'Prendre les infos                         *************************************
		If Not CheckBox2.Checked Then
			If (TextBox2.Text = "" Or TextBox3.Text = "" Or TextBox1.Text = "") Then
				MsgBox("Unable to create socket", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
				Exit Sub
			End If
		Else 'Direct IP checked
			' Direct IP skips the field check and the table, and starts the stream at once.
			Conn.SetParam(TextBox2.Text, TextBox3.Text, TextBox1.Text, CheckBox2.Checked)
			Conn.SetFlux(ComboBox1.Text, ComboBox2.Text)
			If Conn.StartNtrip() Then
                '                Ok connected
				Button2.Text = "Close"
				ProgressBar1.Maximum = 1000 '
				ProgressBar1.Minimum = 0 '
				If CheckBox1.Checked Then GetGGA()
                Timer1.Interval = 200
				Timer1.Enabled = True
            Else
                MsgBox("Unable to connect...", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
            End If
			Exit Sub                    'Exit Button2 En cours connexion
		End If 'Fin prendre les infos         **************************************

		Conn.SetParam(TextBox2.Text, TextBox3.Text, TextBox1.Text, CheckBox2.Checked)
		Conn.SetFlux(ComboBox1.Text, ComboBox2.Text)

        '	Ouverture connexion avec Caster
		If ComboBox2.Text = "" Or ComboBox1.Text = "" Then	'Si 1ère ouverture = On affiche la table
			If Conn.OpenConnection() Then		'on ouvre une connexion et si ok	
				Dim Comps, ComData() As String

                'On reçoit la table on la met en forme
				Comps = Conn.GetTable
				Comps = Comps.Replace(LF, "!")
				Comps = Comps.Replace(CR, "")
				' Records are split on LF, and CR is removed. A '!' inside the table text would
				' also split a record.
				ComData = Comps.Split(Convert.ToChar("!"))	                'Tableau 1 record par ligne
				Last = UBound(ComData)	            'Taille du tableau
				Dim i As Integer

				For i = 0 To Last                                           'On boucle sur tous les records
					Dim dt() As String = ComData(i).Split(Convert.ToChar(";"))  '2ème découpage 1 champ par case
					Select Case dt(0)	'On découpe le record et 
						Case "NET"
							If dt.Length > 1 Then
								'on affiche dans la Combo réseau
								ComboBox1.Items.Add(dt(1))
								ComboBox1.Refresh()
								'On remplit un tableau (qui permet de retrouver le record ensuite
								If cpt > Reseau.GetUpperBound(0) Then ReDim Preserve Reseau(cpt * 2)
								Reseau(cpt) = ComData(i) : cpt += 1
							End If
						Case "STR"
							If dt.Length > 2 Then
								ComboBox2.Items.Add(dt(2))	'On affiche dans la combo stream
								ComboBox2.Refresh()
								If cpt1 > Stram.GetUpperBound(0) Then ReDim Preserve Stram(cpt1 * 2)
								Stram(cpt1) = ComData(i) : cpt1 += 1
							End If
						Case Else
					End Select
				Next

				' on sauve la table pour consultation ultérieure 
				Dim lpath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
				If (lpath.LastIndexOf("\") <> lpath.Length) Then lpath = lpath & "\"
				Dim nomfic As String = lpath & "tamod.txt"
				Dim MonFichier As StreamWriter = New StreamWriter(nomfic)
				MonFichier.Write(Comps)
				MonFichier.Close()

				If ComboBox1.Items.Count <> 0 Then
					ComboBox1.SelectedIndex = 0
				Else
					ComboBox1.Items.Add("No NET")
					ComboBox1.Refresh()
					ComboBox1.SelectedIndex = 0
					ComboBox1.Refresh()
					ComboBox1.Enabled = False
				End If

				If ComboBox2.Items.Count <> 0 Then ComboBox2.SelectedIndex = 0
				ComboBox1.Refresh()
				ComboBox2.Refresh()
					
			End If

		Else

            '        choix du stream (dans la combo)                         *************************************
			Dim idx As Integer = ComboBox2.SelectedIndex
			Dim Data() As String = Stram(idx).Split(Convert.ToChar(";"))	'on retrouve le record
			Dim strmC As String = Data(1)			'on met le champ que l'on veut dans strC



            '        connexion                                                   *************************************
			Conn.SetFlux(ComboBox1.Text, strmC)
			If Not Conn.StartNtrip() Then
				MsgBox("Unable to open connection !...", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
				Exit Sub
			Else
				If CommStatus = False Then                              '########################  demander si on ouvre  le port com
					Dim i As MsgBoxResult = MsgBox("Com output close" & vbCrLf & _
					  "Open ?", MsgBoxStyle.YesNo, "Alert")
					If i = MsgBoxResult.Yes Then
						Ocomm()
					End If
				End If
			End If

			Button2.Text = "Close"
			ProgressBar1.Maximum = 1000 '
			ProgressBar1.Minimum = 0 '
			If CheckBox1.Checked Then GetGGA()
            
            Timer1.Interval = 200
			Timer1.Enabled = True
			Button2.Text = "Close"

		End If
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        '                                           si on est deja ouvert pour changer
        If CommStatus = True Then
            m_Port.Close()
            ' The port must report closed before Ocomm reopens it.
            While m_Port.IsOpen
                Application.DoEvents()
            End While
        End If
        Ocomm()

    End Sub

    Public Shared Function setPort(ByVal X As String, ByVal Y As String) As Boolean
        Port = X
        ' Throws on a non-numeric rate. Returns the default False.
        Bauds = Convert.ToInt32(Y)
    End Function

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Info As New Info()


		' With nothing selected, no Info window is opened.
		Dim Idx As Integer = Me.ComboBox2.SelectedIndex
		If Idx = -1 Then
			Exit Sub
		End If
		
        Info.Show()

		Dim Data() As String = Stram(Idx).Split(Convert.ToChar(";"))	'on retrouve le record



        Info.Label19.Text = FieldAt(Data, 1)
        Info.Label20.Text = FieldAt(Data, 2)
        Info.Label21.Text = FieldAt(Data, 3)
        Info.Label22.Text = FieldAt(Data, 4)
        Info.Label23.Text = FieldAt(Data, 5)
        Info.Label24.Text = FieldAt(Data, 6)
        Info.Label25.Text = FieldAt(Data, 7)
        Info.Label26.Text = FieldAt(Data, 8)
        Info.Label27.Text = FieldAt(Data, 9)
        Info.Label28.Text = FieldAt(Data, 10)
        Info.Label29.Text = FieldAt(Data, 11)
        Info.Label30.Text = FieldAt(Data, 12)
        Info.Label31.Text = FieldAt(Data, 13)
        Info.Label32.Text = FieldAt(Data, 14)
        Info.Label33.Text = FieldAt(Data, 15)
        Info.Label34.Text = FieldAt(Data, 16)
        Info.Label35.Text = FieldAt(Data, 17)
        Info.Label36.Text = FieldAt(Data, 18)

    End Sub

    ''' <summary>
    ''' Returns "" for a missing field, so short STR records show blank labels.
    ''' </summary>
    Private Shared Function FieldAt(ByVal Data() As String, ByVal i As Integer) As String
        If i >= 0 AndAlso i < Data.Length Then Return Data(i)
        Return ""
    End Function


#End Region

#Region "Comm part"
    '*****************************************************************communication part
    Private Function Ocomm() As Boolean
        '       Ouvre le port com
        Dim Baud As OpenNETCF.IO.Serial.BaudRates

        'change de port / bauds si premiere ouverture
        Dim COM As New Form2()
        COM.ShowDialog()
        Cursor.Current = Cursors.WaitCursor

        Port = Port & ":"

        ' Any other rate leaves Baud at its default enum value.
        Select Case Bauds
            Case 1200
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_1200
            Case 2400
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_2400
            Case 4800
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_4800
            Case 9600
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_9600
            Case 19200
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_19200
            Case 38400
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_38400
            Case 57600
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_57600
            Case 115200
                Baud = OpenNETCF.IO.Serial.BaudRates.CBR_115200
        End Select


        '		le port s'ouvre meme si locke

        '        Ouvrir le port 
        If m_Port.IsOpen Then m_Port.Close()
        m_Port.PortName = Port
        m_Port.Settings.BaudRate = Baud
        m_Port.Settings.ByteSize = 8
        m_Port.Settings.Parity = OpenNETCF.IO.Serial.Parity.NONE
        m_Port.Settings.StopBits = OpenNETCF.IO.Serial.StopBits.One
        m_Port.InputLen = 0
        m_Port.SThreshold = 0
        m_Port.RThreshold = 1
        m_Port.DetailedSettings.ReplaceErrorChar = False
        Try
            m_Port.Open()
        Catch ex As Exception
            MsgBox("Can't open com port", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)

            Cursor.Current = Cursors.Default
            Exit Function
        End Try
        MsgBox("Port ouvert")



        '######################################### init port gps 
        Dim CdeToS As String
        ' The receiver commands are sent only when the port is GPS1:.
        If Port = "GPS1:" Then                          '30/06/2005  ajout de la commande

            CdeToS = "$PASHS,RTC,AUT,Y" + Cr + Lf           'on recoit live si position    30/06/2005
            m_Port.Output = System.Text.Encoding.ASCII.GetBytes(CdeToS)
            ' Waits until the TxDone handler sets TxEnd. TxEnd is cleared again so the next
            ' command waits too.
            While Not TxEnd
                Application.DoEvents()
            End While
            TxEnd = False
            Thread.Sleep(2000)

            Label6.Text = "First cde Ok"

            CdeToS = "$PASHS,RTC,REM,B" + Cr + Lf          'on recoit tout en binaire (mais pas logique il nous faut du sentence
            m_Port.Output = System.Text.Encoding.ASCII.GetBytes(CdeToS)
            While Not TxEnd
                Application.DoEvents()
            End While
            TxEnd = False
            Label6.Text = "2nd cde Ok"

            MsgBox("GPS input port configuration OK")

        End If

        CommStatus = True
        Cursor.Current = Cursors.Default
        Exit Function

    End Function


#End Region


#Region "Event form"
    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If ThON = True Then
            ' Setting Lpp to False is a stop request. Closing spins until Lpp is set back to True.
            Lpp = False
            While Lpp = False
            End While
        End If
        If CommStatus = True Then m_Port.Close()

        '    enregistrer les infos de connexion (pas encore saisie)
        Dim lpath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetModules()(0).FullyQualifiedName)
        If (lpath.LastIndexOf("\") <> lpath.Length) Then lpath = lpath & "\"
        Dim nomfic As String = lpath & "GallaraCli.INI"
        Dim MonFichier As StreamWriter = New StreamWriter(nomfic)
        ' Write order must match the read order in Form1_Load.
        MonFichier.WriteLine(TextBox1.Text)
        MonFichier.WriteLine(TextBox2.Text)
        MonFichier.WriteLine(TextBox3.Text)
        MonFichier.Close()
    End Sub
#End Region

#Region "DeviceEvents"

    Private Sub m_Port_TxDone() Handles m_Port.TxDone
        TxEnd = True
    End Sub

    Private Sub m_Port_DataReceived() Handles m_Port.DataReceived
        Dim Deb, Fin As Integer
        ' Static, so partial text is kept across DataReceived calls until a complete sentence
        ' arrives.
        Static Buffer As String
        Dim CommBuffer(m_Port.InBufferCount - 1) As Byte


        CommBuffer = m_Port.Input()
        If CommBuffer.Length > 0 Then
            Buffer += System.Text.Encoding.ASCII.GetString(CommBuffer, 0, CommBuffer.Length)
            ' The search starts at index 1, because the sentence starts one character before "GPG",
            ' at its leading '$': a "GPG" at index 0 has lost it and is passed over. Fin is the LF
            ' that follows it.
            Deb = Buffer.IndexOf("GPG", 1)
            Fin = -1
            If Deb > 0 Then Fin = Buffer.IndexOf(Lf, Deb)
            If (Deb > 0 And Fin > 0) Then                           '''''''''''''''''' detection des deux premier car'
                ' Keeps Deb-1 up to Fin, with the CR LF that ends the sentence. Example: "$GPGGA,1"
                ' + CR + LF gives Deb=1 and Fin=9, so Substring(0, 10). The whole buffer is then
                ' cleared, including any bytes after the LF.
                GGA = Buffer.Substring(Deb - 1, Fin - Deb + 2)
                Buffer = ""
                Label6.Text = "GGA received"
            ElseIf Deb = -1 Then
                ' No sentence yet: only the last three characters are kept, as they may start one.
                Buffer = Buffer.Substring(Math.Max(0, Buffer.Length - 3))
            End If

        End If
    End Sub

    Private Sub m_Port_RxOverrun() Handles m_Port.RxOverrun
        Label6.Text = "???????????????"

    End Sub

#End Region

#Region "Timer event"

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Static, so the byte total and resend counter survive reconnects. They are never reset.
        Static ntotftp As Int32
        Static Ncpt2 As Int32
        'recévoir les données
        If Conn.ConnectionAvailable() Then

            Dim Corr() As Byte
            Try
                Corr = Conn.RecCorr()
            Catch ex As Exception
                Label6.Text = "Error reading"
                Exit Sub
            End Try
            ' Corrections are read from the caster even when the COM port is closed. In that case
            ' they are discarded.
            If Not IsNothing(Corr) And CommStatus Then

                m_Port.Output = Corr

                ' Only ticks that delivered corrections are counted. At 200 ms per tick, the
                ' position is resent about every 40 s (201 ticks) while data keeps flowing.
                If CheckBox1.Checked And Ncpt2 > 200 Then
                    Conn.SendData(GGA)
                    Ncpt2 = 0
                Else
                    Ncpt2 = Ncpt2 + 1
                End If


                ntotftp += Corr.Length
                ' Mod 999 keeps Value within 0..998, under the Maximum of 1000 set at connect.
                ' Example: 2500 bytes shows 502.
                ProgressBar1.Value = ntotftp Mod 999
                Label6.Text = "bytes send: " + ntotftp.ToString


            End If

        End If
    End Sub

#End Region

#Region "Event connection"



    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Dim idx As Integer = ComboBox2.SelectedIndex
        ' Guards against indexes past the array and against slots left Nothing by the doubling.
        If idx < 0 Or idx > Stram.GetUpperBound(0) Then Exit Sub
        If Stram(idx) Is Nothing Then Exit Sub
        Dim AvGga() As String = Stram(idx).Split(Convert.ToChar(";"))
        ' In an NTRIP sourcetable STR record, field 11 is the NMEA flag. A value of 1 means the
        ' mount point expects the rover position, so VRS is ticked.
        If AvGga.Length > 11 AndAlso AvGga(11) = "1" Then     'si le champ avec gga = 1
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
    End Sub

    '                CheckBox1 = si checked alors get Gga of the mount point
    Private Function GetGGA() As Boolean
        '******* Communication avec le port COM
        Cursor.Current = Cursors.WaitCursor
        Dim CdeToS As String
        Select Case Port
            Case "GPS1:"
                CdeToS = "$PASHQ,GGA" + Cr + Lf          'on recoit le premier GGA
            Case Else                                  'donc si pas GPS
                '                                       Form de saisie GGA
                Dim SaiGga As Form5
                SaiGga = New Form5
                If GGA <> "" Then  'si un dernier GGA ace de disponible on le récupere dans la boite                       
                    ' GGA fields are: 2 latitude, 3 N/S, 4 longitude, 5 E/W.
                    Dim Data() As String = GGA.Split(Convert.ToChar(","))
                    SaiGga.TextBox1.Text = Data(2)
                    SaiGga.TextBox2.Text = Data(4)
                    If Data(3) = "N" Then SaiGga.ComboBox1.SelectedIndex = 0 Else SaiGga.ComboBox1.SelectedIndex = 1
                    If Data.Length > 5 AndAlso Data(5) = "E" Then SaiGga.ComboBox2.SelectedIndex = 0 Else SaiGga.ComboBox2.SelectedIndex = 1
                End If
                SaiGga.ShowDialog()
                ' Terminated with CR LF, as NMEA sentences are.
                GGA = SaiGga.GgA + vbCrLf
                SaiGga.Dispose()

                MsgBox(GGA, MsgBoxStyle.Information, "Test")
                Conn.SendData(GGA)
                Cursor.Current = Cursors.Default
                Exit Function
        End Select

        If CommStatus Then
            m_Port.Output = System.Text.Encoding.ASCII.GetBytes(CdeToS)
            TxEnd = False
            ' Waits until DataReceived stores a sentence, 5 s at most: without an answer nothing is
            ' sent now, and the timer sends the position once it arrives. If GGA already holds one,
            ' the old sentence is used at once.
            Dim Limite As Date = Now.AddSeconds(5)
            While GGA = "" And Now < Limite
                Application.DoEvents()
            End While
            Conn.SendData(GGA)          '################################   envoyer pour garder le ******** lien
            ' The same position is sent to the caster and echoed back to the receiver.
            m_Port.Output = System.Text.Encoding.ASCII.GetBytes(GGA)

        End If
        Cursor.Current = Cursors.Default
    End Function

    Private Sub m_Port_OnError(ByVal Description As String) Handles m_Port.OnError
        MsgBox("Comm error : " + vbCrLf + Description)
    End Sub

    Private Sub CheckBox2_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckStateChanged
        ' Direct IP disables the login and VRS. Commands stays enabled in both states.
        If CheckBox2.Checked = True Then
            ComboBox1.Enabled = False
            ComboBox2.Enabled = False
            TextBox2.Enabled = False
            TextBox3.Enabled = False
            CheckBox1.Checked = False
            CheckBox1.Enabled = False
            Button5.Enabled = True

        Else
            ComboBox1.Enabled = True
            ComboBox2.Enabled = True
            TextBox2.Enabled = True
            TextBox3.Enabled = True
            CheckBox1.Enabled = True
            Button5.Enabled = True
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim CdePoCOM As New Form4()
        CdePoCOM.ShowDialog()
        'On prend la réponse
        Dim Cde As String = CdePoCOM.TextBox1.Text
        CdePoCOM.Dispose()
        ' Petit test
        If Conn.ConnectionAvailable() Then
            Conn.SendData(Cde)
        End If

    End Sub

    Public Function SetCmdtosend(ByVal CmdTsend As String) As Boolean
    End Function


#End Region

End Class
