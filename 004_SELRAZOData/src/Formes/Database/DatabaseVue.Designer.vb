Namespace Formes.Database
Partial Class DatabaseVue
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requis par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    Friend WithEvents MyListe As Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Public WithEvents NomCle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RT As Selrazo.Editeur.DatabaseEditeurControl

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseVue))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RT = New Selrazo.Editeur.DatabaseEditeurControl()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MyListe = New Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Liste = New System.Windows.Forms.ComboBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomCle = New Selrazo.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.NomCle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(730, 302)
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RT)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(400, 280)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Texte SQL de la vue"
        '
        'RT
        '
        Me.RT.AllowDrop = True
        Me.RT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RT.Location = New System.Drawing.Point(3, 16)
        Me.RT.Name = "RT"
        Me.RT.Size = New System.Drawing.Size(394, 261)
        Me.RT.TabIndex = 2
        '
        'Button5
        '
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Valider"
        Me.Button5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button5.Location = New System.Drawing.Point(616, 312)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(104, 24)
        Me.Button5.TabIndex = 131
        Me.Button5.Text = "Fermer"
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.DockPadding.All = 1
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = False
        Me.MyListe.Location = New System.Drawing.Point(416, 48)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Size = New System.Drawing.Size(304, 240)
        Me.MyListe.TabIndex = 198
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(416, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 197
        Me.Label2.Text = "Liste des tables"
        '
        'Liste
        '
        Me.Liste.ItemHeight = 14
        Me.Liste.Location = New System.Drawing.Point(416, 24)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(304, 22)
        Me.Liste.TabIndex = 196
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(504, 312)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 199
        Me.Button1.Text = "Appliquer"
        '
        'NomCle
        '
        Me.NomCle.BackColor = System.Drawing.Color.White
        Me.NomCle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomCle.Lines = New String(-1) {}
        Me.NomCle.Location = New System.Drawing.Point(8, 312)
        Me.NomCle.Name = "NomCle"
        Me.NomCle.Size = New System.Drawing.Size(400, 24)
        Me.NomCle.TabIndex = 201
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 296)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(248, 16)
        Me.Label1.TabIndex = 200
        Me.Label1.Text = "Nom de la vue"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DatabaseVue
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(730, 352)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "DatabaseVue"
        Me.IsHeader = True
        Me.Name = "DatabaseVue"
        Me.Text = "Requête"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
