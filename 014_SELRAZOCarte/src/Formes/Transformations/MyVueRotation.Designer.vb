Namespace Formes.Transformations

Partial Class MyVueRotation
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyVueRotation))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PFaces = New System.Windows.Forms.PictureBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.HV = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HMOINS = New System.Windows.Forms.Button()
        Me.HPLUS = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Pas = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.RZ = New System.Windows.Forms.Label()
        Me.RY = New System.Windows.Forms.Label()
        Me.RX = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ZMoins = New System.Windows.Forms.Button()
        Me.YMoins = New System.Windows.Forms.Button()
        Me.XMoins = New System.Windows.Forms.Button()
        Me.ZPlus = New System.Windows.Forms.Button()
        Me.YPlus = New System.Windows.Forms.Button()
        Me.XPlus = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Pas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.Dock = System.Windows.Forms.DockStyle.Left
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(544, 509)
        Me.P.TabIndex = 0
        Me.P.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PFaces)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.HV)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.HMOINS)
        Me.Panel1.Controls.Add(Me.HPLUS)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(544, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 509)
        Me.Panel1.TabIndex = 1
        '
        'PFaces
        '
        Me.PFaces.BackColor = System.Drawing.Color.White
        Me.PFaces.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PFaces.Location = New System.Drawing.Point(112, 200)
        Me.PFaces.Name = "PFaces"
        Me.PFaces.Size = New System.Drawing.Size(32, 24)
        Me.PFaces.TabIndex = 145
        Me.PFaces.TabStop = False
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.Location = New System.Drawing.Point(8, 456)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 40)
        Me.Button1.TabIndex = 41
        Me.Button1.Text = "Fermer sans appliquer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(8, 400)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 40)
        Me.Button3.TabIndex = 40
        Me.Button3.Text = "Appliquer à la carte"
        '
        'HV
        '
        Me.HV.BackColor = System.Drawing.Color.White
        Me.HV.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HV.Location = New System.Drawing.Point(40, 168)
        Me.HV.Name = "HV"
        Me.HV.Size = New System.Drawing.Size(48, 16)
        Me.HV.TabIndex = 21
        Me.HV.Text = "100"
        Me.HV.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "H"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HMOINS
        '
        Me.HMOINS.Location = New System.Drawing.Point(120, 168)
        Me.HMOINS.Name = "HMOINS"
        Me.HMOINS.Size = New System.Drawing.Size(16, 16)
        Me.HMOINS.TabIndex = 19
        Me.HMOINS.Text = "-"
        '
        'HPLUS
        '
        Me.HPLUS.Location = New System.Drawing.Point(96, 168)
        Me.HPLUS.Name = "HPLUS"
        Me.HPLUS.Size = New System.Drawing.Size(16, 16)
        Me.HPLUS.TabIndex = 18
        Me.HPLUS.Text = "+"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Pas)
        Me.GroupBox1.Controls.Add(Me.RZ)
        Me.GroupBox1.Controls.Add(Me.RY)
        Me.GroupBox1.Controls.Add(Me.RX)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ZMoins)
        Me.GroupBox1.Controls.Add(Me.YMoins)
        Me.GroupBox1.Controls.Add(Me.XMoins)
        Me.GroupBox1.Controls.Add(Me.ZPlus)
        Me.GroupBox1.Controls.Add(Me.YPlus)
        Me.GroupBox1.Controls.Add(Me.XPlus)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(136, 136)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rotation"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 24)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Pas de la rotation"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Pas
        '
        Me.Pas.Location = New System.Drawing.Point(80, 104)
        Me.Pas.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.Pas.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Pas.Name = "Pas"
        Me.Pas.Size = New System.Drawing.Size(48, 20)
        Me.Pas.TabIndex = 23
        Me.Pas.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'RZ
        '
        Me.RZ.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RZ.Location = New System.Drawing.Point(32, 72)
        Me.RZ.Name = "RZ"
        Me.RZ.Size = New System.Drawing.Size(48, 16)
        Me.RZ.TabIndex = 17
        Me.RZ.Text = "Z"
        Me.RZ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RY
        '
        Me.RY.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RY.Location = New System.Drawing.Point(32, 48)
        Me.RY.Name = "RY"
        Me.RY.Size = New System.Drawing.Size(48, 16)
        Me.RY.TabIndex = 16
        Me.RY.Text = "Y"
        Me.RY.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RX
        '
        Me.RX.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.RX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RX.Location = New System.Drawing.Point(32, 24)
        Me.RX.Name = "RX"
        Me.RX.Size = New System.Drawing.Size(48, 16)
        Me.RX.TabIndex = 15
        Me.RX.Text = "X"
        Me.RX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Z"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 16)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZMoins
        '
        Me.ZMoins.Location = New System.Drawing.Point(112, 72)
        Me.ZMoins.Name = "ZMoins"
        Me.ZMoins.Size = New System.Drawing.Size(16, 16)
        Me.ZMoins.TabIndex = 11
        Me.ZMoins.Text = "-"
        '
        'YMoins
        '
        Me.YMoins.Location = New System.Drawing.Point(112, 48)
        Me.YMoins.Name = "YMoins"
        Me.YMoins.Size = New System.Drawing.Size(16, 16)
        Me.YMoins.TabIndex = 10
        Me.YMoins.Text = "-"
        '
        'XMoins
        '
        Me.XMoins.Location = New System.Drawing.Point(112, 24)
        Me.XMoins.Name = "XMoins"
        Me.XMoins.Size = New System.Drawing.Size(16, 16)
        Me.XMoins.TabIndex = 9
        Me.XMoins.Text = "-"
        '
        'ZPlus
        '
        Me.ZPlus.Location = New System.Drawing.Point(88, 72)
        Me.ZPlus.Name = "ZPlus"
        Me.ZPlus.Size = New System.Drawing.Size(16, 16)
        Me.ZPlus.TabIndex = 8
        Me.ZPlus.Text = "+"
        '
        'YPlus
        '
        Me.YPlus.Location = New System.Drawing.Point(88, 48)
        Me.YPlus.Name = "YPlus"
        Me.YPlus.Size = New System.Drawing.Size(16, 16)
        Me.YPlus.TabIndex = 7
        Me.YPlus.Text = "+"
        '
        'XPlus
        '
        Me.XPlus.Location = New System.Drawing.Point(88, 24)
        Me.XPlus.Name = "XPlus"
        Me.XPlus.Size = New System.Drawing.Size(16, 16)
        Me.XPlus.TabIndex = 6
        Me.XPlus.Text = "+"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 200)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 24)
        Me.Label6.TabIndex = 144
        Me.Label6.Text = "Couleur des faces"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MyVueRotation
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(712, 509)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.P)
        Me.Name = "MyVueRotation"
        Me.Text = "MyVueRotation"
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Pas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ZMoins As System.Windows.Forms.Button
    Friend WithEvents YMoins As System.Windows.Forms.Button
    Friend WithEvents XMoins As System.Windows.Forms.Button
    Friend WithEvents ZPlus As System.Windows.Forms.Button
    Friend WithEvents YPlus As System.Windows.Forms.Button
    Friend WithEvents XPlus As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents RZ As System.Windows.Forms.Label
    Friend WithEvents RY As System.Windows.Forms.Label
    Friend WithEvents RX As System.Windows.Forms.Label
    Friend WithEvents HV As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HMOINS As System.Windows.Forms.Button
    Friend WithEvents HPLUS As System.Windows.Forms.Button
    Friend WithEvents Pas As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PFaces As System.Windows.Forms.PictureBox
End Class
End Namespace
