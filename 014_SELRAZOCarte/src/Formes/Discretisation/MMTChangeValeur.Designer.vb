Namespace Formes.Discretisation
Partial Class MMTChangeValeur
#Region "Windows Form Designer generated code "
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTChangeValeur))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MyListe = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LabelTri = New System.Windows.Forms.Label()
        Me.Tri = New System.Windows.Forms.ComboBox()
        Me.IsDiscrete = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LabelEtiquettes = New System.Windows.Forms.Label()
        Me.ListeEtiquettes = New System.Windows.Forms.ComboBox()
        Me.IsTexteEtiquette = New System.Windows.Forms.RadioButton()
        Me.IsFondEtiquette = New System.Windows.Forms.RadioButton()
        Me.IsCouleur = New System.Windows.Forms.RadioButton()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsInvCol = New System.Windows.Forms.CheckBox()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SchBornes = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.LabelTri)
        Me.PanelControls.Controls.Add(Me.Tri)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(706, 294)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(601, 259)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 30)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = True
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe.Size = New System.Drawing.Size(282, 273)
        Me.MyListe.TabIndex = 173
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "sort12"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(537, 229)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 24)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Tri des items de la légende"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Text2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(295, 192)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(221, 26)
        Me.Button2.TabIndex = 175
        Me.Button2.Text = "Texte des items de la légende"
        Me.Button2.Texte = Nothing
        '
        'LabelTri
        '
        Me.LabelTri.Location = New System.Drawing.Point(534, 188)
        Me.LabelTri.Name = "LabelTri"
        Me.LabelTri.Size = New System.Drawing.Size(120, 16)
        Me.LabelTri.TabIndex = 177
        Me.LabelTri.Text = "Type de tri"
        Me.LabelTri.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tri
        '
        Me.Tri.Location = New System.Drawing.Point(537, 205)
        Me.Tri.Name = "Tri"
        Me.Tri.Size = New System.Drawing.Size(160, 22)
        Me.Tri.TabIndex = 176
        '
        'IsDiscrete
        '
        Me.IsDiscrete.Location = New System.Drawing.Point(271, 9)
        Me.IsDiscrete.Name = "IsDiscrete"
        Me.IsDiscrete.Size = New System.Drawing.Size(122, 36)
        Me.IsDiscrete.TabIndex = 178
        Me.IsDiscrete.Text = "Analyse sur variable discrète"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "TableAttributs"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(295, 224)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(221, 32)
        Me.Button3.TabIndex = 179
        Me.Button3.Text = "Valeurs distinctes de la variable"
        Me.Button3.Texte = Nothing
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.LabelEtiquettes)
        Me.GroupBox3.Controls.Add(Me.ListeEtiquettes)
        Me.GroupBox3.Controls.Add(Me.IsTexteEtiquette)
        Me.GroupBox3.Controls.Add(Me.IsFondEtiquette)
        Me.GroupBox3.Controls.Add(Me.IsCouleur)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.IsInvCol)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(296, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(403, 118)
        Me.GroupBox3.TabIndex = 195
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Couleurs"
        '
        'LabelEtiquettes
        '
        Me.LabelEtiquettes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEtiquettes.Location = New System.Drawing.Point(277, 70)
        Me.LabelEtiquettes.Name = "LabelEtiquettes"
        Me.LabelEtiquettes.Size = New System.Drawing.Size(120, 16)
        Me.LabelEtiquettes.TabIndex = 200
        Me.LabelEtiquettes.Text = "Couche d'étiquettes"
        Me.LabelEtiquettes.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ListeEtiquettes
        '
        Me.ListeEtiquettes.Location = New System.Drawing.Point(181, 88)
        Me.ListeEtiquettes.Name = "ListeEtiquettes"
        Me.ListeEtiquettes.Size = New System.Drawing.Size(217, 21)
        Me.ListeEtiquettes.TabIndex = 199
        '
        'IsTexteEtiquette
        '
        Me.IsTexteEtiquette.AutoSize = True
        Me.IsTexteEtiquette.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsTexteEtiquette.Location = New System.Drawing.Point(273, 35)
        Me.IsTexteEtiquette.Name = "IsTexteEtiquette"
        Me.IsTexteEtiquette.Size = New System.Drawing.Size(102, 17)
        Me.IsTexteEtiquette.TabIndex = 198
        Me.IsTexteEtiquette.Text = "Texte Etiquettes"
        Me.IsTexteEtiquette.UseVisualStyleBackColor = True
        '
        'IsFondEtiquette
        '
        Me.IsFondEtiquette.AutoSize = True
        Me.IsFondEtiquette.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsFondEtiquette.Location = New System.Drawing.Point(273, 15)
        Me.IsFondEtiquette.Name = "IsFondEtiquette"
        Me.IsFondEtiquette.Size = New System.Drawing.Size(99, 17)
        Me.IsFondEtiquette.TabIndex = 197
        Me.IsFondEtiquette.Text = "Fond Etiquettes"
        Me.IsFondEtiquette.UseVisualStyleBackColor = True
        '
        'IsCouleur
        '
        Me.IsCouleur.AutoSize = True
        Me.IsCouleur.Checked = True
        Me.IsCouleur.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsCouleur.Location = New System.Drawing.Point(180, 16)
        Me.IsCouleur.Name = "IsCouleur"
        Me.IsCouleur.Size = New System.Drawing.Size(66, 17)
        Me.IsCouleur.TabIndex = 191
        Me.IsCouleur.TabStop = True
        Me.IsCouleur.Text = "Couleurs"
        Me.IsCouleur.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.IconFile = "Palette"
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(6, 78)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(165, 34)
        Me.Button5.TabIndex = 190
        Me.Button5.Text = "Créer un shéma"
        Me.Button5.Texte = Nothing
        '
        'IsInvCol
        '
        Me.IsInvCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsInvCol.Location = New System.Drawing.Point(6, 55)
        Me.IsInvCol.Name = "IsInvCol"
        Me.IsInvCol.Size = New System.Drawing.Size(168, 21)
        Me.IsInvCol.TabIndex = 189
        Me.IsInvCol.Text = "Inverser les couleurs"
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchCoul.Images = Nothing
        Me.SchCoul.Location = New System.Drawing.Point(6, 16)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 188
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SchBornes)
        Me.GroupBox1.Controls.Add(Me.Button4)
        Me.GroupBox1.Controls.Add(Me.IsDiscrete)
        Me.GroupBox1.Location = New System.Drawing.Point(296, 134)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(403, 51)
        Me.GroupBox1.TabIndex = 196
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Classes"
        '
        'SchBornes
        '
        Me.SchBornes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchBornes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchBornes.Images = Nothing
        Me.SchBornes.Location = New System.Drawing.Point(6, 16)
        Me.SchBornes.Name = "SchBornes"
        Me.SchBornes.ShowText = True
        Me.SchBornes.Size = New System.Drawing.Size(143, 21)
        Me.SchBornes.TabIndex = 193
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.IconFile = "Discretisation1"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(155, 11)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(110, 34)
        Me.Button4.TabIndex = 191
        Me.Button4.Text = "Discrétisation"
        Me.Button4.Texte = Nothing
        '
        'MMTChangeValeur
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(706, 294)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "VariableAnalyse"
        Me.IsHeader = False
        Me.Name = "MMTChangeValeur"
        Me.Text = "Variable d'analyse"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents IsCouleur As System.Windows.Forms.RadioButton
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsInvCol As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents IsTexteEtiquette As System.Windows.Forms.RadioButton
    Friend WithEvents IsFondEtiquette As System.Windows.Forms.RadioButton
    Friend WithEvents LabelEtiquettes As System.Windows.Forms.Label
    Friend WithEvents ListeEtiquettes As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SchBornes As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
#End Region
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Tri As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTri As System.Windows.Forms.Label
    Friend WithEvents IsDiscrete As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
End Class
End Namespace
