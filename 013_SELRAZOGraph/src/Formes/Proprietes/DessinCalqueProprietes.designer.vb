Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinCalqueProprietes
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
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents LabelCalque As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinCalqueProprietes))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label14 = New System.Windows.Forms.Label
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LabelCalque = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(168, 136)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(280, 136)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(8, 64)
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
        Me.PApercu.Location = New System.Drawing.Point(8, 80)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(368, 48)
        Me.PApercu.TabIndex = 187
        Me.PApercu.TabStop = False
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Polygone"
        Me.Button3.Location = New System.Drawing.Point(232, 8)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 56)
        Me.Button3.TabIndex = 207
        Me.Button3.Text = "Paramétrer l'arrière plan et les bordures"
        '
        'LabelCalque
        '
        Me.LabelCalque.BackColor = System.Drawing.Color.White
        Me.LabelCalque.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCalque.Lines = New String(-1) {}
        Me.LabelCalque.Location = New System.Drawing.Point(8, 16)
        Me.LabelCalque.Multiline = True
        Me.LabelCalque.Name = "LabelCalque"
        Me.LabelCalque.Size = New System.Drawing.Size(208, 48)
        Me.LabelCalque.TabIndex = 209
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 16)
        Me.Label3.TabIndex = 208
        Me.Label3.Text = "Libellé du calque"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DessinCalqueProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(386, 162)
        Me.PanelControls.Controls.Add(Me.LabelCalque)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinCalqueProprietes"
        Me.Text = "Propriétés du calque"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
