Namespace Formes.Discretisation
Partial Class NbClasses
    Inherits Windows.Forms.MyToolBoxStyle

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
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents LV10 As System.Windows.Forms.Label
    Friend WithEvents Q10 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ10 As System.Windows.Forms.Label
    Friend WithEvents LV9 As System.Windows.Forms.Label
    Friend WithEvents LV8 As System.Windows.Forms.Label
    Friend WithEvents Q9 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ9 As System.Windows.Forms.Label
    Friend WithEvents Q8 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ8 As System.Windows.Forms.Label
    Friend WithEvents LV7 As System.Windows.Forms.Label
    Friend WithEvents LV6 As System.Windows.Forms.Label
    Friend WithEvents Q7 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ7 As System.Windows.Forms.Label
    Friend WithEvents Q6 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ6 As System.Windows.Forms.Label
    Friend WithEvents LV5 As System.Windows.Forms.Label
    Friend WithEvents LV4 As System.Windows.Forms.Label
    Friend WithEvents Q5 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ5 As System.Windows.Forms.Label
    Friend WithEvents Q4 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ4 As System.Windows.Forms.Label
    Friend WithEvents LV3 As System.Windows.Forms.Label
    Friend WithEvents LV2 As System.Windows.Forms.Label
    Friend WithEvents Q3 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ3 As System.Windows.Forms.Label
    Friend WithEvents Q2 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ2 As System.Windows.Forms.Label
    Friend WithEvents LV1 As System.Windows.Forms.Label
    Friend WithEvents LV0 As System.Windows.Forms.Label
    Friend WithEvents Q1 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ1 As System.Windows.Forms.Label
    Friend WithEvents Q0 As Windows.Forms.TextBoxNumber
    Friend WithEvents LQ0 As System.Windows.Forms.Label
    Friend WithEvents Label54 As System.Windows.Forms.Label
    Friend WithEvents V10 As Windows.Forms.TextBoxNumber
    Friend WithEvents V9 As Windows.Forms.TextBoxNumber
    Friend WithEvents V8 As Windows.Forms.TextBoxNumber
    Friend WithEvents V7 As Windows.Forms.TextBoxNumber
    Friend WithEvents V6 As Windows.Forms.TextBoxNumber
    Friend WithEvents V5 As Windows.Forms.TextBoxNumber
    Friend WithEvents V4 As Windows.Forms.TextBoxNumber
    Friend WithEvents V3 As Windows.Forms.TextBoxNumber
    Friend WithEvents V2 As Windows.Forms.TextBoxNumber
    Friend WithEvents V1 As Windows.Forms.TextBoxNumber
    Friend WithEvents V0 As Windows.Forms.TextBoxNumber
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Moy As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Et As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Var As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents N As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Max As System.Windows.Forms.Label
    Friend WithEvents Min As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents P4 As System.Windows.Forms.PictureBox
    Friend WithEvents P3 As System.Windows.Forms.PictureBox
    Friend WithEvents P2 As System.Windows.Forms.PictureBox
    Friend WithEvents P1 As System.Windows.Forms.PictureBox
    Friend WithEvents P0 As System.Windows.Forms.PictureBox
    Friend WithEvents P9 As System.Windows.Forms.PictureBox
    Friend WithEvents P8 As System.Windows.Forms.PictureBox
    Friend WithEvents P7 As System.Windows.Forms.PictureBox
    Friend WithEvents P6 As System.Windows.Forms.PictureBox
    Friend WithEvents P5 As System.Windows.Forms.PictureBox
    Friend WithEvents P10 As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents IsInvCol As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Windows.Forms.MyComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Dizaine As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SchBornes As Windows.Forms.MyComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Nb As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents RAuto As System.Windows.Forms.CheckBox
    Friend WithEvents LookFor As Windows.Forms.Button
    Friend WithEvents Pas As Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents IsValeur As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Windows.Forms.Button
    Friend WithEvents Button7 As Windows.Forms.Button
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NomFic As Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NbClasses))
        Me.Button2 = New Windows.Forms.Button(Me.components)
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.IsValeur = New System.Windows.Forms.CheckBox()
        Me.P10 = New System.Windows.Forms.PictureBox()
        Me.P9 = New System.Windows.Forms.PictureBox()
        Me.P8 = New System.Windows.Forms.PictureBox()
        Me.P7 = New System.Windows.Forms.PictureBox()
        Me.P6 = New System.Windows.Forms.PictureBox()
        Me.P5 = New System.Windows.Forms.PictureBox()
        Me.P4 = New System.Windows.Forms.PictureBox()
        Me.P3 = New System.Windows.Forms.PictureBox()
        Me.P2 = New System.Windows.Forms.PictureBox()
        Me.P1 = New System.Windows.Forms.PictureBox()
        Me.P0 = New System.Windows.Forms.PictureBox()
        Me.V10 = New Windows.Forms.TextBoxNumber()
        Me.V9 = New Windows.Forms.TextBoxNumber()
        Me.V8 = New Windows.Forms.TextBoxNumber()
        Me.V7 = New Windows.Forms.TextBoxNumber()
        Me.V6 = New Windows.Forms.TextBoxNumber()
        Me.V5 = New Windows.Forms.TextBoxNumber()
        Me.V4 = New Windows.Forms.TextBoxNumber()
        Me.V3 = New Windows.Forms.TextBoxNumber()
        Me.V2 = New Windows.Forms.TextBoxNumber()
        Me.V1 = New Windows.Forms.TextBoxNumber()
        Me.V0 = New Windows.Forms.TextBoxNumber()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.LV10 = New System.Windows.Forms.Label()
        Me.Q10 = New Windows.Forms.TextBoxNumber()
        Me.LQ10 = New System.Windows.Forms.Label()
        Me.LV9 = New System.Windows.Forms.Label()
        Me.LV8 = New System.Windows.Forms.Label()
        Me.Q9 = New Windows.Forms.TextBoxNumber()
        Me.LQ9 = New System.Windows.Forms.Label()
        Me.Q8 = New Windows.Forms.TextBoxNumber()
        Me.LQ8 = New System.Windows.Forms.Label()
        Me.LV7 = New System.Windows.Forms.Label()
        Me.LV6 = New System.Windows.Forms.Label()
        Me.Q7 = New Windows.Forms.TextBoxNumber()
        Me.LQ7 = New System.Windows.Forms.Label()
        Me.Q6 = New Windows.Forms.TextBoxNumber()
        Me.LQ6 = New System.Windows.Forms.Label()
        Me.LV5 = New System.Windows.Forms.Label()
        Me.LV4 = New System.Windows.Forms.Label()
        Me.Q5 = New Windows.Forms.TextBoxNumber()
        Me.LQ5 = New System.Windows.Forms.Label()
        Me.Q4 = New Windows.Forms.TextBoxNumber()
        Me.LQ4 = New System.Windows.Forms.Label()
        Me.LV3 = New System.Windows.Forms.Label()
        Me.LV2 = New System.Windows.Forms.Label()
        Me.Q3 = New Windows.Forms.TextBoxNumber()
        Me.LQ3 = New System.Windows.Forms.Label()
        Me.Q2 = New Windows.Forms.TextBoxNumber()
        Me.LQ2 = New System.Windows.Forms.Label()
        Me.LV1 = New System.Windows.Forms.Label()
        Me.LV0 = New System.Windows.Forms.Label()
        Me.Q1 = New Windows.Forms.TextBoxNumber()
        Me.LQ1 = New System.Windows.Forms.Label()
        Me.Q0 = New Windows.Forms.TextBoxNumber()
        Me.LQ0 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Moy = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Et = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Var = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.N = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Max = New System.Windows.Forms.Label()
        Me.Min = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Button5 = New Windows.Forms.Button(Me.components)
        Me.IsInvCol = New System.Windows.Forms.CheckBox()
        Me.SchCoul = New Windows.Forms.MyComboBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NomFic = New Windows.Forms.TextBox()
        Me.Button7 = New Windows.Forms.Button(Me.components)
        Me.Button6 = New Windows.Forms.Button(Me.components)
        Me.Dizaine = New Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SchBornes = New Windows.Forms.MyComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Nb = New Windows.Forms.MyNumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New Windows.Forms.Button(Me.components)
        Me.Pas = New Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Button3 = New Windows.Forms.Button(Me.components)
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RAuto = New System.Windows.Forms.CheckBox()
        Me.LookFor = New Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.P10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Dizaine, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox6)
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(850, 472)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(758, 435)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 32)
        Me.Button2.TabIndex = 132
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(662, 435)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 32)
        Me.Button1.TabIndex = 131
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.IsValeur)
        Me.GroupBox1.Controls.Add(Me.P10)
        Me.GroupBox1.Controls.Add(Me.P9)
        Me.GroupBox1.Controls.Add(Me.P8)
        Me.GroupBox1.Controls.Add(Me.P7)
        Me.GroupBox1.Controls.Add(Me.P6)
        Me.GroupBox1.Controls.Add(Me.P5)
        Me.GroupBox1.Controls.Add(Me.P4)
        Me.GroupBox1.Controls.Add(Me.P3)
        Me.GroupBox1.Controls.Add(Me.P2)
        Me.GroupBox1.Controls.Add(Me.P1)
        Me.GroupBox1.Controls.Add(Me.P0)
        Me.GroupBox1.Controls.Add(Me.V10)
        Me.GroupBox1.Controls.Add(Me.V9)
        Me.GroupBox1.Controls.Add(Me.V8)
        Me.GroupBox1.Controls.Add(Me.V7)
        Me.GroupBox1.Controls.Add(Me.V6)
        Me.GroupBox1.Controls.Add(Me.V5)
        Me.GroupBox1.Controls.Add(Me.V4)
        Me.GroupBox1.Controls.Add(Me.V3)
        Me.GroupBox1.Controls.Add(Me.V2)
        Me.GroupBox1.Controls.Add(Me.V1)
        Me.GroupBox1.Controls.Add(Me.V0)
        Me.GroupBox1.Controls.Add(Me.Label30)
        Me.GroupBox1.Controls.Add(Me.Label31)
        Me.GroupBox1.Controls.Add(Me.LV10)
        Me.GroupBox1.Controls.Add(Me.Q10)
        Me.GroupBox1.Controls.Add(Me.LQ10)
        Me.GroupBox1.Controls.Add(Me.LV9)
        Me.GroupBox1.Controls.Add(Me.LV8)
        Me.GroupBox1.Controls.Add(Me.Q9)
        Me.GroupBox1.Controls.Add(Me.LQ9)
        Me.GroupBox1.Controls.Add(Me.Q8)
        Me.GroupBox1.Controls.Add(Me.LQ8)
        Me.GroupBox1.Controls.Add(Me.LV7)
        Me.GroupBox1.Controls.Add(Me.LV6)
        Me.GroupBox1.Controls.Add(Me.Q7)
        Me.GroupBox1.Controls.Add(Me.LQ7)
        Me.GroupBox1.Controls.Add(Me.Q6)
        Me.GroupBox1.Controls.Add(Me.LQ6)
        Me.GroupBox1.Controls.Add(Me.LV5)
        Me.GroupBox1.Controls.Add(Me.LV4)
        Me.GroupBox1.Controls.Add(Me.Q5)
        Me.GroupBox1.Controls.Add(Me.LQ5)
        Me.GroupBox1.Controls.Add(Me.Q4)
        Me.GroupBox1.Controls.Add(Me.LQ4)
        Me.GroupBox1.Controls.Add(Me.LV3)
        Me.GroupBox1.Controls.Add(Me.LV2)
        Me.GroupBox1.Controls.Add(Me.Q3)
        Me.GroupBox1.Controls.Add(Me.LQ3)
        Me.GroupBox1.Controls.Add(Me.Q2)
        Me.GroupBox1.Controls.Add(Me.LQ2)
        Me.GroupBox1.Controls.Add(Me.LV1)
        Me.GroupBox1.Controls.Add(Me.LV0)
        Me.GroupBox1.Controls.Add(Me.Q1)
        Me.GroupBox1.Controls.Add(Me.LQ1)
        Me.GroupBox1.Controls.Add(Me.Q0)
        Me.GroupBox1.Controls.Add(Me.LQ0)
        Me.GroupBox1.Controls.Add(Me.Label54)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(408, 432)
        Me.GroupBox1.TabIndex = 191
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intervalles de 1 à 10"
        '
        'IsValeur
        '
        Me.IsValeur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsValeur.Location = New System.Drawing.Point(264, 16)
        Me.IsValeur.Name = "IsValeur"
        Me.IsValeur.Size = New System.Drawing.Size(136, 16)
        Me.IsValeur.TabIndex = 252
        Me.IsValeur.Text = "Mémoriser les bornes"
        '
        'P10
        '
        Me.P10.BackColor = System.Drawing.Color.White
        Me.P10.Location = New System.Drawing.Point(296, 392)
        Me.P10.Name = "P10"
        Me.P10.Size = New System.Drawing.Size(88, 32)
        Me.P10.TabIndex = 251
        Me.P10.TabStop = False
        '
        'P9
        '
        Me.P9.BackColor = System.Drawing.Color.White
        Me.P9.Location = New System.Drawing.Point(296, 360)
        Me.P9.Name = "P9"
        Me.P9.Size = New System.Drawing.Size(88, 32)
        Me.P9.TabIndex = 250
        Me.P9.TabStop = False
        '
        'P8
        '
        Me.P8.BackColor = System.Drawing.Color.White
        Me.P8.Location = New System.Drawing.Point(296, 328)
        Me.P8.Name = "P8"
        Me.P8.Size = New System.Drawing.Size(88, 32)
        Me.P8.TabIndex = 249
        Me.P8.TabStop = False
        '
        'P7
        '
        Me.P7.BackColor = System.Drawing.Color.White
        Me.P7.Location = New System.Drawing.Point(296, 296)
        Me.P7.Name = "P7"
        Me.P7.Size = New System.Drawing.Size(88, 32)
        Me.P7.TabIndex = 248
        Me.P7.TabStop = False
        '
        'P6
        '
        Me.P6.BackColor = System.Drawing.Color.White
        Me.P6.Location = New System.Drawing.Point(296, 264)
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(88, 32)
        Me.P6.TabIndex = 247
        Me.P6.TabStop = False
        '
        'P5
        '
        Me.P5.BackColor = System.Drawing.Color.White
        Me.P5.Location = New System.Drawing.Point(296, 232)
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(88, 32)
        Me.P5.TabIndex = 246
        Me.P5.TabStop = False
        '
        'P4
        '
        Me.P4.BackColor = System.Drawing.Color.White
        Me.P4.Location = New System.Drawing.Point(296, 200)
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(88, 32)
        Me.P4.TabIndex = 245
        Me.P4.TabStop = False
        '
        'P3
        '
        Me.P3.BackColor = System.Drawing.Color.White
        Me.P3.Location = New System.Drawing.Point(296, 168)
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(88, 32)
        Me.P3.TabIndex = 244
        Me.P3.TabStop = False
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.White
        Me.P2.Location = New System.Drawing.Point(296, 136)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(88, 32)
        Me.P2.TabIndex = 243
        Me.P2.TabStop = False
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.White
        Me.P1.Location = New System.Drawing.Point(296, 104)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(88, 32)
        Me.P1.TabIndex = 242
        Me.P1.TabStop = False
        '
        'P0
        '
        Me.P0.BackColor = System.Drawing.Color.White
        Me.P0.Location = New System.Drawing.Point(296, 72)
        Me.P0.Name = "P0"
        Me.P0.Size = New System.Drawing.Size(88, 32)
        Me.P0.TabIndex = 241
        Me.P0.TabStop = False
        '
        'V10
        '
        Me.V10.BackColor = System.Drawing.Color.White
        Me.V10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V10.Location = New System.Drawing.Point(208, 384)
        Me.V10.Name = "V10"
        Me.V10.Size = New System.Drawing.Size(72, 20)
        Me.V10.TabIndex = 240
        Me.V10.Tag = "Q10"
        '
        'V9
        '
        Me.V9.BackColor = System.Drawing.Color.White
        Me.V9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V9.Location = New System.Drawing.Point(208, 352)
        Me.V9.Name = "V9"
        Me.V9.Size = New System.Drawing.Size(72, 20)
        Me.V9.TabIndex = 239
        Me.V9.Tag = "Q9"
        '
        'V8
        '
        Me.V8.BackColor = System.Drawing.Color.White
        Me.V8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V8.Location = New System.Drawing.Point(208, 320)
        Me.V8.Name = "V8"
        Me.V8.Size = New System.Drawing.Size(72, 20)
        Me.V8.TabIndex = 238
        Me.V8.Tag = "Q8"
        '
        'V7
        '
        Me.V7.BackColor = System.Drawing.Color.White
        Me.V7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V7.Location = New System.Drawing.Point(208, 288)
        Me.V7.Name = "V7"
        Me.V7.Size = New System.Drawing.Size(72, 20)
        Me.V7.TabIndex = 237
        Me.V7.Tag = "Q7"
        '
        'V6
        '
        Me.V6.BackColor = System.Drawing.Color.White
        Me.V6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V6.Location = New System.Drawing.Point(208, 256)
        Me.V6.Name = "V6"
        Me.V6.Size = New System.Drawing.Size(72, 20)
        Me.V6.TabIndex = 236
        Me.V6.Tag = "Q6"
        '
        'V5
        '
        Me.V5.BackColor = System.Drawing.Color.White
        Me.V5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V5.Location = New System.Drawing.Point(208, 224)
        Me.V5.Name = "V5"
        Me.V5.Size = New System.Drawing.Size(72, 20)
        Me.V5.TabIndex = 235
        Me.V5.Tag = "Q5"
        '
        'V4
        '
        Me.V4.BackColor = System.Drawing.Color.White
        Me.V4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V4.Location = New System.Drawing.Point(208, 192)
        Me.V4.Name = "V4"
        Me.V4.Size = New System.Drawing.Size(72, 20)
        Me.V4.TabIndex = 234
        Me.V4.Tag = "Q4"
        '
        'V3
        '
        Me.V3.BackColor = System.Drawing.Color.White
        Me.V3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V3.Location = New System.Drawing.Point(208, 160)
        Me.V3.Name = "V3"
        Me.V3.Size = New System.Drawing.Size(72, 20)
        Me.V3.TabIndex = 233
        Me.V3.Tag = "Q3"
        '
        'V2
        '
        Me.V2.BackColor = System.Drawing.Color.White
        Me.V2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V2.Location = New System.Drawing.Point(208, 128)
        Me.V2.Name = "V2"
        Me.V2.Size = New System.Drawing.Size(72, 20)
        Me.V2.TabIndex = 232
        Me.V2.Tag = "Q2"
        '
        'V1
        '
        Me.V1.BackColor = System.Drawing.Color.White
        Me.V1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V1.Location = New System.Drawing.Point(208, 96)
        Me.V1.Name = "V1"
        Me.V1.Size = New System.Drawing.Size(72, 20)
        Me.V1.TabIndex = 231
        Me.V1.Tag = "Q1"
        '
        'V0
        '
        Me.V0.BackColor = System.Drawing.Color.White
        Me.V0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.V0.Location = New System.Drawing.Point(208, 64)
        Me.V0.Name = "V0"
        Me.V0.Size = New System.Drawing.Size(72, 20)
        Me.V0.TabIndex = 230
        Me.V0.Tag = "Q0"
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(208, 40)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(88, 16)
        Me.Label30.TabIndex = 229
        Me.Label30.Text = "Valeurs"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(56, 40)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(88, 16)
        Me.Label31.TabIndex = 228
        Me.Label31.Text = "Percentiles"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'LV10
        '
        Me.LV10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV10.Location = New System.Drawing.Point(136, 384)
        Me.LV10.Name = "LV10"
        Me.LV10.Size = New System.Drawing.Size(48, 16)
        Me.LV10.TabIndex = 226
        Me.LV10.Tag = "B10"
        Me.LV10.Text = "V10"
        Me.LV10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q10
        '
        Me.Q10.BackColor = System.Drawing.Color.White
        Me.Q10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q10.Location = New System.Drawing.Point(56, 384)
        Me.Q10.Name = "Q10"
        Me.Q10.Size = New System.Drawing.Size(72, 20)
        Me.Q10.TabIndex = 225
        Me.Q10.Tag = "Q10"
        '
        'LQ10
        '
        Me.LQ10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ10.Location = New System.Drawing.Point(0, 384)
        Me.LQ10.Name = "LQ10"
        Me.LQ10.Size = New System.Drawing.Size(40, 16)
        Me.LQ10.TabIndex = 224
        Me.LQ10.Tag = "A10"
        Me.LQ10.Text = "Q10"
        Me.LQ10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV9
        '
        Me.LV9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV9.Location = New System.Drawing.Point(144, 352)
        Me.LV9.Name = "LV9"
        Me.LV9.Size = New System.Drawing.Size(40, 16)
        Me.LV9.TabIndex = 222
        Me.LV9.Tag = "B9"
        Me.LV9.Text = "V9"
        Me.LV9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV8
        '
        Me.LV8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV8.Location = New System.Drawing.Point(144, 320)
        Me.LV8.Name = "LV8"
        Me.LV8.Size = New System.Drawing.Size(40, 16)
        Me.LV8.TabIndex = 220
        Me.LV8.Tag = "B8"
        Me.LV8.Text = "V8"
        Me.LV8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q9
        '
        Me.Q9.BackColor = System.Drawing.Color.White
        Me.Q9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q9.Location = New System.Drawing.Point(56, 352)
        Me.Q9.Name = "Q9"
        Me.Q9.Size = New System.Drawing.Size(72, 20)
        Me.Q9.TabIndex = 219
        Me.Q9.Tag = "Q9"
        '
        'LQ9
        '
        Me.LQ9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ9.Location = New System.Drawing.Point(0, 352)
        Me.LQ9.Name = "LQ9"
        Me.LQ9.Size = New System.Drawing.Size(40, 16)
        Me.LQ9.TabIndex = 218
        Me.LQ9.Tag = "A9"
        Me.LQ9.Text = "Q9"
        Me.LQ9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q8
        '
        Me.Q8.BackColor = System.Drawing.Color.White
        Me.Q8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q8.Location = New System.Drawing.Point(56, 320)
        Me.Q8.Name = "Q8"
        Me.Q8.Size = New System.Drawing.Size(72, 20)
        Me.Q8.TabIndex = 217
        Me.Q8.Tag = "Q8"
        '
        'LQ8
        '
        Me.LQ8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ8.Location = New System.Drawing.Point(0, 320)
        Me.LQ8.Name = "LQ8"
        Me.LQ8.Size = New System.Drawing.Size(40, 16)
        Me.LQ8.TabIndex = 216
        Me.LQ8.Tag = "A8"
        Me.LQ8.Text = "Q8"
        Me.LQ8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV7
        '
        Me.LV7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV7.Location = New System.Drawing.Point(144, 288)
        Me.LV7.Name = "LV7"
        Me.LV7.Size = New System.Drawing.Size(40, 16)
        Me.LV7.TabIndex = 214
        Me.LV7.Tag = "B7"
        Me.LV7.Text = "V7"
        Me.LV7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV6
        '
        Me.LV6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV6.Location = New System.Drawing.Point(144, 256)
        Me.LV6.Name = "LV6"
        Me.LV6.Size = New System.Drawing.Size(40, 16)
        Me.LV6.TabIndex = 212
        Me.LV6.Tag = "B6"
        Me.LV6.Text = "V6"
        Me.LV6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q7
        '
        Me.Q7.BackColor = System.Drawing.Color.White
        Me.Q7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q7.Location = New System.Drawing.Point(56, 288)
        Me.Q7.Name = "Q7"
        Me.Q7.Size = New System.Drawing.Size(72, 20)
        Me.Q7.TabIndex = 211
        Me.Q7.Tag = "Q7"
        '
        'LQ7
        '
        Me.LQ7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ7.Location = New System.Drawing.Point(0, 288)
        Me.LQ7.Name = "LQ7"
        Me.LQ7.Size = New System.Drawing.Size(40, 16)
        Me.LQ7.TabIndex = 210
        Me.LQ7.Tag = "A7"
        Me.LQ7.Text = "Q7"
        Me.LQ7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q6
        '
        Me.Q6.BackColor = System.Drawing.Color.White
        Me.Q6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q6.Location = New System.Drawing.Point(56, 256)
        Me.Q6.Name = "Q6"
        Me.Q6.Size = New System.Drawing.Size(72, 20)
        Me.Q6.TabIndex = 209
        Me.Q6.Tag = "Q6"
        '
        'LQ6
        '
        Me.LQ6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ6.Location = New System.Drawing.Point(0, 256)
        Me.LQ6.Name = "LQ6"
        Me.LQ6.Size = New System.Drawing.Size(40, 16)
        Me.LQ6.TabIndex = 208
        Me.LQ6.Tag = "A6"
        Me.LQ6.Text = "Q6"
        Me.LQ6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV5
        '
        Me.LV5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV5.Location = New System.Drawing.Point(144, 224)
        Me.LV5.Name = "LV5"
        Me.LV5.Size = New System.Drawing.Size(40, 16)
        Me.LV5.TabIndex = 206
        Me.LV5.Tag = "B5"
        Me.LV5.Text = "V5"
        Me.LV5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV4
        '
        Me.LV4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV4.Location = New System.Drawing.Point(144, 192)
        Me.LV4.Name = "LV4"
        Me.LV4.Size = New System.Drawing.Size(40, 16)
        Me.LV4.TabIndex = 204
        Me.LV4.Tag = "B4"
        Me.LV4.Text = "V4"
        Me.LV4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q5
        '
        Me.Q5.BackColor = System.Drawing.Color.White
        Me.Q5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q5.Location = New System.Drawing.Point(56, 224)
        Me.Q5.Name = "Q5"
        Me.Q5.Size = New System.Drawing.Size(72, 20)
        Me.Q5.TabIndex = 203
        Me.Q5.Tag = "Q5"
        '
        'LQ5
        '
        Me.LQ5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ5.Location = New System.Drawing.Point(0, 224)
        Me.LQ5.Name = "LQ5"
        Me.LQ5.Size = New System.Drawing.Size(40, 16)
        Me.LQ5.TabIndex = 202
        Me.LQ5.Tag = "A5"
        Me.LQ5.Text = "Q5"
        Me.LQ5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q4
        '
        Me.Q4.BackColor = System.Drawing.Color.White
        Me.Q4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q4.Location = New System.Drawing.Point(56, 192)
        Me.Q4.Name = "Q4"
        Me.Q4.Size = New System.Drawing.Size(72, 20)
        Me.Q4.TabIndex = 201
        Me.Q4.Tag = "Q4"
        '
        'LQ4
        '
        Me.LQ4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ4.Location = New System.Drawing.Point(0, 192)
        Me.LQ4.Name = "LQ4"
        Me.LQ4.Size = New System.Drawing.Size(40, 16)
        Me.LQ4.TabIndex = 200
        Me.LQ4.Tag = "A4"
        Me.LQ4.Text = "Q4"
        Me.LQ4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV3
        '
        Me.LV3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV3.Location = New System.Drawing.Point(144, 160)
        Me.LV3.Name = "LV3"
        Me.LV3.Size = New System.Drawing.Size(40, 16)
        Me.LV3.TabIndex = 198
        Me.LV3.Tag = "B3"
        Me.LV3.Text = "V3"
        Me.LV3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV2
        '
        Me.LV2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV2.Location = New System.Drawing.Point(144, 128)
        Me.LV2.Name = "LV2"
        Me.LV2.Size = New System.Drawing.Size(40, 16)
        Me.LV2.TabIndex = 196
        Me.LV2.Tag = "B2"
        Me.LV2.Text = "V2"
        Me.LV2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q3
        '
        Me.Q3.BackColor = System.Drawing.Color.White
        Me.Q3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q3.Location = New System.Drawing.Point(56, 160)
        Me.Q3.Name = "Q3"
        Me.Q3.Size = New System.Drawing.Size(72, 20)
        Me.Q3.TabIndex = 195
        Me.Q3.Tag = "Q3"
        '
        'LQ3
        '
        Me.LQ3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ3.Location = New System.Drawing.Point(0, 160)
        Me.LQ3.Name = "LQ3"
        Me.LQ3.Size = New System.Drawing.Size(40, 16)
        Me.LQ3.TabIndex = 194
        Me.LQ3.Tag = "A3"
        Me.LQ3.Text = "Q3"
        Me.LQ3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q2
        '
        Me.Q2.BackColor = System.Drawing.Color.White
        Me.Q2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q2.Location = New System.Drawing.Point(56, 128)
        Me.Q2.Name = "Q2"
        Me.Q2.Size = New System.Drawing.Size(72, 20)
        Me.Q2.TabIndex = 193
        Me.Q2.Tag = "Q2"
        '
        'LQ2
        '
        Me.LQ2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ2.Location = New System.Drawing.Point(0, 128)
        Me.LQ2.Name = "LQ2"
        Me.LQ2.Size = New System.Drawing.Size(40, 16)
        Me.LQ2.TabIndex = 192
        Me.LQ2.Tag = "A2"
        Me.LQ2.Text = "Q2"
        Me.LQ2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV1
        '
        Me.LV1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV1.Location = New System.Drawing.Point(144, 96)
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(40, 16)
        Me.LV1.TabIndex = 190
        Me.LV1.Tag = "B1"
        Me.LV1.Text = "V1"
        Me.LV1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LV0
        '
        Me.LV0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV0.Location = New System.Drawing.Point(144, 64)
        Me.LV0.Name = "LV0"
        Me.LV0.Size = New System.Drawing.Size(40, 16)
        Me.LV0.TabIndex = 188
        Me.LV0.Tag = "B0"
        Me.LV0.Text = "V0"
        Me.LV0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q1
        '
        Me.Q1.BackColor = System.Drawing.Color.White
        Me.Q1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q1.Location = New System.Drawing.Point(56, 96)
        Me.Q1.Name = "Q1"
        Me.Q1.Size = New System.Drawing.Size(72, 20)
        Me.Q1.TabIndex = 187
        Me.Q1.Tag = "Q1"
        '
        'LQ1
        '
        Me.LQ1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ1.Location = New System.Drawing.Point(0, 96)
        Me.LQ1.Name = "LQ1"
        Me.LQ1.Size = New System.Drawing.Size(40, 16)
        Me.LQ1.TabIndex = 186
        Me.LQ1.Tag = "A1"
        Me.LQ1.Text = "Q1"
        Me.LQ1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Q0
        '
        Me.Q0.BackColor = System.Drawing.Color.White
        Me.Q0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Q0.Location = New System.Drawing.Point(56, 64)
        Me.Q0.Name = "Q0"
        Me.Q0.Size = New System.Drawing.Size(72, 20)
        Me.Q0.TabIndex = 185
        Me.Q0.Tag = "Q0"
        '
        'LQ0
        '
        Me.LQ0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LQ0.Location = New System.Drawing.Point(0, 64)
        Me.LQ0.Name = "LQ0"
        Me.LQ0.Size = New System.Drawing.Size(40, 16)
        Me.LQ0.TabIndex = 184
        Me.LQ0.Tag = "A0"
        Me.LQ0.Text = "Q0"
        Me.LQ0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label54
        '
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.Location = New System.Drawing.Point(112, 16)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(128, 16)
        Me.Label54.TabIndex = 183
        Me.Label54.Text = "Liste des bornes"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Moy)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Et)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Var)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.N)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Max)
        Me.GroupBox2.Controls.Add(Me.Min)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(422, 198)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(424, 104)
        Me.GroupBox2.TabIndex = 193
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Statistiques de l'échantillon"
        '
        'Moy
        '
        Me.Moy.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Moy.Location = New System.Drawing.Point(272, 48)
        Me.Moy.Name = "Moy"
        Me.Moy.Size = New System.Drawing.Size(122, 16)
        Me.Moy.TabIndex = 60
        Me.Moy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(208, 48)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 16)
        Me.Label14.TabIndex = 59
        Me.Label14.Text = "Moyenne"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Et
        '
        Me.Et.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Et.Location = New System.Drawing.Point(272, 72)
        Me.Et.Name = "Et"
        Me.Et.Size = New System.Drawing.Size(122, 16)
        Me.Et.TabIndex = 58
        Me.Et.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(200, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(64, 16)
        Me.Label12.TabIndex = 57
        Me.Label12.Text = "Ecart-type"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Var
        '
        Me.Var.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Var.Location = New System.Drawing.Point(272, 24)
        Me.Var.Name = "Var"
        Me.Var.Size = New System.Drawing.Size(122, 16)
        Me.Var.TabIndex = 56
        Me.Var.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(208, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 55
        Me.Label6.Text = "Variance"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'N
        '
        Me.N.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N.Location = New System.Drawing.Point(72, 72)
        Me.N.Name = "N"
        Me.N.Size = New System.Drawing.Size(122, 16)
        Me.N.TabIndex = 54
        Me.N.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.TabIndex = 53
        Me.Label3.Text = "N"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Max
        '
        Me.Max.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Max.Location = New System.Drawing.Point(72, 48)
        Me.Max.Name = "Max"
        Me.Max.Size = New System.Drawing.Size(122, 16)
        Me.Max.TabIndex = 50
        Me.Max.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Min
        '
        Me.Min.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Min.Location = New System.Drawing.Point(72, 24)
        Me.Min.Name = "Min"
        Me.Min.Size = New System.Drawing.Size(122, 16)
        Me.Min.TabIndex = 49
        Me.Min.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "Maximum"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 45
        Me.Label11.Text = "Minimum"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.RadioButton6)
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        Me.GroupBox3.Controls.Add(Me.RadioButton4)
        Me.GroupBox3.Controls.Add(Me.RadioButton3)
        Me.GroupBox3.Controls.Add(Me.RadioButton2)
        Me.GroupBox3.Controls.Add(Me.RadioButton1)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.IsInvCol)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(422, 106)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(424, 86)
        Me.GroupBox3.TabIndex = 194
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Couleurs"
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(299, 16)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(69, 17)
        Me.RadioButton6.TabIndex = 197
        Me.RadioButton6.Text = "Fleches"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(299, 62)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(118, 17)
        Me.RadioButton5.TabIndex = 196
        Me.RadioButton5.Text = "Texte Etiquettes"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(299, 39)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(114, 17)
        Me.RadioButton4.TabIndex = 195
        Me.RadioButton4.Text = "Fond Etiquettes"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(299, 17)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(75, 17)
        Me.RadioButton3.TabIndex = 193
        Me.RadioButton3.Text = "Bordures"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(329, 17)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(60, 17)
        Me.RadioButton2.TabIndex = 192
        Me.RadioButton2.Text = "Puces"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(300, 17)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(74, 17)
        Me.RadioButton1.TabIndex = 191
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "Couleurs"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.IconFile = "Palette"
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(193, 16)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(94, 64)
        Me.Button5.TabIndex = 190
        Me.Button5.Text = "Créer un nouveau shéma"
        Me.Button5.Texte = Nothing
        '
        'IsInvCol
        '
        Me.IsInvCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsInvCol.Location = New System.Drawing.Point(6, 63)
        Me.IsInvCol.Name = "IsInvCol"
        Me.IsInvCol.Size = New System.Drawing.Size(152, 16)
        Me.IsInvCol.TabIndex = 189
        Me.IsInvCol.Text = "Inverser les couleurs"
        '
        'SchCoul
        '
        Me.SchCoul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchCoul.Location = New System.Drawing.Point(6, 19)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 188
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.NomFic)
        Me.GroupBox4.Controls.Add(Me.Button7)
        Me.GroupBox4.Controls.Add(Me.Button6)
        Me.GroupBox4.Controls.Add(Me.Dizaine)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.SchBornes)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Nb)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(423, 12)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(424, 92)
        Me.GroupBox4.TabIndex = 195
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Gestion des intervalles"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(144, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(112, 16)
        Me.Label1.TabIndex = 199
        Me.Label1.Text = "Nom"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(144, 28)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(128, 24)
        Me.NomFic.TabIndex = 200
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button7.IconFile = ""
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(318, 40)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(99, 24)
        Me.Button7.TabIndex = 198
        Me.Button7.Text = "Supprimer"
        Me.Button7.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.IconFile = "SaveAs"
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = ""
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(321, 12)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(95, 24)
        Me.Button6.TabIndex = 197
        Me.Button6.Text = "Sauvegarder"
        Me.Button6.Texte = Nothing
        '
        'Dizaine
        '
        Me.Dizaine.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Dizaine.Location = New System.Drawing.Point(184, 64)
        Me.Dizaine.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.Dizaine.Name = "Dizaine"
        Me.Dizaine.Size = New System.Drawing.Size(48, 20)
        Me.Dizaine.TabIndex = 196
        Me.Dizaine.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(232, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 195
        Me.Label5.Text = "Page"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchBornes
        '
        Me.SchBornes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchBornes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchBornes.Images = CType(resources.GetObject("SchBornes.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchBornes.Location = New System.Drawing.Point(16, 32)
        Me.SchBornes.Name = "SchBornes"
        Me.SchBornes.ShowText = True
        Me.SchBornes.Size = New System.Drawing.Size(112, 21)
        Me.SchBornes.TabIndex = 194
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 16)
        Me.Label7.TabIndex = 193
        Me.Label7.Text = "Type d'intervalles"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Nb
        '
        Me.Nb.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Nb.Location = New System.Drawing.Point(16, 63)
        Me.Nb.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Nb.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Nb.Name = "Nb"
        Me.Nb.Size = New System.Drawing.Size(48, 20)
        Me.Nb.TabIndex = 192
        Me.Nb.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(64, 63)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 16)
        Me.Label8.TabIndex = 191
        Me.Label8.Text = "Nombre d'intervalles"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.Button4)
        Me.GroupBox5.Controls.Add(Me.Pas)
        Me.GroupBox5.Controls.Add(Me.Label33)
        Me.GroupBox5.Controls.Add(Me.Button3)
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(422, 312)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(424, 60)
        Me.GroupBox5.TabIndex = 196
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Intervalles automatiques"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.IconFile = ""
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(126, 21)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(136, 35)
        Me.Button4.TabIndex = 149
        Me.Button4.Text = "Pas constant (sur les valeurs)"
        Me.Button4.Texte = Nothing
        '
        'Pas
        '
        Me.Pas.BackColor = System.Drawing.Color.White
        Me.Pas.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Pas.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Pas.Lines = New String(-1) {}
        Me.Pas.Location = New System.Drawing.Point(7, 36)
        Me.Pas.Name = "Pas"
        Me.Pas.Size = New System.Drawing.Size(96, 20)
        Me.Pas.TabIndex = 148
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label33.Location = New System.Drawing.Point(6, 16)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(114, 17)
        Me.Label33.TabIndex = 146
        Me.Label33.Text = "Pas des intervalles"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.IconFile = ""
        Me.Button3.ImageString = ""
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(275, 21)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(132, 35)
        Me.Button3.TabIndex = 145
        Me.Button3.Text = "Nombre d'éléments identiques"
        Me.Button3.Texte = Nothing
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.RAuto)
        Me.GroupBox6.Controls.Add(Me.LookFor)
        Me.GroupBox6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox6.Location = New System.Drawing.Point(421, 374)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(425, 55)
        Me.GroupBox6.TabIndex = 197
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Saisie des valeurs"
        '
        'RAuto
        '
        Me.RAuto.Checked = True
        Me.RAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RAuto.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RAuto.Location = New System.Drawing.Point(6, 17)
        Me.RAuto.Name = "RAuto"
        Me.RAuto.Size = New System.Drawing.Size(248, 32)
        Me.RAuto.TabIndex = 190
        Me.RAuto.Text = "Rechercher les percentiles automatiquement"
        '
        'LookFor
        '
        Me.LookFor.Back = Nothing
        Me.LookFor.Bord = Nothing
        Me.LookFor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LookFor.IconFile = "Find"
        Me.LookFor.Image = CType(resources.GetObject("LookFor.Image"), System.Drawing.Image)
        Me.LookFor.ImageString = "Lunettes"
        Me.LookFor.IsBack = False
        Me.LookFor.IsBord = False
        Me.LookFor.IsTexte = False
        Me.LookFor.Location = New System.Drawing.Point(260, 8)
        Me.LookFor.Name = "LookFor"
        Me.LookFor.Size = New System.Drawing.Size(153, 41)
        Me.LookFor.TabIndex = 189
        Me.LookFor.Text = "Rechercher les percentiles associés aux valeurs"
        Me.LookFor.Texte = Nothing
        Me.LookFor.Visible = False
        '
        'NbClasses
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(850, 472)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "NbClasses"
        Me.Text = "Discrétisation en classes, création des intervalles"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.P10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.Dizaine, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
