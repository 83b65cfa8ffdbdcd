Namespace Formes.Transformations.Geo
Partial Class Pays
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LPays As System.Windows.Forms.ComboBox
    Friend WithEvents PNom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsModifiable As System.Windows.Forms.Label
    Friend WithEvents PCode As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PZone As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Pays))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LPays = New System.Windows.Forms.ComboBox()
        Me.PNom = New Selrazo.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IsModifiable = New System.Windows.Forms.Label()
        Me.PCode = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PZone = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(16, 144)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 24)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "Ajouter / Modifier"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(248, 144)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Supprimer"
        Me.Button3.Location = New System.Drawing.Point(160, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Supprimer"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(192, 16)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Liste des pays ou régions disponibles"
        '
        'LPays
        '
        Me.LPays.Location = New System.Drawing.Point(8, 24)
        Me.LPays.Name = "LPays"
        Me.LPays.Size = New System.Drawing.Size(192, 22)
        Me.LPays.TabIndex = 47
        '
        'PNom
        '
        Me.PNom.BackColor = System.Drawing.Color.White
        Me.PNom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PNom.Lines = New String(-1) {}
        Me.PNom.Location = New System.Drawing.Point(104, 56)
        Me.PNom.Name = "PNom"
        Me.PNom.Size = New System.Drawing.Size(224, 24)
        Me.PNom.TabIndex = 131
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(80, 24)
        Me.Label1.TabIndex = 130
        Me.Label1.Text = "Nom"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsModifiable
        '
        Me.IsModifiable.BackColor = System.Drawing.Color.Transparent
        Me.IsModifiable.Location = New System.Drawing.Point(224, 8)
        Me.IsModifiable.Name = "IsModifiable"
        Me.IsModifiable.Size = New System.Drawing.Size(112, 32)
        Me.IsModifiable.TabIndex = 132
        Me.IsModifiable.Text = "Modifiable"
        Me.IsModifiable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PCode
        '
        Me.PCode.BackColor = System.Drawing.Color.White
        Me.PCode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PCode.Lines = New String(-1) {}
        Me.PCode.Location = New System.Drawing.Point(104, 80)
        Me.PCode.Name = "PCode"
        Me.PCode.Size = New System.Drawing.Size(72, 24)
        Me.PCode.TabIndex = 134
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(16, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 24)
        Me.Label2.TabIndex = 133
        Me.Label2.Text = "Code"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PZone
        '
        Me.PZone.BackColor = System.Drawing.Color.White
        Me.PZone.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PZone.Lines = New String(-1) {}
        Me.PZone.Location = New System.Drawing.Point(104, 104)
        Me.PZone.Name = "PZone"
        Me.PZone.Size = New System.Drawing.Size(224, 24)
        Me.PZone.TabIndex = 136
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(16, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 24)
        Me.Label3.TabIndex = 135
        Me.Label3.Text = "Zone"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Pays
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(338, 178)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.PZone)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.PCode)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.IsModifiable)
        Me.PanelControls.Controls.Add(Me.PNom)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.LPays)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Pays"
        Me.Text = "Ajout d'un pays"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
