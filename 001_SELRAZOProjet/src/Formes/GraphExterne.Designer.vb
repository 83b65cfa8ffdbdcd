Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphExterne
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GraphExterne))
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TOut = New Selrazo.Data.EXCELTableMMT()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button3
        '
        Me.Button3.AccessibleDescription = resources.GetString("Button3.AccessibleDescription")
        Me.Button3.AccessibleName = resources.GetString("Button3.AccessibleName")
        Me.Button3.Anchor = CType(resources.GetObject("Button3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackgroundImage = CType(resources.GetObject("Button3.BackgroundImage"), System.Drawing.Image)
        Me.Button3.Dock = CType(resources.GetObject("Button3.Dock"), System.Windows.Forms.DockStyle)
        Me.Button3.Enabled = CBool(resources.GetObject("Button3.Enabled"))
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
        Me.Button3.Visible = CBool(resources.GetObject("Button3.Visible"))
        '
        'Button1
        '
        Me.Button1.AccessibleDescription = resources.GetString("Button1.AccessibleDescription")
        Me.Button1.AccessibleName = resources.GetString("Button1.AccessibleName")
        Me.Button1.Anchor = CType(resources.GetObject("Button1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button1.BackgroundImage = CType(resources.GetObject("Button1.BackgroundImage"), System.Drawing.Image)
        Me.Button1.Dock = CType(resources.GetObject("Button1.Dock"), System.Windows.Forms.DockStyle)
        Me.Button1.Enabled = CBool(resources.GetObject("Button1.Enabled"))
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
        Me.Button1.Visible = CBool(resources.GetObject("Button1.Visible"))
        '
        'TOut
        '
        Me.TOut.AccessibleDescription = resources.GetString("TOut.AccessibleDescription")
        Me.TOut.AccessibleName = resources.GetString("TOut.AccessibleName")
        Me.TOut.Anchor = CType(resources.GetObject("TOut.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TOut.AutoScroll = CBool(resources.GetObject("TOut.AutoScroll"))
        Me.TOut.AutoScrollMargin = CType(resources.GetObject("TOut.AutoScrollMargin"), System.Drawing.Size)
        Me.TOut.AutoScrollMinSize = CType(resources.GetObject("TOut.AutoScrollMinSize"), System.Drawing.Size)
        Me.TOut.BackColor = System.Drawing.Color.White
        Me.TOut.BackgroundImage = CType(resources.GetObject("TOut.BackgroundImage"), System.Drawing.Image)
        Me.TOut.Dock = CType(resources.GetObject("TOut.Dock"), System.Windows.Forms.DockStyle)
        Me.TOut.Enabled = CBool(resources.GetObject("TOut.Enabled"))
        Me.TOut.Font = CType(resources.GetObject("TOut.Font"), System.Drawing.Font)
        Me.TOut.ImeMode = CType(resources.GetObject("TOut.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TOut.Location = CType(resources.GetObject("TOut.Location"), System.Drawing.Point)
        Me.TOut.Name = "TOut"
        Me.TOut.RightToLeft = CType(resources.GetObject("TOut.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TOut.Size = CType(resources.GetObject("TOut.Size"), System.Drawing.Size)
        Me.TOut.TabIndex = CType(resources.GetObject("TOut.TabIndex"), Integer)
        Me.TOut.Visible = CBool(resources.GetObject("TOut.Visible"))
        '
        'Y
        '
        Me.Y.AccessibleDescription = resources.GetString("Y.AccessibleDescription")
        Me.Y.AccessibleName = resources.GetString("Y.AccessibleName")
        Me.Y.Anchor = CType(resources.GetObject("Y.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Y.Dock = CType(resources.GetObject("Y.Dock"), System.Windows.Forms.DockStyle)
        Me.Y.Enabled = CBool(resources.GetObject("Y.Enabled"))
        Me.Y.Font = CType(resources.GetObject("Y.Font"), System.Drawing.Font)
        Me.Y.ImeMode = CType(resources.GetObject("Y.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Y.Location = CType(resources.GetObject("Y.Location"), System.Drawing.Point)
        Me.Y.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.Y.Name = "Y"
        Me.Y.RightToLeft = CType(resources.GetObject("Y.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Y.Size = CType(resources.GetObject("Y.Size"), System.Drawing.Size)
        Me.Y.TabIndex = CType(resources.GetObject("Y.TabIndex"), Integer)
        Me.Y.TextAlign = CType(resources.GetObject("Y.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.Y.ThousandsSeparator = CBool(resources.GetObject("Y.ThousandsSeparator"))
        Me.Y.UpDownAlign = CType(resources.GetObject("Y.UpDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.Y.Value = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Y.Visible = CBool(resources.GetObject("Y.Visible"))
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CBool(resources.GetObject("Label1.AutoSize"))
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CBool(resources.GetObject("Label1.Enabled"))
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
        Me.Label1.Visible = CBool(resources.GetObject("Label1.Visible"))
        '
        'X
        '
        Me.X.AccessibleDescription = resources.GetString("X.AccessibleDescription")
        Me.X.AccessibleName = resources.GetString("X.AccessibleName")
        Me.X.Anchor = CType(resources.GetObject("X.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.X.Dock = CType(resources.GetObject("X.Dock"), System.Windows.Forms.DockStyle)
        Me.X.Enabled = CBool(resources.GetObject("X.Enabled"))
        Me.X.Font = CType(resources.GetObject("X.Font"), System.Drawing.Font)
        Me.X.ImeMode = CType(resources.GetObject("X.ImeMode"), System.Windows.Forms.ImeMode)
        Me.X.Location = CType(resources.GetObject("X.Location"), System.Drawing.Point)
        Me.X.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.X.Name = "X"
        Me.X.RightToLeft = CType(resources.GetObject("X.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.X.Size = CType(resources.GetObject("X.Size"), System.Drawing.Size)
        Me.X.TabIndex = CType(resources.GetObject("X.TabIndex"), Integer)
        Me.X.TextAlign = CType(resources.GetObject("X.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.X.ThousandsSeparator = CBool(resources.GetObject("X.ThousandsSeparator"))
        Me.X.UpDownAlign = CType(resources.GetObject("X.UpDownAlign"), System.Windows.Forms.LeftRightAlignment)
        Me.X.Value = New Decimal(New Integer() {300, 0, 0, 0})
        Me.X.Visible = CBool(resources.GetObject("X.Visible"))
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = resources.GetString("Label7.AccessibleDescription")
        Me.Label7.AccessibleName = resources.GetString("Label7.AccessibleName")
        Me.Label7.Anchor = CType(resources.GetObject("Label7.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = CBool(resources.GetObject("Label7.AutoSize"))
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Dock = CType(resources.GetObject("Label7.Dock"), System.Windows.Forms.DockStyle)
        Me.Label7.Enabled = CBool(resources.GetObject("Label7.Enabled"))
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
        Me.Label7.Visible = CBool(resources.GetObject("Label7.Visible"))
        '
        'GraphExterne
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CBool(resources.GetObject("$this.AutoScroll"))
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.TOut)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Enabled = CBool(resources.GetObject("$this.Enabled"))
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsHeader = False
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "GraphExterne"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Public WithEvents TOut As Selrazo.Data.EXCELTableMMT
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
End Namespace
