Namespace Formes.Proprietes
Partial Class DefEchelle
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DefEchelle))
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.Ancrage = New System.Windows.Forms.ComboBox
        Me.Unite = New System.Windows.Forms.ComboBox
        Me.NVInt = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Y = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label7 = New System.Windows.Forms.Label
        Me.X = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label8 = New System.Windows.Forms.Label
        Me.VFormat = New Selrazo.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.VMax = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label13 = New System.Windows.Forms.Label
        Me.IsEchelle = New System.Windows.Forms.CheckBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.SchText = New Selrazo.Windows.Forms.MyComboBox
        Me.Epaisseur = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.NVInt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Epaisseur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(353, 341)
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(8, 249)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(338, 56)
        Me.P.TabIndex = 84
        Me.P.TabStop = False
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Echelle"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 311)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
        Me.Button1.TabIndex = 83
        Me.Button1.Text = "Générer l'aperçu ..."
        Me.Button1.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(186, 311)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 24)
        Me.Button3.TabIndex = 81
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(282, 311)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 82
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button10)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Ancrage)
        Me.GroupBox1.Controls.Add(Me.Unite)
        Me.GroupBox1.Controls.Add(Me.NVInt)
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.VFormat)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.VMax)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.IsEchelle)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(338, 146)
        Me.GroupBox1.TabIndex = 95
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Echelle"
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.IconFile = "Compas"
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = "Distance"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(158, 10)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(168, 24)
        Me.Button10.TabIndex = 271
        Me.Button10.Text = "Modifier la projection"
        Me.Button10.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 24)
        Me.Label1.TabIndex = 270
        Me.Label1.Text = "Ancrage"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ancrage
        '
        Me.Ancrage.Location = New System.Drawing.Point(75, 38)
        Me.Ancrage.Name = "Ancrage"
        Me.Ancrage.Size = New System.Drawing.Size(119, 22)
        Me.Ancrage.TabIndex = 269
        '
        'Unite
        '
        Me.Unite.FormattingEnabled = True
        Me.Unite.Location = New System.Drawing.Point(75, 66)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(119, 22)
        Me.Unite.TabIndex = 117
        '
        'NVInt
        '
        Me.NVInt.Location = New System.Drawing.Point(278, 94)
        Me.NVInt.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NVInt.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.NVInt.Name = "NVInt"
        Me.NVInt.Size = New System.Drawing.Size(48, 20)
        Me.NVInt.TabIndex = 116
        Me.NVInt.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(278, 62)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(44, 20)
        Me.Y.TabIndex = 113
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(201, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 24)
        Me.Label7.TabIndex = 112
        Me.Label7.Text = "Position Y"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(278, 40)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(44, 20)
        Me.X.TabIndex = 111
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(201, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 24)
        Me.Label8.TabIndex = 110
        Me.Label8.Text = "Position X"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VFormat
        '
        Me.VFormat.BackColor = System.Drawing.Color.White
        Me.VFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VFormat.Lines = New String(-1) {}
        Me.VFormat.Location = New System.Drawing.Point(130, 116)
        Me.VFormat.Multiline = True
        Me.VFormat.Name = "VFormat"
        Me.VFormat.Size = New System.Drawing.Size(64, 21)
        Me.VFormat.TabIndex = 109
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(23, 113)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 24)
        Me.Label5.TabIndex = 108
        Me.Label5.Text = "Format des valeurs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(22, 66)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(47, 24)
        Me.Label3.TabIndex = 106
        Me.Label3.Text = "Unité"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(189, 94)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(73, 19)
        Me.Label12.TabIndex = 104
        Me.Label12.Text = "N valeurs"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VMax
        '
        Me.VMax.BackColor = System.Drawing.Color.White
        Me.VMax.Location = New System.Drawing.Point(130, 94)
        Me.VMax.Name = "VMax"
        Me.VMax.Size = New System.Drawing.Size(48, 20)
        Me.VMax.TabIndex = 103
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(15, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 19)
        Me.Label13.TabIndex = 102
        Me.Label13.Text = "Valeur maximale"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsEchelle
        '
        Me.IsEchelle.Location = New System.Drawing.Point(9, 19)
        Me.IsEchelle.Name = "IsEchelle"
        Me.IsEchelle.Size = New System.Drawing.Size(128, 16)
        Me.IsEchelle.TabIndex = 101
        Me.IsEchelle.Text = "Afficher l'échelle"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SchText)
        Me.GroupBox2.Controls.Add(Me.Epaisseur)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button9)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 160)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(338, 87)
        Me.GroupBox2.TabIndex = 267
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Apparence"
        '
        'SchText
        '
        Me.SchText.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchText.Images = Nothing
        Me.SchText.ItemHeight = 16
        Me.SchText.Location = New System.Drawing.Point(133, 10)
        Me.SchText.Name = "SchText"
        Me.SchText.ShowText = True
        Me.SchText.Size = New System.Drawing.Size(136, 22)
        Me.SchText.TabIndex = 327
        '
        'Epaisseur
        '
        Me.Epaisseur.Location = New System.Drawing.Point(278, 51)
        Me.Epaisseur.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.Epaisseur.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.Epaisseur.Name = "Epaisseur"
        Me.Epaisseur.Size = New System.Drawing.Size(48, 20)
        Me.Epaisseur.TabIndex = 273
        Me.Epaisseur.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(275, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(58, 16)
        Me.Label4.TabIndex = 272
        Me.Label4.Text = "Epaisseur"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IconFile = "Brush"
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Polygone"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(4, 54)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(85, 29)
        Me.Button7.TabIndex = 271
        Me.Button7.Text = "Bord flèche"
        Me.Button7.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = "Fill2"
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Polygone"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(93, 54)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(85, 29)
        Me.Button5.TabIndex = 269
        Me.Button5.Text = "Couleur1"
        Me.Button5.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Fill2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Polygone"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(184, 54)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(85, 29)
        Me.Button2.TabIndex = 268
        Me.Button2.Text = "Couleur2"
        Me.Button2.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.IconFile = "Text2"
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Texte"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(6, 19)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(121, 29)
        Me.Button9.TabIndex = 266
        Me.Button9.Text = "Police et arrière plan"
        Me.Button9.Texte = Nothing
        '
        'DefEchelle
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(353, 341)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "DefEchelle"
        Me.Text = "Definition de l'échelle"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.NVInt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Epaisseur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents IsEchelle As System.Windows.Forms.CheckBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents VMax As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VFormat As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Y As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents X As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Unite As System.Windows.Forms.ComboBox
    Friend WithEvents NVInt As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Ancrage As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Epaisseur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents SchText As Selrazo.Windows.Forms.MyComboBox
End Class
End Namespace
