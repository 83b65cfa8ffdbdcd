Namespace Formes.Transformations
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChoixOuvertureMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Add3 As System.Windows.Forms.RadioButton
    Friend WithEvents Add2 As System.Windows.Forms.RadioButton
    Friend WithEvents Add1 As System.Windows.Forms.RadioButton
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ChoixOuvertureMSH))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Add3 = New System.Windows.Forms.RadioButton
        Me.Add2 = New System.Windows.Forms.RadioButton
        Me.Add1 = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(248, 144)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(144, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Appliquer"
        '
        'Add3
        '
        Me.Add3.BackColor = System.Drawing.Color.Transparent
        Me.Add3.Location = New System.Drawing.Point(16, 88)
        Me.Add3.Name = "Add3"
        Me.Add3.Size = New System.Drawing.Size(296, 32)
        Me.Add3.TabIndex = 35
        Me.Add3.Text = "Ajouter le fond de carte au fond de carte actuel"
        '
        'Add2
        '
        Me.Add2.BackColor = System.Drawing.Color.Transparent
        Me.Add2.Location = New System.Drawing.Point(16, 48)
        Me.Add2.Name = "Add2"
        Me.Add2.Size = New System.Drawing.Size(296, 32)
        Me.Add2.TabIndex = 34
        Me.Add2.Text = "Ouvrir une couche en superposition"
        '
        'Add1
        '
        Me.Add1.BackColor = System.Drawing.Color.Transparent
        Me.Add1.Checked = True
        Me.Add1.Location = New System.Drawing.Point(16, 8)
        Me.Add1.Name = "Add1"
        Me.Add1.Size = New System.Drawing.Size(296, 32)
        Me.Add1.TabIndex = 33
        Me.Add1.TabStop = True
        Me.Add1.Text = "Ouvrir une nouvelle carte"
        '
        'ChoixOuvertureMSH
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(328, 176)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Add3)
        Me.PanelControls.Controls.Add(Me.Add2)
        Me.PanelControls.Controls.Add(Me.Add1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ChoixOuvertureMSH"
        Me.Text = "Ouverture .msh"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
