<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Liste_FoncParm
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents RT As System.Windows.Forms.RichTextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RT = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'RT
        '
        Me.RT.BackColor = System.Drawing.SystemColors.Window
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(0, 0)
        Me.RT.Name = "RT"
        Me.RT.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RT.Size = New System.Drawing.Size(304, 16)
        Me.RT.TabIndex = 0
        Me.RT.Text = ""
        '
        'Liste_FoncParm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(304, 16)
        Me.Controls.Add(Me.RT)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Liste_FoncParm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Liste_FoncParm"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
End Class
