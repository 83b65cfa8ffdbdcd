Namespace Formes.Divers
Partial Class MiseEnPage
    Inherits Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents HC As Windows.Forms.TextBoxNumber
    Friend WithEvents WC As Windows.Forms.TextBoxNumber
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GR1 As System.Windows.Forms.GroupBox
    Friend WithEvents YC As Windows.Forms.TextBoxNumber
    Friend WithEvents XC As Windows.Forms.TextBoxNumber
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Page As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Oriente As System.Windows.Forms.ComboBox
    Friend WithEvents Ajuster As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsLegendeAjuster As System.Windows.Forms.CheckBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents GRORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ParentORI As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents IsPagePerso As System.Windows.Forms.CheckBox
    Friend WithEvents Imprimante As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Y As Windows.Forms.TextBoxNumber
    Friend WithEvents X As Windows.Forms.TextBoxNumber
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents IsRedim As System.Windows.Forms.CheckBox
    Friend WithEvents Rapport As Windows.Forms.TextBoxNumber
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents IsRapport As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents DPI As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents YMarge As Windows.Forms.TextBoxNumber
    Friend WithEvents XMarge As Windows.Forms.TextBoxNumber
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents HMarge As Windows.Forms.TextBoxNumber
    Friend WithEvents WMarge As Windows.Forms.TextBoxNumber
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MiseEnPage))
        Me.Button2 = New Windows.Forms.Button(Me.components)
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Rapport = New Windows.Forms.TextBoxNumber()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.IsRapport = New System.Windows.Forms.CheckBox()
        Me.IsRedim = New System.Windows.Forms.CheckBox()
        Me.Y = New Windows.Forms.TextBoxNumber()
        Me.X = New Windows.Forms.TextBoxNumber()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button3 = New Windows.Forms.Button(Me.components)
        Me.YC = New Windows.Forms.TextBoxNumber()
        Me.XC = New Windows.Forms.TextBoxNumber()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.HC = New Windows.Forms.TextBoxNumber()
        Me.WC = New Windows.Forms.TextBoxNumber()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GR1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.YMarge = New Windows.Forms.TextBoxNumber()
        Me.XMarge = New Windows.Forms.TextBoxNumber()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HMarge = New Windows.Forms.TextBoxNumber()
        Me.WMarge = New Windows.Forms.TextBoxNumber()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DPI = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Imprimante = New System.Windows.Forms.ComboBox()
        Me.Button4 = New Windows.Forms.Button(Me.components)
        Me.IsPagePerso = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Oriente = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Page = New System.Windows.Forms.ComboBox()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Ajuster = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.IsLegendeAjuster = New System.Windows.Forms.CheckBox()
        Me.LORI = New System.Windows.Forms.Label()
        Me.GRORI = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ParentORI = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GR1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Ajuster)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GR1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(710, 532)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(606, 496)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 32)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(502, 496)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Rapport)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.IsRapport)
        Me.GroupBox1.Controls.Add(Me.IsRedim)
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.YC)
        Me.GroupBox1.Controls.Add(Me.XC)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.HC)
        Me.GroupBox1.Controls.Add(Me.WC)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Location = New System.Drawing.Point(383, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(319, 139)
        Me.GroupBox1.TabIndex = 140
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Position de la carte"
        '
        'Rapport
        '
        Me.Rapport.BackColor = System.Drawing.Color.White
        Me.Rapport.Location = New System.Drawing.Point(264, 110)
        Me.Rapport.Name = "Rapport"
        Me.Rapport.Size = New System.Drawing.Size(48, 20)
        Me.Rapport.TabIndex = 221
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(211, 110)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(45, 24)
        Me.Label5.TabIndex = 220
        Me.Label5.Text = "Rapport"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsRapport
        '
        Me.IsRapport.AutoSize = True
        Me.IsRapport.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsRapport.Location = New System.Drawing.Point(196, 86)
        Me.IsRapport.Name = "IsRapport"
        Me.IsRapport.Size = New System.Drawing.Size(116, 18)
        Me.IsRapport.TabIndex = 219
        Me.IsRapport.Text = "Changer le rapport"
        Me.IsRapport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsRapport.UseVisualStyleBackColor = True
        '
        'IsRedim
        '
        Me.IsRedim.AutoSize = True
        Me.IsRedim.Location = New System.Drawing.Point(9, 100)
        Me.IsRedim.Name = "IsRedim"
        Me.IsRedim.Size = New System.Drawing.Size(160, 32)
        Me.IsRedim.TabIndex = 218
        Me.IsRedim.Text = "Redimensionner les polices," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "les légendes ..."
        Me.IsRedim.UseVisualStyleBackColor = True
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(57, 41)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 20)
        Me.Y.TabIndex = 217
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(56, 19)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(49, 20)
        Me.X.TabIndex = 216
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 37)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(51, 24)
        Me.Label10.TabIndex = 215
        Me.Label10.Text = "Cadre Y"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(51, 24)
        Me.Label11.TabIndex = 214
        Me.Label11.Text = "Cadre X"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = "Equerre"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Distance"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(9, 67)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 30)
        Me.Button3.TabIndex = 213
        Me.Button3.Text = "Ajuster la carte au cadre"
        Me.Button3.Texte = Nothing
        '
        'YC
        '
        Me.YC.BackColor = System.Drawing.Color.White
        Me.YC.Location = New System.Drawing.Point(154, 40)
        Me.YC.Name = "YC"
        Me.YC.Size = New System.Drawing.Size(48, 20)
        Me.YC.TabIndex = 144
        '
        'XC
        '
        Me.XC.BackColor = System.Drawing.Color.White
        Me.XC.Location = New System.Drawing.Point(154, 16)
        Me.XC.Name = "XC"
        Me.XC.Size = New System.Drawing.Size(48, 20)
        Me.XC.TabIndex = 143
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(122, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(24, 24)
        Me.Label1.TabIndex = 142
        Me.Label1.Text = "Y"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(122, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(24, 24)
        Me.Label2.TabIndex = 141
        Me.Label2.Text = "X"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HC
        '
        Me.HC.BackColor = System.Drawing.Color.White
        Me.HC.Location = New System.Drawing.Point(264, 40)
        Me.HC.Name = "HC"
        Me.HC.Size = New System.Drawing.Size(48, 20)
        Me.HC.TabIndex = 140
        '
        'WC
        '
        Me.WC.BackColor = System.Drawing.Color.White
        Me.WC.Location = New System.Drawing.Point(264, 16)
        Me.WC.Name = "WC"
        Me.WC.Size = New System.Drawing.Size(48, 20)
        Me.WC.TabIndex = 139
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(211, 40)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(45, 24)
        Me.Label12.TabIndex = 138
        Me.Label12.Text = "Hauteur"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(208, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(48, 24)
        Me.Label13.TabIndex = 137
        Me.Label13.Text = "Largeur"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GR1
        '
        Me.GR1.BackColor = System.Drawing.Color.Transparent
        Me.GR1.Controls.Add(Me.GroupBox3)
        Me.GR1.Controls.Add(Me.DPI)
        Me.GR1.Controls.Add(Me.Label6)
        Me.GR1.Controls.Add(Me.Imprimante)
        Me.GR1.Controls.Add(Me.Button4)
        Me.GR1.Controls.Add(Me.IsPagePerso)
        Me.GR1.Controls.Add(Me.Label4)
        Me.GR1.Controls.Add(Me.Oriente)
        Me.GR1.Controls.Add(Me.Label3)
        Me.GR1.Controls.Add(Me.Page)
        Me.GR1.Location = New System.Drawing.Point(8, 8)
        Me.GR1.Name = "GR1"
        Me.GR1.Size = New System.Drawing.Size(369, 139)
        Me.GR1.TabIndex = 139
        Me.GR1.TabStop = False
        Me.GR1.Text = "Format de la page et imprimantes"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.YMarge)
        Me.GroupBox3.Controls.Add(Me.XMarge)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.HMarge)
        Me.GroupBox3.Controls.Add(Me.WMarge)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Location = New System.Drawing.Point(218, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(147, 111)
        Me.GroupBox3.TabIndex = 202
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Marges"
        '
        'YMarge
        '
        Me.YMarge.BackColor = System.Drawing.Color.White
        Me.YMarge.Location = New System.Drawing.Point(11, 81)
        Me.YMarge.Name = "YMarge"
        Me.YMarge.Size = New System.Drawing.Size(48, 20)
        Me.YMarge.TabIndex = 144
        '
        'XMarge
        '
        Me.XMarge.BackColor = System.Drawing.Color.White
        Me.XMarge.Location = New System.Drawing.Point(11, 37)
        Me.XMarge.Name = "XMarge"
        Me.XMarge.Size = New System.Drawing.Size(48, 20)
        Me.XMarge.TabIndex = 143
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(13, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 18)
        Me.Label7.TabIndex = 142
        Me.Label7.Text = "Haut"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(13, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 19)
        Me.Label8.TabIndex = 141
        Me.Label8.Text = "Gauche"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'HMarge
        '
        Me.HMarge.BackColor = System.Drawing.Color.White
        Me.HMarge.Location = New System.Drawing.Point(90, 81)
        Me.HMarge.Name = "HMarge"
        Me.HMarge.Size = New System.Drawing.Size(48, 20)
        Me.HMarge.TabIndex = 140
        '
        'WMarge
        '
        Me.WMarge.BackColor = System.Drawing.Color.White
        Me.WMarge.Location = New System.Drawing.Point(90, 37)
        Me.WMarge.Name = "WMarge"
        Me.WMarge.Size = New System.Drawing.Size(48, 20)
        Me.WMarge.TabIndex = 139
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(87, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 12)
        Me.Label9.TabIndex = 138
        Me.Label9.Text = "Bas"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(87, 15)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(36, 20)
        Me.Label14.TabIndex = 137
        Me.Label14.Text = "Droite"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DPI
        '
        Me.DPI.Items.AddRange(New Object() {"72", "96", "100", "150", "200", "300", "600"})
        Me.DPI.Location = New System.Drawing.Point(114, 84)
        Me.DPI.Name = "DPI"
        Me.DPI.Size = New System.Drawing.Size(95, 22)
        Me.DPI.TabIndex = 201
        Me.DPI.Text = "96"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(116, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 16)
        Me.Label6.TabIndex = 200
        Me.Label6.Text = "Résolution (dpi)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Imprimante
        '
        Me.Imprimante.Location = New System.Drawing.Point(4, 84)
        Me.Imprimante.Name = "Imprimante"
        Me.Imprimante.Size = New System.Drawing.Size(106, 22)
        Me.Imprimante.TabIndex = 198
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Imprimer"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(4, 60)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(106, 22)
        Me.Button4.TabIndex = 197
        Me.Button4.Text = "Imprimantes ..."
        Me.Button4.Texte = Nothing
        '
        'IsPagePerso
        '
        Me.IsPagePerso.AutoSize = True
        Me.IsPagePerso.Location = New System.Drawing.Point(6, 115)
        Me.IsPagePerso.Name = "IsPagePerso"
        Me.IsPagePerso.Size = New System.Drawing.Size(88, 18)
        Me.IsPagePerso.TabIndex = 196
        Me.IsPagePerso.Text = "Personnalisé"
        Me.IsPagePerso.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 144
        Me.Label4.Text = "Orientation"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Oriente
        '
        Me.Oriente.Location = New System.Drawing.Point(6, 32)
        Me.Oriente.Name = "Oriente"
        Me.Oriente.Size = New System.Drawing.Size(96, 22)
        Me.Oriente.TabIndex = 143
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(108, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 142
        Me.Label3.Text = "Format"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Page
        '
        Me.Page.Location = New System.Drawing.Point(108, 32)
        Me.Page.Name = "Page"
        Me.Page.Size = New System.Drawing.Size(101, 22)
        Me.Page.TabIndex = 141
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(8, 153)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(694, 335)
        Me.P.TabIndex = 141
        Me.P.TabStop = False
        '
        'Ajuster
        '
        Me.Ajuster.BackColor = System.Drawing.Color.Transparent
        Me.Ajuster.Location = New System.Drawing.Point(9, 494)
        Me.Ajuster.Name = "Ajuster"
        Me.Ajuster.Size = New System.Drawing.Size(341, 34)
        Me.Ajuster.TabIndex = 152
        Me.Ajuster.Text = "Ajuster la carte à la taille du cadre bleu" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(La carte remplie l" & _
            "e cadre bleu, cela annule les zooms)"
        Me.Ajuster.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.IsLegendeAjuster)
        Me.GroupBox2.Controls.Add(Me.LORI)
        Me.GroupBox2.Controls.Add(Me.GRORI)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.ParentORI)
        Me.GroupBox2.Location = New System.Drawing.Point(174, 311)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(160, 126)
        Me.GroupBox2.TabIndex = 211
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légendes"
        Me.GroupBox2.Visible = False
        '
        'IsLegendeAjuster
        '
        Me.IsLegendeAjuster.AutoSize = True
        Me.IsLegendeAjuster.Location = New System.Drawing.Point(9, 102)
        Me.IsLegendeAjuster.Name = "IsLegendeAjuster"
        Me.IsLegendeAjuster.Size = New System.Drawing.Size(145, 18)
        Me.IsLegendeAjuster.TabIndex = 195
        Me.IsLegendeAjuster.Text = "Ajuster automatiquement"
        Me.IsLegendeAjuster.UseVisualStyleBackColor = True
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(8, 56)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(8, 72)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(128, 22)
        Me.GRORI.TabIndex = 193
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Type de parent"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(8, 32)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(128, 22)
        Me.ParentORI.TabIndex = 191
        '
        'MiseEnPage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(710, 532)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "MiseEnPage"
        Me.IsHeader = False
        Me.Name = "MiseEnPage"
        Me.Text = "Mise en page de la carte"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GR1.ResumeLayout(False)
        Me.GR1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
