Namespace Formes.Variables
Partial Class MMTChoixFlux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region " Code généré par le Concepteur Windows Form "

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MmtBoutons1 As Selrazo.Data.MMTBoutons
    Public WithEvents MmtOuvre1 As Selrazo.Data.MMTOuvre
    Friend WithEvents MmtSelectFlux1 As MMTSelectFlux
    Private components As System.ComponentModel.IContainer
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MmtBoutons1 = New Selrazo.Data.MMTBoutons()
        Me.MmtOuvre1 = New Selrazo.Data.MMTOuvre()
        Me.MmtSelectFlux1 = New MMTSelectFlux()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.MmtSelectFlux1)
        Me.PanelControls.Controls.Add(Me.MmtOuvre1)
        Me.PanelControls.Controls.Add(Me.MmtBoutons1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(655, 545)
        '
        'MmtBoutons1
        '
        Me.MmtBoutons1.BackColor = System.Drawing.Color.Transparent
        Me.MmtBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MmtBoutons1.Location = New System.Drawing.Point(0, 506)
        Me.MmtBoutons1.Name = "MmtBoutons1"
        Me.MmtBoutons1.Size = New System.Drawing.Size(655, 39)
        Me.MmtBoutons1.TabIndex = 0
        '
        'MmtOuvre1
        '
        Me.MmtOuvre1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtOuvre1.BackColor = System.Drawing.Color.Transparent
        Me.MmtOuvre1.Fichier = Nothing
        Me.MmtOuvre1.Location = New System.Drawing.Point(12, 12)
        Me.MmtOuvre1.Name = "MmtOuvre1"
        Me.MmtOuvre1.Size = New System.Drawing.Size(631, 104)
        Me.MmtOuvre1.TabIndex = 1
        '
        'MmtSelectFlux1
        '
        Me.MmtSelectFlux1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtSelectFlux1.BackColor = System.Drawing.Color.Transparent
        Me.MmtSelectFlux1.Location = New System.Drawing.Point(12, 111)
        Me.MmtSelectFlux1.Name = "MmtSelectFlux1"
        Me.MmtSelectFlux1.Size = New System.Drawing.Size(631, 389)
        Me.MmtSelectFlux1.TabIndex = 2
        '
        'MMTChoixFlux
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(655, 545)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MMTChoixFlux"
        Me.Text = "MMTChoixFlux"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
