Partial Class MainForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Designer variable used to keep track of non-visual components.
	''' </summary>
	Private components As System.ComponentModel.IContainer
	
	''' <summary>
	''' Disposes resources used by the form.
	''' </summary>
	''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If components IsNot Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	
	''' <summary>
	''' This method is required for Windows Forms designer support.
	''' Do not change the method contents inside the source code editor. The Forms designer might
	''' not be able to load this method if it was changed manually.
	''' </summary>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
		Me.button1 = New System.Windows.Forms.Button
		Me.button2 = New System.Windows.Forms.Button
		Me.button3 = New System.Windows.Forms.Button
		Me.listBox1 = New System.Windows.Forms.ListBox
		Me.label1 = New System.Windows.Forms.Label
		Me.button4 = New System.Windows.Forms.Button
		Me.progressBar1 = New System.Windows.Forms.ProgressBar
		Me.label2 = New System.Windows.Forms.Label
		Me.label3 = New System.Windows.Forms.Label
		Me.label4 = New System.Windows.Forms.Label
		Me.timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.button5 = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'button1
		'
		Me.button1.Location = New System.Drawing.Point(26, 309)
		Me.button1.Name = "button1"
		Me.button1.Size = New System.Drawing.Size(75, 23)
		Me.button1.TabIndex = 1
		Me.button1.Text = "List rules"
		Me.button1.UseVisualStyleBackColor = True
		AddHandler Me.button1.Click, AddressOf Me.Button1Click
		'
		'button2
		'
		Me.button2.Location = New System.Drawing.Point(114, 338)
		Me.button2.Name = "button2"
		Me.button2.Size = New System.Drawing.Size(127, 23)
		Me.button2.TabIndex = 2
		Me.button2.Text = "Add"
		Me.button2.UseVisualStyleBackColor = True
		AddHandler Me.button2.Click, AddressOf Me.Button2Click
		'
		'button3
		'
		Me.button3.Location = New System.Drawing.Point(114, 367)
		Me.button3.Name = "button3"
		Me.button3.Size = New System.Drawing.Size(127, 23)
		Me.button3.TabIndex = 3
		Me.button3.Text = "Remove"
		Me.button3.UseVisualStyleBackColor = True
		AddHandler Me.button3.Click, AddressOf Me.Button3Click
		'
		'listBox1
		'
		Me.listBox1.FormattingEnabled = True
		Me.listBox1.Location = New System.Drawing.Point(26, 156)
		Me.listBox1.Name = "listBox1"
		Me.listBox1.Size = New System.Drawing.Size(422, 147)
		Me.listBox1.TabIndex = 5
		'
		'label1
		'
		Me.label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.label1.Location = New System.Drawing.Point(26, 129)
		Me.label1.Name = "label1"
		Me.label1.Size = New System.Drawing.Size(255, 20)
		Me.label1.TabIndex = 6
		'
		'button4
		'
		Me.button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.button4.Location = New System.Drawing.Point(321, 367)
		Me.button4.Name = "button4"
		Me.button4.Size = New System.Drawing.Size(127, 23)
		Me.button4.TabIndex = 7
		Me.button4.Text = "Exit"
		Me.button4.UseVisualStyleBackColor = True
		AddHandler Me.button4.Click, AddressOf Me.Button4Click
		'
		'progressBar1
		'
		Me.progressBar1.Location = New System.Drawing.Point(26, 113)
		Me.progressBar1.Maximum = 300
		Me.progressBar1.Name = "progressBar1"
		Me.progressBar1.Size = New System.Drawing.Size(422, 13)
		Me.progressBar1.TabIndex = 8
		'
		'label2
		'
		Me.label2.Location = New System.Drawing.Point(26, 94)
		Me.label2.Name = "label2"
		Me.label2.Size = New System.Drawing.Size(227, 16)
		Me.label2.TabIndex = 9
		Me.label2.Text = "Looking for UPNP devices"
		'
		'label3
		'
		Me.label3.Location = New System.Drawing.Point(26, 9)
		Me.label3.Name = "label3"
		Me.label3.Size = New System.Drawing.Size(227, 16)
		Me.label3.TabIndex = 10
		'
		'label4
		'
		Me.label4.Location = New System.Drawing.Point(26, 25)
		Me.label4.Name = "label4"
		Me.label4.Size = New System.Drawing.Size(326, 59)
		Me.label4.TabIndex = 11
		'
		'timer1
		'
		AddHandler Me.timer1.Tick, AddressOf Me.Timer1Tick
		'
		'button5
		'
		Me.button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.button5.Location = New System.Drawing.Point(401, 4)
		Me.button5.Name = "button5"
		Me.button5.Size = New System.Drawing.Size(63, 23)
		Me.button5.TabIndex = 12
		Me.button5.Text = "About"
		Me.button5.UseVisualStyleBackColor = True
		AddHandler Me.button5.Click, AddressOf Me.Button5Click
		'
		'MainForm
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(476, 411)
		Me.Controls.Add(Me.button5)
		Me.Controls.Add(Me.label4)
		Me.Controls.Add(Me.label3)
		Me.Controls.Add(Me.label2)
		Me.Controls.Add(Me.progressBar1)
		Me.Controls.Add(Me.button4)
		Me.Controls.Add(Me.label1)
		Me.Controls.Add(Me.listBox1)
		Me.Controls.Add(Me.button3)
		Me.Controls.Add(Me.button2)
		Me.Controls.Add(Me.button1)
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Name = "MainForm"
		Me.Text = "Upnp-Routers"
		AddHandler Load, AddressOf Me.MainFormLoad
		Me.ResumeLayout(False)
	End Sub
	Private button5 As System.Windows.Forms.Button
	Private timer1 As System.Windows.Forms.Timer
	Private label4 As System.Windows.Forms.Label
	Private label3 As System.Windows.Forms.Label
	Private label2 As System.Windows.Forms.Label
	Private progressBar1 As System.Windows.Forms.ProgressBar
	Private button4 As System.Windows.Forms.Button
	Private label1 As System.Windows.Forms.Label
	Private listBox1 As System.Windows.Forms.ListBox
	Private button3 As System.Windows.Forms.Button
	Private button2 As System.Windows.Forms.Button
	Private button1 As System.Windows.Forms.Button
End Class
