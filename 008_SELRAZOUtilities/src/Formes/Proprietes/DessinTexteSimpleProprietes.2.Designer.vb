Namespace Formes.Proprietes

    Partial Class DessinTexteSimpleProprietes
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinTexteSimpleProprietes))
            Me.P = New System.Windows.Forms.PictureBox
            Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Libelle = New SELRAZO.Windows.Forms.TextBox
            Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.FD = New System.Windows.Forms.FontDialog
            Me.CDCol = New System.Windows.Forms.ColorDialog
            Me.NomFic = New SELRAZO.Windows.Forms.TextBox
            Me.Label16 = New System.Windows.Forms.Label
            Me.SchCoul = New SELRAZO.Windows.Forms.MyComboBox
            Me.Label20 = New System.Windows.Forms.Label
            Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.Button7)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.NomFic)
            Me.PanelControls.Controls.Add(Me.Label16)
            Me.PanelControls.Controls.Add(Me.SchCoul)
            Me.PanelControls.Controls.Add(Me.Label20)
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.P)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Libelle)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.Button3)
            Me.PanelControls.Size = New System.Drawing.Size(583, 189)
            '
            'P
            '
            Me.P.BackColor = System.Drawing.Color.White
            Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.P.Location = New System.Drawing.Point(213, 115)
            Me.P.Name = "P"
            Me.P.Size = New System.Drawing.Size(368, 83)
            Me.P.TabIndex = 285
            Me.P.TabStop = False
            '
            'Button6
            '
            Me.Button6.Back = Nothing
            Me.Button6.Bord = Nothing
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "Texte"
            Me.Button6.IsBack = False
            Me.Button6.IsBord = False
            Me.Button6.IsTexte = False
            Me.Button6.Location = New System.Drawing.Point(12, 146)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(190, 51)
            Me.Button6.TabIndex = 282
            Me.Button6.Text = "Police ..."
            Me.Button6.Texte = Nothing
            '
            'Libelle
            '
            Me.Libelle.BackColor = System.Drawing.Color.White
            Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
            Me.Libelle.Lines = New String(-1) {}
            Me.Libelle.Location = New System.Drawing.Point(8, 7)
            Me.Libelle.Multiline = True
            Me.Libelle.Name = "Libelle"
            Me.Libelle.Size = New System.Drawing.Size(573, 61)
            Me.Libelle.TabIndex = 281
            '
            'Button4
            '
            Me.Button4.Back = Nothing
            Me.Button4.Bord = Nothing
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.ImageString = "Valider"
            Me.Button4.IsBack = False
            Me.Button4.IsBord = False
            Me.Button4.IsTexte = False
            Me.Button4.Location = New System.Drawing.Point(484, 204)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(96, 32)
            Me.Button4.TabIndex = 280
            Me.Button4.Text = "Fermer"
            Me.Button4.Texte = Nothing
            '
            'Button3
            '
            Me.Button3.Back = Nothing
            Me.Button3.Bord = Nothing
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.ImageString = "ValiderVert"
            Me.Button3.IsBack = False
            Me.Button3.IsBord = False
            Me.Button3.IsTexte = False
            Me.Button3.Location = New System.Drawing.Point(390, 204)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(88, 32)
            Me.Button3.TabIndex = 279
            Me.Button3.Text = "Appliquer"
            Me.Button3.Texte = Nothing
            '
            'NomFic
            '
            Me.NomFic.BackColor = System.Drawing.Color.White
            Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
            Me.NomFic.Lines = New String(-1) {}
            Me.NomFic.Location = New System.Drawing.Point(379, 88)
            Me.NomFic.Name = "NomFic"
            Me.NomFic.Size = New System.Drawing.Size(104, 24)
            Me.NomFic.TabIndex = 313
            '
            'Label16
            '
            Me.Label16.BackColor = System.Drawing.Color.Transparent
            Me.Label16.Location = New System.Drawing.Point(379, 69)
            Me.Label16.Name = "Label16"
            Me.Label16.Size = New System.Drawing.Size(98, 16)
            Me.Label16.TabIndex = 312
            Me.Label16.Text = "Nom"
            Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'SchCoul
            '
            Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
            Me.SchCoul.ItemHeight = 16
            Me.SchCoul.Location = New System.Drawing.Point(213, 90)
            Me.SchCoul.Name = "SchCoul"
            Me.SchCoul.ShowText = True
            Me.SchCoul.Size = New System.Drawing.Size(164, 22)
            Me.SchCoul.TabIndex = 311
            '
            'Label20
            '
            Me.Label20.BackColor = System.Drawing.Color.Transparent
            Me.Label20.Location = New System.Drawing.Point(210, 74)
            Me.Label20.Name = "Label20"
            Me.Label20.Size = New System.Drawing.Size(150, 16)
            Me.Label20.TabIndex = 310
            Me.Label20.Text = "Textes prédéfinis"
            Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button5
            '
            Me.Button5.Back = Nothing
            Me.Button5.Bord = Nothing
            Me.Button5.ImageString = "Add"
            Me.Button5.IsBack = False
            Me.Button5.IsBord = False
            Me.Button5.IsTexte = False
            Me.Button5.Location = New System.Drawing.Point(489, 70)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(92, 24)
            Me.Button5.TabIndex = 309
            Me.Button5.Text = "Créer"
            Me.Button5.Texte = Nothing
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "Polygone"
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(12, 74)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(190, 66)
            Me.Button2.TabIndex = 317
            Me.Button2.Text = "Couleur du texte ..."
            Me.Button2.Texte = Nothing
            '
            'Button7
            '
            Me.Button7.Back = Nothing
            Me.Button7.Bord = Nothing
            Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
            Me.Button7.ImageString = "Supprimer"
            Me.Button7.IsBack = False
            Me.Button7.IsBord = False
            Me.Button7.IsTexte = False
            Me.Button7.Location = New System.Drawing.Point(489, 90)
            Me.Button7.Name = "Button7"
            Me.Button7.Size = New System.Drawing.Size(92, 24)
            Me.Button7.TabIndex = 321
            Me.Button7.Text = "Supprimer"
            Me.Button7.Texte = Nothing
            '
            'DessinTexteSimpleProprietes
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(583, 239)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.IsHeader = True
            Me.Name = "DessinTexteSimpleProprietes"
            Me.Text = "Proprietes du texte"
            Me.PanelControls.ResumeLayout(False)
            CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class

End Namespace
