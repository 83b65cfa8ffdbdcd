Namespace Formes.Dessin.Images
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListePoints
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents ListPts As Selrazo.Windows.Forms.ListView
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ListePoints))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListPts = New Selrazo.Windows.Forms.ListView()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SuspendLayout
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"),System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(376, 288)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 173
        Me.Fermer.Text = "Fermer"
        '
        'ListPts
        '
        Me.ListPts.BackColor = System.Drawing.Color.White
        Me.ListPts.Location = New System.Drawing.Point(8, 8)
        Me.ListPts.Name = "ListPts"
        Me.ListPts.Size = New System.Drawing.Size(464, 272)
        Me.ListPts.SmallImageList = Nothing
        Me.ListPts.TabIndex = 172
        Me.ListPts.View = System.Windows.Forms.View.Details
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"),System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(272, 288)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Appliquer"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 288)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 24)
        Me.Label7.TabIndex = 273
        Me.Label7.Text = "Vous pouvez supprimer des points en les sélectionnant, puis en appuyant sur DELET"& _ 
    "E"
        '
        'ListePoints
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(482, 320)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListPts)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ListePoints"
        Me.Text = "Liste des points"
        Me.ResumeLayout(false)

End Sub
End Class
End Namespace
