Namespace Formes.Discretisation
Partial Class SchemaPuces
    Inherits Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim MyPuce1 As Selrazo.Utilities.Dessin.MyPuce = New Selrazo.Utilities.Dessin.MyPuce()
        Dim MyBackground2 As Selrazo.Utilities.Dessin.MyBackground = New Selrazo.Utilities.Dessin.MyBackground()
        Dim MyInterieur2 As Selrazo.Utilities.Dessin.MyInterieur = New Selrazo.Utilities.Dessin.MyInterieur()
        Dim MyBord3 As Selrazo.Utilities.Dessin.MyBord = New Selrazo.Utilities.Dessin.MyBord()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchemaPuces))
        Me.SchPuces = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Nb = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.PBord = New System.Windows.Forms.PictureBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.MyToolStripColors1 = New Selrazo.Utilities.Dessin.Colors.MyToolStripColors()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.MyToolStripButton1 = New Selrazo.Windows.Forms.ToolStrip.MyToolStripButton()
        Me.IsBords = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PuceGrid1 = New Selrazo.Utilities.Dessin.Colors.PuceGrid()
        Me.PanelControls.SuspendLayout()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PBord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel3)
        Me.PanelControls.Controls.Add(Me.Panel2)
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(430, 596)
        '
        'SchPuces
        '
        Me.SchPuces.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchPuces.Images = CType(resources.GetObject("SchPuces.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchPuces.ItemHeight = 24
        Me.SchPuces.Location = New System.Drawing.Point(3, 28)
        Me.SchPuces.Name = "SchPuces"
        Me.SchPuces.ShowText = True
        Me.SchPuces.Size = New System.Drawing.Size(168, 30)
        Me.SchPuces.TabIndex = 75
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(3, 12)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(168, 16)
        Me.Label20.TabIndex = 74
        Me.Label20.Text = "Schémas prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.Button2.Location = New System.Drawing.Point(328, 7)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 40)
        Me.Button2.TabIndex = 73
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Disquette"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(319, 11)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(102, 24)
        Me.Button1.TabIndex = 72
        Me.Button1.Text = "Enregistrer"
        Me.Button1.Texte = Nothing
        '
        'Nb
        '
        Me.Nb.Location = New System.Drawing.Point(4, 24)
        Me.Nb.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Nb.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Nb.Name = "Nb"
        Me.Nb.Size = New System.Drawing.Size(64, 20)
        Me.Nb.TabIndex = 71
        Me.Nb.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(3, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 15)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "Nb couleurs"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(179, 12)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 16)
        Me.Label12.TabIndex = 96
        Me.Label12.Text = "Nom"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(179, 28)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(128, 24)
        Me.NomFic.TabIndex = 97
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(226, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 40)
        Me.Button4.TabIndex = 128
        Me.Button4.Text = "Appliquer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Supprimer"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(319, 39)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(102, 24)
        Me.Button3.TabIndex = 132
        Me.Button3.Text = "Supprimer"
        Me.Button3.Texte = Nothing
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.PBord)
        Me.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.SchPuces)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.NomFic)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(430, 163)
        Me.Panel1.TabIndex = 134
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button6)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 64)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(419, 57)
        Me.GroupBox3.TabIndex = 137
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Importer un schéma de couleurs"
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = "Objects"
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = ""
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(322, 11)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(90, 40)
        Me.Button6.TabIndex = 137
        Me.Button6.Text = "Puces"
        Me.Button6.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = "Palette"
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(180, 11)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(121, 40)
        Me.Button5.TabIndex = 136
        Me.Button5.Text = "Importer"
        Me.Button5.Texte = Nothing
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 24
        Me.SchCoul.Location = New System.Drawing.Point(6, 15)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 30)
        Me.SchCoul.TabIndex = 135
        '
        'PBord
        '
        Me.PBord.Location = New System.Drawing.Point(313, 128)
        Me.PBord.Name = "PBord"
        Me.PBord.Size = New System.Drawing.Size(112, 29)
        Me.PBord.TabIndex = 135
        Me.PBord.TabStop = False
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.MyToolStripColors1)
        Me.FlowLayoutPanel1.Controls.Add(Me.ToolStrip1)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(4, 129)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(303, 28)
        Me.FlowLayoutPanel1.TabIndex = 134
        '
        'MyToolStripColors1
        '
        Me.MyToolStripColors1.ButtonHeight = 24
        Me.MyToolStripColors1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
        Me.MyToolStripColors1.IsBack = True
        Me.MyToolStripColors1.IsBord = True
        Me.MyToolStripColors1.IsLabel = True
        Me.MyToolStripColors1.IsText = False
        Me.MyToolStripColors1.Label = ""
        Me.MyToolStripColors1.Location = New System.Drawing.Point(0, 0)
        Me.MyToolStripColors1.Name = "MyToolStripColors1"
        Me.MyToolStripColors1.Size = New System.Drawing.Size(111, 25)
        Me.MyToolStripColors1.TabIndex = 1
        Me.MyToolStripColors1.Text = "MyToolStripColors1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(111, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(35, 25)
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'MyToolStripButton1
        '
        Me.MyToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.MyToolStripButton1.IconFile = ""
        Me.MyToolStripButton1.Image = CType(resources.GetObject("MyToolStripButton1.Image"), System.Drawing.Image)
        Me.MyToolStripButton1.ImageString = "Bordure"
        Me.MyToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyToolStripButton1.Name = "MyToolStripButton1"
        Me.MyToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.MyToolStripButton1.ToolTipText = "Propriétés des bordures"
        '
        'IsBords
        '
        Me.IsBords.AutoSize = True
        Me.IsBords.Location = New System.Drawing.Point(92, 19)
        Me.IsBords.Name = "IsBords"
        Me.IsBords.Size = New System.Drawing.Size(99, 18)
        Me.IsBords.TabIndex = 133
        Me.IsBords.Text = "Avec bordures"
        Me.IsBords.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.IsBords)
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.Nb)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 544)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(430, 52)
        Me.Panel2.TabIndex = 135
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.PuceGrid1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 163)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(430, 381)
        Me.Panel3.TabIndex = 136
        '
        'PuceGrid1
        '
        Me.PuceGrid1.CellSize = New System.Drawing.Size(48, 48)
        Me.PuceGrid1.Columns = 8
        Me.PuceGrid1.EditMode = Selrazo.Utilities.Dessin.Colors.ColorEditingMode.Both
        Me.PuceGrid1.IsBord = False
        Me.PuceGrid1.IsContextMenu = True
        Me.PuceGrid1.Location = New System.Drawing.Point(3, 3)
        Me.PuceGrid1.Name = "PuceGrid1"
        Me.PuceGrid1.Palette = Nothing
        MyInterieur2.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Radial
        MyInterieur2.BackDegradeSigma = 0.5!
        MyInterieur2.BackDegradeVitesse = 0.5!
        MyInterieur2.Centre = New System.Drawing.Point(50, 50)
        MyInterieur2.Col1 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        MyInterieur2.Col2 = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        MyInterieur2.IsBack = True
        MyInterieur2.IsDegrade = False
        MyInterieur2.IsHachure = False
        MyInterieur2.Nom = Nothing
        MyInterieur2.Opacite = 100
        MyInterieur2.TypeHachure = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
        MyBackground2.Background = MyInterieur2
        MyBord3.Color1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        MyBord3.Color2 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        MyBord3.DWidth1 = 1.0!
        MyBord3.DWidth2 = 1.0!
        MyBord3.Espace1 = 1.0!
        MyBord3.Espace2 = 1.0!
        MyBord3.EspaceDot = 10.0!
        MyBord3.IsBord = False
        MyBord3.LongueurDot = 1.0!
        MyBord3.Nom = Nothing
        MyBord3.Opacite = 100
        MyBord3.Pointille = System.Drawing.Drawing2D.DashCap.Flat
        MyBord3.Tension = 0.0!
        MyBord3.Type = Selrazo.Config.IBord.TypeBordure.RouteSimple
        MyBackground2.Bord = MyBord3
        MyBackground2.Bordure = MyBord3
        MyBackground2.Interieur = MyInterieur2
        MyBackground2.Nom = Nothing
        MyPuce1.Back = MyBackground2
        MyPuce1.Bounds = CType(resources.GetObject("MyPuce1.Bounds"), System.Drawing.RectangleF)
        MyPuce1.IsSymbol = False
        MyPuce1.Nom = Nothing
        MyPuce1.Puce = Selrazo.Utilities.Dessin.MyPuce.TypeDePuce.Disque
        MyPuce1.Symbol = Nothing
        Me.PuceGrid1.Puce = MyPuce1
        Me.PuceGrid1.ShowCustomColors = False
        Me.PuceGrid1.Size = New System.Drawing.Size(415, 58)
        Me.PuceGrid1.TabIndex = 133
        '
        'SchemaPuces
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(430, 596)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "SchemaPuces"
        Me.Text = "Palettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.PBord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents PuceGrid1 As Utilities.Dessin.Colors.PuceGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents IsBords As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MyToolStripColors1 As Utilities.Dessin.Colors.MyToolStripColors
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MyToolStripButton1 As Windows.Forms.ToolStrip.MyToolStripButton
    Friend WithEvents PBord As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents SchCoul As Windows.Forms.MyComboBox
    Friend WithEvents Button6 As Windows.Forms.Button
#Region "Initialisation des Composants"
    Friend WithEvents SchPuces As Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents Nb As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NomFic As Windows.Forms.TextBox
    Friend WithEvents Button4 As Windows.Forms.Button
#End Region
End Class
End Namespace
