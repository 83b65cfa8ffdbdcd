Namespace Formes.Duplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupeFiltre
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GroupeFiltre))
        Me.Info = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Value = New SELRAZO.Windows.Forms.TextBox
        Me.Op = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.NomGr = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.VAR = New SELRAZO.Windows.Forms.TextBox
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.ListVar = New SELRAZO.Windows.Forms.ListView
        Me.SuspendLayout()
        '
        'Info
        '
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(208, 208)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(176, 56)
        Me.Info.TabIndex = 205
        Me.Info.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(208, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 203
        Me.Label6.Text = "Valeur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Value
        '
        Me.Value.BackColor = System.Drawing.Color.White
        Me.Value.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Value.Lines = New String(-1) {}
        Me.Value.Location = New System.Drawing.Point(200, 120)
        Me.Value.Name = "Value"
        Me.Value.Size = New System.Drawing.Size(184, 24)
        Me.Value.TabIndex = 202
        '
        'Op
        '
        Me.Op.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Op.Items.AddRange(New Object() {"=", ">=", "<=", ">", "<", "<>"})
        Me.Op.Location = New System.Drawing.Point(208, 80)
        Me.Op.Name = "Op"
        Me.Op.Size = New System.Drawing.Size(64, 21)
        Me.Op.TabIndex = 201
        Me.Op.Text = "="
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(208, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 200
        Me.Label5.Text = "Opérateur"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(208, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(176, 24)
        Me.Label4.TabIndex = 199
        Me.Label4.Text = "Groupe de zones à créer"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomGr
        '
        Me.NomGr.BackColor = System.Drawing.Color.White
        Me.NomGr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomGr.Lines = New String(-1) {}
        Me.NomGr.Location = New System.Drawing.Point(200, 168)
        Me.NomGr.Name = "NomGr"
        Me.NomGr.Size = New System.Drawing.Size(184, 24)
        Me.NomGr.TabIndex = 198
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(208, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 24)
        Me.Label1.TabIndex = 197
        Me.Label1.Text = "Variable"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VAR
        '
        Me.VAR.BackColor = System.Drawing.Color.White
        Me.VAR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VAR.Lines = New String(-1) {}
        Me.VAR.Location = New System.Drawing.Point(200, 40)
        Me.VAR.Name = "VAR"
        Me.VAR.Size = New System.Drawing.Size(184, 24)
        Me.VAR.TabIndex = 196
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(208, 280)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 193
        Me.Button1.Text = "Créer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 192
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(296, 280)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 191
        Me.Fermer.Text = "Fermer"
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 32)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(184, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 190
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'GroupeFiltre
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(394, 320)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Value)
        Me.PanelControls.Controls.Add(Me.Op)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.NomGr)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.VAR)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "GroupeFiltre"
        Me.Text = "Créer un groupe de zones en appliquant un filtre"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Value As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Op As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents VAR As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Fermer As SELRAZO.Windows.Forms.Button
    Friend WithEvents ListVar As SELRAZO.Windows.Forms.ListView
    Public WithEvents NomGr As SELRAZO.Windows.Forms.TextBox
End Class
End Namespace
