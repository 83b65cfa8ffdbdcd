Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProprieteCarroyage
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form Surcharge la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

#Region "Initialisations"
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProprieteCarroyage))
        Me.Rayon = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.TypeLISS = New System.Windows.Forms.ComboBox
        Me.TailleCellules = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.IsAffiche = New System.Windows.Forms.CheckBox
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TailleCellules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(96, 160)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 106
        Me.Button2.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(8, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 105
        Me.Button1.Text = "Appliquer"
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
        '
        'ProprieteCarroyage
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(192, 192)
        Me.PanelControls.Controls.Add(Me.IsAffiche)
        Me.PanelControls.Controls.Add(Me.TailleCellules)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.TypeLISS)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Rayon)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "ProprieteCarroyage"
        Me.Text = "Propriétés du Carroyage"
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TailleCellules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
