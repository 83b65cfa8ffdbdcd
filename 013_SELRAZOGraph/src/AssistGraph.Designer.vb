<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistGraph
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TableDrop1 As Selrazo.Data.TableDrop
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents DiagBatons1 As Selrazo.Graph.DiagBatons
    Friend WithEvents TableDrop2 As Selrazo.Data.TableDrop
    Friend WithEvents DiagSerie1 As Selrazo.Graph.DiagSerie
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TableDrop3 As Selrazo.Data.TableDrop
    Friend WithEvents TableDrop4 As Selrazo.Data.TableDrop
    Friend WithEvents DiagNuage1 As Selrazo.Graph.DiagNuage
    Friend WithEvents DiagFonc1 As Selrazo.Graph.DiagFonc
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistGraph))
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.DiagBatons1 = New Selrazo.Graph.DiagBatons
        Me.TableDrop1 = New Selrazo.Data.TableDrop
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.DiagNuage1 = New Selrazo.Graph.DiagNuage
        Me.TableDrop3 = New Selrazo.Data.TableDrop
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.DiagSerie1 = New Selrazo.Graph.DiagSerie
        Me.TableDrop2 = New Selrazo.Data.TableDrop
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.TableDrop4 = New Selrazo.Data.TableDrop
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.DiagFonc1 = New Selrazo.Graph.DiagFonc
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(944, 544)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DiagBatons1)
        Me.TabPage1.Controls.Add(Me.TableDrop1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(936, 517)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Diagramme en bâtons"
        '
        'DiagBatons1
        '
        Me.DiagBatons1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagBatons1.Location = New System.Drawing.Point(464, 0)
        Me.DiagBatons1.Name = "DiagBatons1"
        Me.DiagBatons1.Size = New System.Drawing.Size(472, 517)
        Me.DiagBatons1.TabIndex = 1
        '
        'TableDrop1
        '
        Me.TableDrop1.AllowDrop = True
        Me.TableDrop1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableDrop1.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop1.Name = "TableDrop1"
        Me.TableDrop1.Size = New System.Drawing.Size(464, 517)
        Me.TableDrop1.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.DiagNuage1)
        Me.TabPage3.Controls.Add(Me.TableDrop3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(936, 517)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Nuage de points"
        '
        'DiagNuage1
        '
        Me.DiagNuage1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagNuage1.Location = New System.Drawing.Point(464, 0)
        Me.DiagNuage1.Name = "DiagNuage1"
        Me.DiagNuage1.Size = New System.Drawing.Size(472, 517)
        Me.DiagNuage1.TabIndex = 3
        '
        'TableDrop3
        '
        Me.TableDrop3.AllowDrop = True
        Me.TableDrop3.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableDrop3.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop3.Name = "TableDrop3"
        Me.TableDrop3.Size = New System.Drawing.Size(464, 517)
        Me.TableDrop3.TabIndex = 2
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DiagSerie1)
        Me.TabPage2.Controls.Add(Me.TableDrop2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(936, 517)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Graphique en séries"
        '
        'DiagSerie1
        '
        Me.DiagSerie1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagSerie1.Location = New System.Drawing.Point(464, 0)
        Me.DiagSerie1.Name = "DiagSerie1"
        Me.DiagSerie1.Size = New System.Drawing.Size(472, 517)
        Me.DiagSerie1.TabIndex = 2
        '
        'TableDrop2
        '
        Me.TableDrop2.AllowDrop = True
        Me.TableDrop2.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableDrop2.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop2.Name = "TableDrop2"
        Me.TableDrop2.Size = New System.Drawing.Size(464, 517)
        Me.TableDrop2.TabIndex = 1
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TableDrop4)
        Me.TabPage4.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(936, 517)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Camemberts"
        '
        'TableDrop4
        '
        Me.TableDrop4.AllowDrop = True
        Me.TableDrop4.Dock = System.Windows.Forms.DockStyle.Left
        Me.TableDrop4.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop4.Name = "TableDrop4"
        Me.TableDrop4.Size = New System.Drawing.Size(464, 517)
        Me.TableDrop4.TabIndex = 2
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.DiagFonc1)
        Me.TabPage5.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabPage5.Location = New System.Drawing.Point(4, 23)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(936, 517)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Tracé de fonctions"
        '
        'DiagFonc1
        '
        Me.DiagFonc1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiagFonc1.Location = New System.Drawing.Point(0, 0)
        Me.DiagFonc1.Name = "DiagFonc1"
        Me.DiagFonc1.Size = New System.Drawing.Size(936, 517)
        Me.DiagFonc1.TabIndex = 0
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Location = New System.Drawing.Point(528, 560)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(208, 24)
        Me.CheckBox2.TabIndex = 3
        Me.CheckBox2.Text = "Générer la syntaxe"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.Location = New System.Drawing.Point(832, 560)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 24)
        Me.Button3.TabIndex = 35
        Me.Button3.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Lecture"
        Me.Button2.Location = New System.Drawing.Point(720, 560)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 34
        Me.Button2.Text = "Lancer"
        '
        'AssistGraph
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(962, 592)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.TabControl1)
        Me.PanelControls.Controls.Add(Me.CheckBox2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistGraph"
        Me.Text = "Assistant Graphique"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
