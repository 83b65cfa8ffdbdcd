Namespace Formes.Variables
    Partial Class MySelectedIDsChange

#Region " Code généré par le Concepteur Windows Form "

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Panel3 As System.Windows.Forms.Panel
        Friend WithEvents Label1 As System.Windows.Forms.Label

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySelectedIDsChange))
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Panel3 = New System.Windows.Forms.Panel()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.PanelControls.SuspendLayout()
            Me.Panel2.SuspendLayout()
            Me.Panel3.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Panel1)
            Me.PanelControls.Controls.Add(Me.Panel3)
            Me.PanelControls.Controls.Add(Me.Panel2)
            Me.PanelControls.Location = New System.Drawing.Point(0, 0)
            Me.PanelControls.Size = New System.Drawing.Size(626, 546)
            '
            'Panel1
            '
            Me.Panel1.AutoScroll = True
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.Panel1.Location = New System.Drawing.Point(0, 29)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(626, 472)
            Me.Panel1.TabIndex = 184
            '
            'Panel2
            '
            Me.Panel2.AutoScroll = True
            Me.Panel2.Controls.Add(Me.Button2)
            Me.Panel2.Controls.Add(Me.Button1)
            Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Panel2.Location = New System.Drawing.Point(0, 501)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(626, 45)
            Me.Panel2.TabIndex = 185
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "Valider"
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(492, 6)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(96, 32)
            Me.Button2.TabIndex = 10
            Me.Button2.Text = "Fermer"
            Me.Button2.Texte = Nothing
            '
            'Button1
            '
            Me.Button1.Back = Nothing
            Me.Button1.Bord = Nothing
            Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
            Me.Button1.ImageString = "ValiderVert"
            Me.Button1.IsBack = False
            Me.Button1.IsBord = False
            Me.Button1.IsTexte = False
            Me.Button1.Location = New System.Drawing.Point(388, 6)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(96, 32)
            Me.Button1.TabIndex = 9
            Me.Button1.Text = "Appliquer"
            Me.Button1.Texte = Nothing
            '
            'Panel3
            '
            Me.Panel3.Controls.Add(Me.Label1)
            Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
            Me.Panel3.Location = New System.Drawing.Point(0, 0)
            Me.Panel3.Name = "Panel3"
            Me.Panel3.Size = New System.Drawing.Size(626, 29)
            Me.Panel3.TabIndex = 0
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(75, 9)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(458, 14)
            Me.Label1.TabIndex = 0
            Me.Label1.Text = "Cochez les cases dont vous souhaitez modifier les valeurs de toutes les lignes sé" & _
    "lectionnées"
            '
            'MySelectedIDsChange
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(626, 546)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = False
            Me.Name = "MySelectedIDsChange"
            Me.Text = "Changement des valeurs de la sélection"
            Me.PanelControls.ResumeLayout(False)
            Me.Panel2.ResumeLayout(False)
            Me.Panel3.ResumeLayout(False)
            Me.Panel3.PerformLayout()
            Me.ResumeLayout(False)

        End Sub

#End Region

    End Class

End Namespace
