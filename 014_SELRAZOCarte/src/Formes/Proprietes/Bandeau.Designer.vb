Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bandeau
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents OrienteBandeau As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents IsBandeau As System.Windows.Forms.CheckBox
    Friend WithEvents TBandeau As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents PText As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Bandeau))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.OrienteBandeau = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TBandeau = New Selrazo.Windows.Forms.TextBox()
        Me.IsBandeau = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.PText = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.SuspendLayout()
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(448, 168)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(360, 168)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        '
        'OrienteBandeau
        '
        Me.OrienteBandeau.Items.AddRange(New Object() {"Horizontal", "Vertical"})
        Me.OrienteBandeau.Location = New System.Drawing.Point(328, 32)
        Me.OrienteBandeau.Name = "OrienteBandeau"
        Me.OrienteBandeau.Size = New System.Drawing.Size(200, 22)
        Me.OrienteBandeau.TabIndex = 136
        Me.OrienteBandeau.Text = "Vertical"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(328, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(192, 16)
        Me.Label4.TabIndex = 135
        Me.Label4.Text = "Orientation du bandeau"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(16, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(384, 16)
        Me.Label8.TabIndex = 134
        Me.Label8.Text = "Texte du bandeau (pour entrer un caractère spécial tapez &numero_ASCII)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TBandeau
        '
        Me.TBandeau.BackColor = System.Drawing.Color.White
        Me.TBandeau.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TBandeau.Lines = New String(-1) {}
        Me.TBandeau.Location = New System.Drawing.Point(16, 80)
        Me.TBandeau.Multiline = True
        Me.TBandeau.Name = "TBandeau"
        Me.TBandeau.Size = New System.Drawing.Size(512, 40)
        Me.TBandeau.TabIndex = 133
        '
        'IsBandeau
        '
        Me.IsBandeau.BackColor = System.Drawing.Color.Transparent
        Me.IsBandeau.Location = New System.Drawing.Point(16, 32)
        Me.IsBandeau.Name = "IsBandeau"
        Me.IsBandeau.Size = New System.Drawing.Size(232, 16)
        Me.IsBandeau.TabIndex = 132
        Me.IsBandeau.Text = "Afficher un bandeau vertical ou horizontal"
        '
        'Button3
        '
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.Location = New System.Drawing.Point(16, 128)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 16)
        Me.Button3.TabIndex = 140
        Me.Button3.Text = "Ouvrir un fichier txt"
        '
        'PText
        '
        Me.PText.BackColor = System.Drawing.Color.White
        Me.PText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PText.Location = New System.Drawing.Point(392, 128)
        Me.PText.Name = "PText"
        Me.PText.Size = New System.Drawing.Size(32, 24)
        Me.PText.TabIndex = 143
        Me.PText.TabStop = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(256, 136)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 16)
        Me.Label2.TabIndex = 142
        Me.Label2.Text = "Couleur du texte"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button6
        '
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.Location = New System.Drawing.Point(456, 128)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(72, 24)
        Me.Button6.TabIndex = 141
        Me.Button6.Text = "Police ..."
        '
        'Bandeau
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(538, 200)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.OrienteBandeau)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.TBandeau)
        Me.PanelControls.Controls.Add(Me.IsBandeau)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.PText)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Bandeau"
        Me.Text = "Bandeau"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
