Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormatsExport
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FormatsExport))
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MIGCARTE = New System.Windows.Forms.CheckBox
        Me.BMP = New System.Windows.Forms.CheckBox
        Me.JPG = New System.Windows.Forms.CheckBox
        Me.GIF = New System.Windows.Forms.CheckBox
        Me.TIF = New System.Windows.Forms.CheckBox
        Me.PNG = New System.Windows.Forms.CheckBox
        Me.WMF = New System.Windows.Forms.CheckBox
        Me.EMF = New System.Windows.Forms.CheckBox
        Me.MIR = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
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
        'MIGCARTE
        '
        Me.MIGCARTE.AccessibleDescription = resources.GetString("MIGCARTE.AccessibleDescription")
        Me.MIGCARTE.AccessibleName = resources.GetString("MIGCARTE.AccessibleName")
        Me.MIGCARTE.Anchor = CType(resources.GetObject("MIGCARTE.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MIGCARTE.Appearance = CType(resources.GetObject("MIGCARTE.Appearance"), System.Windows.Forms.Appearance)
        Me.MIGCARTE.BackColor = System.Drawing.Color.Transparent
        Me.MIGCARTE.BackgroundImage = CType(resources.GetObject("MIGCARTE.BackgroundImage"), System.Drawing.Image)
        Me.MIGCARTE.CheckAlign = CType(resources.GetObject("MIGCARTE.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MIGCARTE.Checked = True
        Me.MIGCARTE.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MIGCARTE.Dock = CType(resources.GetObject("MIGCARTE.Dock"), System.Windows.Forms.DockStyle)
        Me.MIGCARTE.Enabled = CType(resources.GetObject("MIGCARTE.Enabled"), Boolean)
        Me.MIGCARTE.FlatStyle = CType(resources.GetObject("MIGCARTE.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MIGCARTE.Font = CType(resources.GetObject("MIGCARTE.Font"), System.Drawing.Font)
        Me.MIGCARTE.Image = CType(resources.GetObject("MIGCARTE.Image"), System.Drawing.Image)
        Me.MIGCARTE.ImageAlign = CType(resources.GetObject("MIGCARTE.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MIGCARTE.ImageIndex = CType(resources.GetObject("MIGCARTE.ImageIndex"), Integer)
        Me.MIGCARTE.ImeMode = CType(resources.GetObject("MIGCARTE.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MIGCARTE.Location = CType(resources.GetObject("MIGCARTE.Location"), System.Drawing.Point)
        Me.MIGCARTE.Name = "MIC"
        Me.MIGCARTE.RightToLeft = CType(resources.GetObject("MIGCARTE.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MIGCARTE.Size = CType(resources.GetObject("MIGCARTE.Size"), System.Drawing.Size)
        Me.MIGCARTE.TabIndex = CType(resources.GetObject("MIGCARTE.TabIndex"), Integer)
        Me.MIGCARTE.Text = "MIC"
        Me.MIGCARTE.TextAlign = CType(resources.GetObject("MIGCARTE.TextAlign"), System.Drawing.ContentAlignment)
        Me.MIGCARTE.Visible = CType(resources.GetObject("MIGCARTE.Visible"), Boolean)
        '
        'BMP
        '
        Me.BMP.AccessibleDescription = resources.GetString("BMP.AccessibleDescription")
        Me.BMP.AccessibleName = resources.GetString("BMP.AccessibleName")
        Me.BMP.Anchor = CType(resources.GetObject("BMP.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BMP.Appearance = CType(resources.GetObject("BMP.Appearance"), System.Windows.Forms.Appearance)
        Me.BMP.BackColor = System.Drawing.Color.Transparent
        Me.BMP.BackgroundImage = CType(resources.GetObject("BMP.BackgroundImage"), System.Drawing.Image)
        Me.BMP.CheckAlign = CType(resources.GetObject("BMP.CheckAlign"), System.Drawing.ContentAlignment)
        Me.BMP.Checked = True
        Me.BMP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BMP.Dock = CType(resources.GetObject("BMP.Dock"), System.Windows.Forms.DockStyle)
        Me.BMP.Enabled = CType(resources.GetObject("BMP.Enabled"), Boolean)
        Me.BMP.FlatStyle = CType(resources.GetObject("BMP.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BMP.Font = CType(resources.GetObject("BMP.Font"), System.Drawing.Font)
        Me.BMP.Image = CType(resources.GetObject("BMP.Image"), System.Drawing.Image)
        Me.BMP.ImageAlign = CType(resources.GetObject("BMP.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BMP.ImageIndex = CType(resources.GetObject("BMP.ImageIndex"), Integer)
        Me.BMP.ImeMode = CType(resources.GetObject("BMP.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BMP.Location = CType(resources.GetObject("BMP.Location"), System.Drawing.Point)
        Me.BMP.Name = "BMP"
        Me.BMP.RightToLeft = CType(resources.GetObject("BMP.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BMP.Size = CType(resources.GetObject("BMP.Size"), System.Drawing.Size)
        Me.BMP.TabIndex = CType(resources.GetObject("BMP.TabIndex"), Integer)
        Me.BMP.Text = resources.GetString("BMP.Text")
        Me.BMP.TextAlign = CType(resources.GetObject("BMP.TextAlign"), System.Drawing.ContentAlignment)
        Me.BMP.Visible = CType(resources.GetObject("BMP.Visible"), Boolean)
        '
        'JPG
        '
        Me.JPG.AccessibleDescription = resources.GetString("JPG.AccessibleDescription")
        Me.JPG.AccessibleName = resources.GetString("JPG.AccessibleName")
        Me.JPG.Anchor = CType(resources.GetObject("JPG.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.JPG.Appearance = CType(resources.GetObject("JPG.Appearance"), System.Windows.Forms.Appearance)
        Me.JPG.BackColor = System.Drawing.Color.Transparent
        Me.JPG.BackgroundImage = CType(resources.GetObject("JPG.BackgroundImage"), System.Drawing.Image)
        Me.JPG.CheckAlign = CType(resources.GetObject("JPG.CheckAlign"), System.Drawing.ContentAlignment)
        Me.JPG.Dock = CType(resources.GetObject("JPG.Dock"), System.Windows.Forms.DockStyle)
        Me.JPG.Enabled = CType(resources.GetObject("JPG.Enabled"), Boolean)
        Me.JPG.FlatStyle = CType(resources.GetObject("JPG.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.JPG.Font = CType(resources.GetObject("JPG.Font"), System.Drawing.Font)
        Me.JPG.Image = CType(resources.GetObject("JPG.Image"), System.Drawing.Image)
        Me.JPG.ImageAlign = CType(resources.GetObject("JPG.ImageAlign"), System.Drawing.ContentAlignment)
        Me.JPG.ImageIndex = CType(resources.GetObject("JPG.ImageIndex"), Integer)
        Me.JPG.ImeMode = CType(resources.GetObject("JPG.ImeMode"), System.Windows.Forms.ImeMode)
        Me.JPG.Location = CType(resources.GetObject("JPG.Location"), System.Drawing.Point)
        Me.JPG.Name = "JPG"
        Me.JPG.RightToLeft = CType(resources.GetObject("JPG.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.JPG.Size = CType(resources.GetObject("JPG.Size"), System.Drawing.Size)
        Me.JPG.TabIndex = CType(resources.GetObject("JPG.TabIndex"), Integer)
        Me.JPG.Text = resources.GetString("JPG.Text")
        Me.JPG.TextAlign = CType(resources.GetObject("JPG.TextAlign"), System.Drawing.ContentAlignment)
        Me.JPG.Visible = CType(resources.GetObject("JPG.Visible"), Boolean)
        '
        'GIF
        '
        Me.GIF.AccessibleDescription = resources.GetString("GIF.AccessibleDescription")
        Me.GIF.AccessibleName = resources.GetString("GIF.AccessibleName")
        Me.GIF.Anchor = CType(resources.GetObject("GIF.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GIF.Appearance = CType(resources.GetObject("GIF.Appearance"), System.Windows.Forms.Appearance)
        Me.GIF.BackColor = System.Drawing.Color.Transparent
        Me.GIF.BackgroundImage = CType(resources.GetObject("GIF.BackgroundImage"), System.Drawing.Image)
        Me.GIF.CheckAlign = CType(resources.GetObject("GIF.CheckAlign"), System.Drawing.ContentAlignment)
        Me.GIF.Dock = CType(resources.GetObject("GIF.Dock"), System.Windows.Forms.DockStyle)
        Me.GIF.Enabled = CType(resources.GetObject("GIF.Enabled"), Boolean)
        Me.GIF.FlatStyle = CType(resources.GetObject("GIF.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.GIF.Font = CType(resources.GetObject("GIF.Font"), System.Drawing.Font)
        Me.GIF.Image = CType(resources.GetObject("GIF.Image"), System.Drawing.Image)
        Me.GIF.ImageAlign = CType(resources.GetObject("GIF.ImageAlign"), System.Drawing.ContentAlignment)
        Me.GIF.ImageIndex = CType(resources.GetObject("GIF.ImageIndex"), Integer)
        Me.GIF.ImeMode = CType(resources.GetObject("GIF.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GIF.Location = CType(resources.GetObject("GIF.Location"), System.Drawing.Point)
        Me.GIF.Name = "GIF"
        Me.GIF.RightToLeft = CType(resources.GetObject("GIF.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GIF.Size = CType(resources.GetObject("GIF.Size"), System.Drawing.Size)
        Me.GIF.TabIndex = CType(resources.GetObject("GIF.TabIndex"), Integer)
        Me.GIF.Text = resources.GetString("GIF.Text")
        Me.GIF.TextAlign = CType(resources.GetObject("GIF.TextAlign"), System.Drawing.ContentAlignment)
        Me.GIF.Visible = CType(resources.GetObject("GIF.Visible"), Boolean)
        '
        'TIF
        '
        Me.TIF.AccessibleDescription = resources.GetString("TIF.AccessibleDescription")
        Me.TIF.AccessibleName = resources.GetString("TIF.AccessibleName")
        Me.TIF.Anchor = CType(resources.GetObject("TIF.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TIF.Appearance = CType(resources.GetObject("TIF.Appearance"), System.Windows.Forms.Appearance)
        Me.TIF.BackColor = System.Drawing.Color.Transparent
        Me.TIF.BackgroundImage = CType(resources.GetObject("TIF.BackgroundImage"), System.Drawing.Image)
        Me.TIF.CheckAlign = CType(resources.GetObject("TIF.CheckAlign"), System.Drawing.ContentAlignment)
        Me.TIF.Dock = CType(resources.GetObject("TIF.Dock"), System.Windows.Forms.DockStyle)
        Me.TIF.Enabled = CType(resources.GetObject("TIF.Enabled"), Boolean)
        Me.TIF.FlatStyle = CType(resources.GetObject("TIF.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.TIF.Font = CType(resources.GetObject("TIF.Font"), System.Drawing.Font)
        Me.TIF.Image = CType(resources.GetObject("TIF.Image"), System.Drawing.Image)
        Me.TIF.ImageAlign = CType(resources.GetObject("TIF.ImageAlign"), System.Drawing.ContentAlignment)
        Me.TIF.ImageIndex = CType(resources.GetObject("TIF.ImageIndex"), Integer)
        Me.TIF.ImeMode = CType(resources.GetObject("TIF.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TIF.Location = CType(resources.GetObject("TIF.Location"), System.Drawing.Point)
        Me.TIF.Name = "TIF"
        Me.TIF.RightToLeft = CType(resources.GetObject("TIF.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TIF.Size = CType(resources.GetObject("TIF.Size"), System.Drawing.Size)
        Me.TIF.TabIndex = CType(resources.GetObject("TIF.TabIndex"), Integer)
        Me.TIF.Text = resources.GetString("TIF.Text")
        Me.TIF.TextAlign = CType(resources.GetObject("TIF.TextAlign"), System.Drawing.ContentAlignment)
        Me.TIF.Visible = CType(resources.GetObject("TIF.Visible"), Boolean)
        '
        'PNG
        '
        Me.PNG.AccessibleDescription = resources.GetString("PNG.AccessibleDescription")
        Me.PNG.AccessibleName = resources.GetString("PNG.AccessibleName")
        Me.PNG.Anchor = CType(resources.GetObject("PNG.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.PNG.Appearance = CType(resources.GetObject("PNG.Appearance"), System.Windows.Forms.Appearance)
        Me.PNG.BackColor = System.Drawing.Color.Transparent
        Me.PNG.BackgroundImage = CType(resources.GetObject("PNG.BackgroundImage"), System.Drawing.Image)
        Me.PNG.CheckAlign = CType(resources.GetObject("PNG.CheckAlign"), System.Drawing.ContentAlignment)
        Me.PNG.Dock = CType(resources.GetObject("PNG.Dock"), System.Windows.Forms.DockStyle)
        Me.PNG.Enabled = CType(resources.GetObject("PNG.Enabled"), Boolean)
        Me.PNG.FlatStyle = CType(resources.GetObject("PNG.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.PNG.Font = CType(resources.GetObject("PNG.Font"), System.Drawing.Font)
        Me.PNG.Image = CType(resources.GetObject("PNG.Image"), System.Drawing.Image)
        Me.PNG.ImageAlign = CType(resources.GetObject("PNG.ImageAlign"), System.Drawing.ContentAlignment)
        Me.PNG.ImageIndex = CType(resources.GetObject("PNG.ImageIndex"), Integer)
        Me.PNG.ImeMode = CType(resources.GetObject("PNG.ImeMode"), System.Windows.Forms.ImeMode)
        Me.PNG.Location = CType(resources.GetObject("PNG.Location"), System.Drawing.Point)
        Me.PNG.Name = "PNG"
        Me.PNG.RightToLeft = CType(resources.GetObject("PNG.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.PNG.Size = CType(resources.GetObject("PNG.Size"), System.Drawing.Size)
        Me.PNG.TabIndex = CType(resources.GetObject("PNG.TabIndex"), Integer)
        Me.PNG.Text = resources.GetString("PNG.Text")
        Me.PNG.TextAlign = CType(resources.GetObject("PNG.TextAlign"), System.Drawing.ContentAlignment)
        Me.PNG.Visible = CType(resources.GetObject("PNG.Visible"), Boolean)
        '
        'WMF
        '
        Me.WMF.AccessibleDescription = resources.GetString("WMF.AccessibleDescription")
        Me.WMF.AccessibleName = resources.GetString("WMF.AccessibleName")
        Me.WMF.Anchor = CType(resources.GetObject("WMF.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.WMF.Appearance = CType(resources.GetObject("WMF.Appearance"), System.Windows.Forms.Appearance)
        Me.WMF.BackColor = System.Drawing.Color.Transparent
        Me.WMF.BackgroundImage = CType(resources.GetObject("WMF.BackgroundImage"), System.Drawing.Image)
        Me.WMF.CheckAlign = CType(resources.GetObject("WMF.CheckAlign"), System.Drawing.ContentAlignment)
        Me.WMF.Dock = CType(resources.GetObject("WMF.Dock"), System.Windows.Forms.DockStyle)
        Me.WMF.Enabled = CType(resources.GetObject("WMF.Enabled"), Boolean)
        Me.WMF.FlatStyle = CType(resources.GetObject("WMF.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.WMF.Font = CType(resources.GetObject("WMF.Font"), System.Drawing.Font)
        Me.WMF.Image = CType(resources.GetObject("WMF.Image"), System.Drawing.Image)
        Me.WMF.ImageAlign = CType(resources.GetObject("WMF.ImageAlign"), System.Drawing.ContentAlignment)
        Me.WMF.ImageIndex = CType(resources.GetObject("WMF.ImageIndex"), Integer)
        Me.WMF.ImeMode = CType(resources.GetObject("WMF.ImeMode"), System.Windows.Forms.ImeMode)
        Me.WMF.Location = CType(resources.GetObject("WMF.Location"), System.Drawing.Point)
        Me.WMF.Name = "WMF"
        Me.WMF.RightToLeft = CType(resources.GetObject("WMF.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.WMF.Size = CType(resources.GetObject("WMF.Size"), System.Drawing.Size)
        Me.WMF.TabIndex = CType(resources.GetObject("WMF.TabIndex"), Integer)
        Me.WMF.Text = resources.GetString("WMF.Text")
        Me.WMF.TextAlign = CType(resources.GetObject("WMF.TextAlign"), System.Drawing.ContentAlignment)
        Me.WMF.Visible = CType(resources.GetObject("WMF.Visible"), Boolean)
        '
        'EMF
        '
        Me.EMF.AccessibleDescription = resources.GetString("EMF.AccessibleDescription")
        Me.EMF.AccessibleName = resources.GetString("EMF.AccessibleName")
        Me.EMF.Anchor = CType(resources.GetObject("EMF.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.EMF.Appearance = CType(resources.GetObject("EMF.Appearance"), System.Windows.Forms.Appearance)
        Me.EMF.BackColor = System.Drawing.Color.Transparent
        Me.EMF.BackgroundImage = CType(resources.GetObject("EMF.BackgroundImage"), System.Drawing.Image)
        Me.EMF.CheckAlign = CType(resources.GetObject("EMF.CheckAlign"), System.Drawing.ContentAlignment)
        Me.EMF.Dock = CType(resources.GetObject("EMF.Dock"), System.Windows.Forms.DockStyle)
        Me.EMF.Enabled = CType(resources.GetObject("EMF.Enabled"), Boolean)
        Me.EMF.FlatStyle = CType(resources.GetObject("EMF.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.EMF.Font = CType(resources.GetObject("EMF.Font"), System.Drawing.Font)
        Me.EMF.Image = CType(resources.GetObject("EMF.Image"), System.Drawing.Image)
        Me.EMF.ImageAlign = CType(resources.GetObject("EMF.ImageAlign"), System.Drawing.ContentAlignment)
        Me.EMF.ImageIndex = CType(resources.GetObject("EMF.ImageIndex"), Integer)
        Me.EMF.ImeMode = CType(resources.GetObject("EMF.ImeMode"), System.Windows.Forms.ImeMode)
        Me.EMF.Location = CType(resources.GetObject("EMF.Location"), System.Drawing.Point)
        Me.EMF.Name = "EMF"
        Me.EMF.RightToLeft = CType(resources.GetObject("EMF.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.EMF.Size = CType(resources.GetObject("EMF.Size"), System.Drawing.Size)
        Me.EMF.TabIndex = CType(resources.GetObject("EMF.TabIndex"), Integer)
        Me.EMF.Text = resources.GetString("EMF.Text")
        Me.EMF.TextAlign = CType(resources.GetObject("EMF.TextAlign"), System.Drawing.ContentAlignment)
        Me.EMF.Visible = CType(resources.GetObject("EMF.Visible"), Boolean)
        '
        'MIR
        '
        Me.MIR.AccessibleDescription = resources.GetString("MIR.AccessibleDescription")
        Me.MIR.AccessibleName = resources.GetString("MIR.AccessibleName")
        Me.MIR.Anchor = CType(resources.GetObject("MIR.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.MIR.Appearance = CType(resources.GetObject("MIR.Appearance"), System.Windows.Forms.Appearance)
        Me.MIR.BackColor = System.Drawing.Color.Transparent
        Me.MIR.BackgroundImage = CType(resources.GetObject("MIR.BackgroundImage"), System.Drawing.Image)
        Me.MIR.CheckAlign = CType(resources.GetObject("MIR.CheckAlign"), System.Drawing.ContentAlignment)
        Me.MIR.Dock = CType(resources.GetObject("MIR.Dock"), System.Windows.Forms.DockStyle)
        Me.MIR.Enabled = CType(resources.GetObject("MIR.Enabled"), Boolean)
        Me.MIR.FlatStyle = CType(resources.GetObject("MIR.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.MIR.Font = CType(resources.GetObject("MIR.Font"), System.Drawing.Font)
        Me.MIR.Image = CType(resources.GetObject("MIR.Image"), System.Drawing.Image)
        Me.MIR.ImageAlign = CType(resources.GetObject("MIR.ImageAlign"), System.Drawing.ContentAlignment)
        Me.MIR.ImageIndex = CType(resources.GetObject("MIR.ImageIndex"), Integer)
        Me.MIR.ImeMode = CType(resources.GetObject("MIR.ImeMode"), System.Windows.Forms.ImeMode)
        Me.MIR.Location = CType(resources.GetObject("MIR.Location"), System.Drawing.Point)
        Me.MIR.Name = "MIR"
        Me.MIR.RightToLeft = CType(resources.GetObject("MIR.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.MIR.Size = CType(resources.GetObject("MIR.Size"), System.Drawing.Size)
        Me.MIR.TabIndex = CType(resources.GetObject("MIR.TabIndex"), Integer)
        Me.MIR.Text = resources.GetString("MIR.Text")
        Me.MIR.TextAlign = CType(resources.GetObject("MIR.TextAlign"), System.Drawing.ContentAlignment)
        Me.MIR.Visible = CType(resources.GetObject("MIR.Visible"), Boolean)
        '
        'FormatsExport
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
        Me.PanelControls.Controls.Add(Me.MIR)
        Me.PanelControls.Controls.Add(Me.EMF)
        Me.PanelControls.Controls.Add(Me.WMF)
        Me.PanelControls.Controls.Add(Me.PNG)
        Me.PanelControls.Controls.Add(Me.TIF)
        Me.PanelControls.Controls.Add(Me.GIF)
        Me.PanelControls.Controls.Add(Me.JPG)
        Me.PanelControls.Controls.Add(Me.BMP)
        Me.PanelControls.Controls.Add(Me.MIGCARTE)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsHeader = False
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "FormatsExport"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Public WithEvents TOut As Selrazo.Data.EXCELTableMMT
    Friend WithEvents MIGCARTE As System.Windows.Forms.CheckBox
    Friend WithEvents BMP As System.Windows.Forms.CheckBox
    Friend WithEvents JPG As System.Windows.Forms.CheckBox
    Friend WithEvents GIF As System.Windows.Forms.CheckBox
    Friend WithEvents TIF As System.Windows.Forms.CheckBox
    Friend WithEvents PNG As System.Windows.Forms.CheckBox
    Friend WithEvents WMF As System.Windows.Forms.CheckBox
    Friend WithEvents EMF As System.Windows.Forms.CheckBox
    Friend WithEvents MIR As System.Windows.Forms.CheckBox
End Class
End Namespace
