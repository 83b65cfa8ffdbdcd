Namespace Formes.Duplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupeVariable
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    Friend WithEvents IsFond As System.Windows.Forms.CheckBox
    Friend WithEvents IsGroupe As System.Windows.Forms.CheckBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim ressources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GroupeVariable))
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.IsFond = New System.Windows.Forms.CheckBox()
        Me.IsGroupe = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(ressources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(8, 152)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 195
        Me.Button1.Text = "Créer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(ressources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(96, 152)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 194
        Me.Fermer.Text = "Fermer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 197
        Me.Label1.Text = "Liste des variables"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Liste
        '
        Me.Liste.Location = New System.Drawing.Point(8, 24)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(176, 22)
        Me.Liste.TabIndex = 196
        '
        'IsFond
        '
        Me.IsFond.BackColor = System.Drawing.Color.Transparent
        Me.IsFond.Location = New System.Drawing.Point(8, 64)
        Me.IsFond.Name = "IsFond"
        Me.IsFond.Size = New System.Drawing.Size(176, 32)
        Me.IsFond.TabIndex = 198
        Me.IsFond.Text = "Créer des fonds de carte à partir des groupes"
        '
        'IsGroupe
        '
        Me.IsGroupe.BackColor = System.Drawing.Color.Transparent
        Me.IsGroupe.Location = New System.Drawing.Point(8, 104)
        Me.IsGroupe.Name = "IsGroupe"
        Me.IsGroupe.Size = New System.Drawing.Size(176, 32)
        Me.IsGroupe.TabIndex = 199
        Me.IsGroupe.Text = "Regrouper les zones des groupes créés"
        '
        'GroupeVariable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(192, 178)
        Me.PanelControls.Controls.Add(Me.IsGroupe)
        Me.PanelControls.Controls.Add(Me.IsFond)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "GroupeVariable"
        Me.Text = "Variable de regroupement"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
