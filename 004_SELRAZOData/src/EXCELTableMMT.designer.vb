<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EXCELTableMMT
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

    Public WithEvents Nom As Global.Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Global.Selrazo.Windows.Forms.Button
    Public WithEvents Titre As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EXCELTableMMT))
        Me.Nom = New Selrazo.Windows.Forms.TextBox()
        Me.Titre = New System.Windows.Forms.Label()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        resources.ApplyResources(Me.Nom, "Nom")
        Me.Nom.Name = "Nom"
        '
        'Titre
        '
        resources.ApplyResources(Me.Titre, "Titre")
        Me.Titre.Name = "Titre"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "Folder"
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.ImageString = "TableAttributs"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Name = "Button4"
        Me.Button4.Texte = Nothing
        '
        'EXCELTableMMT
        '
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Titre)
        Me.Controls.Add(Me.Nom)
        Me.Name = "EXCELTableMMT"
        resources.ApplyResources(Me, "$this")
        Me.ResumeLayout(False)

    End Sub

End Class
