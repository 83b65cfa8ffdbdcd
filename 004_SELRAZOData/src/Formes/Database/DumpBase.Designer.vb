Imports System.ComponentModel
Imports System.Resources

Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DumpBase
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
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Base As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsDROP As System.Windows.Forms.CheckBox
    Friend WithEvents IsDATABASE As System.Windows.Forms.CheckBox
    Friend WithEvents IsDATA As System.Windows.Forms.CheckBox
    Friend WithEvents IsSQL As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Buffer As System.Windows.Forms.NumericUpDown
    Friend WithEvents DBProp As Selrazo.Data.Formes.Database.DatabaseProprietes
    Friend WithEvents Sauvegarde As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As ResourceManager = New ResourceManager(GetType(DumpBase))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Buffer = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.IsSQL = New System.Windows.Forms.CheckBox
        Me.IsDATA = New System.Windows.Forms.CheckBox
        Me.IsDATABASE = New System.Windows.Forms.CheckBox
        Me.IsDROP = New System.Windows.Forms.CheckBox
        Me.Base = New Selrazo.Windows.Forms.TextBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DBProp = New Selrazo.Data.Formes.Database.DatabaseProprietes
        Me.Sauvegarde = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Buffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Sauvegarde)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.DBProp)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(738, 214)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Buffer)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.IsSQL)
        Me.GroupBox1.Controls.Add(Me.IsDATA)
        Me.GroupBox1.Controls.Add(Me.IsDATABASE)
        Me.GroupBox1.Controls.Add(Me.IsDROP)
        Me.GroupBox1.Controls.Add(Me.Base)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(336, 224)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propriétés de la sauvegarde"
        '
        'Buffer
        '
        Me.Buffer.Location = New System.Drawing.Point(16, 136)
        Me.Buffer.Maximum = New Decimal(New Integer() {4096, 0, 0, 0})
        Me.Buffer.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Buffer.Name = "Buffer"
        Me.Buffer.Size = New System.Drawing.Size(64, 20)
        Me.Buffer.TabIndex = 154
        Me.Buffer.Value = New Decimal(New Integer() {1024, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(16, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 153
        Me.Label5.Text = "Taille du buffer (en Ko)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsSQL
        '
        Me.IsSQL.Location = New System.Drawing.Point(16, 96)
        Me.IsSQL.Name = "IsSQL"
        Me.IsSQL.Size = New System.Drawing.Size(256, 16)
        Me.IsSQL.TabIndex = 134
        Me.IsSQL.Text = "Syntaxe SQL"
        '
        'IsDATA
        '
        Me.IsDATA.Checked = True
        Me.IsDATA.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsDATA.Location = New System.Drawing.Point(16, 72)
        Me.IsDATA.Name = "IsDATA"
        Me.IsDATA.Size = New System.Drawing.Size(256, 16)
        Me.IsDATA.TabIndex = 133
        Me.IsDATA.Text = "Inclure les données"
        '
        'IsDATABASE
        '
        Me.IsDATABASE.Location = New System.Drawing.Point(16, 24)
        Me.IsDATABASE.Name = "IsDATABASE"
        Me.IsDATABASE.Size = New System.Drawing.Size(256, 16)
        Me.IsDATABASE.TabIndex = 132
        Me.IsDATABASE.Text = "Inclure le CREATE Database"
        '
        'IsDROP
        '
        Me.IsDROP.Checked = True
        Me.IsDROP.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsDROP.Location = New System.Drawing.Point(16, 48)
        Me.IsDROP.Name = "IsDROP"
        Me.IsDROP.Size = New System.Drawing.Size(256, 16)
        Me.IsDROP.TabIndex = 131
        Me.IsDROP.Text = "Inclure les DROP des objets"
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = New System.Drawing.Point(8, 192)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(312, 24)
        Me.Base.TabIndex = 126
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(232, 168)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 125
        Me.Button4.Text = "Parcourir"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Nom du fichier de sauvegarde"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Valider"
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(624, 232)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 24)
        Me.Button5.TabIndex = 131
        Me.Button5.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "DatabaseSave"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(216, 232)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 24)
        Me.Button1.TabIndex = 150
        Me.Button1.Text = "Sauvegarder"
        '
        'DBProp
        '
        Me.DBProp.DB = Nothing
        Me.DBProp.Location = New System.Drawing.Point(344, 0)
        Me.DBProp.Name = "DBProp"
        Me.DBProp.Size = New System.Drawing.Size(392, 224)
        Me.DBProp.TabIndex = 206
        Me.DBProp.TabStop = False
        '
        'Sauvegarde
        '
        Me.Sauvegarde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sauvegarde.Location = New System.Drawing.Point(80, 232)
        Me.Sauvegarde.Name = "Sauvegarde"
        Me.Sauvegarde.Size = New System.Drawing.Size(128, 16)
        Me.Sauvegarde.TabIndex = 208
        Me.Sauvegarde.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 232)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 207
        Me.Label8.Text = "Sauvegarde"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DumpBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(738, 264)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "DatabaseSave"
        Me.IsHeader = True
        Me.Name = "DumpBase"
        Me.Text = "Bases de données"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Buffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
