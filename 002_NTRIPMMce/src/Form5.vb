'Saisie de la position envoyee au caster (VRS) quand le GPS n'est pas sur GPS1
Public Class Form5
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.Button1 = New System.Windows.Forms.Button
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(150, 16)
        Me.Label1.Text = "Lat. (ddmm.mmmm)"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(8, 24)
        Me.TextBox1.Size = New System.Drawing.Size(96, 20)
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"N", "S"})
        Me.ComboBox1.Location = New System.Drawing.Point(112, 24)
        Me.ComboBox1.Size = New System.Drawing.Size(40, 21)
        Me.ComboBox1.SelectedIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.Text = "Lon. (dddmm.mmmm)"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(8, 64)
        Me.TextBox2.Size = New System.Drawing.Size(96, 20)
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Items.AddRange(New Object() {"E", "W"})
        Me.ComboBox2.Location = New System.Drawing.Point(112, 64)
        Me.ComboBox2.Size = New System.Drawing.Size(40, 21)
        Me.ComboBox2.SelectedIndex = 0
        '
        'Button1
        '
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button1.Location = New System.Drawing.Point(96, 96)
        Me.Button1.Size = New System.Drawing.Size(56, 23)
        Me.Button1.Text = "OK"
        '
        'Form5
        '
        Me.AcceptButton = Me.Button1
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.ClientSize = New System.Drawing.Size(160, 127)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Text = "Position"
    End Sub

    ''' <summary>
    ''' The typed position as a GGA sentence without CR LF: 2 latitude, 3 N/S, 4 longitude, 5 E/W.
    ''' </summary>
    Public ReadOnly Property GgA() As String
        Get
            Dim Body As String = "GPGGA," & Date.UtcNow.ToString("HHmmss.00") & "," & TextBox1.Text & "," & ComboBox1.Text & "," &
                TextBox2.Text & "," & ComboBox2.Text & ",1,04,1.0,0.0,M,0.0,M,,"
            Dim Sum As Integer = 0
            For Each C As Char In Body
                Sum = Sum Xor AscW(C)
            Next
            Return "$" & Body & "*" & Sum.ToString("X2")
        End Get
    End Property
End Class
