Namespace Formes.Transformations
Partial Class MyFusionReseaux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not mBmp Is Nothing Then
                mBmp.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents HBBand1 As Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton2 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton10 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton11 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton12 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton4 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton5 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Windows.Forms.HoverGradientButton
    Friend WithEvents IsSimultane As System.Windows.Forms.CheckBox
    Friend WithEvents IsDeplaceAll As System.Windows.Forms.CheckBox
    Friend WithEvents HoverGradientButton9 As Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton8 As Windows.Forms.HoverGradientButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Facteur As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Zone As System.Windows.Forms.ComboBox
    Friend WithEvents IsEtiquette As System.Windows.Forms.CheckBox
    Friend WithEvents LL As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents XY As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton13 As Windows.Forms.HoverGradientButton
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyFusionReseaux))
        Me.Button2 = New Windows.Forms.Button(Me.components)
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton7 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton1 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton10 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton8 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton9 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton11 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton12 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.IsSimultane = New System.Windows.Forms.CheckBox
        Me.IsDeplaceAll = New System.Windows.Forms.CheckBox
        Me.Facteur = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.Zone = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsEtiquette = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.XY = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.LL = New System.Windows.Forms.Label
        Me.HoverGradientButton13 = New Selrazo.Windows.Forms.HoverGradientButton
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HBBand1.SuspendLayout()
        CType(Me.Facteur, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.LL)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.XY)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.IsEtiquette)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Zone)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Facteur)
        Me.PanelControls.Controls.Add(Me.IsDeplaceAll)
        Me.PanelControls.Controls.Add(Me.IsSimultane)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(794, 678)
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
        Me.Button2.Location = New System.Drawing.Point(704, 699)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(618, 700)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 699)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 14)
        Me.Label1.TabIndex = 103
        '
        'P
        '
        Me.P.Location = New System.Drawing.Point(3, 54)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(788, 642)
        Me.P.TabIndex = 104
        Me.P.TabStop = False
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangMargin = 10
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton7)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton10)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton8)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton9)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton11)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton12)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton13)
        Me.HBBand1.Location = New System.Drawing.Point(6, 6)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(352, 32)
        Me.HBBand1.TabIndex = 229
        '
        'HoverGradientButton4
        '
        Me.HoverGradientButton4.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton4.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton4.BorderHover = True
        Me.HoverGradientButton4.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton4.BorderNormal = True
        Me.HoverGradientButton4.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton4.Image = CType(resources.GetObject("HoverGradientButton4.Image"), System.Drawing.Image)
        Me.HoverGradientButton4.ImageIndex = 79
        Me.HoverGradientButton4.ImageString = "FlecheNormale"
        Me.HoverGradientButton4.Location = New System.Drawing.Point(36, 4)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton4.TabIndex = 21
        Me.HoverGradientButton4.Tag = "C_NORMAL"
        Me.HoverGradientButton4.ToolTipActive = True
        Me.HoverGradientButton4.ToolTipText = "Mode normal"
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = True
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = True
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.Image = CType(resources.GetObject("HoverGradientButton6.Image"), System.Drawing.Image)
        Me.HoverGradientButton6.ImageIndex = 15
        Me.HoverGradientButton6.ImageString = "Main"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(62, 4)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 24
        Me.HoverGradientButton6.Tag = "C_MAIN"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HoverGradientButton6.ToolTipText = "Déplacer"
        '
        'HoverGradientButton5
        '
        Me.HoverGradientButton5.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton5.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton5.BorderHover = True
        Me.HoverGradientButton5.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton5.BorderNormal = True
        Me.HoverGradientButton5.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton5.Image = CType(resources.GetObject("HoverGradientButton5.Image"), System.Drawing.Image)
        Me.HoverGradientButton5.ImageIndex = 15
        Me.HoverGradientButton5.ImageString = "LoupePlus"
        Me.HoverGradientButton5.Location = New System.Drawing.Point(88, 4)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton5.TabIndex = 23
        Me.HoverGradientButton5.Tag = "C_ZOOMPLUS"
        Me.HoverGradientButton5.ToolTipActive = True
        Me.HoverGradientButton5.ToolTipText = "Zoomer"
        '
        'HoverGradientButton3
        '
        Me.HoverGradientButton3.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton3.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton3.BorderHover = True
        Me.HoverGradientButton3.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton3.BorderNormal = True
        Me.HoverGradientButton3.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton3.Image = CType(resources.GetObject("HoverGradientButton3.Image"), System.Drawing.Image)
        Me.HoverGradientButton3.ImageIndex = 15
        Me.HoverGradientButton3.ImageString = "LoupeMoins"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(114, 4)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 22
        Me.HoverGradientButton3.Tag = "C_ZOOMMOINS"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HoverGradientButton3.ToolTipText = "Dézoomer"
        '
        'HoverGradientButton7
        '
        Me.HoverGradientButton7.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton7.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton7.BorderHover = True
        Me.HoverGradientButton7.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton7.BorderNormal = True
        Me.HoverGradientButton7.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton7.Image = CType(resources.GetObject("HoverGradientButton7.Image"), System.Drawing.Image)
        Me.HoverGradientButton7.ImageIndex = 74
        Me.HoverGradientButton7.ImageString = "DeplacementPoint"
        Me.HoverGradientButton7.Location = New System.Drawing.Point(140, 4)
        Me.HoverGradientButton7.Name = "HoverGradientButton7"
        Me.HoverGradientButton7.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton7.TabIndex = 20
        Me.HoverGradientButton7.Tag = "C_DEPLACER"
        Me.HoverGradientButton7.ToolTipActive = True
        Me.HoverGradientButton7.ToolTipText = "Déplacer un point"
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = True
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = True
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.Image = CType(resources.GetObject("HoverGradientButton2.Image"), System.Drawing.Image)
        Me.HoverGradientButton2.ImageIndex = 80
        Me.HoverGradientButton2.ImageString = "InsererPoint"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(166, 4)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 15
        Me.HoverGradientButton2.Tag = "C_INSERTAV"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Insérez avant"
        '
        'HoverGradientButton1
        '
        Me.HoverGradientButton1.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton1.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton1.BorderHover = True
        Me.HoverGradientButton1.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton1.BorderNormal = True
        Me.HoverGradientButton1.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton1.Image = CType(resources.GetObject("HoverGradientButton1.Image"), System.Drawing.Image)
        Me.HoverGradientButton1.ImageIndex = 80
        Me.HoverGradientButton1.ImageString = "InsererPoint"
        Me.HoverGradientButton1.Location = New System.Drawing.Point(192, 4)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton1.TabIndex = 14
        Me.HoverGradientButton1.Tag = "C_INSERTAP"
        Me.HoverGradientButton1.ToolTipActive = True
        Me.HoverGradientButton1.ToolTipText = "Insérez après"
        '
        'HoverGradientButton10
        '
        Me.HoverGradientButton10.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton10.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton10.BorderHover = True
        Me.HoverGradientButton10.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton10.BorderNormal = True
        Me.HoverGradientButton10.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton10.ImageIndex = 15
        Me.HoverGradientButton10.ImageString = "SupprimerPoint"
        Me.HoverGradientButton10.Location = New System.Drawing.Point(218, 4)
        Me.HoverGradientButton10.Name = "HoverGradientButton10"
        Me.HoverGradientButton10.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton10.TabIndex = 10
        Me.HoverGradientButton10.Tag = "C_SUPPRPT"
        Me.HoverGradientButton10.ToolTipActive = True
        Me.HoverGradientButton10.ToolTipText = "Supprimer un point"
        '
        'HoverGradientButton8
        '
        Me.HoverGradientButton8.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton8.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton8.BorderHover = True
        Me.HoverGradientButton8.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton8.BorderNormal = True
        Me.HoverGradientButton8.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton8.Image = CType(resources.GetObject("HoverGradientButton8.Image"), System.Drawing.Image)
        Me.HoverGradientButton8.ImageIndex = 15
        Me.HoverGradientButton8.ImageString = "Numerique"
        Me.HoverGradientButton8.Location = New System.Drawing.Point(244, 4)
        Me.HoverGradientButton8.Name = "HoverGradientButton8"
        Me.HoverGradientButton8.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton8.TabIndex = 25
        Me.HoverGradientButton8.Tag = "C_ISOLE"
        Me.HoverGradientButton8.ToolTipActive = True
        Me.HoverGradientButton8.ToolTipText = "Détecter les incohérences de connexion"
        '
        'HoverGradientButton9
        '
        Me.HoverGradientButton9.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton9.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton9.BorderHover = True
        Me.HoverGradientButton9.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton9.BorderNormal = True
        Me.HoverGradientButton9.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton9.Image = CType(resources.GetObject("HoverGradientButton9.Image"), System.Drawing.Image)
        Me.HoverGradientButton9.ImageIndex = 15
        Me.HoverGradientButton9.ImageString = "Numerique"
        Me.HoverGradientButton9.Location = New System.Drawing.Point(270, 4)
        Me.HoverGradientButton9.Name = "HoverGradientButton9"
        Me.HoverGradientButton9.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton9.TabIndex = 26
        Me.HoverGradientButton9.Tag = "C_NON_CONNECTES"
        Me.HoverGradientButton9.ToolTipActive = True
        Me.HoverGradientButton9.ToolTipText = "Corriger les incohérences de connexion"
        '
        'HoverGradientButton11
        '
        Me.HoverGradientButton11.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton11.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton11.BorderHover = True
        Me.HoverGradientButton11.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton11.BorderNormal = True
        Me.HoverGradientButton11.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton11.ImageIndex = 15
        Me.HoverGradientButton11.ImageString = "Numerique"
        Me.HoverGradientButton11.Location = New System.Drawing.Point(296, 4)
        Me.HoverGradientButton11.Name = "HoverGradientButton11"
        Me.HoverGradientButton11.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton11.TabIndex = 26
        Me.HoverGradientButton11.Tag = "C_AIMANTE"
        Me.HoverGradientButton11.ToolTipActive = True
        Me.HoverGradientButton11.ToolTipText = "Reconnecter les voisins non connectés"
        '
        'HoverGradientButton12
        '
        Me.HoverGradientButton12.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton12.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton12.BorderHover = True
        Me.HoverGradientButton12.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton12.BorderNormal = True
        Me.HoverGradientButton12.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton12.ImageIndex = 15
        Me.HoverGradientButton12.ImageString = "SupprimerPoint"
        Me.HoverGradientButton12.Location = New System.Drawing.Point(322, 4)
        Me.HoverGradientButton12.Name = "HoverGradientButton12"
        Me.HoverGradientButton12.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton12.TabIndex = 26
        Me.HoverGradientButton12.Tag = "C_ELIMINE_DOUBLONS"
        Me.HoverGradientButton12.ToolTipActive = True
        Me.HoverGradientButton12.ToolTipText = "Supprimer les doublons"
        '
        'IsSimultane
        '
        Me.IsSimultane.AutoSize = True
        Me.IsSimultane.Location = New System.Drawing.Point(532, 3)
        Me.IsSimultane.Name = "IsSimultane"
        Me.IsSimultane.Size = New System.Drawing.Size(231, 18)
        Me.IsSimultane.TabIndex = 230
        Me.IsSimultane.Text = "Déplacer les points limlitrofs simultanément"
        Me.IsSimultane.UseVisualStyleBackColor = True
        '
        'IsDeplaceAll
        '
        Me.IsDeplaceAll.AutoSize = True
        Me.IsDeplaceAll.Location = New System.Drawing.Point(532, 20)
        Me.IsDeplaceAll.Name = "IsDeplaceAll"
        Me.IsDeplaceAll.Size = New System.Drawing.Size(259, 18)
        Me.IsDeplaceAll.TabIndex = 231
        Me.IsDeplaceAll.Text = "Restreindre les déplacement à la zone principale"
        Me.IsDeplaceAll.UseVisualStyleBackColor = True
        '
        'Facteur
        '
        Me.Facteur.Location = New System.Drawing.Point(476, 3)
        Me.Facteur.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Facteur.Name = "Facteur"
        Me.Facteur.Size = New System.Drawing.Size(50, 20)
        Me.Facteur.TabIndex = 232
        Me.Facteur.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(361, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 14)
        Me.Label2.TabIndex = 233
        Me.Label2.Text = "Facteur de zoom (%)"
        '
        'Zone
        '
        Me.Zone.FormattingEnabled = True
        Me.Zone.Location = New System.Drawing.Point(267, 699)
        Me.Zone.Name = "Zone"
        Me.Zone.Size = New System.Drawing.Size(126, 22)
        Me.Zone.TabIndex = 234
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(229, 702)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 14)
        Me.Label3.TabIndex = 235
        Me.Label3.Text = "Zone"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "SupprimerPolygone"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(399, 699)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(92, 24)
        Me.Button3.TabIndex = 236
        Me.Button3.Text = "Supprimer"
        Me.Button3.Texte = Nothing
        '
        'IsEtiquette
        '
        Me.IsEtiquette.AutoSize = True
        Me.IsEtiquette.Location = New System.Drawing.Point(364, 22)
        Me.IsEtiquette.Name = "IsEtiquette"
        Me.IsEtiquette.Size = New System.Drawing.Size(133, 18)
        Me.IsEtiquette.TabIndex = 237
        Me.IsEtiquette.Text = "Afficher les étiquettes"
        Me.IsEtiquette.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 37)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 14)
        Me.Label4.TabIndex = 238
        Me.Label4.Text = "Coordonnées XY :"
        '
        'XY
        '
        Me.XY.AutoSize = True
        Me.XY.Location = New System.Drawing.Point(108, 37)
        Me.XY.Name = "XY"
        Me.XY.Size = New System.Drawing.Size(22, 14)
        Me.XY.TabIndex = 239
        Me.XY.Text = "XY"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(396, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(123, 14)
        Me.Label5.TabIndex = 240
        Me.Label5.Text = "Coordonnées Long/Lat :"
        '
        'LL
        '
        Me.LL.AutoSize = True
        Me.LL.Location = New System.Drawing.Point(525, 37)
        Me.LL.Name = "LL"
        Me.LL.Size = New System.Drawing.Size(19, 14)
        Me.LL.TabIndex = 241
        Me.LL.Text = "LL"
        '
        'HoverGradientButton13
        '
        Me.HoverGradientButton13.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton13.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton13.BorderHover = True
        Me.HoverGradientButton13.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton13.BorderNormal = True
        Me.HoverGradientButton13.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton13.ImageIndex = 15
        Me.HoverGradientButton13.ImageString = "Distance"
        Me.HoverGradientButton13.Location = New System.Drawing.Point(10, 4)
        Me.HoverGradientButton13.Name = "HoverGradientButton13"
        Me.HoverGradientButton13.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton13.TabIndex = 28
        Me.HoverGradientButton13.Tag = "C_DECOUPE"
        Me.HoverGradientButton13.ToolTipActive = True
        Me.HoverGradientButton13.ToolTipText = "Découper le réseau en 2"
        '
        'MyFusionReseaux
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(794, 728)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyFusionReseaux"
        Me.Text = "Fusion de réseaux"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HBBand1.ResumeLayout(False)
        CType(Me.Facteur, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
