<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistEXPORTER
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistEXPORTER))
        Me.ExcelBoutons1 = New EXCELBoutons
        Me.MMTOuvre1 = New MMTOuvre
        Me.EXCELSauve1 = New EXCELSauve
        Me.EXCELSauve1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExcelBoutons1
        '
        Me.ExcelBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExcelBoutons1.Location = New System.Drawing.Point(0, 422)
        Me.ExcelBoutons1.Name = "ExcelBoutons1"
        Me.ExcelBoutons1.Size = New System.Drawing.Size(658, 40)
        Me.ExcelBoutons1.TabIndex = 41
        '
        'MMTOuvre1
        '
        Me.MMTOuvre1.Fichier = Nothing
        Me.MMTOuvre1.Location = New System.Drawing.Point(24, 24)
        Me.MMTOuvre1.Name = "MMTOuvre1"
        Me.MMTOuvre1.Size = New System.Drawing.Size(504, 96)
        Me.MMTOuvre1.TabIndex = 42
        '
        'EXCELSauve1
        '
        Me.EXCELSauve1.Location = New System.Drawing.Point(77, 183)
        Me.EXCELSauve1.Name = "EXCELSauve1"
        Me.EXCELSauve1.Size = New System.Drawing.Size(504, 96)
        Me.EXCELSauve1.TabIndex = 43
        '
        'AssistEXPORTER
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 462)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.EXCELSauve1)
        Me.PanelControls.Controls.Add(Me.MMTOuvre1)
        Me.PanelControls.Controls.Add(Me.ExcelBoutons1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistEXPORTER"
        Me.Text = "Assistant d'exportation des données"
        Me.EXCELSauve1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
