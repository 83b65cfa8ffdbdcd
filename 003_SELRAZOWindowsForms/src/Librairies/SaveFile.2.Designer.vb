Imports SELRAZO.Config

Namespace Librairies
Partial Class SaveFile
    Inherits MyToolBoxStyle

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaveFile))
        Me.Nom = New TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.FD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Liste = New ListView()
        Me.Button3 = New Button(Me.components)
        Me.Button1 = New Button(Me.components)
        Me.ListFile = New ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Filtre = New System.Windows.Forms.Label()
        Me.Button2 = New Button(Me.components)
        Me.Librairie = New TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.DataPath = New System.Windows.Forms.Label()
        Me.FiltreItem = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.FiltreItem)
        Me.PanelControls.Controls.Add(Me.DataPath)
        Me.PanelControls.Controls.Add(Me.Librairie)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Filtre)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.ListFile)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Size = New System.Drawing.Size(658, 382)
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(419, 351)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(236, 20)
        Me.Nom.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(422, 332)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Fichier"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList2
        '
        Me.ImageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList2.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        '
        'Liste
        '
        Me.Liste.AutoScroll = True
        Me.Liste.BackColor = System.Drawing.Color.White
        Me.Liste.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Liste.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Liste.FullRowSelect = True
        Me.Liste.Location = New System.Drawing.Point(8, 6)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(159, 323)
        Me.Liste.SmallImageList = Me.ImageList2
        Me.Liste.TabIndex = 26
        Me.Liste.View = System.Windows.Forms.View.List
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(559, 405)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "Fermer"
        Me.Button3.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "LibrairieAdd"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(290, 405)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(161, 24)
        Me.Button1.TabIndex = 27
        Me.Button1.Text = "Gestion des librairies"
        Me.Button1.Texte = Nothing
        '
        'ListFile
        '
        Me.ListFile.BackColor = System.Drawing.Color.White
        Me.ListFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ListFile.FullRowSelect = True
        Me.ListFile.Location = New System.Drawing.Point(173, 6)
        Me.ListFile.Name = "ListFile"
        Me.ListFile.Size = New System.Drawing.Size(482, 323)
        Me.ListFile.SmallImageList = Me.ImageList1
        Me.ListFile.TabIndex = 35
        Me.ListFile.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(1, 370)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 16)
        Me.Label2.TabIndex = 36
        Me.Label2.Text = "Filtre"
        '
        'Filtre
        '
        Me.Filtre.Location = New System.Drawing.Point(45, 370)
        Me.Filtre.Name = "Filtre"
        Me.Filtre.Size = New System.Drawing.Size(279, 29)
        Me.Filtre.TabIndex = 37
        Me.Filtre.Text = "Filtre"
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
        Me.Button2.Location = New System.Drawing.Point(457, 405)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 24)
        Me.Button2.TabIndex = 38
        Me.Button2.Text = "Enregistrer"
        Me.Button2.Texte = Nothing
        '
        'Librairie
        '
        Me.Librairie.BackColor = System.Drawing.Color.White
        Me.Librairie.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Librairie.Lines = New String(-1) {}
        Me.Librairie.Location = New System.Drawing.Point(330, 351)
        Me.Librairie.Name = "Librairie"
        Me.Librairie.Size = New System.Drawing.Size(84, 20)
        Me.Librairie.TabIndex = 40
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(331, 332)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 16)
        Me.Label3.TabIndex = 39
        Me.Label3.Text = "Librairie"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DataPath
        '
        Me.DataPath.Location = New System.Drawing.Point(3, 332)
        Me.DataPath.Name = "DataPath"
        Me.DataPath.Size = New System.Drawing.Size(321, 27)
        Me.DataPath.TabIndex = 41
        Me.DataPath.Text = "Path"
        '
        'FiltreItem
        '
        Me.FiltreItem.FormattingEnabled = True
        Me.FiltreItem.Location = New System.Drawing.Point(419, 377)
        Me.FiltreItem.Name = "FiltreItem"
        Me.FiltreItem.Size = New System.Drawing.Size(236, 22)
        Me.FiltreItem.TabIndex = 42
        '
        'SaveFile
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(658, 432)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = True
        Me.Name = "SaveFile"
        Me.Text = "Ouverture de fichier"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
