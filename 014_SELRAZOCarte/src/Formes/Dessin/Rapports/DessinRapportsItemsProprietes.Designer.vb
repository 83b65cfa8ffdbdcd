Namespace Formes.Dessin.Rapports
Partial Class DessinRapportsItemsProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinRapportsItemsProprietes))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Aide = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Alignement = New System.Windows.Forms.ComboBox
        Me.PositionRelative = New System.Windows.Forms.ComboBox
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.PText = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Libelle = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.FD = New System.Windows.Forms.FontDialog
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Alignement)
        Me.PanelControls.Controls.Add(Me.PositionRelative)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(778, 262)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(672, 280)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 190
        Me.Fermer.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(568, 280)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 189
        Me.Button1.Text = "Appliquer"
        '
        'Aide
        '
        Me.Aide.BackColor = System.Drawing.Color.Transparent
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Aide.Location = New System.Drawing.Point(400, 8)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(368, 136)
        Me.Aide.TabIndex = 208
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(232, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 207
        Me.Label6.Text = "Alignement"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Alignement
        '
        Me.Alignement.Location = New System.Drawing.Point(232, 49)
        Me.Alignement.Name = "Alignement"
        Me.Alignement.Size = New System.Drawing.Size(136, 22)
        Me.Alignement.TabIndex = 206
        '
        'PositionRelative
        '
        Me.PositionRelative.Location = New System.Drawing.Point(232, 89)
        Me.PositionRelative.Name = "PositionRelative"
        Me.PositionRelative.Size = New System.Drawing.Size(136, 22)
        Me.PositionRelative.TabIndex = 206
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(400, 152)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(368, 120)
        Me.P.TabIndex = 200
        Me.P.TabStop = False
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.Location = New System.Drawing.Point(232, 8)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(136, 24)
        Me.Button6.TabIndex = 197
        Me.Button6.Text = "Police ..."
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.PText)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(202, 117)
        Me.GroupBox1.TabIndex = 209
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Couleurs"
        '
        'PText
        '
        Me.PText.BackColor = System.Drawing.Color.Black
        Me.PText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PText.Location = New System.Drawing.Point(157, 17)
        Me.PText.Name = "PText"
        Me.PText.Size = New System.Drawing.Size(32, 24)
        Me.PText.TabIndex = 205
        Me.PText.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(7, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 16)
        Me.Label1.TabIndex = 204
        Me.Label1.Text = "Couleur du texte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 144)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(376, 128)
        Me.Libelle.TabIndex = 211
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(16, 128)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(208, 16)
        Me.Label2.TabIndex = 212
        Me.Label2.Text = "Texte de l'item (avec macros variables)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(232, 73)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 215
        Me.Label3.Text = "Position relative"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Bordures"
        Me.Button2.Location = New System.Drawing.Point(11, 58)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(133, 45)
        Me.Button2.TabIndex = 211
        Me.Button2.Text = "Bordure et arrière plan..."
        '
        'DessinRapportsItemsProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(778, 312)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinRapportsItemsProprietes"
        Me.Text = "Propriétés des items"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Alignement As System.Windows.Forms.ComboBox
    Friend WithEvents PositionRelative As System.Windows.Forms.ComboBox
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PText As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button

End Class
End Namespace
