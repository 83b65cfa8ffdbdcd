Namespace Formes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MMTChoixCOMMCP
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents MmtBoutons1 As Selrazo.Data.MMTBoutons
    Public WithEvents MmtOuvre1 As Selrazo.Data.MMTOuvre
    Friend WithEvents MmtSelectCOMMCP As MMTSelectCOMMCP
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MmtBoutons1 = New Selrazo.Data.MMTBoutons
        Me.MmtOuvre1 = New Selrazo.Data.MMTOuvre
        Me.MmtSelectCOMMCP = New MMTSelectCOMMCP
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.MmtSelectCOMMCP)
        Me.PanelControls.Controls.Add(Me.MmtOuvre1)
        Me.PanelControls.Controls.Add(Me.MmtBoutons1)
        Me.PanelControls.Size = New System.Drawing.Size(672, 380)
        '
        'MmtBoutons1
        '
        Me.MmtBoutons1.BackColor = System.Drawing.Color.Transparent
        Me.MmtBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MmtBoutons1.Location = New System.Drawing.Point(0, 340)
        Me.MmtBoutons1.Name = "MmtBoutons1"
        Me.MmtBoutons1.Size = New System.Drawing.Size(672, 40)
        Me.MmtBoutons1.TabIndex = 0
        '
        'MmtOuvre1
        '
        Me.MmtOuvre1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtOuvre1.BackColor = System.Drawing.Color.Transparent
        Me.MmtOuvre1.Fichier = Nothing
        Me.MmtOuvre1.Location = New System.Drawing.Point(40, 50)
        Me.MmtOuvre1.Name = "MmtOuvre1"
        Me.MmtOuvre1.Size = New System.Drawing.Size(535, 104)
        Me.MmtOuvre1.TabIndex = 1
        '
        'MmtSelectCOMMCP
        '
        Me.MmtSelectCOMMCP.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.MmtSelectCOMMCP.BackColor = System.Drawing.Color.Transparent
        Me.MmtSelectCOMMCP.Location = New System.Drawing.Point(84, 151)
        Me.MmtSelectCOMMCP.Name = "MmtSelectCOMMCP"
        Me.MmtSelectCOMMCP.Size = New System.Drawing.Size(504, 368)
        Me.MmtSelectCOMMCP.TabIndex = 2
        Me.MmtSelectCOMMCP.Variables = Nothing
        '
        'MMTChoixCOMMCP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(672, 430)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MMTChoixCOMMCP"
        Me.Text = "Géocodage, Choix des variables commune et code postal"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
