Namespace Formes.Discretisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchemaCouleurs
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents ColorGrid1 As Selrazo.Utilities.Dessin.Colors.ColorGrid
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents IsBords As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents MyToolStripColors1 As Selrazo.Utilities.Dessin.Colors.MyToolStripColors
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents MyToolStripButton1 As Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
    Friend WithEvents PBord As System.Windows.Forms.PictureBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Nb As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchemaCouleurs))
        Dim Mybackground1 As Selrazo.Utilities.Dessin.MyBackground = New Selrazo.Utilities.Dessin.MyBackground()
        Dim MyInterieur1 As Selrazo.Utilities.Dessin.MyInterieur = New Selrazo.Utilities.Dessin.MyInterieur()
        Dim Mybord1 As Selrazo.Utilities.Dessin.MyBord = New Selrazo.Utilities.Dessin.MyBord()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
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
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.MyToolStripColors1 = New Selrazo.Utilities.Dessin.Colors.MyToolStripColors()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.MyToolStripButton1 = New Selrazo.Windows.Forms.ToolStrip.MyToolStripButton()
        Me.IsBords = New System.Windows.Forms.CheckBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ColorGrid1 = New Selrazo.Utilities.Dessin.Colors.ColorGrid()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PBord = New System.Windows.Forms.PictureBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.PBord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel3)
        Me.PanelControls.Controls.Add(Me.Panel2)
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(427, 433)
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 24
        Me.SchCoul.Location = New System.Drawing.Point(3, 28)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 30)
        Me.SchCoul.TabIndex = 75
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
        Me.Panel1.Controls.Add(Me.PBord)
        Me.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.SchCoul)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.NomFic)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(427, 98)
        Me.Panel1.TabIndex = 134
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.MyToolStripColors1)
        Me.FlowLayoutPanel1.Controls.Add(Me.ToolStrip1)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 70)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(272, 28)
        Me.FlowLayoutPanel1.TabIndex = 134
        '
        'MyToolStripColors1
        '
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
        Me.Panel2.Location = New System.Drawing.Point(0, 381)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(427, 52)
        Me.Panel2.TabIndex = 135
        '
        'ColorGrid1
        '
        Me.ColorGrid1.CellSize = New System.Drawing.Size(48, 48)
        MyInterieur1.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Vertical
        MyInterieur1.BackDegradeSigma = 0.5!
        MyInterieur1.BackDegradeVitesse = 0.5!
        MyInterieur1.Centre = New System.Drawing.Point(50, 50)
        MyInterieur1.Col2 = System.Drawing.Color.Transparent
        MyInterieur1.Col1 = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        MyInterieur1.IsBack = False
        MyInterieur1.IsDegrade = False
        MyInterieur1.IsHachure = False
        MyInterieur1.Nom = ""
        MyInterieur1.Opacite = 100
        MyInterieur1.TypeHachure = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
        Mybackground1.Background = MyInterieur1
        Mybord1.Color1 = System.Drawing.Color.Black
        Mybord1.Color2 = System.Drawing.Color.Black
        Mybord1.DWidth1 = 1.0!
        Mybord1.DWidth2 = 1.0!
        Mybord1.Espace1 = 1.0!
        Mybord1.Espace2 = 1.0!
        Mybord1.EspaceDot = 10.0!
        Mybord1.IsBord = False
        Mybord1.LongueurDot = 1.0!
        Mybord1.Nom = ""
        Mybord1.Opacite = 100
        Mybord1.Pointille = System.Drawing.Drawing2D.DashCap.Flat
        Mybord1.Tension = 0
        Mybord1.Type = Selrazo.Config.IBord.TypeBordure.RouteSimple
        Mybackground1.Bord = Mybord1
        Mybackground1.Bordure = Mybord1
        Mybackground1.Interieur = MyInterieur1
        Mybackground1.Nom = ""
        Me.ColorGrid1.Color = Mybackground1
        Me.ColorGrid1.Columns = 8
        Me.ColorGrid1.EditMode = Selrazo.Utilities.Dessin.Colors.ColorEditingMode.Both
        Me.ColorGrid1.IsBord = False
        Me.ColorGrid1.Location = New System.Drawing.Point(3, 3)
        Me.ColorGrid1.Name = "ColorGrid1"
        Me.ColorGrid1.Palette = Nothing
        Me.ColorGrid1.ShowCustomColors = False
        Me.ColorGrid1.Size = New System.Drawing.Size(415, 58)
        Me.ColorGrid1.TabIndex = 133
        Me.ColorGrid1.IsContextMenu = True
        '
        'Panel3
        '
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.ColorGrid1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 98)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(427, 283)
        Me.Panel3.TabIndex = 136
        '
        'PBord
        '
        Me.PBord.Location = New System.Drawing.Point(277, 69)
        Me.PBord.Name = "PBord"
        Me.PBord.Size = New System.Drawing.Size(144, 29)
        Me.PBord.TabIndex = 135
        Me.PBord.TabStop = False
        '
        'SchemaCouleurs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(427, 433)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "SchemaCouleurs"
        Me.Text = "Palettes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PBord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
