Namespace Formes.Distances
Partial Class DistanceMatrice
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents GrAdresse As System.Windows.Forms.GroupBox
    Friend WithEvents TPays As System.Windows.Forms.ComboBox
    Friend WithEvents TVille As System.Windows.Forms.ComboBox
    Friend WithEvents TCP As System.Windows.Forms.ComboBox
    Friend WithEvents TAdresse As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RAdr As System.Windows.Forms.RadioButton
    Friend WithEvents RVol As System.Windows.Forms.RadioButton
    Friend WithEvents RLoc As System.Windows.Forms.RadioButton
    Friend WithEvents GrLoc As System.Windows.Forms.GroupBox
    Friend WithEvents Pays As System.Windows.Forms.TextBox
    Friend WithEvents Ville As System.Windows.Forms.TextBox
    Friend WithEvents CP As System.Windows.Forms.TextBox
    Friend WithEvents Adresse As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblTransport As System.Windows.Forms.Label
    Friend WithEvents ModeTransport As System.Windows.Forms.ComboBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents GroupDest As System.Windows.Forms.GroupBox
    Friend WithEvents LDest As System.Windows.Forms.Label
    Friend WithEvents GRDest As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ParentDEST As System.Windows.Forms.ComboBox
    Friend WithEvents GroupOrigine As System.Windows.Forms.GroupBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents GRORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ParentORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Fichier As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DistanceMatrice))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.GroupDest = New System.Windows.Forms.GroupBox
        Me.LDest = New System.Windows.Forms.Label
        Me.GRDest = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ParentDEST = New System.Windows.Forms.ComboBox
        Me.GroupOrigine = New System.Windows.Forms.GroupBox
        Me.LORI = New System.Windows.Forms.Label
        Me.GRORI = New System.Windows.Forms.ComboBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.ParentORI = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Fichier = New Selrazo.Windows.Forms.TextBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GrAdresse = New System.Windows.Forms.GroupBox
        Me.TPays = New System.Windows.Forms.ComboBox
        Me.TVille = New System.Windows.Forms.ComboBox
        Me.TCP = New System.Windows.Forms.ComboBox
        Me.TAdresse = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RLoc = New System.Windows.Forms.RadioButton
        Me.RAdr = New System.Windows.Forms.RadioButton
        Me.RVol = New System.Windows.Forms.RadioButton
        Me.GrLoc = New System.Windows.Forms.GroupBox
        Me.Pays = New System.Windows.Forms.TextBox
        Me.Ville = New System.Windows.Forms.TextBox
        Me.CP = New System.Windows.Forms.TextBox
        Me.Adresse = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblTransport = New System.Windows.Forms.Label
        Me.ModeTransport = New System.Windows.Forms.ComboBox
        Me.PanelControls.SuspendLayout()
        Me.GroupDest.SuspendLayout()
        Me.GroupOrigine.SuspendLayout()
        Me.GrAdresse.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GrLoc.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.lblTransport)
        Me.PanelControls.Controls.Add(Me.ModeTransport)
        Me.PanelControls.Controls.Add(Me.GrLoc)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GrAdresse)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Fichier)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.GroupDest)
        Me.PanelControls.Controls.Add(Me.GroupOrigine)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(532, 301)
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
        Me.Button1.Location = New System.Drawing.Point(328, 265)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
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
        Me.Fermer.Location = New System.Drawing.Point(430, 263)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 32)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'GroupDest
        '
        Me.GroupDest.BackColor = System.Drawing.Color.Transparent
        Me.GroupDest.Controls.Add(Me.LDest)
        Me.GroupDest.Controls.Add(Me.GRDest)
        Me.GroupDest.Controls.Add(Me.Label15)
        Me.GroupDest.Controls.Add(Me.ParentDEST)
        Me.GroupDest.Location = New System.Drawing.Point(274, 140)
        Me.GroupDest.Name = "GroupDest"
        Me.GroupDest.Size = New System.Drawing.Size(252, 100)
        Me.GroupDest.TabIndex = 211
        Me.GroupDest.TabStop = False
        Me.GroupDest.Text = "Destination"
        '
        'LDest
        '
        Me.LDest.BackColor = System.Drawing.Color.Transparent
        Me.LDest.Location = New System.Drawing.Point(8, 56)
        Me.LDest.Name = "LDest"
        Me.LDest.Size = New System.Drawing.Size(112, 16)
        Me.LDest.TabIndex = 194
        Me.LDest.Text = "Nom du groupe"
        Me.LDest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRDest
        '
        Me.GRDest.Location = New System.Drawing.Point(8, 72)
        Me.GRDest.Name = "GRDest"
        Me.GRDest.Size = New System.Drawing.Size(238, 22)
        Me.GRDest.TabIndex = 193
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(8, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 16)
        Me.Label15.TabIndex = 192
        Me.Label15.Text = "Type de parent"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentDEST
        '
        Me.ParentDEST.Location = New System.Drawing.Point(8, 32)
        Me.ParentDEST.Name = "ParentDEST"
        Me.ParentDEST.Size = New System.Drawing.Size(238, 22)
        Me.ParentDEST.TabIndex = 191
        '
        'GroupOrigine
        '
        Me.GroupOrigine.BackColor = System.Drawing.Color.Transparent
        Me.GroupOrigine.Controls.Add(Me.LORI)
        Me.GroupOrigine.Controls.Add(Me.GRORI)
        Me.GroupOrigine.Controls.Add(Me.Label16)
        Me.GroupOrigine.Controls.Add(Me.ParentORI)
        Me.GroupOrigine.Location = New System.Drawing.Point(8, 140)
        Me.GroupOrigine.Name = "GroupOrigine"
        Me.GroupOrigine.Size = New System.Drawing.Size(260, 100)
        Me.GroupOrigine.TabIndex = 210
        Me.GroupOrigine.TabStop = False
        Me.GroupOrigine.Text = "Origine"
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(8, 56)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(8, 72)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(246, 22)
        Me.GRORI.TabIndex = 193
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Type de parent"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(8, 32)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(246, 22)
        Me.ParentORI.TabIndex = 191
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 277
        Me.Label1.Text = "Fichier"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Fichier
        '
        Me.Fichier.BackColor = System.Drawing.Color.White
        Me.Fichier.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fichier.Lines = New String(-1) {}
        Me.Fichier.Location = New System.Drawing.Point(8, 24)
        Me.Fichier.Multiline = True
        Me.Fichier.Name = "Fichier"
        Me.Fichier.Size = New System.Drawing.Size(518, 24)
        Me.Fichier.TabIndex = 276
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(430, 0)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 278
        Me.Button2.Text = "Parcourir"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.Texte = Nothing
        '
        'GrAdresse
        '
        Me.GrAdresse.BackColor = System.Drawing.Color.Transparent
        Me.GrAdresse.Controls.Add(Me.TPays)
        Me.GrAdresse.Controls.Add(Me.TVille)
        Me.GrAdresse.Controls.Add(Me.TCP)
        Me.GrAdresse.Controls.Add(Me.TAdresse)
        Me.GrAdresse.Controls.Add(Me.Label4)
        Me.GrAdresse.Controls.Add(Me.Label5)
        Me.GrAdresse.Controls.Add(Me.Label3)
        Me.GrAdresse.Controls.Add(Me.Label2)
        Me.GrAdresse.Location = New System.Drawing.Point(274, 140)
        Me.GrAdresse.Name = "GrAdresse"
        Me.GrAdresse.Size = New System.Drawing.Size(252, 117)
        Me.GrAdresse.TabIndex = 279
        Me.GrAdresse.TabStop = False
        Me.GrAdresse.Text = "Adresse de départ"
        '
        'TPays
        '
        Me.TPays.Location = New System.Drawing.Point(100, 85)
        Me.TPays.Name = "TPays"
        Me.TPays.Size = New System.Drawing.Size(138, 22)
        Me.TPays.TabIndex = 195
        '
        'TVille
        '
        Me.TVille.Location = New System.Drawing.Point(100, 59)
        Me.TVille.Name = "TVille"
        Me.TVille.Size = New System.Drawing.Size(138, 22)
        Me.TVille.TabIndex = 194
        '
        'TCP
        '
        Me.TCP.Location = New System.Drawing.Point(100, 34)
        Me.TCP.Name = "TCP"
        Me.TCP.Size = New System.Drawing.Size(138, 22)
        Me.TCP.TabIndex = 193
        '
        'TAdresse
        '
        Me.TAdresse.Location = New System.Drawing.Point(100, 10)
        Me.TAdresse.Name = "TAdresse"
        Me.TAdresse.Size = New System.Drawing.Size(138, 22)
        Me.TAdresse.TabIndex = 192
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
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Adresse"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RLoc)
        Me.GroupBox1.Controls.Add(Me.RAdr)
        Me.GroupBox1.Controls.Add(Me.RVol)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 54)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(518, 86)
        Me.GroupBox1.TabIndex = 280
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type de recherche"
        '
        'RLoc
        '
        Me.RLoc.AutoSize = True
        Me.RLoc.Location = New System.Drawing.Point(11, 62)
        Me.RLoc.Name = "RLoc"
        Me.RLoc.Size = New System.Drawing.Size(375, 18)
        Me.RLoc.TabIndex = 2
        Me.RLoc.Text = "Recherche de distance entre une adresse et les adresses d'une couche"
        Me.RLoc.UseVisualStyleBackColor = True
        '
        'RAdr
        '
        Me.RAdr.AutoSize = True
        Me.RAdr.Location = New System.Drawing.Point(11, 37)
        Me.RAdr.Name = "RAdr"
        Me.RAdr.Size = New System.Drawing.Size(299, 18)
        Me.RAdr.TabIndex = 1
        Me.RAdr.Text = "Recherche de distance entre les adresses d'une couche"
        Me.RAdr.UseVisualStyleBackColor = True
        '
        'RVol
        '
        Me.RVol.AutoSize = True
        Me.RVol.Checked = True
        Me.RVol.Location = New System.Drawing.Point(11, 13)
        Me.RVol.Name = "RVol"
        Me.RVol.Size = New System.Drawing.Size(217, 18)
        Me.RVol.TabIndex = 0
        Me.RVol.TabStop = True
        Me.RVol.Text = "Distance vol d'oiseau entre les couches"
        Me.RVol.UseVisualStyleBackColor = True
        '
        'GrLoc
        '
        Me.GrLoc.BackColor = System.Drawing.Color.Transparent
        Me.GrLoc.Controls.Add(Me.Pays)
        Me.GrLoc.Controls.Add(Me.Ville)
        Me.GrLoc.Controls.Add(Me.CP)
        Me.GrLoc.Controls.Add(Me.Adresse)
        Me.GrLoc.Controls.Add(Me.Label6)
        Me.GrLoc.Controls.Add(Me.Label7)
        Me.GrLoc.Controls.Add(Me.Label8)
        Me.GrLoc.Controls.Add(Me.Label9)
        Me.GrLoc.Location = New System.Drawing.Point(8, 240)
        Me.GrLoc.Name = "GrLoc"
        Me.GrLoc.Size = New System.Drawing.Size(260, 117)
        Me.GrLoc.TabIndex = 281
        Me.GrLoc.TabStop = False
        Me.GrLoc.Text = "Localisation"
        '
        'Pays
        '
        Me.Pays.Location = New System.Drawing.Point(79, 91)
        Me.Pays.Name = "Pays"
        Me.Pays.Size = New System.Drawing.Size(167, 20)
        Me.Pays.TabIndex = 16
        '
        'Ville
        '
        Me.Ville.Location = New System.Drawing.Point(79, 67)
        Me.Ville.Name = "Ville"
        Me.Ville.Size = New System.Drawing.Size(167, 20)
        Me.Ville.TabIndex = 15
        '
        'CP
        '
        Me.CP.Location = New System.Drawing.Point(79, 43)
        Me.CP.Name = "CP"
        Me.CP.Size = New System.Drawing.Size(76, 20)
        Me.CP.TabIndex = 14
        '
        'Adresse
        '
        Me.Adresse.Location = New System.Drawing.Point(79, 19)
        Me.Adresse.Name = "Adresse"
        Me.Adresse.Size = New System.Drawing.Size(167, 20)
        Me.Adresse.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(5, 93)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "Pays"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(5, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(68, 16)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Ville"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(2, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(71, 16)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Code Postal"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(2, 23)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(71, 16)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Adresse"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTransport
        '
        Me.lblTransport.Location = New System.Drawing.Point(271, 309)
        Me.lblTransport.Name = "lblTransport"
        Me.lblTransport.Size = New System.Drawing.Size(177, 16)
        Me.lblTransport.TabIndex = 283
        Me.lblTransport.Text = "Mode de transport"
        Me.lblTransport.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ModeTransport
        '
        Me.ModeTransport.FormattingEnabled = True
        Me.ModeTransport.Location = New System.Drawing.Point(274, 328)
        Me.ModeTransport.Name = "ModeTransport"
        Me.ModeTransport.Size = New System.Drawing.Size(204, 22)
        Me.ModeTransport.TabIndex = 282
        '
        'DistanceMatrice
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(532, 351)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DistanceMatrice"
        Me.Text = "Matrice des distances"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupDest.ResumeLayout(False)
        Me.GroupOrigine.ResumeLayout(False)
        Me.GrAdresse.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GrLoc.ResumeLayout(False)
        Me.GrLoc.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
