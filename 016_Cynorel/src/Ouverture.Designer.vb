<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ouverture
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

    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents T As System.Windows.Forms.Timer
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.P = New System.Windows.Forms.PictureBox
        Me.T = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'P
        '
        Me.P.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(584, 416)
        Me.P.TabIndex = 0
        Me.P.TabStop = False
        '
        'T
        '
        Me.T.Interval = 10
        '
        'Ouverture
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 416)
        Me.Controls.Add(Me.P)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Ouverture"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ouverture"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
