Partial Class DiagFonc
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TP1 As System.Windows.Forms.TabPage
    Friend WithEvents MinMax1 As MinMax
    Friend WithEvents Fonc As Selrazo.Windows.Forms.TextBox
    Friend WithEvents TP2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Titre As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LLAB As System.Windows.Forms.RadioButton
    Friend WithEvents VLab As System.Windows.Forms.RadioButton
    Friend WithEvents Lab As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LLABY As System.Windows.Forms.RadioButton
    Friend WithEvents VLABY As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents QY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LABY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GLX As System.Windows.Forms.GroupBox
    Friend WithEvents LLABX As System.Windows.Forms.RadioButton
    Friend WithEvents VLABX As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents QX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LABX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GR As GraphControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Pas As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents T As Selrazo.Editeur.EditeurControl_old
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents T2 As Selrazo.Editeur.EditeurControl_old
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents FLabY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FLabX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents FLab As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TP1 = New System.Windows.Forms.TabPage()
        Me.T = New Selrazo.Editeur.EditeurControl_old()
        Me.T2 = New Selrazo.Editeur.EditeurControl_old()
        Me.Pas = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MinMax1 = New Selrazo.Graph.MinMax()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Fonc = New Selrazo.Windows.Forms.TextBox()
        Me.TP2 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Titre = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LLAB = New System.Windows.Forms.RadioButton()
        Me.VLab = New System.Windows.Forms.RadioButton()
        Me.Lab = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LLABY = New System.Windows.Forms.RadioButton()
        Me.VLABY = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.QY = New Selrazo.Windows.Forms.TextBox()
        Me.LABY = New Selrazo.Windows.Forms.TextBox()
        Me.GLX = New System.Windows.Forms.GroupBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LLABX = New System.Windows.Forms.RadioButton()
        Me.VLABX = New System.Windows.Forms.RadioButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.QX = New Selrazo.Windows.Forms.TextBox()
        Me.LABX = New Selrazo.Windows.Forms.TextBox()
        Me.GR = New Selrazo.Graph.GraphControl()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.FLabY = New Selrazo.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.FLabX = New Selrazo.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.FLab = New Selrazo.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TP1.SuspendLayout()
        Me.TP2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GLX.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TP1)
        Me.TabControl1.Controls.Add(Me.TP2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 152)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(760, 264)
        Me.TabControl1.TabIndex = 20
        '
        'TP1
        '
        Me.TP1.Controls.Add(Me.T)
        Me.TP1.Controls.Add(Me.T2)
        Me.TP1.Controls.Add(Me.Pas)
        Me.TP1.Controls.Add(Me.Label2)
        Me.TP1.Controls.Add(Me.MinMax1)
        Me.TP1.Controls.Add(Me.Label1)
        Me.TP1.Controls.Add(Me.Fonc)
        Me.TP1.Location = New System.Drawing.Point(4, 22)
        Me.TP1.Name = "TP1"
        Me.TP1.Size = New System.Drawing.Size(752, 238)
        Me.TP1.TabIndex = 0
        Me.TP1.Text = "Fonctions"
        '
        'T
        '
        Me.T.AllowDrop = True
        Me.T.BackColor = System.Drawing.Color.MistyRose
        Me.T.Dock = System.Windows.Forms.DockStyle.Right
        Me.T.Enabled = False
        Me.T.Location = New System.Drawing.Point(328, 0)
        Me.T.Name = "T"
        Me.T.Size = New System.Drawing.Size(8, 238)
        Me.T.TabIndex = 37
        Me.T.TabStop = False
        '
        'T2
        '
        Me.T2.AllowDrop = True
        Me.T2.Dock = System.Windows.Forms.DockStyle.Right
        Me.T2.Location = New System.Drawing.Point(336, 0)
        Me.T2.Name = "T2"
        Me.T2.Size = New System.Drawing.Size(416, 238)
        Me.T2.TabIndex = 36
        Me.T2.TabStop = False
        '
        'Pas
        '
        Me.Pas.BackColor = System.Drawing.Color.White
        Me.Pas.Location = New System.Drawing.Point(64, 200)
        Me.Pas.Name = "Pas"
        Me.Pas.Size = New System.Drawing.Size(40, 20)
        Me.Pas.TabIndex = 35
        Me.Pas.TabStop = False
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label2.Location = New System.Drawing.Point(24, 200)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 16)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Pas"
        '
        'MinMax1
        '
        Me.MinMax1.Location = New System.Drawing.Point(16, 112)
        Me.MinMax1.Name = "MinMax1"
        Me.MinMax1.Size = New System.Drawing.Size(136, 80)
        Me.MinMax1.TabIndex = 33
        Me.MinMax1.TabStop = False
        Me.MinMax1.XMax = CType(0, Single)
        Me.MinMax1.XMin = CType(0, Single)
        Me.MinMax1.YMax = CType(0, Single)
        Me.MinMax1.YMin = CType(0, Single)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 32)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Fonctions (une par ligne)   Ex: Y=2*X"
        '
        'Fonc
        '
        Me.Fonc.AllowDrop = True
        Me.Fonc.BackColor = System.Drawing.Color.White
        Me.Fonc.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Fonc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fonc.Lines = New String(-1) {}
        Me.Fonc.Location = New System.Drawing.Point(16, 40)
        Me.Fonc.Multiline = True
        Me.Fonc.Name = "Fonc"
        Me.Fonc.Size = New System.Drawing.Size(168, 72)
        Me.Fonc.TabIndex = 30
        '
        'TP2
        '
        Me.TP2.Controls.Add(Me.GroupBox3)
        Me.TP2.Controls.Add(Me.GroupBox2)
        Me.TP2.Controls.Add(Me.GroupBox1)
        Me.TP2.Controls.Add(Me.GLX)
        Me.TP2.Location = New System.Drawing.Point(4, 22)
        Me.TP2.Name = "TP2"
        Me.TP2.Size = New System.Drawing.Size(752, 238)
        Me.TP2.TabIndex = 1
        Me.TP2.Text = "Labels"
        Me.TP2.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Titre)
        Me.GroupBox3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(232, 136)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 88)
        Me.GroupBox3.TabIndex = 44
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Titre"
        '
        'Titre
        '
        Me.Titre.AllowDrop = True
        Me.Titre.BackColor = System.Drawing.Color.White
        Me.Titre.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Titre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Titre.Lines = New String(-1) {}
        Me.Titre.Location = New System.Drawing.Point(12, 24)
        Me.Titre.Multiline = True
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(188, 56)
        Me.Titre.TabIndex = 46
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FLab)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.LLAB)
        Me.GroupBox2.Controls.Add(Me.VLab)
        Me.GroupBox2.Controls.Add(Me.Lab)
        Me.GroupBox2.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(232, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 120)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Labels"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 40)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(24, 24)
        Me.Button7.TabIndex = 144
        Me.Button7.Text = ">"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 48)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "ex de liste:                      x1,y1,Text1$x2,y2,Text2"
        '
        'LLAB
        '
        Me.LLAB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LLAB.Location = New System.Drawing.Point(144, 24)
        Me.LLAB.Name = "LLAB"
        Me.LLAB.Size = New System.Drawing.Size(56, 16)
        Me.LLAB.TabIndex = 50
        Me.LLAB.Text = "Liste"
        '
        'VLab
        '
        Me.VLab.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VLab.Location = New System.Drawing.Point(16, 24)
        Me.VLab.Name = "VLab"
        Me.VLab.Size = New System.Drawing.Size(56, 16)
        Me.VLab.TabIndex = 49
        Me.VLab.Text = "Var"
        '
        'Lab
        '
        Me.Lab.AllowDrop = True
        Me.Lab.BackColor = System.Drawing.Color.White
        Me.Lab.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Lab.Lines = New String(-1) {}
        Me.Lab.Location = New System.Drawing.Point(40, 40)
        Me.Lab.Name = "Lab"
        Me.Lab.Size = New System.Drawing.Size(160, 23)
        Me.Lab.TabIndex = 46
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FLabY)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Controls.Add(Me.LLABY)
        Me.GroupBox1.Controls.Add(Me.VLABY)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.QY)
        Me.GroupBox1.Controls.Add(Me.LABY)
        Me.GroupBox1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(16, 112)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 112)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Labels des ordonnées"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 24)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(24, 24)
        Me.Button6.TabIndex = 144
        Me.Button6.Text = ">"
        '
        'LLABY
        '
        Me.LLABY.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LLABY.Location = New System.Drawing.Point(140, 37)
        Me.LLABY.Name = "LLABY"
        Me.LLABY.Size = New System.Drawing.Size(56, 16)
        Me.LLABY.TabIndex = 50
        Me.LLABY.Text = "Liste"
        '
        'VLABY
        '
        Me.VLABY.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VLABY.Location = New System.Drawing.Point(140, 13)
        Me.VLABY.Name = "VLABY"
        Me.VLABY.Size = New System.Drawing.Size(56, 16)
        Me.VLABY.TabIndex = 49
        Me.VLABY.Text = "Var"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(8, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(120, 16)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "Valeurs du quadrillage"
        '
        'QY
        '
        Me.QY.AllowDrop = True
        Me.QY.BackColor = System.Drawing.Color.White
        Me.QY.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QY.Lines = New String(-1) {}
        Me.QY.Location = New System.Drawing.Point(8, 72)
        Me.QY.Name = "QY"
        Me.QY.Size = New System.Drawing.Size(120, 23)
        Me.QY.TabIndex = 47
        '
        'LABY
        '
        Me.LABY.AllowDrop = True
        Me.LABY.BackColor = System.Drawing.Color.White
        Me.LABY.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LABY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LABY.Lines = New String(-1) {}
        Me.LABY.Location = New System.Drawing.Point(40, 24)
        Me.LABY.Name = "LABY"
        Me.LABY.Size = New System.Drawing.Size(88, 23)
        Me.LABY.TabIndex = 46
        '
        'GLX
        '
        Me.GLX.Controls.Add(Me.FLabX)
        Me.GLX.Controls.Add(Me.Label11)
        Me.GLX.Controls.Add(Me.Button5)
        Me.GLX.Controls.Add(Me.LLABX)
        Me.GLX.Controls.Add(Me.VLABX)
        Me.GLX.Controls.Add(Me.Label8)
        Me.GLX.Controls.Add(Me.QX)
        Me.GLX.Controls.Add(Me.LABX)
        Me.GLX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GLX.Location = New System.Drawing.Point(16, 8)
        Me.GLX.Name = "GLX"
        Me.GLX.Size = New System.Drawing.Size(208, 104)
        Me.GLX.TabIndex = 41
        Me.GLX.TabStop = False
        Me.GLX.Text = "Labels des abscisses"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(8, 24)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(24, 24)
        Me.Button5.TabIndex = 143
        Me.Button5.Text = ">"
        '
        'LLABX
        '
        Me.LLABX.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LLABX.Location = New System.Drawing.Point(136, 40)
        Me.LLABX.Name = "LLABX"
        Me.LLABX.Size = New System.Drawing.Size(56, 16)
        Me.LLABX.TabIndex = 45
        Me.LLABX.Text = "Liste"
        '
        'VLABX
        '
        Me.VLABX.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VLABX.Location = New System.Drawing.Point(136, 16)
        Me.VLABX.Name = "VLABX"
        Me.VLABX.Size = New System.Drawing.Size(56, 16)
        Me.VLABX.TabIndex = 44
        Me.VLABX.Text = "Var"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 16)
        Me.Label8.TabIndex = 43
        Me.Label8.Text = "Valeurs du quadrillage"
        '
        'QX
        '
        Me.QX.AllowDrop = True
        Me.QX.BackColor = System.Drawing.Color.White
        Me.QX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QX.Lines = New String(-1) {}
        Me.QX.Location = New System.Drawing.Point(8, 72)
        Me.QX.Name = "QX"
        Me.QX.Size = New System.Drawing.Size(120, 23)
        Me.QX.TabIndex = 42
        '
        'LABX
        '
        Me.LABX.AllowDrop = True
        Me.LABX.BackColor = System.Drawing.Color.White
        Me.LABX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LABX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LABX.Lines = New String(-1) {}
        Me.LABX.Location = New System.Drawing.Point(40, 24)
        Me.LABX.Name = "LABX"
        Me.LABX.Size = New System.Drawing.Size(88, 23)
        Me.LABX.TabIndex = 41
        '
        'GR
        '
        Me.GR.AllowDrop = True
        Me.GR.Location = New System.Drawing.Point(0, 0)
        Me.GR.Name = "GR"
        Me.GR.Size = New System.Drawing.Size(344, 152)
        Me.GR.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(376, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(392, 144)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Vous pouvez écrire du texte dans la fenêtre Fonctions (une fonction par ligne. A " & _
            "chaque retour à la ligne, le texte généré pour créér les fonctions apparaît dans " & _
            "l'éditeur placé à côté. Vous pouvez ensuite modifier les couleurs et la largeur " & _
            "des objets du graphique en double-cliquant dessus. Les différents labels ne seron" & _
            "t pris en compte que si les cases correspondantes sont remplies. Pour les labels " & _
            "les listes de valeurs doivent être séparées par des virgules. Il est possible de " & _
            "saisir du macro langage. Ex: %For i=1 %to 5 %Step 2; &i, %Next; 7"
        '
        'FLabY
        '
        Me.FLabY.AllowDrop = True
        Me.FLabY.BackColor = System.Drawing.Color.White
        Me.FLabY.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FLabY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FLabY.Lines = New String(-1) {}
        Me.FLabY.Location = New System.Drawing.Point(144, 72)
        Me.FLabY.Name = "FLabY"
        Me.FLabY.Size = New System.Drawing.Size(56, 23)
        Me.FLabY.TabIndex = 149
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(144, 56)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 148
        Me.Label12.Text = "Format"
        '
        'FLabX
        '
        Me.FLabX.AllowDrop = True
        Me.FLabX.BackColor = System.Drawing.Color.White
        Me.FLabX.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FLabX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FLabX.Lines = New String(-1) {}
        Me.FLabX.Location = New System.Drawing.Point(144, 72)
        Me.FLabX.Name = "FLabX"
        Me.FLabX.Size = New System.Drawing.Size(56, 23)
        Me.FLabX.TabIndex = 147
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(144, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 146
        Me.Label11.Text = "Format"
        '
        'FLab
        '
        Me.FLab.AllowDrop = True
        Me.FLab.BackColor = System.Drawing.Color.White
        Me.FLab.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FLab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FLab.Lines = New String(-1) {}
        Me.FLab.Location = New System.Drawing.Point(136, 88)
        Me.FLab.Name = "FLab"
        Me.FLab.Size = New System.Drawing.Size(56, 23)
        Me.FLab.TabIndex = 149
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(136, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 148
        Me.Label13.Text = "Format"
        '
        'DiagFonc
        '
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GR)
        Me.Name = "DiagFonc"
        Me.Size = New System.Drawing.Size(784, 424)
        Me.TabControl1.ResumeLayout(False)
        Me.TP1.ResumeLayout(False)
        Me.TP2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GLX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
