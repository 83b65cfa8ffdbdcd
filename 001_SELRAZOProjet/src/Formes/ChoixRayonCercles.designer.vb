Namespace Formes
Partial Class ChoixRayonCercles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents LVPoids As System.Windows.Forms.Label
    Friend WithEvents VPoids As System.Windows.Forms.ComboBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixRayonCercles))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LVPoids = New System.Windows.Forms.Label
        Me.VPoids = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(208, 64)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 40)
        Me.Button2.TabIndex = 180
        Me.Button2.Text = "Fermer"
        '
        'Appliquer
        '
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.Location = New System.Drawing.Point(112, 64)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(88, 40)
        Me.Appliquer.TabIndex = 183
        Me.Appliquer.Text = "Appliquer"
        '
        'LVPoids
        '
        Me.LVPoids.BackColor = System.Drawing.Color.Transparent
        Me.LVPoids.Location = New System.Drawing.Point(8, 8)
        Me.LVPoids.Name = "LVPoids"
        Me.LVPoids.Size = New System.Drawing.Size(152, 16)
        Me.LVPoids.TabIndex = 191
        Me.LVPoids.Text = "Variable des rayons"
        Me.LVPoids.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VPoids
        '
        Me.VPoids.Location = New System.Drawing.Point(8, 24)
        Me.VPoids.Name = "VPoids"
        Me.VPoids.Size = New System.Drawing.Size(280, 22)
        Me.VPoids.TabIndex = 190
        '
        'ChoixRayonCercles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(298, 106)
        Me.PanelControls.Controls.Add(Me.LVPoids)
        Me.PanelControls.Controls.Add(Me.VPoids)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ChoixRayonCercles"
        Me.Text = "Choix d'une variable de rayon"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
