Namespace Formes.Variables
Partial Class MMTEnregistrerValeursCategorielles
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTEnregistrerValeursCategorielles))
        Me.ListVar = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.RTout = New System.Windows.Forms.RadioButton
        Me.RPartiel = New System.Windows.Forms.RadioButton
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'ListVar
        '
        Me.ListVar.Location = New System.Drawing.Point(8, 40)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(168, 22)
        Me.ListVar.TabIndex = 219
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(160, 32)
        Me.Label5.TabIndex = 218
        Me.Label5.Text = "Liste des variables disponibles dans la table"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'RTout
        '
        Me.RTout.BackColor = System.Drawing.Color.Transparent
        Me.RTout.Location = New System.Drawing.Point(8, 72)
        Me.RTout.Name = "RTout"
        Me.RTout.Size = New System.Drawing.Size(168, 24)
        Me.RTout.TabIndex = 220
        Me.RTout.Text = "Remplacer toutes les valeurs"
        '
        'RPartiel
        '
        Me.RPartiel.BackColor = System.Drawing.Color.Transparent
        Me.RPartiel.Checked = True
        Me.RPartiel.Location = New System.Drawing.Point(8, 96)
        Me.RPartiel.Name = "RPartiel"
        Me.RPartiel.Size = New System.Drawing.Size(168, 24)
        Me.RPartiel.TabIndex = 221
        Me.RPartiel.TabStop = True
        Me.RPartiel.Text = "Ne mettre à jour que les valeurs renseignées"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Valider"
        Me.Button1.Location = New System.Drawing.Point(96, 208)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 40)
        Me.Button1.TabIndex = 223
        Me.Button1.Text = "Fermer"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.Location = New System.Drawing.Point(8, 208)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(72, 40)
        Me.Button2.TabIndex = 222
        Me.Button2.Text = "Appliquer"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(8, 136)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(160, 56)
        Me.Button3.TabIndex = 224
        Me.Button3.Text = "Créer une nouvelle variable"
        '
        'MMTEnregistrerValeursCategorielles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(178, 256)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.RPartiel)
        Me.PanelControls.Controls.Add(Me.RTout)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MMTEnregistrerValeursCategorielles"
        Me.Text = "MMTEnregistrerValeursCategorielles"
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
