Namespace Formes.Tableaux
Partial Class DessinColonnes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MCCY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCCX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button17 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button18 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button15 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button16 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListFile As Selrazo.Windows.Forms.ListView
    Friend WithEvents Nom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Forms. 
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinColonnes))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ListFile = New Selrazo.Windows.Forms.ListView
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Format = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.LTyp = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.MCCY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.MCCX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.MCY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.MCX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Button17 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button18 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button15 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button16 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.Nom = New Selrazo.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.MCCY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCCX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.ListFile)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.MCCY)
        Me.PanelControls.Controls.Add(Me.MCCX)
        Me.PanelControls.Controls.Add(Me.MCY)
        Me.PanelControls.Controls.Add(Me.MCX)
        Me.PanelControls.Controls.Add(Me.Button17)
        Me.PanelControls.Controls.Add(Me.Button18)
        Me.PanelControls.Controls.Add(Me.Button15)
        Me.PanelControls.Controls.Add(Me.Button16)
        Me.PanelControls.Controls.Add(Me.LTyp)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Format)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(737, 271)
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
        Me.Fermer.Location = New System.Drawing.Point(605, 234)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(128, 33)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'ImageList
        '
        Me.ImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ListFile
        '
        Me.ListFile.BackColor = System.Drawing.Color.White
        Me.ListFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ListFile.FullRowSelect = True
        Me.ListFile.Location = New System.Drawing.Point(3, 3)
        Me.ListFile.Name = "ListFile"
        Me.ListFile.Size = New System.Drawing.Size(426, 227)
        Me.ListFile.SmallImageList = Me.ImageList
        Me.ListFile.TabIndex = 307
        Me.ListFile.View = System.Windows.Forms.View.Details
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.ImageString = "Add"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(5, 235)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(92, 33)
        Me.Button2.TabIndex = 174
        Me.Button2.Text = "Ajouter une colonne"
        Me.Button2.Texte = Nothing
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
        Me.Button7.Location = New System.Drawing.Point(103, 236)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(97, 32)
        Me.Button7.TabIndex = 196
        Me.Button7.Text = "Supprimer la colonne"
        Me.Button7.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(481, 32)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(252, 28)
        Me.Libelle.TabIndex = 199
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(434, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(41, 28)
        Me.Label2.TabIndex = 198
        Me.Label2.Text = "Libellé"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(437, 104)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(100, 40)
        Me.Button6.TabIndex = 222
        Me.Button6.Text = "Texte"
        Me.Button6.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Texte"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(437, 150)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 40)
        Me.Button1.TabIndex = 226
        Me.Button1.Text = "Texte des cellules"
        Me.Button1.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Rafraichir"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(340, 234)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(89, 34)
        Me.Button3.TabIndex = 235
        Me.Button3.Text = "Rafraîchir"
        Me.Button3.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(596, 60)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 236
        Me.Label3.Text = "Format"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Format
        '
        Me.Format.BackColor = System.Drawing.Color.White
        Me.Format.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Format.Lines = New String(-1) {}
        Me.Format.Location = New System.Drawing.Point(596, 76)
        Me.Format.Name = "Format"
        Me.Format.Size = New System.Drawing.Size(137, 24)
        Me.Format.TabIndex = 237
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(434, 60)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 238
        Me.Label4.Text = "Type"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LTyp
        '
        Me.LTyp.Location = New System.Drawing.Point(434, 76)
        Me.LTyp.Name = "LTyp"
        Me.LTyp.Size = New System.Drawing.Size(156, 22)
        Me.LTyp.TabIndex = 239
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(501, 216)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(18, 24)
        Me.Label12.TabIndex = 415
        Me.Label12.Text = "X"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(501, 234)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(18, 24)
        Me.Label13.TabIndex = 414
        Me.Label13.Text = "Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(431, 216)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 24)
        Me.Label10.TabIndex = 413
        Me.Label10.Text = "X"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(431, 234)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 24)
        Me.Label11.TabIndex = 412
        Me.Label11.Text = "Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MCCY
        '
        Me.MCCY.Location = New System.Drawing.Point(525, 240)
        Me.MCCY.Name = "MCCY"
        Me.MCCY.Size = New System.Drawing.Size(40, 20)
        Me.MCCY.TabIndex = 411
        Me.MCCY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCCX
        '
        Me.MCCX.Location = New System.Drawing.Point(525, 220)
        Me.MCCX.Name = "MCCX"
        Me.MCCX.Size = New System.Drawing.Size(40, 20)
        Me.MCCX.TabIndex = 410
        Me.MCCX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCY
        '
        Me.MCY.Location = New System.Drawing.Point(455, 240)
        Me.MCY.Name = "MCY"
        Me.MCY.Size = New System.Drawing.Size(40, 20)
        Me.MCY.TabIndex = 409
        Me.MCY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCX
        '
        Me.MCX.Location = New System.Drawing.Point(455, 220)
        Me.MCX.Name = "MCX"
        Me.MCX.Size = New System.Drawing.Size(40, 20)
        Me.MCX.TabIndex = 408
        Me.MCX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button17
        '
        Me.Button17.Back = Nothing
        Me.Button17.Bord = Nothing
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.ImageString = "Bordures"
        Me.Button17.IsBack = False
        Me.Button17.IsBord = False
        Me.Button17.IsTexte = False
        Me.Button17.Location = New System.Drawing.Point(641, 150)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(92, 40)
        Me.Button17.TabIndex = 407
        Me.Button17.Text = "Bordure des cellules"
        Me.Button17.Texte = Nothing
        '
        'Button18
        '
        Me.Button18.Back = Nothing
        Me.Button18.Bord = Nothing
        Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
        Me.Button18.ImageString = "Polygone"
        Me.Button18.IsBack = False
        Me.Button18.IsBord = False
        Me.Button18.IsTexte = False
        Me.Button18.Location = New System.Drawing.Point(538, 150)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(92, 40)
        Me.Button18.TabIndex = 406
        Me.Button18.Text = "Arrière plan des cellules"
        Me.Button18.Texte = Nothing
        '
        'Button15
        '
        Me.Button15.Back = Nothing
        Me.Button15.Bord = Nothing
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageString = "Bordures"
        Me.Button15.IsBack = False
        Me.Button15.IsBord = False
        Me.Button15.IsTexte = False
        Me.Button15.Location = New System.Drawing.Point(641, 104)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(92, 40)
        Me.Button15.TabIndex = 405
        Me.Button15.Text = "Bordure des entêtes"
        Me.Button15.Texte = Nothing
        '
        'Button16
        '
        Me.Button16.Back = Nothing
        Me.Button16.Bord = Nothing
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.ImageString = "Polygone"
        Me.Button16.IsBack = False
        Me.Button16.IsBord = False
        Me.Button16.IsTexte = False
        Me.Button16.Location = New System.Drawing.Point(538, 104)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(92, 40)
        Me.Button16.TabIndex = 404
        Me.Button16.Text = "Arrière plan des entêtes"
        Me.Button16.Texte = Nothing
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(435, 202)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 14)
        Me.Label5.TabIndex = 416
        Me.Label5.Text = "Colonne"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(481, 6)
        Me.Nom.Multiline = True
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(149, 20)
        Me.Nom.TabIndex = 418
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(434, 6)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 20)
        Me.Label6.TabIndex = 417
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(505, 202)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 15)
        Me.Label1.TabIndex = 419
        Me.Label1.Text = "Cellules"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Up"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(206, 236)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(26, 32)
        Me.Button4.TabIndex = 420
        Me.Button4.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Down"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(238, 236)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(26, 32)
        Me.Button5.TabIndex = 421
        Me.Button5.Texte = Nothing
        '
        'DessinColonnes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(737, 321)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinColonnes"
        Me.Text = "Dessin et gestion des colonnes"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.MCCY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCCX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Format As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LTyp As System.Windows.Forms.ComboBox
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
End Class
End Namespace
