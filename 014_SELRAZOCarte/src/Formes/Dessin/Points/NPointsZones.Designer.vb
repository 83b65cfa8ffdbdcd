Namespace Formes.Dessin.Points
Partial Class NPointsZones

    'REM    Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REM    Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListePolysCibles As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BY_Var As System.Windows.Forms.RadioButton
    Friend WithEvents BY_N As System.Windows.Forms.RadioButton
    Friend WithEvents VPoids As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Somme As System.Windows.Forms.RadioButton
    Friend WithEvents Moyenne As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents LVPoids As System.Windows.Forms.Label
    Friend WithEvents NomVar As Selrazo.Windows.Forms.TextBox

    'REM    REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'REM    Elle peut être modifiée à l'aide du Concepteur Windows Form. 
    'REM    Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NPointsZones))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LVPoids = New System.Windows.Forms.Label()
        Me.VPoids = New System.Windows.Forms.ComboBox()
        Me.BY_Var = New System.Windows.Forms.RadioButton()
        Me.BY_N = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Moyenne = New System.Windows.Forms.RadioButton()
        Me.Somme = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.NomVar = New Selrazo.Windows.Forms.TextBox()
        Me.ListePolysCibles = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(437, 169)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(353, 125)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 40)
        Me.Button2.TabIndex = 180
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Appliquer
        '
        Me.Appliquer.Back = Nothing
        Me.Appliquer.Bord = Nothing
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.IsBack = False
        Me.Appliquer.IsBord = False
        Me.Appliquer.IsTexte = False
        Me.Appliquer.Location = New System.Drawing.Point(257, 125)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(88, 40)
        Me.Appliquer.TabIndex = 183
        Me.Appliquer.Text = "Appliquer"
        Me.Appliquer.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ListePolysCibles)
        Me.GroupBox1.Controls.Add(Me.LVPoids)
        Me.GroupBox1.Controls.Add(Me.VPoids)
        Me.GroupBox1.Controls.Add(Me.BY_Var)
        Me.GroupBox1.Controls.Add(Me.BY_N)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 15)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(328, 102)
        Me.GroupBox1.TabIndex = 186
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type de comptage"
        '
        'LVPoids
        '
        Me.LVPoids.BackColor = System.Drawing.Color.Transparent
        Me.LVPoids.Location = New System.Drawing.Point(168, 53)
        Me.LVPoids.Name = "LVPoids"
        Me.LVPoids.Size = New System.Drawing.Size(152, 16)
        Me.LVPoids.TabIndex = 189
        Me.LVPoids.Text = "Variable des poids"
        Me.LVPoids.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VPoids
        '
        Me.VPoids.Location = New System.Drawing.Point(168, 69)
        Me.VPoids.Name = "VPoids"
        Me.VPoids.Size = New System.Drawing.Size(152, 22)
        Me.VPoids.TabIndex = 188
        '
        'BY_Var
        '
        Me.BY_Var.BackColor = System.Drawing.Color.Transparent
        Me.BY_Var.Location = New System.Drawing.Point(8, 61)
        Me.BY_Var.Name = "BY_Var"
        Me.BY_Var.Size = New System.Drawing.Size(144, 24)
        Me.BY_Var.TabIndex = 187
        Me.BY_Var.Text = "Pondération des points avec une variable"
        Me.BY_Var.UseVisualStyleBackColor = False
        '
        'BY_N
        '
        Me.BY_N.BackColor = System.Drawing.Color.Transparent
        Me.BY_N.Checked = True
        Me.BY_N.Location = New System.Drawing.Point(8, 21)
        Me.BY_N.Name = "BY_N"
        Me.BY_N.Size = New System.Drawing.Size(144, 24)
        Me.BY_N.TabIndex = 186
        Me.BY_N.TabStop = True
        Me.BY_N.Text = "Nombre de points dans les zones"
        Me.BY_N.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Moyenne)
        Me.GroupBox2.Controls.Add(Me.Somme)
        Me.GroupBox2.Location = New System.Drawing.Point(337, 21)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(96, 96)
        Me.GroupBox2.TabIndex = 187
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Pondération"
        '
        'Moyenne
        '
        Me.Moyenne.Location = New System.Drawing.Point(16, 48)
        Me.Moyenne.Name = "Moyenne"
        Me.Moyenne.Size = New System.Drawing.Size(72, 16)
        Me.Moyenne.TabIndex = 1
        Me.Moyenne.Text = "Moyenne"
        '
        'Somme
        '
        Me.Somme.Checked = True
        Me.Somme.Location = New System.Drawing.Point(16, 24)
        Me.Somme.Name = "Somme"
        Me.Somme.Size = New System.Drawing.Size(72, 16)
        Me.Somme.TabIndex = 0
        Me.Somme.TabStop = True
        Me.Somme.Text = "Somme"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.NomVar)
        Me.GroupBox3.Location = New System.Drawing.Point(1, 117)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(248, 48)
        Me.GroupBox3.TabIndex = 188
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Nom de la variable à créer dans la table"
        '
        'NomVar
        '
        Me.NomVar.BackColor = System.Drawing.Color.White
        Me.NomVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomVar.Lines = New String(-1) {}
        Me.NomVar.Location = New System.Drawing.Point(8, 16)
        Me.NomVar.Name = "NomVar"
        Me.NomVar.Size = New System.Drawing.Size(232, 25)
        Me.NomVar.TabIndex = 181
        '
        'ListePolysCibles
        '
        Me.ListePolysCibles.Location = New System.Drawing.Point(168, 27)
        Me.ListePolysCibles.Name = "ListePolysCibles"
        Me.ListePolysCibles.Size = New System.Drawing.Size(154, 22)
        Me.ListePolysCibles.TabIndex = 194
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(168, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 16)
        Me.Label1.TabIndex = 195
        Me.Label1.Text = "Couche de polygones"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NPointsZones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(437, 219)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "NPointsZones"
        Me.Text = "Pondération des points sur la carte"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
