Namespace Formes.Dessin.Traces
Partial Class UserTrace
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents DatePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Nom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Observation As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Activite As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Poids As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Taille As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label18 As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserTrace))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Observation = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Nom = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.DatePicker = New System.Windows.Forms.DateTimePicker
        Me.Activite = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Taille = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Poids = New Selrazo.Windows.Forms.TextBoxNumber
        Me.Label8 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Poids)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Taille)
        Me.PanelControls.Controls.Add(Me.Label18)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Activite)
        Me.PanelControls.Controls.Add(Me.DatePicker)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Observation)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(457, 362)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(188, 321)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(108, 24)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(75, 321)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 309
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(97, 92)
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(354, 18)
        Me.Libelle.TabIndex = 311
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 92)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 12)
        Me.Label4.TabIndex = 310
        Me.Label4.Text = "Libellé"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Observation
        '
        Me.Observation.BackColor = System.Drawing.Color.White
        Me.Observation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Observation.Lines = New String(-1) {}
        Me.Observation.Location = New System.Drawing.Point(97, 116)
        Me.Observation.Multiline = True
        Me.Observation.Name = "Observation"
        Me.Observation.Size = New System.Drawing.Size(354, 49)
        Me.Observation.TabIndex = 313
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 12)
        Me.Label1.TabIndex = 312
        Me.Label1.Text = "Observations"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(97, 25)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(150, 18)
        Me.Nom.TabIndex = 315
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(79, 12)
        Me.Label2.TabIndex = 314
        Me.Label2.Text = "Nom"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 171)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 12)
        Me.Label3.TabIndex = 316
        Me.Label3.Text = "Date"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DatePicker
        '
        Me.DatePicker.CustomFormat = ""
        Me.DatePicker.Location = New System.Drawing.Point(97, 171)
        Me.DatePicker.Name = "DatePicker"
        Me.DatePicker.Size = New System.Drawing.Size(173, 20)
        Me.DatePicker.TabIndex = 318
        '
        'Activite
        '
        Me.Activite.FormattingEnabled = True
        Me.Activite.Location = New System.Drawing.Point(97, 197)
        Me.Activite.Name = "Activite"
        Me.Activite.Size = New System.Drawing.Size(173, 22)
        Me.Activite.TabIndex = 319
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 201)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 12)
        Me.Label5.TabIndex = 320
        Me.Label5.Text = "Activité"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Taille
        '
        Me.Taille.BackColor = System.Drawing.Color.White
        Me.Taille.Location = New System.Drawing.Point(97, 49)
        Me.Taille.Name = "Taille"
        Me.Taille.Size = New System.Drawing.Size(71, 18)
        Me.Taille.TabIndex = 322
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(37, 49)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 12)
        Me.Label18.TabIndex = 321
        Me.Label18.Text = "Taille"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(174, 49)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 12)
        Me.Label6.TabIndex = 323
        Me.Label6.Text = "(en cm)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(174, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 12)
        Me.Label7.TabIndex = 326
        Me.Label7.Text = "(en Kg)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Poids
        '
        Me.Poids.BackColor = System.Drawing.Color.White
        Me.Poids.Location = New System.Drawing.Point(97, 68)
        Me.Poids.Name = "Poids"
        Me.Poids.Size = New System.Drawing.Size(71, 18)
        Me.Poids.TabIndex = 325
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(37, 68)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(54, 12)
        Me.Label8.TabIndex = 324
        Me.Label8.Text = "Poids"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'UserTrace
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(457, 412)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "UserTrace"
        Me.Text = "Informations utilisateur"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
