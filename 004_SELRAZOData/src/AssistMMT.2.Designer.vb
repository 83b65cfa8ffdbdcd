Partial Class AssistMMT
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistMMT))
        Me.TableMMT1 = New SELRAZO.Data.EXCELTableMMT()
        Me.ExcelBoutons1 = New SELRAZO.Data.EXCELBoutons()
        Me.MMTOuvre1 = New SELRAZO.Data.MMTOuvre()
        Me.MMTRenomme1 = New SELRAZO.Data.MMTRenomme()
        Me.MMTLabels1 = New SELRAZO.Data.Formes.MyVariablesLabelCtrl()
        Me.MMTFormats1 = New SELRAZO.Data.Formes.MyVariablesFormatCtrl()
        Me.MMTLongueurs1 = New SELRAZO.Data.Formes.MyVariablesLongCtrl()
        Me.SuspendLayout()
        '
        'TableMMT1
        '
        Me.TableMMT1.Location = New System.Drawing.Point(336, 24)
        Me.TableMMT1.Name = "TableMMT1"
        Me.TableMMT1.Size = New System.Drawing.Size(304, 96)
        Me.TableMMT1.TabIndex = 40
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
        Me.MMTOuvre1.Size = New System.Drawing.Size(496, 96)
        Me.MMTOuvre1.TabIndex = 42
        '
        'MMTRenomme1
        '
        Me.MMTRenomme1.Location = New System.Drawing.Point(48, -8)
        Me.MMTRenomme1.Name = "MMTRenomme1"
        Me.MMTRenomme1.Size = New System.Drawing.Size(504, 384)
        Me.MMTRenomme1.TabIndex = 43
        '
        'MMTLabels1
        '
        Me.MMTLabels1.Location = New System.Drawing.Point(136, 104)
        Me.MMTLabels1.Name = "MMTLabels1"
        Me.MMTLabels1.Size = New System.Drawing.Size(512, 336)
        Me.MMTLabels1.TabIndex = 44
        '
        'MMTFormats1
        '
        Me.MMTFormats1.Location = New System.Drawing.Point(-32, 152)
        Me.MMTFormats1.Name = "MMTFormats1"
        Me.MMTFormats1.Size = New System.Drawing.Size(360, 224)
        Me.MMTFormats1.TabIndex = 45
        '
        'MMTLongueurs1
        '
        Me.MMTLongueurs1.Location = New System.Drawing.Point(264, 144)
        Me.MMTLongueurs1.Name = "MMTLongueurs1"
        Me.MMTLongueurs1.Size = New System.Drawing.Size(360, 232)
        Me.MMTLongueurs1.TabIndex = 45
        '
        'AssistMMT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 462)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.MMTLongueurs1)
        Me.PanelControls.Controls.Add(Me.MMTFormats1)
        Me.PanelControls.Controls.Add(Me.MMTLabels1)
        Me.PanelControls.Controls.Add(Me.MMTRenomme1)
        Me.PanelControls.Controls.Add(Me.MMTOuvre1)
        Me.PanelControls.Controls.Add(Me.ExcelBoutons1)
        Me.PanelControls.Controls.Add(Me.TableMMT1)
        Me.Font = New System.Drawing.Font("Arial", CType(8, Single))
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistMMT"
        Me.Text = "Assistant de changement des noms de variables"
        Me.ResumeLayout(False)

    End Sub

End Class
