Namespace Formes

    Partial Class MyProjet

        Private components As System.ComponentModel.IContainer

        Friend WithEvents MyOrganControl1 As Selrazo.Projet.Formes.Controls.MyOrganControl

        ' Remplace la méthode Dispose pour nettoyer la liste des composants.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        ' Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyProjet))
            Me.MyOrganControl1 = New Selrazo.Projet.Formes.Controls.MyOrganControl(Champs.Maman)
            '
            'MyOrganControl1
            '
            Me.MyOrganControl1.Location = New System.Drawing.Point(0, 0)
            Me.MyOrganControl1.Name = "MyOrganControl1"
            Me.MyOrganControl1.Size = New System.Drawing.Size(680, 557)
            Me.MyOrganControl1.TabIndex = 0
            Me.MyOrganControl1.AllowDrop = True
            '
            'MyProjet
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.AutoScroll = True
            Me.BackColor = System.Drawing.Color.White
            Me.ClientSize = New System.Drawing.Size(704, 557)
            Me.Controls.Add(Me.MyOrganControl1)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.Name = "MyProjet"
            Me.ShowInTaskbar = False
            Me.Text = "Projet"

        End Sub

    End Class
End Namespace
