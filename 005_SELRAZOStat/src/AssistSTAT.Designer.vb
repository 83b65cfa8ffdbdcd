Imports Selrazo.Windows.Forms
Partial Class AssistSTAT
    Inherits MyToolBoxStyle

#Region " Code généré par le Concepteur Windows Form "

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TableDrop1 As Selrazo.Data.TableDrop
    Friend WithEvents StatACP1 As Selrazo.Stat.StatACP
    Friend WithEvents StatECH1 As Selrazo.Stat.StatECH
    Friend WithEvents StatAFD1 As Selrazo.Stat.StatAFD
    Friend WithEvents StatAFC1 As Selrazo.Stat.StatAFC
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents StatREG1 As Selrazo.Stat.StatREG
    Friend WithEvents StatDESC1 As Selrazo.Stat.StatDESC
    Friend WithEvents StatCORR1 As Selrazo.Stat.StatCORR
    Friend WithEvents StatFREQ1 As Selrazo.Stat.StatFREQ
    Friend WithEvents StatCVS1 As Selrazo.Stat.StatCVS
    Friend WithEvents StatPREV1 As Selrazo.Stat.StatPREV
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistSTAT))
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.StatACP1 = New Selrazo.Stat.StatACP
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.StatAFC1 = New Selrazo.Stat.StatAFC
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.StatAFD1 = New Selrazo.Stat.StatAFD
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.StatREG1 = New Selrazo.Stat.StatREG
        Me.TabPage7 = New System.Windows.Forms.TabPage
        Me.StatDESC1 = New Selrazo.Stat.StatDESC
        Me.TabPage8 = New System.Windows.Forms.TabPage
        Me.StatCVS1 = New Selrazo.Stat.StatCVS
        Me.StatPREV1 = New Selrazo.Stat.StatPREV
        Me.StatECH1 = New Selrazo.Stat.StatECH
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage10 = New System.Windows.Forms.TabPage
        Me.StatFREQ1 = New Selrazo.Stat.StatFREQ
        Me.TabPage9 = New System.Windows.Forms.TabPage
        Me.StatCORR1 = New Selrazo.Stat.StatCORR
        Me.TableDrop1 = New Selrazo.Data.TableDrop
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabPage8.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage10.SuspendLayout()
        Me.TabPage9.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.TableDrop1)
        Me.PanelControls.Controls.Add(Me.TabControl1)
        Me.PanelControls.Controls.Add(Me.CheckBox2)
        Me.PanelControls.Size = New System.Drawing.Size(834, 494)
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Location = New System.Drawing.Point(616, 472)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(208, 24)
        Me.CheckBox2.TabIndex = 6
        Me.CheckBox2.Text = "Générer la syntaxe"
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.StatACP1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 40)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(352, 420)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "ACP"
        Me.TabPage1.ToolTipText = "Analyse en Composantes Principales"
        '
        'StatACP1
        '
        Me.StatACP1.BackColor = System.Drawing.Color.Transparent
        Me.StatACP1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatACP1.Location = New System.Drawing.Point(0, 0)
        Me.StatACP1.Name = "StatACP1"
        Me.StatACP1.Size = New System.Drawing.Size(352, 420)
        Me.StatACP1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.StatAFC1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 40)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(352, 420)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "AFC"
        Me.TabPage2.ToolTipText = "Analyse Factorielle des Correspondances"
        Me.TabPage2.Visible = False
        '
        'StatAFC1
        '
        Me.StatAFC1.BackColor = System.Drawing.Color.Transparent
        Me.StatAFC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatAFC1.Location = New System.Drawing.Point(0, 0)
        Me.StatAFC1.Name = "StatAFC1"
        Me.StatAFC1.Size = New System.Drawing.Size(352, 420)
        Me.StatAFC1.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.StatAFD1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 40)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(352, 420)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "AFD"
        Me.TabPage3.ToolTipText = "Analyse Factorielle Discriminante"
        Me.TabPage3.Visible = False
        '
        'StatAFD1
        '
        Me.StatAFD1.BackColor = System.Drawing.Color.Transparent
        Me.StatAFD1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatAFD1.Location = New System.Drawing.Point(0, 0)
        Me.StatAFD1.Name = "StatAFD1"
        Me.StatAFD1.Size = New System.Drawing.Size(352, 420)
        Me.StatAFD1.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.StatECH1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 40)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(352, 420)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Echantillons"
        Me.TabPage4.ToolTipText = "Analyse ou simulation d'échantillons"
        Me.TabPage4.Visible = False
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.StatPREV1)
        Me.TabPage5.Location = New System.Drawing.Point(4, 40)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(352, 420)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Séries Chronologiques"
        Me.TabPage5.ToolTipText = "Analyse et prévisions de séries"
        Me.TabPage5.Visible = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.StatREG1)
        Me.TabPage6.Location = New System.Drawing.Point(4, 40)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(352, 420)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Régression"
        '
        'StatREG1
        '
        Me.StatREG1.BackColor = System.Drawing.Color.Transparent
        Me.StatREG1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatREG1.Location = New System.Drawing.Point(0, 0)
        Me.StatREG1.Name = "StatREG1"
        Me.StatREG1.Size = New System.Drawing.Size(352, 420)
        Me.StatREG1.TabIndex = 0
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.StatDESC1)
        Me.TabPage7.Location = New System.Drawing.Point(4, 40)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(352, 420)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Descriptives"
        Me.TabPage7.ToolTipText = "Statistiques descriptives"
        '
        'StatDESC1
        '
        Me.StatDESC1.BackColor = System.Drawing.Color.Transparent
        Me.StatDESC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatDESC1.Location = New System.Drawing.Point(0, 0)
        Me.StatDESC1.Name = "StatDESC1"
        Me.StatDESC1.Size = New System.Drawing.Size(352, 420)
        Me.StatDESC1.TabIndex = 0
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.StatCVS1)
        Me.TabPage8.Location = New System.Drawing.Point(4, 40)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(352, 420)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "CVS"
        Me.TabPage8.ToolTipText = "Correction des variations saisonnières d'une série"
        '
        'StatCVS1
        '
        Me.StatCVS1.BackColor = System.Drawing.Color.Transparent
        Me.StatCVS1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatCVS1.Location = New System.Drawing.Point(0, 0)
        Me.StatCVS1.Name = "StatCVS1"
        Me.StatCVS1.Size = New System.Drawing.Size(352, 420)
        Me.StatCVS1.TabIndex = 0
        '
        'StatPREV1
        '
        Me.StatPREV1.BackColor = System.Drawing.Color.Transparent
        Me.StatPREV1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatPREV1.Location = New System.Drawing.Point(0, 0)
        Me.StatPREV1.Name = "StatPREV1"
        Me.StatPREV1.Size = New System.Drawing.Size(352, 420)
        Me.StatPREV1.TabIndex = 0
        '
        'StatECH1
        '
        Me.StatECH1.BackColor = System.Drawing.Color.Transparent
        Me.StatECH1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatECH1.Location = New System.Drawing.Point(0, 0)
        Me.StatECH1.Name = "StatECH1"
        Me.StatECH1.Size = New System.Drawing.Size(352, 420)
        Me.StatECH1.TabIndex = 0
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage10)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Controls.Add(Me.TabPage9)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.ItemSize = New System.Drawing.Size(42, 18)
        Me.TabControl1.Location = New System.Drawing.Point(464, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(360, 464)
        Me.TabControl1.TabIndex = 7
        '
        'TabPage10
        '
        Me.TabPage10.Controls.Add(Me.StatFREQ1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 40)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Size = New System.Drawing.Size(352, 420)
        Me.TabPage10.TabIndex = 9
        Me.TabPage10.Text = "Fréquences"
        Me.TabPage10.ToolTipText = "Tableau de fréquences"
        '
        'StatFREQ1
        '
        Me.StatFREQ1.BackColor = System.Drawing.Color.Transparent
        Me.StatFREQ1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatFREQ1.Location = New System.Drawing.Point(0, 0)
        Me.StatFREQ1.Name = "StatFREQ1"
        Me.StatFREQ1.Size = New System.Drawing.Size(352, 420)
        Me.StatFREQ1.TabIndex = 0
        '
        'TabPage9
        '
        Me.TabPage9.Controls.Add(Me.StatCORR1)
        Me.TabPage9.Location = New System.Drawing.Point(4, 40)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Size = New System.Drawing.Size(352, 420)
        Me.TabPage9.TabIndex = 8
        Me.TabPage9.Text = "Corrélations"
        Me.TabPage9.ToolTipText = "Tableau de corrélations"
        '
        'StatCORR1
        '
        Me.StatCORR1.BackColor = System.Drawing.Color.Transparent
        Me.StatCORR1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.StatCORR1.Location = New System.Drawing.Point(0, 0)
        Me.StatCORR1.Name = "StatCORR1"
        Me.StatCORR1.Size = New System.Drawing.Size(352, 420)
        Me.StatCORR1.TabIndex = 0
        '
        'TableDrop1
        '
        Me.TableDrop1.AllowDrop = True
        Me.TableDrop1.BackColor = System.Drawing.Color.Transparent
        Me.TableDrop1.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop1.Name = "TableDrop1"
        Me.TableDrop1.Size = New System.Drawing.Size(456, 528)
        Me.TableDrop1.TabIndex = 8
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(728, 504)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 33
        Me.Button3.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(616, 504)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 32
        Me.Button2.Text = "Lancer"
        '
        'AssistSTAT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(834, 544)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = True
        Me.Name = "AssistSTAT"
        Me.Text = "Assistant statistique"
        Me.PanelControls.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage10.ResumeLayout(False)
        Me.TabPage9.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
