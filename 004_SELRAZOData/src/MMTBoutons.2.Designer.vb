Partial Class MMTBoutons
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTBoutons))
    Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
    Me.Fin = New SELRAZO.Windows.Forms.Button(Me.components)
    Me.Suivant = New SELRAZO.Windows.Forms.Button(Me.components)
    Me.Precedent = New SELRAZO.Windows.Forms.Button(Me.components)
    Me.SuspendLayout()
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
    'Fin
    '
    Me.Fin.AccessibleDescription = resources.GetString("Fin.AccessibleDescription")
    Me.Fin.AccessibleName = resources.GetString("Fin.AccessibleName")
    Me.Fin.Anchor = CType(resources.GetObject("Fin.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.Fin.BackgroundImage = CType(resources.GetObject("Fin.BackgroundImage"), System.Drawing.Image)
    Me.Fin.Dock = CType(resources.GetObject("Fin.Dock"), System.Windows.Forms.DockStyle)
    Me.Fin.Enabled = CType(resources.GetObject("Fin.Enabled"), Boolean)
    Me.Fin.FlatStyle = CType(resources.GetObject("Fin.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.Fin.Font = CType(resources.GetObject("Fin.Font"), System.Drawing.Font)
    Me.Fin.Image = CType(resources.GetObject("Fin.Image"), System.Drawing.Image)
    Me.Fin.ImageAlign = CType(resources.GetObject("Fin.ImageAlign"), System.Drawing.ContentAlignment)
    Me.Fin.ImageIndex = CType(resources.GetObject("Fin.ImageIndex"), Integer)
    Me.Fin.ImeMode = CType(resources.GetObject("Fin.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Fin.Location = CType(resources.GetObject("Fin.Location"), System.Drawing.Point)
    Me.Fin.Name = "Fin"
    Me.Fin.RightToLeft = CType(resources.GetObject("Fin.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.Fin.Size = CType(resources.GetObject("Fin.Size"), System.Drawing.Size)
    Me.Fin.TabIndex = CType(resources.GetObject("Fin.TabIndex"), Integer)
    Me.Fin.Text = resources.GetString("Fin.Text")
    Me.Fin.TextAlign = CType(resources.GetObject("Fin.TextAlign"), System.Drawing.ContentAlignment)
    Me.Fin.Visible = CType(resources.GetObject("Fin.Visible"), Boolean)
    '
    'Suivant
    '
    Me.Suivant.AccessibleDescription = resources.GetString("Suivant.AccessibleDescription")
    Me.Suivant.AccessibleName = resources.GetString("Suivant.AccessibleName")
    Me.Suivant.Anchor = CType(resources.GetObject("Suivant.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.Suivant.BackgroundImage = CType(resources.GetObject("Suivant.BackgroundImage"), System.Drawing.Image)
    Me.Suivant.Dock = CType(resources.GetObject("Suivant.Dock"), System.Windows.Forms.DockStyle)
    Me.Suivant.Enabled = CType(resources.GetObject("Suivant.Enabled"), Boolean)
    Me.Suivant.FlatStyle = CType(resources.GetObject("Suivant.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.Suivant.Font = CType(resources.GetObject("Suivant.Font"), System.Drawing.Font)
    Me.Suivant.ForeColor = System.Drawing.SystemColors.ControlText
    Me.Suivant.Image = CType(resources.GetObject("Suivant.Image"), System.Drawing.Image)
    Me.Suivant.ImageAlign = CType(resources.GetObject("Suivant.ImageAlign"), System.Drawing.ContentAlignment)
    Me.Suivant.ImageIndex = CType(resources.GetObject("Suivant.ImageIndex"), Integer)
    Me.Suivant.ImeMode = CType(resources.GetObject("Suivant.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Suivant.Location = CType(resources.GetObject("Suivant.Location"), System.Drawing.Point)
    Me.Suivant.Name = "Suivant"
    Me.Suivant.RightToLeft = CType(resources.GetObject("Suivant.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.Suivant.Size = CType(resources.GetObject("Suivant.Size"), System.Drawing.Size)
    Me.Suivant.TabIndex = CType(resources.GetObject("Suivant.TabIndex"), Integer)
    Me.Suivant.Text = resources.GetString("Suivant.Text")
    Me.Suivant.TextAlign = CType(resources.GetObject("Suivant.TextAlign"), System.Drawing.ContentAlignment)
    Me.Suivant.Visible = CType(resources.GetObject("Suivant.Visible"), Boolean)
    '
    'Precedent
    '
    Me.Precedent.AccessibleDescription = resources.GetString("Precedent.AccessibleDescription")
    Me.Precedent.AccessibleName = resources.GetString("Precedent.AccessibleName")
    Me.Precedent.Anchor = CType(resources.GetObject("Precedent.Anchor"), System.Windows.Forms.AnchorStyles)
    Me.Precedent.BackgroundImage = CType(resources.GetObject("Precedent.BackgroundImage"), System.Drawing.Image)
    Me.Precedent.Dock = CType(resources.GetObject("Precedent.Dock"), System.Windows.Forms.DockStyle)
    Me.Precedent.Enabled = CType(resources.GetObject("Precedent.Enabled"), Boolean)
    Me.Precedent.FlatStyle = CType(resources.GetObject("Precedent.FlatStyle"), System.Windows.Forms.FlatStyle)
    Me.Precedent.Font = CType(resources.GetObject("Precedent.Font"), System.Drawing.Font)
    Me.Precedent.Image = CType(resources.GetObject("Precedent.Image"), System.Drawing.Image)
    Me.Precedent.ImageAlign = CType(resources.GetObject("Precedent.ImageAlign"), System.Drawing.ContentAlignment)
    Me.Precedent.ImageIndex = CType(resources.GetObject("Precedent.ImageIndex"), Integer)
    Me.Precedent.ImeMode = CType(resources.GetObject("Precedent.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Precedent.Location = CType(resources.GetObject("Precedent.Location"), System.Drawing.Point)
    Me.Precedent.Name = "Precedent"
    Me.Precedent.RightToLeft = CType(resources.GetObject("Precedent.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.Precedent.Size = CType(resources.GetObject("Precedent.Size"), System.Drawing.Size)
    Me.Precedent.TabIndex = CType(resources.GetObject("Precedent.TabIndex"), Integer)
    Me.Precedent.Text = resources.GetString("Precedent.Text")
    Me.Precedent.TextAlign = CType(resources.GetObject("Precedent.TextAlign"), System.Drawing.ContentAlignment)
    Me.Precedent.Visible = CType(resources.GetObject("Precedent.Visible"), Boolean)
    '
    'MMTBoutons
    '
    Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
    Me.AccessibleName = resources.GetString("$this.AccessibleName")
    Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
    Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
    Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
    Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
    Me.Controls.Add(Me.Precedent)
    Me.Controls.Add(Me.Suivant)
    Me.Controls.Add(Me.Fermer)
    Me.Controls.Add(Me.Fin)
    Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
    Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
    Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
    Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
    Me.Name = "MMTBoutons"
    Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
    Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
    Me.ResumeLayout(False)

  End Sub

End Class
