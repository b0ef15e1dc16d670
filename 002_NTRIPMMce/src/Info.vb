'Champs du record STR choisi : Form1 remplit Label19 a Label36
Public Class Info
    Inherits System.Windows.Forms.Form

    Friend Label19, Label20, Label21, Label22, Label23, Label24, Label25, Label26, Label27, Label28, Label29,
        Label30, Label31, Label32, Label33, Label34, Label35, Label36 As New System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()
        Dim Captions() As String = {"Mountpoint", "Identifier", "Format", "Format details", "Carrier", "Nav. system",
            "Network", "Country", "Latitude", "Longitude", "NMEA", "Solution", "Generator", "Compression",
            "Authentication", "Fee", "Bitrate", "Misc."}
        Dim Values() As System.Windows.Forms.Label = {Label19, Label20, Label21, Label22, Label23, Label24, Label25,
            Label26, Label27, Label28, Label29, Label30, Label31, Label32, Label33, Label34, Label35, Label36}
        For i As Integer = 0 To 17
            Dim Caption As New System.Windows.Forms.Label
            Caption.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
            Caption.Location = New System.Drawing.Point(8, 8 + i * 16)
            Caption.Size = New System.Drawing.Size(96, 16)
            Caption.Text = Captions(i)
            Values(i).Location = New System.Drawing.Point(104, 8 + i * 16)
            Values(i).Size = New System.Drawing.Size(160, 16)
            Me.Controls.Add(Caption)
            Me.Controls.Add(Values(i))
        Next
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ClientSize = New System.Drawing.Size(272, 300)
        Me.Text = "Info"
    End Sub
End Class
