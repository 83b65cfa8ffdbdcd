Namespace Formes
Partial Class Oursins
#Region " Code généré par le Concepteur Windows Form "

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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LDest As System.Windows.Forms.Label
    Friend WithEvents GRDest As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ParentDEST As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents GRORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ParentORI As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IDOri As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents IDDest As System.Windows.Forms.ComboBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Oursins))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.IDDest = New System.Windows.Forms.ComboBox()
        Me.LDest = New System.Windows.Forms.Label()
        Me.GRDest = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ParentDEST = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IDOri = New System.Windows.Forms.ComboBox()
        Me.LORI = New System.Windows.Forms.Label()
        Me.GRORI = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ParentORI = New System.Windows.Forms.ComboBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(176, 160)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(176, 192)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(136, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.IDDest)
        Me.GroupBox2.Controls.Add(Me.LDest)
        Me.GroupBox2.Controls.Add(Me.GRDest)
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.ParentDEST)
        Me.GroupBox2.Location = New System.Drawing.Point(176, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(143, 144)
        Me.GroupBox2.TabIndex = 211
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Destination"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(105, 16)
        Me.Label2.TabIndex = 198
        Me.Label2.Text = "Identifiant"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IDDest
        '
        Me.IDDest.Location = New System.Drawing.Point(8, 32)
        Me.IDDest.Name = "IDDest"
        Me.IDDest.Size = New System.Drawing.Size(128, 22)
        Me.IDDest.TabIndex = 197
        '
        'LDest
        '
        Me.LDest.BackColor = System.Drawing.Color.Transparent
        Me.LDest.Location = New System.Drawing.Point(8, 96)
        Me.LDest.Name = "LDest"
        Me.LDest.Size = New System.Drawing.Size(112, 16)
        Me.LDest.TabIndex = 194
        Me.LDest.Text = "Nom du groupe"
        Me.LDest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRDest
        '
        Me.GRDest.Location = New System.Drawing.Point(8, 112)
        Me.GRDest.Name = "GRDest"
        Me.GRDest.Size = New System.Drawing.Size(128, 22)
        Me.GRDest.TabIndex = 193
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(8, 56)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(136, 16)
        Me.Label15.TabIndex = 192
        Me.Label15.Text = "Type de parent"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentDEST
        '
        Me.ParentDEST.Location = New System.Drawing.Point(8, 72)
        Me.ParentDEST.Name = "ParentDEST"
        Me.ParentDEST.Size = New System.Drawing.Size(128, 22)
        Me.ParentDEST.TabIndex = 191
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.IDOri)
        Me.GroupBox1.Controls.Add(Me.LORI)
        Me.GroupBox1.Controls.Add(Me.GRORI)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.ParentORI)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(151, 144)
        Me.GroupBox1.TabIndex = 210
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Origine"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(105, 16)
        Me.Label1.TabIndex = 196
        Me.Label1.Text = "Identifiant"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IDOri
        '
        Me.IDOri.Location = New System.Drawing.Point(7, 32)
        Me.IDOri.Name = "IDOri"
        Me.IDOri.Size = New System.Drawing.Size(128, 22)
        Me.IDOri.TabIndex = 195
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(8, 96)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(8, 112)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(128, 22)
        Me.GRORI.TabIndex = 193
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 56)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Type de parent"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(8, 72)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(128, 22)
        Me.ParentORI.TabIndex = 191
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Flux"
        Me.Button3.Location = New System.Drawing.Point(16, 160)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(144, 56)
        Me.Button3.TabIndex = 216
        Me.Button3.Text = "Paramétrer les flèches"
        '
        'Oursins
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(322, 226)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "Oursins"
        Me.Text = "Propriétés des oursins"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
End Namespace
