Partial Public Class Inventaari
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents kylma As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBox4 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Button8 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Inventaari))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label19 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Button6 = New System.Windows.Forms.Button
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Button7 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.kylma = New System.Windows.Forms.CheckBox
        Me.ComboBox4 = New System.Windows.Forms.ComboBox
        Me.ComboBox3 = New System.Windows.Forms.ComboBox
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Button8 = New System.Windows.Forms.Button
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 184)
        Me.Label1.Size = New System.Drawing.Size(88, 20)
        Me.Label1.Text = "Kylmäkuljetus"
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(96, 136)
        Me.TextBox7.MaxLength = 32
        Me.TextBox7.Size = New System.Drawing.Size(136, 20)
        Me.TextBox7.Text = ""
        Me.TextBox7.Visible = False
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(96, 112)
        Me.TextBox6.MaxLength = 32
        Me.TextBox6.Size = New System.Drawing.Size(136, 20)
        Me.TextBox6.Text = ""
        Me.TextBox6.Visible = False
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(96, 88)
        Me.TextBox4.MaxLength = 32
        Me.TextBox4.Size = New System.Drawing.Size(136, 20)
        Me.TextBox4.Text = ""
        Me.TextBox4.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(8, 136)
        Me.Button5.Size = New System.Drawing.Size(86, 20)
        Me.Button5.Text = "Saaja"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(8, 112)
        Me.Button4.Size = New System.Drawing.Size(86, 20)
        Me.Button4.Text = "Osasto"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 88)
        Me.Button3.Size = New System.Drawing.Size(86, 20)
        Me.Button3.Text = "Lähettäjä"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 64)
        Me.Button1.Size = New System.Drawing.Size(86, 20)
        Me.Button1.Text = "Rahtifirma"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 208)
        Me.Label19.Size = New System.Drawing.Size(120, 20)
        Me.Label19.Visible = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(96, 232)
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.Text = "Tallenna lähetys"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(96, 64)
        Me.TextBox2.MaxLength = 32
        Me.TextBox2.Size = New System.Drawing.Size(136, 20)
        Me.TextBox2.Text = ""
        Me.TextBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 160)
        Me.Label2.Size = New System.Drawing.Size(88, 18)
        Me.Label2.Text = "Vahtimestari"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(96, 160)
        Me.TextBox3.MaxLength = 32
        Me.TextBox3.Size = New System.Drawing.Size(136, 20)
        Me.TextBox3.Text = ""
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 244)
        Me.Button6.Size = New System.Drawing.Size(86, 20)
        Me.Button6.Text = "Tyhjennä"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 8)
        Me.Button7.Size = New System.Drawing.Size(88, 20)
        Me.Button7.Text = "Näppäimistö"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(80, 40)
        Me.TextBox1.MaxLength = 50
        Me.TextBox1.Size = New System.Drawing.Size(152, 20)
        Me.TextBox1.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 40)
        Me.Label7.Size = New System.Drawing.Size(46, 16)
        Me.Label7.Text = "Koodi"
        '
        'kylma
        '
        Me.kylma.Location = New System.Drawing.Point(96, 184)
        Me.kylma.Size = New System.Drawing.Size(136, 16)
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(96, 136)
        Me.ComboBox4.Size = New System.Drawing.Size(136, 21)
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(96, 112)
        Me.ComboBox3.Size = New System.Drawing.Size(136, 21)
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(96, 88)
        Me.ComboBox2.Size = New System.Drawing.Size(136, 21)
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(96, 64)
        Me.ComboBox1.Size = New System.Drawing.Size(136, 21)
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(144, 8)
        Me.Button8.Size = New System.Drawing.Size(88, 20)
        Me.Button8.Text = "Sulje"
        '
        'Form1
        '
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.kylma)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.ComboBox4)
        Me.Controls.Add(Me.ComboBox3)
        Me.Controls.Add(Me.ComboBox2)
        Me.Controls.Add(Me.ComboBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox7)
        Me.Controls.Add(Me.TextBox6)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label7)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "WinCE Vastaanotto 1.0"

    End Sub

End Class
