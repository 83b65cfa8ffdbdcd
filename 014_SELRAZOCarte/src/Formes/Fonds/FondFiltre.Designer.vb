Namespace Formes.Fonds
Partial Class FondFiltre
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListVar As SELRAZO.Windows.Forms.ListView
    Friend WithEvents Fermer As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ValTest As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Public WithEvents VAR As SELRAZO.Windows.Forms.TextBox
    Public WithEvents Fic As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Op As System.Windows.Forms.ComboBox
    Public WithEvents Value As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Info As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FondFiltre))
        Me.ListVar = New SELRAZO.Windows.Forms.ListView
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.ValTest = New System.Windows.Forms.Label
        Me.VAR = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Fic = New SELRAZO.Windows.Forms.TextBox
        Me.Op = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Value = New SELRAZO.Windows.Forms.TextBox
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 24)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(184, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 170
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(512, 272)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(424, 272)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 175
        Me.Button1.Text = "Créer"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(208, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(240, 24)
        Me.Label2.TabIndex = 176
        Me.Label2.Text = "Valeur test de la variable sélectionnée"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ValTest
        '
        Me.ValTest.BackColor = System.Drawing.Color.Transparent
        Me.ValTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValTest.Location = New System.Drawing.Point(208, 48)
        Me.ValTest.Name = "ValTest"
        Me.ValTest.Size = New System.Drawing.Size(240, 16)
        Me.ValTest.TabIndex = 177
        Me.ValTest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VAR
        '
        Me.VAR.BackColor = System.Drawing.Color.White
        Me.VAR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VAR.Lines = New String(-1) {}
        Me.VAR.Location = New System.Drawing.Point(208, 104)
        Me.VAR.Name = "VAR"
        Me.VAR.Size = New System.Drawing.Size(136, 24)
        Me.VAR.TabIndex = 180
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(216, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 24)
        Me.Label1.TabIndex = 181
        Me.Label1.Text = "Variable"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(216, 136)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 24)
        Me.Label4.TabIndex = 183
        Me.Label4.Text = "Fond de carte à créer"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Fic
        '
        Me.Fic.BackColor = System.Drawing.Color.White
        Me.Fic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fic.Lines = New String(-1) {}
        Me.Fic.Location = New System.Drawing.Point(208, 160)
        Me.Fic.Name = "Fic"
        Me.Fic.Size = New System.Drawing.Size(400, 24)
        Me.Fic.TabIndex = 182
        '
        'Op
        '
        Me.Op.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Op.Items.AddRange(New Object() {"=", ">=", "<=", ">", "<", "<>"})
        Me.Op.Location = New System.Drawing.Point(352, 104)
        Me.Op.Name = "Op"
        Me.Op.Size = New System.Drawing.Size(64, 21)
        Me.Op.TabIndex = 185
        Me.Op.Text = "="
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(352, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.TabIndex = 184
        Me.Label5.Text = "Opérateur"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(432, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 24)
        Me.Label6.TabIndex = 187
        Me.Label6.Text = "Valeur"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Value
        '
        Me.Value.BackColor = System.Drawing.Color.White
        Me.Value.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Value.Lines = New String(-1) {}
        Me.Value.Location = New System.Drawing.Point(424, 104)
        Me.Value.Name = "Value"
        Me.Value.Size = New System.Drawing.Size(184, 24)
        Me.Value.TabIndex = 186
        '
        'Button4
        '
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.Location = New System.Drawing.Point(520, 144)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 16)
        Me.Button4.TabIndex = 188
        Me.Button4.Text = "Parcourir"
        '
        'Info
        '
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(208, 200)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(400, 56)
        Me.Info.TabIndex = 189
        Me.Info.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'FondFiltre
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 304)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Value)
        Me.PanelControls.Controls.Add(Me.Op)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Fic)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.VAR)
        Me.PanelControls.Controls.Add(Me.ValTest)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "FondFiltre"
        Me.Text = "Création de fond de carte à partir d'un filtre"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
