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
        ' label3 is filled when the search ends; Until waits up to 15 s for it.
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
        ' The count covers every line, including mappings left by other tests.
        Assert.Equal("There is " & Lines(Window).Count & " rules already defined", Window.Controls("label1").Text)
    End Sub

    <Fact>
    Public Sub AddTakesTheRuleFromTheDialog()
        Dim Router As New Upnp
        Dim Dialog As New Form1
        Dialog.LocIP = Router.GetPrivateIP()
        Dialog.Show()
        Assert.Equal(Dialog.LocIP, Dialog.Controls("label2").Text)
        CType(Dialog.Controls("comboBox1"), ComboBox).SelectedItem = "UDP"
        CType(Dialog.Controls("numericUpDown1"), NumericUpDown).Value = 6202
        Dialog.Controls("textBox1").Text = "Added rule"
        Dialog.Button1Click(Nothing, EventArgs.Empty)
        Assert.True(Dialog.ToChange)
        ' The test passes the dialog's values to Addrules itself.
        Router.Addrules(Dialog.Protocol, Dialog.Port, Dialog.Description)
        Dim Window As New MainForm
        Window.Button1Click(Nothing, EventArgs.Empty)
        Assert.Contains("Added rule - 127.0.0.1 - 6202 - " & Dialog.LocIP & " - 6202 - UDP", Lines(Window))
    End Sub

    <Fact>
    Public Sub RemoveTakesPortAndProtocolFromTheEndOfTheSelectedLine()
        Dim Router As New Upnp
        Router.Addrules("TCP", 6301, "Kept")
        Router.Addrules("TCP", 6302, "Web - admin")
        Dim Window As New MainForm
        Window.Button1Click(Nothing, EventArgs.Empty)
        CType(Window.Controls("listBox1"), ListBox).SelectedIndex = Lines(Window).FindIndex(Function(Line) Line.StartsWith("Web - admin - "))
        Window.Button3Click(Nothing, EventArgs.Empty)
        Assert.DoesNotContain(Lines(Window), Function(Line) Line.StartsWith("Web - admin - "))
        Assert.Contains(Lines(Window), Function(Line) Line.StartsWith("Kept - "))
    End Sub
End Class
