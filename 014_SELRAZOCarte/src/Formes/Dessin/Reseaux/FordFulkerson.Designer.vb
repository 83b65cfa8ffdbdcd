Namespace Formes.Dessin.Reseaux
    Partial Class FordFulkerson
        Inherits Windows.Forms.MyToolBoxStyle

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents NoeudA As System.Windows.Forms.ComboBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents NoeudB As System.Windows.Forms.ComboBox
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents ExportFlot As Selrazo.Windows.Forms.Button
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Friend WithEvents VariableAversB As System.Windows.Forms.ComboBox
        Friend WithEvents VariableBversA As System.Windows.Forms.ComboBox
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents Resultat As System.Windows.Forms.Label
        Friend WithEvents Ori As System.Windows.Forms.ListBox
        Friend WithEvents Dest As System.Windows.Forms.ListBox
        Friend WithEvents AddA As Selrazo.Windows.Forms.Button
        Friend WithEvents DelA As Selrazo.Windows.Forms.Button
        Friend WithEvents DelB As Selrazo.Windows.Forms.Button
        Friend WithEvents AddB As Selrazo.Windows.Forms.Button
        Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
        Friend WithEvents IsSommet As System.Windows.Forms.CheckBox
        Friend WithEvents IsCapacite As System.Windows.Forms.CheckBox
        Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
        Friend WithEvents IsFleches As System.Windows.Forms.CheckBox

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(FordFulkerson))
            Me.Label1 = New System.Windows.Forms.Label()
            Me.VariableAversB = New System.Windows.Forms.ComboBox()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.NoeudA = New System.Windows.Forms.ComboBox()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.NoeudB = New System.Windows.Forms.ComboBox()
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.ExportFlot = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label4 = New System.Windows.Forms.Label()
            Me.VariableBversA = New System.Windows.Forms.ComboBox()
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Resultat = New System.Windows.Forms.Label()
            Me.Ori = New System.Windows.Forms.ListBox()
            Me.Dest = New System.Windows.Forms.ListBox()
            Me.AddA = New Selrazo.Windows.Forms.Button(Me.components)
            Me.DelA = New Selrazo.Windows.Forms.Button(Me.components)
            Me.DelB = New Selrazo.Windows.Forms.Button(Me.components)
            Me.AddB = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsSommet = New System.Windows.Forms.CheckBox()
            Me.IsCapacite = New System.Windows.Forms.CheckBox()
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsFleches = New System.Windows.Forms.CheckBox()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.BackColor = System.Drawing.Color.Transparent
            Me.Label1.Location = New System.Drawing.Point(8, 160)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(152, 24)
            Me.Label1.TabIndex = 58
            Me.Label1.Text = "Variable des capacités des arcs Origine -> Destination"
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'VariableAversB
            '
            Me.VariableAversB.Location = New System.Drawing.Point(8, 184)
            Me.VariableAversB.Name = "VariableAversB"
            Me.VariableAversB.Size = New System.Drawing.Size(152, 22)
            Me.VariableAversB.TabIndex = 57
            '
            'Label2
            '
            Me.Label2.BackColor = System.Drawing.Color.Transparent
            Me.Label2.Location = New System.Drawing.Point(8, 8)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(128, 16)
            Me.Label2.TabIndex = 60
            Me.Label2.Text = "Sommet d'origine"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'NoeudA
            '
            Me.NoeudA.Location = New System.Drawing.Point(8, 24)
            Me.NoeudA.Name = "NoeudA"
            Me.NoeudA.Size = New System.Drawing.Size(121, 22)
            Me.NoeudA.TabIndex = 59
            '
            'Label3
            '
            Me.Label3.BackColor = System.Drawing.Color.Transparent
            Me.Label3.Location = New System.Drawing.Point(184, 8)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(128, 16)
            Me.Label3.TabIndex = 62
            Me.Label3.Text = "Sommet de destination"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'NoeudB
            '
            Me.NoeudB.Location = New System.Drawing.Point(184, 24)
            Me.NoeudB.Name = "NoeudB"
            Me.NoeudB.Size = New System.Drawing.Size(121, 22)
            Me.NoeudB.TabIndex = 61
            '
            'Button2
            '
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.ImageString = "Valider"
            Me.Button2.Location = New System.Drawing.Point(240, 392)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(112, 32)
            Me.Button2.TabIndex = 66
            Me.Button2.Text = "Fermer"
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(224, 216)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(120, 48)
            Me.Button1.TabIndex = 67
            Me.Button1.Text = "Rechercher un flot maximum"
            '
            'ExportFlot
            '
            Me.ExportFlot.Location = New System.Drawing.Point(8, 216)
            Me.ExportFlot.Name = "ExportFlot"
            Me.ExportFlot.Size = New System.Drawing.Size(112, 48)
            Me.ExportFlot.TabIndex = 173
            Me.ExportFlot.Text = "Exporter le flot maximum vers la table attributaire"
            '
            'Label4
            '
            Me.Label4.BackColor = System.Drawing.Color.Transparent
            Me.Label4.Location = New System.Drawing.Point(200, 160)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(144, 24)
            Me.Label4.TabIndex = 175
            Me.Label4.Text = "Variable des capacités des arcs Destination -> Origine"
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'VariableBversA
            '
            Me.VariableBversA.Location = New System.Drawing.Point(200, 184)
            Me.VariableBversA.Name = "VariableBversA"
            Me.VariableBversA.Size = New System.Drawing.Size(144, 22)
            Me.VariableBversA.TabIndex = 174
            '
            'Button3
            '
            Me.Button3.Location = New System.Drawing.Point(128, 216)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(88, 48)
            Me.Button3.TabIndex = 176
            Me.Button3.Text = "Réinitialiser le flot"
            '
            'Resultat
            '
            Me.Resultat.BackColor = System.Drawing.Color.Transparent
            Me.Resultat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Resultat.ForeColor = System.Drawing.Color.Brown
            Me.Resultat.Location = New System.Drawing.Point(0, 384)
            Me.Resultat.Name = "Resultat"
            Me.Resultat.Size = New System.Drawing.Size(240, 40)
            Me.Resultat.TabIndex = 177
            Me.Resultat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            'Ori
            '
            Me.Ori.ItemHeight = 14
            Me.Ori.Location = New System.Drawing.Point(8, 48)
            Me.Ori.Name = "Ori"
            Me.Ori.Size = New System.Drawing.Size(120, 102)
            Me.Ori.TabIndex = 178
            '
            'Dest
            '
            Me.Dest.ItemHeight = 14
            Me.Dest.Location = New System.Drawing.Point(184, 48)
            Me.Dest.Name = "Dest"
            Me.Dest.Size = New System.Drawing.Size(120, 102)
            Me.Dest.TabIndex = 179
            '
            'AddA
            '
            Me.AddA.Location = New System.Drawing.Point(128, 56)
            Me.AddA.Name = "AddA"
            Me.AddA.Size = New System.Drawing.Size(40, 24)
            Me.AddA.TabIndex = 180
            Me.AddA.Text = "+"
            '
            'DelA
            '
            Me.DelA.Location = New System.Drawing.Point(128, 88)
            Me.DelA.Name = "DelA"
            Me.DelA.Size = New System.Drawing.Size(40, 24)
            Me.DelA.TabIndex = 181
            Me.DelA.Text = "-"
            '
            'DelB
            '
            Me.DelB.Location = New System.Drawing.Point(304, 88)
            Me.DelB.Name = "DelB"
            Me.DelB.Size = New System.Drawing.Size(40, 24)
            Me.DelB.TabIndex = 183
            Me.DelB.Text = "-"
            '
            'AddB
            '
            Me.AddB.Location = New System.Drawing.Point(304, 56)
            Me.AddB.Name = "AddB"
            Me.AddB.Size = New System.Drawing.Size(40, 24)
            Me.AddB.TabIndex = 182
            Me.AddB.Text = "+"
            '
            'Button4
            '
            Me.Button4.Location = New System.Drawing.Point(8, 344)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(128, 32)
            Me.Button4.TabIndex = 184
            Me.Button4.Text = "Exporter les noeuds vers un groupe de points"
            '
            'IsSommet
            '
            Me.IsSommet.BackColor = System.Drawing.Color.Transparent
            Me.IsSommet.Checked = True
            Me.IsSommet.CheckState = System.Windows.Forms.CheckState.Checked
            Me.IsSommet.Location = New System.Drawing.Point(8, 272)
            Me.IsSommet.Name = "IsSommet"
            Me.IsSommet.Size = New System.Drawing.Size(128, 16)
            Me.IsSommet.TabIndex = 185
            Me.IsSommet.Text = "Afficher les sommets"
            '
            'IsCapacite
            '
            Me.IsCapacite.BackColor = System.Drawing.Color.Transparent
            Me.IsCapacite.Location = New System.Drawing.Point(8, 296)
            Me.IsCapacite.Name = "IsCapacite"
            Me.IsCapacite.Size = New System.Drawing.Size(128, 16)
            Me.IsCapacite.TabIndex = 187
            Me.IsCapacite.Text = "Afficher les capacités"
            '
            'Button5
            '
            Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
            Me.Button5.ImageString = "Etiquettes"
            Me.Button5.Location = New System.Drawing.Point(144, 280)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(208, 40)
            Me.Button5.TabIndex = 208
            Me.Button5.Text = "Etiquettes origine --> destination"
            '
            'Button6
            '
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "Etiquettes"
            Me.Button6.Location = New System.Drawing.Point(144, 336)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(208, 40)
            Me.Button6.TabIndex = 209
            Me.Button6.Text = "Etiquettes destination --> origine"
            '
            'IsFleches
            '
            Me.IsFleches.BackColor = System.Drawing.Color.Transparent
            Me.IsFleches.Checked = True
            Me.IsFleches.CheckState = System.Windows.Forms.CheckState.Checked
            Me.IsFleches.Location = New System.Drawing.Point(8, 320)
            Me.IsFleches.Name = "IsFleches"
            Me.IsFleches.Size = New System.Drawing.Size(128, 16)
            Me.IsFleches.TabIndex = 210
            Me.IsFleches.Text = "Afficher les flèches"
            '
            'FordFulkerson
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(354, 426)
            Me.ControlBox = False
            Me.PanelControls.Controls.Add(Me.IsFleches)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.IsCapacite)
            Me.PanelControls.Controls.Add(Me.IsSommet)
            Me.PanelControls.Controls.Add(Me.Button4)
            Me.PanelControls.Controls.Add(Me.DelB)
            Me.PanelControls.Controls.Add(Me.AddB)
            Me.PanelControls.Controls.Add(Me.DelA)
            Me.PanelControls.Controls.Add(Me.AddA)
            Me.PanelControls.Controls.Add(Me.Dest)
            Me.PanelControls.Controls.Add(Me.Ori)
            Me.PanelControls.Controls.Add(Me.Resultat)
            Me.PanelControls.Controls.Add(Me.Button3)
            Me.PanelControls.Controls.Add(Me.Label4)
            Me.PanelControls.Controls.Add(Me.VariableBversA)
            Me.PanelControls.Controls.Add(Me.ExportFlot)
            Me.PanelControls.Controls.Add(Me.Button1)
            Me.PanelControls.Controls.Add(Me.Button2)
            Me.PanelControls.Controls.Add(Me.Label3)
            Me.PanelControls.Controls.Add(Me.NoeudB)
            Me.PanelControls.Controls.Add(Me.Label2)
            Me.PanelControls.Controls.Add(Me.NoeudA)
            Me.PanelControls.Controls.Add(Me.Label1)
            Me.PanelControls.Controls.Add(Me.VariableAversB)
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.Name = "FordFulkerson"
            Me.Text = "Flot dans les réseaux"
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
