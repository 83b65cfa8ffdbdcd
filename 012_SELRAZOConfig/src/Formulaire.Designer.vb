Partial Class Formulaire
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Licence As System.Windows.Forms.TextBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Licence = New System.Windows.Forms.TextBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Licence
        '
        Me.Licence.Dock = System.Windows.Forms.DockStyle.Top
        Me.Licence.Location = New System.Drawing.Point(0, 0)
        Me.Licence.Multiline = True
        Me.Licence.Name = "Licence"
        Me.Licence.ReadOnly = True
        Me.Licence.Size = New System.Drawing.Size(400, 336)
        Me.Licence.TabIndex = 0
        Me.Licence.Text = "TextBox1"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(328, 344)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 93
        Me.Button4.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 344)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(224, 24)
        Me.Button1.TabIndex = 94
        Me.Button1.Text = "Copier dans le presse papier (CTRL + C)"
        '
        'Formulaire
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(400, 370)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Licence)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Formulaire"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Formulaire"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
