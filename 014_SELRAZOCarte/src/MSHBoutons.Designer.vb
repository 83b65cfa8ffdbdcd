<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MSHBoutons
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Suivant As Selrazo.Windows.Forms.Button
    Friend WithEvents Precedent As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Fin As Selrazo.Windows.Forms.Button
    Friend WithEvents Genere As System.Windows.Forms.CheckBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MSHBoutons))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fin = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox
        Me.Suivant = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Precedent = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(552, 8)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 39
        Me.Fermer.Text = "Fermer"
        '
        'Fin
        '
        Me.Fin.Image = CType(resources.GetObject("Fin.Image"), System.Drawing.Image)
        Me.Fin.Location = New System.Drawing.Point(336, 8)
        Me.Fin.Name = "Fin"
        Me.Fin.Size = New System.Drawing.Size(104, 24)
        Me.Fin.TabIndex = 38
        Me.Fin.Text = "Fin"
        '
        'Genere
        '
        Me.Genere.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Genere.Location = New System.Drawing.Point(8, 8)
        Me.Genere.Name = "Genere"
        Me.Genere.Size = New System.Drawing.Size(128, 24)
        Me.Genere.TabIndex = 37
        Me.Genere.Text = "Générer la syntaxe"
        '
        'Suivant
        '
        Me.Suivant.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Suivant.Location = New System.Drawing.Point(336, 8)
        Me.Suivant.Name = "Suivant"
        Me.Suivant.Size = New System.Drawing.Size(104, 24)
        Me.Suivant.TabIndex = 40
        Me.Suivant.Text = "Suivant   >>"
        '
        'Precedent
        '
        Me.Precedent.Location = New System.Drawing.Point(216, 8)
        Me.Precedent.Name = "Precedent"
        Me.Precedent.Size = New System.Drawing.Size(104, 24)
        Me.Precedent.TabIndex = 41
        Me.Precedent.Text = "<<   Précédent"
        '
        'MSHBoutons
        '
        Me.Controls.Add(Me.Precedent)
        Me.Controls.Add(Me.Suivant)
        Me.Controls.Add(Me.Fermer)
        Me.Controls.Add(Me.Fin)
        Me.Controls.Add(Me.Genere)
        Me.Name = "MSHBoutons"
        Me.Size = New System.Drawing.Size(656, 40)
        Me.ResumeLayout(False)

    End Sub
End Class
