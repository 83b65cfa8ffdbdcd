Namespace Formes.Controls.Stats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StatDESC
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MEAN As System.Windows.Forms.RadioButton
    Friend WithEvents SUM As System.Windows.Forms.RadioButton
    Friend WithEvents N As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LCla As Selrazo.Windows.Forms.ListView
    Friend WithEvents MIN As System.Windows.Forms.RadioButton
    Friend WithEvents V As System.Windows.Forms.RadioButton
    Friend WithEvents ET As System.Windows.Forms.RadioButton
    Friend WithEvents KURT As System.Windows.Forms.RadioButton
    Friend WithEvents SKEW As System.Windows.Forms.RadioButton
    Friend WithEvents MAX As System.Windows.Forms.RadioButton
    Friend WithEvents Q As System.Windows.Forms.RadioButton
    Friend WithEvents LQ As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents TOut As Selrazo.Data.EXCELTableMMT
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(StatDESC))
        Me.MEAN = New System.Windows.Forms.RadioButton
        Me.SUM = New System.Windows.Forms.RadioButton
        Me.N = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.LVar = New Selrazo.Windows.Forms.ListView
        Me.Label3 = New System.Windows.Forms.Label
        Me.LCla = New Selrazo.Windows.Forms.ListView
        Me.MIN = New System.Windows.Forms.RadioButton
        Me.V = New System.Windows.Forms.RadioButton
        Me.ET = New System.Windows.Forms.RadioButton
        Me.KURT = New System.Windows.Forms.RadioButton
        Me.SKEW = New System.Windows.Forms.RadioButton
        Me.MAX = New System.Windows.Forms.RadioButton
        Me.Q = New System.Windows.Forms.RadioButton
        Me.LQ = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.TOut = New Selrazo.Data.EXCELTableMMT
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'MEAN
        '
        Me.MEAN.AccessibleDescription = resources.GetString("MEAN.AccessibleDescription")
        Me.MEAN.AccessibleName = resources.GetString("MEAN.AccessibleName")
        Me.MEAN.Anchor = CType(resources.GetObject("MEAN.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MEAN.Appearance = CType(resources.GetObject("MEAN.Appearance"), System.Windows.Forms.Appearance)
        Me.MEAN.BackgroundImage = CType(resources.GetObject("MEAN.BackgroundImage"), System.Drawing.Image)
        Me.MEAN.CheckAlign = CType(resources.GetObject("MEAN.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MEAN.Dock = CType(resources.GetObject("MEAN.Dock"), System.Windows.Forms.DockStyle)
        Me.MEAN.Enabled = CType(resources.GetObject("MEAN.Enabled"), Boolean)
        Me.MEAN.FlatStyle = CType(resources.GetObject("MEAN.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MEAN.Font = CType(resources.GetObject("MEAN.Font"), System.Drawing.Font)
        Me.MEAN.Image = CType(resources.GetObject("MEAN.Image"), System.Drawing.Image)
        Me.MEAN.ImageAlign = CType(resources.GetObject("MEAN.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MEAN.ImageIndex = CType(resources.GetObject("MEAN.ImageIndex"), Integer)
        Me.MEAN.ImeMode = CType(resources.GetObject("MEAN.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MEAN.Location = CType(resources.GetObject("MEAN.Location"), System.Drawing.Point)
        Me.MEAN.Name = "MEAN"
        Me.MEAN.RightToLeft = CType(resources.GetObject("MEAN.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MEAN.Size = CType(resources.GetObject("MEAN.Size"), System.Drawing.Size)
        Me.MEAN.TabIndex = CType(resources.GetObject("MEAN.TabIndex"), Integer)
        Me.MEAN.Text = resources.GetString("MEAN.Text")
        Me.MEAN.TextAlign = CType(resources.GetObject("MEAN.TextAlign"), System.Drawing.ContentAlignment)
        Me.MEAN.Visible = CType(resources.GetObject("MEAN.Visible"), Boolean)
        '
        'SUM
        '
        Me.SUM.AccessibleDescription = resources.GetString("SUM.AccessibleDescription")
        Me.SUM.AccessibleName = resources.GetString("SUM.AccessibleName")
        Me.SUM.Anchor = CType(resources.GetObject("SUM.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SUM.Appearance = CType(resources.GetObject("SUM.Appearance"), System.Windows.Forms.Appearance)
        Me.SUM.BackgroundImage = CType(resources.GetObject("SUM.BackgroundImage"), System.Drawing.Image)
        Me.SUM.CheckAlign = CType(resources.GetObject("SUM.CheckAlign"), System.Drawing.ContentAlignment)
        Me.SUM.Dock = CType(resources.GetObject("SUM.Dock"), System.Windows.Forms.DockStyle)
        Me.SUM.Enabled = CType(resources.GetObject("SUM.Enabled"), Boolean)
        Me.SUM.FlatStyle = CType(resources.GetObject("SUM.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.SUM.Font = CType(resources.GetObject("SUM.Font"), System.Drawing.Font)
        Me.SUM.Image = CType(resources.GetObject("SUM.Image"), System.Drawing.Image)
        Me.SUM.ImageAlign = CType(resources.GetObject("SUM.ImageAlign"), System.Drawing.ContentAlignment)
        Me.SUM.ImageIndex = CType(resources.GetObject("SUM.ImageIndex"), Integer)
        Me.SUM.ImeMode = CType(resources.GetObject("SUM.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SUM.Location = CType(resources.GetObject("SUM.Location"), System.Drawing.Point)
        Me.SUM.Name = "SUM"
        Me.SUM.RightToLeft = CType(resources.GetObject("SUM.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SUM.Size = CType(resources.GetObject("SUM.Size"), System.Drawing.Size)
        Me.SUM.TabIndex = CType(resources.GetObject("SUM.TabIndex"), Integer)
        Me.SUM.Text = resources.GetString("SUM.Text")
        Me.SUM.TextAlign = CType(resources.GetObject("SUM.TextAlign"), System.Drawing.ContentAlignment)
        Me.SUM.Visible = CType(resources.GetObject("SUM.Visible"), Boolean)
        '
        'N
        '
        Me.N.AccessibleDescription = resources.GetString("N.AccessibleDescription")
        Me.N.AccessibleName = resources.GetString("N.AccessibleName")
        Me.N.Anchor = CType(resources.GetObject("N.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.N.Appearance = CType(resources.GetObject("N.Appearance"), System.Windows.Forms.Appearance)
        Me.N.BackgroundImage = CType(resources.GetObject("N.BackgroundImage"), System.Drawing.Image)
        Me.N.CheckAlign = CType(resources.GetObject("N.CheckAlign"), System.Drawing.ContentAlignment)
        Me.N.Dock = CType(resources.GetObject("N.Dock"), System.Windows.Forms.DockStyle)
        Me.N.Enabled = CType(resources.GetObject("N.Enabled"), Boolean)
        Me.N.FlatStyle = CType(resources.GetObject("N.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.N.Font = CType(resources.GetObject("N.Font"), System.Drawing.Font)
        Me.N.Image = CType(resources.GetObject("N.Image"), System.Drawing.Image)
        Me.N.ImageAlign = CType(resources.GetObject("N.ImageAlign"), System.Drawing.ContentAlignment)
        Me.N.ImageIndex = CType(resources.GetObject("N.ImageIndex"), Integer)
        Me.N.ImeMode = CType(resources.GetObject("N.ImeMode"), System.Windows.Forms.ImeMode)
        Me.N.Location = CType(resources.GetObject("N.Location"), System.Drawing.Point)
        Me.N.Name = "N"
        Me.N.RightToLeft = CType(resources.GetObject("N.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.N.Size = CType(resources.GetObject("N.Size"), System.Drawing.Size)
        Me.N.TabIndex = CType(resources.GetObject("N.TabIndex"), Integer)
        Me.N.Text = resources.GetString("N.Text")
        Me.N.TextAlign = CType(resources.GetObject("N.TextAlign"), System.Drawing.ContentAlignment)
        Me.N.Visible = CType(resources.GetObject("N.Visible"), Boolean)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = resources.GetString("Label5.AccessibleDescription")
        Me.Label5.AccessibleName = resources.GetString("Label5.AccessibleName")
        Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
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
        'LVar
        '
        Me.LVar.AccessibleDescription = resources.GetString("LVar.AccessibleDescription")
        Me.LVar.AccessibleName = resources.GetString("LVar.AccessibleName")
        Me.LVar.AllowDrop = True
        Me.LVar.Anchor = CType(resources.GetObject("LVar.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LVar.AutoScroll = CType(resources.GetObject("LVar.AutoScroll"), Boolean)
        Me.LVar.AutoScrollMargin = CType(resources.GetObject("LVar.AutoScrollMargin"), System.Drawing.Size)
        Me.LVar.AutoScrollMinSize = CType(resources.GetObject("LVar.AutoScrollMinSize"), System.Drawing.Size)
        Me.LVar.BackColor = System.Drawing.Color.White
        Me.LVar.BackgroundImage = CType(resources.GetObject("LVar.BackgroundImage"), System.Drawing.Image)
        Me.LVar.Dock = CType(resources.GetObject("LVar.Dock"), System.Windows.Forms.DockStyle)
        Me.LVar.Enabled = CType(resources.GetObject("LVar.Enabled"), Boolean)
        Me.LVar.Font = CType(resources.GetObject("LVar.Font"), System.Drawing.Font)
        Me.LVar.ImeMode = CType(resources.GetObject("LVar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LVar.Location = CType(resources.GetObject("LVar.Location"), System.Drawing.Point)
        Me.LVar.Name = "LVar"
        Me.LVar.RightToLeft = CType(resources.GetObject("LVar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LVar.Size = CType(resources.GetObject("LVar.Size"), System.Drawing.Size)
        Me.LVar.SmallImageList = Nothing
        Me.LVar.TabIndex = CType(resources.GetObject("LVar.TabIndex"), Integer)
        Me.LVar.View = System.Windows.Forms.View.List
        Me.LVar.Visible = CType(resources.GetObject("LVar.Visible"), Boolean)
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
        'LCla
        '
        Me.LCla.AccessibleDescription = resources.GetString("LCla.AccessibleDescription")
        Me.LCla.AccessibleName = resources.GetString("LCla.AccessibleName")
        Me.LCla.AllowDrop = True
        Me.LCla.Anchor = CType(resources.GetObject("LCla.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LCla.AutoScroll = CType(resources.GetObject("LCla.AutoScroll"), Boolean)
        Me.LCla.AutoScrollMargin = CType(resources.GetObject("LCla.AutoScrollMargin"), System.Drawing.Size)
        Me.LCla.AutoScrollMinSize = CType(resources.GetObject("LCla.AutoScrollMinSize"), System.Drawing.Size)
        Me.LCla.BackColor = System.Drawing.Color.White
        Me.LCla.BackgroundImage = CType(resources.GetObject("LCla.BackgroundImage"), System.Drawing.Image)
        Me.LCla.Dock = CType(resources.GetObject("LCla.Dock"), System.Windows.Forms.DockStyle)
        Me.LCla.Enabled = CType(resources.GetObject("LCla.Enabled"), Boolean)
        Me.LCla.Font = CType(resources.GetObject("LCla.Font"), System.Drawing.Font)
        Me.LCla.ImeMode = CType(resources.GetObject("LCla.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LCla.Location = CType(resources.GetObject("LCla.Location"), System.Drawing.Point)
        Me.LCla.Name = "LCla"
        Me.LCla.RightToLeft = CType(resources.GetObject("LCla.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LCla.Size = CType(resources.GetObject("LCla.Size"), System.Drawing.Size)
        Me.LCla.SmallImageList = Nothing
        Me.LCla.TabIndex = CType(resources.GetObject("LCla.TabIndex"), Integer)
        Me.LCla.View = System.Windows.Forms.View.List
        Me.LCla.Visible = CType(resources.GetObject("LCla.Visible"), Boolean)
        '
        'MIN
        '
        Me.MIN.AccessibleDescription = resources.GetString("MIN.AccessibleDescription")
        Me.MIN.AccessibleName = resources.GetString("MIN.AccessibleName")
        Me.MIN.Anchor = CType(resources.GetObject("MIN.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MIN.Appearance = CType(resources.GetObject("MIN.Appearance"), System.Windows.Forms.Appearance)
        Me.MIN.BackgroundImage = CType(resources.GetObject("MIN.BackgroundImage"), System.Drawing.Image)
        Me.MIN.CheckAlign = CType(resources.GetObject("MIN.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MIN.Dock = CType(resources.GetObject("MIN.Dock"), System.Windows.Forms.DockStyle)
        Me.MIN.Enabled = CType(resources.GetObject("MIN.Enabled"), Boolean)
        Me.MIN.FlatStyle = CType(resources.GetObject("MIN.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MIN.Font = CType(resources.GetObject("MIN.Font"), System.Drawing.Font)
        Me.MIN.Image = CType(resources.GetObject("MIN.Image"), System.Drawing.Image)
        Me.MIN.ImageAlign = CType(resources.GetObject("MIN.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MIN.ImageIndex = CType(resources.GetObject("MIN.ImageIndex"), Integer)
        Me.MIN.ImeMode = CType(resources.GetObject("MIN.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MIN.Location = CType(resources.GetObject("MIN.Location"), System.Drawing.Point)
        Me.MIN.Name = "MIN"
        Me.MIN.RightToLeft = CType(resources.GetObject("MIN.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MIN.Size = CType(resources.GetObject("MIN.Size"), System.Drawing.Size)
        Me.MIN.TabIndex = CType(resources.GetObject("MIN.TabIndex"), Integer)
        Me.MIN.Text = resources.GetString("MIN.Text")
        Me.MIN.TextAlign = CType(resources.GetObject("MIN.TextAlign"), System.Drawing.ContentAlignment)
        Me.MIN.Visible = CType(resources.GetObject("MIN.Visible"), Boolean)
        '
        'V
        '
        Me.V.AccessibleDescription = resources.GetString("V.AccessibleDescription")
        Me.V.AccessibleName = resources.GetString("V.AccessibleName")
        Me.V.Anchor = CType(resources.GetObject("V.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.V.Appearance = CType(resources.GetObject("V.Appearance"), System.Windows.Forms.Appearance)
        Me.V.BackgroundImage = CType(resources.GetObject("V.BackgroundImage"), System.Drawing.Image)
        Me.V.CheckAlign = CType(resources.GetObject("V.CheckAlign"), System.Drawing.ContentAlignment)
        Me.V.Dock = CType(resources.GetObject("V.Dock"), System.Windows.Forms.DockStyle)
        Me.V.Enabled = CType(resources.GetObject("V.Enabled"), Boolean)
        Me.V.FlatStyle = CType(resources.GetObject("V.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.V.Font = CType(resources.GetObject("V.Font"), System.Drawing.Font)
        Me.V.Image = CType(resources.GetObject("V.Image"), System.Drawing.Image)
        Me.V.ImageAlign = CType(resources.GetObject("V.ImageAlign"), System.Drawing.ContentAlignment)
        Me.V.ImageIndex = CType(resources.GetObject("V.ImageIndex"), Integer)
        Me.V.ImeMode = CType(resources.GetObject("V.ImeMode"), System.Windows.Forms.ImeMode)
        Me.V.Location = CType(resources.GetObject("V.Location"), System.Drawing.Point)
        Me.V.Name = "V"
        Me.V.RightToLeft = CType(resources.GetObject("V.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.V.Size = CType(resources.GetObject("V.Size"), System.Drawing.Size)
        Me.V.TabIndex = CType(resources.GetObject("V.TabIndex"), Integer)
        Me.V.Text = resources.GetString("V.Text")
        Me.V.TextAlign = CType(resources.GetObject("V.TextAlign"), System.Drawing.ContentAlignment)
        Me.V.Visible = CType(resources.GetObject("V.Visible"), Boolean)
        '
        'ET
        '
        Me.ET.AccessibleDescription = resources.GetString("ET.AccessibleDescription")
        Me.ET.AccessibleName = resources.GetString("ET.AccessibleName")
        Me.ET.Anchor = CType(resources.GetObject("ET.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ET.Appearance = CType(resources.GetObject("ET.Appearance"), System.Windows.Forms.Appearance)
        Me.ET.BackgroundImage = CType(resources.GetObject("ET.BackgroundImage"), System.Drawing.Image)
        Me.ET.CheckAlign = CType(resources.GetObject("ET.CheckAlign"), System.Drawing.ContentAlignment)
        Me.ET.Dock = CType(resources.GetObject("ET.Dock"), System.Windows.Forms.DockStyle)
        Me.ET.Enabled = CType(resources.GetObject("ET.Enabled"), Boolean)
        Me.ET.FlatStyle = CType(resources.GetObject("ET.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ET.Font = CType(resources.GetObject("ET.Font"), System.Drawing.Font)
        Me.ET.Image = CType(resources.GetObject("ET.Image"), System.Drawing.Image)
        Me.ET.ImageAlign = CType(resources.GetObject("ET.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ET.ImageIndex = CType(resources.GetObject("ET.ImageIndex"), Integer)
        Me.ET.ImeMode = CType(resources.GetObject("ET.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ET.Location = CType(resources.GetObject("ET.Location"), System.Drawing.Point)
        Me.ET.Name = "ET"
        Me.ET.RightToLeft = CType(resources.GetObject("ET.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ET.Size = CType(resources.GetObject("ET.Size"), System.Drawing.Size)
        Me.ET.TabIndex = CType(resources.GetObject("ET.TabIndex"), Integer)
        Me.ET.Text = resources.GetString("ET.Text")
        Me.ET.TextAlign = CType(resources.GetObject("ET.TextAlign"), System.Drawing.ContentAlignment)
        Me.ET.Visible = CType(resources.GetObject("ET.Visible"), Boolean)
        '
        'KURT
        '
        Me.KURT.AccessibleDescription = resources.GetString("KURT.AccessibleDescription")
        Me.KURT.AccessibleName = resources.GetString("KURT.AccessibleName")
        Me.KURT.Anchor = CType(resources.GetObject("KURT.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.KURT.Appearance = CType(resources.GetObject("KURT.Appearance"), System.Windows.Forms.Appearance)
        Me.KURT.BackgroundImage = CType(resources.GetObject("KURT.BackgroundImage"), System.Drawing.Image)
        Me.KURT.CheckAlign = CType(resources.GetObject("KURT.CheckAlign"), System.Drawing.ContentAlignment)
        Me.KURT.Dock = CType(resources.GetObject("KURT.Dock"), System.Windows.Forms.DockStyle)
        Me.KURT.Enabled = CType(resources.GetObject("KURT.Enabled"), Boolean)
        Me.KURT.FlatStyle = CType(resources.GetObject("KURT.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.KURT.Font = CType(resources.GetObject("KURT.Font"), System.Drawing.Font)
        Me.KURT.Image = CType(resources.GetObject("KURT.Image"), System.Drawing.Image)
        Me.KURT.ImageAlign = CType(resources.GetObject("KURT.ImageAlign"), System.Drawing.ContentAlignment)
        Me.KURT.ImageIndex = CType(resources.GetObject("KURT.ImageIndex"), Integer)
        Me.KURT.ImeMode = CType(resources.GetObject("KURT.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KURT.Location = CType(resources.GetObject("KURT.Location"), System.Drawing.Point)
        Me.KURT.Name = "KURT"
        Me.KURT.RightToLeft = CType(resources.GetObject("KURT.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.KURT.Size = CType(resources.GetObject("KURT.Size"), System.Drawing.Size)
        Me.KURT.TabIndex = CType(resources.GetObject("KURT.TabIndex"), Integer)
        Me.KURT.Text = resources.GetString("KURT.Text")
        Me.KURT.TextAlign = CType(resources.GetObject("KURT.TextAlign"), System.Drawing.ContentAlignment)
        Me.KURT.Visible = CType(resources.GetObject("KURT.Visible"), Boolean)
        '
        'SKEW
        '
        Me.SKEW.AccessibleDescription = resources.GetString("SKEW.AccessibleDescription")
        Me.SKEW.AccessibleName = resources.GetString("SKEW.AccessibleName")
        Me.SKEW.Anchor = CType(resources.GetObject("SKEW.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.SKEW.Appearance = CType(resources.GetObject("SKEW.Appearance"), System.Windows.Forms.Appearance)
        Me.SKEW.BackgroundImage = CType(resources.GetObject("SKEW.BackgroundImage"), System.Drawing.Image)
        Me.SKEW.CheckAlign = CType(resources.GetObject("SKEW.CheckAlign"), System.Drawing.ContentAlignment)
        Me.SKEW.Dock = CType(resources.GetObject("SKEW.Dock"), System.Windows.Forms.DockStyle)
        Me.SKEW.Enabled = CType(resources.GetObject("SKEW.Enabled"), Boolean)
        Me.SKEW.FlatStyle = CType(resources.GetObject("SKEW.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.SKEW.Font = CType(resources.GetObject("SKEW.Font"), System.Drawing.Font)
        Me.SKEW.Image = CType(resources.GetObject("SKEW.Image"), System.Drawing.Image)
        Me.SKEW.ImageAlign = CType(resources.GetObject("SKEW.ImageAlign"), System.Drawing.ContentAlignment)
        Me.SKEW.ImageIndex = CType(resources.GetObject("SKEW.ImageIndex"), Integer)
        Me.SKEW.ImeMode = CType(resources.GetObject("SKEW.ImeMode"), System.Windows.Forms.ImeMode)
        Me.SKEW.Location = CType(resources.GetObject("SKEW.Location"), System.Drawing.Point)
        Me.SKEW.Name = "SKEW"
        Me.SKEW.RightToLeft = CType(resources.GetObject("SKEW.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.SKEW.Size = CType(resources.GetObject("SKEW.Size"), System.Drawing.Size)
        Me.SKEW.TabIndex = CType(resources.GetObject("SKEW.TabIndex"), Integer)
        Me.SKEW.Text = resources.GetString("SKEW.Text")
        Me.SKEW.TextAlign = CType(resources.GetObject("SKEW.TextAlign"), System.Drawing.ContentAlignment)
        Me.SKEW.Visible = CType(resources.GetObject("SKEW.Visible"), Boolean)
        '
        'MAX
        '
        Me.MAX.AccessibleDescription = resources.GetString("MAX.AccessibleDescription")
        Me.MAX.AccessibleName = resources.GetString("MAX.AccessibleName")
        Me.MAX.Anchor = CType(resources.GetObject("MAX.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MAX.Appearance = CType(resources.GetObject("MAX.Appearance"), System.Windows.Forms.Appearance)
        Me.MAX.BackgroundImage = CType(resources.GetObject("MAX.BackgroundImage"), System.Drawing.Image)
        Me.MAX.CheckAlign = CType(resources.GetObject("MAX.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MAX.Dock = CType(resources.GetObject("MAX.Dock"), System.Windows.Forms.DockStyle)
        Me.MAX.Enabled = CType(resources.GetObject("MAX.Enabled"), Boolean)
        Me.MAX.FlatStyle = CType(resources.GetObject("MAX.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MAX.Font = CType(resources.GetObject("MAX.Font"), System.Drawing.Font)
        Me.MAX.Image = CType(resources.GetObject("MAX.Image"), System.Drawing.Image)
        Me.MAX.ImageAlign = CType(resources.GetObject("MAX.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MAX.ImageIndex = CType(resources.GetObject("MAX.ImageIndex"), Integer)
        Me.MAX.ImeMode = CType(resources.GetObject("MAX.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MAX.Location = CType(resources.GetObject("MAX.Location"), System.Drawing.Point)
        Me.MAX.Name = "MAX"
        Me.MAX.RightToLeft = CType(resources.GetObject("MAX.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MAX.Size = CType(resources.GetObject("MAX.Size"), System.Drawing.Size)
        Me.MAX.TabIndex = CType(resources.GetObject("MAX.TabIndex"), Integer)
        Me.MAX.Text = resources.GetString("MAX.Text")
        Me.MAX.TextAlign = CType(resources.GetObject("MAX.TextAlign"), System.Drawing.ContentAlignment)
        Me.MAX.Visible = CType(resources.GetObject("MAX.Visible"), Boolean)
        '
        'Q
        '
        Me.Q.AccessibleDescription = resources.GetString("Q.AccessibleDescription")
        Me.Q.AccessibleName = resources.GetString("Q.AccessibleName")
        Me.Q.Anchor = CType(resources.GetObject("Q.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Q.Appearance = CType(resources.GetObject("Q.Appearance"), System.Windows.Forms.Appearance)
        Me.Q.BackgroundImage = CType(resources.GetObject("Q.BackgroundImage"), System.Drawing.Image)
        Me.Q.CheckAlign = CType(resources.GetObject("Q.CheckAlign"), System.Drawing.ContentAlignment)
        Me.Q.Dock = CType(resources.GetObject("Q.Dock"), System.Windows.Forms.DockStyle)
        Me.Q.Enabled = CType(resources.GetObject("Q.Enabled"), Boolean)
        Me.Q.FlatStyle = CType(resources.GetObject("Q.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Q.Font = CType(resources.GetObject("Q.Font"), System.Drawing.Font)
        Me.Q.Image = CType(resources.GetObject("Q.Image"), System.Drawing.Image)
        Me.Q.ImageAlign = CType(resources.GetObject("Q.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Q.ImageIndex = CType(resources.GetObject("Q.ImageIndex"), Integer)
        Me.Q.ImeMode = CType(resources.GetObject("Q.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Q.Location = CType(resources.GetObject("Q.Location"), System.Drawing.Point)
        Me.Q.Name = "Q"
        Me.Q.RightToLeft = CType(resources.GetObject("Q.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Q.Size = CType(resources.GetObject("Q.Size"), System.Drawing.Size)
        Me.Q.TabIndex = CType(resources.GetObject("Q.TabIndex"), Integer)
        Me.Q.Text = resources.GetString("Q.Text")
        Me.Q.TextAlign = CType(resources.GetObject("Q.TextAlign"), System.Drawing.ContentAlignment)
        Me.Q.Visible = CType(resources.GetObject("Q.Visible"), Boolean)
        '
        'LQ
        '
        Me.LQ.AccessibleDescription = resources.GetString("LQ.AccessibleDescription")
        Me.LQ.AccessibleName = resources.GetString("LQ.AccessibleName")
        Me.LQ.Anchor = CType(resources.GetObject("LQ.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LQ.AutoScroll = CType(resources.GetObject("LQ.AutoScroll"), Boolean)
        Me.LQ.AutoScrollMargin = CType(resources.GetObject("LQ.AutoScrollMargin"), System.Drawing.Size)
        Me.LQ.AutoScrollMinSize = CType(resources.GetObject("LQ.AutoScrollMinSize"), System.Drawing.Size)
        Me.LQ.BackColor = System.Drawing.Color.White
        Me.LQ.BackgroundImage = CType(resources.GetObject("LQ.BackgroundImage"), System.Drawing.Image)
        Me.LQ.Dock = CType(resources.GetObject("LQ.Dock"), System.Windows.Forms.DockStyle)
        Me.LQ.Enabled = CType(resources.GetObject("LQ.Enabled"), Boolean)
        Me.LQ.Font = CType(resources.GetObject("LQ.Font"), System.Drawing.Font)
        Me.LQ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LQ.ImeMode = CType(resources.GetObject("LQ.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LQ.Lines = New String() {}
        Me.LQ.Location = CType(resources.GetObject("LQ.Location"), System.Drawing.Point)
        Me.LQ.Name = "LQ"
        Me.LQ.RightToLeft = CType(resources.GetObject("LQ.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LQ.Size = CType(resources.GetObject("LQ.Size"), System.Drawing.Size)
        Me.LQ.TabIndex = CType(resources.GetObject("LQ.TabIndex"), Integer)
        Me.LQ.Visible = CType(resources.GetObject("LQ.Visible"), Boolean)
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
        'TOut
        '
        Me.TOut.AccessibleDescription = resources.GetString("TOut.AccessibleDescription")
        Me.TOut.AccessibleName = resources.GetString("TOut.AccessibleName")
        Me.TOut.Anchor = CType(resources.GetObject("TOut.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TOut.AutoScroll = CType(resources.GetObject("TOut.AutoScroll"), Boolean)
        Me.TOut.AutoScrollMargin = CType(resources.GetObject("TOut.AutoScrollMargin"), System.Drawing.Size)
        Me.TOut.AutoScrollMinSize = CType(resources.GetObject("TOut.AutoScrollMinSize"), System.Drawing.Size)
        Me.TOut.BackColor = System.Drawing.Color.White
        Me.TOut.BackgroundImage = CType(resources.GetObject("TOut.BackgroundImage"), System.Drawing.Image)
        Me.TOut.Dock = CType(resources.GetObject("TOut.Dock"), System.Windows.Forms.DockStyle)
        Me.TOut.Enabled = CType(resources.GetObject("TOut.Enabled"), Boolean)
        Me.TOut.Font = CType(resources.GetObject("TOut.Font"), System.Drawing.Font)
        Me.TOut.ImeMode = CType(resources.GetObject("TOut.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TOut.Location = CType(resources.GetObject("TOut.Location"), System.Drawing.Point)
        Me.TOut.Name = "TOut"
        Me.TOut.RightToLeft = CType(resources.GetObject("TOut.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TOut.Size = CType(resources.GetObject("TOut.Size"), System.Drawing.Size)
        Me.TOut.TabIndex = CType(resources.GetObject("TOut.TabIndex"), Integer)
        Me.TOut.Visible = CType(resources.GetObject("TOut.Visible"), Boolean)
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
        'StatDESC
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TOut)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LQ)
        Me.Controls.Add(Me.Q)
        Me.Controls.Add(Me.KURT)
        Me.Controls.Add(Me.SKEW)
        Me.Controls.Add(Me.MAX)
        Me.Controls.Add(Me.MIN)
        Me.Controls.Add(Me.V)
        Me.Controls.Add(Me.ET)
        Me.Controls.Add(Me.MEAN)
        Me.Controls.Add(Me.SUM)
        Me.Controls.Add(Me.N)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.LVar)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.LCla)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "StatDESC"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
