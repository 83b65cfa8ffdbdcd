Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Carte.Base
Imports Selrazo.Geocodage
Imports Selrazo.Config


Namespace Formes.Variables
Partial Class MMTChoixValeur
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MmtBoutons1 As Selrazo.Data.MMTBoutons
    Public WithEvents MmtOuvre1 As Selrazo.Data.MMTOuvre
    Friend WithEvents MmtSelectValeur1 As MMTSelectValeur

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MmtBoutons1 = New Selrazo.Data.MMTBoutons
        Me.MmtOuvre1 = New Selrazo.Data.MMTOuvre
        Me.MmtSelectValeur1 = New MMTSelectValeur
        Me.SuspendLayout()
        '
        'MmtBoutons1
        '
        Me.MmtBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MmtBoutons1.Location = New System.Drawing.Point(0, 390)
        Me.MmtBoutons1.Name = "MmtBoutons1"
        Me.MmtBoutons1.Size = New System.Drawing.Size(672, 40)
        Me.MmtBoutons1.TabIndex = 0
        '
        'MmtOuvre1
        '
        Me.MmtOuvre1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtOuvre1.Fichier = Nothing
        Me.MmtOuvre1.Location = New System.Drawing.Point(40, 0)
        Me.MmtOuvre1.Name = "MmtOuvre1"
        Me.MmtOuvre1.Size = New System.Drawing.Size(504, 104)
        Me.MmtOuvre1.TabIndex = 1
        '
        'MmtSelectValeur1
        '
        Me.MmtSelectValeur1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtSelectValeur1.Location = New System.Drawing.Point(8, 0)
        Me.MmtSelectValeur1.Name = "MmtSelectValeur1"
        Me.MmtSelectValeur1.Size = New System.Drawing.Size(504, 368)
        Me.MmtSelectValeur1.TabIndex = 2
        '
        'MMTChoixValeur
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 430)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.MmtSelectValeur1)
        Me.PanelControls.Controls.Add(Me.MmtOuvre1)
        Me.PanelControls.Controls.Add(Me.MmtBoutons1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MMTChoixValeur"
        Me.Text = "MMTChoixValeur"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
