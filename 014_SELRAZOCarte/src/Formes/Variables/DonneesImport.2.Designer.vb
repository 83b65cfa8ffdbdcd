Namespace Formes.Variables
Partial Class DonneesImport
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DonneesImport))
        Me.PanelCarte = New System.Windows.Forms.Panel()
        Me.PanelExcel = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Fermer = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Jointure = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Aide3 = New System.Windows.Forms.Label()
        Me.Aide2 = New System.Windows.Forms.Label()
        Me.Aide1 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.PanelExcel)
        Me.PanelControls.Controls.Add(Me.Panel4)
        Me.PanelControls.Controls.Add(Me.PanelCarte)
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Controls.Add(Me.Panel5)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(856, 494)
        '
        'PanelCarte
        '
        Me.PanelCarte.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelCarte.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelCarte.Location = New System.Drawing.Point(0, 88)
        Me.PanelCarte.Name = "PanelCarte"
        Me.PanelCarte.Size = New System.Drawing.Size(440, 366)
        Me.PanelCarte.TabIndex = 0
        '
        'PanelExcel
        '
        Me.PanelExcel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExcel.Location = New System.Drawing.Point(456, 88)
        Me.PanelExcel.Name = "PanelExcel"
        Me.PanelExcel.Size = New System.Drawing.Size(400, 366)
        Me.PanelExcel.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.Fermer)
        Me.Panel1.Controls.Add(Me.Jointure)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 454)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(856, 40)
        Me.Panel1.TabIndex = 1
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(296, 8)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(192, 24)
        Me.Button3.TabIndex = 175
        Me.Button3.Text = "Désactiver la sélection automatique d'identifiant"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.Location = New System.Drawing.Point(504, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 173
        Me.Button2.Text = "Ajouter une variable"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(16, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 172
        Me.Button1.Text = "Ouvrir un fichier"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(744, 8)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Jointure
        '
        Me.Jointure.Image = CType(resources.GetObject("Jointure.Image"), System.Drawing.Image)
        Me.Jointure.ImageString = "Lecture"
        Me.Jointure.Location = New System.Drawing.Point(632, 8)
        Me.Jointure.Name = "Jointure"
        Me.Jointure.Size = New System.Drawing.Size(96, 24)
        Me.Jointure.TabIndex = 171
        Me.Jointure.Text = "Jointure"
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(440, 88)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(16, 366)
        Me.Panel4.TabIndex = 1
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel5.Controls.Add(Me.Aide3)
        Me.Panel5.Controls.Add(Me.Aide2)
        Me.Panel5.Controls.Add(Me.Aide1)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(856, 88)
        Me.Panel5.TabIndex = 2
        '
        'Aide3
        '
        Me.Aide3.Location = New System.Drawing.Point(8, 64)
        Me.Aide3.Name = "Aide3"
        Me.Aide3.Size = New System.Drawing.Size(840, 16)
        Me.Aide3.TabIndex = 2
        Me.Aide3.Text = "3- Si les 2 conditions précédentes sont vérifiées, et que les types de variable co" & _
            "rrespondent, vous pouvez lancer la jointure."
        '
        'Aide2
        '
        Me.Aide2.Location = New System.Drawing.Point(8, 32)
        Me.Aide2.Name = "Aide2"
        Me.Aide2.Size = New System.Drawing.Size(840, 32)
        Me.Aide2.TabIndex = 1
        Me.Aide2.Text = "2- Vous devez cliquer sur la variable des données à importer qui va servir de clé " & _
            "de jointure avec la variable identifiant du fond de carte. Si cette variable ne " & _
            "possède pas de doublons, une petite clé apparaîtra en entête de colonne."
        '
        'Aide1
        '
        Me.Aide1.Location = New System.Drawing.Point(8, 0)
        Me.Aide1.Name = "Aide1"
        Me.Aide1.Size = New System.Drawing.Size(840, 32)
        Me.Aide1.TabIndex = 0
        Me.Aide1.Text = "1- vérifier qu'un identifiant est bien défini pour les données du fond de carte. U" & _
            "ne petite icône en forme de clé doit être en entête d'une colonne. Si ce n'est p" & _
            "as le cas, faîtes un click-droit sur la colonne que vous souhaitez définir, Vari" & _
            "able sélectionnée --> Définir comme identifiant."
        '
        'DonneesImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(856, 544)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImageString = "TableAttributs"
        Me.IsHeader = True
        Me.Name = "DonneesImport"
        Me.Text = "Importation de données"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
