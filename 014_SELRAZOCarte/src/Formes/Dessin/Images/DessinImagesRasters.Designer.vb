Imports Selrazo.Windows.Forms
Namespace Formes.Dessin.Images
Partial Class DessinImagesRasters
     Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources = New System.Resources.ResourceManager(GetType(DessinImagesRasters))
        Me.P = New Selrazo.Carte.MyRasterControl
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.IsLongLat = New System.Windows.Forms.CheckBox
        Me.YDest = New Selrazo.Windows.Forms.TextBox
        Me.XDest = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.YOri = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.XOri = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Coord = New System.Windows.Forms.Label
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label5 = New System.Windows.Forms.Label
        Me.Path = New Selrazo.Windows.Forms.TextBox
        Me.msg = New System.Windows.Forms.CheckBox
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.TailleY = New System.Windows.Forms.Label
        Me.TailleX = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.DalleY = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.DalleX = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.PTrans = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CoordSource = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.ProjectionSource = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.IsProjection = New System.Windows.Forms.CheckBox
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.DalleY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DalleX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'P
        '
        Me.P.BackColor = System.Drawing.SystemColors.Control
        Me.P.Image = Nothing
        Me.P.initialimage = Nothing
        Me.P.Location = New System.Drawing.Point(8, 168)
        Me.P.Name = "P"
        Me.P.Origin = New System.Drawing.Point(0, 0)
        Me.P.PanButton = System.Windows.Forms.MouseButtons.Left
        Me.P.Size = New System.Drawing.Size(544, 384)
        Me.P.TabIndex = 271
        Me.P.ZoomFactor = 1
        Me.P.ZoomOnMouseWheel = True
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "ValiderVert"
        Me.Button5.Location = New System.Drawing.Point(560, 264)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(136, 40)
        Me.Button5.TabIndex = 48
        Me.Button5.Text = "Appliquer le nouveau référencement"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(568, 560)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(128, 40)
        Me.Button4.TabIndex = 47
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "SupprimerPoint"
        Me.Button3.Location = New System.Drawing.Point(336, 136)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(120, 24)
        Me.Button3.TabIndex = 46
        Me.Button3.Text = "Supprimer le dernier point"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(336, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(120, 32)
        Me.Button1.TabIndex = 45
        Me.Button1.Text = "Ajouter les coordonnées à la liste des points"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.IsLongLat)
        Me.GroupBox2.Controls.Add(Me.YDest)
        Me.GroupBox2.Controls.Add(Me.XDest)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(160, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(168, 96)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Coordonnées géographiques"
        '
        'IsLongLat
        '
        Me.IsLongLat.BackColor = System.Drawing.Color.Transparent
        Me.IsLongLat.Location = New System.Drawing.Point(16, 72)
        Me.IsLongLat.Name = "IsLongLat"
        Me.IsLongLat.Size = New System.Drawing.Size(136, 16)
        Me.IsLongLat.TabIndex = 267
        Me.IsLongLat.Text = "Longitude / Latitude"
        '
        'YDest
        '
        Me.YDest.BackColor = System.Drawing.Color.White
        Me.YDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YDest.Lines = New String(-1) {}
        Me.YDest.Location = New System.Drawing.Point(48, 40)
        Me.YDest.Multiline = True
        Me.YDest.Name = "YDest"
        Me.YDest.Size = New System.Drawing.Size(112, 24)
        Me.YDest.TabIndex = 265
        '
        'XDest
        '
        Me.XDest.BackColor = System.Drawing.Color.White
        Me.XDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XDest.Lines = New String(-1) {}
        Me.XDest.Location = New System.Drawing.Point(48, 16)
        Me.XDest.Multiline = True
        Me.XDest.Name = "XDest"
        Me.XDest.Size = New System.Drawing.Size(112, 24)
        Me.XDest.TabIndex = 264
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 24)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(16, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "X"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.YOri)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.XOri)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(144, 72)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Coordonnées sur l'image"
        '
        'YOri
        '
        Me.YOri.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YOri.Location = New System.Drawing.Point(56, 40)
        Me.YOri.Name = "YOri"
        Me.YOri.Size = New System.Drawing.Size(80, 16)
        Me.YOri.TabIndex = 7
        Me.YOri.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Y"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'XOri
        '
        Me.XOri.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XOri.Location = New System.Drawing.Point(56, 16)
        Me.XOri.Name = "XOri"
        Me.XOri.Size = New System.Drawing.Size(80, 16)
        Me.XOri.TabIndex = 5
        Me.XOri.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(32, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Coord
        '
        Me.Coord.BackColor = System.Drawing.Color.Transparent
        Me.Coord.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Coord.Location = New System.Drawing.Point(240, 560)
        Me.Coord.Name = "Coord"
        Me.Coord.Size = New System.Drawing.Size(312, 16)
        Me.Coord.TabIndex = 262
        Me.Coord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(360, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 265
        Me.Button6.Text = "Parcourir"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 16)
        Me.Label5.TabIndex = 264
        Me.Label5.Text = "Chemin complet"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Path
        '
        Me.Path.BackColor = System.Drawing.Color.White
        Me.Path.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Path.Lines = New String(-1) {}
        Me.Path.Location = New System.Drawing.Point(8, 32)
        Me.Path.Multiline = True
        Me.Path.Name = "Path"
        Me.Path.Size = New System.Drawing.Size(440, 24)
        Me.Path.TabIndex = 263
        '
        'msg
        '
        Me.msg.BackColor = System.Drawing.Color.Transparent
        Me.msg.Checked = True
        Me.msg.CheckState = System.Windows.Forms.CheckState.Checked
        Me.msg.Location = New System.Drawing.Point(8, 64)
        Me.msg.Name = "msg"
        Me.msg.Size = New System.Drawing.Size(136, 16)
        Me.msg.TabIndex = 266
        Me.msg.Text = "Afficher les messages"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "FlecheNormale"
        Me.Button2.Location = New System.Drawing.Point(560, 168)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 40)
        Me.Button2.TabIndex = 267
        Me.Button2.Text = "Redonner la main à la carte (pour zoomer, déplacer ...)"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Crayon"
        Me.Button7.Location = New System.Drawing.Point(560, 216)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(136, 40)
        Me.Button7.TabIndex = 268
        Me.Button7.Text = "Reprendre la main (pour placer des points)"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.TailleY)
        Me.GroupBox3.Controls.Add(Me.TailleX)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Location = New System.Drawing.Point(568, 312)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(128, 72)
        Me.GroupBox3.TabIndex = 269
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Taille de l'image"
        '
        'TailleY
        '
        Me.TailleY.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TailleY.Location = New System.Drawing.Point(40, 40)
        Me.TailleY.Name = "TailleY"
        Me.TailleY.Size = New System.Drawing.Size(80, 16)
        Me.TailleY.TabIndex = 10
        Me.TailleY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TailleX
        '
        Me.TailleX.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TailleX.Location = New System.Drawing.Point(40, 16)
        Me.TailleX.Name = "TailleX"
        Me.TailleX.Size = New System.Drawing.Size(80, 16)
        Me.TailleX.TabIndex = 9
        Me.TailleX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 40)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(16, 24)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "Y"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(8, 16)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 24)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "X"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Button8)
        Me.GroupBox4.Controls.Add(Me.DalleY)
        Me.GroupBox4.Controls.Add(Me.DalleX)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.PTrans)
        Me.GroupBox4.Location = New System.Drawing.Point(568, 392)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(128, 160)
        Me.GroupBox4.TabIndex = 270
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Création de dalles"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 80)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 32)
        Me.Label6.TabIndex = 228
        Me.Label6.Text = "Arrière plan"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(8, 112)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(112, 32)
        Me.Button8.TabIndex = 48
        Me.Button8.Text = "Créer des dalles"
        '
        'DalleY
        '
        Me.DalleY.Location = New System.Drawing.Point(56, 40)
        Me.DalleY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DalleY.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.DalleY.Name = "DalleY"
        Me.DalleY.Size = New System.Drawing.Size(64, 20)
        Me.DalleY.TabIndex = 10
        Me.DalleY.Value = New Decimal(New Integer() {400, 0, 0, 0})
        '
        'DalleX
        '
        Me.DalleX.Location = New System.Drawing.Point(56, 16)
        Me.DalleX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.DalleX.Minimum = New Decimal(New Integer() {100, 0, 0, 0})
        Me.DalleX.Name = "DalleX"
        Me.DalleX.Size = New System.Drawing.Size(64, 20)
        Me.DalleX.TabIndex = 9
        Me.DalleX.Value = New Decimal(New Integer() {400, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 40)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(16, 24)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Y"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 24)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "X"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PTrans
        '
        Me.PTrans.BackColor = System.Drawing.Color.Black
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PTrans.Location = New System.Drawing.Point(80, 80)
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Size = New System.Drawing.Size(24, 24)
        Me.PTrans.TabIndex = 227
        Me.PTrans.TabStop = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(8, 560)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(232, 48)
        Me.Label7.TabIndex = 272
        Me.Label7.Text = "Pour zoomer, faîtes tourner la mollette de la souris, vous pouvez déplacer l'imag" & _
            "e par glisser - déposer, le click positionne un point"
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.CoordSource)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.ProjectionSource)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.IsProjection)
        Me.GroupBox5.Controls.Add(Me.Button9)
        Me.GroupBox5.Location = New System.Drawing.Point(464, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(240, 152)
        Me.GroupBox5.TabIndex = 273
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Projection"
        '
        'CoordSource
        '
        Me.CoordSource.BackColor = System.Drawing.Color.Transparent
        Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.CoordSource.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CoordSource.Location = New System.Drawing.Point(16, 112)
        Me.CoordSource.Name = "CoordSource"
        Me.CoordSource.Size = New System.Drawing.Size(216, 24)
        Me.CoordSource.TabIndex = 192
        Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label12.Location = New System.Drawing.Point(16, 96)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(120, 16)
        Me.Label12.TabIndex = 191
        Me.Label12.Text = "Type de coordonnées"
        '
        'ProjectionSource
        '
        Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
        Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ProjectionSource.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ProjectionSource.Location = New System.Drawing.Point(16, 64)
        Me.ProjectionSource.Name = "ProjectionSource"
        Me.ProjectionSource.Size = New System.Drawing.Size(216, 24)
        Me.ProjectionSource.TabIndex = 190
        Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label13.Location = New System.Drawing.Point(16, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 16)
        Me.Label13.TabIndex = 189
        Me.Label13.Text = "Nom de la projection"
        '
        'IsProjection
        '
        Me.IsProjection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.IsProjection.Location = New System.Drawing.Point(16, 24)
        Me.IsProjection.Name = "IsProjection"
        Me.IsProjection.Size = New System.Drawing.Size(128, 16)
        Me.IsProjection.TabIndex = 188
        Me.IsProjection.Text = "Données projettée"
        '
        'Button9
        '
        Me.Button9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button9.Location = New System.Drawing.Point(144, 16)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(88, 40)
        Me.Button9.TabIndex = 187
        Me.Button9.Text = "Choix de la projection"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(336, 104)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(120, 24)
        Me.Button10.TabIndex = 274
        Me.Button10.Text = "Liste des points"
        '
        'DessinImagesRasters
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(706, 610)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.msg)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Path)
        Me.PanelControls.Controls.Add(Me.Coord)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.P)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinImagesRasters"
        Me.Text = "Définition de raster"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.DalleY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DalleX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents YOri As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents XOri As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Coord As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Path As Selrazo.Windows.Forms.TextBox
    Friend WithEvents msg As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TailleY As System.Windows.Forms.Label
    Friend WithEvents TailleX As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DalleX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents DalleY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents P As Selrazo.Carte.MyRasterControl
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents CoordSource As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ProjectionSource As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents IsProjection As System.Windows.Forms.CheckBox
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents XDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents YDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents IsLongLat As System.Windows.Forms.CheckBox
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
End Class
End Namespace
