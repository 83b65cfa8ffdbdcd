Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateTable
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

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Public WithEvents PrimaryKey As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DTProp As Selrazo.Data.Formes.Database.DatabaseTableProprietes
    Friend WithEvents Button12 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CreateTable))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button12 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PrimaryKey = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DTProp = New Selrazo.Data.Formes.Database.DatabaseTableProprietes()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.DTProp)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(642, 214)
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(592, 456)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 40)
        Me.Button2.TabIndex = 180
        Me.Button2.Text = "Fermer"
        '
        'Appliquer
        '
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.Location = New System.Drawing.Point(496, 456)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(88, 40)
        Me.Appliquer.TabIndex = 183
        Me.Appliquer.Text = "Appliquer"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Disquette"
        Me.Button5.Location = New System.Drawing.Point(296, 456)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 40)
        Me.Button5.TabIndex = 189
        Me.Button5.Text = "Exporter la structure (.xml)"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "ValiderVert"
        Me.Button6.Location = New System.Drawing.Point(192, 456)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(96, 40)
        Me.Button6.TabIndex = 188
        Me.Button6.Text = "Importer une structure XML"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button12)
        Me.GroupBox1.Controls.Add(Me.PrimaryKey)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Button7)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(232, 224)
        Me.GroupBox1.TabIndex = 191
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Propriétés de la table"
        '
        'Button12
        '
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageString = "PrimaryKey"
        Me.Button12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button12.Location = New System.Drawing.Point(8, 112)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(136, 40)
        Me.Button12.TabIndex = 207
        Me.Button12.Text = "Reconstruire les indexs"
        '
        'PrimaryKey
        '
        Me.PrimaryKey.BackColor = System.Drawing.Color.White
        Me.PrimaryKey.Enabled = False
        Me.PrimaryKey.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrimaryKey.Location = New System.Drawing.Point(8, 192)
        Me.PrimaryKey.Name = "PrimaryKey"
        Me.PrimaryKey.Size = New System.Drawing.Size(216, 24)
        Me.PrimaryKey.TabIndex = 134
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 176)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 133
        Me.Label3.Text = "Clé primaire"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Identifiants"
        Me.Button3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button3.Location = New System.Drawing.Point(8, 80)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(136, 24)
        Me.Button3.TabIndex = 132
        Me.Button3.Text = "Clé primaire"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "DatabaseTable"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(8, 48)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 24)
        Me.Button1.TabIndex = 131
        Me.Button1.Text = "Données"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "VariableAnalyse"
        Me.Button7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button7.Location = New System.Drawing.Point(8, 16)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(136, 24)
        Me.Button7.TabIndex = 130
        Me.Button7.Text = "Structure"
        '
        'Button4
        '
        Me.Button4.ImageString = "Valider"
        Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button4.Location = New System.Drawing.Point(536, 232)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(104, 24)
        Me.Button4.TabIndex = 193
        Me.Button4.Text = "Fermer"
        '
        'DTProp
        '
        Me.DTProp.DT = Nothing
        Me.DTProp.Location = New System.Drawing.Point(248, 0)
        Me.DTProp.Name = "DTProp"
        Me.DTProp.Size = New System.Drawing.Size(392, 224)
        Me.DTProp.TabIndex = 194
        Me.DTProp.TabStop = False
        '
        'CreateTable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 264)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "DatabaseTable"
        Me.IsHeader = True
        Me.Name = "CreateTable"
        Me.Text = "Base de donnée"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
