<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELBoutons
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELBoutons))
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fin = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Genere = New System.Windows.Forms.CheckBox()
        Me.Suivant = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Precedent = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Syntaxe = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Fermer
        '
        resources.ApplyResources(Me.Fermer, "Fermer")
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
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
        Me.Fin.ImageString = "Excel"
        Me.Fin.IsBack = False
        Me.Fin.IsBord = False
        Me.Fin.IsTexte = False
        Me.Fin.Name = "Fin"
        Me.Fin.Texte = Nothing
        '
        'Genere
        '
        resources.ApplyResources(Me.Genere, "Genere")
        Me.Genere.Name = "Genere"
        '
        'Suivant
        '
        resources.ApplyResources(Me.Suivant, "Suivant")
        Me.Suivant.Back = Nothing
        Me.Suivant.Bord = Nothing
        Me.Suivant.ForeColor = System.Drawing.SystemColors.ControlText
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
        Me.Precedent.IsBack = False
        Me.Precedent.IsBord = False
        Me.Precedent.IsTexte = False
        Me.Precedent.Name = "Precedent"
        Me.Precedent.Texte = Nothing
        '
        'Syntaxe
        '
        resources.ApplyResources(Me.Syntaxe, "Syntaxe")
        Me.Syntaxe.Back = Nothing
        Me.Syntaxe.Bord = Nothing
        Me.Syntaxe.ImageString = "Mat"
        Me.Syntaxe.IsBack = False
        Me.Syntaxe.IsBord = False
        Me.Syntaxe.IsTexte = False
        Me.Syntaxe.Name = "Syntaxe"
        Me.Syntaxe.Texte = Nothing
        '
        'EXCELBoutons
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Syntaxe)
        Me.Controls.Add(Me.Precedent)
        Me.Controls.Add(Me.Suivant)
        Me.Controls.Add(Me.Fermer)
        Me.Controls.Add(Me.Fin)
        Me.Controls.Add(Me.Genere)
        Me.Name = "EXCELBoutons"
        Me.ResumeLayout(False)

    End Sub

End Class
