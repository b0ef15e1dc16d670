''' <summary>
''' The About box.
''' </summary>
Public Class Form2
	Inherits System.Windows.Forms.Form

	Public Sub New()
		Me.label1 = New System.Windows.Forms.Label
		Me.button1 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'label1
		'
		Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label1.Location = New System.Drawing.Point(12, 15)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(210, 40)
		Me.label1.Text = "Upnp-Routers" & vbCrLf & "UPnP port forwarding rules"
		'
		'button1
		'
		Me.button1.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.button1.Location = New System.Drawing.Point(80, 65)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(75, 23)
		Me.button1.Text = "OK"
		Me.button1.UseVisualStyleBackColor = True
		'
		'Form2
		'
		Me.AcceptButton = Me.button1
		Me.ClientSize = New System.Drawing.Size(234, 100)
		Me.Controls.Add(Me.button1)
		Me.Controls.Add(Me.label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "Form2"
		Me.Text = "About"
		Me.ResumeLayout(False)
	End Sub
	Private button1 As System.Windows.Forms.Button
	Private label1 As System.Windows.Forms.Label
End Class
