Imports Selrazo.Parseur.Formes

Namespace Formes.Variables
Partial Class ChangeIDIAttributable
    Inherits Windows.Forms.MyToolBoxStyle

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChangeIDIAttributable))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.MyListe = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(490, 270)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(384, 288)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.DockPadding.All = 1
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = True
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Size = New System.Drawing.Size(472, 264)
        Me.MyListe.TabIndex = 179
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "TableAttributs"
        Me.Button3.Location = New System.Drawing.Point(8, 288)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 24)
        Me.Button3.TabIndex = 180
        Me.Button3.Text = "Valeurs distinctes de la variable"
        '
        'ChangeIDIAttributable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 320)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Identifiants"
        Me.IsHeader = True
        Me.Name = "ChangeIDIAttributable"
        Me.Text = "Définition de l'identifiant"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
