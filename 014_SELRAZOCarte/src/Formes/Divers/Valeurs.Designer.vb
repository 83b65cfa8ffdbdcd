Namespace Formes.Divers
Partial Class Valeurs
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CL As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Valeur As Selrazo.Windows.Forms.TextBoxNumber

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Valeurs))
        Me.Valeur = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label2 = New System.Windows.Forms.Label
        Me.CL = New System.Windows.Forms.ComboBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Valeur
        '
        Me.Valeur.BackColor = System.Drawing.Color.White
        Me.Valeur.Location = New System.Drawing.Point(80, 48)
        Me.Valeur.Name = "Valeur"
        Me.Valeur.Size = New System.Drawing.Size(80, 16)
        Me.Valeur.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "Valeur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CL
        '
        Me.CL.Location = New System.Drawing.Point(8, 8)
        Me.CL.Name = "CL"
        Me.CL.Size = New System.Drawing.Size(128, 22)
        Me.CL.TabIndex = 19
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(184, 80)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 18
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(64, 80)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(112, 24)
        Me.Button3.TabIndex = 17
        Me.Button3.Text = "Appliquer"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(160, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Modifier"
        '
        'Valeurs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(258, 112)
        Me.PanelControls.Controls.Add(Me.Valeur)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.CL)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Valeurs"
        Me.Text = "Valeurs"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
