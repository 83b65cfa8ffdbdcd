Namespace Formes.Duplication
Partial Class GroupesZones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GroupesZones))
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LGR = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LZSel = New System.Windows.Forms.ComboBox()
        Me.Groupbox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NomGR = New SELRAZO.Windows.Forms.TextBox()
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Groupbox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LZ = New System.Windows.Forms.ComboBox()
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Groupbox1.SuspendLayout()
        Me.Groupbox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.Location = New System.Drawing.Point(336, 248)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(112, 24)
        Me.Button4.TabIndex = 36
        Me.Button4.Text = "Fermer"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(224, 32)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(208, 16)
        Me.Label6.TabIndex = 51
        Me.Label6.Text = "Groupes de zones disponibles"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LGR
        '
        Me.LGR.Location = New System.Drawing.Point(224, 48)
        Me.LGR.Name = "LGR"
        Me.LGR.Size = New System.Drawing.Size(160, 22)
        Me.LGR.TabIndex = 50
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(224, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(224, 16)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Liste des zones dans le groupe sélectionné"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LZSel
        '
        Me.LZSel.Location = New System.Drawing.Point(224, 160)
        Me.LZSel.Name = "LZSel"
        Me.LZSel.Size = New System.Drawing.Size(160, 22)
        Me.LZSel.TabIndex = 52
        '
        'Groupbox1
        '
        Me.Groupbox1.BackColor = System.Drawing.Color.Transparent
        Me.Groupbox1.Controls.Add(Me.Label3)
        Me.Groupbox1.Controls.Add(Me.NomGR)
        Me.Groupbox1.Controls.Add(Me.Button3)
        Me.Groupbox1.Location = New System.Drawing.Point(8, 8)
        Me.Groupbox1.Name = "Groupbox1"
        Me.Groupbox1.Size = New System.Drawing.Size(200, 104)
        Me.Groupbox1.TabIndex = 57
        Me.Groupbox1.TabStop = False
        Me.Groupbox1.Text = "Ajout d'un groupe"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(152, 16)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Nom du groupe"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomGR
        '
        Me.NomGR.BackColor = System.Drawing.Color.White
        Me.NomGR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomGR.Lines = New String(-1) {}
        Me.NomGR.Location = New System.Drawing.Point(16, 40)
        Me.NomGR.Multiline = True
        Me.NomGR.Name = "NomGR"
        Me.NomGR.Size = New System.Drawing.Size(168, 24)
        Me.NomGR.TabIndex = 58
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.Location = New System.Drawing.Point(16, 72)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(168, 24)
        Me.Button3.TabIndex = 57
        Me.Button3.Text = "Créer un nouveau groupe"
        '
        'Groupbox2
        '
        Me.Groupbox2.BackColor = System.Drawing.Color.Transparent
        Me.Groupbox2.Controls.Add(Me.Label4)
        Me.Groupbox2.Controls.Add(Me.LZ)
        Me.Groupbox2.Controls.Add(Me.Button5)
        Me.Groupbox2.Location = New System.Drawing.Point(8, 120)
        Me.Groupbox2.Name = "Groupbox2"
        Me.Groupbox2.Size = New System.Drawing.Size(200, 112)
        Me.Groupbox2.TabIndex = 58
        Me.Groupbox2.TabStop = False
        Me.Groupbox2.Text = "Ajout d'une zone"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(152, 16)
        Me.Label4.TabIndex = 45
        Me.Label4.Text = "Liste des zones disponibles"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LZ
        '
        Me.LZ.Location = New System.Drawing.Point(16, 40)
        Me.LZ.Name = "LZ"
        Me.LZ.Size = New System.Drawing.Size(168, 22)
        Me.LZ.TabIndex = 44
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(16, 72)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 24)
        Me.Button5.TabIndex = 43
        Me.Button5.Text = "Ajouter au groupe courant"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Supprimer"
        Me.Button1.Location = New System.Drawing.Point(224, 192)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 32)
        Me.Button1.TabIndex = 59
        Me.Button1.Text = "Supprimer la zone du groupe"
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Supprimer"
        Me.Button2.Location = New System.Drawing.Point(224, 80)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(160, 24)
        Me.Button2.TabIndex = 60
        Me.Button2.Text = "Supprimer le groupe"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(24, 240)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(168, 32)
        Me.Button6.TabIndex = 61
        Me.Button6.Text = "Créer un groupe en appliquant un filtre"
        '
        'GroupesZones
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(458, 280)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Groupbox2)
        Me.PanelControls.Controls.Add(Me.Groupbox1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.LZSel)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.LGR)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "GroupesZones"
        Me.Text = "Groupes de zones"
        Me.Groupbox1.ResumeLayout(False)
        Me.Groupbox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LGR As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LZSel As System.Windows.Forms.ComboBox
    Friend WithEvents Groupbox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NomGR As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Groupbox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents LZ As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
End Class
End Namespace
