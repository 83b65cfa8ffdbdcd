Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LabelCouche
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(LabelCouche))
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 24)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(336, 88)
        Me.Libelle.TabIndex = 278
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(272, 120)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 32)
        Me.Button4.TabIndex = 277
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(176, 120)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 276
        Me.Button3.Text = "Appliquer"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(144, 24)
        Me.Label2.TabIndex = 279
        Me.Label2.Text = "Libellé de la couche"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LabelCouche
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(352, 157)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "LabelCouche"
        Me.Text = "LabelCouche"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
