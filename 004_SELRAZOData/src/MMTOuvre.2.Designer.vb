<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTOuvre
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

    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label


    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTOuvre))
        Me.Base = New SELRAZO.Windows.Forms.TextBox()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Base
        '
        Me.Base.AccessibleDescription = resources.GetString("Base.AccessibleDescription")
        Me.Base.AccessibleName = resources.GetString("Base.AccessibleName")
        Me.Base.Anchor = CType(resources.GetObject("Base.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Base.AutoScroll = CType(resources.GetObject("Base.AutoScroll"), Boolean)
        Me.Base.AutoScrollMargin = CType(resources.GetObject("Base.AutoScrollMargin"), System.Drawing.Size)
        Me.Base.AutoScrollMinSize = CType(resources.GetObject("Base.AutoScrollMinSize"), System.Drawing.Size)
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.BackgroundImage = CType(resources.GetObject("Base.BackgroundImage"), System.Drawing.Image)
        Me.Base.Dock = CType(resources.GetObject("Base.Dock"), System.Windows.Forms.DockStyle)
        Me.Base.Enabled = CType(resources.GetObject("Base.Enabled"), Boolean)
        Me.Base.Font = CType(resources.GetObject("Base.Font"), System.Drawing.Font)
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.ImeMode = CType(resources.GetObject("Base.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = CType(resources.GetObject("Base.Location"), System.Drawing.Point)
        Me.Base.Name = "Base"
        Me.Base.RightToLeft = CType(resources.GetObject("Base.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Base.Size = CType(resources.GetObject("Base.Size"), System.Drawing.Size)
        Me.Base.TabIndex = CType(resources.GetObject("Base.TabIndex"), Integer)
        Me.Base.Visible = CType(resources.GetObject("Base.Visible"), Boolean)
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
        'MMTOuvre
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Base)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Label6)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "MMTOuvre"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.ResumeLayout(False)

    End Sub

End Class
