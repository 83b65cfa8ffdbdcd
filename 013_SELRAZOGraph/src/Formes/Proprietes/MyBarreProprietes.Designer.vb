Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyBarreProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Is3D As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Largeur As System.Windows.Forms.TextBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsSchema As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchRadar As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsEmpile As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsAbscisses As System.Windows.Forms.CheckBox
    Friend WithEvents IsValeur As System.Windows.Forms.CheckBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyBarreProprietes))
        Me.Epaisseur3D = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Is3D = New System.Windows.Forms.CheckBox
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Largeur = New System.Windows.Forms.TextBox
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsSchema = New System.Windows.Forms.CheckBox
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsEmpile = New System.Windows.Forms.CheckBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsValeur = New System.Windows.Forms.CheckBox
        Me.IsAbscisses = New System.Windows.Forms.CheckBox
        Me.PanelControls.SuspendLayout()
        CType(Me.Epaisseur3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsAbscisses)
        Me.PanelControls.Controls.Add(Me.IsValeur)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.IsEmpile)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchRadar)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.IsSchema)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Largeur)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Is3D)
        Me.PanelControls.Controls.Add(Me.Epaisseur3D)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(698, 320)
        '
        'Epaisseur3D
        '
        Me.Epaisseur3D.Location = New System.Drawing.Point(5, 20)
        Me.Epaisseur3D.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Epaisseur3D.Name = "Epaisseur3D"
        Me.Epaisseur3D.Size = New System.Drawing.Size(48, 20)
        Me.Epaisseur3D.TabIndex = 291
        Me.Epaisseur3D.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(59, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Epaisseur 3D"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(154, 69)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(539, 209)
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
        Me.Button6.Location = New System.Drawing.Point(2, 192)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(143, 41)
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
        Me.Button4.Location = New System.Drawing.Point(597, 284)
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
        Me.Button3.Location = New System.Drawing.Point(485, 284)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Is3D
        '
        Me.Is3D.AutoSize = True
        Me.Is3D.Location = New System.Drawing.Point(5, 2)
        Me.Is3D.Name = "Is3D"
        Me.Is3D.Size = New System.Drawing.Size(90, 18)
        Me.Is3D.TabIndex = 322
        Me.Is3D.Text = "Affichage 3D"
        Me.Is3D.UseVisualStyleBackColor = True
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(151, 43)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(168, 22)
        Me.SchCoul.TabIndex = 327
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(151, 27)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(184, 16)
        Me.Label20.TabIndex = 326
        Me.Label20.Text = "Schémas de couleurs prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(56, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 18)
        Me.Label1.TabIndex = 333
        Me.Label1.Text = "Largeur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Largeur
        '
        Me.Largeur.Location = New System.Drawing.Point(2, 73)
        Me.Largeur.Name = "Largeur"
        Me.Largeur.Size = New System.Drawing.Size(52, 20)
        Me.Largeur.TabIndex = 336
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
        Me.Button7.Location = New System.Drawing.Point(2, 274)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(143, 42)
        Me.Button7.TabIndex = 337
        Me.Button7.Text = "Apparence"
        Me.Button7.Texte = Nothing
        '
        'IsSchema
        '
        Me.IsSchema.AutoSize = True
        Me.IsSchema.Location = New System.Drawing.Point(153, 6)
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
        Me.Button8.Location = New System.Drawing.Point(2, 128)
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
        Me.Button9.Location = New System.Drawing.Point(154, 285)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(143, 32)
        Me.Button9.TabIndex = 340
        Me.Button9.Text = "Légende"
        Me.Button9.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(491, 43)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(135, 24)
        Me.NomFic.TabIndex = 368
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(488, 24)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 367
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchRadar
        '
        Me.SchRadar.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchRadar.ItemHeight = 16
        Me.SchRadar.Location = New System.Drawing.Point(335, 44)
        Me.SchRadar.Name = "SchRadar"
        Me.SchRadar.Size = New System.Drawing.Size(147, 22)
        Me.SchRadar.TabIndex = 366
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(332, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 365
        Me.Label2.Text = "Barres prédéfinis"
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
        Me.Button11.Location = New System.Drawing.Point(632, 44)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 22)
        Me.Button11.TabIndex = 364
        Me.Button11.Text = "Créer"
        Me.Button11.Texte = Nothing
        '
        'IsEmpile
        '
        Me.IsEmpile.AutoSize = True
        Me.IsEmpile.Location = New System.Drawing.Point(3, 47)
        Me.IsEmpile.Name = "IsEmpile"
        Me.IsEmpile.Size = New System.Drawing.Size(104, 18)
        Me.IsEmpile.TabIndex = 369
        Me.IsEmpile.Text = "Barres empilées"
        Me.IsEmpile.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "DatabaseConnect"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(5, 99)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 23)
        Me.Button2.TabIndex = 370
        Me.Button2.Text = "Données"
        Me.Button2.Texte = Nothing
        '
        'IsValeur
        '
        Me.IsValeur.AutoSize = True
        Me.IsValeur.Location = New System.Drawing.Point(3, 168)
        Me.IsValeur.Name = "IsValeur"
        Me.IsValeur.Size = New System.Drawing.Size(134, 18)
        Me.IsValeur.TabIndex = 371
        Me.IsValeur.Text = "Affichage des valeurs"
        Me.IsValeur.UseVisualStyleBackColor = True
        '
        'IsAbscisses
        '
        Me.IsAbscisses.AutoSize = True
        Me.IsAbscisses.Location = New System.Drawing.Point(3, 250)
        Me.IsAbscisses.Name = "IsAbscisses"
        Me.IsAbscisses.Size = New System.Drawing.Size(148, 18)
        Me.IsAbscisses.TabIndex = 372
        Me.IsAbscisses.Text = "Affichage des abscisses"
        Me.IsAbscisses.UseVisualStyleBackColor = True
        '
        'MyBarreProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(698, 370)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyBarreProprietes"
        Me.Text = "Proprietes des barres"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Epaisseur3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Epaisseur3D As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
End Class
End Namespace
