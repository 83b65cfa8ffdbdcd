Partial Class AssistMMT
	Inherits Selrazo.Windows.Forms.MyToolBoxStyle

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

	Friend WithEvents MMTRenomme1 As MMTRenomme
	Public WithEvents TableMMT1 As EXCELTableMMT
	Friend WithEvents ExcelBoutons1 As EXCELBoutons
	Friend WithEvents MMTOuvre1 As MMTOuvre
	Friend WithEvents MMTLabels1 As Selrazo.Data.Formes.MyVariablesLabelCtrl
	Friend WithEvents MMTFormats1 As Selrazo.Data.Formes.MyVariablesFormatCtrl
	Friend WithEvents MMTLongueurs1 As Selrazo.Data.Formes.MyVariablesLongCtrl
	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistMMT))
		Me.TableMMT1 = New Selrazo.Data.EXCELTableMMT
		Me.ExcelBoutons1 = New Selrazo.Data.EXCELBoutons
		Me.MMTOuvre1 = New Selrazo.Data.MMTOuvre
		Me.MMTRenomme1 = New Selrazo.Data.MMTRenomme
		Me.MMTLabels1 = New Selrazo.Data.Formes.MyVariablesLabelCtrl
		Me.MMTFormats1 = New Selrazo.Data.Formes.MyVariablesFormatCtrl
		Me.MMTLongueurs1 = New Selrazo.Data.Formes.MyVariablesLongCtrl
		Me.PanelControls.SuspendLayout()
		Me.SuspendLayout()
		'
		'PanelControls
		'
		Me.PanelControls.Controls.Add(Me.MMTLongueurs1)
		Me.PanelControls.Controls.Add(Me.MMTFormats1)
		Me.PanelControls.Controls.Add(Me.MMTLabels1)
		Me.PanelControls.Controls.Add(Me.MMTRenomme1)
		Me.PanelControls.Controls.Add(Me.MMTOuvre1)
		Me.PanelControls.Controls.Add(Me.ExcelBoutons1)
		Me.PanelControls.Controls.Add(Me.TableMMT1)
		Me.PanelControls.Location = New System.Drawing.Point(0, 0)
		Me.PanelControls.Size = New System.Drawing.Size(658, 462)
		'
		'TableMMT1
		'
		Me.TableMMT1.BackColor = System.Drawing.Color.Transparent
		Me.TableMMT1.ExtensionFichier = "selrazo"
		Me.TableMMT1.Location = New System.Drawing.Point(336, 24)
		Me.TableMMT1.Name = "TableMMT1"
		Me.TableMMT1.Size = New System.Drawing.Size(304, 96)
		Me.TableMMT1.TabIndex = 40
		'
		'ExcelBoutons1
		'
		Me.ExcelBoutons1.BackColor = System.Drawing.Color.Transparent
		Me.ExcelBoutons1.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.ExcelBoutons1.Location = New System.Drawing.Point(0, 420)
		Me.ExcelBoutons1.Name = "ExcelBoutons1"
		Me.ExcelBoutons1.Size = New System.Drawing.Size(658, 42)
		Me.ExcelBoutons1.TabIndex = 41
		'
		'MMTOuvre1
		'
		Me.MMTOuvre1.BackColor = System.Drawing.Color.Transparent
		Me.MMTOuvre1.Fichier = Nothing
		Me.MMTOuvre1.Location = New System.Drawing.Point(24, 24)
		Me.MMTOuvre1.Name = "MMTOuvre1"
		Me.MMTOuvre1.Size = New System.Drawing.Size(496, 96)
		Me.MMTOuvre1.TabIndex = 42
		'
		'MMTRenomme1
		'
		Me.MMTRenomme1.BackColor = System.Drawing.Color.Transparent
		Me.MMTRenomme1.Location = New System.Drawing.Point(48, -8)
		Me.MMTRenomme1.Name = "MMTRenomme1"
		Me.MMTRenomme1.Size = New System.Drawing.Size(504, 384)
		Me.MMTRenomme1.TabIndex = 43
		'
		'MMTLabels1
		'
		Me.MMTLabels1.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.MMTLabels1.ForeColor = System.Drawing.Color.Black
		Me.MMTLabels1.Location = New System.Drawing.Point(134, 58)
		Me.MMTLabels1.Name = "MMTLabels1"
		Me.MMTLabels1.Size = New System.Drawing.Size(512, 336)
		Me.MMTLabels1.TabIndex = 44
		'
		'MMTFormats1
		'
		Me.MMTFormats1.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.MMTFormats1.ForeColor = System.Drawing.Color.Black
		Me.MMTFormats1.Location = New System.Drawing.Point(-36, 144)
		Me.MMTFormats1.Name = "MMTFormats1"
		Me.MMTFormats1.Size = New System.Drawing.Size(360, 224)
		Me.MMTFormats1.TabIndex = 45
		'
		'MMTLongueurs1
		'
		Me.MMTLongueurs1.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.MMTLongueurs1.ForeColor = System.Drawing.Color.Black
		Me.MMTLongueurs1.Location = New System.Drawing.Point(270, 126)
		Me.MMTLongueurs1.Name = "MMTLongueurs1"
		Me.MMTLongueurs1.Size = New System.Drawing.Size(360, 232)
		Me.MMTLongueurs1.TabIndex = 45
		'
		'AssistMMT
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(658, 462)
		Me.ControlBox = False
		Me.Font = New System.Drawing.Font("Arial", 8.0!)
		Me.ForeColor = System.Drawing.Color.Black
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.IsHeader = False
		Me.Name = "AssistMMT"
		Me.Text = "Assistant de changement des noms de variables"
		Me.PanelControls.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
