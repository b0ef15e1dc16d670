Imports UpnpTest
Imports Xunit

''' <summary>
''' UpnpTest against the gateway stand-in, which must be running.
''' </summary>
Public Class UpnpTests
    Private Shared Function Lines(ByVal Window As MainForm) As List(Of String)
        Return CType(Window.Controls("listBox1"), ListBox).Items.Cast(Of String).ToList
    End Function

    <Fact>
    Public Sub SearchEndsWithTheGatewayAndItsDetails()
        Dim Window As New MainForm
        Window.Show()
        Assert.True(Until(Function() Window.Controls("label3").Text <> ""))
        Assert.Equal("1 UPNP device(s) found", Window.Controls("label3").Text)
        Assert.Equal("DSL Internet Gateway Device" & vbCrLf & "Stand-in Devices" & vbCrLf & "LB-1" & vbCrLf & "SN-0001", Window.Controls("label4").Text)
        Window.Close()
    End Sub

    <Fact>
    Public Sub ListShowsEachMappingAndTheCount()
        Dim Router As New Upnp
        Router.Addrules("TCP", 6101, "Listed web")
        Router.Addrules("UDP", 6102, "Listed game")
        Dim Window As New MainForm
        Window.Button1Click(Nothing, EventArgs.Empty)
        Dim Client As String = Router.GetPrivateIP()
        Assert.Contains("Listed web - 127.0.0.1 - 6101 - " & Client & " - 6101 - TCP", Lines(Window))
        Assert.Contains("Listed game - 127.0.0.1 - 6102 - " & Client & " - 6102 - UDP", Lines(Window))
        Assert.Equal("There is " & Lines(Window).Count & " rules already defined", Window.Controls("label1").Text)
    End Sub

    ''' <summary>
    ''' Fills the new-rule dialog and presses OK (button1) or Cancel (button2).
    ''' </summary>
    Private Shared Sub Fill(ByVal Dialog As Form, ByVal Protocol As String, ByVal Port As Integer, ByVal Description As String, ByVal Press As String)
        CType(Dialog.Controls("comboBox1"), ComboBox).SelectedItem = Protocol
        CType(Dialog.Controls("numericUpDown1"), NumericUpDown).Value = Port
        Dialog.Controls("textBox1").Text = Description
        CType(Dialog.Controls(Press), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub AddTakesTheRuleFromTheDialogOnlyOnOk()
        Dim Window As New MainForm
        Answering(Sub(Dialog) Fill(Dialog, "UDP", 6201, "Cancelled rule", "button2"), Sub() Window.Button2Click(Nothing, EventArgs.Empty))
        Answering(Sub(Dialog) Fill(Dialog, "UDP", 6202, "Added rule", "button1"), Sub() Window.Button2Click(Nothing, EventArgs.Empty))
        Assert.Contains(Lines(Window), Function(Line) Line.StartsWith("Added rule - 127.0.0.1 - 6202 - ") And Line.EndsWith(" - 6202 - UDP"))
        Assert.DoesNotContain(Lines(Window), Function(Line) Line.Contains("Cancelled rule"))
    End Sub

    <Fact>
    Public Sub RemoveTakesPortAndProtocolFromTheEndOfTheSelectedLine()
        Dim Router As New Upnp
        Router.Addrules("TCP", 6301, "Kept")
        Router.Addrules("TCP", 6302, "Web - admin")
        Dim Window As New MainForm
        Window.Button1Click(Nothing, EventArgs.Empty)
        Dim List As ListBox = CType(Window.Controls("listBox1"), ListBox)
        Assert.Equal(1, Answering(Nothing, Sub() Window.Button3Click(Nothing, EventArgs.Empty)))
        Assert.Contains(Lines(Window), Function(Line) Line.StartsWith("Web - admin - "))
        List.SelectedIndex = Lines(Window).FindIndex(Function(Line) Line.StartsWith("Web - admin - "))
        Window.Button3Click(Nothing, EventArgs.Empty)
        Assert.DoesNotContain(Lines(Window), Function(Line) Line.StartsWith("Web - admin - "))
        Assert.Contains(Lines(Window), Function(Line) Line.StartsWith("Kept - "))
    End Sub
End Class
