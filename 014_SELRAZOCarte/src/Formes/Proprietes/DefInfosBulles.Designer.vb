Namespace Formes.Proprietes
Partial Class DefInfosBulles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Friend WithEvents PBack As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Libelle As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents PBord As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Opac As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DefInfosBulles))
        Me.PBack = New System.Windows.Forms.PictureBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.P = New System.Windows.Forms.PictureBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Aide = New System.Windows.Forms.Label
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Libelle = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PBord = New System.Windows.Forms.PictureBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Opac = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PBack
        '
        Me.PBack.BackColor = System.Drawing.Color.Black
        Me.PBack.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBack.Location = New System.Drawing.Point(520, 144)
        Me.PBack.Name = "PBack"
        Me.PBack.Size = New System.Drawing.Size(29, 24)
        Me.PBack.TabIndex = 65
        Me.PBack.TabStop = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(416, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 64
        Me.Label3.Text = "Couleur du fond"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Black
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(520, 112)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(29, 24)
        Me.P.TabIndex = 63
        Me.P.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(408, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Couleur du texte"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Aide
        '
        Me.Aide.BackColor = System.Drawing.Color.Transparent
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Aide.Location = New System.Drawing.Point(16, 8)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(264, 264)
        Me.Aide.TabIndex = 61
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Aide.UseMnemonic = False
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.Location = New System.Drawing.Point(296, 112)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(72, 24)
        Me.Button6.TabIndex = 60
        Me.Button6.Text = "Police ..."
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(296, 32)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(280, 72)
        Me.Libelle.TabIndex = 59
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(304, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Libelle"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(504, 248)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 57
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(400, 248)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 56
        Me.Button3.Text = "Appliquer"
        '
        'PBord
        '
        Me.PBord.BackColor = System.Drawing.Color.Black
        Me.PBord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBord.Location = New System.Drawing.Point(520, 176)
        Me.PBord.Name = "PBord"
        Me.PBord.Size = New System.Drawing.Size(29, 24)
        Me.PBord.TabIndex = 67
        Me.PBord.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(416, 184)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 16)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Couleur du bord"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(480, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 16)
        Me.Label5.TabIndex = 69
        Me.Label5.Text = "Opacité (%)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Opac
        '
        Me.Opac.Location = New System.Drawing.Point(424, 216)
        Me.Opac.Name = "Opac"
        Me.Opac.ReadOnly = True
        Me.Opac.Size = New System.Drawing.Size(48, 20)
        Me.Opac.TabIndex = 68
        Me.Opac.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'DefInfosBulles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(586, 280)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Opac)
        Me.PanelControls.Controls.Add(Me.PBord)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.PBack)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DefInfosBulles"
        Me.Text = "Infos bulles"
        CType(Me.Opac, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
