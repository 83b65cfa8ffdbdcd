Namespace Formes.Dessin.Icones
    Partial Class DessinIcones

        'Surcharge de la methode Dispose, utilisee pour supprimer toutes ressources allouees utilisees.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
        Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
        Friend WithEvents SelGR As Label
        Friend WithEvents Label5 As Label
        Friend WithEvents AddGR As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Label2 As Label
        Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
        Friend WithEvents Label20 As Label
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents GroupBox2 As GroupBox
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Public WithEvents Fic As Selrazo.Windows.Forms.TextBox
        Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
        Friend WithEvents Label1 As Label
        Friend WithEvents Label3 As Label
        Friend WithEvents Label4 As Label
        Friend WithEvents Label6 As Label
        Friend WithEvents IsDrawOnlyIntersect As CheckBox
        Friend WithEvents IsLegend As CheckBox
        Public WithEvents FiltreValue As Selrazo.Windows.Forms.TextBox
        Friend WithEvents FiltreOp As ComboBox
        Public WithEvents FiltreVar As Selrazo.Windows.Forms.TextBox
        Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
        Friend WithEvents Label9 As Label
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents P As PictureBox
        Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
        Friend WithEvents GroupBox1 As GroupBox
        Friend WithEvents H As Selrazo.Windows.Forms.MyNumericUpDown
        Friend WithEvents L As Selrazo.Windows.Forms.MyNumericUpDown
        Friend WithEvents Label10 As Label
        Friend WithEvents Label11 As Label
        Friend WithEvents Label7 As Label
        Friend WithEvents GroupBox4 As GroupBox
        Friend WithEvents Dispo As PictureBox
        Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
        Friend WithEvents Pos As Label
        Friend WithEvents Pas As Selrazo.Windows.Forms.MyNumericUpDown
        Friend WithEvents Label8 As Label
        Friend WithEvents IconeDest As ComboBox
        Friend WithEvents Label12 As Label
        Friend WithEvents LabNomGroupe As Label
        Friend WithEvents NomGroupe As ComboBox
        Friend WithEvents GroupBox5 As GroupBox
        Friend WithEvents CDCol As ColorDialog
        Friend WithEvents PTrans As PictureBox
        Friend WithEvents TransIcone As Selrazo.Windows.Forms.Button
        Friend WithEvents IsTransparent As CheckBox
        Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
        Friend WithEvents Label13 As Label

        'Requise par le Concepteur Windows Forms
        Private components As System.ComponentModel.IContainer


        'REMARQUE : la procedure suivante est exigee par le Concepteur Windows Forms
        'Elle peut etre modifiee en utilisant le Concepteur Windows Forms.  
        'Ne la modifiez pas avec l'editeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinIcones))
            Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button10 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.SelGR = New System.Windows.Forms.Label
            Me.Label5 = New System.Windows.Forms.Label
            Me.AddGR = New SELRAZO.Windows.Forms.TextBox
            Me.Label2 = New System.Windows.Forms.Label
            Me.ListeGR = New System.Windows.Forms.ComboBox
            Me.Label20 = New System.Windows.Forms.Label
            Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.GroupBox2 = New System.Windows.Forms.GroupBox
            Me.GroupBox5 = New System.Windows.Forms.GroupBox
            Me.Opac = New SELRAZO.Windows.Forms.MyNumericUpDown
            Me.Label13 = New System.Windows.Forms.Label
            Me.TransIcone = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.PTrans = New System.Windows.Forms.PictureBox
            Me.IsTransparent = New System.Windows.Forms.CheckBox
            Me.NomGroupe = New System.Windows.Forms.ComboBox
            Me.LabNomGroupe = New System.Windows.Forms.Label
            Me.IconeDest = New System.Windows.Forms.ComboBox
            Me.Label12 = New System.Windows.Forms.Label
            Me.Label7 = New System.Windows.Forms.Label
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.H = New SELRAZO.Windows.Forms.MyNumericUpDown
            Me.L = New SELRAZO.Windows.Forms.MyNumericUpDown
            Me.Label10 = New System.Windows.Forms.Label
            Me.Label11 = New System.Windows.Forms.Label
            Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.P = New System.Windows.Forms.PictureBox
            Me.Label9 = New System.Windows.Forms.Label
            Me.GroupBox3 = New System.Windows.Forms.GroupBox
            Me.Label1 = New System.Windows.Forms.Label
            Me.FiltreValue = New SELRAZO.Windows.Forms.TextBox
            Me.FiltreOp = New System.Windows.Forms.ComboBox
            Me.Label3 = New System.Windows.Forms.Label
            Me.Label4 = New System.Windows.Forms.Label
            Me.FiltreVar = New SELRAZO.Windows.Forms.TextBox
            Me.Label6 = New System.Windows.Forms.Label
            Me.ListVar = New SELRAZO.Windows.Forms.ListView
            Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Fic = New SELRAZO.Windows.Forms.TextBox
            Me.IsDrawOnlyIntersect = New System.Windows.Forms.CheckBox
            Me.IsLegend = New System.Windows.Forms.CheckBox
            Me.Button9 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.GroupBox4 = New System.Windows.Forms.GroupBox
            Me.Pas = New SELRAZO.Windows.Forms.MyNumericUpDown
            Me.Label8 = New System.Windows.Forms.Label
            Me.Pos = New System.Windows.Forms.Label
            Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Dispo = New System.Windows.Forms.PictureBox
            Me.CDCol = New System.Windows.Forms.ColorDialog
            Me.GroupBox2.SuspendLayout()
            Me.GroupBox5.SuspendLayout()
            CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.GroupBox1.SuspendLayout()
            CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.GroupBox3.SuspendLayout()
            Me.GroupBox4.SuspendLayout()
            CType(Me.Pas, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'Fermer
            '
            Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
            Me.Fermer.ImageString = "Valider"
            Me.Fermer.Location = New System.Drawing.Point(664, 480)
            Me.Fermer.Name = "Fermer"
            Me.Fermer.Size = New System.Drawing.Size(96, 24)
            Me.Fermer.TabIndex = 191
            Me.Fermer.Text = "Fermer"
            '
            'Button10
            '
            Me.Button10.Location = New System.Drawing.Point(184, 48)
            Me.Button10.Name = "Button10"
            Me.Button10.Size = New System.Drawing.Size(120, 24)
            Me.Button10.TabIndex = 218
            Me.Button10.Text = "Renommer un groupe"
            '
            'Button6
            '
            Me.Button6.Location = New System.Drawing.Point(184, 16)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(120, 24)
            Me.Button6.TabIndex = 217
            Me.Button6.Text = "Supprimer un groupe"
            '
            'SelGR
            '
            Me.SelGR.BackColor = System.Drawing.Color.Transparent
            Me.SelGR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.SelGR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SelGR.Location = New System.Drawing.Point(184, 96)
            Me.SelGR.Name = "SelGR"
            Me.SelGR.Size = New System.Drawing.Size(272, 24)
            Me.SelGR.TabIndex = 216
            Me.SelGR.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.Transparent
            Me.Label5.Location = New System.Drawing.Point(184, 80)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(136, 16)
            Me.Label5.TabIndex = 215
            Me.Label5.Text = "Groupe sélectionné"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'AddGR
            '
            Me.AddGR.BackColor = System.Drawing.Color.White
            Me.AddGR.ForeColor = System.Drawing.SystemColors.WindowText
            Me.AddGR.Lines = New String(-1) {}
            Me.AddGR.Location = New System.Drawing.Point(8, 64)
            Me.AddGR.Name = "AddGR"
            Me.AddGR.Size = New System.Drawing.Size(144, 25)
            Me.AddGR.TabIndex = 214
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Transparent
            Me.Label2.Location = New System.Drawing.Point(8, 48)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(136, 16)
            Me.Label2.TabIndex = 213
            Me.Label2.Text = "Groupe d'icônes à ajouter"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'ListeGR
            '
            Me.ListeGR.Location = New System.Drawing.Point(8, 24)
            Me.ListeGR.Name = "ListeGR"
            Me.ListeGR.Size = New System.Drawing.Size(168, 22)
            Me.ListeGR.TabIndex = 212
            '
            'Label20
            '
            Me.Label20.BackColor = System.Drawing.Color.Transparent
            Me.Label20.Location = New System.Drawing.Point(8, 8)
            Me.Label20.Name = "Label20"
            Me.Label20.Size = New System.Drawing.Size(176, 16)
            Me.Label20.TabIndex = 211
            Me.Label20.Text = "Liste des groupes d'icônes"
            Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(8, 96)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(144, 24)
            Me.Button1.TabIndex = 210
            Me.Button1.Text = "Ajouter un groupe"
            '
            'GroupBox2
            '
            Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
            Me.GroupBox2.Controls.Add(Me.GroupBox5)
            Me.GroupBox2.Controls.Add(Me.NomGroupe)
            Me.GroupBox2.Controls.Add(Me.LabNomGroupe)
            Me.GroupBox2.Controls.Add(Me.IconeDest)
            Me.GroupBox2.Controls.Add(Me.Label12)
            Me.GroupBox2.Controls.Add(Me.Label7)
            Me.GroupBox2.Controls.Add(Me.GroupBox1)
            Me.GroupBox2.Controls.Add(Me.Button3)
            Me.GroupBox2.Controls.Add(Me.P)
            Me.GroupBox2.Controls.Add(Me.Label9)
            Me.GroupBox2.Controls.Add(Me.GroupBox3)
            Me.GroupBox2.Controls.Add(Me.Button2)
            Me.GroupBox2.Controls.Add(Me.Fic)
            Me.GroupBox2.Location = New System.Drawing.Point(8, 136)
            Me.GroupBox2.Name = "GroupBox2"
            Me.GroupBox2.Size = New System.Drawing.Size(456, 368)
            Me.GroupBox2.TabIndex = 219
            Me.GroupBox2.TabStop = False
            Me.GroupBox2.Text = "Propriétés du groupe d'icônes sélectionné"
            '
            'GroupBox5
            '
            Me.GroupBox5.Controls.Add(Me.Opac)
            Me.GroupBox5.Controls.Add(Me.Label13)
            Me.GroupBox5.Controls.Add(Me.TransIcone)
            Me.GroupBox5.Controls.Add(Me.PTrans)
            Me.GroupBox5.Controls.Add(Me.IsTransparent)
            Me.GroupBox5.Location = New System.Drawing.Point(296, 16)
            Me.GroupBox5.Name = "GroupBox5"
            Me.GroupBox5.Size = New System.Drawing.Size(144, 104)
            Me.GroupBox5.TabIndex = 224
            Me.GroupBox5.TabStop = False
            Me.GroupBox5.Text = "Transparence"
            '
            'Opac
            '
            Me.Opac.Location = New System.Drawing.Point(80, 80)
            Me.Opac.Name = "Opac"
            Me.Opac.Size = New System.Drawing.Size(56, 20)
            Me.Opac.TabIndex = 229
            Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
            '
            'Label13
            '
            Me.Label13.BackColor = System.Drawing.Color.Transparent
            Me.Label13.Location = New System.Drawing.Point(8, 80)
            Me.Label13.Name = "Label13"
            Me.Label13.Size = New System.Drawing.Size(56, 16)
            Me.Label13.TabIndex = 228
            Me.Label13.Text = "Opacité"
            Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'TransIcone
            '
            Me.TransIcone.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.TransIcone.Location = New System.Drawing.Point(16, 40)
            Me.TransIcone.Name = "TransIcone"
            Me.TransIcone.Size = New System.Drawing.Size(68, 32)
            Me.TransIcone.TabIndex = 227
            Me.TransIcone.Text = "Choisir sur l'icône"
            '
            'PTrans
            '
            Me.PTrans.BackColor = System.Drawing.Color.Black
            Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.PTrans.Location = New System.Drawing.Point(104, 48)
            Me.PTrans.Name = "PTrans"
            Me.PTrans.Size = New System.Drawing.Size(24, 24)
            Me.PTrans.TabIndex = 226
            Me.PTrans.TabStop = False
            '
            'IsTransparent
            '
            Me.IsTransparent.BackColor = System.Drawing.Color.Transparent
            Me.IsTransparent.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsTransparent.Location = New System.Drawing.Point(24, 16)
            Me.IsTransparent.Name = "IsTransparent"
            Me.IsTransparent.Size = New System.Drawing.Size(104, 16)
            Me.IsTransparent.TabIndex = 224
            Me.IsTransparent.Text = "Transparence"
            Me.IsTransparent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'NomGroupe
            '
            Me.NomGroupe.Location = New System.Drawing.Point(152, 32)
            Me.NomGroupe.Name = "NomGroupe"
            Me.NomGroupe.Size = New System.Drawing.Size(128, 22)
            Me.NomGroupe.TabIndex = 220
            '
            'LabNomGroupe
            '
            Me.LabNomGroupe.BackColor = System.Drawing.Color.Transparent
            Me.LabNomGroupe.Location = New System.Drawing.Point(152, 16)
            Me.LabNomGroupe.Name = "LabNomGroupe"
            Me.LabNomGroupe.Size = New System.Drawing.Size(152, 16)
            Me.LabNomGroupe.TabIndex = 219
            Me.LabNomGroupe.Text = "Nom du groupe d'objets"
            Me.LabNomGroupe.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'IconeDest
            '
            Me.IconeDest.Location = New System.Drawing.Point(8, 32)
            Me.IconeDest.Name = "IconeDest"
            Me.IconeDest.Size = New System.Drawing.Size(136, 22)
            Me.IconeDest.TabIndex = 218
            '
            'Label12
            '
            Me.Label12.BackColor = System.Drawing.Color.Transparent
            Me.Label12.Location = New System.Drawing.Point(8, 16)
            Me.Label12.Name = "Label12"
            Me.Label12.Size = New System.Drawing.Size(144, 16)
            Me.Label12.TabIndex = 217
            Me.Label12.Text = "Objets associés aux icônes"
            Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Label7
            '
            Me.Label7.BackColor = System.Drawing.Color.Transparent
            Me.Label7.Location = New System.Drawing.Point(8, 56)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(64, 16)
            Me.Label7.TabIndex = 216
            Me.Label7.Text = "Fichier"
            Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'GroupBox1
            '
            Me.GroupBox1.Controls.Add(Me.H)
            Me.GroupBox1.Controls.Add(Me.L)
            Me.GroupBox1.Controls.Add(Me.Label10)
            Me.GroupBox1.Controls.Add(Me.Label11)
            Me.GroupBox1.Location = New System.Drawing.Point(296, 120)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(144, 80)
            Me.GroupBox1.TabIndex = 215
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "Taille"
            '
            'H
            '
            Me.H.Location = New System.Drawing.Point(80, 48)
            Me.H.Maximum = New Decimal(New Integer() {96, 0, 0, 0})
            Me.H.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.H.Name = "H"
            Me.H.Size = New System.Drawing.Size(56, 20)
            Me.H.TabIndex = 215
            Me.H.Value = New Decimal(New Integer() {16, 0, 0, 0})
            '
            'L
            '
            Me.L.Location = New System.Drawing.Point(80, 24)
            Me.L.Maximum = New Decimal(New Integer() {96, 0, 0, 0})
            Me.L.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
            Me.L.Name = "L"
            Me.L.Size = New System.Drawing.Size(56, 20)
            Me.L.TabIndex = 214
            Me.L.Value = New Decimal(New Integer() {16, 0, 0, 0})
            '
            'Label10
            '
            Me.Label10.BackColor = System.Drawing.Color.Transparent
            Me.Label10.Location = New System.Drawing.Point(8, 48)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(56, 16)
            Me.Label10.TabIndex = 213
            Me.Label10.Text = "Hauteur"
            Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label11
            '
            Me.Label11.BackColor = System.Drawing.Color.Transparent
            Me.Label11.Location = New System.Drawing.Point(8, 24)
            Me.Label11.Name = "Label11"
            Me.Label11.Size = New System.Drawing.Size(56, 16)
            Me.Label11.TabIndex = 212
            Me.Label11.Text = "Largeur"
            Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button3
            '
            Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.ImageString = "ValiderVert"
            Me.Button3.Location = New System.Drawing.Point(352, 336)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(88, 24)
            Me.Button3.TabIndex = 214
            Me.Button3.Text = "Appliquer"
            '
            'P
            '
            Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.P.Location = New System.Drawing.Point(296, 216)
            Me.P.Name = "P"
            Me.P.Size = New System.Drawing.Size(152, 112)
            Me.P.TabIndex = 213
            Me.P.TabStop = False
            '
            'Label9
            '
            Me.Label9.Location = New System.Drawing.Point(296, 200)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(72, 16)
            Me.Label9.TabIndex = 212
            Me.Label9.Text = "Aperçu"
            Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'GroupBox3
            '
            Me.GroupBox3.Controls.Add(Me.Label1)
            Me.GroupBox3.Controls.Add(Me.FiltreValue)
            Me.GroupBox3.Controls.Add(Me.FiltreOp)
            Me.GroupBox3.Controls.Add(Me.Label3)
            Me.GroupBox3.Controls.Add(Me.Label4)
            Me.GroupBox3.Controls.Add(Me.FiltreVar)
            Me.GroupBox3.Controls.Add(Me.Label6)
            Me.GroupBox3.Controls.Add(Me.ListVar)
            Me.GroupBox3.Location = New System.Drawing.Point(8, 104)
            Me.GroupBox3.Name = "GroupBox3"
            Me.GroupBox3.Size = New System.Drawing.Size(280, 256)
            Me.GroupBox3.TabIndex = 207
            Me.GroupBox3.TabStop = False
            Me.GroupBox3.Text = "Filtre"
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(8, 224)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(64, 24)
            Me.Label1.TabIndex = 209
            Me.Label1.Text = "Valeur"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'FiltreValue
            '
            Me.FiltreValue.BackColor = System.Drawing.Color.White
            Me.FiltreValue.ForeColor = System.Drawing.SystemColors.WindowText
            Me.FiltreValue.Lines = New String(-1) {}
            Me.FiltreValue.Location = New System.Drawing.Point(80, 224)
            Me.FiltreValue.Name = "FiltreValue"
            Me.FiltreValue.Size = New System.Drawing.Size(184, 24)
            Me.FiltreValue.TabIndex = 208
            '
            'FiltreOp
            '
            Me.FiltreOp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.FiltreOp.Items.AddRange(New Object() {"=", ">=", "<=", ">", "<", "<>"})
            Me.FiltreOp.Location = New System.Drawing.Point(80, 192)
            Me.FiltreOp.Name = "FiltreOp"
            Me.FiltreOp.Size = New System.Drawing.Size(64, 21)
            Me.FiltreOp.TabIndex = 207
            Me.FiltreOp.Text = "="
            '
            'Label3
            '
            Me.Label3.Location = New System.Drawing.Point(16, 192)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(56, 24)
            Me.Label3.TabIndex = 206
            Me.Label3.Text = "Opérateur"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label4
            '
            Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(16, 160)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(56, 24)
            Me.Label4.TabIndex = 205
            Me.Label4.Text = "Variable"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'FiltreVar
            '
            Me.FiltreVar.BackColor = System.Drawing.Color.White
            Me.FiltreVar.ForeColor = System.Drawing.SystemColors.WindowText
            Me.FiltreVar.Lines = New String(-1) {}
            Me.FiltreVar.Location = New System.Drawing.Point(80, 160)
            Me.FiltreVar.Name = "FiltreVar"
            Me.FiltreVar.Size = New System.Drawing.Size(184, 24)
            Me.FiltreVar.TabIndex = 204
            '
            'Label6
            '
            Me.Label6.BackColor = System.Drawing.Color.Transparent
            Me.Label6.Location = New System.Drawing.Point(8, 16)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(168, 16)
            Me.Label6.TabIndex = 194
            Me.Label6.Text = "Liste des variables disponibles"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'ListVar
            '
            Me.ListVar.BackColor = System.Drawing.Color.White
            Me.ListVar.Location = New System.Drawing.Point(8, 32)
            Me.ListVar.Name = "ListVar"
            Me.ListVar.Size = New System.Drawing.Size(184, 120)
            Me.ListVar.SmallImageList = Nothing
            Me.ListVar.TabIndex = 193
            Me.ListVar.View = System.Windows.Forms.View.Details
            '
            'Button2
            '
            Me.Button2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.Location = New System.Drawing.Point(200, 72)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(88, 24)
            Me.Button2.TabIndex = 206
            Me.Button2.Text = "Parcourir"
            '
            'Fic
            '
            Me.Fic.BackColor = System.Drawing.Color.White
            Me.Fic.ForeColor = System.Drawing.SystemColors.WindowText
            Me.Fic.Lines = New String(-1) {}
            Me.Fic.Location = New System.Drawing.Point(8, 72)
            Me.Fic.Name = "Fic"
            Me.Fic.Size = New System.Drawing.Size(184, 24)
            Me.Fic.TabIndex = 205
            '
            'IsDrawOnlyIntersect
            '
            Me.IsDrawOnlyIntersect.BackColor = System.Drawing.Color.Transparent
            Me.IsDrawOnlyIntersect.Location = New System.Drawing.Point(568, 40)
            Me.IsDrawOnlyIntersect.Name = "IsDrawOnlyIntersect"
            Me.IsDrawOnlyIntersect.Size = New System.Drawing.Size(200, 16)
            Me.IsDrawOnlyIntersect.TabIndex = 221
            Me.IsDrawOnlyIntersect.Text = "Dessiner l'intersection uniquement"
            '
            'IsLegend
            '
            Me.IsLegend.BackColor = System.Drawing.Color.Transparent
            Me.IsLegend.Checked = True
            Me.IsLegend.CheckState = System.Windows.Forms.CheckState.Checked
            Me.IsLegend.Location = New System.Drawing.Point(568, 16)
            Me.IsLegend.Name = "IsLegend"
            Me.IsLegend.Size = New System.Drawing.Size(144, 16)
            Me.IsLegend.TabIndex = 220
            Me.IsLegend.Text = "Afficher la légende"
            '
            'Button9
            '
            Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
            Me.Button9.ImageString = "Legende"
            Me.Button9.Location = New System.Drawing.Point(584, 64)
            Me.Button9.Name = "Button9"
            Me.Button9.Size = New System.Drawing.Size(160, 24)
            Me.Button9.TabIndex = 222
            Me.Button9.Text = "Paramétrer la légende"
            '
            'GroupBox4
            '
            Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
            Me.GroupBox4.Controls.Add(Me.Pas)
            Me.GroupBox4.Controls.Add(Me.Label8)
            Me.GroupBox4.Controls.Add(Me.Pos)
            Me.GroupBox4.Controls.Add(Me.Button4)
            Me.GroupBox4.Controls.Add(Me.Dispo)
            Me.GroupBox4.Location = New System.Drawing.Point(472, 136)
            Me.GroupBox4.Name = "GroupBox4"
            Me.GroupBox4.Size = New System.Drawing.Size(288, 328)
            Me.GroupBox4.TabIndex = 223
            Me.GroupBox4.TabStop = False
            Me.GroupBox4.Text = "Disposition relative des icônes"
            '
            'Pas
            '
            Me.Pas.Location = New System.Drawing.Point(224, 24)
            Me.Pas.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
            Me.Pas.Name = "Pas"
            Me.Pas.Size = New System.Drawing.Size(56, 20)
            Me.Pas.TabIndex = 218
            Me.Pas.Value = New Decimal(New Integer() {16, 0, 0, 0})
            '
            'Label8
            '
            Me.Label8.BackColor = System.Drawing.Color.Transparent
            Me.Label8.Location = New System.Drawing.Point(88, 24)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(120, 16)
            Me.Label8.TabIndex = 217
            Me.Label8.Text = "Pas de la grille"
            Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Pos
            '
            Me.Pos.Location = New System.Drawing.Point(16, 288)
            Me.Pos.Name = "Pos"
            Me.Pos.Size = New System.Drawing.Size(160, 24)
            Me.Pos.TabIndex = 216
            Me.Pos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Button4
            '
            Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.ImageString = "ValiderVert"
            Me.Button4.Location = New System.Drawing.Point(192, 296)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(88, 24)
            Me.Button4.TabIndex = 215
            Me.Button4.Text = "Appliquer"
            '
            'Dispo
            '
            Me.Dispo.BackColor = System.Drawing.Color.White
            Me.Dispo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Dispo.Location = New System.Drawing.Point(8, 48)
            Me.Dispo.Name = "Dispo"
            Me.Dispo.Size = New System.Drawing.Size(272, 232)
            Me.Dispo.TabIndex = 0
            Me.Dispo.TabStop = False
            '
            'DessinIcones
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(770, 510)
            Me.ControlBox = False
            Me.PanelControls.Controls.Add(Me.GroupBox4)
            Me.PanelControls.Controls.Add(Me.Button9)
            Me.PanelControls.Controls.Add(Me.IsDrawOnlyIntersect)
            Me.PanelControls.Controls.Add(Me.IsLegend)
            Me.PanelControls.Controls.Add(Me.GroupBox2)
            Me.PanelControls.Controls.Add(Me.Button10)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.SelGR)
            Me.PanelControls.Controls.Add(Me.Label5)
            Me.PanelControls.Controls.Add(Me.AddGR)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.ListeGR)
            Me.PanelControls.Controls.Add(Me.Label20)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Controls.Add(Me.Fermer)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.Name = "DessinIcones"
            Me.Text = "Icones"
            Me.GroupBox2.ResumeLayout(False)
            Me.GroupBox5.ResumeLayout(False)
            CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
            Me.GroupBox1.ResumeLayout(False)
            CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
            Me.GroupBox3.ResumeLayout(False)
            Me.GroupBox4.ResumeLayout(False)
            CType(Me.Pas, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
