<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseDonnees
    Inherits Selrazo.Windows.Forms.MyForme

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DC As Selrazo.Data.Formes.Database.DatabaseDonneeControl
    Friend WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuItem1 As System.Windows.Forms.ToolStripMenuItem
#Region "Code généré par le Concepteur Windows Form"

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DC = New Selrazo.Data.Formes.Database.DatabaseDonneeControl
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.SuspendLayout()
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
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripMenuItem() {Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Données"
        '
        'DatabaseDonnees
        '
        Me.Controls.Add(Me.DC)
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(698, 488)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "DatabaseDonnees"
        Me.ShowInTaskbar = True
        Me.Text = "Donnees"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
