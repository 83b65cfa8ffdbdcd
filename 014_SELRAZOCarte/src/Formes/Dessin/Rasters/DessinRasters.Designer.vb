Namespace Formes.Dessin.Rasters
Partial Class DessinRasters
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LGroupes As System.Windows.Forms.ComboBox
    Friend WithEvents LRasters As System.Windows.Forms.ListBox
    Friend WithEvents Ajouter As Selrazo.Windows.Forms.Button
    Friend WithEvents Supprimer As Selrazo.Windows.Forms.Button
    Friend WithEvents ProprietesGroupe As Selrazo.Windows.Forms.Button
    Friend WithEvents ProprietesRaster As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LGroupes = New System.Windows.Forms.ComboBox
        Me.LRasters = New System.Windows.Forms.ListBox
        Me.Ajouter = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Supprimer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ProprietesGroupe = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ProprietesRaster = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.Text = "Groupes de rasters"
        '
        'LGroupes
        '
        Me.LGroupes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LGroupes.Location = New System.Drawing.Point(8, 26)
        Me.LGroupes.Name = "LGroupes"
        Me.LGroupes.Size = New System.Drawing.Size(240, 21)
        Me.LGroupes.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.Text = "Rasters du groupe"
        '
        'LRasters
        '
        Me.LRasters.Location = New System.Drawing.Point(8, 74)
        Me.LRasters.Name = "LRasters"
        Me.LRasters.Size = New System.Drawing.Size(240, 134)
        Me.LRasters.TabIndex = 1
        '
        'Ajouter
        '
        Me.Ajouter.Location = New System.Drawing.Point(256, 24)
        Me.Ajouter.Name = "Ajouter"
        Me.Ajouter.Size = New System.Drawing.Size(120, 24)
        Me.Ajouter.TabIndex = 2
        Me.Ajouter.Text = "Ajouter un dossier"
        '
        'Supprimer
        '
        Me.Supprimer.Location = New System.Drawing.Point(256, 52)
        Me.Supprimer.Name = "Supprimer"
        Me.Supprimer.Size = New System.Drawing.Size(120, 24)
        Me.Supprimer.TabIndex = 3
        Me.Supprimer.Text = "Supprimer le groupe"
        '
        'ProprietesGroupe
        '
        Me.ProprietesGroupe.Location = New System.Drawing.Point(256, 80)
        Me.ProprietesGroupe.Name = "ProprietesGroupe"
        Me.ProprietesGroupe.Size = New System.Drawing.Size(120, 24)
        Me.ProprietesGroupe.TabIndex = 4
        Me.ProprietesGroupe.Text = "Propriétés du groupe"
        '
        'ProprietesRaster
        '
        Me.ProprietesRaster.Location = New System.Drawing.Point(256, 108)
        Me.ProprietesRaster.Name = "ProprietesRaster"
        Me.ProprietesRaster.Size = New System.Drawing.Size(120, 24)
        Me.ProprietesRaster.TabIndex = 5
        Me.ProprietesRaster.Text = "Propriétés du raster"
        '
        'Fermer
        '
        Me.Fermer.Location = New System.Drawing.Point(256, 184)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(120, 24)
        Me.Fermer.TabIndex = 6
        Me.Fermer.Text = "Fermer"
        '
        'DessinRasters
        '
        Me.ClientSize = New System.Drawing.Size(384, 216)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.LGroupes)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.LRasters)
        Me.PanelControls.Controls.Add(Me.Ajouter)
        Me.PanelControls.Controls.Add(Me.Supprimer)
        Me.PanelControls.Controls.Add(Me.ProprietesGroupe)
        Me.PanelControls.Controls.Add(Me.ProprietesRaster)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "DessinRasters"
        Me.Text = "Rasters"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
