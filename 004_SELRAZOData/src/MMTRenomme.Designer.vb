Partial Class MMTRenomme
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTRenomme))
        Me.Label2 = New System.Windows.Forms.Label
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.IL1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabRequise = New System.Windows.Forms.Label
        Me.LOld = New Selrazo.Windows.Forms.ListView
        Me.TOld = New Selrazo.Windows.Forms.TextBox
        Me.TNew = New Selrazo.Windows.Forms.TextBox
        Me.AddModif = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Suppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label
        Me.SuspendLayout()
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
        Me.ListVar.SmallImageList = Me.IL1
        Me.ListVar.TabIndex = CType(resources.GetObject("ListVar.TabIndex"), Integer)
        Me.ListVar.View = System.Windows.Forms.View.Details
        Me.ListVar.Visible = CType(resources.GetObject("ListVar.Visible"), Boolean)
        '
        'IL1
        '
        Me.IL1.ImageSize = CType(resources.GetObject("IL1.ImageSize"), System.Drawing.Size)
        Me.IL1.ImageStream = CType(resources.GetObject("IL1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL1.TransparentColor = System.Drawing.Color.Transparent
        '
        'LabRequise
        '
        Me.LabRequise.AccessibleDescription = resources.GetString("LabRequise.AccessibleDescription")
        Me.LabRequise.AccessibleName = resources.GetString("LabRequise.AccessibleName")
        Me.LabRequise.Anchor = CType(resources.GetObject("LabRequise.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LabRequise.AutoSize = CType(resources.GetObject("LabRequise.AutoSize"), Boolean)
        Me.LabRequise.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabRequise.Dock = CType(resources.GetObject("LabRequise.Dock"), System.Windows.Forms.DockStyle)
        Me.LabRequise.Enabled = CType(resources.GetObject("LabRequise.Enabled"), Boolean)
        Me.LabRequise.Font = CType(resources.GetObject("LabRequise.Font"), System.Drawing.Font)
        Me.LabRequise.Image = CType(resources.GetObject("LabRequise.Image"), System.Drawing.Image)
        Me.LabRequise.ImageAlign = CType(resources.GetObject("LabRequise.ImageAlign"), System.Drawing.ContentAlignment)
        Me.LabRequise.ImageIndex = CType(resources.GetObject("LabRequise.ImageIndex"), Integer)
        Me.LabRequise.ImeMode = CType(resources.GetObject("LabRequise.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LabRequise.Location = CType(resources.GetObject("LabRequise.Location"), System.Drawing.Point)
        Me.LabRequise.Name = "LabRequise"
        Me.LabRequise.RightToLeft = CType(resources.GetObject("LabRequise.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LabRequise.Size = CType(resources.GetObject("LabRequise.Size"), System.Drawing.Size)
        Me.LabRequise.TabIndex = CType(resources.GetObject("LabRequise.TabIndex"), Integer)
        Me.LabRequise.Text = resources.GetString("LabRequise.Text")
        Me.LabRequise.TextAlign = CType(resources.GetObject("LabRequise.TextAlign"), System.Drawing.ContentAlignment)
        Me.LabRequise.Visible = CType(resources.GetObject("LabRequise.Visible"), Boolean)
        '
        'LOld
        '
        Me.LOld.AccessibleDescription = resources.GetString("LOld.AccessibleDescription")
        Me.LOld.AccessibleName = resources.GetString("LOld.AccessibleName")
        Me.LOld.Anchor = CType(resources.GetObject("LOld.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LOld.AutoScroll = CType(resources.GetObject("LOld.AutoScroll"), Boolean)
        Me.LOld.AutoScrollMargin = CType(resources.GetObject("LOld.AutoScrollMargin"), System.Drawing.Size)
        Me.LOld.AutoScrollMinSize = CType(resources.GetObject("LOld.AutoScrollMinSize"), System.Drawing.Size)
        Me.LOld.BackColor = System.Drawing.Color.White
        Me.LOld.BackgroundImage = CType(resources.GetObject("LOld.BackgroundImage"), System.Drawing.Image)
        Me.LOld.Dock = CType(resources.GetObject("LOld.Dock"), System.Windows.Forms.DockStyle)
        Me.LOld.Enabled = CType(resources.GetObject("LOld.Enabled"), Boolean)
        Me.LOld.Font = CType(resources.GetObject("LOld.Font"), System.Drawing.Font)
        Me.LOld.ImeMode = CType(resources.GetObject("LOld.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LOld.Location = CType(resources.GetObject("LOld.Location"), System.Drawing.Point)
        Me.LOld.Name = "LOld"
        Me.LOld.RightToLeft = CType(resources.GetObject("LOld.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LOld.Size = CType(resources.GetObject("LOld.Size"), System.Drawing.Size)
        Me.LOld.SmallImageList = Me.IL1
        Me.LOld.TabIndex = CType(resources.GetObject("LOld.TabIndex"), Integer)
        Me.LOld.View = System.Windows.Forms.View.Details
        Me.LOld.Visible = CType(resources.GetObject("LOld.Visible"), Boolean)
        '
        'TOld
        '
        Me.TOld.AccessibleDescription = resources.GetString("TOld.AccessibleDescription")
        Me.TOld.AccessibleName = resources.GetString("TOld.AccessibleName")
        Me.TOld.Anchor = CType(resources.GetObject("TOld.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TOld.AutoScroll = CType(resources.GetObject("TOld.AutoScroll"), Boolean)
        Me.TOld.AutoScrollMargin = CType(resources.GetObject("TOld.AutoScrollMargin"), System.Drawing.Size)
        Me.TOld.AutoScrollMinSize = CType(resources.GetObject("TOld.AutoScrollMinSize"), System.Drawing.Size)
        Me.TOld.BackColor = System.Drawing.Color.White
        Me.TOld.BackgroundImage = CType(resources.GetObject("TOld.BackgroundImage"), System.Drawing.Image)
        Me.TOld.Dock = CType(resources.GetObject("TOld.Dock"), System.Windows.Forms.DockStyle)
        Me.TOld.Enabled = CType(resources.GetObject("TOld.Enabled"), Boolean)
        Me.TOld.Font = CType(resources.GetObject("TOld.Font"), System.Drawing.Font)
        Me.TOld.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TOld.ImeMode = CType(resources.GetObject("TOld.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TOld.Lines = New String(-1) {}
        Me.TOld.Location = CType(resources.GetObject("TOld.Location"), System.Drawing.Point)
        Me.TOld.Name = "TOld"
        Me.TOld.RightToLeft = CType(resources.GetObject("TOld.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TOld.Size = CType(resources.GetObject("TOld.Size"), System.Drawing.Size)
        Me.TOld.TabIndex = CType(resources.GetObject("TOld.TabIndex"), Integer)
        Me.TOld.Visible = CType(resources.GetObject("TOld.Visible"), Boolean)
        '
        'TNew
        '
        Me.TNew.AccessibleDescription = resources.GetString("TNew.AccessibleDescription")
        Me.TNew.AccessibleName = resources.GetString("TNew.AccessibleName")
        Me.TNew.Anchor = CType(resources.GetObject("TNew.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TNew.AutoScroll = CType(resources.GetObject("TNew.AutoScroll"), Boolean)
        Me.TNew.AutoScrollMargin = CType(resources.GetObject("TNew.AutoScrollMargin"), System.Drawing.Size)
        Me.TNew.AutoScrollMinSize = CType(resources.GetObject("TNew.AutoScrollMinSize"), System.Drawing.Size)
        Me.TNew.BackColor = System.Drawing.Color.White
        Me.TNew.BackgroundImage = CType(resources.GetObject("TNew.BackgroundImage"), System.Drawing.Image)
        Me.TNew.Dock = CType(resources.GetObject("TNew.Dock"), System.Windows.Forms.DockStyle)
        Me.TNew.Enabled = CType(resources.GetObject("TNew.Enabled"), Boolean)
        Me.TNew.Font = CType(resources.GetObject("TNew.Font"), System.Drawing.Font)
        Me.TNew.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TNew.ImeMode = CType(resources.GetObject("TNew.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TNew.Lines = New String(-1) {}
        Me.TNew.Location = CType(resources.GetObject("TNew.Location"), System.Drawing.Point)
        Me.TNew.Name = "TNew"
        Me.TNew.RightToLeft = CType(resources.GetObject("TNew.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TNew.Size = CType(resources.GetObject("TNew.Size"), System.Drawing.Size)
        Me.TNew.TabIndex = CType(resources.GetObject("TNew.TabIndex"), Integer)
        Me.TNew.Visible = CType(resources.GetObject("TNew.Visible"), Boolean)
        '
        'AddModif
        '
        Me.AddModif.AccessibleDescription = resources.GetString("AddModif.AccessibleDescription")
        Me.AddModif.AccessibleName = resources.GetString("AddModif.AccessibleName")
        Me.AddModif.Anchor = CType(resources.GetObject("AddModif.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AddModif.BackgroundImage = CType(resources.GetObject("AddModif.BackgroundImage"), System.Drawing.Image)
        Me.AddModif.Dock = CType(resources.GetObject("AddModif.Dock"), System.Windows.Forms.DockStyle)
        Me.AddModif.Enabled = CType(resources.GetObject("AddModif.Enabled"), Boolean)
        Me.AddModif.FlatStyle = CType(resources.GetObject("AddModif.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.AddModif.Font = CType(resources.GetObject("AddModif.Font"), System.Drawing.Font)
        Me.AddModif.Image = CType(resources.GetObject("AddModif.Image"), System.Drawing.Image)
        Me.AddModif.ImageAlign = CType(resources.GetObject("AddModif.ImageAlign"), System.Drawing.ContentAlignment)
        Me.AddModif.ImageIndex = CType(resources.GetObject("AddModif.ImageIndex"), Integer)
        Me.AddModif.ImageString = "ValiderVert"
        Me.AddModif.ImeMode = CType(resources.GetObject("AddModif.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AddModif.Location = CType(resources.GetObject("AddModif.Location"), System.Drawing.Point)
        Me.AddModif.Name = "AddModif"
        Me.AddModif.RightToLeft = CType(resources.GetObject("AddModif.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.AddModif.Size = CType(resources.GetObject("AddModif.Size"), System.Drawing.Size)
        Me.AddModif.TabIndex = CType(resources.GetObject("AddModif.TabIndex"), Integer)
        Me.AddModif.Text = resources.GetString("AddModif.Text")
        Me.AddModif.TextAlign = CType(resources.GetObject("AddModif.TextAlign"), System.Drawing.ContentAlignment)
        Me.AddModif.Visible = CType(resources.GetObject("AddModif.Visible"), Boolean)
        '
        'Suppr
        '
        Me.Suppr.AccessibleDescription = resources.GetString("Suppr.AccessibleDescription")
        Me.Suppr.AccessibleName = resources.GetString("Suppr.AccessibleName")
        Me.Suppr.Anchor = CType(resources.GetObject("Suppr.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Suppr.BackgroundImage = CType(resources.GetObject("Suppr.BackgroundImage"), System.Drawing.Image)
        Me.Suppr.Dock = CType(resources.GetObject("Suppr.Dock"), System.Windows.Forms.DockStyle)
        Me.Suppr.Enabled = CType(resources.GetObject("Suppr.Enabled"), Boolean)
        Me.Suppr.FlatStyle = CType(resources.GetObject("Suppr.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Suppr.Font = CType(resources.GetObject("Suppr.Font"), System.Drawing.Font)
        Me.Suppr.Image = CType(resources.GetObject("Suppr.Image"), System.Drawing.Image)
        Me.Suppr.ImageAlign = CType(resources.GetObject("Suppr.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Suppr.ImageIndex = CType(resources.GetObject("Suppr.ImageIndex"), Integer)
        Me.Suppr.ImageString = "Supprimer"
        Me.Suppr.ImeMode = CType(resources.GetObject("Suppr.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Suppr.Location = CType(resources.GetObject("Suppr.Location"), System.Drawing.Point)
        Me.Suppr.Name = "Suppr"
        Me.Suppr.RightToLeft = CType(resources.GetObject("Suppr.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Suppr.Size = CType(resources.GetObject("Suppr.Size"), System.Drawing.Size)
        Me.Suppr.TabIndex = CType(resources.GetObject("Suppr.TabIndex"), Integer)
        Me.Suppr.Text = resources.GetString("Suppr.Text")
        Me.Suppr.TextAlign = CType(resources.GetObject("Suppr.TextAlign"), System.Drawing.ContentAlignment)
        Me.Suppr.Visible = CType(resources.GetObject("Suppr.Visible"), Boolean)
        '
        'Info
        '
        Me.Info.AccessibleDescription = resources.GetString("Info.AccessibleDescription")
        Me.Info.AccessibleName = resources.GetString("Info.AccessibleName")
        Me.Info.Anchor = CType(resources.GetObject("Info.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Info.AutoSize = CType(resources.GetObject("Info.AutoSize"), Boolean)
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = CType(resources.GetObject("Info.Dock"), System.Windows.Forms.DockStyle)
        Me.Info.Enabled = CType(resources.GetObject("Info.Enabled"), Boolean)
        Me.Info.Font = CType(resources.GetObject("Info.Font"), System.Drawing.Font)
        Me.Info.Image = CType(resources.GetObject("Info.Image"), System.Drawing.Image)
        Me.Info.ImageAlign = CType(resources.GetObject("Info.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Info.ImageIndex = CType(resources.GetObject("Info.ImageIndex"), Integer)
        Me.Info.ImeMode = CType(resources.GetObject("Info.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Info.Location = CType(resources.GetObject("Info.Location"), System.Drawing.Point)
        Me.Info.Name = "Info"
        Me.Info.RightToLeft = CType(resources.GetObject("Info.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Info.Size = CType(resources.GetObject("Info.Size"), System.Drawing.Size)
        Me.Info.TabIndex = CType(resources.GetObject("Info.TabIndex"), Integer)
        Me.Info.Text = resources.GetString("Info.Text")
        Me.Info.TextAlign = CType(resources.GetObject("Info.TextAlign"), System.Drawing.ContentAlignment)
        Me.Info.Visible = CType(resources.GetObject("Info.Visible"), Boolean)
        '
        'MMTRenomme
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.Controls.Add(Me.Info)
        Me.Controls.Add(Me.Suppr)
        Me.Controls.Add(Me.AddModif)
        Me.Controls.Add(Me.TNew)
        Me.Controls.Add(Me.TOld)
        Me.Controls.Add(Me.LOld)
        Me.Controls.Add(Me.LabRequise)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ListVar)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.Name = "MMTRenomme"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Size = CType(resources.GetObject("$this.Size"), System.Drawing.Size)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents IL1 As System.Windows.Forms.ImageList
    Friend WithEvents LabRequise As System.Windows.Forms.Label
    Friend WithEvents LOld As Selrazo.Windows.Forms.ListView
    Public WithEvents TOld As Selrazo.Windows.Forms.TextBox
    Public WithEvents TNew As Selrazo.Windows.Forms.TextBox
    Friend WithEvents AddModif As Selrazo.Windows.Forms.Button
    Friend WithEvents Suppr As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label

End Class
