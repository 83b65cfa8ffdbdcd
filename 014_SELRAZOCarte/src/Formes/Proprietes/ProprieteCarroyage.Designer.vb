Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProprieteCarroyage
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

    Friend WithEvents Rayon As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TypeLISS As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TailleCellules As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents IsAffiche As System.Windows.Forms.CheckBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProprieteCarroyage))
        Me.Rayon = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TypeLISS = New System.Windows.Forms.ComboBox()
        Me.TailleCellules = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IsAffiche = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TailleCellules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsAffiche)
        Me.PanelControls.Controls.Add(Me.TailleCellules)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.TypeLISS)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Rayon)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(192, 192)
        '
        'Rayon
        '
        Me.Rayon.Location = New System.Drawing.Point(136, 96)
        Me.Rayon.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.Rayon.Name = "Rayon"
        Me.Rayon.Size = New System.Drawing.Size(48, 20)
        Me.Rayon.TabIndex = 104
        Me.Rayon.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 96)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 103
        Me.Label6.Text = "Rayon (en pixels)"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(96, 160)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 106
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(8, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 105
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 108
        Me.Label3.Text = "Type du lissage"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TypeLISS
        '
        Me.TypeLISS.Location = New System.Drawing.Point(8, 64)
        Me.TypeLISS.Name = "TypeLISS"
        Me.TypeLISS.Size = New System.Drawing.Size(176, 22)
        Me.TypeLISS.TabIndex = 107
        '
        'TailleCellules
        '
        Me.TailleCellules.Location = New System.Drawing.Point(136, 128)
        Me.TailleCellules.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TailleCellules.Name = "TailleCellules"
        Me.TailleCellules.Size = New System.Drawing.Size(48, 20)
        Me.TailleCellules.TabIndex = 110
        Me.TailleCellules.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 120)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 32)
        Me.Label1.TabIndex = 109
        Me.Label1.Text = "Taille des cellules (en pixels)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsAffiche
        '
        Me.IsAffiche.BackColor = System.Drawing.Color.Transparent
        Me.IsAffiche.Location = New System.Drawing.Point(8, 8)
        Me.IsAffiche.Name = "IsAffiche"
        Me.IsAffiche.Size = New System.Drawing.Size(160, 16)
        Me.IsAffiche.TabIndex = 111
        Me.IsAffiche.Text = "Afficher le carroyage"
        Me.IsAffiche.UseVisualStyleBackColor = False
        '
        'ProprieteCarroyage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(192, 192)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "ProprieteCarroyage"
        Me.Text = "Propriétés du Carroyage"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TailleCellules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
