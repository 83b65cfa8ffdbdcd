Partial Public Class GRReg
    Inherits System.Windows.Forms.UserControl

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents P As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.P = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Black
        Me.P.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(328, 216)
        Me.P.TabIndex = 0
        Me.P.TabStop = False
        '
        'GRReg
        '
        Me.Controls.Add(Me.P)
        Me.Name = "GRReg"
        Me.Size = New System.Drawing.Size(328, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
