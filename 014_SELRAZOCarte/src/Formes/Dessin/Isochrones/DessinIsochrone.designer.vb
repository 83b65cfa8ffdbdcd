Namespace Formes.Dessin.Isochrones
Partial Class DessinIsochrone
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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinIsochrone))
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListeVars = New System.Windows.Forms.ComboBox()
        Me.IsPoids = New System.Windows.Forms.CheckBox()
        Me.LORI = New System.Windows.Forms.Label()
        Me.ListeVilles = New System.Windows.Forms.ComboBox()
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FichierSortie = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Bornes = New System.Windows.Forms.TextBox()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.IsPolysCible = New System.Windows.Forms.CheckBox()
        Me.ListePolysCibles = New System.Windows.Forms.ComboBox()
        Me.IsDistance = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.FichierSortie)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(369, 319)
        '
        'IL16
        '
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        Me.IL16.Images.SetKeyName(0, "")
        Me.IL16.Images.SetKeyName(1, "")
        Me.IL16.Images.SetKeyName(2, "")
        Me.IL16.Images.SetKeyName(3, "")
        Me.IL16.Images.SetKeyName(4, "")
        Me.IL16.Images.SetKeyName(5, "")
        Me.IL16.Images.SetKeyName(6, "")
        Me.IL16.Images.SetKeyName(7, "")
        Me.IL16.Images.SetKeyName(8, "")
        Me.IL16.Images.SetKeyName(9, "")
        Me.IL16.Images.SetKeyName(10, "")
        Me.IL16.Images.SetKeyName(11, "")
        Me.IL16.Images.SetKeyName(12, "")
        Me.IL16.Images.SetKeyName(13, "")
        Me.IL16.Images.SetKeyName(14, "")
        Me.IL16.Images.SetKeyName(15, "")
        Me.IL16.Images.SetKeyName(16, "")
        Me.IL16.Images.SetKeyName(17, "")
        Me.IL16.Images.SetKeyName(18, "")
        Me.IL16.Images.SetKeyName(19, "")
        Me.IL16.Images.SetKeyName(20, "")
        Me.IL16.Images.SetKeyName(21, "")
        Me.IL16.Images.SetKeyName(22, "")
        Me.IL16.Images.SetKeyName(23, "")
        Me.IL16.Images.SetKeyName(24, "")
        Me.IL16.Images.SetKeyName(25, "")
        Me.IL16.Images.SetKeyName(26, "")
        Me.IL16.Images.SetKeyName(27, "")
        Me.IL16.Images.SetKeyName(28, "")
        Me.IL16.Images.SetKeyName(29, "")
        Me.IL16.Images.SetKeyName(30, "")
        Me.IL16.Images.SetKeyName(31, "")
        Me.IL16.Images.SetKeyName(32, "")
        Me.IL16.Images.SetKeyName(33, "")
        Me.IL16.Images.SetKeyName(34, "")
        Me.IL16.Images.SetKeyName(35, "")
        Me.IL16.Images.SetKeyName(36, "")
        Me.IL16.Images.SetKeyName(37, "")
        Me.IL16.Images.SetKeyName(38, "")
        Me.IL16.Images.SetKeyName(39, "")
        Me.IL16.Images.SetKeyName(40, "")
        Me.IL16.Images.SetKeyName(41, "")
        Me.IL16.Images.SetKeyName(42, "")
        Me.IL16.Images.SetKeyName(43, "")
        Me.IL16.Images.SetKeyName(44, "")
        Me.IL16.Images.SetKeyName(45, "")
        Me.IL16.Images.SetKeyName(46, "")
        Me.IL16.Images.SetKeyName(47, "")
        Me.IL16.Images.SetKeyName(48, "")
        Me.IL16.Images.SetKeyName(49, "")
        Me.IL16.Images.SetKeyName(50, "")
        Me.IL16.Images.SetKeyName(51, "")
        Me.IL16.Images.SetKeyName(52, "")
        Me.IL16.Images.SetKeyName(53, "")
        Me.IL16.Images.SetKeyName(54, "")
        Me.IL16.Images.SetKeyName(55, "")
        Me.IL16.Images.SetKeyName(56, "")
        Me.IL16.Images.SetKeyName(57, "")
        Me.IL16.Images.SetKeyName(58, "")
        Me.IL16.Images.SetKeyName(59, "")
        Me.IL16.Images.SetKeyName(60, "")
        Me.IL16.Images.SetKeyName(61, "")
        Me.IL16.Images.SetKeyName(62, "")
        Me.IL16.Images.SetKeyName(63, "")
        Me.IL16.Images.SetKeyName(64, "")
        Me.IL16.Images.SetKeyName(65, "")
        Me.IL16.Images.SetKeyName(66, "")
        Me.IL16.Images.SetKeyName(67, "")
        Me.IL16.Images.SetKeyName(68, "")
        Me.IL16.Images.SetKeyName(69, "")
        Me.IL16.Images.SetKeyName(70, "")
        Me.IL16.Images.SetKeyName(71, "")
        Me.IL16.Images.SetKeyName(72, "")
        Me.IL16.Images.SetKeyName(73, "")
        Me.IL16.Images.SetKeyName(74, "")
        Me.IL16.Images.SetKeyName(75, "")
        Me.IL16.Images.SetKeyName(76, "")
        Me.IL16.Images.SetKeyName(77, "")
        Me.IL16.Images.SetKeyName(78, "")
        Me.IL16.Images.SetKeyName(79, "")
        Me.IL16.Images.SetKeyName(80, "")
        Me.IL16.Images.SetKeyName(81, "")
        Me.IL16.Images.SetKeyName(82, "")
        Me.IL16.Images.SetKeyName(83, "")
        Me.IL16.Images.SetKeyName(84, "")
        Me.IL16.Images.SetKeyName(85, "")
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ListeVars)
        Me.GroupBox1.Controls.Add(Me.IsPoids)
        Me.GroupBox1.Controls.Add(Me.LORI)
        Me.GroupBox1.Controls.Add(Me.ListeVilles)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(350, 76)
        Me.GroupBox1.TabIndex = 261
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pôles d'origine"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(191, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 14)
        Me.Label2.TabIndex = 264
        Me.Label2.Text = "(attractivité)"
        '
        'ListeVars
        '
        Me.ListeVars.Location = New System.Drawing.Point(176, 48)
        Me.ListeVars.Name = "ListeVars"
        Me.ListeVars.Size = New System.Drawing.Size(164, 22)
        Me.ListeVars.TabIndex = 263
        '
        'IsPoids
        '
        Me.IsPoids.AutoSize = True
        Me.IsPoids.Location = New System.Drawing.Point(176, 16)
        Me.IsPoids.Name = "IsPoids"
        Me.IsPoids.Size = New System.Drawing.Size(164, 18)
        Me.IsPoids.TabIndex = 262
        Me.IsPoids.Text = "Utiliser une variable de poids"
        Me.IsPoids.UseVisualStyleBackColor = True
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(6, 29)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeVilles
        '
        Me.ListeVilles.Location = New System.Drawing.Point(6, 48)
        Me.ListeVilles.Name = "ListeVilles"
        Me.ListeVilles.Size = New System.Drawing.Size(164, 22)
        Me.ListeVilles.TabIndex = 193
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
        Me.Fermer.Location = New System.Drawing.Point(264, 330)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 32)
        Me.Fermer.TabIndex = 260
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(160, 330)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 259
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "FondCarteSave"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(12, 269)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(347, 24)
        Me.Button2.TabIndex = 266
        Me.Button2.Text = "Polygones de sortie (si pas de polygones ciblés)"
        Me.Button2.Texte = Nothing
        '
        'FichierSortie
        '
        Me.FichierSortie.BackColor = System.Drawing.Color.White
        Me.FichierSortie.Location = New System.Drawing.Point(9, 296)
        Me.FichierSortie.Name = "FichierSortie"
        Me.FichierSortie.Size = New System.Drawing.Size(350, 31)
        Me.FichierSortie.TabIndex = 267
        Me.FichierSortie.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.IsDistance)
        Me.GroupBox3.Controls.Add(Me.Bornes)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 137)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(356, 126)
        Me.GroupBox3.TabIndex = 268
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Courbes isochrones"
        '
        'Bornes
        '
        Me.Bornes.Location = New System.Drawing.Point(3, 53)
        Me.Bornes.Name = "Bornes"
        Me.Bornes.Size = New System.Drawing.Size(345, 20)
        Me.Bornes.TabIndex = 267
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(6, 96)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(342, 22)
        Me.SchCoul.TabIndex = 266
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(6, 73)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(115, 20)
        Me.Label20.TabIndex = 265
        Me.Label20.Text = "Schémas"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(172, 34)
        Me.Label8.TabIndex = 264
        Me.Label8.Text = "Bornes des isochrones (en mn)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Séparées par des points" &
            " virgules"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.IsPolysCible)
        Me.GroupBox4.Controls.Add(Me.ListePolysCibles)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 87)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(350, 44)
        Me.GroupBox4.TabIndex = 269
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Polygônes ciblés"
        '
        'IsPolysCible
        '
        Me.IsPolysCible.AutoSize = True
        Me.IsPolysCible.Checked = True
        Me.IsPolysCible.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsPolysCible.Location = New System.Drawing.Point(9, 19)
        Me.IsPolysCible.Name = "IsPolysCible"
        Me.IsPolysCible.Size = New System.Drawing.Size(128, 18)
        Me.IsPolysCible.TabIndex = 261
        Me.IsPolysCible.Text = "Utiliser les polygônes"
        Me.IsPolysCible.UseVisualStyleBackColor = True
        '
        'ListePolysCibles
        '
        Me.ListePolysCibles.Location = New System.Drawing.Point(176, 15)
        Me.ListePolysCibles.Name = "ListePolysCibles"
        Me.ListePolysCibles.Size = New System.Drawing.Size(164, 22)
        Me.ListePolysCibles.TabIndex = 193
        '
        'IsDistance
        '
        Me.IsDistance.AutoSize = True
        Me.IsDistance.Location = New System.Drawing.Point(212, 19)
        Me.IsDistance.Name = "IsDistance"
        Me.IsDistance.Size = New System.Drawing.Size(105, 18)
        Me.IsDistance.TabIndex = 268
        Me.IsDistance.Text = "Distances en km"
        Me.IsDistance.UseVisualStyleBackColor = True
        '
        'DessinIsochrone
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(369, 369)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Isochrone"
        Me.IsHeader = True
        Me.Name = "DessinIsochrone"
        Me.Text = "Propriétés de la zone de chalandise"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents ListeVilles As System.Windows.Forms.ComboBox
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FichierSortie As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListeVars As System.Windows.Forms.ComboBox
    Friend WithEvents IsPoids As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Bornes As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents IsPolysCible As System.Windows.Forms.CheckBox
    Friend WithEvents ListePolysCibles As System.Windows.Forms.ComboBox
    Friend WithEvents IsDistance As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
End Class
End Namespace
