Namespace Formes.Proprietes
Partial Class BordReseau
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Supprime la mémoire utilisée par les formulaires
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.

    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BordReseau))
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.P = New System.Windows.Forms.PictureBox
        Me.Ep1 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.DashStyle = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Tension = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Opacite = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.P2 = New System.Windows.Forms.PictureBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Esp1 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label8 = New System.Windows.Forms.Label
        Me.Esp2 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.Ep2 = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.EspT = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.LongT = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Pointille = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.IsBord = New System.Windows.Forms.CheckBox
        Me.SchCoul = New SELRAZO.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.NomFic = New SELRAZO.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EspT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LongT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.IsBord)
        Me.PanelControls.Controls.Add(Me.Pointille)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.LongT)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.EspT)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Esp2)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Ep2)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Esp1)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.P2)
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.DashStyle)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Tension)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Ep1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(484, 276)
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
        Me.Button1.Location = New System.Drawing.Point(287, 292)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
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
        Me.Button2.Location = New System.Drawing.Point(375, 292)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Black
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(89, 125)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(24, 24)
        Me.P.TabIndex = 80
        Me.P.TabStop = False
        '
        'Ep1
        '
        Me.Ep1.Location = New System.Drawing.Point(81, 77)
        Me.Ep1.Name = "Ep1"
        Me.Ep1.Size = New System.Drawing.Size(40, 20)
        Me.Ep1.TabIndex = 79
        Me.Ep1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(9, 125)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "Couleur 1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(9, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 81
        Me.Label2.Text = "Epaisseur 1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DashStyle
        '
        Me.DashStyle.Location = New System.Drawing.Point(25, 285)
        Me.DashStyle.Name = "DashStyle"
        Me.DashStyle.Size = New System.Drawing.Size(216, 22)
        Me.DashStyle.TabIndex = 197
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(25, 269)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 16)
        Me.Label3.TabIndex = 196
        Me.Label3.Text = "Style du trait"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tension
        '
        Me.Tension.Location = New System.Drawing.Point(193, 205)
        Me.Tension.Name = "Tension"
        Me.Tension.Size = New System.Drawing.Size(48, 20)
        Me.Tension.TabIndex = 194
        Me.Tension.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(121, 205)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 16)
        Me.Label4.TabIndex = 193
        Me.Label4.Text = "Tension"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(247, 50)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 16)
        Me.Label14.TabIndex = 199
        Me.Label14.Text = "Aperçu"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(247, 66)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(232, 207)
        Me.PApercu.TabIndex = 198
        Me.PApercu.TabStop = False
        '
        'Opacite
        '
        Me.Opacite.Location = New System.Drawing.Point(81, 205)
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Size = New System.Drawing.Size(40, 20)
        Me.Opacite.TabIndex = 220
        Me.Opacite.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(1, 205)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 24)
        Me.Label5.TabIndex = 219
        Me.Label5.Text = "Opacité (pct)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(137, 125)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.TabIndex = 222
        Me.Label6.Text = "Couleur 2"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.Black
        Me.P2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P2.Location = New System.Drawing.Point(209, 125)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(24, 24)
        Me.P2.TabIndex = 221
        Me.P2.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(9, 101)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 224
        Me.Label7.Text = "Espace 1"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Esp1
        '
        Me.Esp1.Location = New System.Drawing.Point(81, 101)
        Me.Esp1.Name = "Esp1"
        Me.Esp1.Size = New System.Drawing.Size(40, 20)
        Me.Esp1.TabIndex = 223
        Me.Esp1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(129, 101)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 228
        Me.Label8.Text = "Espace 2"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Esp2
        '
        Me.Esp2.Location = New System.Drawing.Point(201, 101)
        Me.Esp2.Name = "Esp2"
        Me.Esp2.Size = New System.Drawing.Size(40, 20)
        Me.Esp2.TabIndex = 227
        Me.Esp2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(129, 77)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 226
        Me.Label9.Text = "Epaisseur 2"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ep2
        '
        Me.Ep2.Location = New System.Drawing.Point(201, 77)
        Me.Ep2.Name = "Ep2"
        Me.Ep2.Size = New System.Drawing.Size(40, 20)
        Me.Ep2.TabIndex = 225
        Me.Ep2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(17, 173)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 24)
        Me.Label10.TabIndex = 230
        Me.Label10.Text = "Espace tirets"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'EspT
        '
        Me.EspT.Location = New System.Drawing.Point(81, 173)
        Me.EspT.Name = "EspT"
        Me.EspT.Size = New System.Drawing.Size(40, 20)
        Me.EspT.TabIndex = 229
        Me.EspT.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(137, 173)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 24)
        Me.Label11.TabIndex = 232
        Me.Label11.Text = "Longueur tirets"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LongT
        '
        Me.LongT.Location = New System.Drawing.Point(201, 173)
        Me.LongT.Name = "LongT"
        Me.LongT.Size = New System.Drawing.Size(40, 20)
        Me.LongT.TabIndex = 231
        Me.LongT.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Pointille
        '
        Me.Pointille.Location = New System.Drawing.Point(25, 245)
        Me.Pointille.Name = "Pointille"
        Me.Pointille.Size = New System.Drawing.Size(128, 22)
        Me.Pointille.TabIndex = 234
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(25, 229)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(160, 16)
        Me.Label12.TabIndex = 233
        Me.Label12.Text = "Type de pointillés"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsBord
        '
        Me.IsBord.BackColor = System.Drawing.Color.Transparent
        Me.IsBord.Location = New System.Drawing.Point(16, 8)
        Me.IsBord.Name = "IsBord"
        Me.IsBord.Size = New System.Drawing.Size(168, 16)
        Me.IsBord.TabIndex = 235
        Me.IsBord.Text = "Afficher le dessin"
        Me.IsBord.UseVisualStyleBackColor = False
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(177, 23)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(117, 22)
        Me.SchCoul.TabIndex = 252
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(178, 7)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(150, 16)
        Me.Label20.TabIndex = 251
        Me.Label20.Text = "Bordures prédéfinies"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(297, 23)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(83, 22)
        Me.NomFic.TabIndex = 321
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(318, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 16)
        Me.Label16.TabIndex = 320
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Creer"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(386, 6)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(93, 24)
        Me.Button5.TabIndex = 319
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(386, 33)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(92, 24)
        Me.Button7.TabIndex = 322
        Me.Button7.Text = "Supprimer"
        Me.Button7.Texte = Nothing
        '
        'BordReseau
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(484, 326)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "BordReseau"
        Me.Text = "Bordure"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EspT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LongT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
