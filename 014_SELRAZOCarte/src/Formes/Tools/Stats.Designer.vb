Namespace Formes.Tools
Partial Class Stats

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            'Procédez au nettoyage requis par le concepteur

            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''NOTE : la procédure suivante est requise par le Concepteur Windows Form
    ''Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ''Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Stats))
        Me.ListVar = New Selrazo.Windows.Forms.ListView
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Somme = New System.Windows.Forms.Label
        Me.Csom = New System.Windows.Forms.CheckBox
        Me.Moy = New System.Windows.Forms.Label
        Me.Cmoy = New System.Windows.Forms.CheckBox
        Me.Et = New System.Windows.Forms.Label
        Me.Cstd = New System.Windows.Forms.CheckBox
        Me.Var = New System.Windows.Forms.Label
        Me.Cvar = New System.Windows.Forms.CheckBox
        Me.N = New System.Windows.Forms.Label
        Me.Cn = New System.Windows.Forms.CheckBox
        Me.Max = New System.Windows.Forms.Label
        Me.Min = New System.Windows.Forms.Label
        Me.Cmax = New System.Windows.Forms.CheckBox
        Me.Cmin = New System.Windows.Forms.CheckBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsTitre = New System.Windows.Forms.CheckBox
        Me.Titre = New Selrazo.Windows.Forms.TextBox
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 24)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 312)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 170
        Me.ListVar.View = System.Windows.Forms.View.Details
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
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Somme)
        Me.GroupBox2.Controls.Add(Me.Csom)
        Me.GroupBox2.Controls.Add(Me.Moy)
        Me.GroupBox2.Controls.Add(Me.Cmoy)
        Me.GroupBox2.Controls.Add(Me.Et)
        Me.GroupBox2.Controls.Add(Me.Cstd)
        Me.GroupBox2.Controls.Add(Me.Var)
        Me.GroupBox2.Controls.Add(Me.Cvar)
        Me.GroupBox2.Controls.Add(Me.N)
        Me.GroupBox2.Controls.Add(Me.Cn)
        Me.GroupBox2.Controls.Add(Me.Max)
        Me.GroupBox2.Controls.Add(Me.Min)
        Me.GroupBox2.Controls.Add(Me.Cmax)
        Me.GroupBox2.Controls.Add(Me.Cmin)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(248, 24)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 200)
        Me.GroupBox2.TabIndex = 194
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Statistiques de l'échantillon"
        '
        'Somme
        '
        Me.Somme.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Somme.Location = New System.Drawing.Point(112, 168)
        Me.Somme.Name = "Somme"
        Me.Somme.Size = New System.Drawing.Size(168, 16)
        Me.Somme.TabIndex = 62
        Me.Somme.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Csom
        '
        Me.Csom.Checked = True
        Me.Csom.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Csom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Csom.Location = New System.Drawing.Point(8, 168)
        Me.Csom.Name = "Csom"
        Me.Csom.Size = New System.Drawing.Size(88, 16)
        Me.Csom.TabIndex = 61
        Me.Csom.Tag = "Somme:somme:1"
        Me.Csom.Text = "Somme"
        Me.Csom.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Moy
        '
        Me.Moy.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Moy.Location = New System.Drawing.Point(112, 120)
        Me.Moy.Name = "Moy"
        Me.Moy.Size = New System.Drawing.Size(168, 16)
        Me.Moy.TabIndex = 60
        Me.Moy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cmoy
        '
        Me.Cmoy.Checked = True
        Me.Cmoy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cmoy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmoy.Location = New System.Drawing.Point(8, 120)
        Me.Cmoy.Name = "Cmoy"
        Me.Cmoy.Size = New System.Drawing.Size(88, 16)
        Me.Cmoy.TabIndex = 59
        Me.Cmoy.Tag = "Moyenne:moyenne:1"
        Me.Cmoy.Text = "Moyenne"
        Me.Cmoy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Et
        '
        Me.Et.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Et.Location = New System.Drawing.Point(112, 144)
        Me.Et.Name = "Et"
        Me.Et.Size = New System.Drawing.Size(168, 16)
        Me.Et.TabIndex = 58
        Me.Et.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cstd
        '
        Me.Cstd.Checked = True
        Me.Cstd.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cstd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cstd.Location = New System.Drawing.Point(8, 144)
        Me.Cstd.Name = "Cstd"
        Me.Cstd.Size = New System.Drawing.Size(88, 16)
        Me.Cstd.TabIndex = 57
        Me.Cstd.Tag = "Ecart-type:std:1"
        Me.Cstd.Text = "Ecart-type"
        Me.Cstd.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Var
        '
        Me.Var.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Var.Location = New System.Drawing.Point(112, 96)
        Me.Var.Name = "Var"
        Me.Var.Size = New System.Drawing.Size(168, 16)
        Me.Var.TabIndex = 56
        Me.Var.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cvar
        '
        Me.Cvar.Checked = True
        Me.Cvar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cvar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cvar.Location = New System.Drawing.Point(8, 96)
        Me.Cvar.Name = "Cvar"
        Me.Cvar.Size = New System.Drawing.Size(88, 16)
        Me.Cvar.TabIndex = 55
        Me.Cvar.Tag = "Variance:variance:1"
        Me.Cvar.Text = "Variance"
        Me.Cvar.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'N
        '
        Me.N.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.N.Location = New System.Drawing.Point(112, 72)
        Me.N.Name = "N"
        Me.N.Size = New System.Drawing.Size(168, 16)
        Me.N.TabIndex = 54
        Me.N.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cn
        '
        Me.Cn.Checked = True
        Me.Cn.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cn.Location = New System.Drawing.Point(8, 72)
        Me.Cn.Name = "Cn"
        Me.Cn.Size = New System.Drawing.Size(88, 16)
        Me.Cn.TabIndex = 53
        Me.Cn.Tag = "N:n:0"
        Me.Cn.Text = "N"
        Me.Cn.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Max
        '
        Me.Max.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Max.Location = New System.Drawing.Point(112, 48)
        Me.Max.Name = "Max"
        Me.Max.Size = New System.Drawing.Size(168, 16)
        Me.Max.TabIndex = 50
        Me.Max.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Min
        '
        Me.Min.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Min.Location = New System.Drawing.Point(112, 24)
        Me.Min.Name = "Min"
        Me.Min.Size = New System.Drawing.Size(168, 16)
        Me.Min.TabIndex = 49
        Me.Min.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cmax
        '
        Me.Cmax.Checked = True
        Me.Cmax.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cmax.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmax.Location = New System.Drawing.Point(8, 48)
        Me.Cmax.Name = "Cmax"
        Me.Cmax.Size = New System.Drawing.Size(88, 16)
        Me.Cmax.TabIndex = 46
        Me.Cmax.Tag = "Maximum:max:1"
        Me.Cmax.Text = "Maximum"
        Me.Cmax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cmin
        '
        Me.Cmin.Checked = True
        Me.Cmin.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Cmin.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cmin.Location = New System.Drawing.Point(8, 24)
        Me.Cmin.Name = "Cmin"
        Me.Cmin.Size = New System.Drawing.Size(88, 16)
        Me.Cmin.TabIndex = 45
        Me.Cmin.Tag = "Minimum:min:1"
        Me.Cmin.Text = "Minimum"
        Me.Cmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(248, 294)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(280, 40)
        Me.Button1.TabIndex = 195
        Me.Button1.Text = "Créer un rapport statistique sur la carte"
        Me.Button1.Texte = Nothing
        '
        'IsTitre
        '
        Me.IsTitre.BackColor = System.Drawing.Color.Transparent
        Me.IsTitre.Location = New System.Drawing.Point(248, 232)
        Me.IsTitre.Name = "IsTitre"
        Me.IsTitre.Size = New System.Drawing.Size(208, 16)
        Me.IsTitre.TabIndex = 196
        Me.IsTitre.Text = "Titre du rapport statistique"
        Me.IsTitre.UseVisualStyleBackColor = False
        '
        'Titre
        '
        Me.Titre.BackColor = System.Drawing.Color.White
        Me.Titre.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Titre.Lines = New String(-1) {}
        Me.Titre.Location = New System.Drawing.Point(248, 248)
        Me.Titre.Multiline = True
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(280, 40)
        Me.Titre.TabIndex = 197
        '
        'Stats
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(538, 333)
        Me.Controls.Add(Me.Titre)
        Me.Controls.Add(Me.IsTitre)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListVar)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "Stats"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Statistiques de la sélection"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Friend WithEvents Moy As System.Windows.Forms.Label
	Friend WithEvents Et As System.Windows.Forms.Label
	Friend WithEvents Var As System.Windows.Forms.Label
	Friend WithEvents N As System.Windows.Forms.Label
	Friend WithEvents Max As System.Windows.Forms.Label
	Friend WithEvents Min As System.Windows.Forms.Label
	Friend WithEvents Somme As System.Windows.Forms.Label
	Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
	Friend WithEvents Csom As System.Windows.Forms.CheckBox
	Friend WithEvents Cmoy As System.Windows.Forms.CheckBox
	Friend WithEvents Cstd As System.Windows.Forms.CheckBox
	Friend WithEvents Cvar As System.Windows.Forms.CheckBox
	Friend WithEvents Cn As System.Windows.Forms.CheckBox
	Friend WithEvents Cmax As System.Windows.Forms.CheckBox
	Friend WithEvents Cmin As System.Windows.Forms.CheckBox
	Friend WithEvents IsTitre As System.Windows.Forms.CheckBox
	Friend WithEvents Titre As Selrazo.Windows.Forms.TextBox

End Class
End Namespace
