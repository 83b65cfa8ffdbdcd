Namespace Formes.Variables
Partial Class MMTChoixByVars
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTChoixByVars))
        Me.ListVar = New SELRAZO.Windows.Forms.ListView
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListeTri = New SELRAZO.Windows.Forms.ListView
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.SuspendLayout()
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 24)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 170
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(400, 320)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(296, 320)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 173
        Me.Button1.Text = "Appliquer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(288, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Liste des variables de tri"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeTri
        '
        Me.ListeTri.BackColor = System.Drawing.Color.White
        Me.ListeTri.Location = New System.Drawing.Point(288, 24)
        Me.ListeTri.Name = "ListeTri"
        Me.ListeTri.Size = New System.Drawing.Size(216, 272)
        Me.ListeTri.SmallImageList = Nothing
        Me.ListeTri.TabIndex = 174
        Me.ListeTri.View = System.Windows.Forms.View.Details
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(232, 104)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(47, 24)
        Me.Button2.TabIndex = 176
        Me.Button2.Text = ">"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(232, 144)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(47, 24)
        Me.Button3.TabIndex = 177
        Me.Button3.Text = "<"
        '
        'MMTChoixByVars
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(514, 352)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.ListeTri)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MMTChoixByVars"
        Me.Text = "Liste des variables des zones de la carte"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
