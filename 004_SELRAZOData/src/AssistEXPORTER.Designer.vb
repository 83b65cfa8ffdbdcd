<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistEXPORTER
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

    Friend WithEvents ExcelBoutons1 As Selrazo.Data.EXCELBoutons
    Friend WithEvents MMTOuvre1 As Selrazo.Data.MMTOuvre
    Friend WithEvents EXCELSauve1 As Selrazo.Data.EXCELSauve

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistEXPORTER))
        Me.EXCELSauve1 = New Selrazo.Data.EXCELSauve
        Me.MMTOuvre1 = New Selrazo.Data.MMTOuvre
        Me.ExcelBoutons1 = New Selrazo.Data.EXCELBoutons
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ExcelBoutons1)
        Me.PanelControls.Controls.Add(Me.EXCELSauve1)
        Me.PanelControls.Controls.Add(Me.MMTOuvre1)
        Me.PanelControls.Size = New System.Drawing.Size(662, 153)
        '
        'EXCELSauve1
        '
        Me.EXCELSauve1.BackColor = System.Drawing.Color.Transparent
        Me.EXCELSauve1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EXCELSauve1.Location = New System.Drawing.Point(0, 0)
        Me.EXCELSauve1.Name = "EXCELSauve1"
        Me.EXCELSauve1.Size = New System.Drawing.Size(662, 153)
        Me.EXCELSauve1.TabIndex = 43
        '
        'MMTOuvre1
        '
        Me.MMTOuvre1.BackColor = System.Drawing.Color.Transparent
        Me.MMTOuvre1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MMTOuvre1.Fichier = Nothing
        Me.MMTOuvre1.Location = New System.Drawing.Point(0, 0)
        Me.MMTOuvre1.Name = "MMTOuvre1"
        Me.MMTOuvre1.Size = New System.Drawing.Size(662, 153)
        Me.MMTOuvre1.TabIndex = 42
        '
        'ExcelBoutons1
        '
        Me.ExcelBoutons1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExcelBoutons1.Location = New System.Drawing.Point(0, 113)
        Me.ExcelBoutons1.Name = "ExcelBoutons1"
        Me.ExcelBoutons1.Size = New System.Drawing.Size(662, 40)
        Me.ExcelBoutons1.TabIndex = 41
        '
        'AssistEXPORTER
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(662, 203)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "AssistEXPORTER"
        Me.Text = "Assistant d'exportation des données"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
