Namespace Formes.Dessin.Points

    Partial Public Class DessinVilles

        'Form overrides dispose to clean up the component list.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Required by the Windows Form Designer
        Private components As System.ComponentModel.IContainer

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinVilles))
            Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
            Me.ListeGR = New System.Windows.Forms.ComboBox()
            Me.Label20 = New System.Windows.Forms.Label()
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.ListeID = New System.Windows.Forms.ComboBox()
            Me.Label1 = New System.Windows.Forms.Label()
            Me.AddGR = New Selrazo.Windows.Forms.TextBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.AddID = New Selrazo.Windows.Forms.TextBox()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.Label4 = New System.Windows.Forms.Label()
            Me.Label5 = New System.Windows.Forms.Label()
            Me.SelID = New System.Windows.Forms.Label()
            Me.SelGR = New System.Windows.Forms.Label()
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Info = New System.Windows.Forms.Label()
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsMessage = New System.Windows.Forms.CheckBox()
            Me.Button12 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsLegend = New System.Windows.Forms.CheckBox()
            Me.IsDrawOnlyIntersect = New System.Windows.Forms.CheckBox()
            Me.Button13 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button15 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button16 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button17 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Button17)
            Me.PanelControls.Controls.Add(Me.Button16)
            Me.PanelControls.Controls.Add(Me.Button13)
            Me.PanelControls.Controls.Add(Me.Button14)
            Me.PanelControls.Controls.Add(Me.IsDrawOnlyIntersect)
            Me.PanelControls.Controls.Add(Me.IsLegend)
            Me.PanelControls.Controls.Add(Me.Button12)
            Me.PanelControls.Controls.Add(Me.IsMessage)
            Me.PanelControls.Controls.Add(Me.Button11)
            Me.PanelControls.Controls.Add(Me.Button10)
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.Button9)
            Me.PanelControls.Controls.Add(Me.Button8)
            Me.PanelControls.Controls.Add(Me.Button7)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Info)
            Me.PanelControls.Controls.Add(Me.Button3)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.SelID)
            Me.PanelControls.Controls.Add(Me.SelGR)
            Me.PanelControls.Controls.Add(Me.Label4)
            Me.PanelControls.Controls.Add(Me.Label5)
            Me.PanelControls.Controls.Add(Me.AddID)
            Me.PanelControls.Controls.Add(Me.Label3)
            Me.PanelControls.Controls.Add(Me.AddGR)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.ListeID)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Controls.Add(Me.ListeGR)
            Me.PanelControls.Controls.Add(Me.Label20)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Controls.Add(Me.Fermer)
            Me.PanelControls.Controls.Add(Me.Button15)
            Me.PanelControls.Name = "PanelControls"
            Me.PanelControls.Size = New System.Drawing.Size(666, 276)
            '
            'Fermer
            '
            Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
            Me.Fermer.ImageString = "Valider"
            Me.Fermer.Location = New System.Drawing.Point(560, 240)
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
            Me.Label20.Size = New System.Drawing.Size(160, 16)
            Me.Label20.TabIndex = 175
            Me.Label20.Text = "Liste des groupes de points"
            Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button2
            '
            Me.Button2.ImageString = "Add"
            Me.Button2.Location = New System.Drawing.Point(352, 112)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(144, 24)
            Me.Button2.TabIndex = 174
            Me.Button2.Text = "Ajouter un identifiant"
            '
            'Button1
            '
            Me.Button1.ImageString = "Add"
            Me.Button1.Location = New System.Drawing.Point(8, 104)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(128, 32)
            Me.Button1.TabIndex = 173
            Me.Button1.Text = "Ajouter un groupe"
            '
            'ListeID
            '
            Me.ListeID.Location = New System.Drawing.Point(352, 24)
            Me.ListeID.Name = "ListeID"
            Me.ListeID.Size = New System.Drawing.Size(168, 22)
            Me.ListeID.TabIndex = 178
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.Transparent
            Me.Label1.Location = New System.Drawing.Point(352, 8)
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
            Me.AddGR.Size = New System.Drawing.Size(168, 25)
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
            'AddID
            '
            Me.AddID.BackColor = System.Drawing.Color.White
            Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
            Me.AddID.Lines = New String(-1) {}
            Me.AddID.Location = New System.Drawing.Point(352, 64)
            Me.AddID.Multiline = True
            Me.AddID.Name = "AddID"
            Me.AddID.Size = New System.Drawing.Size(144, 40)
            Me.AddID.TabIndex = 182
            '
            'Label3
            '
            Me.Label3.BackColor = System.Drawing.Color.Transparent
            Me.Label3.Location = New System.Drawing.Point(352, 48)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(136, 16)
            Me.Label3.TabIndex = 181
            Me.Label3.Text = "Identifiant à ajouter"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Label4
            '
            Me.Label4.BackColor = System.Drawing.Color.Transparent
            Me.Label4.Location = New System.Drawing.Point(352, 136)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(136, 16)
            Me.Label4.TabIndex = 184
            Me.Label4.Text = "Identifiant sélectionné"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Label5
            '
            Me.Label5.BackColor = System.Drawing.Color.Transparent
            Me.Label5.Location = New System.Drawing.Point(8, 136)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(136, 16)
            Me.Label5.TabIndex = 183
            Me.Label5.Text = "Groupe sélectionné"
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'SelID
            '
            Me.SelID.BackColor = System.Drawing.Color.Transparent
            Me.SelID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.SelID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SelID.Location = New System.Drawing.Point(352, 152)
            Me.SelID.Name = "SelID"
            Me.SelID.Size = New System.Drawing.Size(304, 24)
            Me.SelID.TabIndex = 186
            Me.SelID.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'SelGR
            '
            Me.SelGR.BackColor = System.Drawing.Color.Transparent
            Me.SelGR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.SelGR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.SelGR.Location = New System.Drawing.Point(8, 152)
            Me.SelGR.Name = "SelGR"
            Me.SelGR.Size = New System.Drawing.Size(304, 24)
            Me.SelGR.TabIndex = 185
            Me.SelGR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Button3
            '
            Me.Button3.ImageString = "Add"
            Me.Button3.Location = New System.Drawing.Point(528, 112)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(128, 32)
            Me.Button3.TabIndex = 188
            Me.Button3.Text = "Ajouter le point au groupe"
            '
            'Button4
            '
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.ImageString = "NuagePoints"
            Me.Button4.Location = New System.Drawing.Point(528, 80)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(128, 24)
            Me.Button4.TabIndex = 187
            Me.Button4.Text = "Positionner des points"
            '
            'Info
            '
            Me.Info.BackColor = System.Drawing.Color.Transparent
            Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Info.Location = New System.Drawing.Point(0, 236)
            Me.Info.Name = "Info"
            Me.Info.Size = New System.Drawing.Size(666, 40)
            Me.Info.TabIndex = 190
            Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Button6
            '
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "Supprimer"
            Me.Button6.Location = New System.Drawing.Point(192, 8)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(120, 24)
            Me.Button6.TabIndex = 191
            Me.Button6.Text = "Supprimer un groupe"
            '
            'Button7
            '
            Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
            Me.Button7.ImageString = "Supprimer"
            Me.Button7.Location = New System.Drawing.Point(528, 16)
            Me.Button7.Name = "Button7"
            Me.Button7.Size = New System.Drawing.Size(128, 24)
            Me.Button7.TabIndex = 192
            Me.Button7.Text = "Supprimer un identifiant"
            '
            'Button8
            '
            Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
            Me.Button8.ImageString = "Points"
            Me.Button8.Location = New System.Drawing.Point(152, 104)
            Me.Button8.Name = "Button8"
            Me.Button8.Size = New System.Drawing.Size(160, 32)
            Me.Button8.TabIndex = 193
            Me.Button8.Text = "Changer les propriétés d'un groupe"
            '
            'Button9
            '
            Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
            Me.Button9.ImageString = "Legende"
            Me.Button9.Location = New System.Drawing.Point(560, 184)
            Me.Button9.Name = "Button9"
            Me.Button9.Size = New System.Drawing.Size(96, 48)
            Me.Button9.TabIndex = 194
            Me.Button9.Text = "Paramétrer la légende"
            '
            'Button5
            '
            Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
            Me.Button5.ImageString = "Histogramme"
            Me.Button5.Location = New System.Drawing.Point(272, 184)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(120, 48)
            Me.Button5.TabIndex = 195
            Me.Button5.Text = "Gestion des variables supplémentaires"
            '
            'Button11
            '
            Me.Button11.Location = New System.Drawing.Point(528, 48)
            Me.Button11.Name = "Button11"
            Me.Button11.Size = New System.Drawing.Size(128, 24)
            Me.Button11.TabIndex = 208
            Me.Button11.Text = "Renommer un identifiant"
            '
            'Button10
            '
            Me.Button10.Location = New System.Drawing.Point(192, 40)
            Me.Button10.Name = "Button10"
            Me.Button10.Size = New System.Drawing.Size(120, 24)
            Me.Button10.TabIndex = 207
            Me.Button10.Text = "Renommer un groupe"
            '
            'IsMessage
            '
            Me.IsMessage.BackColor = System.Drawing.Color.Transparent
            Me.IsMessage.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsMessage.Checked = True
            Me.IsMessage.CheckState = System.Windows.Forms.CheckState.Checked
            Me.IsMessage.Location = New System.Drawing.Point(392, 240)
            Me.IsMessage.Name = "IsMessage"
            Me.IsMessage.Size = New System.Drawing.Size(144, 16)
            Me.IsMessage.TabIndex = 209
            Me.IsMessage.Text = "Afficher les messages"
            Me.IsMessage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button12
            '
            Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
            Me.Button12.ImageString = "SelrazoOpaque"
            Me.Button12.Location = New System.Drawing.Point(136, 240)
            Me.Button12.Name = "Button12"
            Me.Button12.Size = New System.Drawing.Size(152, 40)
            Me.Button12.TabIndex = 210
            Me.Button12.Text = "Associer des valeurs aux identifiants du groupe"
            '
            'IsLegend
            '
            Me.IsLegend.BackColor = System.Drawing.Color.Transparent
            Me.IsLegend.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsLegend.Checked = True
            Me.IsLegend.CheckState = System.Windows.Forms.CheckState.Checked
            Me.IsLegend.Location = New System.Drawing.Point(408, 200)
            Me.IsLegend.Name = "IsLegend"
            Me.IsLegend.Size = New System.Drawing.Size(128, 16)
            Me.IsLegend.TabIndex = 211
            Me.IsLegend.Text = "Afficher la légende"
            Me.IsLegend.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'IsDrawOnlyIntersect
            '
            Me.IsDrawOnlyIntersect.BackColor = System.Drawing.Color.Transparent
            Me.IsDrawOnlyIntersect.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsDrawOnlyIntersect.Location = New System.Drawing.Point(376, 256)
            Me.IsDrawOnlyIntersect.Name = "IsDrawOnlyIntersect"
            Me.IsDrawOnlyIntersect.Size = New System.Drawing.Size(160, 24)
            Me.IsDrawOnlyIntersect.TabIndex = 215
            Me.IsDrawOnlyIntersect.Text = "Dessiner l'intersection uniquement"
            Me.IsDrawOnlyIntersect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button13
            '
            Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
            Me.Button13.ImageString = "Calques"
            Me.Button13.Location = New System.Drawing.Point(192, 72)
            Me.Button13.Name = "Button13"
            Me.Button13.Size = New System.Drawing.Size(120, 24)
            Me.Button13.TabIndex = 220
            Me.Button13.Text = "Activer le calque"
            '
            'Button14
            '
            Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
            Me.Button14.ImageString = "FondCarteSave"
            Me.Button14.Location = New System.Drawing.Point(8, 240)
            Me.Button14.Name = "Button14"
            Me.Button14.Size = New System.Drawing.Size(112, 40)
            Me.Button14.TabIndex = 219
            Me.Button14.Text = "Enregistrer le groupe sous ..."
            '
            'Button15
            '
            Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
            Me.Button15.ImageString = "FondCarteAdd"
            Me.Button15.Location = New System.Drawing.Point(8, 184)
            Me.Button15.Name = "Button15"
            Me.Button15.Size = New System.Drawing.Size(112, 48)
            Me.Button15.TabIndex = 221
            Me.Button15.Text = "Ouvrir un groupe de points (.msh)"
            '
            'Button16
            '
            Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
            Me.Button16.Location = New System.Drawing.Point(136, 184)
            Me.Button16.Name = "Button16"
            Me.Button16.Size = New System.Drawing.Size(128, 48)
            Me.Button16.TabIndex = 222
            Me.Button16.Text = "Ouvrir un fichier de positions de points (.selrazo)"
            '
            'Button17
            '
            Me.Button17.ImageString = "FondCarteAdd"
            Me.Button17.Location = New System.Drawing.Point(296, 240)
            Me.Button17.Name = "Button17"
            Me.Button17.Size = New System.Drawing.Size(96, 40)
            Me.Button17.TabIndex = 223
            Me.Button17.Text = "Fusionner des groupes"
            '
            'DessinVilles
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(666, 326)
            Me.ControlBox = False
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "DessinVilles"
            Me.Text = "Dessin et gestion des groupes de points"
            Me.PanelControls.ResumeLayout(False)

        End Sub

        Friend WithEvents Fermer As Windows.Forms.Button
        Friend WithEvents Label20 As System.Windows.Forms.Label
        Friend WithEvents Button2 As Windows.Forms.Button
        Friend WithEvents Button1 As Windows.Forms.Button
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
        Friend WithEvents ListeID As System.Windows.Forms.ComboBox
        Friend WithEvents AddGR As Windows.Forms.TextBox
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents AddID As Windows.Forms.TextBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents SelID As System.Windows.Forms.Label
        Friend WithEvents SelGR As System.Windows.Forms.Label
        Friend WithEvents Button3 As Windows.Forms.Button
        Friend WithEvents Button4 As Windows.Forms.Button
        Friend WithEvents Info As System.Windows.Forms.Label
        Friend WithEvents Button6 As Windows.Forms.Button
        Friend WithEvents Button7 As Windows.Forms.Button
        Friend WithEvents Button8 As Windows.Forms.Button
        Friend WithEvents Button9 As Windows.Forms.Button
        Friend WithEvents Button5 As Windows.Forms.Button
        Friend WithEvents Button11 As Windows.Forms.Button
        Friend WithEvents Button10 As Windows.Forms.Button
        Friend WithEvents IsMessage As System.Windows.Forms.CheckBox
        Friend WithEvents Button12 As Windows.Forms.Button
        Friend WithEvents IsLegend As System.Windows.Forms.CheckBox
        Friend WithEvents IsDrawOnlyIntersect As System.Windows.Forms.CheckBox
        Friend WithEvents Button13 As Windows.Forms.Button
        Friend WithEvents Button14 As Windows.Forms.Button
        Friend WithEvents Button15 As Windows.Forms.Button
        Friend WithEvents Button16 As Windows.Forms.Button
        Friend WithEvents Button17 As Windows.Forms.Button

    End Class

End Namespace
