Namespace Formes.Dessin
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PositionRelativeEtiquettes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Vous pouvez la modifier à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PositionRelativeEtiquettes))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.Location = New System.Drawing.Point(344, 360)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 57
        Me.Button1.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.Location = New System.Drawing.Point(248, 360)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Appliquer"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(384, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 16)
        Me.Label7.TabIndex = 192
        Me.Label7.Text = "Aperçu"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(8, 32)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(424, 320)
        Me.PApercu.TabIndex = 191
        Me.PApercu.TabStop = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(56, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 16)
        Me.Label8.TabIndex = 208
        Me.Label8.Text = "X"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(8, 8)
        Me.X.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.X.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(48, 20)
        Me.X.TabIndex = 207
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(144, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 16)
        Me.Label4.TabIndex = 215
        Me.Label4.Text = "Y"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(96, 8)
        Me.Y.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Y.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 20)
        Me.Y.TabIndex = 214
        '
        'PositionRelativeEtiquettes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 392)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "PositionRelativeEtiquettes"
        Me.Text = "Position des étiquettes"
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
