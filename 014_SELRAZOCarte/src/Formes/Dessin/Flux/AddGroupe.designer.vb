Imports Selrazo.Windows.Forms
Namespace Formes.Dessin.Flux
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddGroupe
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

    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents NomGR As Selrazo.Windows.Forms.TextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Vous pouvez la modifier à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AddGroupe))
        Me.NomGR = New Selrazo.Windows.Forms.TextBox()
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'NomGR
        '
        Me.NomGR.BackColor = System.Drawing.Color.White
        Me.NomGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomGR.Lines = New String(-1) {}
        Me.NomGR.Location = New System.Drawing.Point(8, 24)
        Me.NomGR.Name = "NomGR"
        Me.NomGR.Size = New System.Drawing.Size(232, 24)
        Me.NomGR.TabIndex = 185
        '
        'Appliquer
        '
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.Location = New System.Drawing.Point(64, 56)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(88, 32)
        Me.Appliquer.TabIndex = 186
        Me.Appliquer.Text = "Appliquer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(160, 56)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 32)
        Me.Button2.TabIndex = 184
        Me.Button2.Text = "Fermer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 16)
        Me.Label1.TabIndex = 187
        Me.Label1.Text = "Nom du groupe de flux"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddGroupe
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(250, 90)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.NomGR)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "AddGroupe"
        Me.Text = "Ajouter un groupe de flux"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
