Namespace Formes.Tools

    Partial Class Donnees
        Inherits ToolWindowFactory

        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents Panel1 As System.Windows.Forms.Panel
        Friend WithEvents Panel2 As System.Windows.Forms.Panel
        Friend WithEvents Button1 As Windows.Forms.Button
        Friend WithEvents DC As Selrazo.Data.DonneeControl

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Donnees))
            Me.DC = New Selrazo.Data.DonneeControl()
            Me.Panel1 = New System.Windows.Forms.Panel()
            Me.Panel2 = New System.Windows.Forms.Panel()
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Panel1.SuspendLayout()
            Me.Panel2.SuspendLayout()
            Me.SuspendLayout()
            '
            'DC
            '
            Me.DC.AllowDrop = True
            Me.DC.Dock = System.Windows.Forms.DockStyle.Fill
            Me.DC.Location = New System.Drawing.Point(0, 0)
            Me.DC.Name = "DC"
            Me.DC.Size = New System.Drawing.Size(757, 406)
            Me.DC.TabIndex = 1
            '
            'Panel1
            '
            Me.Panel1.Controls.Add(Me.Panel2)
            Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Panel1.Location = New System.Drawing.Point(0, 374)
            Me.Panel1.Name = "Panel1"
            Me.Panel1.Size = New System.Drawing.Size(757, 32)
            Me.Panel1.TabIndex = 2
            '
            'Panel2
            '
            Me.Panel2.Controls.Add(Me.Button1)
            Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
            Me.Panel2.Location = New System.Drawing.Point(550, 0)
            Me.Panel2.Name = "Panel2"
            Me.Panel2.Size = New System.Drawing.Size(207, 32)
            Me.Panel2.TabIndex = 11
            '
            'Button1
            '
            Me.Button1.Back = Nothing
            Me.Button1.Bord = Nothing
            Me.Button1.IconFile = "Save"
            Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
            Me.Button1.ImageString = "Disquette"
            Me.Button1.IsBack = False
            Me.Button1.IsBord = False
            Me.Button1.IsTexte = False
            Me.Button1.Location = New System.Drawing.Point(108, 5)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(96, 24)
            Me.Button1.TabIndex = 11
            Me.Button1.Text = "Enregistrer"
            Me.Button1.Texte = Nothing
            '
            'Donnees
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(757, 406)
            Me.Controls.Add(Me.Panel1)
            Me.Controls.Add(Me.DC)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
            Me.Name = "Donnees"
            Me.ShowInTaskbar = False
            Me.Text = "Donnees des zones sélectionnées"
            Me.Panel1.ResumeLayout(False)
            Me.Panel2.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
