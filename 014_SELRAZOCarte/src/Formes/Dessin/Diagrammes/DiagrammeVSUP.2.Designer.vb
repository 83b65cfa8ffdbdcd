Namespace Formes.Dessin.Diagrammes
Partial Class DiagrammeVSUP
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiagrammeVSUP))
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.VariableSupp = New System.Windows.Forms.GroupBox()
        Me.MyListe = New MyListeVariableCheckCtrl()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Schemas = New SELRAZO.Carte.MyControl.MySchemaCouleursControl()
        Me.Button8 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsPositionLibre = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonDessinSymbole = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.ButtonSymbole = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.HMax = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ep = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PSupT = New System.Windows.Forms.PictureBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.IsAfficheVal = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.NuageDePoints = New System.Windows.Forms.GroupBox()
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsBack = New System.Windows.Forms.CheckBox()
        Me.IsLegend = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TypeDensite = New System.Windows.Forms.ComboBox()
        Me.Densite = New SELRAZO.Windows.Forms.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.VariableSupp.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PSupT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NuageDePoints.SuspendLayout()
        CType(Me.Densite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.NuageDePoints)
        Me.PanelControls.Controls.Add(Me.VariableSupp)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Size = New System.Drawing.Size(866, 382)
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
        Me.Button2.Location = New System.Drawing.Point(552, 392)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(128, 32)
        Me.Button2.TabIndex = 53
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(408, 392)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 52
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'VariableSupp
        '
        Me.VariableSupp.BackColor = System.Drawing.Color.Transparent
        Me.VariableSupp.Controls.Add(Me.MyListe)
        Me.VariableSupp.Controls.Add(Me.GroupBox2)
        Me.VariableSupp.Controls.Add(Me.Label5)
        Me.VariableSupp.Controls.Add(Me.Schemas)
        Me.VariableSupp.Controls.Add(Me.Button8)
        Me.VariableSupp.Controls.Add(Me.IsPositionLibre)
        Me.VariableSupp.Controls.Add(Me.Label4)
        Me.VariableSupp.Controls.Add(Me.ButtonDessinSymbole)
        Me.VariableSupp.Controls.Add(Me.ButtonSymbole)
        Me.VariableSupp.Controls.Add(Me.Button6)
        Me.VariableSupp.Controls.Add(Me.PApercu)
        Me.VariableSupp.Controls.Add(Me.HMax)
        Me.VariableSupp.Controls.Add(Me.Label1)
        Me.VariableSupp.Controls.Add(Me.Ep)
        Me.VariableSupp.Controls.Add(Me.Label3)
        Me.VariableSupp.Controls.Add(Me.PSupT)
        Me.VariableSupp.Controls.Add(Me.Label10)
        Me.VariableSupp.Controls.Add(Me.IsAfficheVal)
        Me.VariableSupp.Location = New System.Drawing.Point(8, 24)
        Me.VariableSupp.Name = "VariableSupp"
        Me.VariableSupp.Size = New System.Drawing.Size(680, 360)
        Me.VariableSupp.TabIndex = 57
        Me.VariableSupp.TabStop = False
        Me.VariableSupp.Text = "Diagrammes des variables supplémentaires"
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = False
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe.Size = New System.Drawing.Size(328, 264)
        Me.MyListe.TabIndex = 110
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 280)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 72)
        Me.GroupBox2.TabIndex = 109
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légende des diagrammes"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(120, 16)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(72, 48)
        Me.Button7.TabIndex = 99
        Me.Button7.Text = "Ordre d'affichage"
        Me.Button7.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Histogramme"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 16)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(112, 48)
        Me.Button3.TabIndex = 98
        Me.Button3.Text = "Paramétrer le graphique de légende"
        Me.Button3.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Legende"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(192, 16)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(120, 48)
        Me.Button5.TabIndex = 97
        Me.Button5.Text = "Paramétrer le texte de la légende"
        Me.Button5.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(488, 200)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 108
        Me.Label5.Text = "Schema de couleurs"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Schemas
        '
        Me.Schemas.AutoScroll = True
        Me.Schemas.Location = New System.Drawing.Point(480, 216)
        Me.Schemas.Name = "Schemas"
        Me.Schemas.Size = New System.Drawing.Size(192, 136)
        Me.Schemas.TabIndex = 107
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(344, 184)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(128, 24)
        Me.Button8.TabIndex = 105
        Me.Button8.Text = "Initialiser les positions"
        Me.Button8.Texte = Nothing
        '
        'IsPositionLibre
        '
        Me.IsPositionLibre.Location = New System.Drawing.Point(344, 160)
        Me.IsPositionLibre.Name = "IsPositionLibre"
        Me.IsPositionLibre.Size = New System.Drawing.Size(128, 24)
        Me.IsPositionLibre.TabIndex = 104
        Me.IsPositionLibre.Text = "Position libre"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(478, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 16)
        Me.Label4.TabIndex = 103
        Me.Label4.Text = "Aperçu"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ButtonDessinSymbole
        '
        Me.ButtonDessinSymbole.Back = Nothing
        Me.ButtonDessinSymbole.Bord = Nothing
        Me.ButtonDessinSymbole.Image = CType(resources.GetObject("ButtonDessinSymbole.Image"), System.Drawing.Image)
        Me.ButtonDessinSymbole.ImageString = "Points"
        Me.ButtonDessinSymbole.IsBack = False
        Me.ButtonDessinSymbole.IsBord = False
        Me.ButtonDessinSymbole.IsTexte = False
        Me.ButtonDessinSymbole.Location = New System.Drawing.Point(344, 312)
        Me.ButtonDessinSymbole.Name = "ButtonDessinSymbole"
        Me.ButtonDessinSymbole.Size = New System.Drawing.Size(128, 40)
        Me.ButtonDessinSymbole.TabIndex = 101
        Me.ButtonDessinSymbole.Text = "Dessiner un symbole"
        Me.ButtonDessinSymbole.Texte = Nothing
        '
        'ButtonSymbole
        '
        Me.ButtonSymbole.Back = Nothing
        Me.ButtonSymbole.Bord = Nothing
        Me.ButtonSymbole.Image = CType(resources.GetObject("ButtonSymbole.Image"), System.Drawing.Image)
        Me.ButtonSymbole.ImageString = "Points"
        Me.ButtonSymbole.IsBack = False
        Me.ButtonSymbole.IsBord = False
        Me.ButtonSymbole.IsTexte = False
        Me.ButtonSymbole.Location = New System.Drawing.Point(344, 264)
        Me.ButtonSymbole.Name = "ButtonSymbole"
        Me.ButtonSymbole.Size = New System.Drawing.Size(128, 40)
        Me.ButtonSymbole.TabIndex = 100
        Me.ButtonSymbole.Text = "Charger un symbole"
        Me.ButtonSymbole.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Disques"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(344, 216)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(128, 40)
        Me.Button6.TabIndex = 99
        Me.Button6.Text = "Paramétrer l'apparence des diagrammes"
        Me.Button6.Texte = Nothing
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(480, 32)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(192, 168)
        Me.PApercu.TabIndex = 90
        Me.PApercu.TabStop = False
        '
        'HMax
        '
        Me.HMax.Location = New System.Drawing.Point(344, 64)
        Me.HMax.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.HMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HMax.Name = "HMax"
        Me.HMax.Size = New System.Drawing.Size(48, 20)
        Me.HMax.TabIndex = 79
        Me.HMax.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(398, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 20)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Hauteur max"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ep
        '
        Me.Ep.Location = New System.Drawing.Point(344, 32)
        Me.Ep.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Ep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Ep.Name = "Ep"
        Me.Ep.Size = New System.Drawing.Size(48, 20)
        Me.Ep.TabIndex = 75
        Me.Ep.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(395, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 20)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Largeur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PSupT
        '
        Me.PSupT.BackColor = System.Drawing.Color.Black
        Me.PSupT.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PSupT.Location = New System.Drawing.Point(344, 128)
        Me.PSupT.Name = "PSupT"
        Me.PSupT.Size = New System.Drawing.Size(32, 24)
        Me.PSupT.TabIndex = 71
        Me.PSupT.TabStop = False
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(376, 128)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 24)
        Me.Label10.TabIndex = 70
        Me.Label10.Text = "Couleur du texte"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsAfficheVal
        '
        Me.IsAfficheVal.Location = New System.Drawing.Point(344, 87)
        Me.IsAfficheVal.Name = "IsAfficheVal"
        Me.IsAfficheVal.Size = New System.Drawing.Size(136, 33)
        Me.IsAfficheVal.TabIndex = 69
        Me.IsAfficheVal.Text = "Afficher les valeurs"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(24, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 77
        Me.Label2.Text = "Type"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Liste
        '
        Me.Liste.Location = New System.Drawing.Point(64, 0)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(136, 22)
        Me.Liste.TabIndex = 76
        '
        'NuageDePoints
        '
        Me.NuageDePoints.BackColor = System.Drawing.Color.Transparent
        Me.NuageDePoints.Controls.Add(Me.Button4)
        Me.NuageDePoints.Controls.Add(Me.IsBack)
        Me.NuageDePoints.Controls.Add(Me.IsLegend)
        Me.NuageDePoints.Controls.Add(Me.Label11)
        Me.NuageDePoints.Controls.Add(Me.TypeDensite)
        Me.NuageDePoints.Controls.Add(Me.Densite)
        Me.NuageDePoints.Controls.Add(Me.Label6)
        Me.NuageDePoints.Location = New System.Drawing.Point(696, 24)
        Me.NuageDePoints.Name = "NuageDePoints"
        Me.NuageDePoints.Size = New System.Drawing.Size(168, 224)
        Me.NuageDePoints.TabIndex = 78
        Me.NuageDePoints.TabStop = False
        Me.NuageDePoints.Text = "Nuage de points"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "NuagePoints"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(16, 176)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(136, 40)
        Me.Button4.TabIndex = 84
        Me.Button4.Text = "Paramétrer les points"
        Me.Button4.Texte = Nothing
        '
        'IsBack
        '
        Me.IsBack.Location = New System.Drawing.Point(16, 96)
        Me.IsBack.Name = "IsBack"
        Me.IsBack.Size = New System.Drawing.Size(136, 24)
        Me.IsBack.TabIndex = 83
        Me.IsBack.Text = "Appliquer l'arrière plan"
        '
        'IsLegend
        '
        Me.IsLegend.Location = New System.Drawing.Point(16, 64)
        Me.IsLegend.Name = "IsLegend"
        Me.IsLegend.Size = New System.Drawing.Size(144, 32)
        Me.IsLegend.TabIndex = 82
        Me.IsLegend.Text = "Appliquer la couleur des classes (si analyse)"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(120, 16)
        Me.Label11.TabIndex = 81
        Me.Label11.Text = "Type de densité"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TypeDensite
        '
        Me.TypeDensite.Location = New System.Drawing.Point(16, 32)
        Me.TypeDensite.Name = "TypeDensite"
        Me.TypeDensite.Size = New System.Drawing.Size(144, 22)
        Me.TypeDensite.TabIndex = 80
        '
        'Densite
        '
        Me.Densite.Location = New System.Drawing.Point(16, 136)
        Me.Densite.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Densite.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Densite.Name = "Densite"
        Me.Densite.Size = New System.Drawing.Size(64, 20)
        Me.Densite.TabIndex = 79
        Me.Densite.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(136, 16)
        Me.Label6.TabIndex = 78
        Me.Label6.Text = "Densité (n points = 1)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DiagrammeVSUP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(866, 432)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DiagrammeVSUP"
        Me.Text = "Diagramme"
        Me.PanelControls.ResumeLayout(False)
        Me.VariableSupp.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PSupT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NuageDePoints.ResumeLayout(False)
        CType(Me.Densite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PSupT As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents IsAfficheVal As System.Windows.Forms.CheckBox
    Friend WithEvents IsBack As System.Windows.Forms.CheckBox
    Friend WithEvents IsLegend As System.Windows.Forms.CheckBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TypeDensite As System.Windows.Forms.ComboBox
    Friend WithEvents Densite As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents NuageDePoints As System.Windows.Forms.GroupBox
End Class
End Namespace
