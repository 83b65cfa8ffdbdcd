Namespace Formes.Proprietes
Partial Class SymboleExportBMP
    Inherits Global.Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Global.Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Global.Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents W As Global.Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents H As Global.Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SymboleExportBMP))
        Me.Button1 = New Global.Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Global.Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox
        Me.W = New Global.Selrazo.Windows.Forms.MyNumericUpDown
        Me.H = New Global.Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        CType(Me.W, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.W)
        Me.PanelControls.Controls.Add(Me.H)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(642, 510)
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Bitmap"
        Me.Button1.Location = New System.Drawing.Point(424, 520)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 32)
        Me.Button1.TabIndex = 180
        Me.Button1.Text = "Enregistrer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(528, 520)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(104, 32)
        Me.Fermer.TabIndex = 179
        Me.Fermer.Text = "Fermer"
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(640, 488)
        Me.P.TabIndex = 178
        Me.P.TabStop = False
        '
        'W
        '
        Me.W.Location = New System.Drawing.Point(416, 496)
        Me.W.Maximum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.W.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.W.Name = "W"
        Me.W.Size = New System.Drawing.Size(48, 20)
        Me.W.TabIndex = 184
        Me.W.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'H
        '
        Me.H.Location = New System.Drawing.Point(584, 496)
        Me.H.Maximum = New Decimal(New Integer() {1600, 0, 0, 0})
        Me.H.Minimum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(48, 20)
        Me.H.TabIndex = 183
        Me.H.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(464, 496)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 182
        Me.Label1.Text = "Hauteur de l'image"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(296, 496)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 181
        Me.Label6.Text = "Largeur de l'image"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SymboleExportBMP
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(642, 560)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Symbole"
        Me.IsHeader = True
        Me.Name = "SymboleExportBMP"
        Me.Text = "Export de symbole au format BMP"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.W, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
