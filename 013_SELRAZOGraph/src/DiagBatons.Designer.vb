Partial Class DiagBatons
    Inherits System.Windows.Forms.UserControl

    'La méthode substituée Dispose du composant pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de Composants
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GR As GraphControl
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TP1 As System.Windows.Forms.TabPage
    Friend WithEvents TP2 As System.Windows.Forms.TabPage
    Friend WithEvents FONC As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Typ As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents PCT As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Group As Selrazo.Windows.Forms.TextBox
    Friend WithEvents MinMax1 As MinMax
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Absc As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LVOrdo As Selrazo.Windows.Forms.ListView
    Friend WithEvents GLX As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents QX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LABX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents VLABX As System.Windows.Forms.RadioButton
    Friend WithEvents LLABX As System.Windows.Forms.RadioButton
    Friend WithEvents LLABY As System.Windows.Forms.RadioButton
    Friend WithEvents VLABY As System.Windows.Forms.RadioButton
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents QY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LABY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LLAB As System.Windows.Forms.RadioButton
    Friend WithEvents VLab As System.Windows.Forms.RadioButton
    Friend WithEvents Lab As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Titre As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents FLabX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents FLabY As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents FLab As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents IsCentre As System.Windows.Forms.CheckBox
    'REMARQUE : la procédure suivante est requise par le Concepteur de Composants
    'Elle peut être modifiée à l'aide du Concepteur de Composants.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TP1 = New System.Windows.Forms.TabPage
        Me.MinMax1 = New Selrazo.Graph.MinMax
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FONC = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Typ = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.PCT = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Group = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Absc = New Selrazo.Windows.Forms.TextBox
        Me.LVOrdo = New Selrazo.Windows.Forms.ListView
        Me.TP2 = New System.Windows.Forms.TabPage
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Titre = New Selrazo.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.IsCentre = New System.Windows.Forms.CheckBox
        Me.FLab = New Selrazo.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label
        Me.LLAB = New System.Windows.Forms.RadioButton
        Me.VLab = New System.Windows.Forms.RadioButton
        Me.Lab = New Selrazo.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.FLabY = New Selrazo.Windows.Forms.TextBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LLABY = New System.Windows.Forms.RadioButton
        Me.VLABY = New System.Windows.Forms.RadioButton
        Me.Label9 = New System.Windows.Forms.Label
        Me.QY = New Selrazo.Windows.Forms.TextBox
        Me.LABY = New Selrazo.Windows.Forms.TextBox
        Me.GLX = New System.Windows.Forms.GroupBox
        Me.FLabX = New Selrazo.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LLABX = New System.Windows.Forms.RadioButton
        Me.VLABX = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.QX = New Selrazo.Windows.Forms.TextBox
        Me.LABX = New Selrazo.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.GR = New Selrazo.Graph.GraphControl
        Me.TabControl1.SuspendLayout()
        Me.TP1.SuspendLayout()
        CType(Me.PCT, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TP1.Controls.Add(Me.MinMax1)
        Me.TabControl1.Location = New System.Drawing.Point(8, 152)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(456, 264)
        Me.TabControl1.TabIndex = 17
        '
        'TP1
        '
        Me.TP1.Controls.Add(Me.Button4)
        Me.TP1.Controls.Add(Me.Button3)
        Me.TP1.Controls.Add(Me.Button2)
        Me.TP1.Controls.Add(Me.Button1)
        Me.TP1.Controls.Add(Me.FONC)
        Me.TP1.Controls.Add(Me.Label6)
        Me.TP1.Controls.Add(Me.Typ)
        Me.TP1.Controls.Add(Me.Label5)
        Me.TP1.Controls.Add(Me.PCT)
        Me.TP1.Controls.Add(Me.Label4)
        Me.TP1.Controls.Add(Me.Label2)
        Me.TP1.Controls.Add(Me.Group)
        Me.TP1.Controls.Add(Me.Label3)
        Me.TP1.Controls.Add(Me.Label1)
        Me.TP1.Controls.Add(Me.Absc)
        Me.TP1.Controls.Add(Me.LVOrdo)
        Me.TP1.Location = New System.Drawing.Point(4, 22)
        Me.TP1.Name = "TP1"
        Me.TP1.Size = New System.Drawing.Size(448, 238)
        Me.TP1.TabIndex = 0
        Me.TP1.Text = "Bâtons"
        '
        'MinMax1
        '
        Me.MinMax1.Location = New System.Drawing.Point(192, 8)
        Me.MinMax1.Name = "MinMax1"
        Me.MinMax1.Size = New System.Drawing.Size(144, 80)
        Me.MinMax1.TabIndex = 33
        Me.MinMax1.XMax = 0!
        Me.MinMax1.XMin = 0!
        Me.MinMax1.YMax = 0!
        Me.MinMax1.YMin = 0!
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(16, 80)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(40, 24)
        Me.Button4.TabIndex = 148
        Me.Button4.Text = ">"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(16, 32)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(40, 24)
        Me.Button3.TabIndex = 147
        Me.Button3.Text = ">"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(16, 184)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(40, 24)
        Me.Button2.TabIndex = 146
        Me.Button2.Text = "<"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 152)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(40, 24)
        Me.Button1.TabIndex = 145
        Me.Button1.Text = ">"
        '
        'FONC
        '
        Me.FONC.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FONC.Items.AddRange(New Object() {"SUM", "MEAN", "N"})
        Me.FONC.Location = New System.Drawing.Point(240, 200)
        Me.FONC.Name = "FONC"
        Me.FONC.Size = New System.Drawing.Size(104, 23)
        Me.FONC.TabIndex = 42
        Me.FONC.Text = "SUM"
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(240, 184)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 41
        Me.Label6.Text = "Fonction"
        '
        'Typ
        '
        Me.Typ.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Typ.Items.AddRange(New Object() {"Côtes à côtes", "Empilées"})
        Me.Typ.Location = New System.Drawing.Point(240, 152)
        Me.Typ.Name = "Typ"
        Me.Typ.Size = New System.Drawing.Size(104, 23)
        Me.Typ.TabIndex = 40
        Me.Typ.Text = "Côtes à côtes"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(240, 136)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Type"
        '
        'PCT
        '
        Me.PCT.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PCT.Location = New System.Drawing.Point(240, 112)
        Me.PCT.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.PCT.Name = "PCT"
        Me.PCT.Size = New System.Drawing.Size(56, 23)
        Me.PCT.TabIndex = 38
        Me.PCT.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(240, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "Pourcentage"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(72, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Classe (facultatif)"
        '
        'Group
        '
        Me.Group.AllowDrop = True
        Me.Group.BackColor = System.Drawing.Color.White
        Me.Group.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Group.Lines = New String(-1) {}
        Me.Group.Location = New System.Drawing.Point(72, 80)
        Me.Group.Name = "Group"
        Me.Group.Size = New System.Drawing.Size(112, 23)
        Me.Group.TabIndex = 35
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(72, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 16)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Ordonnées"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(72, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Abscisses (facultatif)"
        '
        'Absc
        '
        Me.Absc.AllowDrop = True
        Me.Absc.BackColor = System.Drawing.Color.White
        Me.Absc.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Absc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Absc.Lines = New String(-1) {}
        Me.Absc.Location = New System.Drawing.Point(72, 32)
        Me.Absc.Name = "Absc"
        Me.Absc.Size = New System.Drawing.Size(112, 23)
        Me.Absc.TabIndex = 30
        '
        'LVOrdo
        '
        Me.LVOrdo.AllowDrop = True
        Me.LVOrdo.BackColor = System.Drawing.Color.White
        Me.LVOrdo.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVOrdo.Location = New System.Drawing.Point(72, 136)
        Me.LVOrdo.Name = "LVOrdo"
        Me.LVOrdo.Size = New System.Drawing.Size(112, 88)
        Me.LVOrdo.SmallImageList = Nothing
        Me.LVOrdo.TabIndex = 29
        Me.LVOrdo.View = System.Windows.Forms.View.List
        '
        'TP2
        '
        Me.TP2.Controls.Add(Me.GroupBox3)
        Me.TP2.Controls.Add(Me.GroupBox2)
        Me.TP2.Controls.Add(Me.GroupBox1)
        Me.TP2.Controls.Add(Me.GLX)
        Me.TP2.Location = New System.Drawing.Point(4, 22)
        Me.TP2.Name = "TP2"
        Me.TP2.Size = New System.Drawing.Size(448, 238)
        Me.TP2.TabIndex = 1
        Me.TP2.Text = "Labels"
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
        Me.Titre.Location = New System.Drawing.Point(12, 16)
        Me.Titre.Multiline = True
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(188, 64)
        Me.Titre.TabIndex = 46
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.IsCentre)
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
        Me.GroupBox2.Size = New System.Drawing.Size(208, 128)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Labels"
        '
        'IsCentre
        '
        Me.IsCentre.Checked = True
        Me.IsCentre.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsCentre.Location = New System.Drawing.Point(128, 24)
        Me.IsCentre.Name = "IsCentre"
        Me.IsCentre.Size = New System.Drawing.Size(72, 16)
        Me.IsCentre.TabIndex = 148
        Me.IsCentre.Text = "Centré"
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
        Me.FLab.TabIndex = 147
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(136, 72)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 16)
        Me.Label13.TabIndex = 146
        Me.Label13.Text = "Format"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(8, 40)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(24, 24)
        Me.Button7.TabIndex = 143
        Me.Button7.Text = ">"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 48)
        Me.Label7.TabIndex = 51
        Me.Label7.Text = "ex de liste:                      x1,y1,Text1$x2,y2,Text2"
        '
        'LLAB
        '
        Me.LLAB.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.LLAB.Location = New System.Drawing.Point(64, 24)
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
        Me.FLabY.TabIndex = 147
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(144, 56)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(48, 16)
        Me.Label12.TabIndex = 146
        Me.Label12.Text = "Format"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 24)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(24, 24)
        Me.Button6.TabIndex = 143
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
        Me.FLabX.TabIndex = 145
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(144, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 16)
        Me.Label11.TabIndex = 144
        Me.Label11.Text = "Format"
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
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(184, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(288, 152)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Commencez par saisir une table et une librairie ou bien glissez une table à l'aid" & _
            "e de l'explorateur dans la case Table. La liste des variables apparaîtra." & _
            " Vous pouvez ensuite modifier les couleurs et la largeur des objets du graphique " & _
            "en double-cliquant dessus. Les différents labels ne seront pris en compte que si" & _
            " les cases correspondantes sont remplies. Pour les labels les listes de valeurs " & _
            "doivent être séparées par des virgules. Il est possible de saisir du macro lan" & _
            "gage. Ex: %For i=1 %to 5 %Step 2; &i, %Next; 7"
        '
        'GR
        '
        Me.GR.AllowDrop = True
        Me.GR.Location = New System.Drawing.Point(0, 0)
        Me.GR.Name = "GR"
        Me.GR.Size = New System.Drawing.Size(176, 152)
        Me.GR.TabIndex = 19
        '
        'DiagBatons
        '
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.GR)
        Me.Name = "DiagBatons"
        Me.Size = New System.Drawing.Size(480, 432)
        Me.TabControl1.ResumeLayout(False)
        Me.TP1.ResumeLayout(False)
        CType(Me.PCT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TP2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GLX.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
