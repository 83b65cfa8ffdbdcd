Namespace Formes.Duplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZonesARegrouper
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Groupbox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LZ As System.Windows.Forms.ComboBox
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LZSel As System.Windows.Forms.ComboBox
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents IsId As System.Windows.Forms.CheckBox
    Friend WithEvents NomID As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Desc As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ZonesARegrouper))
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Groupbox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.LZ = New System.Windows.Forms.ComboBox
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.LZSel = New System.Windows.Forms.ComboBox
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsId = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.NomID = New SELRAZO.Windows.Forms.TextBox
        Me.Desc = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.LGr = New System.Windows.Forms.ComboBox
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Groupbox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Supprimer"
        Me.Button1.Location = New System.Drawing.Point(224, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(200, 24)
        Me.Button1.TabIndex = 68
        Me.Button1.Text = "Supprimer la zone du groupe"
        '
        'Groupbox2
        '
        Me.Groupbox2.BackColor = System.Drawing.Color.Transparent
        Me.Groupbox2.Controls.Add(Me.Label4)
        Me.Groupbox2.Controls.Add(Me.LZ)
        Me.Groupbox2.Controls.Add(Me.Button5)
        Me.Groupbox2.Location = New System.Drawing.Point(16, 16)
        Me.Groupbox2.Name = "Groupbox2"
        Me.Groupbox2.Size = New System.Drawing.Size(200, 112)
        Me.Groupbox2.TabIndex = 67
        Me.Groupbox2.TabStop = False
        Me.Groupbox2.Text = "Ajout d'une zone"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 16)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Liste des zones disponibles"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LZ
        '
        Me.LZ.Location = New System.Drawing.Point(16, 40)
        Me.LZ.Name = "LZ"
        Me.LZ.Size = New System.Drawing.Size(168, 22)
        Me.LZ.TabIndex = 44
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(16, 72)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 24)
        Me.Button5.TabIndex = 43
        Me.Button5.Text = "Ajouter au groupe"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(224, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "Liste des zones à regrouper"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LZSel
        '
        Me.LZSel.Location = New System.Drawing.Point(224, 32)
        Me.LZSel.Name = "LZSel"
        Me.LZSel.Size = New System.Drawing.Size(200, 22)
        Me.LZSel.TabIndex = 64
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(344, 208)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 71
        Me.Button4.Text = "Fermer"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "ValiderVert"
        Me.Button6.Location = New System.Drawing.Point(240, 208)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 70
        Me.Button6.Text = "Appliquer"
        '
        'IsId
        '
        Me.IsId.BackColor = System.Drawing.Color.Transparent
        Me.IsId.Location = New System.Drawing.Point(224, 104)
        Me.IsId.Name = "IsId"
        Me.IsId.Size = New System.Drawing.Size(200, 32)
        Me.IsId.TabIndex = 72
        Me.IsId.Text = "Regrouper les zones avec un seul et même identifiant"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(224, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 24)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "Si oui, saisir l'identifiant (différent de ceux qui existent)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomID
        '
        Me.NomID.BackColor = System.Drawing.Color.White
        Me.NomID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomID.Lines = New String(-1) {}
        Me.NomID.Location = New System.Drawing.Point(224, 168)
        Me.NomID.Multiline = True
        Me.NomID.Name = "NomID"
        Me.NomID.Size = New System.Drawing.Size(200, 24)
        Me.NomID.TabIndex = 74
        '
        'Desc
        '
        Me.Desc.BackColor = System.Drawing.Color.Transparent
        Me.Desc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Desc.Location = New System.Drawing.Point(16, 256)
        Me.Desc.Name = "Desc"
        Me.Desc.Size = New System.Drawing.Size(408, 88)
        Me.Desc.TabIndex = 75
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.LGr)
        Me.GroupBox1.Controls.Add(Me.Button3)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 112)
        Me.GroupBox1.TabIndex = 79
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ajout d'un groupe"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 45
        Me.Label3.Text = "Liste des groupes disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LGr
        '
        Me.LGr.Location = New System.Drawing.Point(16, 40)
        Me.LGr.Name = "LGr"
        Me.LGr.Size = New System.Drawing.Size(168, 22)
        Me.LGr.TabIndex = 44
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(16, 72)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 24)
        Me.Button3.TabIndex = 43
        Me.Button3.Text = "Ajouter au groupe"
        '
        'ZonesARegrouper
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(434, 358)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Desc)
        Me.PanelControls.Controls.Add(Me.NomID)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.IsId)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Groupbox2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.LZSel)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ZonesARegrouper"
        Me.Text = "Gestion des groupes de zones"
        Me.Groupbox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LGr As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button

End Class
End Namespace
