Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SymbolesBibliotheque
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

    Friend WithEvents Path As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LSymboles As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonSymbole As Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SymbolesBibliotheque))
        Me.Path = New Selrazo.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.LSymboles = New System.Windows.Forms.ComboBox
        Me.ButtonSymbole = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'Path
        '
        Me.Path.BackColor = System.Drawing.Color.White
        Me.Path.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Path.Lines = New String(-1) {}
        Me.Path.Location = New System.Drawing.Point(8, 24)
        Me.Path.Multiline = True
        Me.Path.Name = "Path"
        Me.Path.Size = New System.Drawing.Size(296, 24)
        Me.Path.TabIndex = 71
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(8, 8)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(168, 16)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Bibliothèque de symboles"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(8, 56)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(128, 16)
        Me.Label8.TabIndex = 69
        Me.Label8.Text = "Liste des symboles"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LSymboles
        '
        Me.LSymboles.Location = New System.Drawing.Point(8, 72)
        Me.LSymboles.Name = "LSymboles"
        Me.LSymboles.Size = New System.Drawing.Size(136, 22)
        Me.LSymboles.TabIndex = 68
        '
        'ButtonSymbole
        '
        Me.ButtonSymbole.Location = New System.Drawing.Point(320, 24)
        Me.ButtonSymbole.Name = "ButtonSymbole"
        Me.ButtonSymbole.Size = New System.Drawing.Size(120, 24)
        Me.ButtonSymbole.TabIndex = 101
        Me.ButtonSymbole.Text = "Parcourir ..."
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(152, 56)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(288, 256)
        Me.P.TabIndex = 102
        Me.P.TabStop = False
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(8, 240)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 32)
        Me.Button1.TabIndex = 177
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(8, 280)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(128, 32)
        Me.Fermer.TabIndex = 176
        Me.Fermer.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Symboles"
        Me.Button2.Location = New System.Drawing.Point(8, 104)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(128, 32)
        Me.Button2.TabIndex = 178
        Me.Button2.Text = "Editer ..."
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Symboles"
        Me.Button3.Location = New System.Drawing.Point(8, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(128, 32)
        Me.Button3.TabIndex = 179
        Me.Button3.Text = "Créer ..."
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Bitmap"
        Me.Button4.Location = New System.Drawing.Point(8, 184)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(128, 32)
        Me.Button4.TabIndex = 180
        Me.Button4.Text = "Exporter (bmp) ..."
        '
        'SymbolesBibliotheque
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(450, 320)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.ButtonSymbole)
        Me.PanelControls.Controls.Add(Me.Path)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.LSymboles)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "SymbolesBibliotheque"
        Me.Text = "Bibliotheque de symboles"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
