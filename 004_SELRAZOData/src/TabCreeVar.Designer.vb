Partial Class TabCreeVar
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CTyp As System.Windows.Forms.ComboBox
    Friend WithEvents FDat As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FStr As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents FNum As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TextCmd As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Nom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Forma As Selrazo.Windows.Forms.TextBox
    Friend WithEvents FSel As System.Windows.Forms.Label
    Friend WithEvents FDef As System.Windows.Forms.Label
    Friend WithEvents FParm As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents FStat As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Component Designer
    ' It can be modified using the Component Designer.  Do not modify it
    ' using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TabCreeVar))
        Me.TextCmd = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Nom = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CTyp = New System.Windows.Forms.ComboBox
        Me.FDat = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.FStr = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Forma = New Selrazo.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.FNum = New System.Windows.Forms.ComboBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.FSel = New System.Windows.Forms.Label
        Me.FDef = New System.Windows.Forms.Label
        Me.FParm = New System.Windows.Forms.Label
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FStat = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TextCmd
        '
        Me.TextCmd.AccessibleDescription = resources.GetString("TextCmd.AccessibleDescription")
        Me.TextCmd.AccessibleName = resources.GetString("TextCmd.AccessibleName")
        Me.TextCmd.AllowDrop = True
        Me.TextCmd.Anchor = CType(resources.GetObject("TextCmd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TextCmd.AutoScroll = CType(resources.GetObject("TextCmd.AutoScroll"), Boolean)
        Me.TextCmd.AutoScrollMargin = CType(resources.GetObject("TextCmd.AutoScrollMargin"), System.Drawing.Size)
        Me.TextCmd.AutoScrollMinSize = CType(resources.GetObject("TextCmd.AutoScrollMinSize"), System.Drawing.Size)
        Me.TextCmd.BackColor = System.Drawing.Color.White
        Me.TextCmd.BackgroundImage = CType(resources.GetObject("TextCmd.BackgroundImage"), System.Drawing.Image)
        Me.TextCmd.Dock = CType(resources.GetObject("TextCmd.Dock"), System.Windows.Forms.DockStyle)
        Me.TextCmd.Enabled = CType(resources.GetObject("TextCmd.Enabled"), Boolean)
        Me.TextCmd.Font = CType(resources.GetObject("TextCmd.Font"), System.Drawing.Font)
        Me.TextCmd.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextCmd.ImeMode = CType(resources.GetObject("TextCmd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TextCmd.Lines = New String(-1) {}
        Me.TextCmd.Location = CType(resources.GetObject("TextCmd.Location"), System.Drawing.Point)
        Me.TextCmd.Name = "TextCmd"
        Me.TextCmd.RightToLeft = CType(resources.GetObject("TextCmd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TextCmd.Size = CType(resources.GetObject("TextCmd.Size"), System.Drawing.Size)
        Me.TextCmd.TabIndex = CType(resources.GetObject("TextCmd.TabIndex"), Integer)
        Me.TextCmd.Visible = CType(resources.GetObject("TextCmd.Visible"), Boolean)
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
        'Nom
        '
        Me.Nom.AccessibleDescription = resources.GetString("Nom.AccessibleDescription")
        Me.Nom.AccessibleName = resources.GetString("Nom.AccessibleName")
        Me.Nom.AllowDrop = True
        Me.Nom.Anchor = CType(resources.GetObject("Nom.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Nom.AutoScroll = CType(resources.GetObject("Nom.AutoScroll"), Boolean)
        Me.Nom.AutoScrollMargin = CType(resources.GetObject("Nom.AutoScrollMargin"), System.Drawing.Size)
        Me.Nom.AutoScrollMinSize = CType(resources.GetObject("Nom.AutoScrollMinSize"), System.Drawing.Size)
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.BackgroundImage = CType(resources.GetObject("Nom.BackgroundImage"), System.Drawing.Image)
        Me.Nom.Dock = CType(resources.GetObject("Nom.Dock"), System.Windows.Forms.DockStyle)
        Me.Nom.Enabled = CType(resources.GetObject("Nom.Enabled"), Boolean)
        Me.Nom.Font = CType(resources.GetObject("Nom.Font"), System.Drawing.Font)
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.ImeMode = CType(resources.GetObject("Nom.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = CType(resources.GetObject("Nom.Location"), System.Drawing.Point)
        Me.Nom.Name = "Nom"
        Me.Nom.RightToLeft = CType(resources.GetObject("Nom.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Nom.Size = CType(resources.GetObject("Nom.Size"), System.Drawing.Size)
        Me.Nom.TabIndex = CType(resources.GetObject("Nom.TabIndex"), Integer)
        Me.Nom.Visible = CType(resources.GetObject("Nom.Visible"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
        Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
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
        'CTyp
        '
        Me.CTyp.AccessibleDescription = resources.GetString("CTyp.AccessibleDescription")
        Me.CTyp.AccessibleName = resources.GetString("CTyp.AccessibleName")
        Me.CTyp.Anchor = CType(resources.GetObject("CTyp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CTyp.BackgroundImage = CType(resources.GetObject("CTyp.BackgroundImage"), System.Drawing.Image)
        Me.CTyp.Dock = CType(resources.GetObject("CTyp.Dock"), System.Windows.Forms.DockStyle)
        Me.CTyp.Enabled = CType(resources.GetObject("CTyp.Enabled"), Boolean)
        Me.CTyp.Font = CType(resources.GetObject("CTyp.Font"), System.Drawing.Font)
        Me.CTyp.ImeMode = CType(resources.GetObject("CTyp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CTyp.IntegralHeight = CType(resources.GetObject("CTyp.IntegralHeight"), Boolean)
        Me.CTyp.ItemHeight = CType(resources.GetObject("CTyp.ItemHeight"), Integer)
        Me.CTyp.Items.AddRange(New Object() {resources.GetString("CTyp.Items"), resources.GetString("CTyp.Items1")})
        Me.CTyp.Location = CType(resources.GetObject("CTyp.Location"), System.Drawing.Point)
        Me.CTyp.MaxDropDownItems = CType(resources.GetObject("CTyp.MaxDropDownItems"), Integer)
        Me.CTyp.MaxLength = CType(resources.GetObject("CTyp.MaxLength"), Integer)
        Me.CTyp.Name = "CTyp"
        Me.CTyp.RightToLeft = CType(resources.GetObject("CTyp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CTyp.Size = CType(resources.GetObject("CTyp.Size"), System.Drawing.Size)
        Me.CTyp.TabIndex = CType(resources.GetObject("CTyp.TabIndex"), Integer)
        Me.CTyp.Text = resources.GetString("CTyp.Text")
        Me.CTyp.Visible = CType(resources.GetObject("CTyp.Visible"), Boolean)
        '
        'FDat
        '
        Me.FDat.AccessibleDescription = resources.GetString("FDat.AccessibleDescription")
        Me.FDat.AccessibleName = resources.GetString("FDat.AccessibleName")
        Me.FDat.Anchor = CType(resources.GetObject("FDat.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FDat.BackgroundImage = CType(resources.GetObject("FDat.BackgroundImage"), System.Drawing.Image)
        Me.FDat.Dock = CType(resources.GetObject("FDat.Dock"), System.Windows.Forms.DockStyle)
        Me.FDat.Enabled = CType(resources.GetObject("FDat.Enabled"), Boolean)
        Me.FDat.Font = CType(resources.GetObject("FDat.Font"), System.Drawing.Font)
        Me.FDat.ImeMode = CType(resources.GetObject("FDat.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FDat.IntegralHeight = CType(resources.GetObject("FDat.IntegralHeight"), Boolean)
        Me.FDat.ItemHeight = CType(resources.GetObject("FDat.ItemHeight"), Integer)
        Me.FDat.Location = CType(resources.GetObject("FDat.Location"), System.Drawing.Point)
        Me.FDat.MaxDropDownItems = CType(resources.GetObject("FDat.MaxDropDownItems"), Integer)
        Me.FDat.MaxLength = CType(resources.GetObject("FDat.MaxLength"), Integer)
        Me.FDat.Name = "FDat"
        Me.FDat.RightToLeft = CType(resources.GetObject("FDat.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FDat.Size = CType(resources.GetObject("FDat.Size"), System.Drawing.Size)
        Me.FDat.TabIndex = CType(resources.GetObject("FDat.TabIndex"), Integer)
        Me.FDat.Text = resources.GetString("FDat.Text")
        Me.FDat.Visible = CType(resources.GetObject("FDat.Visible"), Boolean)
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
        'FStr
        '
        Me.FStr.AccessibleDescription = resources.GetString("FStr.AccessibleDescription")
        Me.FStr.AccessibleName = resources.GetString("FStr.AccessibleName")
        Me.FStr.Anchor = CType(resources.GetObject("FStr.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FStr.BackgroundImage = CType(resources.GetObject("FStr.BackgroundImage"), System.Drawing.Image)
        Me.FStr.Dock = CType(resources.GetObject("FStr.Dock"), System.Windows.Forms.DockStyle)
        Me.FStr.Enabled = CType(resources.GetObject("FStr.Enabled"), Boolean)
        Me.FStr.Font = CType(resources.GetObject("FStr.Font"), System.Drawing.Font)
        Me.FStr.ImeMode = CType(resources.GetObject("FStr.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FStr.IntegralHeight = CType(resources.GetObject("FStr.IntegralHeight"), Boolean)
        Me.FStr.ItemHeight = CType(resources.GetObject("FStr.ItemHeight"), Integer)
        Me.FStr.Location = CType(resources.GetObject("FStr.Location"), System.Drawing.Point)
        Me.FStr.MaxDropDownItems = CType(resources.GetObject("FStr.MaxDropDownItems"), Integer)
        Me.FStr.MaxLength = CType(resources.GetObject("FStr.MaxLength"), Integer)
        Me.FStr.Name = "FStr"
        Me.FStr.RightToLeft = CType(resources.GetObject("FStr.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FStr.Size = CType(resources.GetObject("FStr.Size"), System.Drawing.Size)
        Me.FStr.TabIndex = CType(resources.GetObject("FStr.TabIndex"), Integer)
        Me.FStr.Text = resources.GetString("FStr.Text")
        Me.FStr.Visible = CType(resources.GetObject("FStr.Visible"), Boolean)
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
        'Label6
        '
        Me.Label6.AccessibleDescription = resources.GetString("Label6.AccessibleDescription")
        Me.Label6.AccessibleName = resources.GetString("Label6.AccessibleName")
        Me.Label6.Anchor = CType(resources.GetObject("Label6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = CType(resources.GetObject("Label6.AutoSize"), Boolean)
        Me.Label6.Dock = CType(resources.GetObject("Label6.Dock"), System.Windows.Forms.DockStyle)
        Me.Label6.Enabled = CType(resources.GetObject("Label6.Enabled"), Boolean)
        Me.Label6.Font = CType(resources.GetObject("Label6.Font"), System.Drawing.Font)
        Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
        Me.Label6.ImageAlign = CType(resources.GetObject("Label6.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label6.ImageIndex = CType(resources.GetObject("Label6.ImageIndex"), Integer)
        Me.Label6.ImeMode = CType(resources.GetObject("Label6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label6.Location = CType(resources.GetObject("Label6.Location"), System.Drawing.Point)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = CType(resources.GetObject("Label6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label6.Size = CType(resources.GetObject("Label6.Size"), System.Drawing.Size)
        Me.Label6.TabIndex = CType(resources.GetObject("Label6.TabIndex"), Integer)
        Me.Label6.Text = resources.GetString("Label6.Text")
        Me.Label6.TextAlign = CType(resources.GetObject("Label6.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label6.Visible = CType(resources.GetObject("Label6.Visible"), Boolean)
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = resources.GetString("Label7.AccessibleDescription")
        Me.Label7.AccessibleName = resources.GetString("Label7.AccessibleName")
        Me.Label7.Anchor = CType(resources.GetObject("Label7.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = CType(resources.GetObject("Label7.AutoSize"), Boolean)
        Me.Label7.Dock = CType(resources.GetObject("Label7.Dock"), System.Windows.Forms.DockStyle)
        Me.Label7.Enabled = CType(resources.GetObject("Label7.Enabled"), Boolean)
        Me.Label7.Font = CType(resources.GetObject("Label7.Font"), System.Drawing.Font)
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.ImageAlign = CType(resources.GetObject("Label7.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label7.ImageIndex = CType(resources.GetObject("Label7.ImageIndex"), Integer)
        Me.Label7.ImeMode = CType(resources.GetObject("Label7.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label7.Location = CType(resources.GetObject("Label7.Location"), System.Drawing.Point)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = CType(resources.GetObject("Label7.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label7.Size = CType(resources.GetObject("Label7.Size"), System.Drawing.Size)
        Me.Label7.TabIndex = CType(resources.GetObject("Label7.TabIndex"), Integer)
        Me.Label7.Text = resources.GetString("Label7.Text")
        Me.Label7.TextAlign = CType(resources.GetObject("Label7.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label7.Visible = CType(resources.GetObject("Label7.Visible"), Boolean)
        '
        'Label8
        '
        Me.Label8.AccessibleDescription = resources.GetString("Label8.AccessibleDescription")
        Me.Label8.AccessibleName = resources.GetString("Label8.AccessibleName")
        Me.Label8.Anchor = CType(resources.GetObject("Label8.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = CType(resources.GetObject("Label8.AutoSize"), Boolean)
        Me.Label8.Dock = CType(resources.GetObject("Label8.Dock"), System.Windows.Forms.DockStyle)
        Me.Label8.Enabled = CType(resources.GetObject("Label8.Enabled"), Boolean)
        Me.Label8.Font = CType(resources.GetObject("Label8.Font"), System.Drawing.Font)
        Me.Label8.Image = CType(resources.GetObject("Label8.Image"), System.Drawing.Image)
        Me.Label8.ImageAlign = CType(resources.GetObject("Label8.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label8.ImageIndex = CType(resources.GetObject("Label8.ImageIndex"), Integer)
        Me.Label8.ImeMode = CType(resources.GetObject("Label8.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label8.Location = CType(resources.GetObject("Label8.Location"), System.Drawing.Point)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = CType(resources.GetObject("Label8.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label8.Size = CType(resources.GetObject("Label8.Size"), System.Drawing.Size)
        Me.Label8.TabIndex = CType(resources.GetObject("Label8.TabIndex"), Integer)
        Me.Label8.Text = resources.GetString("Label8.Text")
        Me.Label8.TextAlign = CType(resources.GetObject("Label8.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label8.Visible = CType(resources.GetObject("Label8.Visible"), Boolean)
        '
        'Forma
        '
        Me.Forma.AccessibleDescription = resources.GetString("Forma.AccessibleDescription")
        Me.Forma.AccessibleName = resources.GetString("Forma.AccessibleName")
        Me.Forma.AllowDrop = True
        Me.Forma.Anchor = CType(resources.GetObject("Forma.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Forma.AutoScroll = CType(resources.GetObject("Forma.AutoScroll"), Boolean)
        Me.Forma.AutoScrollMargin = CType(resources.GetObject("Forma.AutoScrollMargin"), System.Drawing.Size)
        Me.Forma.AutoScrollMinSize = CType(resources.GetObject("Forma.AutoScrollMinSize"), System.Drawing.Size)
        Me.Forma.BackColor = System.Drawing.Color.White
        Me.Forma.BackgroundImage = CType(resources.GetObject("Forma.BackgroundImage"), System.Drawing.Image)
        Me.Forma.Dock = CType(resources.GetObject("Forma.Dock"), System.Windows.Forms.DockStyle)
        Me.Forma.Enabled = CType(resources.GetObject("Forma.Enabled"), Boolean)
        Me.Forma.Font = CType(resources.GetObject("Forma.Font"), System.Drawing.Font)
        Me.Forma.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Forma.ImeMode = CType(resources.GetObject("Forma.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Forma.Lines = New String(-1) {}
        Me.Forma.Location = CType(resources.GetObject("Forma.Location"), System.Drawing.Point)
        Me.Forma.Name = "Forma"
        Me.Forma.RightToLeft = CType(resources.GetObject("Forma.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Forma.Size = CType(resources.GetObject("Forma.Size"), System.Drawing.Size)
        Me.Forma.TabIndex = CType(resources.GetObject("Forma.TabIndex"), Integer)
        Me.Forma.Visible = CType(resources.GetObject("Forma.Visible"), Boolean)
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
        'FNum
        '
        Me.FNum.AccessibleDescription = resources.GetString("FNum.AccessibleDescription")
        Me.FNum.AccessibleName = resources.GetString("FNum.AccessibleName")
        Me.FNum.Anchor = CType(resources.GetObject("FNum.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FNum.BackgroundImage = CType(resources.GetObject("FNum.BackgroundImage"), System.Drawing.Image)
        Me.FNum.Dock = CType(resources.GetObject("FNum.Dock"), System.Windows.Forms.DockStyle)
        Me.FNum.Enabled = CType(resources.GetObject("FNum.Enabled"), Boolean)
        Me.FNum.Font = CType(resources.GetObject("FNum.Font"), System.Drawing.Font)
        Me.FNum.ImeMode = CType(resources.GetObject("FNum.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FNum.IntegralHeight = CType(resources.GetObject("FNum.IntegralHeight"), Boolean)
        Me.FNum.ItemHeight = CType(resources.GetObject("FNum.ItemHeight"), Integer)
        Me.FNum.Location = CType(resources.GetObject("FNum.Location"), System.Drawing.Point)
        Me.FNum.MaxDropDownItems = CType(resources.GetObject("FNum.MaxDropDownItems"), Integer)
        Me.FNum.MaxLength = CType(resources.GetObject("FNum.MaxLength"), Integer)
        Me.FNum.Name = "FNum"
        Me.FNum.RightToLeft = CType(resources.GetObject("FNum.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FNum.Size = CType(resources.GetObject("FNum.Size"), System.Drawing.Size)
        Me.FNum.TabIndex = CType(resources.GetObject("FNum.TabIndex"), Integer)
        Me.FNum.Text = resources.GetString("FNum.Text")
        Me.FNum.Visible = CType(resources.GetObject("FNum.Visible"), Boolean)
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
        'FSel
        '
        Me.FSel.AccessibleDescription = resources.GetString("FSel.AccessibleDescription")
        Me.FSel.AccessibleName = resources.GetString("FSel.AccessibleName")
        Me.FSel.Anchor = CType(resources.GetObject("FSel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FSel.AutoSize = CType(resources.GetObject("FSel.AutoSize"), Boolean)
        Me.FSel.Dock = CType(resources.GetObject("FSel.Dock"), System.Windows.Forms.DockStyle)
        Me.FSel.Enabled = CType(resources.GetObject("FSel.Enabled"), Boolean)
        Me.FSel.Font = CType(resources.GetObject("FSel.Font"), System.Drawing.Font)
        Me.FSel.Image = CType(resources.GetObject("FSel.Image"), System.Drawing.Image)
        Me.FSel.ImageAlign = CType(resources.GetObject("FSel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.FSel.ImageIndex = CType(resources.GetObject("FSel.ImageIndex"), Integer)
        Me.FSel.ImeMode = CType(resources.GetObject("FSel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FSel.Location = CType(resources.GetObject("FSel.Location"), System.Drawing.Point)
        Me.FSel.Name = "FSel"
        Me.FSel.RightToLeft = CType(resources.GetObject("FSel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FSel.Size = CType(resources.GetObject("FSel.Size"), System.Drawing.Size)
        Me.FSel.TabIndex = CType(resources.GetObject("FSel.TabIndex"), Integer)
        Me.FSel.Text = resources.GetString("FSel.Text")
        Me.FSel.TextAlign = CType(resources.GetObject("FSel.TextAlign"), System.Drawing.ContentAlignment)
        Me.FSel.Visible = CType(resources.GetObject("FSel.Visible"), Boolean)
        '
        'FDef
        '
        Me.FDef.AccessibleDescription = resources.GetString("FDef.AccessibleDescription")
        Me.FDef.AccessibleName = resources.GetString("FDef.AccessibleName")
        Me.FDef.Anchor = CType(resources.GetObject("FDef.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FDef.AutoSize = CType(resources.GetObject("FDef.AutoSize"), Boolean)
        Me.FDef.Dock = CType(resources.GetObject("FDef.Dock"), System.Windows.Forms.DockStyle)
        Me.FDef.Enabled = CType(resources.GetObject("FDef.Enabled"), Boolean)
        Me.FDef.Font = CType(resources.GetObject("FDef.Font"), System.Drawing.Font)
        Me.FDef.Image = CType(resources.GetObject("FDef.Image"), System.Drawing.Image)
        Me.FDef.ImageAlign = CType(resources.GetObject("FDef.ImageAlign"), System.Drawing.ContentAlignment)
        Me.FDef.ImageIndex = CType(resources.GetObject("FDef.ImageIndex"), Integer)
        Me.FDef.ImeMode = CType(resources.GetObject("FDef.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FDef.Location = CType(resources.GetObject("FDef.Location"), System.Drawing.Point)
        Me.FDef.Name = "FDef"
        Me.FDef.RightToLeft = CType(resources.GetObject("FDef.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FDef.Size = CType(resources.GetObject("FDef.Size"), System.Drawing.Size)
        Me.FDef.TabIndex = CType(resources.GetObject("FDef.TabIndex"), Integer)
        Me.FDef.Text = resources.GetString("FDef.Text")
        Me.FDef.TextAlign = CType(resources.GetObject("FDef.TextAlign"), System.Drawing.ContentAlignment)
        Me.FDef.Visible = CType(resources.GetObject("FDef.Visible"), Boolean)
        '
        'FParm
        '
        Me.FParm.AccessibleDescription = resources.GetString("FParm.AccessibleDescription")
        Me.FParm.AccessibleName = resources.GetString("FParm.AccessibleName")
        Me.FParm.Anchor = CType(resources.GetObject("FParm.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FParm.AutoSize = CType(resources.GetObject("FParm.AutoSize"), Boolean)
        Me.FParm.Dock = CType(resources.GetObject("FParm.Dock"), System.Windows.Forms.DockStyle)
        Me.FParm.Enabled = CType(resources.GetObject("FParm.Enabled"), Boolean)
        Me.FParm.Font = CType(resources.GetObject("FParm.Font"), System.Drawing.Font)
        Me.FParm.Image = CType(resources.GetObject("FParm.Image"), System.Drawing.Image)
        Me.FParm.ImageAlign = CType(resources.GetObject("FParm.ImageAlign"), System.Drawing.ContentAlignment)
        Me.FParm.ImageIndex = CType(resources.GetObject("FParm.ImageIndex"), Integer)
        Me.FParm.ImeMode = CType(resources.GetObject("FParm.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FParm.Location = CType(resources.GetObject("FParm.Location"), System.Drawing.Point)
        Me.FParm.Name = "FParm"
        Me.FParm.RightToLeft = CType(resources.GetObject("FParm.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FParm.Size = CType(resources.GetObject("FParm.Size"), System.Drawing.Size)
        Me.FParm.TabIndex = CType(resources.GetObject("FParm.TabIndex"), Integer)
        Me.FParm.Text = resources.GetString("FParm.Text")
        Me.FParm.TextAlign = CType(resources.GetObject("FParm.TextAlign"), System.Drawing.ContentAlignment)
        Me.FParm.Visible = CType(resources.GetObject("FParm.Visible"), Boolean)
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
        'FStat
        '
        Me.FStat.AccessibleDescription = resources.GetString("FStat.AccessibleDescription")
        Me.FStat.AccessibleName = resources.GetString("FStat.AccessibleName")
        Me.FStat.Anchor = CType(resources.GetObject("FStat.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.FStat.BackgroundImage = CType(resources.GetObject("FStat.BackgroundImage"), System.Drawing.Image)
        Me.FStat.Dock = CType(resources.GetObject("FStat.Dock"), System.Windows.Forms.DockStyle)
        Me.FStat.Enabled = CType(resources.GetObject("FStat.Enabled"), Boolean)
        Me.FStat.Font = CType(resources.GetObject("FStat.Font"), System.Drawing.Font)
        Me.FStat.ImeMode = CType(resources.GetObject("FStat.ImeMode"), System.Windows.Forms.ImeMode)
        Me.FStat.IntegralHeight = CType(resources.GetObject("FStat.IntegralHeight"), Boolean)
        Me.FStat.ItemHeight = CType(resources.GetObject("FStat.ItemHeight"), Integer)
        Me.FStat.Location = CType(resources.GetObject("FStat.Location"), System.Drawing.Point)
        Me.FStat.MaxDropDownItems = CType(resources.GetObject("FStat.MaxDropDownItems"), Integer)
        Me.FStat.MaxLength = CType(resources.GetObject("FStat.MaxLength"), Integer)
        Me.FStat.Name = "FStat"
        Me.FStat.RightToLeft = CType(resources.GetObject("FStat.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.FStat.Size = CType(resources.GetObject("FStat.Size"), System.Drawing.Size)
        Me.FStat.TabIndex = CType(resources.GetObject("FStat.TabIndex"), Integer)
        Me.FStat.Text = resources.GetString("FStat.Text")
        Me.FStat.Visible = CType(resources.GetObject("FStat.Visible"), Boolean)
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
        'TabCreeVar
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.FStat)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.FParm)
        Me.Controls.Add(Me.FDef)
        Me.Controls.Add(Me.FSel)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Forma)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.FStr)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.FDat)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CTyp)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Nom)
        Me.Controls.Add(Me.TextCmd)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FNum)
        Me.Controls.Add(Me.Label11)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "TabCreeVar"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.ResumeLayout(False)

    End Sub

End Class
