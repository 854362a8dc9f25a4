Partial Public Class Inventaari
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button


    'Vaaditaan Windows Form -suunnittelijaa varten
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Inventaari))
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.Button7 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(96, 96)
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.Text = "Tallenna lähetys"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(0, 64)
        Me.Label2.Size = New System.Drawing.Size(72, 18)
        Me.Label2.Text = "Nimikirjoitus"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(80, 64)
        Me.TextBox3.MaxLength = 32
        Me.TextBox3.Size = New System.Drawing.Size(152, 20)
        Me.TextBox3.Text = ""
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
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(144, 8)
        Me.Button1.Size = New System.Drawing.Size(88, 20)
        Me.Button1.Text = "Sulje"
        '
        'Inventaari
        '
        Me.ClientSize = New System.Drawing.Size(240, 140)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label7)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "WinCE Nouto 1.0"

    End Sub
End Class
