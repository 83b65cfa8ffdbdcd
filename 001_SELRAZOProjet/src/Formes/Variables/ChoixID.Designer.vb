Namespace Formes.Variables
Partial Class ChoixID
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form est remplacé par Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de composants
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddID As Selrazo.Windows.Forms.Button
    Public WithEvents TID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixID))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddID = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TID = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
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
        'AddID
        '
        Me.AddID.AccessibleDescription = resources.GetString("AddID.AccessibleDescription")
        Me.AddID.AccessibleName = resources.GetString("AddID.AccessibleName")
        Me.AddID.Anchor = CType(resources.GetObject("AddID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AddID.BackgroundImage = CType(resources.GetObject("AddID.BackgroundImage"), System.Drawing.Image)
        Me.AddID.Dock = CType(resources.GetObject("AddID.Dock"), System.Windows.Forms.DockStyle)
        Me.AddID.Enabled = CType(resources.GetObject("AddID.Enabled"), Boolean)
        Me.AddID.FlatStyle = CType(resources.GetObject("AddID.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.AddID.Font = CType(resources.GetObject("AddID.Font"), System.Drawing.Font)
        Me.AddID.Image = CType(resources.GetObject("AddID.Image"), System.Drawing.Image)
        Me.AddID.ImageAlign = CType(resources.GetObject("AddID.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AddID.ImageIndex = CType(resources.GetObject("AddID.ImageIndex"), Integer)
        Me.AddID.ImageString = "Identifiants"
        Me.AddID.ImeMode = CType(resources.GetObject("AddID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AddID.Location = CType(resources.GetObject("AddID.Location"), System.Drawing.Point)
        Me.AddID.Name = "AddID"
        Me.AddID.RightToLeft = CType(resources.GetObject("AddID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AddID.Size = CType(resources.GetObject("AddID.Size"), System.Drawing.Size)
        Me.AddID.TabIndex = CType(resources.GetObject("AddID.TabIndex"), Integer)
        Me.AddID.Text = resources.GetString("AddID.Text")
        Me.AddID.TextAlign = CType(resources.GetObject("AddID.TextAlign"), System.Drawing.ContentAlignment)
        Me.AddID.Visible = CType(resources.GetObject("AddID.Visible"), Boolean)
        '
        'TID
        '
        Me.TID.AccessibleDescription = resources.GetString("TID.AccessibleDescription")
        Me.TID.AccessibleName = resources.GetString("TID.AccessibleName")
        Me.TID.Anchor = CType(resources.GetObject("TID.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TID.AutoScroll = CType(resources.GetObject("TID.AutoScroll"), Boolean)
        Me.TID.AutoScrollMargin = CType(resources.GetObject("TID.AutoScrollMargin"), System.Drawing.Size)
        Me.TID.AutoScrollMinSize = CType(resources.GetObject("TID.AutoScrollMinSize"), System.Drawing.Size)
        Me.TID.BackColor = System.Drawing.Color.White
        Me.TID.BackgroundImage = CType(resources.GetObject("TID.BackgroundImage"), System.Drawing.Image)
        Me.TID.Dock = CType(resources.GetObject("TID.Dock"), System.Windows.Forms.DockStyle)
        Me.TID.Enabled = CType(resources.GetObject("TID.Enabled"), Boolean)
        Me.TID.Font = CType(resources.GetObject("TID.Font"), System.Drawing.Font)
        Me.TID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TID.ImeMode = CType(resources.GetObject("TID.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TID.Lines = New String(-1) {}
        Me.TID.Location = CType(resources.GetObject("TID.Location"), System.Drawing.Point)
        Me.TID.Name = "TID"
        Me.TID.RightToLeft = CType(resources.GetObject("TID.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TID.Size = CType(resources.GetObject("TID.Size"), System.Drawing.Size)
        Me.TID.TabIndex = CType(resources.GetObject("TID.TabIndex"), Integer)
        Me.TID.Visible = CType(resources.GetObject("TID.Visible"), Boolean)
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
        'ChoixID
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
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.TID)
        Me.PanelControls.Controls.Add(Me.Label2)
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
        Me.Name = "ChoixID"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
