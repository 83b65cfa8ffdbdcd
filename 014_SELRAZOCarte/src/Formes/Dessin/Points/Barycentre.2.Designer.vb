Namespace Formes.Dessin.Points
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Barycentre
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form outrepasse la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Barycentre))
        Me.Resultat = New System.Windows.Forms.Label
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.VPoids = New System.Windows.Forms.ComboBox
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.AddPt = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Resultat
        '
        Me.Resultat.BackColor = System.Drawing.Color.Transparent
        Me.Resultat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Resultat.ForeColor = System.Drawing.Color.Brown
        Me.Resultat.Location = New System.Drawing.Point(8, 64)
        Me.Resultat.Name = "Resultat"
        Me.Resultat.Size = New System.Drawing.Size(152, 72)
        Me.Resultat.TabIndex = 181
        Me.Resultat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(80, 240)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 180
        Me.Button2.Text = "Fermer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 24)
        Me.Label1.TabIndex = 179
        Me.Label1.Text = "Variable des poids pour calculer le barycentre"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VPoids
        '
        Me.VPoids.Location = New System.Drawing.Point(8, 40)
        Me.VPoids.Name = "VPoids"
        Me.VPoids.Size = New System.Drawing.Size(152, 22)
        Me.VPoids.TabIndex = 178
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 144)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(152, 40)
        Me.Button1.TabIndex = 182
        Me.Button1.Text = "Calculer le barycentre"
        '
        'AddPt
        '
        Me.AddPt.Location = New System.Drawing.Point(8, 192)
        Me.AddPt.Name = "AddPt"
        Me.AddPt.Size = New System.Drawing.Size(152, 40)
        Me.AddPt.TabIndex = 183
        Me.AddPt.Text = "Ajouter le point au groupe"
        '
        'Barycentre
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(170, 272)
        Me.PanelControls.Controls.Add(Me.AddPt)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Resultat)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.VPoids)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Barycentre"
        Me.Text = "Barycentre"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
