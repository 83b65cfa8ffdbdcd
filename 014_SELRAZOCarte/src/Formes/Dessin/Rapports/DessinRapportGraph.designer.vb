Namespace Formes.Dessin.Rapports
Partial Class DessinRapportGraph
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    'Libérer toutes les ressources utilisées.
    '--------------------------------------------------------------------------
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinRapportGraph))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PTrans = New System.Windows.Forms.PictureBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.PText = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.IsLabel = New System.Windows.Forms.CheckBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.IsVerticale = New System.Windows.Forms.CheckBox()
        Me.Format = New Selrazo.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TypeBarre = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.NbClasses = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.IsBord = New System.Windows.Forms.CheckBox()
        Me.Densite = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.IsDensite = New System.Windows.Forms.CheckBox()
        Me.ParamLoi1 = New Selrazo.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ParamLoi2 = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.IsTrans = New System.Windows.Forms.CheckBox()
        Me.ListeHRef = New Selrazo.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NbClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ListeHRef)
        Me.PanelControls.Controls.Add(Me.Label18)
        Me.PanelControls.Controls.Add(Me.IsTrans)
        Me.PanelControls.Controls.Add(Me.ParamLoi2)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.ParamLoi1)
        Me.PanelControls.Controls.Add(Me.Label15)
        Me.PanelControls.Controls.Add(Me.IsDensite)
        Me.PanelControls.Controls.Add(Me.Densite)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.IsBord)
        Me.PanelControls.Controls.Add(Me.NbClasses)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.TypeBarre)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Format)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.IsVerticale)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsLabel)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Size = New System.Drawing.Size(458, 420)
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
        Me.Fermer.Location = New System.Drawing.Point(368, 424)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(80, 24)
        Me.Fermer.TabIndex = 192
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
        Me.Button1.Location = New System.Drawing.Point(280, 422)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 26)
        Me.Button1.TabIndex = 191
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button9)
        Me.GroupBox1.Controls.Add(Me.Button8)
        Me.GroupBox1.Controls.Add(Me.Button7)
        Me.GroupBox1.Controls.Add(Me.Button5)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.PTrans)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.PText)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(208, 440)
        Me.GroupBox1.TabIndex = 210
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Couleurs"
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Reseau"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(19, 175)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(173, 25)
        Me.Button9.TabIndex = 301
        Me.Button9.Text = "Traits de référence"
        Me.Button9.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Polygones"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(19, 81)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(173, 25)
        Me.Button8.TabIndex = 300
        Me.Button8.Text = "Loi de densité"
        Me.Button8.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Reseau"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(19, 144)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(173, 25)
        Me.Button7.TabIndex = 299
        Me.Button7.Text = "Axes"
        Me.Button7.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Reseau"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(19, 113)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(173, 25)
        Me.Button5.TabIndex = 298
        Me.Button5.Text = "Courbes"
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
        Me.Button4.Location = New System.Drawing.Point(19, 19)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(173, 25)
        Me.Button4.TabIndex = 297
        Me.Button4.Text = "Cadre"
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
        Me.Button2.Location = New System.Drawing.Point(19, 50)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(173, 25)
        Me.Button2.TabIndex = 295
        Me.Button2.Text = "Barres"
        Me.Button2.Texte = Nothing
        '
        'PTrans
        '
        Me.PTrans.BackColor = System.Drawing.Color.White
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PTrans.Location = New System.Drawing.Point(160, 240)
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Size = New System.Drawing.Size(32, 24)
        Me.PTrans.TabIndex = 225
        Me.PTrans.TabStop = False
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 240)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(136, 24)
        Me.Label17.TabIndex = 224
        Me.Label17.Text = "Couleur de transparence"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PText
        '
        Me.PText.BackColor = System.Drawing.Color.White
        Me.PText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PText.Location = New System.Drawing.Point(160, 270)
        Me.PText.Name = "PText"
        Me.PText.Size = New System.Drawing.Size(32, 24)
        Me.PText.TabIndex = 213
        Me.PText.TabStop = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 270)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 24)
        Me.Label5.TabIndex = 212
        Me.Label5.Text = "Texte"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsLabel
        '
        Me.IsLabel.BackColor = System.Drawing.Color.Transparent
        Me.IsLabel.Location = New System.Drawing.Point(232, 40)
        Me.IsLabel.Name = "IsLabel"
        Me.IsLabel.Size = New System.Drawing.Size(120, 16)
        Me.IsLabel.TabIndex = 216
        Me.IsLabel.Text = "Afficher les labels"
        Me.IsLabel.UseVisualStyleBackColor = False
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
        Me.Button6.Location = New System.Drawing.Point(232, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 215
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'IsVerticale
        '
        Me.IsVerticale.BackColor = System.Drawing.Color.Transparent
        Me.IsVerticale.Location = New System.Drawing.Point(232, 208)
        Me.IsVerticale.Name = "IsVerticale"
        Me.IsVerticale.Size = New System.Drawing.Size(184, 16)
        Me.IsVerticale.TabIndex = 217
        Me.IsVerticale.Text = "Boîte à moustache verticale"
        Me.IsVerticale.UseVisualStyleBackColor = False
        '
        'Format
        '
        Me.Format.BackColor = System.Drawing.Color.White
        Me.Format.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Format.Lines = New String(-1) {}
        Me.Format.Location = New System.Drawing.Point(232, 128)
        Me.Format.Name = "Format"
        Me.Format.Size = New System.Drawing.Size(120, 25)
        Me.Format.TabIndex = 252
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(232, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 16)
        Me.Label7.TabIndex = 251
        Me.Label7.Text = "Format d'affichage des valeurs numériques"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TypeBarre
        '
        Me.TypeBarre.Location = New System.Drawing.Point(232, 248)
        Me.TypeBarre.Name = "TypeBarre"
        Me.TypeBarre.Size = New System.Drawing.Size(168, 22)
        Me.TypeBarre.TabIndex = 254
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(232, 232)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(168, 16)
        Me.Label20.TabIndex = 253
        Me.Label20.Text = "Type de remplissage des bâtons"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NbClasses
        '
        Me.NbClasses.Location = New System.Drawing.Point(344, 280)
        Me.NbClasses.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NbClasses.Name = "NbClasses"
        Me.NbClasses.Size = New System.Drawing.Size(56, 20)
        Me.NbClasses.TabIndex = 261
        Me.NbClasses.Value = New Decimal(New Integer() {20, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(232, 272)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(104, 32)
        Me.Label10.TabIndex = 260
        Me.Label10.Text = "Nombre de classes de l'histogramme"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsBord
        '
        Me.IsBord.BackColor = System.Drawing.Color.Transparent
        Me.IsBord.Location = New System.Drawing.Point(232, 64)
        Me.IsBord.Name = "IsBord"
        Me.IsBord.Size = New System.Drawing.Size(152, 16)
        Me.IsBord.TabIndex = 262
        Me.IsBord.Text = "Afficher le bord du cadre"
        Me.IsBord.UseVisualStyleBackColor = False
        '
        'Densite
        '
        Me.Densite.Location = New System.Drawing.Point(232, 328)
        Me.Densite.Name = "Densite"
        Me.Densite.Size = New System.Drawing.Size(168, 22)
        Me.Densite.TabIndex = 264
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(232, 312)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(168, 16)
        Me.Label14.TabIndex = 263
        Me.Label14.Text = "Loi de probabilité à afficher"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsDensite
        '
        Me.IsDensite.BackColor = System.Drawing.Color.Transparent
        Me.IsDensite.Location = New System.Drawing.Point(232, 400)
        Me.IsDensite.Name = "IsDensite"
        Me.IsDensite.Size = New System.Drawing.Size(168, 16)
        Me.IsDensite.TabIndex = 265
        Me.IsDensite.Text = "Afficher la loi de probabilité"
        Me.IsDensite.UseVisualStyleBackColor = False
        '
        'ParamLoi1
        '
        Me.ParamLoi1.BackColor = System.Drawing.Color.White
        Me.ParamLoi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ParamLoi1.Lines = New String(-1) {}
        Me.ParamLoi1.Location = New System.Drawing.Point(232, 368)
        Me.ParamLoi1.Name = "ParamLoi1"
        Me.ParamLoi1.Size = New System.Drawing.Size(72, 25)
        Me.ParamLoi1.TabIndex = 267
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(232, 352)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(88, 16)
        Me.Label15.TabIndex = 266
        Me.Label15.Text = "Paramètre 1"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParamLoi2
        '
        Me.ParamLoi2.BackColor = System.Drawing.Color.White
        Me.ParamLoi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ParamLoi2.Lines = New String(-1) {}
        Me.ParamLoi2.Location = New System.Drawing.Point(320, 368)
        Me.ParamLoi2.Name = "ParamLoi2"
        Me.ParamLoi2.Size = New System.Drawing.Size(72, 25)
        Me.ParamLoi2.TabIndex = 269
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(320, 352)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 16)
        Me.Label16.TabIndex = 268
        Me.Label16.Text = "Paramètre 2"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsTrans
        '
        Me.IsTrans.BackColor = System.Drawing.Color.Transparent
        Me.IsTrans.Location = New System.Drawing.Point(232, 88)
        Me.IsTrans.Name = "IsTrans"
        Me.IsTrans.Size = New System.Drawing.Size(152, 16)
        Me.IsTrans.TabIndex = 270
        Me.IsTrans.Text = "Utiliser la transparence"
        Me.IsTrans.UseVisualStyleBackColor = False
        '
        'ListeHRef
        '
        Me.ListeHRef.BackColor = System.Drawing.Color.White
        Me.ListeHRef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListeHRef.Lines = New String(-1) {}
        Me.ListeHRef.Location = New System.Drawing.Point(232, 176)
        Me.ListeHRef.Name = "ListeHRef"
        Me.ListeHRef.Size = New System.Drawing.Size(216, 25)
        Me.ListeHRef.TabIndex = 272
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(232, 160)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(232, 16)
        Me.Label18.TabIndex = 271
        Me.Label18.Text = "Liste des références (ex: &mediane;&q97.5)"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label18.UseMnemonic = False
        '
        'DessinRapportGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 470)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinRapportGraph"
        Me.Text = "Propriétés des graphiques"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NbClasses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PText As System.Windows.Forms.PictureBox
    Friend WithEvents IsLabel As System.Windows.Forms.CheckBox
    Friend WithEvents IsVerticale As System.Windows.Forms.CheckBox
    Friend WithEvents Format As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TypeBarre As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents NbClasses As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents IsBord As System.Windows.Forms.CheckBox
    Friend WithEvents Densite As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents IsDensite As System.Windows.Forms.CheckBox
    Friend WithEvents ParamLoi1 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ParamLoi2 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents IsTrans As System.Windows.Forms.CheckBox
    Friend WithEvents ListeHRef As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
End Class
End Namespace
