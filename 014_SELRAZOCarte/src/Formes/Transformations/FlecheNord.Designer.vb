Namespace Formes.Transformations
Partial Class FlecheNord
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button7 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Ancrage As System.Windows.Forms.ComboBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FlecheNord))
        Me.Label5 = New System.Windows.Forms.Label
        Me.Hauteur = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.TypeFleche = New System.Windows.Forms.ComboBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsAffiche = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FacteurDiagonal = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.TypeText = New System.Windows.Forms.ComboBox
        Me.IsText = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label
        Me.Ancrage = New System.Windows.Forms.ComboBox
        Me.PanelControls.SuspendLayout()
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FacteurDiagonal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Ancrage)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.FacteurDiagonal)
        Me.PanelControls.Controls.Add(Me.IsAffiche)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.TypeFleche)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Hauteur)
        Me.PanelControls.Size = New System.Drawing.Size(483, 220)
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(3, 86)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(111, 16)
        Me.Label5.TabIndex = 248
        Me.Label5.Text = "Hauteur"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Hauteur
        '
        Me.Hauteur.Location = New System.Drawing.Point(122, 86)
        Me.Hauteur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Hauteur.Name = "Hauteur"
        Me.Hauteur.Size = New System.Drawing.Size(48, 20)
        Me.Hauteur.TabIndex = 247
        Me.Hauteur.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Hauteur.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(9, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 250
        Me.Label1.Text = "Type de flèche"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TypeFleche
        '
        Me.TypeFleche.Location = New System.Drawing.Point(122, 58)
        Me.TypeFleche.Name = "TypeFleche"
        Me.TypeFleche.Size = New System.Drawing.Size(168, 22)
        Me.TypeFleche.TabIndex = 249
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(285, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 16)
        Me.Label14.TabIndex = 254
        Me.Label14.Text = "Aperçu"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(296, 16)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(184, 133)
        Me.PApercu.TabIndex = 253
        Me.PApercu.TabStop = False
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(384, 243)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 252
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(272, 243)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 251
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'IsAffiche
        '
        Me.IsAffiche.BackColor = System.Drawing.Color.Transparent
        Me.IsAffiche.Location = New System.Drawing.Point(8, 8)
        Me.IsAffiche.Name = "IsAffiche"
        Me.IsAffiche.Size = New System.Drawing.Size(106, 16)
        Me.IsAffiche.TabIndex = 255
        Me.IsAffiche.Text = "Afficher"
        Me.IsAffiche.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(3, 110)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 16)
        Me.Label2.TabIndex = 258
        Me.Label2.Text = "Facteur diagonal (%)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FacteurDiagonal
        '
        Me.FacteurDiagonal.Location = New System.Drawing.Point(122, 110)
        Me.FacteurDiagonal.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.FacteurDiagonal.Name = "FacteurDiagonal"
        Me.FacteurDiagonal.Size = New System.Drawing.Size(48, 20)
        Me.FacteurDiagonal.TabIndex = 257
        Me.FacteurDiagonal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.FacteurDiagonal.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TypeText)
        Me.GroupBox1.Controls.Add(Me.IsText)
        Me.GroupBox1.Location = New System.Drawing.Point(296, 155)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(184, 82)
        Me.GroupBox1.TabIndex = 265
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Texte"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 270
        Me.Label3.Text = "Type de texte"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TypeText
        '
        Me.TypeText.Location = New System.Drawing.Point(8, 48)
        Me.TypeText.Name = "TypeText"
        Me.TypeText.Size = New System.Drawing.Size(168, 22)
        Me.TypeText.TabIndex = 269
        '
        'IsText
        '
        Me.IsText.BackColor = System.Drawing.Color.Transparent
        Me.IsText.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsText.Location = New System.Drawing.Point(8, 16)
        Me.IsText.Name = "IsText"
        Me.IsText.Size = New System.Drawing.Size(168, 16)
        Me.IsText.TabIndex = 266
        Me.IsText.Text = "Afficher le texte"
        Me.IsText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsText.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(282, 101)
        Me.GroupBox2.TabIndex = 266
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Apparence"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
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
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Polygone"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(93, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(85, 29)
        Me.Button6.TabIndex = 270
        Me.Button6.Text = "Bordure"
        Me.Button6.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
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
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Polygone"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(184, 54)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(85, 29)
        Me.Button4.TabIndex = 268
        Me.Button4.Text = "Couleur2"
        Me.Button4.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Polygone"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(184, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(85, 29)
        Me.Button2.TabIndex = 267
        Me.Button2.Text = "Arrière plan"
        Me.Button2.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Texte"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(6, 19)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(83, 29)
        Me.Button3.TabIndex = 266
        Me.Button3.Text = "Police"
        Me.Button3.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(52, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(61, 24)
        Me.Label6.TabIndex = 268
        Me.Label6.Text = "Ancrage"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ancrage
        '
        Me.Ancrage.Location = New System.Drawing.Point(122, 30)
        Me.Ancrage.Name = "Ancrage"
        Me.Ancrage.Size = New System.Drawing.Size(168, 22)
        Me.Ancrage.TabIndex = 267
        '
        'FlecheNord
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(483, 270)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "FlecheNord"
        Me.Text = "Bousole"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FacteurDiagonal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Fermer As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents IsAffiche As System.Windows.Forms.CheckBox
    Friend WithEvents Hauteur As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents TypeFleche As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FacteurDiagonal As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IsText As System.Windows.Forms.CheckBox
    Friend WithEvents TypeText As System.Windows.Forms.ComboBox
End Class
End Namespace
