<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistEXCEL
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form  remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistEXCEL))
        Me.ExcelOuvre1 = New SELRAZO.Data.EXCELOuvre()
        Me.ExcelFeuille1 = New SELRAZO.Data.EXCELFeuille()
        Me.ExcelRenomme1 = New SELRAZO.Data.EXCELRenomme()
        Me.ExcelTableMMT1 = New SELRAZO.Data.EXCELTableMMT()
        Me.ExcelBoutons1 = New SELRAZO.Data.EXCELBoutons()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ExcelBoutons1)
        Me.PanelControls.Controls.Add(Me.ExcelTableMMT1)
        Me.PanelControls.Controls.Add(Me.ExcelRenomme1)
        Me.PanelControls.Controls.Add(Me.ExcelFeuille1)
        Me.PanelControls.Controls.Add(Me.ExcelOuvre1)
        Me.PanelControls.Size = New System.Drawing.Size(658, 464)
        '
        'ExcelOuvre1
        '
        Me.ExcelOuvre1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ExcelOuvre1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelOuvre1.Fichier = ""
        Me.ExcelOuvre1.Location = New System.Drawing.Point(164, 112)
        Me.ExcelOuvre1.Name = "ExcelOuvre1"
        Me.ExcelOuvre1.Size = New System.Drawing.Size(508, 100)
        Me.ExcelOuvre1.TabIndex = 37
        '
        'ExcelFeuille1
        '
        Me.ExcelFeuille1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelFeuille1.Location = New System.Drawing.Point(64, 16)
        Me.ExcelFeuille1.Name = "ExcelFeuille1"
        Me.ExcelFeuille1.Size = New System.Drawing.Size(416, 408)
        Me.ExcelFeuille1.TabIndex = 38
        '
        'ExcelRenomme1
        '
        Me.ExcelRenomme1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelRenomme1.Location = New System.Drawing.Point(48, 24)
        Me.ExcelRenomme1.Name = "ExcelRenomme1"
        Me.ExcelRenomme1.Size = New System.Drawing.Size(512, 392)
        Me.ExcelRenomme1.TabIndex = 39
        '
        'ExcelTableMMT1
        '
        Me.ExcelTableMMT1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelTableMMT1.ExtensionFichier = "selrazo"
        Me.ExcelTableMMT1.Location = New System.Drawing.Point(32, 32)
        Me.ExcelTableMMT1.Name = "ExcelTableMMT1"
        Me.ExcelTableMMT1.Size = New System.Drawing.Size(528, 73)
        Me.ExcelTableMMT1.TabIndex = 40
        '
        'ExcelBoutons1
        '
        Me.ExcelBoutons1.BackColor = System.Drawing.Color.Transparent
        Me.ExcelBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExcelBoutons1.Location = New System.Drawing.Point(0, 424)
        Me.ExcelBoutons1.Name = "ExcelBoutons1"
        Me.ExcelBoutons1.Size = New System.Drawing.Size(658, 40)
        Me.ExcelBoutons1.TabIndex = 41
        '
        'AssistEXCEL
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 514)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = True
        Me.Name = "AssistEXCEL"
        Me.Text = "Assistant d'importation Excel"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents ExcelOuvre1 As SELRAZO.Data.EXCELOuvre
    Public WithEvents ExcelFeuille1 As SELRAZO.Data.EXCELFeuille
    Friend WithEvents ExcelRenomme1 As SELRAZO.Data.EXCELRenomme
    Public WithEvents ExcelTableMMT1 As SELRAZO.Data.EXCELTableMMT
    Friend WithEvents ExcelBoutons1 As SELRAZO.Data.EXCELBoutons
End Class
