''' <summary>
''' The new-rule dialog: MainForm sets LocIP before ShowDialog and reads the rule when ToChange is
''' True.
''' </summary>
Public Class Form1
	Public LocIP As String
	Public ToChange As Boolean = False
	Public Protocol As String
	Public Port As Integer
	Public Description As String

	Public Sub New()
		InitializeComponent()
	End Sub

	Sub Form1Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
		label2.Text = LocIP
	End Sub

	Sub Button1Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Protocol = comboBox1.Text
		Port = CInt(numericUpDown1.Value)
		Description = textBox1.Text
		ToChange = True
		Me.Close()
	End Sub

	Sub Button2Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Me.Close()
	End Sub
End Class
