Imports SELRAZO.Carte.Formes.Assistants
Imports SELRAZO.Carte.Formes.Variables
Namespace Formes.Dessin.Polygones
Partial Class DessinPolygones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Nécessaire au Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise pour le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinPolygones))
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.ListeGR = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.ListeID = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.AddGR = New SELRAZO.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.SelID = New System.Windows.Forms.Label
        Me.SelGR = New System.Windows.Forms.Label
        Me.Info = New System.Windows.Forms.Label
        Me.Button8 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsMessage = New System.Windows.Forms.CheckBox
        Me.Button9 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button10 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button11 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.IsLegend = New System.Windows.Forms.CheckBox
        Me.IsDrawOnlyIntersect = New System.Windows.Forms.CheckBox
        Me.Button13 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button12 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button14 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button15 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.AddID = New SELRAZO.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button17 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button16 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button16)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button17)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button15)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.Button12)
        Me.PanelControls.Controls.Add(Me.Button13)
        Me.PanelControls.Controls.Add(Me.IsDrawOnlyIntersect)
        Me.PanelControls.Controls.Add(Me.IsLegend)
        Me.PanelControls.Controls.Add(Me.IsMessage)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.SelID)
        Me.PanelControls.Controls.Add(Me.SelGR)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.AddGR)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.ListeGR)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(642, 262)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(536, 224)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 40)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        '
        'ListeGR
        '
        Me.ListeGR.Location = New System.Drawing.Point(8, 24)
        Me.ListeGR.Name = "ListeGR"
        Me.ListeGR.Size = New System.Drawing.Size(168, 22)
        Me.ListeGR.TabIndex = 176
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(176, 16)
        Me.Label20.TabIndex = 175
        Me.Label20.Text = "Liste des groupes de polygônes"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Polygone"
        Me.Button2.Location = New System.Drawing.Point(504, 104)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(128, 24)
        Me.Button2.TabIndex = 174
        Me.Button2.Text = "Dessiner une nouvelle zone"
        '
        'Button1
        '
        Me.Button1.ImageString = "Add"
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(112, 24)
        Me.Button1.TabIndex = 173
        Me.Button1.Text = "Ajouter un groupe"
        '
        'ListeID
        '
        Me.ListeID.Location = New System.Drawing.Point(328, 24)
        Me.ListeID.Name = "ListeID"
        Me.ListeID.Size = New System.Drawing.Size(168, 22)
        Me.ListeID.TabIndex = 178
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(328, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 177
        Me.Label1.Text = "Liste des identifiants du groupe"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddGR
        '
        Me.AddGR.BackColor = System.Drawing.Color.White
        Me.AddGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddGR.Lines = New String(-1) {}
        Me.AddGR.Location = New System.Drawing.Point(8, 64)
        Me.AddGR.Name = "AddGR"
        Me.AddGR.Size = New System.Drawing.Size(144, 25)
        Me.AddGR.TabIndex = 180
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 179
        Me.Label2.Text = "Groupe à ajouter"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(328, 128)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 184
        Me.Label4.Text = "Identifiant sélectionné"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 128)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(112, 16)
        Me.Label5.TabIndex = 183
        Me.Label5.Text = "Groupe sélectionné"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelID
        '
        Me.SelID.BackColor = System.Drawing.Color.Transparent
        Me.SelID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelID.Location = New System.Drawing.Point(328, 144)
        Me.SelID.Name = "SelID"
        Me.SelID.Size = New System.Drawing.Size(296, 24)
        Me.SelID.TabIndex = 186
        Me.SelID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelGR
        '
        Me.SelGR.BackColor = System.Drawing.Color.Transparent
        Me.SelGR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelGR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelGR.Location = New System.Drawing.Point(8, 144)
        Me.SelGR.Name = "SelGR"
        Me.SelGR.Size = New System.Drawing.Size(296, 24)
        Me.SelGR.TabIndex = 185
        Me.SelGR.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Info
        '
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 222)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(642, 40)
        Me.Info.TabIndex = 190
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button8
        '
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Polygone"
        Me.Button8.Location = New System.Drawing.Point(128, 104)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(184, 32)
        Me.Button8.TabIndex = 195
        Me.Button8.Text = "Changer les propriétés d'un groupe"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.Location = New System.Drawing.Point(184, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 24)
        Me.Button6.TabIndex = 194
        Me.Button6.Text = "Supprimer un groupe"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.Location = New System.Drawing.Point(504, 8)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(128, 24)
        Me.Button7.TabIndex = 196
        Me.Button7.Text = "Supprimer un identifiant"
        '
        'IsMessage
        '
        Me.IsMessage.BackColor = System.Drawing.Color.Transparent
        Me.IsMessage.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsMessage.Checked = True
        Me.IsMessage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsMessage.Location = New System.Drawing.Point(376, 232)
        Me.IsMessage.Name = "IsMessage"
        Me.IsMessage.Size = New System.Drawing.Size(144, 16)
        Me.IsMessage.TabIndex = 199
        Me.IsMessage.Text = "Afficher les messages"
        Me.IsMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button9
        '
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Legende"
        Me.Button9.Location = New System.Drawing.Point(536, 176)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(96, 32)
        Me.Button9.TabIndex = 200
        Me.Button9.Text = "Paramétrer la légende"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(184, 40)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(120, 24)
        Me.Button10.TabIndex = 203
        Me.Button10.Text = "Renommer un groupe"
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(336, 104)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(128, 24)
        Me.Button11.TabIndex = 204
        Me.Button11.Text = "Renommer un identifiant"
        '
        'IsLegend
        '
        Me.IsLegend.BackColor = System.Drawing.Color.Transparent
        Me.IsLegend.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsLegend.Checked = True
        Me.IsLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsLegend.Location = New System.Drawing.Point(392, 184)
        Me.IsLegend.Name = "IsLegend"
        Me.IsLegend.Size = New System.Drawing.Size(128, 16)
        Me.IsLegend.TabIndex = 205
        Me.IsLegend.Text = "Afficher la légende"
        Me.IsLegend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsDrawOnlyIntersect
        '
        Me.IsDrawOnlyIntersect.BackColor = System.Drawing.Color.Transparent
        Me.IsDrawOnlyIntersect.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsDrawOnlyIntersect.Location = New System.Drawing.Point(312, 248)
        Me.IsDrawOnlyIntersect.Name = "IsDrawOnlyIntersect"
        Me.IsDrawOnlyIntersect.Size = New System.Drawing.Size(208, 16)
        Me.IsDrawOnlyIntersect.TabIndex = 213
        Me.IsDrawOnlyIntersect.Text = "Dessiner l'intersection uniquement"
        Me.IsDrawOnlyIntersect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button13
        '
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button13.ImageString = "FondCarteSave"
        Me.Button13.Location = New System.Drawing.Point(8, 224)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(120, 40)
        Me.Button13.TabIndex = 217
        Me.Button13.Text = "Enregistrer le groupe sous ..."
        '
        'Button12
        '
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageString = "Calques"
        Me.Button12.Location = New System.Drawing.Point(184, 72)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(120, 24)
        Me.Button12.TabIndex = 218
        Me.Button12.Text = "Activer le calque"
        '
        'Button14
        '
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.Location = New System.Drawing.Point(8, 176)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(120, 40)
        Me.Button14.TabIndex = 219
        Me.Button14.Text = "Ouvrir un groupe de polygônes"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button15
        '
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageString = "Polygone"
        Me.Button15.Location = New System.Drawing.Point(504, 40)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(128, 24)
        Me.Button15.TabIndex = 220
        Me.Button15.Text = "Modifier le dessin de la zone"
        '
        'AddID
        '
        Me.AddID.BackColor = System.Drawing.Color.White
        Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddID.Lines = New String(-1) {}
        Me.AddID.Location = New System.Drawing.Point(328, 64)
        Me.AddID.Multiline = True
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(112, 32)
        Me.AddID.TabIndex = 222
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(328, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 221
        Me.Label3.Text = "Identifiant à renommer"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "SelrazoOpaque"
        Me.Button3.Location = New System.Drawing.Point(136, 224)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 40)
        Me.Button3.TabIndex = 223
        Me.Button3.Text = "Associer des valeurs aux identifiants du groupe"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Histogramme"
        Me.Button5.Location = New System.Drawing.Point(256, 176)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 40)
        Me.Button5.TabIndex = 224
        Me.Button5.Text = "Gestion des variables supplémentaires"
        '
        'Button17
        '
        Me.Button17.ImageString = "FondCarteAdd"
        Me.Button17.Location = New System.Drawing.Point(136, 176)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(112, 40)
        Me.Button17.TabIndex = 225
        Me.Button17.Text = "Fusionner des groupes"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "PolygoneScinder"
        Me.Button4.Location = New System.Drawing.Point(448, 72)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 226
        Me.Button4.Text = "Découper la zone"
        '
        'Button16
        '
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.ImageString = "PolygoneScinder"
        Me.Button16.Location = New System.Drawing.Point(544, 72)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(88, 24)
        Me.Button16.TabIndex = 227
        Me.Button16.Text = "Splitter les polygones"
        '
        'DessinPolygones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 312)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinPolygones"
        Me.Text = "Dessin et gestion des polygones"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
