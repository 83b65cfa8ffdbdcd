Namespace Formes.Dessin.Rapports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetNomRapport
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

    Friend WithEvents Groupbox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NomGR As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GetNomRapport))
        Me.Groupbox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.NomGR = New Selrazo.Windows.Forms.TextBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Groupbox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Groupbox1
        '
        Me.Groupbox1.BackColor = System.Drawing.Color.Transparent
        Me.Groupbox1.Controls.Add(Me.Label3)
        Me.Groupbox1.Controls.Add(Me.NomGR)
        Me.Groupbox1.Controls.Add(Me.Button3)
        Me.Groupbox1.Location = New System.Drawing.Point(8, 8)
        Me.Groupbox1.Name = "Groupbox1"
        Me.Groupbox1.Size = New System.Drawing.Size(200, 112)
        Me.Groupbox1.TabIndex = 59
        Me.Groupbox1.TabStop = False
        Me.Groupbox1.Text = "Ajout d'un rapport"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Nom du rapport"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomGR
        '
        Me.NomGR.BackColor = System.Drawing.Color.White
        Me.NomGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomGR.Lines = New String(-1) {}
        Me.NomGR.Location = New System.Drawing.Point(16, 40)
        Me.NomGR.Multiline = True
        Me.NomGR.Name = "NomGR"
        Me.NomGR.Size = New System.Drawing.Size(168, 24)
        Me.NomGR.TabIndex = 58
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(80, 80)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 57
        Me.Button3.Text = "Appliquer"
        '
        'GetNomRapport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(218, 128)
        Me.PanelControls.Controls.Add(Me.Groupbox1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "GetNomRapport"
        Me.Text = "Nom du rapport"
        Me.Groupbox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
