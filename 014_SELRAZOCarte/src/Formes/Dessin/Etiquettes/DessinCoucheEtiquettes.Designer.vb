Namespace Formes.Dessin.Etiquettes
Partial Class DessinCoucheEtiquettes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents LDest As System.Windows.Forms.Label
    Friend WithEvents GRDest As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ParentDEST As System.Windows.Forms.ComboBox


    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinCoucheEtiquettes))
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.LDest = New System.Windows.Forms.Label
        Me.GRDest = New System.Windows.Forms.ComboBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.ParentDEST = New System.Windows.Forms.ComboBox
        Me.LabelCouche = New SELRAZO.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.LabelCouche)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.LDest)
        Me.PanelControls.Controls.Add(Me.GRDest)
        Me.PanelControls.Controls.Add(Me.Label15)
        Me.PanelControls.Controls.Add(Me.ParentDEST)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(290, 190)
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Texte"
        Me.Button5.Location = New System.Drawing.Point(136, 160)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(144, 32)
        Me.Button5.TabIndex = 66
        Me.Button5.Text = "Modifier"
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(208, 200)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 32)
        Me.Button4.TabIndex = 64
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(112, 200)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 63
        Me.Button3.Text = "Appliquer"
        '
        'LDest
        '
        Me.LDest.BackColor = System.Drawing.Color.Transparent
        Me.LDest.Location = New System.Drawing.Point(152, 8)
        Me.LDest.Name = "LDest"
        Me.LDest.Size = New System.Drawing.Size(112, 16)
        Me.LDest.TabIndex = 277
        Me.LDest.Text = "Nom du groupe"
        Me.LDest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRDest
        '
        Me.GRDest.Location = New System.Drawing.Point(152, 24)
        Me.GRDest.Name = "GRDest"
        Me.GRDest.Size = New System.Drawing.Size(128, 22)
        Me.GRDest.TabIndex = 276
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(16, 8)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 16)
        Me.Label15.TabIndex = 275
        Me.Label15.Text = "Type de parent"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentDEST
        '
        Me.ParentDEST.Location = New System.Drawing.Point(16, 24)
        Me.ParentDEST.Name = "ParentDEST"
        Me.ParentDEST.Size = New System.Drawing.Size(128, 22)
        Me.ParentDEST.TabIndex = 274
        '
        'LabelCouche
        '
        Me.LabelCouche.BackColor = System.Drawing.Color.White
        Me.LabelCouche.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LabelCouche.Lines = New String(-1) {}
        Me.LabelCouche.Location = New System.Drawing.Point(16, 72)
        Me.LabelCouche.Multiline = True
        Me.LabelCouche.Name = "LabelCouche"
        Me.LabelCouche.Size = New System.Drawing.Size(264, 80)
        Me.LabelCouche.TabIndex = 279
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.TabIndex = 278
        Me.Label1.Text = "Libellé de la couche d'étiquettes"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DessinCoucheEtiquettes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(290, 240)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinCoucheEtiquettes"
        Me.Text = "Propriétés de la couche d'étiquettes"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelCouche As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
