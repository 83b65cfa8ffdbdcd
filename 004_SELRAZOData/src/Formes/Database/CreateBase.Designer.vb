Namespace Formes.Database
Partial Class CreateBase
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CreateBase))
        Me.ListeBases = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsTables = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomBase = New Selrazo.Windows.Forms.TextBox()
        Me.Base = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DBProp = New Selrazo.Data.Formes.Database.DatabaseProprietes()
        Me.PanelControls.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.DBProp)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.ListeBases)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(618, 400)
        '
        'ListeBases
        '
        Me.ListeBases.ItemHeight = 14
        Me.ListeBases.Location = New System.Drawing.Point(0, 0)
        Me.ListeBases.Name = "ListeBases"
        Me.ListeBases.Size = New System.Drawing.Size(176, 410)
        Me.ListeBases.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button7)
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Controls.Add(Me.IsTables)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.NomBase)
        Me.GroupBox1.Controls.Add(Me.Base)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(184, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(432, 176)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Propriétés de la base"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"),System.Drawing.Image)
        Me.Button7.ImageString = "DatabaseRestore"
        Me.Button7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button7.Location = New System.Drawing.Point(280, 16)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(144, 32)
        Me.Button7.TabIndex = 133
        Me.Button7.Text = "Restaurer une base"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"),System.Drawing.Image)
        Me.Button6.ImageString = "DatabaseSupprimer"
        Me.Button6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button6.Location = New System.Drawing.Point(320, 112)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 132
        Me.Button6.Text = "Exclure"
        '
        'IsTables
        '
        Me.IsTables.Location = New System.Drawing.Point(16, 144)
        Me.IsTables.Name = "IsTables"
        Me.IsTables.Size = New System.Drawing.Size(256, 16)
        Me.IsTables.TabIndex = 131
        Me.IsTables.Text = "Importer les tables du dossier dans la base"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"),System.Drawing.Image)
        Me.Button3.ImageString = "DatabaseProprietes"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(320, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 24)
        Me.Button3.TabIndex = 130
        Me.Button3.Text = "Propriétés"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"),System.Drawing.Image)
        Me.Button2.ImageString = "DatabaseSupprimer"
        Me.Button2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button2.Location = New System.Drawing.Point(200, 112)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 129
        Me.Button2.Text = "Supprimer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"),System.Drawing.Image)
        Me.Button1.ImageString = "DatabaseAdd"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(16, 112)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 24)
        Me.Button1.TabIndex = 128
        Me.Button1.Text = "Ajouter / Modifier"
        '
        'NomBase
        '
        Me.NomBase.BackColor = System.Drawing.Color.White
        Me.NomBase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomBase.Lines = New String(-1) {}
        Me.NomBase.Location = New System.Drawing.Point(8, 32)
        Me.NomBase.Name = "NomBase"
        Me.NomBase.Size = New System.Drawing.Size(144, 24)
        Me.NomBase.TabIndex = 127
        '
        'Base
        '
        Me.Base.BackColor = System.Drawing.Color.White
        Me.Base.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Base.Lines = New String(-1) {}
        Me.Base.Location = New System.Drawing.Point(8, 80)
        Me.Base.Name = "Base"
        Me.Base.Size = New System.Drawing.Size(416, 24)
        Me.Base.TabIndex = 126
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"),System.Drawing.Image)
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(336, 56)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 125
        Me.Button4.Text = "Parcourir"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Dossier"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Nom de la base"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"),System.Drawing.Image)
        Me.Button5.ImageString = "Valider"
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(512, 416)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 24)
        Me.Button5.TabIndex = 131
        Me.Button5.Text = "Fermer"
        '
        'DBProp
        '
        Me.DBProp.DB = Nothing
        Me.DBProp.Location = New System.Drawing.Point(184, 184)
        Me.DBProp.Name = "DBProp"
        Me.DBProp.Size = New System.Drawing.Size(432, 224)
        Me.DBProp.TabIndex = 150
        Me.DBProp.TabStop = false
        '
        'CreateBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 450)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Databases"
        Me.IsHeader = true
        Me.Name = "CreateBase"
        Me.Text = "Bases de données"
        Me.PanelControls.ResumeLayout(false)
        Me.GroupBox1.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents ListeBases As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Base As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Public WithEvents NomBase As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsTables As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents DBProp As Selrazo.Data.Formes.Database.DatabaseProprietes
End Class
End Namespace
