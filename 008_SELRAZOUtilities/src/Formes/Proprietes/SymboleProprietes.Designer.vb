Namespace Formes.Proprietes
Partial Class SymboleProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton8 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fichier As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Rotation As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Tension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton15 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton16 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton17 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton18 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton28 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton29 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton30 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents ListGroupes As Selrazo.Windows.Forms.ListView
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Qualite As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton31 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents PPetit As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P16 As System.Windows.Forms.PictureBox
    'Requis par le Concepteur Windows Form
    ''' <summary>
    ''' The editor's content, in PanelControls: the tool buttons (their Tag names the action) in two bands, the drawing
    ''' P, the file, opening and saving buttons, rotation, tension and quality, the lists of items and
    ''' groups, the 32 and 16 pixel previews, the mode label and OK / Annuler.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverButtonBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton1 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton7 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton8 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton9 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton10 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton11 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton12 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton13 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton14 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton15 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton16 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton17 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton18 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton19 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton20 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton21 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton22 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton23 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton24 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton25 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton26 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton27 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton28 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton29 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton30 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton31 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton32 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton33 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton34 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.Button1 = New Selrazo.Windows.Forms.Button()
        Me.Button2 = New Selrazo.Windows.Forms.Button()
        Me.Button3 = New Selrazo.Windows.Forms.Button()
        Me.Button4 = New Selrazo.Windows.Forms.Button()
        Me.Button5 = New Selrazo.Windows.Forms.Button()
        Me.Button6 = New Selrazo.Windows.Forms.Button()
        Me.Button7 = New Selrazo.Windows.Forms.Button()
        Me.Button8 = New Selrazo.Windows.Forms.Button()
        Me.Fermer = New Selrazo.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ListItem = New Selrazo.Windows.Forms.ListView()
        Me.ListGroupes = New Selrazo.Windows.Forms.ListView()
        Me.Rotation = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Tension = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Fichier = New Selrazo.Windows.Forms.TextBox()
        Me.Qualite = New System.Windows.Forms.ComboBox()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.PPetit = New System.Windows.Forms.PictureBox()
        Me.P16 = New System.Windows.Forms.PictureBox()
        Me.SuspendLayout()
        ' Tool bands: drawing and editing tools on the left, shapes and views along the top.
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeDirection = Selrazo.Windows.Forms.HoverButtonBand.HowReorder.Vertical
        Me.HBBand1.Location = New System.Drawing.Point(4, 44)
        Me.HBBand1.Size = New System.Drawing.Size(34, 560)
        Me.HoverButtonBand1.Name = "HoverButtonBand1"
        Me.HoverButtonBand1.AutoArrange = True
        Me.HoverButtonBand1.Location = New System.Drawing.Point(4, 4)
        Me.HoverButtonBand1.Size = New System.Drawing.Size(560, 34)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton1.Tag = "C_NORMAL"
        Me.HoverGradientButton1.ToolTipText = "Sélection"
        Me.HoverGradientButton1.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton2.Tag = "C_DESSIN"
        Me.HoverGradientButton2.ToolTipText = "Dessiner"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton3.Tag = "C_FINALISER"
        Me.HoverGradientButton3.ToolTipText = "Terminer l'item"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton4.Tag = "C_INSERTAV"
        Me.HoverGradientButton4.ToolTipText = "Insérer un point avant"
        Me.HoverGradientButton4.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton5.Tag = "C_INSERTAP"
        Me.HoverGradientButton5.ToolTipText = "Insérer un point après"
        Me.HoverGradientButton5.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton6.Tag = "C_DEPLACER"
        Me.HoverGradientButton6.ToolTipText = "Déplacer un point"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HoverGradientButton7.Name = "HoverGradientButton7"
        Me.HoverGradientButton7.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton7.Tag = "C_SUPPRPT"
        Me.HoverGradientButton7.ToolTipText = "Supprimer un point"
        Me.HoverGradientButton7.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton7)
        Me.HoverGradientButton8.Name = "HoverGradientButton8"
        Me.HoverGradientButton8.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton8.Tag = "C_SUPPRZONE"
        Me.HoverGradientButton8.ToolTipText = "Supprimer l'item"
        Me.HoverGradientButton8.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton8)
        Me.HoverGradientButton9.Name = "HoverGradientButton9"
        Me.HoverGradientButton9.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton9.Tag = "C_TRANSLATER"
        Me.HoverGradientButton9.ToolTipText = "Déplacer l'item"
        Me.HoverGradientButton9.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton9)
        Me.HoverGradientButton10.Name = "HoverGradientButton10"
        Me.HoverGradientButton10.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton10.Tag = "C_INFLATE"
        Me.HoverGradientButton10.ToolTipText = "Redimensionner l'item"
        Me.HoverGradientButton10.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton10)
        Me.HoverGradientButton11.Name = "HoverGradientButton11"
        Me.HoverGradientButton11.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton11.Tag = "C_MAIN"
        Me.HoverGradientButton11.ToolTipText = "Déplacer tout"
        Me.HoverGradientButton11.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton11)
        Me.HoverGradientButton12.Name = "HoverGradientButton12"
        Me.HoverGradientButton12.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton12.Tag = "C_COPIER"
        Me.HoverGradientButton12.ToolTipText = "Copier"
        Me.HoverGradientButton12.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton12)
        Me.HoverGradientButton13.Name = "HoverGradientButton13"
        Me.HoverGradientButton13.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton13.Tag = "C_GROUPER"
        Me.HoverGradientButton13.ToolTipText = "Grouper"
        Me.HoverGradientButton13.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton13)
        Me.HoverGradientButton14.Name = "HoverGradientButton14"
        Me.HoverGradientButton14.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton14.Tag = "C_DISSOCIER"
        Me.HoverGradientButton14.ToolTipText = "Dissocier"
        Me.HoverGradientButton14.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton14)
        Me.HoverGradientButton15.Name = "HoverGradientButton15"
        Me.HoverGradientButton15.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton15.Tag = "C_CLEAR"
        Me.HoverGradientButton15.ToolTipText = "Tout effacer"
        Me.HoverGradientButton15.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton15)
        Me.HoverGradientButton16.Name = "HoverGradientButton16"
        Me.HoverGradientButton16.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton16.Tag = "C_CHARGER"
        Me.HoverGradientButton16.ToolTipText = "Afficher les points"
        Me.HoverGradientButton16.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton16)
        Me.HoverGradientButton17.Name = "HoverGradientButton17"
        Me.HoverGradientButton17.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton17.Tag = "C_DECHARGER"
        Me.HoverGradientButton17.ToolTipText = "Masquer les points"
        Me.HoverGradientButton17.ToolTipActive = True
        Me.HBBand1.Controls.Add(Me.HoverGradientButton17)
        Me.HoverGradientButton18.Name = "HoverGradientButton18"
        Me.HoverGradientButton18.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton18.Tag = "C_ADDPOLY"
        Me.HoverGradientButton18.ToolTipText = "Polygone"
        Me.HoverGradientButton18.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton18)
        Me.HoverGradientButton19.Name = "HoverGradientButton19"
        Me.HoverGradientButton19.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton19.Tag = "C_ADDRESEAU"
        Me.HoverGradientButton19.ToolTipText = "Ligne"
        Me.HoverGradientButton19.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton19)
        Me.HoverGradientButton20.Name = "HoverGradientButton20"
        Me.HoverGradientButton20.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton20.Tag = "C_ADDFLU"
        Me.HoverGradientButton20.ToolTipText = "Flèche"
        Me.HoverGradientButton20.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton20)
        Me.HoverGradientButton21.Name = "HoverGradientButton21"
        Me.HoverGradientButton21.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton21.Tag = "C_ADDRECTANGLE"
        Me.HoverGradientButton21.ToolTipText = "Rectangle"
        Me.HoverGradientButton21.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton21)
        Me.HoverGradientButton22.Name = "HoverGradientButton22"
        Me.HoverGradientButton22.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton22.Tag = "C_ADDELLIPSE"
        Me.HoverGradientButton22.ToolTipText = "Ellipse"
        Me.HoverGradientButton22.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton22)
        Me.HoverGradientButton23.Name = "HoverGradientButton23"
        Me.HoverGradientButton23.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton23.Tag = "C_ADDARC"
        Me.HoverGradientButton23.ToolTipText = "Arc"
        Me.HoverGradientButton23.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton23)
        Me.HoverGradientButton24.Name = "HoverGradientButton24"
        Me.HoverGradientButton24.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton24.Tag = "C_ADDTEXTE"
        Me.HoverGradientButton24.ToolTipText = "Texte"
        Me.HoverGradientButton24.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton24)
        Me.HoverGradientButton25.Name = "HoverGradientButton25"
        Me.HoverGradientButton25.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton25.Tag = "C_ADDIMAGE"
        Me.HoverGradientButton25.ToolTipText = "Image"
        Me.HoverGradientButton25.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton25)
        Me.HoverGradientButton26.Name = "HoverGradientButton26"
        Me.HoverGradientButton26.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton26.Tag = "C_ADDMASQUERECTANGLE"
        Me.HoverGradientButton26.ToolTipText = "Masque rectangle"
        Me.HoverGradientButton26.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton26)
        Me.HoverGradientButton27.Name = "HoverGradientButton27"
        Me.HoverGradientButton27.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton27.Tag = "C_ADDMASQUEELLIPSE"
        Me.HoverGradientButton27.ToolTipText = "Masque ellipse"
        Me.HoverGradientButton27.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton27)
        Me.HoverGradientButton28.Name = "HoverGradientButton28"
        Me.HoverGradientButton28.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton28.Tag = "C_ADDMASQUEPOLY"
        Me.HoverGradientButton28.ToolTipText = "Masque polygone"
        Me.HoverGradientButton28.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton28)
        Me.HoverGradientButton29.Name = "HoverGradientButton29"
        Me.HoverGradientButton29.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton29.Tag = "C_SYMVERT"
        Me.HoverGradientButton29.ToolTipText = "Symétrie verticale"
        Me.HoverGradientButton29.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton29)
        Me.HoverGradientButton30.Name = "HoverGradientButton30"
        Me.HoverGradientButton30.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton30.Tag = "C_SYMHORI"
        Me.HoverGradientButton30.ToolTipText = "Symétrie horizontale"
        Me.HoverGradientButton30.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton30)
        Me.HoverGradientButton31.Name = "HoverGradientButton31"
        Me.HoverGradientButton31.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton31.Tag = "C_LOUPEPLUS"
        Me.HoverGradientButton31.ToolTipText = "Agrandir"
        Me.HoverGradientButton31.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton31)
        Me.HoverGradientButton32.Name = "HoverGradientButton32"
        Me.HoverGradientButton32.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton32.Tag = "C_LOUPEMOINS"
        Me.HoverGradientButton32.ToolTipText = "Réduire"
        Me.HoverGradientButton32.ToolTipActive = True
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton32)
        Me.HoverGradientButton33.Name = "HoverGradientButton33"
        Me.HoverGradientButton33.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton33.ButtonType = Selrazo.Windows.Forms.HoverGradientButton.HoverButtonType.TypeSeparateur
        Me.HBBand1.Controls.Add(Me.HoverGradientButton33)
        Me.HoverGradientButton34.Name = "HoverGradientButton34"
        Me.HoverGradientButton34.Size = New System.Drawing.Size(28, 28)
        Me.HoverGradientButton34.ButtonType = Selrazo.Windows.Forms.HoverGradientButton.HoverButtonType.TypeSeparateur
        Me.HoverButtonBand1.Controls.Add(Me.HoverGradientButton34)
        ' Drawing
        Me.P.Name = "P"
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(44, 44)
        Me.P.Size = New System.Drawing.Size(520, 520)
        Me.P.Cursor = System.Windows.Forms.Cursors.Cross
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(572, 8)
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.Text = "Fichier"
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Location = New System.Drawing.Point(636, 6)
        Me.Fichier.Size = New System.Drawing.Size(250, 22)
        Me.Button2.Name = "Button2"
        Me.Button2.Location = New System.Drawing.Point(572, 34)
        Me.Button2.Size = New System.Drawing.Size(100, 26)
        Me.Button2.Text = "Ouvrir"
        Me.Button7.Name = "Button7"
        Me.Button7.Location = New System.Drawing.Point(678, 34)
        Me.Button7.Size = New System.Drawing.Size(100, 26)
        Me.Button7.Text = "Enregistrer"
        Me.Button3.Name = "Button3"
        Me.Button3.Location = New System.Drawing.Point(784, 34)
        Me.Button3.Size = New System.Drawing.Size(102, 26)
        Me.Button3.Text = "Enregistrer sous"
        Me.Button8.Name = "Button8"
        Me.Button8.Location = New System.Drawing.Point(572, 64)
        Me.Button8.Size = New System.Drawing.Size(150, 26)
        Me.Button8.Text = "Insérer un symbole"
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(572, 100)
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.Text = "Rotation"
        Me.Rotation.Name = "Rotation"
        Me.Rotation.Location = New System.Drawing.Point(636, 98)
        Me.Rotation.Size = New System.Drawing.Size(70, 22)
        Me.Rotation.Maximum = 360
        Me.Rotation.Minimum = -360
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(716, 100)
        Me.Label4.Size = New System.Drawing.Size(60, 20)
        Me.Label4.Text = "Tension"
        Me.Tension.Name = "Tension"
        Me.Tension.Location = New System.Drawing.Point(780, 98)
        Me.Tension.Size = New System.Drawing.Size(70, 22)
        Me.Tension.Maximum = 360
        Me.Tension.Minimum = -360
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(572, 128)
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.Text = "Qualité"
        Me.Qualite.Name = "Qualite"
        Me.Qualite.Location = New System.Drawing.Point(636, 126)
        Me.Qualite.Size = New System.Drawing.Size(214, 22)
        Me.Qualite.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListItem.Name = "ListItem"
        Me.ListItem.Location = New System.Drawing.Point(572, 156)
        Me.ListItem.Size = New System.Drawing.Size(150, 260)
        Me.ListItem.View = System.Windows.Forms.View.Details
        Me.ListItem.FullRowSelect = True
        Me.ListItem.HideSelection = False
        Me.ListGroupes.Name = "ListGroupes"
        Me.ListGroupes.Location = New System.Drawing.Point(730, 156)
        Me.ListGroupes.Size = New System.Drawing.Size(156, 200)
        Me.ListGroupes.View = System.Windows.Forms.View.Details
        Me.ListGroupes.FullRowSelect = True
        Me.ListGroupes.HideSelection = False
        Me.Button5.Name = "Button5"
        Me.Button5.Location = New System.Drawing.Point(572, 420)
        Me.Button5.Size = New System.Drawing.Size(72, 26)
        Me.Button5.Text = "Monter"
        Me.Button6.Name = "Button6"
        Me.Button6.Location = New System.Drawing.Point(650, 420)
        Me.Button6.Size = New System.Drawing.Size(72, 26)
        Me.Button6.Text = "Descendre"
        Me.Button4.Name = "Button4"
        Me.Button4.Location = New System.Drawing.Point(730, 362)
        Me.Button4.Size = New System.Drawing.Size(156, 26)
        Me.Button4.Text = "Propriétés"
        Me.PPetit.Name = "PPetit"
        Me.PPetit.Location = New System.Drawing.Point(572, 456)
        Me.PPetit.Size = New System.Drawing.Size(32, 32)
        Me.PPetit.BackColor = System.Drawing.Color.White
        Me.PPetit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(610, 462)
        Me.Label6.Size = New System.Drawing.Size(60, 20)
        Me.Label6.Text = "32 x 32"
        Me.P16.Name = "P16"
        Me.P16.Location = New System.Drawing.Point(680, 464)
        Me.P16.Size = New System.Drawing.Size(16, 16)
        Me.P16.BackColor = System.Drawing.Color.White
        Me.P16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Name = "Label7"
        Me.Label7.Location = New System.Drawing.Point(702, 462)
        Me.Label7.Size = New System.Drawing.Size(60, 20)
        Me.Label7.Text = "16 x 16"
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(572, 496)
        Me.Label1.Size = New System.Drawing.Size(314, 40)
        Me.Button1.Name = "Button1"
        Me.Button1.Location = New System.Drawing.Point(700, 570)
        Me.Button1.Size = New System.Drawing.Size(90, 28)
        Me.Button1.Text = "OK"
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Location = New System.Drawing.Point(796, 570)
        Me.Fermer.Size = New System.Drawing.Size(90, 28)
        Me.Fermer.Text = "Annuler"
        ' Form
        Me.ClientSize = New System.Drawing.Size(894, 606)
        Me.PanelControls.Controls.AddRange(New System.Windows.Forms.Control() {Me.HoverButtonBand1, Me.HBBand1, Me.P, Me.Label2, Me.Fichier, Me.Button2, Me.Button7, Me.Button3, Me.Button8, Me.Label3, Me.Rotation, Me.Label4, Me.Tension, Me.Label5, Me.Qualite, Me.ListItem, Me.ListGroupes, Me.Button5, Me.Button6, Me.Button4, Me.PPetit, Me.Label6, Me.P16, Me.Label7, Me.Label1, Me.Button1, Me.Fermer})
        Me.Name = "SymboleProprietes"
        Me.Text = "Symbole"
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
