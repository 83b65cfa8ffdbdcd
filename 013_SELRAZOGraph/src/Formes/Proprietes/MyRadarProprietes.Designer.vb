Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyRadarProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyRadarProprietes))
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Rayon = New System.Windows.Forms.TextBox
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsSchema = New System.Windows.Forms.CheckBox
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PosY = New System.Windows.Forms.TextBox
        Me.PosX = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.IsRadial = New System.Windows.Forms.CheckBox
        Me.IsPoint = New System.Windows.Forms.CheckBox
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsValeur = New System.Windows.Forms.CheckBox
        Me.IsAbscisses = New System.Windows.Forms.CheckBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsAbscisses)
        Me.PanelControls.Controls.Add(Me.IsValeur)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchRadar)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.IsPoint)
        Me.PanelControls.Controls.Add(Me.IsRadial)
        Me.PanelControls.Controls.Add(Me.PosY)
        Me.PanelControls.Controls.Add(Me.PosX)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.IsSchema)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Rayon)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(662, 229)
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(323, 45)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(335, 192)
        Me.P.TabIndex = 285
        Me.P.TabStop = False
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Etiquettes"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(167, 109)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(150, 52)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Apparence"
        Me.Button6.Texte = Nothing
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
        Me.Button4.Location = New System.Drawing.Point(562, 243)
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
        Me.Button3.Location = New System.Drawing.Point(450, 243)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(167, 64)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(150, 22)
        Me.SchCoul.TabIndex = 327
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(167, 48)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(152, 16)
        Me.Label20.TabIndex = 326
        Me.Label20.Text = "Schémas de couleurs prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(59, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 18)
        Me.Label1.TabIndex = 333
        Me.Label1.Text = "Rayon"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Rayon
        '
        Me.Rayon.Location = New System.Drawing.Point(5, 6)
        Me.Rayon.Name = "Rayon"
        Me.Rayon.Size = New System.Drawing.Size(52, 20)
        Me.Rayon.TabIndex = 336
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Etiquettes"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(167, 188)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(150, 49)
        Me.Button7.TabIndex = 337
        Me.Button7.Text = "Apparence"
        Me.Button7.Texte = Nothing
        '
        'IsSchema
        '
        Me.IsSchema.AutoSize = True
        Me.IsSchema.Location = New System.Drawing.Point(151, 27)
        Me.IsSchema.Name = "IsSchema"
        Me.IsSchema.Size = New System.Drawing.Size(127, 18)
        Me.IsSchema.TabIndex = 338
        Me.IsSchema.Text = "Utilisation du schéma"
        Me.IsSchema.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "VariableAnalyse"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(4, 174)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(142, 34)
        Me.Button8.TabIndex = 339
        Me.Button8.Text = "Arrière plan"
        Me.Button8.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Etiquettes"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(167, 243)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(150, 32)
        Me.Button9.TabIndex = 340
        Me.Button9.Text = "Légende"
        Me.Button9.Texte = Nothing
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = "VariableAnalyse"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(5, 136)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(142, 34)
        Me.Button10.TabIndex = 341
        Me.Button10.Text = "Radar"
        Me.Button10.Texte = Nothing
        '
        'PosY
        '
        Me.PosY.Location = New System.Drawing.Point(5, 54)
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(52, 20)
        Me.PosY.TabIndex = 345
        '
        'PosX
        '
        Me.PosX.Location = New System.Drawing.Point(5, 32)
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(52, 20)
        Me.PosX.TabIndex = 344
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(58, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 343
        Me.Label13.Text = "Position Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(59, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 16)
        Me.Label14.TabIndex = 342
        Me.Label14.Text = "Position X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsRadial
        '
        Me.IsRadial.AutoSize = True
        Me.IsRadial.Location = New System.Drawing.Point(151, 3)
        Me.IsRadial.Name = "IsRadial"
        Me.IsRadial.Size = New System.Drawing.Size(55, 18)
        Me.IsRadial.TabIndex = 346
        Me.IsRadial.Text = "Radial"
        Me.IsRadial.UseVisualStyleBackColor = True
        '
        'IsPoint
        '
        Me.IsPoint.AutoSize = True
        Me.IsPoint.Location = New System.Drawing.Point(3, 214)
        Me.IsPoint.Name = "IsPoint"
        Me.IsPoint.Size = New System.Drawing.Size(128, 18)
        Me.IsPoint.TabIndex = 347
        Me.IsPoint.Text = "Affichage des puces"
        Me.IsPoint.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "VariableAnalyse"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(3, 238)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(143, 37)
        Me.Button5.TabIndex = 348
        Me.Button5.Text = "Puces"
        Me.Button5.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(456, 19)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(135, 20)
        Me.NomFic.TabIndex = 353
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(453, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 352
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchRadar
        '
        Me.SchRadar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchRadar.ItemHeight = 16
        Me.SchRadar.Location = New System.Drawing.Point(323, 17)
        Me.SchRadar.Name = "SchRadar"
        Me.SchRadar.Size = New System.Drawing.Size(132, 22)
        Me.SchRadar.TabIndex = 351
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(320, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(135, 16)
        Me.Label2.TabIndex = 350
        Me.Label2.Text = "Radars prédéfinis"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "Creer"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(597, 19)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 20)
        Me.Button11.TabIndex = 349
        Me.Button11.Text = "Créer"
        Me.Button11.Texte = Nothing
        '
        'IsValeur
        '
        Me.IsValeur.AutoSize = True
        Me.IsValeur.Location = New System.Drawing.Point(149, 92)
        Me.IsValeur.Name = "IsValeur"
        Me.IsValeur.Size = New System.Drawing.Size(134, 18)
        Me.IsValeur.TabIndex = 354
        Me.IsValeur.Text = "Affichage des valeurs"
        Me.IsValeur.UseVisualStyleBackColor = True
        '
        'IsAbscisses
        '
        Me.IsAbscisses.AutoSize = True
        Me.IsAbscisses.Location = New System.Drawing.Point(149, 164)
        Me.IsAbscisses.Name = "IsAbscisses"
        Me.IsAbscisses.Size = New System.Drawing.Size(148, 18)
        Me.IsAbscisses.TabIndex = 355
        Me.IsAbscisses.Text = "Affichage des abscisses"
        Me.IsAbscisses.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "DatabaseConnect"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(5, 80)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(141, 23)
        Me.Button1.TabIndex = 361
        Me.Button1.Text = "Données"
        Me.Button1.Texte = Nothing
        '
        'MyRadarProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(662, 279)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyRadarProprietes"
        Me.Text = "Proprietes du radar"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rayon As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsSchema As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents PosY As System.Windows.Forms.TextBox
    Friend WithEvents PosX As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents IsRadial As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsPoint As System.Windows.Forms.CheckBox
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchRadar As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsAbscisses As System.Windows.Forms.CheckBox
    Friend WithEvents IsValeur As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
End Class
End Namespace
