Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportImage
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportImage))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.GR1 = New System.Windows.Forms.GroupBox()
        Me.Y = New SELRAZO.Windows.Forms.TextBoxNumber()
        Me.X = New SELRAZO.Windows.Forms.TextBoxNumber()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FiltreItem = New System.Windows.Forms.ComboBox()
        Me.DataPath = New System.Windows.Forms.Label()
        Me.Librairie = New SELRAZO.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListFile = New SELRAZO.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Liste = New SELRAZO.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.Nom = New SELRAZO.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GR1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.FiltreItem)
        Me.PanelControls.Controls.Add(Me.DataPath)
        Me.PanelControls.Controls.Add(Me.Librairie)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.ListFile)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.GR1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Size = New System.Drawing.Size(618, 415)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(533, 435)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(80, 24)
        Me.Button4.TabIndex = 85
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'GR1
        '
        Me.GR1.BackColor = System.Drawing.Color.Transparent
        Me.GR1.Controls.Add(Me.Y)
        Me.GR1.Controls.Add(Me.X)
        Me.GR1.Controls.Add(Me.Label10)
        Me.GR1.Controls.Add(Me.Label11)
        Me.GR1.Location = New System.Drawing.Point(8, 326)
        Me.GR1.Name = "GR1"
        Me.GR1.Size = New System.Drawing.Size(221, 41)
        Me.GR1.TabIndex = 153
        Me.GR1.TabStop = False
        Me.GR1.Text = "Taille de la carte"
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(165, 16)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 20)
        Me.Y.TabIndex = 146
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(57, 16)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(48, 20)
        Me.X.TabIndex = 145
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(111, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 24)
        Me.Label10.TabIndex = 138
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(5, 16)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 24)
        Me.Label11.TabIndex = 137
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Disquette"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(404, 435)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(123, 24)
        Me.Button2.TabIndex = 166
        Me.Button2.Text = "Enregistrer"
        Me.Button2.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 380)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(519, 52)
        Me.Label1.TabIndex = 167
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FiltreItem
        '
        Me.FiltreItem.FormattingEnabled = True
        Me.FiltreItem.Location = New System.Drawing.Point(376, 355)
        Me.FiltreItem.Name = "FiltreItem"
        Me.FiltreItem.Size = New System.Drawing.Size(237, 22)
        Me.FiltreItem.TabIndex = 178
        '
        'DataPath
        '
        Me.DataPath.Location = New System.Drawing.Point(5, 296)
        Me.DataPath.Name = "DataPath"
        Me.DataPath.Size = New System.Drawing.Size(272, 27)
        Me.DataPath.TabIndex = 177
        Me.DataPath.Text = "Path"
        '
        'Librairie
        '
        Me.Librairie.BackColor = System.Drawing.Color.White
        Me.Librairie.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Librairie.Lines = New String(-1) {}
        Me.Librairie.Location = New System.Drawing.Point(282, 315)
        Me.Librairie.Name = "Librairie"
        Me.Librairie.Size = New System.Drawing.Size(84, 20)
        Me.Librairie.TabIndex = 176
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(283, 296)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 16)
        Me.Label3.TabIndex = 175
        Me.Label3.Text = "Librairie"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListFile
        '
        Me.ListFile.BackColor = System.Drawing.Color.White
        Me.ListFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ListFile.FullRowSelect = True
        Me.ListFile.Location = New System.Drawing.Point(151, 6)
        Me.ListFile.Name = "ListFile"
        Me.ListFile.Size = New System.Drawing.Size(463, 287)
        Me.ListFile.SmallImageList = Me.ImageList1
        Me.ListFile.TabIndex = 172
        Me.ListFile.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "LibrairieAdd"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(7, 435)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(161, 24)
        Me.Button3.TabIndex = 171
        Me.Button3.Text = "Gestion des librairies"
        Me.Button3.Texte = Nothing
        '
        'Liste
        '
        Me.Liste.BackColor = System.Drawing.Color.White
        Me.Liste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Liste.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Liste.FullRowSelect = True
        Me.Liste.Location = New System.Drawing.Point(3, 6)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(142, 287)
        Me.Liste.SmallImageList = Me.ImageList2
        Me.Liste.TabIndex = 170
        Me.Liste.View = System.Windows.Forms.View.List
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(376, 315)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(238, 20)
        Me.Nom.TabIndex = 169
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(373, 295)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 168
        Me.Label4.Text = "Fichier"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(373, 338)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(127, 17)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "Type de fichier"
        '
        'ExportImage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 465)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Bitmap"
        Me.IsHeader = True
        Me.Name = "ExportImage"
        Me.Text = "Paramètres d'export"
        Me.PanelControls.ResumeLayout(False)
        Me.GR1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
