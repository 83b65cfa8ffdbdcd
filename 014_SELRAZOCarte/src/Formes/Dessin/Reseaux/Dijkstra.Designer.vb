Namespace Formes.Dessin.Reseaux
Partial Class Dijkstra
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Variables As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NoeudA As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NoeudB As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents ListeChemin As Selrazo.Windows.Forms.ListView
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Dijkstra))
        Me.Label1 = New System.Windows.Forms.Label
        Me.Variables = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.NoeudA = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.NoeudB = New System.Windows.Forms.ComboBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListeChemin = New Selrazo.Windows.Forms.ListView
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(280, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Variable des distances"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Variables
        '
        Me.Variables.Location = New System.Drawing.Point(280, 24)
        Me.Variables.Name = "Variables"
        Me.Variables.Size = New System.Drawing.Size(121, 22)
        Me.Variables.TabIndex = 57
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 60
        Me.Label2.Text = "Sommet d'origine"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NoeudA
        '
        Me.NoeudA.Location = New System.Drawing.Point(8, 24)
        Me.NoeudA.Name = "NoeudA"
        Me.NoeudA.Size = New System.Drawing.Size(121, 22)
        Me.NoeudA.TabIndex = 59
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(144, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Sommet de destination"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NoeudB
        '
        Me.NoeudB.Location = New System.Drawing.Point(144, 24)
        Me.NoeudB.Name = "NoeudB"
        Me.NoeudB.Size = New System.Drawing.Size(121, 22)
        Me.NoeudB.TabIndex = 61
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(288, 344)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(112, 72)
        Me.Button2.TabIndex = 66
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(248, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(152, 24)
        Me.Button1.TabIndex = 67
        Me.Button1.Text = "Rechercher un chemin"
        '
        'ListeChemin
        '
        Me.ListeChemin.BackColor = System.Drawing.Color.White
        Me.ListeChemin.Location = New System.Drawing.Point(8, 88)
        Me.ListeChemin.Name = "ListeChemin"
        Me.ListeChemin.Size = New System.Drawing.Size(392, 248)
        Me.ListeChemin.SmallImageList = Nothing
        Me.ListeChemin.TabIndex = 171
        Me.ListeChemin.View = System.Windows.Forms.View.Details
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(16, 56)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 172
        Me.Button3.Text = "Réinitialiser la liste"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(120, 56)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 24)
        Me.Button4.TabIndex = 173
        Me.Button4.Text = "Exporter la liste"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Etiquettes"
        Me.Button6.Location = New System.Drawing.Point(8, 344)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(208, 32)
        Me.Button6.TabIndex = 211
        Me.Button6.Text = "Etiquettes des noeuds d'origine"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Etiquettes"
        Me.Button5.Location = New System.Drawing.Point(8, 384)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(208, 32)
        Me.Button5.TabIndex = 210
        Me.Button5.Text = "Etiquettes des noeuds de destination"
        '
        'Dijkstra
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 426)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.ListeChemin)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.NoeudB)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.NoeudA)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Variables)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Dijkstra"
        Me.Text = "Chemin le plus court"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
