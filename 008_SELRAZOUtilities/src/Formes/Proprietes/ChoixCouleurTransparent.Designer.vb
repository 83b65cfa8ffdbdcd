Imports System.ComponentModel
Namespace Formes.Proprietes
Partial Class ChoixCouleurTransparent
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Remplace la méthode Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Im As System.Windows.Forms.PictureBox
    Public WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    'REQUIRED BY THE WINDOWS FORM DESIGNER
    Private components As IContainer


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixCouleurTransparent))
        Me.Im = New System.Windows.Forms.PictureBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Im
        '
        Me.Im.AccessibleDescription = resources.GetString("Im.AccessibleDescription")
        Me.Im.AccessibleName = resources.GetString("Im.AccessibleName")
        Me.Im.Anchor = CType(resources.GetObject("Im.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Im.BackColor = System.Drawing.Color.White
        Me.Im.BackgroundImage = CType(resources.GetObject("Im.BackgroundImage"), System.Drawing.Image)
        Me.Im.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Im.Dock = CType(resources.GetObject("Im.Dock"), System.Windows.Forms.DockStyle)
        Me.Im.Enabled = CType(resources.GetObject("Im.Enabled"), Boolean)
        Me.Im.Font = CType(resources.GetObject("Im.Font"), System.Drawing.Font)
        Me.Im.Image = CType(resources.GetObject("Im.Image"), System.Drawing.Image)
        Me.Im.ImeMode = CType(resources.GetObject("Im.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Im.Location = CType(resources.GetObject("Im.Location"), System.Drawing.Point)
        Me.Im.Name = "Im"
        Me.Im.RightToLeft = CType(resources.GetObject("Im.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Im.Size = CType(resources.GetObject("Im.Size"), System.Drawing.Size)
        Me.Im.SizeMode = CType(resources.GetObject("Im.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.Im.TabIndex = CType(resources.GetObject("Im.TabIndex"), Integer)
        Me.Im.TabStop = False
        Me.Im.Text = resources.GetString("Im.Text")
        Me.Im.Visible = CType(resources.GetObject("Im.Visible"), Boolean)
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
        Me.Button4.ImageString = "ValiderVert"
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
        'Fermer
        '
        Me.Fermer.AccessibleDescription = resources.GetString("Fermer.AccessibleDescription")
        Me.Fermer.AccessibleName = resources.GetString("Fermer.AccessibleName")
        Me.Fermer.Anchor = CType(resources.GetObject("Fermer.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Fermer.BackgroundImage = CType(resources.GetObject("Fermer.BackgroundImage"), System.Drawing.Image)
        Me.Fermer.Dock = CType(resources.GetObject("Fermer.Dock"), System.Windows.Forms.DockStyle)
        Me.Fermer.Enabled = CType(resources.GetObject("Fermer.Enabled"), Boolean)
        Me.Fermer.FlatStyle = CType(resources.GetObject("Fermer.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Fermer.Font = CType(resources.GetObject("Fermer.Font"), System.Drawing.Font)
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageAlign = CType(resources.GetObject("Fermer.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Fermer.ImageIndex = CType(resources.GetObject("Fermer.ImageIndex"), Integer)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.ImeMode = CType(resources.GetObject("Fermer.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Fermer.Location = CType(resources.GetObject("Fermer.Location"), System.Drawing.Point)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.RightToLeft = CType(resources.GetObject("Fermer.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Fermer.Size = CType(resources.GetObject("Fermer.Size"), System.Drawing.Size)
        Me.Fermer.TabIndex = CType(resources.GetObject("Fermer.TabIndex"), Integer)
        Me.Fermer.Text = resources.GetString("Fermer.Text")
        Me.Fermer.TextAlign = CType(resources.GetObject("Fermer.TextAlign"), System.Drawing.ContentAlignment)
        Me.Fermer.Visible = CType(resources.GetObject("Fermer.Visible"), Boolean)
        '
        'P
        '
        Me.P.AccessibleDescription = resources.GetString("P.AccessibleDescription")
        Me.P.AccessibleName = resources.GetString("P.AccessibleName")
        Me.P.Anchor = CType(resources.GetObject("P.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.P.BackColor = System.Drawing.Color.Transparent
        Me.P.BackgroundImage = CType(resources.GetObject("P.BackgroundImage"), System.Drawing.Image)
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Dock = CType(resources.GetObject("P.Dock"), System.Windows.Forms.DockStyle)
        Me.P.Enabled = CType(resources.GetObject("P.Enabled"), Boolean)
        Me.P.Font = CType(resources.GetObject("P.Font"), System.Drawing.Font)
        Me.P.Image = CType(resources.GetObject("P.Image"), System.Drawing.Image)
        Me.P.ImeMode = CType(resources.GetObject("P.ImeMode"), System.Windows.Forms.ImeMode)
        Me.P.Location = CType(resources.GetObject("P.Location"), System.Drawing.Point)
        Me.P.Name = "P"
        Me.P.RightToLeft = CType(resources.GetObject("P.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.P.Size = CType(resources.GetObject("P.Size"), System.Drawing.Size)
        Me.P.SizeMode = CType(resources.GetObject("P.SizeMode"), System.Windows.Forms.PictureBoxSizeMode)
        Me.P.TabIndex = CType(resources.GetObject("P.TabIndex"), Integer)
        Me.P.TabStop = False
        Me.P.Text = resources.GetString("P.Text")
        Me.P.Visible = CType(resources.GetObject("P.Visible"), Boolean)
        '
        'Label14
        '
        Me.Label14.AccessibleDescription = resources.GetString("Label14.AccessibleDescription")
        Me.Label14.AccessibleName = resources.GetString("Label14.AccessibleName")
        Me.Label14.Anchor = CType(resources.GetObject("Label14.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label14.AutoSize = CType(resources.GetObject("Label14.AutoSize"), Boolean)
        Me.Label14.BackColor = System.Drawing.Color.Transparent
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
        'ChoixCouleurTransparent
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
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Im)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "ChoixCouleurTransparent"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
