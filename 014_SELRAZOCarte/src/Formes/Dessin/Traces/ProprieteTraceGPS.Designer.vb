Namespace Formes.Dessin.Traces
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProprieteTraceGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Libelle = New System.Windows.Forms.TextBox
        Me.Trait = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsSchema = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Schema = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.VarSchema = New System.Windows.Forms.ComboBox
        Me.IsFond = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.TileType = New System.Windows.Forms.ComboBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Trait)
        Me.PanelControls.Controls.Add(Me.IsSchema)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Schema)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.VarSchema)
        Me.PanelControls.Controls.Add(Me.IsFond)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.TileType)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(426, 232)
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.Text = "Libellé de la trace"
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Location = New System.Drawing.Point(8, 24)
        Me.Libelle.Size = New System.Drawing.Size(200, 20)
        Me.Trait.Name = "Trait"
        Me.Trait.Location = New System.Drawing.Point(8, 52)
        Me.Trait.Size = New System.Drawing.Size(200, 28)
        Me.Trait.Text = "Trait de la trace"
        Me.IsSchema.Name = "IsSchema"
        Me.IsSchema.Location = New System.Drawing.Point(8, 88)
        Me.IsSchema.Size = New System.Drawing.Size(200, 20)
        Me.IsSchema.Text = "Couleurs suivant une variable"
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 112)
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.Text = "Schéma de couleurs"
        Me.Schema.Name = "Schema"
        Me.Schema.Location = New System.Drawing.Point(8, 128)
        Me.Schema.Size = New System.Drawing.Size(200, 21)
        Me.Schema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(8, 156)
        Me.Label3.Size = New System.Drawing.Size(200, 16)
        Me.Label3.Text = "Variable"
        Me.VarSchema.Name = "VarSchema"
        Me.VarSchema.Location = New System.Drawing.Point(8, 172)
        Me.VarSchema.Size = New System.Drawing.Size(200, 21)
        Me.VarSchema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IsFond.Name = "IsFond"
        Me.IsFond.Location = New System.Drawing.Point(224, 8)
        Me.IsFond.Size = New System.Drawing.Size(192, 20)
        Me.IsFond.Text = "Fond de carte internet"
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(224, 32)
        Me.Label4.Size = New System.Drawing.Size(192, 16)
        Me.Label4.Text = "Type de fond"
        Me.TileType.Name = "TileType"
        Me.TileType.Location = New System.Drawing.Point(224, 48)
        Me.TileType.Size = New System.Drawing.Size(192, 21)
        Me.TileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Button1.Name = "Button1"
        Me.Button1.Location = New System.Drawing.Point(208, 212)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Text = "Appliquer"
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Location = New System.Drawing.Point(320, 212)
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Text = "Fermer"
        Me.ClientSize = New System.Drawing.Size(426, 248)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "ProprieteTraceGPS"
        Me.Text = "Propriétés de la trace"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Libelle As System.Windows.Forms.TextBox
    Friend WithEvents Trait As Selrazo.Windows.Forms.Button
    Friend WithEvents IsSchema As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Schema As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VarSchema As System.Windows.Forms.ComboBox
    Friend WithEvents IsFond As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TileType As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
