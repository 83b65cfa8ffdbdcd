Imports Selrazo.Projet.Outils

Namespace Formes
Partial Class Titres
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Label2 As Label
    Friend WithEvents TAncre As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsFichier As System.Windows.Forms.CheckBox
    Friend WithEvents IsClear As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Hauteur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Largeur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents OffsetY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents OffsetX As Selrazo.Windows.Forms.MyNumericUpDown

    Public Sub New(ByVal t As MyOutilTexte)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If (Not t Is Nothing) Then mTitre = CType(t.Clone, MyOutilTexte)
        AddHandler Hauteur.ValueChanged, AddressOf Largeur_ValueChanged
        AddHandler Largeur.ValueChanged, AddressOf Largeur_ValueChanged
        AddHandler OffsetY.ValueChanged, AddressOf OffsetY_ValueChanged
        AddHandler OffsetX.ValueChanged, AddressOf OffsetY_ValueChanged
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fichier As Selrazo.Windows.Forms.TextBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Titres))
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fichier = New Selrazo.Windows.Forms.TextBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.FD = New System.Windows.Forms.FontDialog
        Me.Label2 = New System.Windows.Forms.Label
        Me.TAncre = New System.Windows.Forms.ComboBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsFichier = New System.Windows.Forms.CheckBox
        Me.IsClear = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Hauteur = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Largeur = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label13 = New System.Windows.Forms.Label
        Me.OffsetY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.OffsetX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.OffsetY)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.OffsetX)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Hauteur)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Largeur)
        Me.PanelControls.Controls.Add(Me.IsClear)
        Me.PanelControls.Controls.Add(Me.IsFichier)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.TAncre)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.Fichier)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(672, 266)
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Texte"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(202, 91)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(134, 32)
        Me.Button8.TabIndex = 284
        Me.Button8.Text = "Paramétrer"
        Me.Button8.Texte = Nothing
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(344, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(320, 223)
        Me.P.TabIndex = 279
        Me.P.TabStop = False
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(3, 0)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(333, 88)
        Me.Libelle.TabIndex = 275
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
        Me.Button4.Location = New System.Drawing.Point(592, 229)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 32)
        Me.Button4.TabIndex = 274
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
        Me.Button3.Location = New System.Drawing.Point(504, 229)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 32)
        Me.Button3.TabIndex = 273
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Fichier
        '
        Me.Fichier.BackColor = System.Drawing.Color.White
        Me.Fichier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fichier.Lines = New String(-1) {}
        Me.Fichier.Location = New System.Drawing.Point(6, 229)
        Me.Fichier.Multiline = True
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Size = New System.Drawing.Size(328, 24)
        Me.Fichier.TabIndex = 285
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(5, 91)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 13)
        Me.Label2.TabIndex = 326
        Me.Label2.Text = "Ancrage"
        '
        'TAncre
        '
        Me.TAncre.Location = New System.Drawing.Point(5, 104)
        Me.TAncre.Name = "TAncre"
        Me.TAncre.Size = New System.Drawing.Size(142, 22)
        Me.TAncre.TabIndex = 325
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Add"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(199, 125)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(139, 32)
        Me.Button2.TabIndex = 324
        Me.Button2.Text = "Ouvrir un titre (.txt)"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.Texte = Nothing
        '
        'Button14
        '
        Me.Button14.Back = Nothing
        Me.Button14.Bord = Nothing
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.ImageString = "Add"
        Me.Button14.IsBack = False
        Me.Button14.IsBord = False
        Me.Button14.IsTexte = False
        Me.Button14.Location = New System.Drawing.Point(235, 196)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(99, 32)
        Me.Button14.TabIndex = 323
        Me.Button14.Text = "Ouvrir un titre (.xml)"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button14.Texte = Nothing
        '
        'IsFichier
        '
        Me.IsFichier.AutoSize = True
        Me.IsFichier.Location = New System.Drawing.Point(6, 210)
        Me.IsFichier.Name = "IsFichier"
        Me.IsFichier.Size = New System.Drawing.Size(88, 18)
        Me.IsFichier.TabIndex = 327
        Me.IsFichier.Text = "Fichier (.xml)"
        Me.IsFichier.UseVisualStyleBackColor = True
        '
        'IsClear
        '
        Me.IsClear.AutoSize = True
        Me.IsClear.Location = New System.Drawing.Point(200, 175)
        Me.IsClear.Name = "IsClear"
        Me.IsClear.Size = New System.Drawing.Size(106, 18)
        Me.IsClear.TabIndex = 328
        Me.IsClear.Text = "Effacer les titres"
        Me.IsClear.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(80, 154)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 19)
        Me.Label1.TabIndex = 335
        Me.Label1.Text = "H"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Hauteur
        '
        Me.Hauteur.Location = New System.Drawing.Point(98, 154)
        Me.Hauteur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Hauteur.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Hauteur.Name = "Hauteur"
        Me.Hauteur.Size = New System.Drawing.Size(48, 20)
        Me.Hauteur.TabIndex = 334
        Me.Hauteur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(6, 155)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 19)
        Me.Label3.TabIndex = 333
        Me.Label3.Text = "L"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Largeur
        '
        Me.Largeur.Location = New System.Drawing.Point(26, 155)
        Me.Largeur.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Largeur.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Largeur.Name = "Largeur"
        Me.Largeur.Size = New System.Drawing.Size(48, 20)
        Me.Largeur.TabIndex = 332
        Me.Largeur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(80, 131)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(18, 19)
        Me.Label13.TabIndex = 339
        Me.Label13.Text = "Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetY
        '
        Me.OffsetY.Location = New System.Drawing.Point(98, 131)
        Me.OffsetY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.OffsetY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.OffsetY.Name = "OffsetY"
        Me.OffsetY.Size = New System.Drawing.Size(48, 20)
        Me.OffsetY.TabIndex = 338
        Me.OffsetY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(6, 132)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(19, 19)
        Me.Label14.TabIndex = 337
        Me.Label14.Text = "X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetX
        '
        Me.OffsetX.Location = New System.Drawing.Point(26, 132)
        Me.OffsetX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.OffsetX.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.OffsetX.Name = "OffsetX"
        Me.OffsetX.Size = New System.Drawing.Size(48, 20)
        Me.OffsetX.TabIndex = 336
        Me.OffsetX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Titres
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 316)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "Titres"
        Me.Text = "Titres"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
