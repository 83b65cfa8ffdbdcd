Namespace Formes.Proprietes
Partial Class MyCadreProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer

    Friend WithEvents IsMarge As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchRadar As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MargeBas As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MargeHaut As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MargeDroite As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MargeGauche As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

#Region "Dispose"

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing Then If Not (components Is Nothing) Then components.Dispose()

        MyBase.Dispose(disposing)

    End Sub

#End Region

#Region "InitializeComponent"
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyCadreProprietes))
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.IsMarge = New System.Windows.Forms.CheckBox()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SchRadar = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MargeBas = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MargeHaut = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MargeDroite = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MargeGauche = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeBas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeHaut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeDroite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeGauche, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.MargeBas)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.MargeHaut)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.MargeDroite)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.MargeGauche)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchRadar)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.IsMarge)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(516, 249)
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(151, 49)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(358, 209)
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
        Me.Button6.Location = New System.Drawing.Point(3, 157)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(142, 34)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Cadre"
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
        Me.Button4.Location = New System.Drawing.Point(413, 264)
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
        Me.Button3.Location = New System.Drawing.Point(301, 264)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'IsMarge
        '
        Me.IsMarge.AutoSize = True
        Me.IsMarge.Location = New System.Drawing.Point(5, 2)
        Me.IsMarge.Name = "IsMarge"
        Me.IsMarge.Size = New System.Drawing.Size(134, 18)
        Me.IsMarge.TabIndex = 322
        Me.IsMarge.Text = "Affichage des marges"
        Me.IsMarge.UseVisualStyleBackColor = True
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
        Me.Button8.Location = New System.Drawing.Point(3, 117)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(142, 34)
        Me.Button8.TabIndex = 339
        Me.Button8.Text = "Arrière plan"
        Me.Button8.Texte = Nothing
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(307, 20)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(135, 24)
        Me.NomFic.TabIndex = 368
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(304, 1)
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
        Me.SchRadar.Location = New System.Drawing.Point(151, 21)
        Me.SchRadar.Name = "SchRadar"
        Me.SchRadar.Size = New System.Drawing.Size(147, 22)
        Me.SchRadar.TabIndex = 366
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(148, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(150, 16)
        Me.Label2.TabIndex = 365
        Me.Label2.Text = "Cadres prédéfinis"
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
        Me.Button11.Location = New System.Drawing.Point(448, 21)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(61, 22)
        Me.Button11.TabIndex = 364
        Me.Button11.Text = "Créer"
        Me.Button11.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(59, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 376
        Me.Label1.Text = "Marge bas"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeBas
        '
        Me.MargeBas.Location = New System.Drawing.Point(5, 91)
        Me.MargeBas.Name = "MargeBas"
        Me.MargeBas.Size = New System.Drawing.Size(48, 20)
        Me.MargeBas.TabIndex = 375
        Me.MargeBas.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(59, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 374
        Me.Label3.Text = "Marge haut"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeHaut
        '
        Me.MargeHaut.Location = New System.Drawing.Point(5, 72)
        Me.MargeHaut.Name = "MargeHaut"
        Me.MargeHaut.Size = New System.Drawing.Size(48, 20)
        Me.MargeHaut.TabIndex = 373
        Me.MargeHaut.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(59, 46)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 372
        Me.Label11.Text = "Marge droite"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeDroite
        '
        Me.MargeDroite.Location = New System.Drawing.Point(5, 46)
        Me.MargeDroite.Name = "MargeDroite"
        Me.MargeDroite.Size = New System.Drawing.Size(48, 20)
        Me.MargeDroite.TabIndex = 371
        Me.MargeDroite.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(59, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 370
        Me.Label4.Text = "Marge gauche"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeGauche
        '
        Me.MargeGauche.Location = New System.Drawing.Point(5, 27)
        Me.MargeGauche.Name = "MargeGauche"
        Me.MargeGauche.Size = New System.Drawing.Size(48, 20)
        Me.MargeGauche.TabIndex = 369
        Me.MargeGauche.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'MyCadreProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(516, 299)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyCadreProprietes"
        Me.Text = "Proprietes du cadre"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeBas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeHaut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeDroite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeGauche, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
