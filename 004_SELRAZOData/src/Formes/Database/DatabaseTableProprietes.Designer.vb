Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseTableProprietes
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TailleIndexs As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents TailleFonds As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TailleTables As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PathBase As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Encodage2 As System.Windows.Forms.Label
    Friend WithEvents Infos As System.Windows.Forms.Label
    Friend WithEvents Nom As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Encodage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NVars As System.Windows.Forms.Label
    Friend WithEvents NLignes As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PIcone As System.Windows.Forms.PictureBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseTableProprietes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PIcone = New System.Windows.Forms.PictureBox()
        Me.NLignes = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NVars = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TailleIndexs = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TailleFonds = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TailleTables = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PathBase = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Encodage2 = New System.Windows.Forms.Label()
        Me.Infos = New System.Windows.Forms.Label()
        Me.Encodage = New System.Windows.Forms.Label()
        Me.Nom = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription")
        Me.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName")
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.Add(Me.PIcone)
        Me.GroupBox1.Controls.Add(Me.NLignes)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.NVars)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TailleIndexs)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.TailleFonds)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.TailleTables)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.PathBase)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Encodage2)
        Me.GroupBox1.Controls.Add(Me.Infos)
        Me.GroupBox1.Controls.Add(Me.Encodage)
        Me.GroupBox1.Controls.Add(Me.Nom)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
        Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
        Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
        Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
        Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
        '
        'PIcone
        '
        Me.PIcone.AccessibleDescription = resources.GetString("PIcone.AccessibleDescription")
        Me.PIcone.AccessibleName = resources.GetString("PIcone.AccessibleName")
        Me.PIcone.Anchor = CType(resources.GetObject("PIcone.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PIcone.BackgroundImage = CType(resources.GetObject("PIcone.BackgroundImage"), System.Drawing.Image)
        Me.PIcone.Dock = CType(resources.GetObject("PIcone.Dock"), System.Windows.Forms.DockStyle)
        Me.PIcone.Enabled = CType(resources.GetObject("PIcone.Enabled"), Boolean)
        Me.PIcone.Font = CType(resources.GetObject("PIcone.Font"), System.Drawing.Font)
        Me.PIcone.Image = CType(resources.GetObject("PIcone.Image"), System.Drawing.Image)
        Me.PIcone.ImeMode = CType(resources.GetObject("PIcone.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PIcone.Location = CType(resources.GetObject("PIcone.Location"), System.Drawing.Point)
        Me.PIcone.Name = "PIcone"
        Me.PIcone.RightToLeft = CType(resources.GetObject("PIcone.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PIcone.Size = CType(resources.GetObject("PIcone.Size"), System.Drawing.Size)
        Me.PIcone.SizeMode = CType(resources.GetObject("PIcone.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.PIcone.TabIndex = CType(resources.GetObject("PIcone.TabIndex"), Integer)
        Me.PIcone.TabStop = False
        Me.PIcone.Text = resources.GetString("PIcone.Text")
        Me.PIcone.Visible = CType(resources.GetObject("PIcone.Visible"), Boolean)
        '
        'NLignes
        '
        Me.NLignes.AccessibleDescription = resources.GetString("NLignes.AccessibleDescription")
        Me.NLignes.AccessibleName = resources.GetString("NLignes.AccessibleName")
        Me.NLignes.Anchor = CType(resources.GetObject("NLignes.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NLignes.AutoSize = CType(resources.GetObject("NLignes.AutoSize"), Boolean)
        Me.NLignes.Dock = CType(resources.GetObject("NLignes.Dock"), System.Windows.Forms.DockStyle)
        Me.NLignes.Enabled = CType(resources.GetObject("NLignes.Enabled"), Boolean)
        Me.NLignes.Font = CType(resources.GetObject("NLignes.Font"), System.Drawing.Font)
        Me.NLignes.Image = CType(resources.GetObject("NLignes.Image"), System.Drawing.Image)
        Me.NLignes.ImageAlign = CType(resources.GetObject("NLignes.ImageAlign"), System.Drawing.ContentAlignment)
        Me.NLignes.ImageIndex = CType(resources.GetObject("NLignes.ImageIndex"), Integer)
        Me.NLignes.ImeMode = CType(resources.GetObject("NLignes.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NLignes.Location = CType(resources.GetObject("NLignes.Location"), System.Drawing.Point)
        Me.NLignes.Name = "NLignes"
        Me.NLignes.RightToLeft = CType(resources.GetObject("NLignes.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NLignes.Size = CType(resources.GetObject("NLignes.Size"), System.Drawing.Size)
        Me.NLignes.TabIndex = CType(resources.GetObject("NLignes.TabIndex"), Integer)
        Me.NLignes.Text = resources.GetString("NLignes.Text")
        Me.NLignes.TextAlign = CType(resources.GetObject("NLignes.TextAlign"), System.Drawing.ContentAlignment)
        Me.NLignes.Visible = CType(resources.GetObject("NLignes.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
        Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
        Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
        Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
        Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
        Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
        Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
        Me.Label3.Text = resources.GetString("Label3.Text")
        Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'NVars
        '
        Me.NVars.AccessibleDescription = resources.GetString("NVars.AccessibleDescription")
        Me.NVars.AccessibleName = resources.GetString("NVars.AccessibleName")
        Me.NVars.Anchor = CType(resources.GetObject("NVars.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NVars.AutoSize = CType(resources.GetObject("NVars.AutoSize"), Boolean)
        Me.NVars.Dock = CType(resources.GetObject("NVars.Dock"), System.Windows.Forms.DockStyle)
        Me.NVars.Enabled = CType(resources.GetObject("NVars.Enabled"), Boolean)
        Me.NVars.Font = CType(resources.GetObject("NVars.Font"), System.Drawing.Font)
        Me.NVars.Image = CType(resources.GetObject("NVars.Image"), System.Drawing.Image)
        Me.NVars.ImageAlign = CType(resources.GetObject("NVars.ImageAlign"), System.Drawing.ContentAlignment)
        Me.NVars.ImageIndex = CType(resources.GetObject("NVars.ImageIndex"), Integer)
        Me.NVars.ImeMode = CType(resources.GetObject("NVars.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NVars.Location = CType(resources.GetObject("NVars.Location"), System.Drawing.Point)
        Me.NVars.Name = "NVars"
        Me.NVars.RightToLeft = CType(resources.GetObject("NVars.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NVars.Size = CType(resources.GetObject("NVars.Size"), System.Drawing.Size)
        Me.NVars.TabIndex = CType(resources.GetObject("NVars.TabIndex"), Integer)
        Me.NVars.Text = resources.GetString("NVars.Text")
        Me.NVars.TextAlign = CType(resources.GetObject("NVars.TextAlign"), System.Drawing.ContentAlignment)
        Me.NVars.Visible = CType(resources.GetObject("NVars.Visible"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
        Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
        Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
        Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
        Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
        Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'TailleIndexs
        '
        Me.TailleIndexs.AccessibleDescription = resources.GetString("TailleIndexs.AccessibleDescription")
        Me.TailleIndexs.AccessibleName = resources.GetString("TailleIndexs.AccessibleName")
        Me.TailleIndexs.Anchor = CType(resources.GetObject("TailleIndexs.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TailleIndexs.AutoSize = CType(resources.GetObject("TailleIndexs.AutoSize"), Boolean)
        Me.TailleIndexs.Dock = CType(resources.GetObject("TailleIndexs.Dock"), System.Windows.Forms.DockStyle)
        Me.TailleIndexs.Enabled = CType(resources.GetObject("TailleIndexs.Enabled"), Boolean)
        Me.TailleIndexs.Font = CType(resources.GetObject("TailleIndexs.Font"), System.Drawing.Font)
        Me.TailleIndexs.Image = CType(resources.GetObject("TailleIndexs.Image"), System.Drawing.Image)
        Me.TailleIndexs.ImageAlign = CType(resources.GetObject("TailleIndexs.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TailleIndexs.ImageIndex = CType(resources.GetObject("TailleIndexs.ImageIndex"), Integer)
        Me.TailleIndexs.ImeMode = CType(resources.GetObject("TailleIndexs.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TailleIndexs.Location = CType(resources.GetObject("TailleIndexs.Location"), System.Drawing.Point)
        Me.TailleIndexs.Name = "TailleIndexs"
        Me.TailleIndexs.RightToLeft = CType(resources.GetObject("TailleIndexs.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TailleIndexs.Size = CType(resources.GetObject("TailleIndexs.Size"), System.Drawing.Size)
        Me.TailleIndexs.TabIndex = CType(resources.GetObject("TailleIndexs.TabIndex"), Integer)
        Me.TailleIndexs.Text = resources.GetString("TailleIndexs.Text")
        Me.TailleIndexs.TextAlign = CType(resources.GetObject("TailleIndexs.TextAlign"), System.Drawing.ContentAlignment)
        Me.TailleIndexs.Visible = CType(resources.GetObject("TailleIndexs.Visible"), Boolean)
        '
        'Label16
        '
        Me.Label16.AccessibleDescription = resources.GetString("Label16.AccessibleDescription")
        Me.Label16.AccessibleName = resources.GetString("Label16.AccessibleName")
        Me.Label16.Anchor = CType(resources.GetObject("Label16.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = CType(resources.GetObject("Label16.AutoSize"), Boolean)
        Me.Label16.Dock = CType(resources.GetObject("Label16.Dock"), System.Windows.Forms.DockStyle)
        Me.Label16.Enabled = CType(resources.GetObject("Label16.Enabled"), Boolean)
        Me.Label16.Font = CType(resources.GetObject("Label16.Font"), System.Drawing.Font)
        Me.Label16.Image = CType(resources.GetObject("Label16.Image"), System.Drawing.Image)
        Me.Label16.ImageAlign = CType(resources.GetObject("Label16.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label16.ImageIndex = CType(resources.GetObject("Label16.ImageIndex"), Integer)
        Me.Label16.ImeMode = CType(resources.GetObject("Label16.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label16.Location = CType(resources.GetObject("Label16.Location"), System.Drawing.Point)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = CType(resources.GetObject("Label16.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label16.Size = CType(resources.GetObject("Label16.Size"), System.Drawing.Size)
        Me.Label16.TabIndex = CType(resources.GetObject("Label16.TabIndex"), Integer)
        Me.Label16.Text = resources.GetString("Label16.Text")
        Me.Label16.TextAlign = CType(resources.GetObject("Label16.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label16.Visible = CType(resources.GetObject("Label16.Visible"), Boolean)
        '
        'TailleFonds
        '
        Me.TailleFonds.AccessibleDescription = resources.GetString("TailleFonds.AccessibleDescription")
        Me.TailleFonds.AccessibleName = resources.GetString("TailleFonds.AccessibleName")
        Me.TailleFonds.Anchor = CType(resources.GetObject("TailleFonds.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TailleFonds.AutoSize = CType(resources.GetObject("TailleFonds.AutoSize"), Boolean)
        Me.TailleFonds.Dock = CType(resources.GetObject("TailleFonds.Dock"), System.Windows.Forms.DockStyle)
        Me.TailleFonds.Enabled = CType(resources.GetObject("TailleFonds.Enabled"), Boolean)
        Me.TailleFonds.Font = CType(resources.GetObject("TailleFonds.Font"), System.Drawing.Font)
        Me.TailleFonds.Image = CType(resources.GetObject("TailleFonds.Image"), System.Drawing.Image)
        Me.TailleFonds.ImageAlign = CType(resources.GetObject("TailleFonds.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TailleFonds.ImageIndex = CType(resources.GetObject("TailleFonds.ImageIndex"), Integer)
        Me.TailleFonds.ImeMode = CType(resources.GetObject("TailleFonds.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TailleFonds.Location = CType(resources.GetObject("TailleFonds.Location"), System.Drawing.Point)
        Me.TailleFonds.Name = "TailleFonds"
        Me.TailleFonds.RightToLeft = CType(resources.GetObject("TailleFonds.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TailleFonds.Size = CType(resources.GetObject("TailleFonds.Size"), System.Drawing.Size)
        Me.TailleFonds.TabIndex = CType(resources.GetObject("TailleFonds.TabIndex"), Integer)
        Me.TailleFonds.Text = resources.GetString("TailleFonds.Text")
        Me.TailleFonds.TextAlign = CType(resources.GetObject("TailleFonds.TextAlign"), System.Drawing.ContentAlignment)
        Me.TailleFonds.Visible = CType(resources.GetObject("TailleFonds.Visible"), Boolean)
        '
        'Label14
        '
        Me.Label14.AccessibleDescription = resources.GetString("Label14.AccessibleDescription")
        Me.Label14.AccessibleName = resources.GetString("Label14.AccessibleName")
        Me.Label14.Anchor = CType(resources.GetObject("Label14.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = CType(resources.GetObject("Label14.AutoSize"), Boolean)
        Me.Label14.Dock = CType(resources.GetObject("Label14.Dock"), System.Windows.Forms.DockStyle)
        Me.Label14.Enabled = CType(resources.GetObject("Label14.Enabled"), Boolean)
        Me.Label14.Font = CType(resources.GetObject("Label14.Font"), System.Drawing.Font)
        Me.Label14.Image = CType(resources.GetObject("Label14.Image"), System.Drawing.Image)
        Me.Label14.ImageAlign = CType(resources.GetObject("Label14.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label14.ImageIndex = CType(resources.GetObject("Label14.ImageIndex"), Integer)
        Me.Label14.ImeMode = CType(resources.GetObject("Label14.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label14.Location = CType(resources.GetObject("Label14.Location"), System.Drawing.Point)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = CType(resources.GetObject("Label14.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label14.Size = CType(resources.GetObject("Label14.Size"), System.Drawing.Size)
        Me.Label14.TabIndex = CType(resources.GetObject("Label14.TabIndex"), Integer)
        Me.Label14.Text = resources.GetString("Label14.Text")
        Me.Label14.TextAlign = CType(resources.GetObject("Label14.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label14.Visible = CType(resources.GetObject("Label14.Visible"), Boolean)
        '
        'TailleTables
        '
        Me.TailleTables.AccessibleDescription = resources.GetString("TailleTables.AccessibleDescription")
        Me.TailleTables.AccessibleName = resources.GetString("TailleTables.AccessibleName")
        Me.TailleTables.Anchor = CType(resources.GetObject("TailleTables.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TailleTables.AutoSize = CType(resources.GetObject("TailleTables.AutoSize"), Boolean)
        Me.TailleTables.Dock = CType(resources.GetObject("TailleTables.Dock"), System.Windows.Forms.DockStyle)
        Me.TailleTables.Enabled = CType(resources.GetObject("TailleTables.Enabled"), Boolean)
        Me.TailleTables.Font = CType(resources.GetObject("TailleTables.Font"), System.Drawing.Font)
        Me.TailleTables.Image = CType(resources.GetObject("TailleTables.Image"), System.Drawing.Image)
        Me.TailleTables.ImageAlign = CType(resources.GetObject("TailleTables.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TailleTables.ImageIndex = CType(resources.GetObject("TailleTables.ImageIndex"), Integer)
        Me.TailleTables.ImeMode = CType(resources.GetObject("TailleTables.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TailleTables.Location = CType(resources.GetObject("TailleTables.Location"), System.Drawing.Point)
        Me.TailleTables.Name = "TailleTables"
        Me.TailleTables.RightToLeft = CType(resources.GetObject("TailleTables.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TailleTables.Size = CType(resources.GetObject("TailleTables.Size"), System.Drawing.Size)
        Me.TailleTables.TabIndex = CType(resources.GetObject("TailleTables.TabIndex"), Integer)
        Me.TailleTables.Text = resources.GetString("TailleTables.Text")
        Me.TailleTables.TextAlign = CType(resources.GetObject("TailleTables.TextAlign"), System.Drawing.ContentAlignment)
        Me.TailleTables.Visible = CType(resources.GetObject("TailleTables.Visible"), Boolean)
        '
        'Label12
        '
        Me.Label12.AccessibleDescription = resources.GetString("Label12.AccessibleDescription")
        Me.Label12.AccessibleName = resources.GetString("Label12.AccessibleName")
        Me.Label12.Anchor = CType(resources.GetObject("Label12.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = CType(resources.GetObject("Label12.AutoSize"), Boolean)
        Me.Label12.Dock = CType(resources.GetObject("Label12.Dock"), System.Windows.Forms.DockStyle)
        Me.Label12.Enabled = CType(resources.GetObject("Label12.Enabled"), Boolean)
        Me.Label12.Font = CType(resources.GetObject("Label12.Font"), System.Drawing.Font)
        Me.Label12.Image = CType(resources.GetObject("Label12.Image"), System.Drawing.Image)
        Me.Label12.ImageAlign = CType(resources.GetObject("Label12.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label12.ImageIndex = CType(resources.GetObject("Label12.ImageIndex"), Integer)
        Me.Label12.ImeMode = CType(resources.GetObject("Label12.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label12.Location = CType(resources.GetObject("Label12.Location"), System.Drawing.Point)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = CType(resources.GetObject("Label12.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label12.Size = CType(resources.GetObject("Label12.Size"), System.Drawing.Size)
        Me.Label12.TabIndex = CType(resources.GetObject("Label12.TabIndex"), Integer)
        Me.Label12.Text = resources.GetString("Label12.Text")
        Me.Label12.TextAlign = CType(resources.GetObject("Label12.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label12.Visible = CType(resources.GetObject("Label12.Visible"), Boolean)
        '
        'PathBase
        '
        Me.PathBase.AccessibleDescription = resources.GetString("PathBase.AccessibleDescription")
        Me.PathBase.AccessibleName = resources.GetString("PathBase.AccessibleName")
        Me.PathBase.Anchor = CType(resources.GetObject("PathBase.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PathBase.AutoSize = CType(resources.GetObject("PathBase.AutoSize"), Boolean)
        Me.PathBase.Dock = CType(resources.GetObject("PathBase.Dock"), System.Windows.Forms.DockStyle)
        Me.PathBase.Enabled = CType(resources.GetObject("PathBase.Enabled"), Boolean)
        Me.PathBase.Font = CType(resources.GetObject("PathBase.Font"), System.Drawing.Font)
        Me.PathBase.Image = CType(resources.GetObject("PathBase.Image"), System.Drawing.Image)
        Me.PathBase.ImageAlign = CType(resources.GetObject("PathBase.ImageAlign"), System.Drawing.ContentAlignment)
        Me.PathBase.ImageIndex = CType(resources.GetObject("PathBase.ImageIndex"), Integer)
        Me.PathBase.ImeMode = CType(resources.GetObject("PathBase.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PathBase.Location = CType(resources.GetObject("PathBase.Location"), System.Drawing.Point)
        Me.PathBase.Name = "PathBase"
        Me.PathBase.RightToLeft = CType(resources.GetObject("PathBase.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PathBase.Size = CType(resources.GetObject("PathBase.Size"), System.Drawing.Size)
        Me.PathBase.TabIndex = CType(resources.GetObject("PathBase.TabIndex"), Integer)
        Me.PathBase.Text = resources.GetString("PathBase.Text")
        Me.PathBase.TextAlign = CType(resources.GetObject("PathBase.TextAlign"), System.Drawing.ContentAlignment)
        Me.PathBase.Visible = CType(resources.GetObject("PathBase.Visible"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = resources.GetString("Label4.AccessibleDescription")
        Me.Label4.AccessibleName = resources.GetString("Label4.AccessibleName")
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
        Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
        Me.Label4.Font = CType(resources.GetObject("Label4.Font"), System.Drawing.Font)
        Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
        Me.Label4.ImageAlign = CType(resources.GetObject("Label4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label4.ImageIndex = CType(resources.GetObject("Label4.ImageIndex"), Integer)
        Me.Label4.ImeMode = CType(resources.GetObject("Label4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.Point)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = CType(resources.GetObject("Label4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label4.Size = CType(resources.GetObject("Label4.Size"), System.Drawing.Size)
        Me.Label4.TabIndex = CType(resources.GetObject("Label4.TabIndex"), Integer)
        Me.Label4.Text = resources.GetString("Label4.Text")
        Me.Label4.TextAlign = CType(resources.GetObject("Label4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
        '
        'Encodage2
        '
        Me.Encodage2.AccessibleDescription = resources.GetString("Encodage2.AccessibleDescription")
        Me.Encodage2.AccessibleName = resources.GetString("Encodage2.AccessibleName")
        Me.Encodage2.Anchor = CType(resources.GetObject("Encodage2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Encodage2.AutoSize = CType(resources.GetObject("Encodage2.AutoSize"), Boolean)
        Me.Encodage2.Dock = CType(resources.GetObject("Encodage2.Dock"), System.Windows.Forms.DockStyle)
        Me.Encodage2.Enabled = CType(resources.GetObject("Encodage2.Enabled"), Boolean)
        Me.Encodage2.Font = CType(resources.GetObject("Encodage2.Font"), System.Drawing.Font)
        Me.Encodage2.Image = CType(resources.GetObject("Encodage2.Image"), System.Drawing.Image)
        Me.Encodage2.ImageAlign = CType(resources.GetObject("Encodage2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Encodage2.ImageIndex = CType(resources.GetObject("Encodage2.ImageIndex"), Integer)
        Me.Encodage2.ImeMode = CType(resources.GetObject("Encodage2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Encodage2.Location = CType(resources.GetObject("Encodage2.Location"), System.Drawing.Point)
        Me.Encodage2.Name = "Encodage2"
        Me.Encodage2.RightToLeft = CType(resources.GetObject("Encodage2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Encodage2.Size = CType(resources.GetObject("Encodage2.Size"), System.Drawing.Size)
        Me.Encodage2.TabIndex = CType(resources.GetObject("Encodage2.TabIndex"), Integer)
        Me.Encodage2.Text = resources.GetString("Encodage2.Text")
        Me.Encodage2.TextAlign = CType(resources.GetObject("Encodage2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Encodage2.Visible = CType(resources.GetObject("Encodage2.Visible"), Boolean)
        '
        'Infos
        '
        Me.Infos.AccessibleDescription = resources.GetString("Infos.AccessibleDescription")
        Me.Infos.AccessibleName = resources.GetString("Infos.AccessibleName")
        Me.Infos.Anchor = CType(resources.GetObject("Infos.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Infos.AutoSize = CType(resources.GetObject("Infos.AutoSize"), Boolean)
        Me.Infos.Dock = CType(resources.GetObject("Infos.Dock"), System.Windows.Forms.DockStyle)
        Me.Infos.Enabled = CType(resources.GetObject("Infos.Enabled"), Boolean)
        Me.Infos.Font = CType(resources.GetObject("Infos.Font"), System.Drawing.Font)
        Me.Infos.Image = CType(resources.GetObject("Infos.Image"), System.Drawing.Image)
        Me.Infos.ImageAlign = CType(resources.GetObject("Infos.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Infos.ImageIndex = CType(resources.GetObject("Infos.ImageIndex"), Integer)
        Me.Infos.ImeMode = CType(resources.GetObject("Infos.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Infos.Location = CType(resources.GetObject("Infos.Location"), System.Drawing.Point)
        Me.Infos.Name = "Infos"
        Me.Infos.RightToLeft = CType(resources.GetObject("Infos.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Infos.Size = CType(resources.GetObject("Infos.Size"), System.Drawing.Size)
        Me.Infos.TabIndex = CType(resources.GetObject("Infos.TabIndex"), Integer)
        Me.Infos.Text = resources.GetString("Infos.Text")
        Me.Infos.TextAlign = CType(resources.GetObject("Infos.TextAlign"), System.Drawing.ContentAlignment)
        Me.Infos.Visible = CType(resources.GetObject("Infos.Visible"), Boolean)
        '
        'Encodage
        '
        Me.Encodage.AccessibleDescription = resources.GetString("Encodage.AccessibleDescription")
        Me.Encodage.AccessibleName = resources.GetString("Encodage.AccessibleName")
        Me.Encodage.Anchor = CType(resources.GetObject("Encodage.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Encodage.AutoSize = CType(resources.GetObject("Encodage.AutoSize"), Boolean)
        Me.Encodage.Dock = CType(resources.GetObject("Encodage.Dock"), System.Windows.Forms.DockStyle)
        Me.Encodage.Enabled = CType(resources.GetObject("Encodage.Enabled"), Boolean)
        Me.Encodage.Font = CType(resources.GetObject("Encodage.Font"), System.Drawing.Font)
        Me.Encodage.Image = CType(resources.GetObject("Encodage.Image"), System.Drawing.Image)
        Me.Encodage.ImageAlign = CType(resources.GetObject("Encodage.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Encodage.ImageIndex = CType(resources.GetObject("Encodage.ImageIndex"), Integer)
        Me.Encodage.ImeMode = CType(resources.GetObject("Encodage.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Encodage.Location = CType(resources.GetObject("Encodage.Location"), System.Drawing.Point)
        Me.Encodage.Name = "Encodage"
        Me.Encodage.RightToLeft = CType(resources.GetObject("Encodage.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Encodage.Size = CType(resources.GetObject("Encodage.Size"), System.Drawing.Size)
        Me.Encodage.TabIndex = CType(resources.GetObject("Encodage.TabIndex"), Integer)
        Me.Encodage.Text = resources.GetString("Encodage.Text")
        Me.Encodage.TextAlign = CType(resources.GetObject("Encodage.TextAlign"), System.Drawing.ContentAlignment)
        Me.Encodage.Visible = CType(resources.GetObject("Encodage.Visible"), Boolean)
        '
        'Nom
        '
        Me.Nom.AccessibleDescription = resources.GetString("Nom.AccessibleDescription")
        Me.Nom.AccessibleName = resources.GetString("Nom.AccessibleName")
        Me.Nom.Anchor = CType(resources.GetObject("Nom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Nom.AutoSize = CType(resources.GetObject("Nom.AutoSize"), Boolean)
        Me.Nom.Dock = CType(resources.GetObject("Nom.Dock"), System.Windows.Forms.DockStyle)
        Me.Nom.Enabled = CType(resources.GetObject("Nom.Enabled"), Boolean)
        Me.Nom.Font = CType(resources.GetObject("Nom.Font"), System.Drawing.Font)
        Me.Nom.Image = CType(resources.GetObject("Nom.Image"), System.Drawing.Image)
        Me.Nom.ImageAlign = CType(resources.GetObject("Nom.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Nom.ImageIndex = CType(resources.GetObject("Nom.ImageIndex"), Integer)
        Me.Nom.ImeMode = CType(resources.GetObject("Nom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Nom.Location = CType(resources.GetObject("Nom.Location"), System.Drawing.Point)
        Me.Nom.Name = "Nom"
        Me.Nom.RightToLeft = CType(resources.GetObject("Nom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Nom.Size = CType(resources.GetObject("Nom.Size"), System.Drawing.Size)
        Me.Nom.TabIndex = CType(resources.GetObject("Nom.TabIndex"), Integer)
        Me.Nom.Text = resources.GetString("Nom.Text")
        Me.Nom.TextAlign = CType(resources.GetObject("Nom.TextAlign"), System.Drawing.ContentAlignment)
        Me.Nom.Visible = CType(resources.GetObject("Nom.Visible"), Boolean)
        '
        'Label9
        '
        Me.Label9.AccessibleDescription = resources.GetString("Label9.AccessibleDescription")
        Me.Label9.AccessibleName = resources.GetString("Label9.AccessibleName")
        Me.Label9.Anchor = CType(resources.GetObject("Label9.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label9.AutoSize = CType(resources.GetObject("Label9.AutoSize"), Boolean)
        Me.Label9.Dock = CType(resources.GetObject("Label9.Dock"), System.Windows.Forms.DockStyle)
        Me.Label9.Enabled = CType(resources.GetObject("Label9.Enabled"), Boolean)
        Me.Label9.Font = CType(resources.GetObject("Label9.Font"), System.Drawing.Font)
        Me.Label9.Image = CType(resources.GetObject("Label9.Image"), System.Drawing.Image)
        Me.Label9.ImageAlign = CType(resources.GetObject("Label9.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label9.ImageIndex = CType(resources.GetObject("Label9.ImageIndex"), Integer)
        Me.Label9.ImeMode = CType(resources.GetObject("Label9.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label9.Location = CType(resources.GetObject("Label9.Location"), System.Drawing.Point)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = CType(resources.GetObject("Label9.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label9.Size = CType(resources.GetObject("Label9.Size"), System.Drawing.Size)
        Me.Label9.TabIndex = CType(resources.GetObject("Label9.TabIndex"), Integer)
        Me.Label9.Text = resources.GetString("Label9.Text")
        Me.Label9.TextAlign = CType(resources.GetObject("Label9.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label9.Visible = CType(resources.GetObject("Label9.Visible"), Boolean)
        '
        'Label10
        '
        Me.Label10.AccessibleDescription = resources.GetString("Label10.AccessibleDescription")
        Me.Label10.AccessibleName = resources.GetString("Label10.AccessibleName")
        Me.Label10.Anchor = CType(resources.GetObject("Label10.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label10.AutoSize = CType(resources.GetObject("Label10.AutoSize"), Boolean)
        Me.Label10.Dock = CType(resources.GetObject("Label10.Dock"), System.Windows.Forms.DockStyle)
        Me.Label10.Enabled = CType(resources.GetObject("Label10.Enabled"), Boolean)
        Me.Label10.Font = CType(resources.GetObject("Label10.Font"), System.Drawing.Font)
        Me.Label10.Image = CType(resources.GetObject("Label10.Image"), System.Drawing.Image)
        Me.Label10.ImageAlign = CType(resources.GetObject("Label10.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label10.ImageIndex = CType(resources.GetObject("Label10.ImageIndex"), Integer)
        Me.Label10.ImeMode = CType(resources.GetObject("Label10.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label10.Location = CType(resources.GetObject("Label10.Location"), System.Drawing.Point)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = CType(resources.GetObject("Label10.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label10.Size = CType(resources.GetObject("Label10.Size"), System.Drawing.Size)
        Me.Label10.TabIndex = CType(resources.GetObject("Label10.TabIndex"), Integer)
        Me.Label10.Text = resources.GetString("Label10.Text")
        Me.Label10.TextAlign = CType(resources.GetObject("Label10.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label10.Visible = CType(resources.GetObject("Label10.Visible"), Boolean)
        '
        'Label11
        '
        Me.Label11.AccessibleDescription = resources.GetString("Label11.AccessibleDescription")
        Me.Label11.AccessibleName = resources.GetString("Label11.AccessibleName")
        Me.Label11.Anchor = CType(resources.GetObject("Label11.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = CType(resources.GetObject("Label11.AutoSize"), Boolean)
        Me.Label11.Dock = CType(resources.GetObject("Label11.Dock"), System.Windows.Forms.DockStyle)
        Me.Label11.Enabled = CType(resources.GetObject("Label11.Enabled"), Boolean)
        Me.Label11.Font = CType(resources.GetObject("Label11.Font"), System.Drawing.Font)
        Me.Label11.Image = CType(resources.GetObject("Label11.Image"), System.Drawing.Image)
        Me.Label11.ImageAlign = CType(resources.GetObject("Label11.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label11.ImageIndex = CType(resources.GetObject("Label11.ImageIndex"), Integer)
        Me.Label11.ImeMode = CType(resources.GetObject("Label11.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label11.Location = CType(resources.GetObject("Label11.Location"), System.Drawing.Point)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = CType(resources.GetObject("Label11.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label11.Size = CType(resources.GetObject("Label11.Size"), System.Drawing.Size)
        Me.Label11.TabIndex = CType(resources.GetObject("Label11.TabIndex"), Integer)
        Me.Label11.Text = resources.GetString("Label11.Text")
        Me.Label11.TextAlign = CType(resources.GetObject("Label11.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label11.Visible = CType(resources.GetObject("Label11.Visible"), Boolean)
        '
        'DatabaseTableProprietes
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.GroupBox1)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "DatabaseTableProprietes"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
