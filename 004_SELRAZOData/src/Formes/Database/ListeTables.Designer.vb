Namespace Formes.Database
Partial Public Class ListeTables

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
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

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Public WithEvents NomTable As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListeImport As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CodePage As System.Windows.Forms.Label
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents InfoEncode As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Encodage As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents DBProp As Selrazo.Data.Formes.Database.DatabaseProprietes
    Friend WithEvents Button12 As Selrazo.Windows.Forms.Button
    Friend WithEvents DTProp As Selrazo.Data.Formes.Database.DatabaseTableProprietes

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ListeTables))
        Me.Label2 = New System.Windows.Forms.Label
        Me.Liste = New System.Windows.Forms.ComboBox
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomTable = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.ListeImport = New System.Windows.Forms.ComboBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CodePage = New System.Windows.Forms.Label
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.InfoEncode = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Encodage = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DBProp = New Selrazo.Data.Formes.Database.DatabaseProprietes
        Me.Button12 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DTProp = New Selrazo.Data.Formes.Database.DatabaseTableProprietes
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.DTProp)
        Me.PanelControls.Controls.Add(Me.Button12)
        Me.PanelControls.Controls.Add(Me.DBProp)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.ListeImport)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.NomTable)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(802, 318)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.TabIndex = 192
        Me.Label2.Text = "Liste des tables de la base"
        '
        'Liste
        '
        Me.Liste.ItemHeight = 14
        Me.Liste.Location = New System.Drawing.Point(8, 24)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(216, 22)
        Me.Liste.TabIndex = 190
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(704, 336)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 40)
        Me.Button4.TabIndex = 193
        Me.Button4.Text = "Fermer"
        '
        'NomTable
        '
        Me.NomTable.BackColor = System.Drawing.Color.White
        Me.NomTable.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomTable.Lines = New String(-1) {}
        Me.NomTable.Location = New System.Drawing.Point(8, 64)
        Me.NomTable.Name = "NomTable"
        Me.NomTable.Size = New System.Drawing.Size(216, 24)
        Me.NomTable.TabIndex = 195
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 194
        Me.Label1.Text = "Nom de la table"
        '
        'Button9
        '
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "DatabaseTableAdd"
        Me.Button9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button9.Location = New System.Drawing.Point(232, 96)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(168, 32)
        Me.Button9.TabIndex = 197
        Me.Button9.Text = "Ajouter / Modifier"
        '
        'Button8
        '
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "DatabaseTableSupprimer"
        Me.Button8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button8.Location = New System.Drawing.Point(8, 96)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(104, 32)
        Me.Button8.TabIndex = 198
        Me.Button8.Text = "Supprimer"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(232, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 200
        Me.Label3.Text = "Liste des tables à importer"
        '
        'ListeImport
        '
        Me.ListeImport.ItemHeight = 14
        Me.ListeImport.Location = New System.Drawing.Point(232, 24)
        Me.ListeImport.Name = "ListeImport"
        Me.ListeImport.Size = New System.Drawing.Size(168, 22)
        Me.ListeImport.TabIndex = 199
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "TableAttributs"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(232, 55)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(168, 32)
        Me.Button1.TabIndex = 201
        Me.Button1.Text = "Importer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "DatabaseTableSupprimer"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(120, 96)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(104, 32)
        Me.Button3.TabIndex = 202
        Me.Button3.Text = "Exclure de la base"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button10)
        Me.GroupBox2.Controls.Add(Me.CodePage)
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.InfoEncode)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Encodage)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Location = New System.Drawing.Point(408, 224)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(392, 104)
        Me.GroupBox2.TabIndex = 203
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Encodage"
        '
        'Button10
        '
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = "TableAttributs"
        Me.Button10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button10.Location = New System.Drawing.Point(256, 64)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(120, 32)
        Me.Button10.TabIndex = 198
        Me.Button10.Text = "Appliquer"
        '
        'CodePage
        '
        Me.CodePage.BackColor = System.Drawing.Color.Transparent
        Me.CodePage.Location = New System.Drawing.Point(96, 48)
        Me.CodePage.Name = "CodePage"
        Me.CodePage.Size = New System.Drawing.Size(80, 16)
        Me.CodePage.TabIndex = 160
        Me.CodePage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button7
        '
        Me.Button7.ImageString = "Lunettes"
        Me.Button7.Location = New System.Drawing.Point(280, 24)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(96, 24)
        Me.Button7.TabIndex = 159
        Me.Button7.Text = "Rechercher ..."
        '
        'InfoEncode
        '
        Me.InfoEncode.BackColor = System.Drawing.Color.Transparent
        Me.InfoEncode.Location = New System.Drawing.Point(16, 72)
        Me.InfoEncode.Name = "InfoEncode"
        Me.InfoEncode.Size = New System.Drawing.Size(224, 24)
        Me.InfoEncode.TabIndex = 158
        Me.InfoEncode.Text = "Code Page"
        Me.InfoEncode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(16, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 157
        Me.Label7.Text = "Code Page"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Encodage
        '
        Me.Encodage.Location = New System.Drawing.Point(96, 24)
        Me.Encodage.Name = "Encodage"
        Me.Encodage.Size = New System.Drawing.Size(152, 22)
        Me.Encodage.TabIndex = 155
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(24, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 154
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button11
        '
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "DatabaseSave"
        Me.Button11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button11.Location = New System.Drawing.Point(408, 336)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(152, 40)
        Me.Button11.TabIndex = 204
        Me.Button11.Text = "Sauvegarder / Exporter la base"
        '
        'DBProp
        '
        Me.DBProp.DB = Nothing
        Me.DBProp.Location = New System.Drawing.Point(408, 0)
        Me.DBProp.Name = "DBProp"
        Me.DBProp.Size = New System.Drawing.Size(392, 224)
        Me.DBProp.TabIndex = 205
        Me.DBProp.TabStop = False
        '
        'Button12
        '
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageString = "PrimaryKey"
        Me.Button12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button12.Location = New System.Drawing.Point(568, 336)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(128, 40)
        Me.Button12.TabIndex = 206
        Me.Button12.Text = "Reconstruire les indexs de la base"
        '
        'DTProp
        '
        Me.DTProp.DT = Nothing
        Me.DTProp.Location = New System.Drawing.Point(8, 136)
        Me.DTProp.Name = "DTProp"
        Me.DTProp.Size = New System.Drawing.Size(392, 224)
        Me.DTProp.TabIndex = 207
        Me.DTProp.TabStop = False
        '
        'ListeTables
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(802, 368)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Databases"
        Me.IsHeader = True
        Me.Name = "ListeTables"
        Me.Text = "Base de donnée"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
