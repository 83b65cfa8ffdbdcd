Namespace Formes.Geocodage
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RechercheAdresse
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents AddID As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TempsAcces As System.Windows.Forms.TextBox
    Friend WithEvents IsIsoline As System.Windows.Forms.CheckBox
    Friend WithEvents Temps As System.Windows.Forms.Label
    Friend WithEvents IsRoute As System.Windows.Forms.CheckBox
    Friend WithEvents Distance As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents TempsCum As System.Windows.Forms.Label
    Friend WithEvents DistanceCum As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsDistance As System.Windows.Forms.CheckBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Private components As System.ComponentModel.IContainer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Latitude As System.Windows.Forms.Label
    Friend WithEvents Longitude As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Pays As System.Windows.Forms.TextBox
    Friend WithEvents Ville As System.Windows.Forms.TextBox
    Friend WithEvents CP As System.Windows.Forms.TextBox
    Friend WithEvents Adresse As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents API As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RechercheAdresse))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Latitude = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Longitude = New System.Windows.Forms.Label()
        Me.Pays = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Ville = New System.Windows.Forms.TextBox()
        Me.CP = New System.Windows.Forms.TextBox()
        Me.Adresse = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ApiCode = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ApiKey = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.API = New System.Windows.Forms.ComboBox()
        Me.AddID = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsRoute = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.IsDistance = New System.Windows.Forms.CheckBox()
        Me.TempsCum = New System.Windows.Forms.Label()
        Me.DistanceCum = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TempsAcces = New System.Windows.Forms.TextBox()
        Me.IsIsoline = New System.Windows.Forms.CheckBox()
        Me.Temps = New System.Windows.Forms.Label()
        Me.Distance = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Size = New System.Drawing.Size(443, 298)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Latitude)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.Longitude)
        Me.GroupBox2.Controls.Add(Me.Pays)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Ville)
        Me.GroupBox2.Controls.Add(Me.CP)
        Me.GroupBox2.Controls.Add(Me.Adresse)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(429, 132)
        Me.GroupBox2.TabIndex = 78
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Localisation"
        '
        'Latitude
        '
        Me.Latitude.Location = New System.Drawing.Point(255, 108)
        Me.Latitude.Name = "Latitude"
        Me.Latitude.Size = New System.Drawing.Size(88, 16)
        Me.Latitude.TabIndex = 10
        Me.Latitude.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(194, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(55, 16)
        Me.Label7.TabIndex = 8
        Me.Label7.Text = "Latitude"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Supprimer"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(281, 51)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(140, 24)
        Me.Button4.TabIndex = 86
        Me.Button4.Text = "Supprimer le dernier point"
        Me.Button4.Texte = Nothing
        '
        'Longitude
        '
        Me.Longitude.Location = New System.Drawing.Point(100, 108)
        Me.Longitude.Name = "Longitude"
        Me.Longitude.Size = New System.Drawing.Size(88, 16)
        Me.Longitude.TabIndex = 9
        Me.Longitude.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Pays
        '
        Me.Pays.Location = New System.Drawing.Point(82, 85)
        Me.Pays.Name = "Pays"
        Me.Pays.Size = New System.Drawing.Size(192, 20)
        Me.Pays.TabIndex = 16
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(30, 108)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 6
        Me.Label8.Text = "Longitude"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ville
        '
        Me.Ville.Location = New System.Drawing.Point(82, 61)
        Me.Ville.Name = "Ville"
        Me.Ville.Size = New System.Drawing.Size(192, 20)
        Me.Ville.TabIndex = 15
        '
        'CP
        '
        Me.CP.Location = New System.Drawing.Point(82, 37)
        Me.CP.Name = "CP"
        Me.CP.Size = New System.Drawing.Size(76, 20)
        Me.CP.TabIndex = 14
        '
        'Adresse
        '
        Me.Adresse.Location = New System.Drawing.Point(82, 13)
        Me.Adresse.Name = "Adresse"
        Me.Adresse.Size = New System.Drawing.Size(311, 20)
        Me.Adresse.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 16)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Pays"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Lunettes"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(281, 81)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(140, 24)
        Me.Button1.TabIndex = 79
        Me.Button1.Text = "Rechercher"
        Me.Button1.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Ville"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(7, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 16)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Code Postal"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Adresse"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "NuagePointsAdd"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(143, 310)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(164, 24)
        Me.Button2.TabIndex = 81
        Me.Button2.Text = "Ajouter le(s) point à la couche active"
        Me.Button2.Texte = Nothing
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.ApiCode)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.ApiKey)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.API)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 140)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(179, 104)
        Me.GroupBox3.TabIndex = 82
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "API"
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(49, 73)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(120, 20)
        Me.ApiCode.TabIndex = 18
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(5, 73)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 16)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Code"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(49, 47)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(120, 20)
        Me.ApiKey.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(15, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Clé"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'API
        '
        Me.API.FormattingEnabled = True
        Me.API.Location = New System.Drawing.Point(13, 19)
        Me.API.Name = "API"
        Me.API.Size = New System.Drawing.Size(156, 22)
        Me.API.TabIndex = 0
        '
        'AddID
        '
        Me.AddID.Location = New System.Drawing.Point(72, 252)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(147, 20)
        Me.AddID.TabIndex = 84
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(11, 255)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 16)
        Me.Label6.TabIndex = 83
        Me.Label6.Text = "Identifiant"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "SupprimerPoint"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(225, 250)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(212, 24)
        Me.Button3.TabIndex = 85
        Me.Button3.Text = "Supprimer l'identifiant de la couche active"
        Me.Button3.Texte = Nothing
        '
        'IsRoute
        '
        Me.IsRoute.AutoSize = True
        Me.IsRoute.Checked = True
        Me.IsRoute.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsRoute.Location = New System.Drawing.Point(140, 59)
        Me.IsRoute.Name = "IsRoute"
        Me.IsRoute.Size = New System.Drawing.Size(104, 18)
        Me.IsRoute.TabIndex = 80
        Me.IsRoute.Text = "Calculer la route"
        Me.IsRoute.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.IsDistance)
        Me.GroupBox4.Controls.Add(Me.TempsCum)
        Me.GroupBox4.Controls.Add(Me.DistanceCum)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.TempsAcces)
        Me.GroupBox4.Controls.Add(Me.IsIsoline)
        Me.GroupBox4.Controls.Add(Me.Temps)
        Me.GroupBox4.Controls.Add(Me.IsRoute)
        Me.GroupBox4.Controls.Add(Me.Distance)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Location = New System.Drawing.Point(193, 140)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(244, 104)
        Me.GroupBox4.TabIndex = 86
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Route"
        '
        'IsDistance
        '
        Me.IsDistance.AutoSize = True
        Me.IsDistance.Location = New System.Drawing.Point(78, 78)
        Me.IsDistance.Name = "IsDistance"
        Me.IsDistance.Size = New System.Drawing.Size(92, 18)
        Me.IsDistance.TabIndex = 86
        Me.IsDistance.Text = "Distance (km)"
        Me.IsDistance.UseVisualStyleBackColor = True
        '
        'TempsCum
        '
        Me.TempsCum.Location = New System.Drawing.Point(158, 37)
        Me.TempsCum.Name = "TempsCum"
        Me.TempsCum.Size = New System.Drawing.Size(78, 16)
        Me.TempsCum.TabIndex = 85
        Me.TempsCum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DistanceCum
        '
        Me.DistanceCum.Location = New System.Drawing.Point(158, 16)
        Me.DistanceCum.Name = "DistanceCum"
        Me.DistanceCum.Size = New System.Drawing.Size(78, 16)
        Me.DistanceCum.TabIndex = 84
        Me.DistanceCum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(21, 59)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 16)
        Me.Label10.TabIndex = 83
        Me.Label10.Text = "Temps d'accès (mn)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TempsAcces
        '
        Me.TempsAcces.Location = New System.Drawing.Point(21, 78)
        Me.TempsAcces.Name = "TempsAcces"
        Me.TempsAcces.Size = New System.Drawing.Size(43, 20)
        Me.TempsAcces.TabIndex = 82
        Me.TempsAcces.Text = "60"
        '
        'IsIsoline
        '
        Me.IsIsoline.AutoSize = True
        Me.IsIsoline.Checked = True
        Me.IsIsoline.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsIsoline.Location = New System.Drawing.Point(174, 80)
        Me.IsIsoline.Name = "IsIsoline"
        Me.IsIsoline.Size = New System.Drawing.Size(62, 18)
        Me.IsIsoline.TabIndex = 81
        Me.IsIsoline.Text = "Isoligne"
        Me.IsIsoline.UseVisualStyleBackColor = True
        '
        'Temps
        '
        Me.Temps.Location = New System.Drawing.Point(75, 37)
        Me.Temps.Name = "Temps"
        Me.Temps.Size = New System.Drawing.Size(67, 16)
        Me.Temps.TabIndex = 10
        Me.Temps.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Distance
        '
        Me.Distance.Location = New System.Drawing.Point(75, 16)
        Me.Distance.Name = "Distance"
        Me.Distance.Size = New System.Drawing.Size(67, 16)
        Me.Distance.TabIndex = 9
        Me.Distance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(6, 37)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(65, 16)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Temps"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 16)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Distance"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "NuagePointsAdd"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(12, 310)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(125, 24)
        Me.Button5.TabIndex = 87
        Me.Button5.Text = "Créer une couche de points"
        Me.Button5.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(11, 278)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(91, 24)
        Me.Button6.TabIndex = 88
        Me.Button6.Text = "Effacer tous les points"
        Me.Button6.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Reseau"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(313, 311)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(124, 24)
        Me.Button7.TabIndex = 89
        Me.Button7.Text = "Créer une couche de routes"
        Me.Button7.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Supprimer"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(105, 278)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(91, 24)
        Me.Button9.TabIndex = 91
        Me.Button9.Text = "Effacer les routes"
        Me.Button9.Texte = Nothing
        '
        'RechercheAdresse
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(443, 348)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "RechercheAdresse"
        Me.Text = "Rechercher une adresse"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
