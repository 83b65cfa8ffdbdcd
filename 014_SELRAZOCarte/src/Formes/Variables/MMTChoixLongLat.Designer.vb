Namespace Formes.Variables
Partial Class MMTChoixLongLat
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents MmtBoutons1 As Selrazo.Data.MMTBoutons
    Public WithEvents MmtOuvre1 As Selrazo.Data.MMTOuvre
    Friend WithEvents MmtSelectLL As MMTSelectLongLat

#Region " Windows Form Designer generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MmtBoutons1 = New Selrazo.Data.MMTBoutons
        Me.MmtOuvre1 = New Selrazo.Data.MMTOuvre
        Me.MmtSelectLL = New MMTSelectLongLat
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
        'MmtSelectLL
        '
        Me.MmtSelectLL.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtSelectLL.Location = New System.Drawing.Point(8, 0)
        Me.MmtSelectLL.Name = "MmtSelectValeur1"
        Me.MmtSelectLL.Size = New System.Drawing.Size(504, 368)
        Me.MmtSelectLL.TabIndex = 2
        '
        'MMTChoixLongLat
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 430)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.MmtSelectLL)
        Me.PanelControls.Controls.Add(Me.MmtOuvre1)
        Me.PanelControls.Controls.Add(Me.MmtBoutons1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MMTChoixLongLat"
        Me.Text = "Choix des variables Longitude / Latitude"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
