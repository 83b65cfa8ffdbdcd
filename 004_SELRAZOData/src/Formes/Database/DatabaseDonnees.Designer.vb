Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseDonnees
    Inherits Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DC As Selrazo.Data.Formes.Database.DatabaseDonneeControl
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem1 As Selrazo.Windows.Forms.MyToolStripMenuItem

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DC = New Selrazo.Data.Formes.Database.DatabaseDonneeControl()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MenuItem1 = New Selrazo.Windows.Forms.MyToolStripMenuItem()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.DC)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(698, 438)
        '
        'DC
        '
        Me.DC.AllowDrop = True
        Me.DC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DC.Location = New System.Drawing.Point(0, 0)
        Me.DC.Name = "DC"
        Me.DC.Size = New System.Drawing.Size(698, 438)
        Me.DC.TabIndex = 1
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New Selrazo.Windows.Forms.MyToolStripMenuItem() {Me.MenuItem1})
        Me.MenuItem1.Text = "Données"
        '
        'DatabaseDonnees
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(698, 488)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.IsHeader = True
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "DatabaseDonnees"
        Me.ShowInTaskbar = True
        Me.Text = "Donnees"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
