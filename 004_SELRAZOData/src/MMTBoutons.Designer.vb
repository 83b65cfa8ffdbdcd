Partial Public Class MMTBoutons
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Suivant As Selrazo.Windows.Forms.Button
    Friend WithEvents Precedent As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Fin As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTBoutons))
        Me.Suivant = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Precedent = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fin = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Suivant
        '
        resources.ApplyResources(Me.Suivant, "Suivant")
        Me.Suivant.Back = Nothing
        Me.Suivant.Bord = Nothing
        Me.Suivant.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Suivant.IconFile = ""
        Me.Suivant.ImageString = ""
        Me.Suivant.IsBack = False
        Me.Suivant.IsBord = False
        Me.Suivant.IsTexte = False
        Me.Suivant.Name = "Suivant"
        Me.Suivant.Texte = Nothing
        '
        'Precedent
        '
        resources.ApplyResources(Me.Precedent, "Precedent")
        Me.Precedent.Back = Nothing
        Me.Precedent.Bord = Nothing
        Me.Precedent.IconFile = ""
        Me.Precedent.ImageString = ""
        Me.Precedent.IsBack = False
        Me.Precedent.IsBord = False
        Me.Precedent.IsTexte = False
        Me.Precedent.Name = "Precedent"
        Me.Precedent.Texte = Nothing
        '
        'Fermer
        '
        resources.ApplyResources(Me.Fermer, "Fermer")
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Fin
        '
        resources.ApplyResources(Me.Fin, "Fin")
        Me.Fin.Back = Nothing
        Me.Fin.Bord = Nothing
        Me.Fin.IconFile = "Play"
        Me.Fin.ImageString = ""
        Me.Fin.IsBack = False
        Me.Fin.IsBord = False
        Me.Fin.IsTexte = False
        Me.Fin.Name = "Fin"
        Me.Fin.Texte = Nothing
        '
        'MMTBoutons
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Precedent)
        Me.Controls.Add(Me.Suivant)
        Me.Controls.Add(Me.Fermer)
        Me.Controls.Add(Me.Fin)
        Me.Name = "MMTBoutons"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
