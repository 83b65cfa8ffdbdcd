Namespace Formes.Transformations

Partial Public Class MyImportGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Dispose de l'ensemble des variables et controles utilises par cette fenetre
    ''' </summary>
    ''' <param name="disposing"></param>
    Protected Overrides Overloads Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then components.Dispose()

        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Angle As System.Windows.Forms.ComboBox
    Friend WithEvents Fichier As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Latitude As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Longitude As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ID As Selrazo.Windows.Forms.TextBoxNumber

    ''' <summary>
    ''' Dim Components as Container
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    'REMARQUE : la procédure suivante est requise par le concepteur de formulaires Windows
    'Elle peut être modifiée à l'aide du concepteur de formulaires Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyImportGPS))
        Me.Fichier = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Latitude = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Longitude = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Angle = New System.Windows.Forms.ComboBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ID = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Fichier
        '
        Me.Fichier.BackColor = System.Drawing.Color.White
        Me.Fichier.Location = New System.Drawing.Point(16, 32)
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Size = New System.Drawing.Size(384, 24)
        Me.Fichier.TabIndex = 118
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(16, 104)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 24)
        Me.Label14.TabIndex = 117
        Me.Label14.Text = "Latitude"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(16, 80)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 24)
        Me.Label16.TabIndex = 116
        Me.Label16.Text = "Longitude"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(296, 184)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 125
        Me.Button2.Text = "Fermer"
        '
        'Latitude
        '
        Me.Latitude.BackColor = System.Drawing.Color.White
        Me.Latitude.Location = New System.Drawing.Point(88, 104)
        Me.Latitude.Name = "Latitude"
        Me.Latitude.Size = New System.Drawing.Size(128, 24)
        Me.Latitude.TabIndex = 129
        '
        'Longitude
        '
        Me.Longitude.BackColor = System.Drawing.Color.White
        Me.Longitude.Location = New System.Drawing.Point(88, 80)
        Me.Longitude.Name = "Longitude"
        Me.Longitude.Size = New System.Drawing.Size(128, 24)
        Me.Longitude.TabIndex = 128
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "NuagePoints"
        Me.Button6.Location = New System.Drawing.Point(8, 168)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 40)
        Me.Button6.TabIndex = 138
        Me.Button6.Text = "Lancer l'importation des points"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Reseau"
        Me.Button7.Location = New System.Drawing.Point(120, 168)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(104, 40)
        Me.Button7.TabIndex = 139
        Me.Button7.Text = "Lancer l'importation des chemins"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(240, 64)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 16)
        Me.Label13.TabIndex = 141
        Me.Label13.Text = "Unité angulaire"
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(240, 80)
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(160, 22)
        Me.Angle.TabIndex = 140
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "SelrazoOpaque"
        Me.Button1.Location = New System.Drawing.Point(152, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(248, 24)
        Me.Button1.TabIndex = 142
        Me.Button1.Text = "Rechercher un fichier .selrazo à importer"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(88, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 16)
        Me.Label5.TabIndex = 143
        Me.Label5.Text = "Variables"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(16, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 144
        Me.Label6.Text = "Fichier .selrazo"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ID
        '
        Me.ID.BackColor = System.Drawing.Color.White
        Me.ID.Location = New System.Drawing.Point(88, 128)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(128, 24)
        Me.ID.TabIndex = 146
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 128)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 32)
        Me.Label1.TabIndex = 145
        Me.Label1.Text = "Identifiant (facultatif)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MyImportGPS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(410, 218)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.ID)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Latitude)
        Me.PanelControls.Controls.Add(Me.Longitude)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Fichier)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MyImportGPS"
        Me.Text = "Lancer l'importation des points"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
