Namespace Formes
Partial Class MyVariableLabelCtrl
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

    Friend WithEvents VLabel As System.Windows.Forms.TextBox
    Friend WithEvents VNom As System.Windows.Forms.Label
    Friend WithEvents Splitter As System.Windows.Forms.Panel

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.VNom = New System.Windows.Forms.Label
        Me.VLabel = New System.Windows.Forms.TextBox
        Me.Splitter = New System.Windows.Forms.Panel
        Me.Splitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'VNom
        '
        Me.VNom.Dock = System.Windows.Forms.DockStyle.Left
        Me.VNom.Location = New System.Drawing.Point(0, 0)
        Me.VNom.Name = "VNom"
        Me.VNom.Size = New System.Drawing.Size(150, 24)
        Me.VNom.TabIndex = 193
        Me.VNom.Text = "Label1"
        Me.VNom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VLabel
        '
        Me.VLabel.BackColor = System.Drawing.Color.White
        Me.VLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VLabel.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VLabel.Location = New System.Drawing.Point(152, 0)
        Me.VLabel.Name = "VLabel"
        Me.VLabel.Size = New System.Drawing.Size(298, 20)
        Me.VLabel.TabIndex = 194
        Me.VLabel.Text = ""
        '
        'Splitter
        '
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter.Location = New System.Drawing.Point(204, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(2, 24)
        Me.Splitter.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Splitter.TabIndex = 1
        '
        'MyVariableLabelCtrl
        '
        Me.Controls.Add(Me.VLabel)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.VNom)
        Me.Name = "MyVariableLabelCtrl"
        Me.Size = New System.Drawing.Size(450, 24)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
