Partial Class BaseDeDonnees

    'UserControl1 overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents RT As Selrazo.Editeur.DatabaseEditeurControl
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.RT = New Selrazo.Editeur.DatabaseEditeurControl
        Me.SuspendLayout()
        '
        'RT
        '
        Me.RT.AllowDrop = True
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(0, 0)
        Me.RT.Name = "RT"
        Me.RT.Size = New System.Drawing.Size(810, 493)
        Me.RT.TabIndex = 1
        '
        'BaseDeDonnees
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(810, 493)
        Me.Controls.Add(Me.RT)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "BaseDeDonnees"
        Me.Text = "Bases de données"
        Me.ResumeLayout(False)

    End Sub

End Class
