Namespace Formes.Database
    Partial Class Requetes

#Region " Code généré par le Concepteur Windows Form "

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not components Is Nothing Then components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        Friend WithEvents Button2 As Windows.Forms.Button

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

            Me.components = New System.ComponentModel.Container
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Requetes))
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label2 = New System.Windows.Forms.Label
            Me.Liste = New System.Windows.Forms.ComboBox
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.NomRequete = New Selrazo.Windows.Forms.TextBox()
            Me.Label1 = New System.Windows.Forms.Label
            Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Button8)
            Me.PanelControls.Controls.Add(Me.Button9)
            Me.PanelControls.Controls.Add(Me.NomRequete)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.Liste)
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Appliquer)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Name = "PanelControls"
            Me.PanelControls.Size = New System.Drawing.Size(330, 88)
            '
            'Button2
            '
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "Valider"
            Me.Button2.Location = New System.Drawing.Point(592, 456)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(80, 40)
            Me.Button2.TabIndex = 180
            Me.Button2.Text = "Fermer"
            '
            'Appliquer
            '
            Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
            Me.Appliquer.ImageString = "ValiderVert"
            Me.Appliquer.Location = New System.Drawing.Point(496, 456)
            Me.Appliquer.Name = "Appliquer"
            Me.Appliquer.Size = New System.Drawing.Size(88, 40)
            Me.Appliquer.TabIndex = 183
            Me.Appliquer.Text = "Appliquer"
            '
            'Button5
            '
            Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
            Me.Button5.ImageString = "Disquette"
            Me.Button5.Location = New System.Drawing.Point(296, 456)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(96, 40)
            Me.Button5.TabIndex = 189
            Me.Button5.Text = "Exporter la structure (.xml)"
            '
            'Button6
            '
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "ValiderVert"
            Me.Button6.Location = New System.Drawing.Point(192, 456)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(96, 40)
            Me.Button6.TabIndex = 188
            Me.Button6.Text = "Importer une structure XML"
            '
            'Label2
            '
            Me.Label2.Location = New System.Drawing.Point(8, 8)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(152, 16)
            Me.Label2.TabIndex = 192
            Me.Label2.Text = "Liste des requêtes"
            '
            'Liste
            '
            Me.Liste.ItemHeight = 14
            Me.Liste.Location = New System.Drawing.Point(8, 24)
            Me.Liste.Name = "Liste"
            Me.Liste.Size = New System.Drawing.Size(312, 22)
            Me.Liste.TabIndex = 190
            '
            'Button4
            '
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.ImageString = "Valider"
            Me.Button4.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Button4.Location = New System.Drawing.Point(216, 96)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(104, 32)
            Me.Button4.TabIndex = 193
            Me.Button4.Text = "Fermer"
            '
            'NomRequete
            '
            Me.NomRequete.BackColor = System.Drawing.Color.White
            Me.NomRequete.ForeColor = System.Drawing.SystemColors.WindowText
            Me.NomRequete.Lines = New String(-1) {}
            Me.NomRequete.Location = New System.Drawing.Point(8, 64)
            Me.NomRequete.Name = "NomRequete"
            Me.NomRequete.Size = New System.Drawing.Size(312, 24)
            Me.NomRequete.TabIndex = 195
            '
            'Label1
            '
            Me.Label1.Location = New System.Drawing.Point(8, 48)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(152, 16)
            Me.Label1.TabIndex = 194
            Me.Label1.Text = "Nom de la requête"
            '
            'Button9
            '
            Me.Button9.ImageString = "SQL"
            Me.Button9.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Button9.Location = New System.Drawing.Point(96, 96)
            Me.Button9.Name = "Button9"
            Me.Button9.Size = New System.Drawing.Size(88, 32)
            Me.Button9.TabIndex = 197
            Me.Button9.Text = "Ajouter / Modifier"
            '
            'Button8
            '
            Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
            Me.Button8.ImageString = "Supprimer"
            Me.Button8.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.Button8.Location = New System.Drawing.Point(8, 96)
            Me.Button8.Name = "Button8"
            Me.Button8.Size = New System.Drawing.Size(80, 32)
            Me.Button8.TabIndex = 198
            Me.Button8.Text = "Supprimer"
            '
            'Requetes
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(330, 138)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.ImageString = "SQL"
            Me.IsHeader = True
            Me.Name = "Requetes"
            Me.Text = "Requêtes"
            Me.PanelControls.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

#End Region

        Friend WithEvents Appliquer As Windows.Forms.Button
        Friend WithEvents Button5 As Windows.Forms.Button
        Friend WithEvents Button6 As Windows.Forms.Button
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents Liste As System.Windows.Forms.ComboBox
        Friend WithEvents Button4 As Windows.Forms.Button
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Button9 As Windows.Forms.Button
        Friend WithEvents Button8 As Windows.Forms.Button
        Public WithEvents NomRequete As Windows.Forms.TextBox

    End Class
End Namespace
