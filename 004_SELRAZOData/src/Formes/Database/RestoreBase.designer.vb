Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreBase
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DBProp As Selrazo.Data.Formes.Database.DatabaseProprietes
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Base As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Buffer As System.Windows.Forms.NumericUpDown
    Friend WithEvents Sauvegarde As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents NomBase As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Path As Selrazo.Windows.Forms.TextBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(RestoreBase))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Path = New Selrazo.Windows.Forms.TextBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NomBase = New Selrazo.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Buffer = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Base = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Sauvegarde = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DBProp = New Selrazo.Data.Formes.Database.DatabaseProprietes()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Buffer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.DBProp)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(730, 214)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Path)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.NomBase)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Buffer)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Base)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Sauvegarde)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 224)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propriétés de la sauvegarde"
        '
        'Path
        '
        Me.Path.BackColor = System.Drawing.Color.White
        Me.Path.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Path.Lines = New String(-1) {}
        Me.Path.Location = New System.Drawing.Point(8, 80)
        Me.Path.Name = "Path"
        Me.Path.Size = New System.Drawing.Size(312, 24)
        Me.Path.TabIndex = 159
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(232, 56)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 158
        Me.Button2.Text = "Parcourir"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 16)
        Me.Label9.TabIndex = 157
        Me.Label9.Text = "Dossier"
        '
        'NomBase
        '
        Me.NomBase.BackColor = System.Drawing.Color.White
        Me.NomBase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomBase.Lines = New String(-1) {}
        Me.NomBase.Location = New System.Drawing.Point(8, 40)
        Me.NomBase.Name = "NomBase"
        Me.NomBase.Size = New System.Drawing.Size(200, 24)
        Me.NomBase.TabIndex = 156
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(208, 16)
        Me.Label7.TabIndex = 155
        Me.Label7.Text = "Nom de la base de données à restaurer"
        '
        'Buffer
        '
        Me.Buffer.Location = New System.Drawing.Point(8, 184)
        Me.Buffer.Maximum = New Decimal(New Integer() {8192, 0, 0, 0})
        Me.Buffer.Minimum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Buffer.Name = "Buffer"
        Me.Buffer.Size = New System.Drawing.Size(64, 20)
        Me.Buffer.TabIndex = 154
        Me.Buffer.Value = New Decimal(New Integer() {4096, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(144, 16)
        Me.Label5.TabIndex = 153
        Me.Label5.Text = "Taille du buffer (en Ko)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = New System.Drawing.Point(8, 136)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(312, 24)
        Me.Base.TabIndex = 126
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(232, 112)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 125
        Me.Button4.Text = "Parcourir"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 120)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Nom du fichier de sauvegarde"
        '
        'Sauvegarde
        '
        Me.Sauvegarde.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Sauvegarde.Location = New System.Drawing.Point(160, 200)
        Me.Sauvegarde.Name = "Sauvegarde"
        Me.Sauvegarde.Size = New System.Drawing.Size(160, 16)
        Me.Sauvegarde.TabIndex = 159
        Me.Sauvegarde.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(160, 184)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 16)
        Me.Label8.TabIndex = 158
        Me.Label8.Text = "Sauvegarde"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Valider"
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(616, 232)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 24)
        Me.Button5.TabIndex = 131
        Me.Button5.Text = "Fermer"
        '
        'DBProp
        '
        Me.DBProp.DB = Nothing
        Me.DBProp.Location = New System.Drawing.Point(336, 0)
        Me.DBProp.Name = "DBProp"
        Me.DBProp.Size = New System.Drawing.Size(392, 224)
        Me.DBProp.TabIndex = 149
        Me.DBProp.TabStop = False
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "DatabaseRestore"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(208, 232)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 24)
        Me.Button1.TabIndex = 150
        Me.Button1.Text = "Restaurer"
        '
        'RestoreBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(730, 264)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "DatabaseRestore"
        Me.IsHeader = True
        Me.Name = "RestoreBase"
        Me.Text = "Bases de données"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Buffer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
