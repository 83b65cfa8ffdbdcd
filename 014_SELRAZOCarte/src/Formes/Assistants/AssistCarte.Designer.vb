Namespace Formes.Assistants
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistCARTE
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents MSHOuvre1 As MSHOuvre
    Friend WithEvents MSHAccuei11 As MSHAccueil
    Friend WithEvents MSHChoixIDVar1 As MSHChoixIDVar
    Friend WithEvents MSHBoutons1 As MSHBoutons

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistCARTE))
        Me.MSHOuvre1 = New MSHOuvre
        Me.MSHAccuei11 = New MSHAccueil
        Me.MSHBoutons1 = New MSHBoutons
        Me.MSHChoixIDVar1 = New MSHChoixIDVar
        Me.SuspendLayout()
        '
        'MSHOuvre1
        '
        Me.MSHOuvre1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MSHOuvre1.Location = New System.Drawing.Point(20, 20)
        Me.MSHOuvre1.Name = "MSHOuvre1"
        Me.MSHOuvre1.Size = New System.Drawing.Size(508, 92)
        Me.MSHOuvre1.TabIndex = 37
        '
        'MSHAccuei11
        '
        Me.MSHAccuei11.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MSHAccuei11.Location = New System.Drawing.Point(304, 8)
        Me.MSHAccuei11.Name = "MSHAccuei11"
        Me.MSHAccuei11.Size = New System.Drawing.Size(336, 176)
        Me.MSHAccuei11.TabIndex = 39
        '
        'MSHBoutons1
        '
        Me.MSHBoutons1.BackColor = System.Drawing.Color.White
        Me.MSHBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MSHBoutons1.Location = New System.Drawing.Point(0, 422)
        Me.MSHBoutons1.Name = "MSHBoutons1"
        Me.MSHBoutons1.Size = New System.Drawing.Size(658, 40)
        Me.MSHBoutons1.TabIndex = 41
        '
        'MSHChoixIDVar1
        '
        Me.MSHChoixIDVar1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.MSHChoixIDVar1.Location = New System.Drawing.Point(20, 20)
        Me.MSHChoixIDVar1.Name = "MSHChoixIDVar1"
        Me.MSHChoixIDVar1.Size = New System.Drawing.Size(420, 340)
        Me.MSHChoixIDVar1.TabIndex = 38
        '
        'AssistCARTE
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 462)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.MSHBoutons1)
        Me.PanelControls.Controls.Add(Me.MSHOuvre1)
        Me.PanelControls.Controls.Add(Me.MSHAccuei11)
        Me.PanelControls.Controls.Add(Me.MSHChoixIDVar1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistCARTE"
        Me.ShowInTaskbar = True
        Me.Text = "Assistant de création de carte"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
