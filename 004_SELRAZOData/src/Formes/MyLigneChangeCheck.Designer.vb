Namespace Formes

    Partial Public Class MyLigneChangeCheck
        Inherits System.Windows.Forms.UserControl

        'UserControl overrides dispose to clean up the component list.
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

        Friend WithEvents Panel1 As System.Windows.Forms.Panel

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form.
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.Panel1 = New System.Windows.Forms.Panel
            Me.SuspendLayout()
            '
            'Panel1
            '
            Me.Panel1.AutoScroll = True
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel1.Location = New System.Drawing.Point(0, 0)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(350, 544)
            Me.Panel1.TabIndex = 184
            '
            'MyLigneChangeCheck
            '
            Me.Controls.Add(Me.Panel1)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.Name = "MyLigneChangeCheck"
            Me.Size = New System.Drawing.Size(350, 544)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
