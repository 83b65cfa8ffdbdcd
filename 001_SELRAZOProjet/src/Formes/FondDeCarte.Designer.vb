Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FondDeCarte
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Fond As Selrazo.Windows.Forms.TextBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Police As System.Windows.Forms.FontDialog
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Identifiant As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IsProjection As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsParam As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TP As System.Windows.Forms.ComboBox
    Friend WithEvents NomCouche As Selrazo.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FondDeCarte))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fond = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Police = New System.Windows.Forms.FontDialog
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Identifiant = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CoordSource = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.ProjectionSource = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.IsProjection = New System.Windows.Forms.CheckBox
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.TP = New System.Windows.Forms.ComboBox
        Me.NomCouche = New Selrazo.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsParam = New System.Windows.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.AccessibleDescription = resources.GetString("Button4.AccessibleDescription")
        Me.Button4.AccessibleName = resources.GetString("Button4.AccessibleName")
        Me.Button4.Anchor = CType(resources.GetObject("Button4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button4.BackgroundImage = CType(resources.GetObject("Button4.BackgroundImage"), System.Drawing.Image)
        Me.Button4.Dock = CType(resources.GetObject("Button4.Dock"), System.Windows.Forms.DockStyle)
        Me.Button4.Enabled = CType(resources.GetObject("Button4.Enabled"), Boolean)
        Me.Button4.FlatStyle = CType(resources.GetObject("Button4.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button4.Font = CType(resources.GetObject("Button4.Font"), System.Drawing.Font)
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = CType(resources.GetObject("Button4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button4.ImageIndex = CType(resources.GetObject("Button4.ImageIndex"), Integer)
        Me.Button4.ImeMode = CType(resources.GetObject("Button4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button4.Location = CType(resources.GetObject("Button4.Location"), System.Drawing.Point)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = CType(resources.GetObject("Button4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button4.Size = CType(resources.GetObject("Button4.Size"), System.Drawing.Size)
        Me.Button4.TabIndex = CType(resources.GetObject("Button4.TabIndex"), Integer)
        Me.Button4.Text = resources.GetString("Button4.Text")
        Me.Button4.TextAlign = CType(resources.GetObject("Button4.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button4.Visible = CType(resources.GetObject("Button4.Visible"), Boolean)
        '
        'Button3
        '
        Me.Button3.AccessibleDescription = resources.GetString("Button3.AccessibleDescription")
        Me.Button3.AccessibleName = resources.GetString("Button3.AccessibleName")
        Me.Button3.Anchor = CType(resources.GetObject("Button3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackgroundImage = CType(resources.GetObject("Button3.BackgroundImage"), System.Drawing.Image)
        Me.Button3.Dock = CType(resources.GetObject("Button3.Dock"), System.Windows.Forms.DockStyle)
        Me.Button3.Enabled = CType(resources.GetObject("Button3.Enabled"), Boolean)
        Me.Button3.FlatStyle = CType(resources.GetObject("Button3.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button3.Font = CType(resources.GetObject("Button3.Font"), System.Drawing.Font)
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = CType(resources.GetObject("Button3.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button3.ImageIndex = CType(resources.GetObject("Button3.ImageIndex"), Integer)
        Me.Button3.ImageString = "Valider"
        Me.Button3.ImeMode = CType(resources.GetObject("Button3.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button3.Location = CType(resources.GetObject("Button3.Location"), System.Drawing.Point)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = CType(resources.GetObject("Button3.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button3.Size = CType(resources.GetObject("Button3.Size"), System.Drawing.Size)
        Me.Button3.TabIndex = CType(resources.GetObject("Button3.TabIndex"), Integer)
        Me.Button3.Text = resources.GetString("Button3.Text")
        Me.Button3.TextAlign = CType(resources.GetObject("Button3.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button3.Visible = CType(resources.GetObject("Button3.Visible"), Boolean)
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = resources.GetString("Button1.AccessibleDescription")
        Me.Button1.AccessibleName = resources.GetString("Button1.AccessibleName")
        Me.Button1.Anchor = CType(resources.GetObject("Button1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.Dock = CType(resources.GetObject("Button1.Dock"), System.Windows.Forms.DockStyle)
        Me.Button1.Enabled = CType(resources.GetObject("Button1.Enabled"), Boolean)
        Me.Button1.FlatStyle = CType(resources.GetObject("Button1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button1.Font = CType(resources.GetObject("Button1.Font"), System.Drawing.Font)
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = CType(resources.GetObject("Button1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button1.ImageIndex = CType(resources.GetObject("Button1.ImageIndex"), Integer)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.ImeMode = CType(resources.GetObject("Button1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button1.Location = CType(resources.GetObject("Button1.Location"), System.Drawing.Point)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = CType(resources.GetObject("Button1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button1.Size = CType(resources.GetObject("Button1.Size"), System.Drawing.Size)
        Me.Button1.TabIndex = CType(resources.GetObject("Button1.TabIndex"), Integer)
        Me.Button1.Text = resources.GetString("Button1.Text")
        Me.Button1.TextAlign = CType(resources.GetObject("Button1.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button1.Visible = CType(resources.GetObject("Button1.Visible"), Boolean)
        '
        'Fond
        '
        Me.Fond.AccessibleDescription = resources.GetString("Fond.AccessibleDescription")
        Me.Fond.AccessibleName = resources.GetString("Fond.AccessibleName")
        Me.Fond.Anchor = CType(resources.GetObject("Fond.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Fond.AutoScroll = CType(resources.GetObject("Fond.AutoScroll"), Boolean)
        Me.Fond.AutoScrollMargin = CType(resources.GetObject("Fond.AutoScrollMargin"), System.Drawing.Size)
        Me.Fond.AutoScrollMinSize = CType(resources.GetObject("Fond.AutoScrollMinSize"), System.Drawing.Size)
        Me.Fond.BackColor = System.Drawing.Color.White
        Me.Fond.BackgroundImage = CType(resources.GetObject("Fond.BackgroundImage"), System.Drawing.Image)
        Me.Fond.Dock = CType(resources.GetObject("Fond.Dock"), System.Windows.Forms.DockStyle)
        Me.Fond.Enabled = CType(resources.GetObject("Fond.Enabled"), Boolean)
        Me.Fond.Font = CType(resources.GetObject("Fond.Font"), System.Drawing.Font)
        Me.Fond.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fond.ImeMode = CType(resources.GetObject("Fond.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Fond.Lines = New String(-1) {}
        Me.Fond.Location = CType(resources.GetObject("Fond.Location"), System.Drawing.Point)
        Me.Fond.Name = "Fond"
        Me.Fond.RightToLeft = CType(resources.GetObject("Fond.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Fond.Size = CType(resources.GetObject("Fond.Size"), System.Drawing.Size)
        Me.Fond.TabIndex = CType(resources.GetObject("Fond.TabIndex"), Integer)
        Me.Fond.Visible = CType(resources.GetObject("Fond.Visible"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
        Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
        Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
        Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
        Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
        Me.Label2.Text = resources.GetString("Label2.Text")
        Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'Button2
        '
        Me.Button2.AccessibleDescription = resources.GetString("Button2.AccessibleDescription")
        Me.Button2.AccessibleName = resources.GetString("Button2.AccessibleName")
        Me.Button2.Anchor = CType(resources.GetObject("Button2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button2.BackgroundImage = CType(resources.GetObject("Button2.BackgroundImage"), System.Drawing.Image)
        Me.Button2.Dock = CType(resources.GetObject("Button2.Dock"), System.Windows.Forms.DockStyle)
        Me.Button2.Enabled = CType(resources.GetObject("Button2.Enabled"), Boolean)
        Me.Button2.FlatStyle = CType(resources.GetObject("Button2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button2.Font = CType(resources.GetObject("Button2.Font"), System.Drawing.Font)
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = CType(resources.GetObject("Button2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button2.ImageIndex = CType(resources.GetObject("Button2.ImageIndex"), Integer)
        Me.Button2.ImageString = "Identifiants"
        Me.Button2.ImeMode = CType(resources.GetObject("Button2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button2.Location = CType(resources.GetObject("Button2.Location"), System.Drawing.Point)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = CType(resources.GetObject("Button2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button2.Size = CType(resources.GetObject("Button2.Size"), System.Drawing.Size)
        Me.Button2.TabIndex = CType(resources.GetObject("Button2.TabIndex"), Integer)
        Me.Button2.Text = resources.GetString("Button2.Text")
        Me.Button2.TextAlign = CType(resources.GetObject("Button2.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button2.Visible = CType(resources.GetObject("Button2.Visible"), Boolean)
        '
        'Identifiant
        '
        Me.Identifiant.AccessibleDescription = resources.GetString("Identifiant.AccessibleDescription")
        Me.Identifiant.AccessibleName = resources.GetString("Identifiant.AccessibleName")
        Me.Identifiant.Anchor = CType(resources.GetObject("Identifiant.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Identifiant.AutoSize = CType(resources.GetObject("Identifiant.AutoSize"), Boolean)
        Me.Identifiant.BackColor = System.Drawing.Color.Transparent
        Me.Identifiant.Dock = CType(resources.GetObject("Identifiant.Dock"), System.Windows.Forms.DockStyle)
        Me.Identifiant.Enabled = CType(resources.GetObject("Identifiant.Enabled"), Boolean)
        Me.Identifiant.Font = CType(resources.GetObject("Identifiant.Font"), System.Drawing.Font)
        Me.Identifiant.Image = CType(resources.GetObject("Identifiant.Image"), System.Drawing.Image)
        Me.Identifiant.ImageAlign = CType(resources.GetObject("Identifiant.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Identifiant.ImageIndex = CType(resources.GetObject("Identifiant.ImageIndex"), Integer)
        Me.Identifiant.ImeMode = CType(resources.GetObject("Identifiant.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Identifiant.Location = CType(resources.GetObject("Identifiant.Location"), System.Drawing.Point)
        Me.Identifiant.Name = "Identifiant"
        Me.Identifiant.RightToLeft = CType(resources.GetObject("Identifiant.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Identifiant.Size = CType(resources.GetObject("Identifiant.Size"), System.Drawing.Size)
        Me.Identifiant.TabIndex = CType(resources.GetObject("Identifiant.TabIndex"), Integer)
        Me.Identifiant.Text = resources.GetString("Identifiant.Text")
        Me.Identifiant.TextAlign = CType(resources.GetObject("Identifiant.TextAlign"), System.Drawing.ContentAlignment)
        Me.Identifiant.Visible = CType(resources.GetObject("Identifiant.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription")
        Me.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName")
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.Add(Me.CoordSource)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.ProjectionSource)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.IsProjection)
        Me.GroupBox1.Controls.Add(Me.Button5)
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
        'CoordSource
        '
        Me.CoordSource.AccessibleDescription = resources.GetString("CoordSource.AccessibleDescription")
        Me.CoordSource.AccessibleName = resources.GetString("CoordSource.AccessibleName")
        Me.CoordSource.Anchor = CType(resources.GetObject("CoordSource.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CoordSource.AutoSize = CType(resources.GetObject("CoordSource.AutoSize"), Boolean)
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Dock = CType(resources.GetObject("CoordSource.Dock"), System.Windows.Forms.DockStyle)
        Me.CoordSource.Enabled = CType(resources.GetObject("CoordSource.Enabled"), Boolean)
        Me.CoordSource.Font = CType(resources.GetObject("CoordSource.Font"), System.Drawing.Font)
        Me.CoordSource.Image = CType(resources.GetObject("CoordSource.Image"), System.Drawing.Image)
        Me.CoordSource.ImageAlign = CType(resources.GetObject("CoordSource.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CoordSource.ImageIndex = CType(resources.GetObject("CoordSource.ImageIndex"), Integer)
        Me.CoordSource.ImeMode = CType(resources.GetObject("CoordSource.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CoordSource.Location = CType(resources.GetObject("CoordSource.Location"), System.Drawing.Point)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.RightToLeft = CType(resources.GetObject("CoordSource.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CoordSource.Size = CType(resources.GetObject("CoordSource.Size"), System.Drawing.Size)
        Me.CoordSource.TabIndex = CType(resources.GetObject("CoordSource.TabIndex"), Integer)
        Me.CoordSource.Text = resources.GetString("CoordSource.Text")
        Me.CoordSource.TextAlign = CType(resources.GetObject("CoordSource.TextAlign"), System.Drawing.ContentAlignment)
        Me.CoordSource.Visible = CType(resources.GetObject("CoordSource.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
        Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.BackColor = System.Drawing.Color.Transparent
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
        'ProjectionSource
        '
        Me.ProjectionSource.AccessibleDescription = resources.GetString("ProjectionSource.AccessibleDescription")
        Me.ProjectionSource.AccessibleName = resources.GetString("ProjectionSource.AccessibleName")
        Me.ProjectionSource.Anchor = CType(resources.GetObject("ProjectionSource.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ProjectionSource.AutoSize = CType(resources.GetObject("ProjectionSource.AutoSize"), Boolean)
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Dock = CType(resources.GetObject("ProjectionSource.Dock"), System.Windows.Forms.DockStyle)
        Me.ProjectionSource.Enabled = CType(resources.GetObject("ProjectionSource.Enabled"), Boolean)
        Me.ProjectionSource.Font = CType(resources.GetObject("ProjectionSource.Font"), System.Drawing.Font)
        Me.ProjectionSource.Image = CType(resources.GetObject("ProjectionSource.Image"), System.Drawing.Image)
        Me.ProjectionSource.ImageAlign = CType(resources.GetObject("ProjectionSource.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ProjectionSource.ImageIndex = CType(resources.GetObject("ProjectionSource.ImageIndex"), Integer)
        Me.ProjectionSource.ImeMode = CType(resources.GetObject("ProjectionSource.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ProjectionSource.Location = CType(resources.GetObject("ProjectionSource.Location"), System.Drawing.Point)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.RightToLeft = CType(resources.GetObject("ProjectionSource.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ProjectionSource.Size = CType(resources.GetObject("ProjectionSource.Size"), System.Drawing.Size)
        Me.ProjectionSource.TabIndex = CType(resources.GetObject("ProjectionSource.TabIndex"), Integer)
        Me.ProjectionSource.Text = resources.GetString("ProjectionSource.Text")
        Me.ProjectionSource.TextAlign = CType(resources.GetObject("ProjectionSource.TextAlign"), System.Drawing.ContentAlignment)
        Me.ProjectionSource.Visible = CType(resources.GetObject("ProjectionSource.Visible"), Boolean)
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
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
        'IsProjection
        '
        Me.IsProjection.AccessibleDescription = resources.GetString("IsProjection.AccessibleDescription")
        Me.IsProjection.AccessibleName = resources.GetString("IsProjection.AccessibleName")
        Me.IsProjection.Anchor = CType(resources.GetObject("IsProjection.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.IsProjection.Appearance = CType(resources.GetObject("IsProjection.Appearance"), System.Windows.Forms.Appearance)
        Me.IsProjection.BackgroundImage = CType(resources.GetObject("IsProjection.BackgroundImage"), System.Drawing.Image)
        Me.IsProjection.CheckAlign = CType(resources.GetObject("IsProjection.CheckAlign"), System.Drawing.ContentAlignment)
        Me.IsProjection.Dock = CType(resources.GetObject("IsProjection.Dock"), System.Windows.Forms.DockStyle)
        Me.IsProjection.Enabled = CType(resources.GetObject("IsProjection.Enabled"), Boolean)
        Me.IsProjection.FlatStyle = CType(resources.GetObject("IsProjection.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.IsProjection.Font = CType(resources.GetObject("IsProjection.Font"), System.Drawing.Font)
        Me.IsProjection.Image = CType(resources.GetObject("IsProjection.Image"), System.Drawing.Image)
        Me.IsProjection.ImageAlign = CType(resources.GetObject("IsProjection.ImageAlign"), System.Drawing.ContentAlignment)
        Me.IsProjection.ImageIndex = CType(resources.GetObject("IsProjection.ImageIndex"), Integer)
        Me.IsProjection.ImeMode = CType(resources.GetObject("IsProjection.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsProjection.Location = CType(resources.GetObject("IsProjection.Location"), System.Drawing.Point)
        Me.IsProjection.Name = "IsProjection"
        Me.IsProjection.RightToLeft = CType(resources.GetObject("IsProjection.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.IsProjection.Size = CType(resources.GetObject("IsProjection.Size"), System.Drawing.Size)
        Me.IsProjection.TabIndex = CType(resources.GetObject("IsProjection.TabIndex"), Integer)
        Me.IsProjection.Text = resources.GetString("IsProjection.Text")
        Me.IsProjection.TextAlign = CType(resources.GetObject("IsProjection.TextAlign"), System.Drawing.ContentAlignment)
        Me.IsProjection.Visible = CType(resources.GetObject("IsProjection.Visible"), Boolean)
        '
        'Button5
        '
        Me.Button5.AccessibleDescription = resources.GetString("Button5.AccessibleDescription")
        Me.Button5.AccessibleName = resources.GetString("Button5.AccessibleName")
        Me.Button5.Anchor = CType(resources.GetObject("Button5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button5.BackgroundImage = CType(resources.GetObject("Button5.BackgroundImage"), System.Drawing.Image)
        Me.Button5.Dock = CType(resources.GetObject("Button5.Dock"), System.Windows.Forms.DockStyle)
        Me.Button5.Enabled = CType(resources.GetObject("Button5.Enabled"), Boolean)
        Me.Button5.FlatStyle = CType(resources.GetObject("Button5.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button5.Font = CType(resources.GetObject("Button5.Font"), System.Drawing.Font)
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = CType(resources.GetObject("Button5.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button5.ImageIndex = CType(resources.GetObject("Button5.ImageIndex"), Integer)
        Me.Button5.ImeMode = CType(resources.GetObject("Button5.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button5.Location = CType(resources.GetObject("Button5.Location"), System.Drawing.Point)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = CType(resources.GetObject("Button5.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button5.Size = CType(resources.GetObject("Button5.Size"), System.Drawing.Size)
        Me.Button5.TabIndex = CType(resources.GetObject("Button5.TabIndex"), Integer)
        Me.Button5.Text = resources.GetString("Button5.Text")
        Me.Button5.TextAlign = CType(resources.GetObject("Button5.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button5.Visible = CType(resources.GetObject("Button5.Visible"), Boolean)
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = resources.GetString("GroupBox2.AccessibleDescription")
        Me.GroupBox2.AccessibleName = resources.GetString("GroupBox2.AccessibleName")
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Controls.Add(Me.TP)
        Me.GroupBox2.Controls.Add(Me.NomCouche)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.IsParam)
        Me.GroupBox2.Dock = CType(resources.GetObject("GroupBox2.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox2.Enabled = CType(resources.GetObject("GroupBox2.Enabled"), Boolean)
        Me.GroupBox2.Font = CType(resources.GetObject("GroupBox2.Font"), System.Drawing.Font)
        Me.GroupBox2.ImeMode = CType(resources.GetObject("GroupBox2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox2.Location = CType(resources.GetObject("GroupBox2.Location"), System.Drawing.Point)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = CType(resources.GetObject("GroupBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox2.Size = CType(resources.GetObject("GroupBox2.Size"), System.Drawing.Size)
        Me.GroupBox2.TabIndex = CType(resources.GetObject("GroupBox2.TabIndex"), Integer)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = resources.GetString("GroupBox2.Text")
        Me.GroupBox2.Visible = CType(resources.GetObject("GroupBox2.Visible"), Boolean)
        '
        'TP
        '
        Me.TP.AccessibleDescription = resources.GetString("TP.AccessibleDescription")
        Me.TP.AccessibleName = resources.GetString("TP.AccessibleName")
        Me.TP.Anchor = CType(resources.GetObject("TP.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TP.BackgroundImage = CType(resources.GetObject("TP.BackgroundImage"), System.Drawing.Image)
        Me.TP.Dock = CType(resources.GetObject("TP.Dock"), System.Windows.Forms.DockStyle)
        Me.TP.Enabled = CType(resources.GetObject("TP.Enabled"), Boolean)
        Me.TP.Font = CType(resources.GetObject("TP.Font"), System.Drawing.Font)
        Me.TP.ImeMode = CType(resources.GetObject("TP.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TP.IntegralHeight = CType(resources.GetObject("TP.IntegralHeight"), Boolean)
        Me.TP.ItemHeight = CType(resources.GetObject("TP.ItemHeight"), Integer)
        Me.TP.Location = CType(resources.GetObject("TP.Location"), System.Drawing.Point)
        Me.TP.MaxDropDownItems = CType(resources.GetObject("TP.MaxDropDownItems"), Integer)
        Me.TP.MaxLength = CType(resources.GetObject("TP.MaxLength"), Integer)
        Me.TP.Name = "TP"
        Me.TP.RightToLeft = CType(resources.GetObject("TP.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TP.Size = CType(resources.GetObject("TP.Size"), System.Drawing.Size)
        Me.TP.TabIndex = CType(resources.GetObject("TP.TabIndex"), Integer)
        Me.TP.Text = resources.GetString("TP.Text")
        Me.TP.Visible = CType(resources.GetObject("TP.Visible"), Boolean)
        '
        'NomCouche
        '
        Me.NomCouche.AccessibleDescription = resources.GetString("NomCouche.AccessibleDescription")
        Me.NomCouche.AccessibleName = resources.GetString("NomCouche.AccessibleName")
        Me.NomCouche.Anchor = CType(resources.GetObject("NomCouche.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.NomCouche.AutoScroll = CType(resources.GetObject("NomCouche.AutoScroll"), Boolean)
        Me.NomCouche.AutoScrollMargin = CType(resources.GetObject("NomCouche.AutoScrollMargin"), System.Drawing.Size)
        Me.NomCouche.AutoScrollMinSize = CType(resources.GetObject("NomCouche.AutoScrollMinSize"), System.Drawing.Size)
        Me.NomCouche.BackColor = System.Drawing.Color.White
        Me.NomCouche.BackgroundImage = CType(resources.GetObject("NomCouche.BackgroundImage"), System.Drawing.Image)
        Me.NomCouche.Dock = CType(resources.GetObject("NomCouche.Dock"), System.Windows.Forms.DockStyle)
        Me.NomCouche.Enabled = CType(resources.GetObject("NomCouche.Enabled"), Boolean)
        Me.NomCouche.Font = CType(resources.GetObject("NomCouche.Font"), System.Drawing.Font)
        Me.NomCouche.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomCouche.ImeMode = CType(resources.GetObject("NomCouche.ImeMode"), System.Windows.Forms.ImeMode)
        Me.NomCouche.Lines = New String(-1) {}
        Me.NomCouche.Location = CType(resources.GetObject("NomCouche.Location"), System.Drawing.Point)
        Me.NomCouche.Name = "NomCouche"
        Me.NomCouche.RightToLeft = CType(resources.GetObject("NomCouche.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.NomCouche.Size = CType(resources.GetObject("NomCouche.Size"), System.Drawing.Size)
        Me.NomCouche.TabIndex = CType(resources.GetObject("NomCouche.TabIndex"), Integer)
        Me.NomCouche.Visible = CType(resources.GetObject("NomCouche.Visible"), Boolean)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = resources.GetString("Label5.AccessibleDescription")
        Me.Label5.AccessibleName = resources.GetString("Label5.AccessibleName")
        Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Dock = CType(resources.GetObject("Label5.Dock"), System.Windows.Forms.DockStyle)
        Me.Label5.Enabled = CType(resources.GetObject("Label5.Enabled"), Boolean)
        Me.Label5.Font = CType(resources.GetObject("Label5.Font"), System.Drawing.Font)
        Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
        Me.Label5.ImageAlign = CType(resources.GetObject("Label5.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label5.ImageIndex = CType(resources.GetObject("Label5.ImageIndex"), Integer)
        Me.Label5.ImeMode = CType(resources.GetObject("Label5.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label5.Location = CType(resources.GetObject("Label5.Location"), System.Drawing.Point)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = CType(resources.GetObject("Label5.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label5.Size = CType(resources.GetObject("Label5.Size"), System.Drawing.Size)
        Me.Label5.TabIndex = CType(resources.GetObject("Label5.TabIndex"), Integer)
        Me.Label5.Text = resources.GetString("Label5.Text")
        Me.Label5.TextAlign = CType(resources.GetObject("Label5.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label5.Visible = CType(resources.GetObject("Label5.Visible"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = resources.GetString("Label4.AccessibleDescription")
        Me.Label4.AccessibleName = resources.GetString("Label4.AccessibleName")
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.BackColor = System.Drawing.Color.Transparent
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
        'Button6
        '
        Me.Button6.AccessibleDescription = resources.GetString("Button6.AccessibleDescription")
        Me.Button6.AccessibleName = resources.GetString("Button6.AccessibleName")
        Me.Button6.Anchor = CType(resources.GetObject("Button6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button6.BackgroundImage = CType(resources.GetObject("Button6.BackgroundImage"), System.Drawing.Image)
        Me.Button6.Dock = CType(resources.GetObject("Button6.Dock"), System.Windows.Forms.DockStyle)
        Me.Button6.Enabled = CType(resources.GetObject("Button6.Enabled"), Boolean)
        Me.Button6.FlatStyle = CType(resources.GetObject("Button6.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button6.Font = CType(resources.GetObject("Button6.Font"), System.Drawing.Font)
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = CType(resources.GetObject("Button6.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button6.ImageIndex = CType(resources.GetObject("Button6.ImageIndex"), Integer)
        Me.Button6.ImeMode = CType(resources.GetObject("Button6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button6.Location = CType(resources.GetObject("Button6.Location"), System.Drawing.Point)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = CType(resources.GetObject("Button6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button6.Size = CType(resources.GetObject("Button6.Size"), System.Drawing.Size)
        Me.Button6.TabIndex = CType(resources.GetObject("Button6.TabIndex"), Integer)
        Me.Button6.Text = resources.GetString("Button6.Text")
        Me.Button6.TextAlign = CType(resources.GetObject("Button6.TextAlign"), System.Drawing.ContentAlignment)
        Me.Button6.Visible = CType(resources.GetObject("Button6.Visible"), Boolean)
        '
        'IsParam
        '
        Me.IsParam.AccessibleDescription = resources.GetString("IsParam.AccessibleDescription")
        Me.IsParam.AccessibleName = resources.GetString("IsParam.AccessibleName")
        Me.IsParam.Anchor = CType(resources.GetObject("IsParam.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.IsParam.Appearance = CType(resources.GetObject("IsParam.Appearance"), System.Windows.Forms.Appearance)
        Me.IsParam.BackgroundImage = CType(resources.GetObject("IsParam.BackgroundImage"), System.Drawing.Image)
        Me.IsParam.CheckAlign = CType(resources.GetObject("IsParam.CheckAlign"), System.Drawing.ContentAlignment)
        Me.IsParam.Dock = CType(resources.GetObject("IsParam.Dock"), System.Windows.Forms.DockStyle)
        Me.IsParam.Enabled = CType(resources.GetObject("IsParam.Enabled"), Boolean)
        Me.IsParam.FlatStyle = CType(resources.GetObject("IsParam.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.IsParam.Font = CType(resources.GetObject("IsParam.Font"), System.Drawing.Font)
        Me.IsParam.Image = CType(resources.GetObject("IsParam.Image"), System.Drawing.Image)
        Me.IsParam.ImageAlign = CType(resources.GetObject("IsParam.ImageAlign"), System.Drawing.ContentAlignment)
        Me.IsParam.ImageIndex = CType(resources.GetObject("IsParam.ImageIndex"), Integer)
        Me.IsParam.ImeMode = CType(resources.GetObject("IsParam.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsParam.Location = CType(resources.GetObject("IsParam.Location"), System.Drawing.Point)
        Me.IsParam.Name = "IsParam"
        Me.IsParam.RightToLeft = CType(resources.GetObject("IsParam.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.IsParam.Size = CType(resources.GetObject("IsParam.Size"), System.Drawing.Size)
        Me.IsParam.TabIndex = CType(resources.GetObject("IsParam.TabIndex"), Integer)
        Me.IsParam.Text = resources.GetString("IsParam.Text")
        Me.IsParam.TextAlign = CType(resources.GetObject("IsParam.TextAlign"), System.Drawing.ContentAlignment)
        Me.IsParam.Visible = CType(resources.GetObject("IsParam.Visible"), Boolean)
        '
        'FondDeCarte
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Identifiant)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fond)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "FondDeCarte"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
