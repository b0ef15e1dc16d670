Partial Class Form1
	Inherits System.Windows.Forms.Form

	Private Sub InitializeComponent()
		Me.label1 = New System.Windows.Forms.Label
		Me.label2 = New System.Windows.Forms.Label
		Me.label3 = New System.Windows.Forms.Label
		Me.comboBox1 = New System.Windows.Forms.ComboBox
		Me.label4 = New System.Windows.Forms.Label
		Me.numericUpDown1 = New System.Windows.Forms.NumericUpDown
		Me.label5 = New System.Windows.Forms.Label
		Me.textBox1 = New System.Windows.Forms.TextBox
		Me.button1 = New System.Windows.Forms.Button
		Me.button2 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'label1
		'
		Me.label1.Location = New System.Drawing.Point(12, 15)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(80, 16)
		Me.label1.Text = "Local IP"
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(98, 15)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(170, 16)
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(12, 42)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(80, 16)
		Me.label3.Text = "Protocol"
		'
		'comboBox1
		'
		Me.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboBox1.Items.AddRange(New Object() {"TCP", "UDP"})
		Me.comboBox1.Location = New System.Drawing.Point(98, 39)
		Me.comboBox1.Name = "comboBox1"
		Me.comboBox1.Size = New System.Drawing.Size(80, 21)
		Me.comboBox1.SelectedIndex = 0
		Me.comboBox1.TabIndex = 1
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(12, 69)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(80, 16)
		Me.label4.Text = "Port"
		'
		'numericUpDown1
		'
		Me.numericUpDown1.Location = New System.Drawing.Point(98, 67)
		Me.numericUpDown1.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
		Me.numericUpDown1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.numericUpDown1.Name = "numericUpDown1"
		Me.numericUpDown1.Size = New System.Drawing.Size(80, 20)
		Me.numericUpDown1.TabIndex = 2
		Me.numericUpDown1.Value = New Decimal(New Integer() {80, 0, 0, 0})
		'
		'label5
		'
		Me.label5.Location = New System.Drawing.Point(12, 96)
		Me.label5.Name = "label5"
		Me.label5.Size = New System.Drawing.Size(80, 16)
		Me.label5.Text = "Description"
		'
		'textBox1
		'
		Me.textBox1.Location = New System.Drawing.Point(98, 93)
		Me.textBox1.Name = "textBox1"
		Me.textBox1.Size = New System.Drawing.Size(170, 20)
		Me.textBox1.TabIndex = 3
		'
		'button1
		'
		Me.button1.Location = New System.Drawing.Point(98, 125)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(75, 23)
		Me.button1.TabIndex = 4
		Me.button1.Text = "OK"
		Me.button1.UseVisualStyleBackColor = True
		AddHandler Me.button1.Click, AddressOf Me.Button1Click
		'
		'button2
		'
		Me.button2.Location = New System.Drawing.Point(193, 125)
		Me.button2.Name = "button2"
		Me.button2.Size = New System.Drawing.Size(75, 23)
		Me.button2.TabIndex = 5
		Me.button2.Text = "Cancel"
		Me.button2.UseVisualStyleBackColor = True
		AddHandler Me.button2.Click, AddressOf Me.Button2Click
		'
		'Form1
		'
		Me.AcceptButton = Me.button1
		Me.CancelButton = Me.button2
		Me.ClientSize = New System.Drawing.Size(284, 160)
		Me.Controls.Add(Me.button2)
		Me.Controls.Add(Me.button1)
		Me.Controls.Add(Me.textBox1)
		Me.Controls.Add(Me.label5)
		Me.Controls.Add(Me.numericUpDown1)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.comboBox1)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Name = "Form1"
		Me.Text = "New rule"
		AddHandler Load, AddressOf Me.Form1Load
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
	Private button2 As System.Windows.Forms.Button
	Private button1 As System.Windows.Forms.Button
	Private textBox1 As System.Windows.Forms.TextBox
	Private label5 As System.Windows.Forms.Label
	Private numericUpDown1 As System.Windows.Forms.NumericUpDown
	Private label4 As System.Windows.Forms.Label
	Private comboBox1 As System.Windows.Forms.ComboBox
	Private label3 As System.Windows.Forms.Label
	Private label2 As System.Windows.Forms.Label
	Private label1 As System.Windows.Forms.Label
End Class
