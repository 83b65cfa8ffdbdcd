Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Donnees
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents DC As DonneeControl
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DC = New DonneeControl
        Me.SuspendLayout()
        '
        'DC
        '
        Me.DC.AllowDrop = True
        Me.DC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DC.Location = New System.Drawing.Point(0, 0)
        Me.DC.Name = "DC"
        Me.DC.Size = New System.Drawing.Size(626, 200)
        Me.DC.TabIndex = 1
        '
        'Donnees
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(626, 200)
        Me.PanelControls.Controls.Add(Me.DC)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "Donnees"
        Me.Text = "Donnees des zones sélectionnées"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
