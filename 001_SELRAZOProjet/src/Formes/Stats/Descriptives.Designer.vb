Namespace Formes.Stats
Partial Class Descriptives
    Inherits Windows.Forms.MyToolBoxStyle

    Public Sub New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents ListVar As Windows.Forms.ListView
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents StatDESC1 As Projet.Formes.Controls.Stats.StatDESC

    Private components As System.ComponentModel.IContainer
    '''<summary>
    ''' Méthode requise pour la prise en charge du concepteur - ne modifiez pas
    ''' le contenu de cette méthode avec l'éditeur de code.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Descriptives))
        Me.StatDESC1 = New Projet.Formes.Controls.Stats.StatDESC
        Me.ListVar = New Windows.Forms.ListView
        Me.Button3 = New Windows.Forms.Button(Me.components)
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'StatDESC1
        '
        Me.StatDESC1.AccessibleDescription = resources.GetString("StatDESC1.AccessibleDescription")
        Me.StatDESC1.AccessibleName = resources.GetString("StatDESC1.AccessibleName")
        Me.StatDESC1.Anchor = CType(resources.GetObject("StatDESC1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.StatDESC1.AutoScroll = CType(resources.GetObject("StatDESC1.AutoScroll"), Boolean)
        Me.StatDESC1.AutoScrollMargin = CType(resources.GetObject("StatDESC1.AutoScrollMargin"), System.Drawing.Size)
        Me.StatDESC1.AutoScrollMinSize = CType(resources.GetObject("StatDESC1.AutoScrollMinSize"), System.Drawing.Size)
        Me.StatDESC1.BackgroundImage = CType(resources.GetObject("StatDESC1.BackgroundImage"), System.Drawing.Image)
        Me.StatDESC1.Dock = CType(resources.GetObject("StatDESC1.Dock"), System.Windows.Forms.DockStyle)
        Me.StatDESC1.Enabled = CType(resources.GetObject("StatDESC1.Enabled"), Boolean)
        Me.StatDESC1.Font = CType(resources.GetObject("StatDESC1.Font"), System.Drawing.Font)
        Me.StatDESC1.ImeMode = CType(resources.GetObject("StatDESC1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.StatDESC1.Location = CType(resources.GetObject("StatDESC1.Location"), System.Drawing.Point)
        Me.StatDESC1.Name = "StatDESC1"
        Me.StatDESC1.RightToLeft = CType(resources.GetObject("StatDESC1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StatDESC1.Size = CType(resources.GetObject("StatDESC1.Size"), System.Drawing.Size)
        Me.StatDESC1.TabIndex = CType(resources.GetObject("StatDESC1.TabIndex"), Integer)
        Me.StatDESC1.Visible = CType(resources.GetObject("StatDESC1.Visible"), Boolean)
        '
        'ListVar
        '
        Me.ListVar.AccessibleDescription = resources.GetString("ListVar.AccessibleDescription")
        Me.ListVar.AccessibleName = resources.GetString("ListVar.AccessibleName")
        Me.ListVar.Anchor = CType(resources.GetObject("ListVar.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListVar.AutoScroll = CType(resources.GetObject("ListVar.AutoScroll"), Boolean)
        Me.ListVar.AutoScrollMargin = CType(resources.GetObject("ListVar.AutoScrollMargin"), System.Drawing.Size)
        Me.ListVar.AutoScrollMinSize = CType(resources.GetObject("ListVar.AutoScrollMinSize"), System.Drawing.Size)
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.BackgroundImage = CType(resources.GetObject("ListVar.BackgroundImage"), System.Drawing.Image)
        Me.ListVar.Dock = CType(resources.GetObject("ListVar.Dock"), System.Windows.Forms.DockStyle)
        Me.ListVar.Enabled = CType(resources.GetObject("ListVar.Enabled"), Boolean)
        Me.ListVar.Font = CType(resources.GetObject("ListVar.Font"), System.Drawing.Font)
        Me.ListVar.ImeMode = CType(resources.GetObject("ListVar.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListVar.Location = CType(resources.GetObject("ListVar.Location"), System.Drawing.Point)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.RightToLeft = CType(resources.GetObject("ListVar.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListVar.Size = CType(resources.GetObject("ListVar.Size"), System.Drawing.Size)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = CType(resources.GetObject("ListVar.TabIndex"), Integer)
        Me.ListVar.View = System.Windows.Forms.View.Details
        Me.ListVar.Visible = CType(resources.GetObject("ListVar.Visible"), Boolean)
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
        'Descriptives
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
        Me.PanelControls.Controls.Add(Me.StatDESC1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.IsHeader = False
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "Descriptives"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
