Namespace Formes.Proprietes
Partial Class BordReseau
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents P As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents P2 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DashStyle As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Opacite As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Tension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Ep1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Esp1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Esp2 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Ep2 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents EspT As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents LongT As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Pointille As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents IsBord As System.Windows.Forms.CheckBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BordReseau))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Ep1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DashStyle = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Tension = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.Opacite = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Esp1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Esp2 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Ep2 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.EspT = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LongT = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Pointille = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.IsBord = New System.Windows.Forms.CheckBox()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.Ep1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EspT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LongT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.P2)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.IsBord)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Esp2)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Ep2)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Esp1)
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Tension)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Ep1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(465, 334)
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
        Me.Button1.Location = New System.Drawing.Point(287, 301)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 30)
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
        Me.Button2.Location = New System.Drawing.Point(375, 301)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 30)
        Me.Button2.TabIndex = 6
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Ep1
        '
        Me.Ep1.Location = New System.Drawing.Point(114, 93)
        Me.Ep1.Name = "Ep1"
        Me.Ep1.Size = New System.Drawing.Size(40, 20)
        Me.Ep1.TabIndex = 79
        Me.Ep1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(111, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 16)
        Me.Label2.TabIndex = 81
        Me.Label2.Text = "Epaisseur 1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DashStyle
        '
        Me.DashStyle.Location = New System.Drawing.Point(140, 32)
        Me.DashStyle.Name = "DashStyle"
        Me.DashStyle.Size = New System.Drawing.Size(123, 22)
        Me.DashStyle.TabIndex = 197
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(140, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 16)
        Me.Label3.TabIndex = 196
        Me.Label3.Text = "Style du trait"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tension
        '
        Me.Tension.Location = New System.Drawing.Point(407, 36)
        Me.Tension.Name = "Tension"
        Me.Tension.Size = New System.Drawing.Size(48, 20)
        Me.Tension.TabIndex = 194
        Me.Tension.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(406, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.TabIndex = 193
        Me.Label4.Text = "Tension"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(9, 197)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(446, 103)
        Me.PApercu.TabIndex = 198
        Me.PApercu.TabStop = False
        '
        'Opacite
        '
        Me.Opacite.Location = New System.Drawing.Point(321, 36)
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Size = New System.Drawing.Size(64, 20)
        Me.Opacite.TabIndex = 220
        Me.Opacite.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(318, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 17)
        Me.Label5.TabIndex = 219
        Me.Label5.Text = "Opacité (pct)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(181, 77)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 224
        Me.Label7.Text = "Espace 1"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Esp1
        '
        Me.Esp1.Location = New System.Drawing.Point(191, 93)
        Me.Esp1.Name = "Esp1"
        Me.Esp1.Size = New System.Drawing.Size(40, 20)
        Me.Esp1.TabIndex = 223
        Me.Esp1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(412, 77)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(64, 16)
        Me.Label8.TabIndex = 228
        Me.Label8.Text = "Espace 2"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Esp2
        '
        Me.Esp2.Location = New System.Drawing.Point(415, 93)
        Me.Esp2.Name = "Esp2"
        Me.Esp2.Size = New System.Drawing.Size(40, 20)
        Me.Esp2.TabIndex = 227
        Me.Esp2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(342, 77)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 226
        Me.Label9.Text = "Epaisseur 2"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Ep2
        '
        Me.Ep2.Location = New System.Drawing.Point(345, 93)
        Me.Ep2.Name = "Ep2"
        Me.Ep2.Size = New System.Drawing.Size(40, 20)
        Me.Ep2.TabIndex = 225
        Me.Ep2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(268, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(85, 17)
        Me.Label10.TabIndex = 230
        Me.Label10.Text = "Espace tirets"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'EspT
        '
        Me.EspT.Location = New System.Drawing.Point(271, 32)
        Me.EspT.Name = "EspT"
        Me.EspT.Size = New System.Drawing.Size(40, 20)
        Me.EspT.TabIndex = 229
        Me.EspT.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(354, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(85, 19)
        Me.Label11.TabIndex = 232
        Me.Label11.Text = "Longueur tirets"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LongT
        '
        Me.LongT.Location = New System.Drawing.Point(357, 32)
        Me.LongT.Name = "LongT"
        Me.LongT.Size = New System.Drawing.Size(40, 20)
        Me.LongT.TabIndex = 231
        Me.LongT.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Pointille
        '
        Me.Pointille.Location = New System.Drawing.Point(6, 32)
        Me.Pointille.Name = "Pointille"
        Me.Pointille.Size = New System.Drawing.Size(128, 22)
        Me.Pointille.TabIndex = 234
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(6, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 16)
        Me.Label12.TabIndex = 233
        Me.Label12.Text = "Type de pointillés"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsBord
        '
        Me.IsBord.BackColor = System.Drawing.Color.Transparent
        Me.IsBord.Location = New System.Drawing.Point(9, 306)
        Me.IsBord.Name = "IsBord"
        Me.IsBord.Size = New System.Drawing.Size(168, 16)
        Me.IsBord.TabIndex = 235
        Me.IsBord.Text = "Afficher le bord"
        Me.IsBord.UseVisualStyleBackColor = False
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(9, 29)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(117, 22)
        Me.SchCoul.TabIndex = 252
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(10, 13)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(116, 16)
        Me.Label20.TabIndex = 251
        Me.Label20.Text = "Bords prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(129, 29)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(83, 22)
        Me.NomFic.TabIndex = 321
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(132, 10)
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
        Me.Button5.ImageString = "Add"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(218, 12)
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
        Me.Button7.Location = New System.Drawing.Point(218, 39)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(92, 24)
        Me.Button7.TabIndex = 322
        Me.Button7.Text = "Supprimer"
        Me.Button7.Texte = Nothing
        '
        'P
        '
        Me.P.Back = Nothing
        Me.P.Bord = Nothing
        Me.P.IsBack = False
        Me.P.IsBord = True
        Me.P.IsTexte = False
        Me.P.Location = New System.Drawing.Point(9, 77)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(96, 36)
        Me.P.TabIndex = 323
        Me.P.Text = "Couleur 1"
        Me.P.Texte = Nothing
        '
        'P2
        '
        Me.P2.Back = Nothing
        Me.P2.Bord = Nothing
        Me.P2.IsBack = False
        Me.P2.IsBord = True
        Me.P2.IsTexte = False
        Me.P2.Location = New System.Drawing.Point(240, 77)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(96, 36)
        Me.P2.TabIndex = 324
        Me.P2.Text = "Couleur 2"
        Me.P2.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Pointille)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.DashStyle)
        Me.GroupBox1.Controls.Add(Me.EspT)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.LongT)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 119)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(446, 75)
        Me.GroupBox1.TabIndex = 325
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Style et pointillés"
        '
        'BordReseau
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(465, 334)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "BordReseau"
        Me.Text = "Bordure"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Ep1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Esp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Ep2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EspT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LongT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
