Namespace Formes.Geocodage
Partial Class RechercheDistanceAdresse
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Distance As System.Windows.Forms.Label
    Friend WithEvents Temps As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Pays1 As System.Windows.Forms.TextBox
    Friend WithEvents Ville1 As System.Windows.Forms.TextBox
    Friend WithEvents CP1 As System.Windows.Forms.TextBox
    Friend WithEvents Adresse1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Pays2 As System.Windows.Forms.TextBox
    Friend WithEvents Ville2 As System.Windows.Forms.TextBox
    Friend WithEvents CP2 As System.Windows.Forms.TextBox
    Friend WithEvents Adresse2 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ModeTransport As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents API As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RechercheDistanceAdresse))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Pays1 = New System.Windows.Forms.TextBox()
        Me.Ville1 = New System.Windows.Forms.TextBox()
        Me.CP1 = New System.Windows.Forms.TextBox()
        Me.Adresse1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Distance = New System.Windows.Forms.Label()
        Me.Temps = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Pays2 = New System.Windows.Forms.TextBox()
        Me.Ville2 = New System.Windows.Forms.TextBox()
        Me.CP2 = New System.Windows.Forms.TextBox()
        Me.Adresse2 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ModeTransport = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ApiCode = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ApiKey = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.API = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout
        Me.GroupBox2.SuspendLayout
        Me.GroupBox1.SuspendLayout
        Me.GroupBox3.SuspendLayout
        Me.GroupBox4.SuspendLayout
        Me.SuspendLayout
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.ModeTransport)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Size = New System.Drawing.Size(442, 348)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Pays1)
        Me.GroupBox2.Controls.Add(Me.Ville1)
        Me.GroupBox2.Controls.Add(Me.CP1)
        Me.GroupBox2.Controls.Add(Me.Adresse1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 76)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(421, 117)
        Me.GroupBox2.TabIndex = 78
        Me.GroupBox2.TabStop = false
        Me.GroupBox2.Text = "Adresse de départ"
        '
        'Pays1
        '
        Me.Pays1.Location = New System.Drawing.Point(100, 84)
        Me.Pays1.Name = "Pays1"
        Me.Pays1.Size = New System.Drawing.Size(192, 20)
        Me.Pays1.TabIndex = 16
        '
        'Ville1
        '
        Me.Ville1.Location = New System.Drawing.Point(100, 60)
        Me.Ville1.Name = "Ville1"
        Me.Ville1.Size = New System.Drawing.Size(192, 20)
        Me.Ville1.TabIndex = 15
        '
        'CP1
        '
        Me.CP1.Location = New System.Drawing.Point(100, 36)
        Me.CP1.Name = "CP1"
        Me.CP1.Size = New System.Drawing.Size(76, 20)
        Me.CP1.TabIndex = 14
        '
        'Adresse1
        '
        Me.Adresse1.Location = New System.Drawing.Point(100, 12)
        Me.Adresse1.Name = "Adresse1"
        Me.Adresse1.Size = New System.Drawing.Size(311, 20)
        Me.Adresse1.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(9, 86)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(85, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Pays"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(9, 62)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(85, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Ville"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(6, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Code Postal"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Adresse"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"),System.Drawing.Image)
        Me.Button1.ImageString = "Lunettes"
        Me.Button1.IsBack = false
        Me.Button1.IsBord = false
        Me.Button1.IsTexte = false
        Me.Button1.Location = New System.Drawing.Point(232, 368)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(201, 24)
        Me.Button1.TabIndex = 79
        Me.Button1.Text = "Rechercher"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Distance)
        Me.GroupBox1.Controls.Add(Me.Temps)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 327)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(210, 65)
        Me.GroupBox1.TabIndex = 80
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Résultat"
        '
        'Distance
        '
        Me.Distance.Location = New System.Drawing.Point(100, 40)
        Me.Distance.Name = "Distance"
        Me.Distance.Size = New System.Drawing.Size(88, 16)
        Me.Distance.TabIndex = 10
        Me.Distance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Temps
        '
        Me.Temps.Location = New System.Drawing.Point(100, 16)
        Me.Temps.Name = "Temps"
        Me.Temps.Size = New System.Drawing.Size(88, 16)
        Me.Temps.TabIndex = 9
        Me.Temps.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(6, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Distance"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Temps"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Pays2)
        Me.GroupBox3.Controls.Add(Me.Ville2)
        Me.GroupBox3.Controls.Add(Me.CP2)
        Me.GroupBox3.Controls.Add(Me.Adresse2)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 199)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(421, 117)
        Me.GroupBox3.TabIndex = 82
        Me.GroupBox3.TabStop = false
        Me.GroupBox3.Text = "Adresse d'arrivée"
        '
        'Pays2
        '
        Me.Pays2.Location = New System.Drawing.Point(100, 84)
        Me.Pays2.Name = "Pays2"
        Me.Pays2.Size = New System.Drawing.Size(192, 20)
        Me.Pays2.TabIndex = 16
        '
        'Ville2
        '
        Me.Ville2.Location = New System.Drawing.Point(100, 60)
        Me.Ville2.Name = "Ville2"
        Me.Ville2.Size = New System.Drawing.Size(192, 20)
        Me.Ville2.TabIndex = 15
        '
        'CP2
        '
        Me.CP2.Location = New System.Drawing.Point(100, 36)
        Me.CP2.Name = "CP2"
        Me.CP2.Size = New System.Drawing.Size(76, 20)
        Me.CP2.TabIndex = 14
        '
        'Adresse2
        '
        Me.Adresse2.Location = New System.Drawing.Point(100, 12)
        Me.Adresse2.Name = "Adresse2"
        Me.Adresse2.Size = New System.Drawing.Size(311, 20)
        Me.Adresse2.TabIndex = 13
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(9, 86)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 16)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Pays"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(9, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 16)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Ville"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(6, 40)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 16)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Code Postal"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 16)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Adresse"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ModeTransport
        '
        Me.ModeTransport.FormattingEnabled = true
        Me.ModeTransport.Location = New System.Drawing.Point(232, 340)
        Me.ModeTransport.Name = "ModeTransport"
        Me.ModeTransport.Size = New System.Drawing.Size(204, 22)
        Me.ModeTransport.TabIndex = 83
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(229, 321)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(177, 16)
        Me.Label11.TabIndex = 84
        Me.Label11.Text = "Mode de transport"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.ApiCode)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.ApiKey)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.API)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(421, 65)
        Me.GroupBox4.TabIndex = 85
        Me.GroupBox4.TabStop = false
        Me.GroupBox4.Text = "API"
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(228, 39)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(187, 20)
        Me.ApiCode.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(184, 39)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 16)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Code"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(228, 13)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(187, 20)
        Me.ApiKey.TabIndex = 16
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(184, 13)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Clé"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'API
        '
        Me.API.FormattingEnabled = true
        Me.API.Location = New System.Drawing.Point(9, 25)
        Me.API.Name = "API"
        Me.API.Size = New System.Drawing.Size(163, 22)
        Me.API.TabIndex = 0
        '
        'RechercheDistanceAdresse
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 398)
        Me.Font = New System.Drawing.Font("Arial", 8!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = true
        Me.Name = "RechercheDistanceAdresse"
        Me.Text = "Rechercher un temps de parcours entre 2 adresses"
        Me.PanelControls.ResumeLayout(false)
        Me.GroupBox2.ResumeLayout(false)
        Me.GroupBox2.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox3.ResumeLayout(false)
        Me.GroupBox3.PerformLayout
        Me.GroupBox4.ResumeLayout(false)
        Me.GroupBox4.PerformLayout
        Me.ResumeLayout(false)

    End Sub
End Class
End Namespace
