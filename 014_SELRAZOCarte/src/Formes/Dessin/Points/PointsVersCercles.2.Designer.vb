Namespace Formes.Dessin.Points
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PointsVersCercles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur de formulaires Windows

    'REMARQUE : la procédure suivante est requise par le Concepteur de formulaires Windows
    'Elle peut être modifiée à l'aide du Concepteur de formulaires Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PointsVersCercles))
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Appliquer = New SELRAZO.Windows.Forms.Button(Me.components)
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
        'PointsVersCercles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(298, 106)
        Me.PanelControls.Controls.Add(Me.LVPoids)
        Me.PanelControls.Controls.Add(Me.VPoids)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "PointsVersCercles"
        Me.Text = "Export d'une couche de points vers des cercles"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
