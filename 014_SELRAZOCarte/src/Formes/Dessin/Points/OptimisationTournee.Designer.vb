Namespace Formes.Dessin.Points
Partial Class OptimisationTournee
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents StartButton As Selrazo.Windows.Forms.Button
    Private WithEvents maxGenerationTextBox As System.Windows.Forms.TextBox
    Private WithEvents maxGenerationLabel As System.Windows.Forms.Label
    Private WithEvents lastFitnessValue As System.Windows.Forms.Label
    Private WithEvents lastTourLabel As System.Windows.Forms.Label
    Private WithEvents lastIterationValue As System.Windows.Forms.Label
    Private WithEvents lastIterationLabel As System.Windows.Forms.Label
    Friend WithEvents Interrompre As Selrazo.Windows.Forms.Button
    Private WithEvents currentIteration As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents IsTemps As System.Windows.Forms.RadioButton
    Friend WithEvents IsRoute As System.Windows.Forms.RadioButton
    Friend WithEvents IsVolOiseau As System.Windows.Forms.RadioButton
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ExportGB As System.Windows.Forms.GroupBox
    Friend WithEvents APIGB As System.Windows.Forms.GroupBox
    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents API As System.Windows.Forms.ComboBox
    'Requise par le concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le concepteur Windows Form
    'Elle peut être modifiée à l'aide du concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OptimisationTournee))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.maxGenerationTextBox = New System.Windows.Forms.TextBox()
        Me.maxGenerationLabel = New System.Windows.Forms.Label()
        Me.lastFitnessValue = New System.Windows.Forms.Label()
        Me.lastTourLabel = New System.Windows.Forms.Label()
        Me.lastIterationValue = New System.Windows.Forms.Label()
        Me.lastIterationLabel = New System.Windows.Forms.Label()
        Me.StartButton = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Interrompre = New Selrazo.Windows.Forms.Button(Me.components)
        Me.currentIteration = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IsVolOiseau = New System.Windows.Forms.RadioButton()
        Me.IsRoute = New System.Windows.Forms.RadioButton()
        Me.IsTemps = New System.Windows.Forms.RadioButton()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ExportGB = New System.Windows.Forms.GroupBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.APIGB = New System.Windows.Forms.GroupBox()
        Me.ApiCode = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ApiKey = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.API = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.ExportGB.SuspendLayout()
        Me.APIGB.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.APIGB)
        Me.PanelControls.Controls.Add(Me.ExportGB)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(300, 370)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(205, 386)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 225
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'maxGenerationTextBox
        '
        Me.maxGenerationTextBox.Location = New System.Drawing.Point(15, 35)
        Me.maxGenerationTextBox.Name = "maxGenerationTextBox"
        Me.maxGenerationTextBox.Size = New System.Drawing.Size(77, 20)
        Me.maxGenerationTextBox.TabIndex = 245
        Me.maxGenerationTextBox.Text = "1000000"
        '
        'maxGenerationLabel
        '
        Me.maxGenerationLabel.Location = New System.Drawing.Point(12, 16)
        Me.maxGenerationLabel.Name = "maxGenerationLabel"
        Me.maxGenerationLabel.Size = New System.Drawing.Size(97, 18)
        Me.maxGenerationLabel.TabIndex = 239
        Me.maxGenerationLabel.Text = "Nb itérations max"
        '
        'lastFitnessValue
        '
        Me.lastFitnessValue.Location = New System.Drawing.Point(151, 83)
        Me.lastFitnessValue.Name = "lastFitnessValue"
        Me.lastFitnessValue.Size = New System.Drawing.Size(120, 13)
        Me.lastFitnessValue.TabIndex = 238
        '
        'lastTourLabel
        '
        Me.lastTourLabel.Location = New System.Drawing.Point(5, 81)
        Me.lastTourLabel.Name = "lastTourLabel"
        Me.lastTourLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lastTourLabel.Size = New System.Drawing.Size(125, 14)
        Me.lastTourLabel.TabIndex = 237
        Me.lastTourLabel.Text = "Distance de la tournée"
        Me.lastTourLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lastIterationValue
        '
        Me.lastIterationValue.Location = New System.Drawing.Point(152, 59)
        Me.lastIterationValue.Name = "lastIterationValue"
        Me.lastIterationValue.Size = New System.Drawing.Size(119, 13)
        Me.lastIterationValue.TabIndex = 236
        '
        'lastIterationLabel
        '
        Me.lastIterationLabel.Location = New System.Drawing.Point(58, 58)
        Me.lastIterationLabel.Name = "lastIterationLabel"
        Me.lastIterationLabel.Size = New System.Drawing.Size(69, 14)
        Me.lastIterationLabel.TabIndex = 235
        Me.lastIterationLabel.Text = "Dernière Iteration"
        Me.lastIterationLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'StartButton
        '
        Me.StartButton.Back = Nothing
        Me.StartButton.Bord = Nothing
        Me.StartButton.ImageString = "Reseau"
        Me.StartButton.IsBack = False
        Me.StartButton.IsBord = False
        Me.StartButton.IsTexte = False
        Me.StartButton.Location = New System.Drawing.Point(115, 14)
        Me.StartButton.Name = "StartButton"
        Me.StartButton.Size = New System.Drawing.Size(97, 42)
        Me.StartButton.TabIndex = 253
        Me.StartButton.Text = "Calculer la tournée"
        Me.StartButton.Texte = Nothing
        Me.StartButton.Visible = False
        '
        'Interrompre
        '
        Me.Interrompre.Back = Nothing
        Me.Interrompre.Bord = Nothing
        Me.Interrompre.Image = CType(resources.GetObject("Interrompre.Image"), System.Drawing.Image)
        Me.Interrompre.ImageString = "Valider"
        Me.Interrompre.IsBack = False
        Me.Interrompre.IsBord = False
        Me.Interrompre.IsTexte = False
        Me.Interrompre.Location = New System.Drawing.Point(218, 14)
        Me.Interrompre.Name = "Interrompre"
        Me.Interrompre.Size = New System.Drawing.Size(57, 41)
        Me.Interrompre.TabIndex = 254
        Me.Interrompre.Text = "Stop"
        Me.Interrompre.Texte = Nothing
        Me.Interrompre.Visible = False
        '
        'currentIteration
        '
        Me.currentIteration.Location = New System.Drawing.Point(152, 107)
        Me.currentIteration.Name = "currentIteration"
        Me.currentIteration.Size = New System.Drawing.Size(119, 13)
        Me.currentIteration.TabIndex = 256
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(58, 106)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 14)
        Me.Label3.TabIndex = 255
        Me.Label3.Text = "Iteration"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsVolOiseau
        '
        Me.IsVolOiseau.AutoSize = True
        Me.IsVolOiseau.Location = New System.Drawing.Point(15, 19)
        Me.IsVolOiseau.Name = "IsVolOiseau"
        Me.IsVolOiseau.Size = New System.Drawing.Size(127, 18)
        Me.IsVolOiseau.TabIndex = 257
        Me.IsVolOiseau.Text = "Distance vol d'oiseau"
        Me.IsVolOiseau.UseVisualStyleBackColor = True
        '
        'IsRoute
        '
        Me.IsRoute.AutoSize = True
        Me.IsRoute.Checked = True
        Me.IsRoute.Location = New System.Drawing.Point(15, 43)
        Me.IsRoute.Name = "IsRoute"
        Me.IsRoute.Size = New System.Drawing.Size(125, 18)
        Me.IsRoute.TabIndex = 258
        Me.IsRoute.TabStop = True
        Me.IsRoute.Text = "Distance par la route"
        Me.IsRoute.UseVisualStyleBackColor = True
        '
        'IsTemps
        '
        Me.IsTemps.AutoSize = True
        Me.IsTemps.Location = New System.Drawing.Point(15, 67)
        Me.IsTemps.Name = "IsTemps"
        Me.IsTemps.Size = New System.Drawing.Size(118, 18)
        Me.IsTemps.TabIndex = 259
        Me.IsTemps.Text = "Temps de parcours"
        Me.IsTemps.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Distance"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(146, 44)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(125, 46)
        Me.Button1.TabIndex = 260
        Me.Button1.Text = "Rechercher la matrice des distances"
        Me.Button1.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Reseau"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(12, 17)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(165, 24)
        Me.Button3.TabIndex = 261
        Me.Button3.Text = "Calculer la route"
        Me.Button3.Texte = Nothing
        Me.Button3.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.IsRoute)
        Me.GroupBox1.Controls.Add(Me.IsVolOiseau)
        Me.GroupBox1.Controls.Add(Me.IsTemps)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(281, 104)
        Me.GroupBox1.TabIndex = 262
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type de distances"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lastIterationLabel)
        Me.GroupBox2.Controls.Add(Me.lastIterationValue)
        Me.GroupBox2.Controls.Add(Me.lastTourLabel)
        Me.GroupBox2.Controls.Add(Me.lastFitnessValue)
        Me.GroupBox2.Controls.Add(Me.Interrompre)
        Me.GroupBox2.Controls.Add(Me.currentIteration)
        Me.GroupBox2.Controls.Add(Me.StartButton)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.maxGenerationTextBox)
        Me.GroupBox2.Controls.Add(Me.maxGenerationLabel)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 111)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(281, 126)
        Me.GroupBox2.TabIndex = 263
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Calcul de tournée"
        '
        'ExportGB
        '
        Me.ExportGB.Controls.Add(Me.Button5)
        Me.ExportGB.Controls.Add(Me.Button3)
        Me.ExportGB.Location = New System.Drawing.Point(12, 237)
        Me.ExportGB.Name = "ExportGB"
        Me.ExportGB.Size = New System.Drawing.Size(281, 48)
        Me.ExportGB.TabIndex = 264
        Me.ExportGB.TabStop = False
        Me.ExportGB.Text = "Export de la tournée"
        Me.ExportGB.Visible = False
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Disquette"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(183, 17)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(88, 24)
        Me.Button5.TabIndex = 270
        Me.Button5.Text = "Enregistrer"
        Me.Button5.Texte = Nothing
        '
        'APIGB
        '
        Me.APIGB.BackColor = System.Drawing.Color.Transparent
        Me.APIGB.Controls.Add(Me.ApiCode)
        Me.APIGB.Controls.Add(Me.Label13)
        Me.APIGB.Controls.Add(Me.ApiKey)
        Me.APIGB.Controls.Add(Me.Label12)
        Me.APIGB.Controls.Add(Me.API)
        Me.APIGB.Location = New System.Drawing.Point(12, 286)
        Me.APIGB.Name = "APIGB"
        Me.APIGB.Size = New System.Drawing.Size(281, 95)
        Me.APIGB.TabIndex = 265
        Me.APIGB.TabStop = False
        Me.APIGB.Text = "API"
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(51, 67)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(220, 20)
        Me.ApiCode.TabIndex = 20
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(7, 67)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 16)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Code"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(51, 41)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(220, 20)
        Me.ApiKey.TabIndex = 16
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(7, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(40, 16)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Clé"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'API
        '
        Me.API.FormattingEnabled = True
        Me.API.Location = New System.Drawing.Point(43, 13)
        Me.API.Name = "API"
        Me.API.Size = New System.Drawing.Size(228, 22)
        Me.API.TabIndex = 0
        '
        'OptimisationTournee
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(300, 420)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "OptimisationTournee"
        Me.Text = "Optimisation de tournée"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ExportGB.ResumeLayout(False)
        Me.APIGB.ResumeLayout(False)
        Me.APIGB.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
