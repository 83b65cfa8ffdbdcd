Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BackIcones
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents P1 As System.Windows.Forms.PictureBox
    Friend WithEvents Opac As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents C1Trans As System.Windows.Forms.CheckBox
    Friend WithEvents IsIcone As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LIcone As System.Windows.Forms.ComboBox
    Friend WithEvents W As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents H As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Filename As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(BackIcones))
        Me.P1 = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Opac = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label11 = New System.Windows.Forms.Label
        Me.LIcone = New System.Windows.Forms.ComboBox
        Me.IsIcone = New System.Windows.Forms.CheckBox
        Me.C1Trans = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.W = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.H = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Filename = New Selrazo.Windows.Forms.TextBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.W, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.Black
        Me.P1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P1.Location = New System.Drawing.Point(200, 32)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(32, 24)
        Me.P1.TabIndex = 32
        Me.P1.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(24, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 24)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Couleur de transparence"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(200, 168)
        Me.Opac.Name = "Opac"
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 182
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(24, 168)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 16)
        Me.Label4.TabIndex = 181
        Me.Label4.Text = "Opacité du réseau (%)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(400, 256)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(512, 256)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(384, 8)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(96, 16)
        Me.Label14.TabIndex = 188
        Me.Label14.Text = "Aperçu"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(384, 24)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(224, 184)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(24, 136)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(160, 16)
        Me.Label11.TabIndex = 205
        Me.Label11.Text = "Liste des icônes disponibles"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LIcone
        '
        Me.LIcone.Location = New System.Drawing.Point(200, 136)
        Me.LIcone.Name = "LIcone"
        Me.LIcone.Size = New System.Drawing.Size(136, 22)
        Me.LIcone.TabIndex = 204
        '
        'IsIcone
        '
        Me.IsIcone.BackColor = System.Drawing.Color.Transparent
        Me.IsIcone.Location = New System.Drawing.Point(16, 8)
        Me.IsIcone.Name = "IsIcone"
        Me.IsIcone.Size = New System.Drawing.Size(168, 16)
        Me.IsIcone.TabIndex = 236
        Me.IsIcone.Text = "Afficher le dessin"
        '
        'C1Trans
        '
        Me.C1Trans.BackColor = System.Drawing.Color.Transparent
        Me.C1Trans.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.C1Trans.Location = New System.Drawing.Point(112, 64)
        Me.C1Trans.Name = "C1Trans"
        Me.C1Trans.Size = New System.Drawing.Size(104, 16)
        Me.C1Trans.TabIndex = 237
        Me.C1Trans.Text = "Transparent"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(24, 224)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 238
        Me.Label1.Text = "Fichier image ou icône"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'W
        '
        Me.W.Location = New System.Drawing.Point(200, 88)
        Me.W.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.W.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.W.Name = "W"
        Me.W.Size = New System.Drawing.Size(48, 20)
        Me.W.TabIndex = 240
        Me.W.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 239
        Me.Label3.Text = "Largeur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'H
        '
        Me.H.Location = New System.Drawing.Point(200, 112)
        Me.H.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.H.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(48, 20)
        Me.H.TabIndex = 242
        Me.H.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 112)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 241
        Me.Label5.Text = "Hauteur"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Filename
        '
        Me.Filename.BackColor = System.Drawing.Color.White
        Me.Filename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Filename.Lines = New String(-1) {}
        Me.Filename.Location = New System.Drawing.Point(200, 216)
        Me.Filename.Multiline = True
        Me.Filename.Name = "Filename"
        Me.Filename.Size = New System.Drawing.Size(408, 28)
        Me.Filename.TabIndex = 243
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(288, 192)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 244
        Me.Button6.Text = "Parcourir"
        '
        'BackIcones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(618, 290)
        Me.PanelControls.Controls.Add(Me.Filename)
        Me.PanelControls.Controls.Add(Me.H)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.W)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.C1Trans)
        Me.PanelControls.Controls.Add(Me.IsIcone)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.LIcone)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.P1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "BackIcones"
        Me.Text = "Propriétés du groupe d'objets"
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.W, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
