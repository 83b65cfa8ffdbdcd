Namespace Formes.Proprietes
Partial Class DessinTitreProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinTitreProprietes))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ArcHaut = New System.Windows.Forms.CheckBox
        Me.ArcTension = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.IsArc = New System.Windows.Forms.CheckBox
        Me.ArcEspace = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Is3D = New System.Windows.Forms.CheckBox
        Me.Ep3D = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.P3D = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Angle = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.TPos = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Alignement = New System.Windows.Forms.ComboBox
        Me.P = New System.Windows.Forms.PictureBox
        Me.PText = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label10 = New System.Windows.Forms.Label
        Me.Macros = New System.Windows.Forms.ComboBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.LForme = New System.Windows.Forms.ComboBox
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ArcTension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ArcEspace, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Ep3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label17)
        Me.PanelControls.Controls.Add(Me.LForme)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Macros)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.TPos)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Alignement)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.PText)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Size = New System.Drawing.Size(728, 316)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.ArcHaut)
        Me.GroupBox2.Controls.Add(Me.ArcTension)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.IsArc)
        Me.GroupBox2.Controls.Add(Me.ArcEspace)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(168, 208)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(176, 112)
        Me.GroupBox2.TabIndex = 278
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Courbure du texte"
        '
        'ArcHaut
        '
        Me.ArcHaut.Location = New System.Drawing.Point(16, 88)
        Me.ArcHaut.Name = "ArcHaut"
        Me.ArcHaut.Size = New System.Drawing.Size(152, 16)
        Me.ArcHaut.TabIndex = 72
        Me.ArcHaut.Text = "Courbe vers le haut"
        '
        'ArcTension
        '
        Me.ArcTension.Location = New System.Drawing.Point(16, 64)
        Me.ArcTension.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.ArcTension.Name = "ArcTension"
        Me.ArcTension.Size = New System.Drawing.Size(40, 20)
        Me.ArcTension.TabIndex = 71
        Me.ArcTension.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(64, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 16)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Tension (%)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsArc
        '
        Me.IsArc.Location = New System.Drawing.Point(16, 16)
        Me.IsArc.Name = "IsArc"
        Me.IsArc.Size = New System.Drawing.Size(144, 24)
        Me.IsArc.TabIndex = 69
        Me.IsArc.Text = "Texte courbe"
        '
        'ArcEspace
        '
        Me.ArcEspace.Location = New System.Drawing.Point(16, 40)
        Me.ArcEspace.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.ArcEspace.Name = "ArcEspace"
        Me.ArcEspace.Size = New System.Drawing.Size(40, 20)
        Me.ArcEspace.TabIndex = 68
        Me.ArcEspace.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(64, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 24)
        Me.Label5.TabIndex = 67
        Me.Label5.Text = "Espace entre les caractères"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Is3D)
        Me.GroupBox1.Controls.Add(Me.Ep3D)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.P3D)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(168, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(176, 96)
        Me.GroupBox1.TabIndex = 277
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Détourage du texte"
        '
        'Is3D
        '
        Me.Is3D.Location = New System.Drawing.Point(16, 16)
        Me.Is3D.Name = "Is3D"
        Me.Is3D.Size = New System.Drawing.Size(144, 24)
        Me.Is3D.TabIndex = 69
        Me.Is3D.Text = "Afficher le détourage"
        '
        'Ep3D
        '
        Me.Ep3D.Location = New System.Drawing.Point(16, 40)
        Me.Ep3D.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.Ep3D.Name = "Ep3D"
        Me.Ep3D.Size = New System.Drawing.Size(40, 20)
        Me.Ep3D.TabIndex = 68
        Me.Ep3D.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(64, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 16)
        Me.Label3.TabIndex = 67
        Me.Label3.Text = "Epaisseur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'P3D
        '
        Me.P3D.BackColor = System.Drawing.Color.Black
        Me.P3D.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P3D.Location = New System.Drawing.Point(16, 64)
        Me.P3D.Name = "P3D"
        Me.P3D.Size = New System.Drawing.Size(32, 24)
        Me.P3D.TabIndex = 66
        Me.P3D.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(64, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 24)
        Me.Label4.TabIndex = 65
        Me.Label4.Text = "Couleur du détourage"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(64, 248)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 294
        Me.Label8.Text = "Opacité (%)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(16, 248)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 293
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Polygone"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(8, 272)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(152, 32)
        Me.Button8.TabIndex = 292
        Me.Button8.Text = "Bordure et arrière plan ..."
        Me.Button8.Texte = Nothing
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(16, 192)
        Me.Angle.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.Angle.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(40, 20)
        Me.Angle.TabIndex = 291
        Me.Angle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(64, 192)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Angle"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 289
        Me.Label1.Text = "Position du titre"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TPos
        '
        Me.TPos.Location = New System.Drawing.Point(16, 120)
        Me.TPos.Name = "TPos"
        Me.TPos.Size = New System.Drawing.Size(136, 22)
        Me.TPos.TabIndex = 288
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(16, 144)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 287
        Me.Label6.Text = "Alignement"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Alignement
        '
        Me.Alignement.Location = New System.Drawing.Point(16, 160)
        Me.Alignement.Name = "Alignement"
        Me.Alignement.Size = New System.Drawing.Size(136, 22)
        Me.Alignement.TabIndex = 286
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(352, 104)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(368, 216)
        Me.P.TabIndex = 285
        Me.P.TabStop = False
        '
        'PText
        '
        Me.PText.BackColor = System.Drawing.Color.Black
        Me.PText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PText.Location = New System.Drawing.Point(16, 216)
        Me.PText.Name = "PText"
        Me.PText.Size = New System.Drawing.Size(32, 24)
        Me.PText.TabIndex = 284
        Me.PText.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(64, 216)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 24)
        Me.Label2.TabIndex = 283
        Me.Label2.Text = "Couleur du texte"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(8, 312)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(152, 48)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 7)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(712, 88)
        Me.Libelle.TabIndex = 281
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(624, 328)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 32)
        Me.Button4.TabIndex = 280
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(512, 328)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(168, 323)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(128, 16)
        Me.Label10.TabIndex = 296
        Me.Label10.Text = "Macros-variables"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Macros
        '
        Me.Macros.Location = New System.Drawing.Point(171, 339)
        Me.Macros.Name = "Macros"
        Me.Macros.Size = New System.Drawing.Size(176, 22)
        Me.Macros.TabIndex = 295
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(353, 323)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 16)
        Me.Label17.TabIndex = 318
        Me.Label17.Text = "Forme"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LForme
        '
        Me.LForme.Location = New System.Drawing.Point(353, 339)
        Me.LForme.Name = "LForme"
        Me.LForme.Size = New System.Drawing.Size(120, 22)
        Me.LForme.TabIndex = 317
        '
        'DessinTitreProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(728, 366)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinTitreProprietes"
        Me.Text = "DessinTitreProprietes"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.ArcTension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ArcEspace, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Ep3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LForme As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ArcHaut As System.Windows.Forms.CheckBox
    Friend WithEvents ArcTension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents IsArc As System.Windows.Forms.CheckBox
    Friend WithEvents ArcEspace As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Is3D As System.Windows.Forms.CheckBox
    Friend WithEvents Ep3D As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents P3D As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Angle As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TPos As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Alignement As System.Windows.Forms.ComboBox
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents PText As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Macros As System.Windows.Forms.ComboBox
End Class
End Namespace
