Imports Selrazo.Windows.Forms

Namespace Formes.Dessin.Objets
Partial Class DessinObjets
    Inherits MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
	<Global.System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinObjets))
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
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Info = New System.Windows.Forms.Label()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsMessage = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(536, 176)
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
        Me.Label20.Text = "Liste des groupes d'objets"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(328, 96)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 24)
        Me.Button2.TabIndex = 174
        Me.Button2.Text = "Ajouter un identifiant"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(144, 24)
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
        'AddID
        '
        Me.AddID.BackColor = System.Drawing.Color.White
        Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddID.Lines = New String(-1) {}
        Me.AddID.Location = New System.Drawing.Point(328, 64)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(144, 25)
        Me.AddID.TabIndex = 182
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(328, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 181
        Me.Label3.Text = "Identifiant à ajouter"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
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
        Me.SelGR.Size = New System.Drawing.Size(272, 24)
        Me.SelGR.TabIndex = 185
        Me.SelGR.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(432, 176)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 40)
        Me.Button3.TabIndex = 188
        Me.Button3.Text = "Ajouter l'objet au groupe"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Crayon"
        Me.Button4.Location = New System.Drawing.Point(312, 176)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 40)
        Me.Button4.TabIndex = 187
        Me.Button4.Text = "Commencer le dessin de l'objet"
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "SupprimerPoint"
        Me.Button5.Location = New System.Drawing.Point(184, 176)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(120, 40)
        Me.Button5.TabIndex = 189
        Me.Button5.Text = "Effacer le dernier point de l'objet"
        '
        'Info
        '
        Me.Info.BackColor = System.Drawing.Color.Transparent
        Me.Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Info.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Info.Font = New System.Drawing.Font("Comic Sans MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Info.Location = New System.Drawing.Point(0, 224)
        Me.Info.Name = "Info"
        Me.Info.Size = New System.Drawing.Size(642, 40)
        Me.Info.TabIndex = 190
        Me.Info.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button8
        '
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Points"
        Me.Button8.Location = New System.Drawing.Point(184, 56)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(120, 40)
        Me.Button8.TabIndex = 195
        Me.Button8.Text = "Changer les propriétés d'un groupe"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.Location = New System.Drawing.Point(184, 24)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 24)
        Me.Button6.TabIndex = 194
        Me.Button6.Text = "Supprimer un groupe"
        '
        'Button7
        '
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.Location = New System.Drawing.Point(504, 24)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(128, 24)
        Me.Button7.TabIndex = 196
        Me.Button7.Text = "Supprimer un identifiant"
        '
        'IsMessage
        '
        Me.IsMessage.BackColor = System.Drawing.Color.Transparent
        Me.IsMessage.Checked = True
        Me.IsMessage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IsMessage.Location = New System.Drawing.Point(8, 192)
        Me.IsMessage.Name = "IsMessage"
        Me.IsMessage.Size = New System.Drawing.Size(160, 16)
        Me.IsMessage.TabIndex = 197
        Me.IsMessage.Text = "Afficher les messages"
        '
        'DessinObjets
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 264)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.IsMessage)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.Button5)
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
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinObjets"
        Me.Text = "Dessin et gestion des objets"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents AddGR As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents SelID As System.Windows.Forms.Label
    Friend WithEvents SelGR As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsMessage As System.Windows.Forms.CheckBox
End Class
End Namespace
