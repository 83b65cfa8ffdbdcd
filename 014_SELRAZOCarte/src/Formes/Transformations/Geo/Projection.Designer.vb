Imports Selrazo.Windows.Forms
Namespace Formes.Transformations.Geo
Partial Class Projection
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ENom As TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LDatums As System.Windows.Forms.ComboBox
    Friend WithEvents P5 As TextBoxNumber
    Friend WithEvents P4 As TextBoxNumber
    Friend WithEvents P3 As TextBoxNumber
    Friend WithEvents P2 As TextBoxNumber
    Friend WithEvents P1 As TextBoxNumber
    Friend WithEvents P0 As TextBoxNumber
    Friend WithEvents LProjections As System.Windows.Forms.ComboBox
    Friend WithEvents P7 As TextBoxNumber
    Friend WithEvents P6 As TextBoxNumber
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TypeProj As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents LPays As System.Windows.Forms.ComboBox
    Friend WithEvents L7 As System.Windows.Forms.Label
    Friend WithEvents L6 As System.Windows.Forms.Label
    Friend WithEvents L5 As System.Windows.Forms.Label
    Friend WithEvents L4 As System.Windows.Forms.Label
    Friend WithEvents L3 As System.Windows.Forms.Label
    Friend WithEvents L2 As System.Windows.Forms.Label
    Friend WithEvents L1 As System.Windows.Forms.Label
    Friend WithEvents L0 As System.Windows.Forms.Label
    Friend WithEvents P9 As TextBoxNumber
    Friend WithEvents L9 As System.Windows.Forms.Label
    Friend WithEvents P8 As TextBoxNumber
    Friend WithEvents L8 As System.Windows.Forms.Label
    Friend WithEvents ELibelle As System.Windows.Forms.Label
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents IsModifiable As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Projection))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ELibelle = New System.Windows.Forms.Label()
        Me.P9 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L9 = New System.Windows.Forms.Label()
        Me.P8 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L8 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.LPays = New System.Windows.Forms.ComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TypeProj = New System.Windows.Forms.ComboBox()
        Me.P7 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L7 = New System.Windows.Forms.Label()
        Me.P6 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LDatums = New System.Windows.Forms.ComboBox()
        Me.P5 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L5 = New System.Windows.Forms.Label()
        Me.P4 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.P3 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L4 = New System.Windows.Forms.Label()
        Me.L3 = New System.Windows.Forms.Label()
        Me.P2 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.L2 = New System.Windows.Forms.Label()
        Me.P1 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.P0 = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.ENom = New Selrazo.Windows.Forms.TextBox()
        Me.L1 = New System.Windows.Forms.Label()
        Me.L0 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LProjections = New System.Windows.Forms.ComboBox()
        Me.IsModifiable = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsModifiable)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.LProjections)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(434, 496)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(112, 512)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Ajouter / Modifier"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(336, 512)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.ELibelle)
        Me.GroupBox1.Controls.Add(Me.P9)
        Me.GroupBox1.Controls.Add(Me.L9)
        Me.GroupBox1.Controls.Add(Me.P8)
        Me.GroupBox1.Controls.Add(Me.L8)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.LPays)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.TypeProj)
        Me.GroupBox1.Controls.Add(Me.P7)
        Me.GroupBox1.Controls.Add(Me.L7)
        Me.GroupBox1.Controls.Add(Me.P6)
        Me.GroupBox1.Controls.Add(Me.L6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.LDatums)
        Me.GroupBox1.Controls.Add(Me.P5)
        Me.GroupBox1.Controls.Add(Me.L5)
        Me.GroupBox1.Controls.Add(Me.P4)
        Me.GroupBox1.Controls.Add(Me.P3)
        Me.GroupBox1.Controls.Add(Me.L4)
        Me.GroupBox1.Controls.Add(Me.L3)
        Me.GroupBox1.Controls.Add(Me.P2)
        Me.GroupBox1.Controls.Add(Me.L2)
        Me.GroupBox1.Controls.Add(Me.P1)
        Me.GroupBox1.Controls.Add(Me.P0)
        Me.GroupBox1.Controls.Add(Me.ENom)
        Me.GroupBox1.Controls.Add(Me.L1)
        Me.GroupBox1.Controls.Add(Me.L0)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(416, 448)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propriétés de la projection"
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(232, 120)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(160, 24)
        Me.Button5.TabIndex = 159
        Me.Button5.Text = "Ajouter un pays ..."
        Me.Button5.Texte = Nothing
        '
        'ELibelle
        '
        Me.ELibelle.BackColor = System.Drawing.Color.Transparent
        Me.ELibelle.Location = New System.Drawing.Point(64, 40)
        Me.ELibelle.Name = "ELibelle"
        Me.ELibelle.Size = New System.Drawing.Size(328, 24)
        Me.ELibelle.TabIndex = 158
        Me.ELibelle.Text = "Datum associée"
        Me.ELibelle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'P9
        '
        Me.P9.BackColor = System.Drawing.Color.White
        Me.P9.Location = New System.Drawing.Point(184, 416)
        Me.P9.Name = "P9"
        Me.P9.Size = New System.Drawing.Size(128, 24)
        Me.P9.TabIndex = 157
        '
        'L9
        '
        Me.L9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L9.Location = New System.Drawing.Point(16, 424)
        Me.L9.Name = "L9"
        Me.L9.Size = New System.Drawing.Size(160, 16)
        Me.L9.TabIndex = 156
        Me.L9.Text = "rz"
        Me.L9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P8
        '
        Me.P8.BackColor = System.Drawing.Color.White
        Me.P8.Location = New System.Drawing.Point(184, 392)
        Me.P8.Name = "P8"
        Me.P8.Size = New System.Drawing.Size(128, 24)
        Me.P8.TabIndex = 155
        '
        'L8
        '
        Me.L8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L8.Location = New System.Drawing.Point(16, 400)
        Me.L8.Name = "L8"
        Me.L8.Size = New System.Drawing.Size(160, 16)
        Me.L8.TabIndex = 154
        Me.L8.Text = "ry"
        Me.L8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(64, 112)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 16)
        Me.Label14.TabIndex = 153
        Me.Label14.Text = "Pays de la projection"
        '
        'LPays
        '
        Me.LPays.Location = New System.Drawing.Point(64, 128)
        Me.LPays.Name = "LPays"
        Me.LPays.Size = New System.Drawing.Size(160, 22)
        Me.LPays.TabIndex = 152
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(232, 80)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(160, 24)
        Me.Button4.TabIndex = 151
        Me.Button4.Text = "Ajouter un datum ..."
        Me.Button4.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(64, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(240, 16)
        Me.Label5.TabIndex = 150
        Me.Label5.Text = "Type de projection"
        '
        'TypeProj
        '
        Me.TypeProj.Location = New System.Drawing.Point(64, 168)
        Me.TypeProj.Name = "TypeProj"
        Me.TypeProj.Size = New System.Drawing.Size(248, 22)
        Me.TypeProj.TabIndex = 149
        '
        'P7
        '
        Me.P7.BackColor = System.Drawing.Color.White
        Me.P7.Location = New System.Drawing.Point(184, 368)
        Me.P7.Name = "P7"
        Me.P7.Size = New System.Drawing.Size(128, 24)
        Me.P7.TabIndex = 148
        '
        'L7
        '
        Me.L7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L7.Location = New System.Drawing.Point(16, 376)
        Me.L7.Name = "L7"
        Me.L7.Size = New System.Drawing.Size(160, 16)
        Me.L7.TabIndex = 147
        Me.L7.Text = "rz"
        Me.L7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P6
        '
        Me.P6.BackColor = System.Drawing.Color.White
        Me.P6.Location = New System.Drawing.Point(184, 344)
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(128, 24)
        Me.P6.TabIndex = 146
        '
        'L6
        '
        Me.L6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L6.Location = New System.Drawing.Point(16, 352)
        Me.L6.Name = "L6"
        Me.L6.Size = New System.Drawing.Size(160, 16)
        Me.L6.TabIndex = 145
        Me.L6.Text = "ry"
        Me.L6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(64, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(112, 16)
        Me.Label7.TabIndex = 144
        Me.Label7.Text = "Datum associée"
        '
        'LDatums
        '
        Me.LDatums.Location = New System.Drawing.Point(64, 88)
        Me.LDatums.Name = "LDatums"
        Me.LDatums.Size = New System.Drawing.Size(160, 22)
        Me.LDatums.TabIndex = 143
        '
        'P5
        '
        Me.P5.BackColor = System.Drawing.Color.White
        Me.P5.Location = New System.Drawing.Point(184, 320)
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(128, 24)
        Me.P5.TabIndex = 140
        '
        'L5
        '
        Me.L5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L5.Location = New System.Drawing.Point(16, 328)
        Me.L5.Name = "L5"
        Me.L5.Size = New System.Drawing.Size(160, 16)
        Me.L5.TabIndex = 139
        Me.L5.Text = "rz"
        Me.L5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P4
        '
        Me.P4.BackColor = System.Drawing.Color.White
        Me.P4.Location = New System.Drawing.Point(184, 296)
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(128, 24)
        Me.P4.TabIndex = 138
        '
        'P3
        '
        Me.P3.BackColor = System.Drawing.Color.White
        Me.P3.Location = New System.Drawing.Point(184, 272)
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(128, 24)
        Me.P3.TabIndex = 137
        '
        'L4
        '
        Me.L4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L4.Location = New System.Drawing.Point(16, 304)
        Me.L4.Name = "L4"
        Me.L4.Size = New System.Drawing.Size(160, 16)
        Me.L4.TabIndex = 136
        Me.L4.Text = "ry"
        Me.L4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L3
        '
        Me.L3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L3.Location = New System.Drawing.Point(16, 280)
        Me.L3.Name = "L3"
        Me.L3.Size = New System.Drawing.Size(160, 16)
        Me.L3.TabIndex = 135
        Me.L3.Text = "rx"
        Me.L3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.White
        Me.P2.Location = New System.Drawing.Point(184, 248)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(128, 24)
        Me.P2.TabIndex = 134
        '
        'L2
        '
        Me.L2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L2.Location = New System.Drawing.Point(16, 256)
        Me.L2.Name = "L2"
        Me.L2.Size = New System.Drawing.Size(160, 16)
        Me.L2.TabIndex = 133
        Me.L2.Text = "dz"
        Me.L2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.White
        Me.P1.Location = New System.Drawing.Point(184, 224)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(128, 24)
        Me.P1.TabIndex = 132
        '
        'P0
        '
        Me.P0.BackColor = System.Drawing.Color.White
        Me.P0.Location = New System.Drawing.Point(184, 200)
        Me.P0.Name = "P0"
        Me.P0.Size = New System.Drawing.Size(128, 24)
        Me.P0.TabIndex = 131
        '
        'ENom
        '
        Me.ENom.BackColor = System.Drawing.Color.White
        Me.ENom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ENom.Lines = New String(-1) {}
        Me.ENom.Location = New System.Drawing.Point(64, 16)
        Me.ENom.Name = "ENom"
        Me.ENom.Size = New System.Drawing.Size(328, 24)
        Me.ENom.TabIndex = 129
        '
        'L1
        '
        Me.L1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L1.Location = New System.Drawing.Point(16, 232)
        Me.L1.Name = "L1"
        Me.L1.Size = New System.Drawing.Size(160, 16)
        Me.L1.TabIndex = 22
        Me.L1.Text = "dy"
        Me.L1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'L0
        '
        Me.L0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L0.Location = New System.Drawing.Point(16, 208)
        Me.L0.Name = "L0"
        Me.L0.Size = New System.Drawing.Size(160, 16)
        Me.L0.TabIndex = 20
        Me.L0.Text = "dx"
        Me.L0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(48, 16)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "Libellé"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(8, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(48, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Supprimer"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(248, 512)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Supprimer"
        Me.Button3.Texte = Nothing
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(135, 16)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Liste des projections"
        '
        'LProjections
        '
        Me.LProjections.Location = New System.Drawing.Point(8, 24)
        Me.LProjections.Name = "LProjections"
        Me.LProjections.Size = New System.Drawing.Size(280, 22)
        Me.LProjections.TabIndex = 47
        '
        'IsModifiable
        '
        Me.IsModifiable.BackColor = System.Drawing.Color.Transparent
        Me.IsModifiable.Location = New System.Drawing.Point(312, 16)
        Me.IsModifiable.Name = "IsModifiable"
        Me.IsModifiable.Size = New System.Drawing.Size(112, 32)
        Me.IsModifiable.TabIndex = 133
        Me.IsModifiable.Text = "Modifiable"
        Me.IsModifiable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Projection
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 546)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Projection"
        Me.Text = "définition des projections personnalisées"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
