<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistTABLE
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

    Friend WithEvents TableDrop1 As Selrazo.Data.TableDrop
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents TabFormat1 As Selrazo.Data.TabFormat
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabCreeVar1 As Selrazo.Data.TabCreeVar
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AssistTABLE))
        Me.TableDrop1 = New Selrazo.Data.TableDrop()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabFormat1 = New Selrazo.Data.TabFormat()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabCreeVar1 = New Selrazo.Data.TabCreeVar()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableDrop1
        '
        Me.TableDrop1.AllowDrop = True
        Me.TableDrop1.Location = New System.Drawing.Point(0, 0)
        Me.TableDrop1.Name = "TableDrop1"
        Me.TableDrop1.Size = New System.Drawing.Size(464, 512)
        Me.TableDrop1.TabIndex = 9
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(472, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = True
        Me.TabControl1.Size = New System.Drawing.Size(368, 416)
        Me.TabControl1.TabIndex = 10
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabFormat1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(360, 389)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Formats"
        Me.TabPage1.ToolTipText = "Gestion des formats des variables"
        '
        'TabFormat1
        '
        Me.TabFormat1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabFormat1.Location = New System.Drawing.Point(0, 0)
        Me.TabFormat1.Name = "TabFormat1"
        Me.TabFormat1.Size = New System.Drawing.Size(360, 389)
        Me.TabFormat1.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(360, 389)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Création de table"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.TabCreeVar1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(360, 389)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Création de variable"
        '
        'TabCreeVar1
        '
        Me.TabCreeVar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabCreeVar1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabCreeVar1.Location = New System.Drawing.Point(0, 0)
        Me.TabCreeVar1.Name = "TabCreeVar1"
        Me.TabCreeVar1.Size = New System.Drawing.Size(360, 389)
        Me.TabCreeVar1.TabIndex = 0
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox2.Location = New System.Drawing.Point(472, 424)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(208, 24)
        Me.CheckBox2.TabIndex = 13
        Me.CheckBox2.Text = "Générer la syntaxe"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.Location = New System.Drawing.Point(744, 488)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 31
        Me.Button3.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Lecture"
        Me.Button2.Location = New System.Drawing.Point(632, 488)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 30
        Me.Button2.Text = "Lancer"
        '
        'AssistTABLE
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(850, 520)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.CheckBox2)
        Me.PanelControls.Controls.Add(Me.TabControl1)
        Me.PanelControls.Controls.Add(Me.TableDrop1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistTABLE"
        Me.Text = "Assistant de manipulation de table"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
