Public Class MainForm
    ''' <summary>
    ''' Created in New before InitializeComponent, and its FinRec event is attached there with
    ''' AddHandler rather than through a Handles clause.
    ''' </summary>
    Private WithEvents UpnpClass As Upnp
	
    Sub MainFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        progressBar1.Value = 0
        ' The timer only animates the progress bar, and FinRecherche switches it off again.
        timer1.Enabled = True
        ' This only starts the search. FinRecherche fills the labels when the search completes.
        If Not UpnpClass.IsAvailable Then
            MsgBox("No UPNP devices foud...", MsgBoxStyle.Critical, "Sorry")
            Exit Sub
        End If
    End Sub

    Public Sub New()
        ' Created before InitializeComponent so it exists when Load fires.
        UpnpClass = New Upnp
        InitializeComponent()
        ' Attached after InitializeComponent, so FinRecherche can touch the labels, timer and bar
        ' as soon as FinRec is raised.
        AddHandler UpnpClass.FinRec, AddressOf FinRecherche
    End Sub

    ''' <summary>
    ''' Rebuilds the list from GetRules on every call, so Button2Click and Button3Click call it
    ''' directly to refresh after a change.
    ''' </summary>
    Sub Button1Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Tmp() As String
        listBox1.Items.Clear()
        Tmp = UpnpClass.GetRules
        Dim i As Integer = 0
        ' Nothing compares equal to "" in VB, so the loop stops at the first unfilled slot.
        While Tmp(i) <> ""
            listBox1.Items.Add(Tmp(i))
            i = i + 1
        End While
        If i = 0 Then
            MsgBox("No rules found", MsgBoxStyle.Information, "Infos")
        End If
        label1.Text = "There is " + UpnpClass.GetRulesCount + " rules already defined"
    End Sub
	
    Sub Button2Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NewRules As New Form1
        NewRules.LocIP = UpnpClass.GetPrivateIP()
        NewRules.ShowDialog()
        ' A rule is only added when the dialog leaves ToChange set, and the list is then reloaded.
        If NewRules.ToChange Then
            UpnpClass.Addrules(NewRules.Protocol, NewRules.Port, NewRules.Description)
            listBox1.Items.Clear()
            Button1Click(Me, e)
        End If
        NewRules.Dispose()
    End Sub

    Sub Button3Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim Index As Integer
        Dim Fields() As String
        Dim Remove As String
        Index = listBox1.SelectedIndex
        If Index = -1 Then
            MsgBox("Select a rule in the list first.", MsgBoxStyle.Information, "Info")
            Exit Sub
        End If
        Remove = listBox1.Items(Index)

        ' Fields are taken from the end of the split. For an entry like x-8080-y-z-TCP, Length is
        ' 5, so Fields(1) = 8080 goes through CInt and Fields(4) = TCP is the second argument.
        ' Extra dashes in the leading part do not shift these indices.
        Fields = Remove.Split("-")
        UpnpClass.RemoveRules(CInt(Fields(Fields.Length - 4)), Fields(Fields.Length - 1))
        listBox1.Items.Clear()
        Button1Click(Me, e)
    End Sub

    Sub Button4Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Stops the timer started in MainFormLoad and resets the bar before showing the device count
    ''' and name.
    ''' </summary>
    Private Sub FinRecherche() 
        timer1.Enabled = False
        progressBar1.Value = 0
        progressBar1.Enabled = False
        label2.Text = ""
        label3.Text = UpnpClass.DevFound.ToString + " UPNP device(s) found"
        label4.Text = UpnpClass.DevName
    End Sub

    Sub Timer1Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The bar stops at Maximum (300) and waits there until the search completes.
        If progressBar1.Value < progressBar1.Maximum Then
            progressBar1.Value = progressBar1.Value + 1
        End If
    End Sub

    Sub Button5Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim About As New Form2
        About.ShowDialog()
        About.Dispose()
    End Sub
End Class
