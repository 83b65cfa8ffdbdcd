Namespace Formes.Dessin.Diagrammes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DiagrammeVSUP
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Schemas As Selrazo.Carte.MyControl.MySchemaCouleurControl
    Friend WithEvents HMin As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents IsValueComparable As System.Windows.Forms.CheckBox
    Friend WithEvents IsNotSameHeight As System.Windows.Forms.CheckBox
    Friend WithEvents PanelSymboles As System.Windows.Forms.Panel
    Friend WithEvents ListeEtiquettes As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PanelEtiquettes As System.Windows.Forms.Panel
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    '    Elle peut être modifiée  à l'aide du Concepteur Windows Form.  
    '    Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiagrammeVSUP))
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.VariableSupp = New System.Windows.Forms.GroupBox()
        Me.PanelSymboles = New System.Windows.Forms.Panel()
        Me.ButtonSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ButtonDessinSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelEtiquettes = New System.Windows.Forms.Panel()
        Me.ListeEtiquettes = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.HMin = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MyListe = New Selrazo.Carte.Formes.MyListeVariableCheckCtrl()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Schemas = New Selrazo.Carte.MyControl.MySchemaCouleurControl()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsPositionLibre = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.HMax = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Ep = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.IsNotSameHeight = New System.Windows.Forms.CheckBox()
        Me.IsValueComparable = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        Me.VariableSupp.SuspendLayout()
        Me.PanelSymboles.SuspendLayout()
        Me.PanelEtiquettes.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.HMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsValueComparable)
        Me.PanelControls.Controls.Add(Me.IsNotSameHeight)
        Me.PanelControls.Controls.Add(Me.VariableSupp)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(693, 430)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(560, 390)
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
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(416, 390)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 52
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'VariableSupp
        '
        Me.VariableSupp.BackColor = System.Drawing.Color.Transparent
        Me.VariableSupp.Controls.Add(Me.PanelSymboles)
        Me.VariableSupp.Controls.Add(Me.PanelEtiquettes)
        Me.VariableSupp.Controls.Add(Me.GroupBox2)
        Me.VariableSupp.Controls.Add(Me.HMin)
        Me.VariableSupp.Controls.Add(Me.Label7)
        Me.VariableSupp.Controls.Add(Me.MyListe)
        Me.VariableSupp.Controls.Add(Me.Label5)
        Me.VariableSupp.Controls.Add(Me.Schemas)
        Me.VariableSupp.Controls.Add(Me.Button8)
        Me.VariableSupp.Controls.Add(Me.IsPositionLibre)
        Me.VariableSupp.Controls.Add(Me.Label4)
        Me.VariableSupp.Controls.Add(Me.Button6)
        Me.VariableSupp.Controls.Add(Me.PApercu)
        Me.VariableSupp.Controls.Add(Me.HMax)
        Me.VariableSupp.Controls.Add(Me.Label1)
        Me.VariableSupp.Controls.Add(Me.Ep)
        Me.VariableSupp.Controls.Add(Me.Label3)
        Me.VariableSupp.Location = New System.Drawing.Point(8, 24)
        Me.VariableSupp.Name = "VariableSupp"
        Me.VariableSupp.Size = New System.Drawing.Size(680, 360)
        Me.VariableSupp.TabIndex = 57
        Me.VariableSupp.TabStop = False
        Me.VariableSupp.Text = "Diagrammes des variables supplémentaires"
        '
        'PanelSymboles
        '
        Me.PanelSymboles.Controls.Add(Me.ButtonSymbole)
        Me.PanelSymboles.Controls.Add(Me.ButtonDessinSymbole)
        Me.PanelSymboles.Location = New System.Drawing.Point(341, 260)
        Me.PanelSymboles.Name = "PanelSymboles"
        Me.PanelSymboles.Size = New System.Drawing.Size(139, 92)
        Me.PanelSymboles.TabIndex = 81
        '
        'ButtonSymbole
        '
        Me.ButtonSymbole.Back = Nothing
        Me.ButtonSymbole.Bord = Nothing
        Me.ButtonSymbole.IconFile = "Objects"
        Me.ButtonSymbole.Image = CType(resources.GetObject("ButtonSymbole.Image"), System.Drawing.Image)
        Me.ButtonSymbole.ImageString = "Points"
        Me.ButtonSymbole.IsBack = False
        Me.ButtonSymbole.IsBord = False
        Me.ButtonSymbole.IsTexte = False
        Me.ButtonSymbole.Location = New System.Drawing.Point(3, 3)
        Me.ButtonSymbole.Name = "ButtonSymbole"
        Me.ButtonSymbole.Size = New System.Drawing.Size(128, 40)
        Me.ButtonSymbole.TabIndex = 100
        Me.ButtonSymbole.Text = "Charger un symbole"
        Me.ButtonSymbole.Texte = Nothing
        '
        'ButtonDessinSymbole
        '
        Me.ButtonDessinSymbole.Back = Nothing
        Me.ButtonDessinSymbole.Bord = Nothing
        Me.ButtonDessinSymbole.IconFile = "Objects"
        Me.ButtonDessinSymbole.Image = CType(resources.GetObject("ButtonDessinSymbole.Image"), System.Drawing.Image)
        Me.ButtonDessinSymbole.ImageString = "Points"
        Me.ButtonDessinSymbole.IsBack = False
        Me.ButtonDessinSymbole.IsBord = False
        Me.ButtonDessinSymbole.IsTexte = False
        Me.ButtonDessinSymbole.Location = New System.Drawing.Point(3, 51)
        Me.ButtonDessinSymbole.Name = "ButtonDessinSymbole"
        Me.ButtonDessinSymbole.Size = New System.Drawing.Size(128, 40)
        Me.ButtonDessinSymbole.TabIndex = 101
        Me.ButtonDessinSymbole.Text = "Dessiner un symbole"
        Me.ButtonDessinSymbole.Texte = Nothing
        '
        'PanelEtiquettes
        '
        Me.PanelEtiquettes.Controls.Add(Me.ListeEtiquettes)
        Me.PanelEtiquettes.Controls.Add(Me.Label6)
        Me.PanelEtiquettes.Location = New System.Drawing.Point(342, 206)
        Me.PanelEtiquettes.Name = "PanelEtiquettes"
        Me.PanelEtiquettes.Size = New System.Drawing.Size(138, 78)
        Me.PanelEtiquettes.TabIndex = 82
        '
        'ListeEtiquettes
        '
        Me.ListeEtiquettes.Location = New System.Drawing.Point(3, 22)
        Me.ListeEtiquettes.Name = "ListeEtiquettes"
        Me.ListeEtiquettes.Size = New System.Drawing.Size(128, 22)
        Me.ListeEtiquettes.TabIndex = 113
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(3, 3)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 16)
        Me.Label6.TabIndex = 114
        Me.Label6.Text = "Etiquettes"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button7)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.Button5)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 282)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(316, 72)
        Me.GroupBox2.TabIndex = 109
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Légende des diagrammes"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IconFile = ""
        Me.Button7.ImageString = ""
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
        Me.Button3.IconFile = "BarreChart"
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
        Me.Button5.IconFile = "Legende1"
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
        'HMin
        '
        Me.HMin.Location = New System.Drawing.Point(344, 52)
        Me.HMin.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.HMin.Name = "HMin"
        Me.HMin.Size = New System.Drawing.Size(48, 20)
        Me.HMin.TabIndex = 112
        Me.HMin.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(398, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(82, 20)
        Me.Label7.TabIndex = 111
        Me.Label7.Text = "Hauteur min"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = False
        Me.MyListe.Location = New System.Drawing.Point(6, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe.Size = New System.Drawing.Size(332, 264)
        Me.MyListe.TabIndex = 110
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(478, 200)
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
        Me.Button8.IconFile = ""
        Me.Button8.ImageString = ""
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(344, 128)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(128, 24)
        Me.Button8.TabIndex = 105
        Me.Button8.Text = "Initialiser les positions"
        Me.Button8.Texte = Nothing
        '
        'IsPositionLibre
        '
        Me.IsPositionLibre.Location = New System.Drawing.Point(344, 104)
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
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = ""
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Disques"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(344, 160)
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
        Me.HMax.Location = New System.Drawing.Point(344, 78)
        Me.HMax.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.HMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.HMax.Name = "HMax"
        Me.HMax.Size = New System.Drawing.Size(48, 20)
        Me.HMax.TabIndex = 79
        Me.HMax.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(398, 78)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 20)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Hauteur max"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ep
        '
        Me.Ep.Location = New System.Drawing.Point(344, 24)
        Me.Ep.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Ep.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Ep.Name = "Ep"
        Me.Ep.Size = New System.Drawing.Size(48, 20)
        Me.Ep.TabIndex = 75
        Me.Ep.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(395, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 20)
        Me.Label3.TabIndex = 74
        Me.Label3.Text = "Largeur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        'IsNotSameHeight
        '
        Me.IsNotSameHeight.Location = New System.Drawing.Point(228, 3)
        Me.IsNotSameHeight.Name = "IsNotSameHeight"
        Me.IsNotSameHeight.Size = New System.Drawing.Size(156, 24)
        Me.IsNotSameHeight.TabIndex = 79
        Me.IsNotSameHeight.Text = "Hauteurs indépendantes"
        '
        'IsValueComparable
        '
        Me.IsValueComparable.Location = New System.Drawing.Point(390, 3)
        Me.IsValueComparable.Name = "IsValueComparable"
        Me.IsValueComparable.Size = New System.Drawing.Size(156, 24)
        Me.IsValueComparable.TabIndex = 80
        Me.IsValueComparable.Text = "Valeurs comparables"
        '
        'DiagrammeVSUP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(693, 430)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "DiagrammeVSUP"
        Me.Text = "Diagramme"
        Me.PanelControls.ResumeLayout(False)
        Me.VariableSupp.ResumeLayout(False)
        Me.PanelSymboles.ResumeLayout(False)
        Me.PanelEtiquettes.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.HMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Ep As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    Friend WithEvents HMax As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents VariableSupp As System.Windows.Forms.GroupBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents ButtonSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents ButtonDessinSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents IsPositionLibre As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents MyListe As Selrazo.Carte.Formes.MyListeVariableCheckCtrl
End Class
End Namespace
