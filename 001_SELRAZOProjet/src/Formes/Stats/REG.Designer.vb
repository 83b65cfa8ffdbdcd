Namespace Formes.Stats
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class REG
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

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

    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents StatREG1 As Selrazo.Projet.Formes.Controls.Stats.StatREG

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(REG))
        Me.StatREG1 = New Selrazo.Projet.Formes.Controls.Stats.StatREG
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'StatREG1
        '
        Me.StatREG1.BackColor = System.Drawing.Color.Transparent
        Me.StatREG1.Location = New System.Drawing.Point(232, 0)
        Me.StatREG1.Name = "StatREG1"
        Me.StatREG1.Size = New System.Drawing.Size(320, 448)
        Me.StatREG1.TabIndex = 0
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(120, 416)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 195
        Me.Button3.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(8, 416)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 194
        Me.Button1.Text = "Appliquer"
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 8)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 400)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 193
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'REG
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(554, 450)
        Me.PanelControls.Controls.Add(Me.StatREG1)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "REG"
        Me.Text = "Assistant de régression linéaire"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
