Option Strict Off
Option Explicit On
Namespace Formes
Partial Class Parametres
#Region "Code généré par le Concepteur Windows Form "
	Inherits Global.Selrazo.Windows.Forms.MyToolBoxStyle

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	Private components As System.ComponentModel.IContainer
	
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Parametres))
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Suppr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.AddModif = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TNew = New Selrazo.Windows.Forms.TextBox
        Me.TOld = New Selrazo.Windows.Forms.TextBox
        Me.LParam = New Selrazo.Windows.Forms.ListView
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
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
        Me.Button3.ImageString = "ValiderVert"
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
        'LParam
        '
        Me.LParam.AccessibleDescription = resources.GetString("LParam.AccessibleDescription")
        Me.LParam.AccessibleName = resources.GetString("LParam.AccessibleName")
        Me.LParam.Anchor = CType(resources.GetObject("LParam.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LParam.AutoScroll = CType(resources.GetObject("LParam.AutoScroll"), Boolean)
        Me.LParam.AutoScrollMargin = CType(resources.GetObject("LParam.AutoScrollMargin"), System.Drawing.Size)
        Me.LParam.AutoScrollMinSize = CType(resources.GetObject("LParam.AutoScrollMinSize"), System.Drawing.Size)
        Me.LParam.BackColor = System.Drawing.Color.White
        Me.LParam.BackgroundImage = CType(resources.GetObject("LParam.BackgroundImage"), System.Drawing.Image)
        Me.LParam.Dock = CType(resources.GetObject("LParam.Dock"), System.Windows.Forms.DockStyle)
        Me.LParam.Enabled = CType(resources.GetObject("LParam.Enabled"), Boolean)
        Me.LParam.Font = CType(resources.GetObject("LParam.Font"), System.Drawing.Font)
        Me.LParam.ImeMode = CType(resources.GetObject("LParam.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LParam.Location = CType(resources.GetObject("LParam.Location"), System.Drawing.Point)
        Me.LParam.Name = "LParam"
        Me.LParam.RightToLeft = CType(resources.GetObject("LParam.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LParam.Size = CType(resources.GetObject("LParam.Size"), System.Drawing.Size)
        Me.LParam.SmallImageList = Nothing
        Me.LParam.TabIndex = CType(resources.GetObject("LParam.TabIndex"), Integer)
        Me.LParam.View = System.Windows.Forms.View.Details
        Me.LParam.Visible = CType(resources.GetObject("LParam.Visible"), Boolean)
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
        Me.Button1.ImageString = "Valider"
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
        'Parametres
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
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Suppr)
        Me.PanelControls.Controls.Add(Me.AddModif)
        Me.PanelControls.Controls.Add(Me.TNew)
        Me.PanelControls.Controls.Add(Me.TOld)
        Me.PanelControls.Controls.Add(Me.LParam)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "Parametres"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
	Friend WithEvents FD As System.Windows.Forms.FontDialog
	Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
	Friend WithEvents Suppr As Selrazo.Windows.Forms.Button
	Friend WithEvents AddModif As Selrazo.Windows.Forms.Button
	Public WithEvents TNew As Selrazo.Windows.Forms.TextBox
    Public WithEvents TOld As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents LParam As Selrazo.Windows.Forms.ListView
	Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
#End Region 
End Class
End Namespace
