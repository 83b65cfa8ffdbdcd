Namespace Formes.Dessin.Rapports
Partial Class DessinRapports
     Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'Warning : pour tout ajout dans cette fenêtre, utiliser l'EDI Visual Studio : il met automatiquement à jour toutes les références

    'NOTE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinRapports))
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SelGR = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AddGR = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListeGR = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button13 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(120, 96)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(104, 32)
        Me.Button10.TabIndex = 245
        Me.Button10.Text = "Renommer un rapport"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(192, 56)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(160, 32)
        Me.Button8.TabIndex = 241
        Me.Button8.Text = "Changer les propriétés du rapport"
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Supprimer"
        Me.Button6.Location = New System.Drawing.Point(8, 136)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 32)
        Me.Button6.TabIndex = 239
        Me.Button6.Text = "Supprimer un rapport"
        '
        'SelGR
        '
        Me.SelGR.BackColor = System.Drawing.Color.Transparent
        Me.SelGR.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelGR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelGR.Location = New System.Drawing.Point(192, 24)
        Me.SelGR.Name = "SelGR"
        Me.SelGR.Size = New System.Drawing.Size(160, 24)
        Me.SelGR.TabIndex = 234
        Me.SelGR.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(192, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 232
        Me.Label5.Text = "Rapport sélectionné"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddGR
        '
        Me.AddGR.BackColor = System.Drawing.Color.White
        Me.AddGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddGR.Lines = New String(-1) {}
        Me.AddGR.Location = New System.Drawing.Point(8, 64)
        Me.AddGR.Name = "AddGR"
        Me.AddGR.Size = New System.Drawing.Size(168, 25)
        Me.AddGR.TabIndex = 229
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 228
        Me.Label2.Text = "Nom du rapport à ajouter"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeGR
        '
        Me.ListeGR.Location = New System.Drawing.Point(8, 24)
        Me.ListeGR.Name = "ListeGR"
        Me.ListeGR.Size = New System.Drawing.Size(168, 22)
        Me.ListeGR.TabIndex = 225
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(160, 16)
        Me.Label20.TabIndex = 224
        Me.Label20.Text = "Liste des rapports"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(8, 96)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 32)
        Me.Button1.TabIndex = 222
        Me.Button1.Text = "Ajouter un rapport"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(264, 184)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 32)
        Me.Fermer.TabIndex = 221
        Me.Fermer.Text = "Fermer"
        '
        'Button14
        '
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.Location = New System.Drawing.Point(264, 96)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(96, 32)
        Me.Button14.TabIndex = 267
        Me.Button14.Text = "Ouvrir un modèle"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button13
        '
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button13.Location = New System.Drawing.Point(264, 136)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(96, 32)
        Me.Button13.TabIndex = 266
        Me.Button13.Text = "Enregistrer un modèle ..."
        '
        'DessinRapports
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(370, 224)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.Button13)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button8)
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
        Me.Name = "DessinRapports"
        Me.Text = "Rapports statistiques"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents SelGR As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents AddGR As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button13 As Selrazo.Windows.Forms.Button
End Class
End Namespace
