Namespace Formes.Variables
Partial Class MMTChoixCorrespondance
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region " Windows Form Designer generated code "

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

    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents MyListe2 As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents MyListe1 As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ListBox2 As System.Windows.Forms.ListBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MMTChoixCorrespondance))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.MyListe2 = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MyListe1 = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.ListBox2 = New System.Windows.Forms.ListBox
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ListBox2)
        Me.PanelControls.Controls.Add(Me.ListBox1)
        Me.PanelControls.Controls.Add(Me.MyListe1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe2)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(762, 414)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(656, 416)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Variable de correspondance"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe2
        '
        Me.MyListe2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe2.DockPadding.All = 1
        Me.MyListe2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe2.ForeColor = System.Drawing.Color.Black
        Me.MyListe2.IsSingleChecked = True
        Me.MyListe2.Location = New System.Drawing.Point(8, 224)
        Me.MyListe2.Name = "MyListe2"
        Me.MyListe2.Size = New System.Drawing.Size(448, 184)
        Me.MyListe2.TabIndex = 173
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(552, 416)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 188
        Me.Button1.Text = "Appliquer"
        '
        'MyListe1
        '
        Me.MyListe1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe1.DockPadding.All = 1
        Me.MyListe1.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe1.ForeColor = System.Drawing.Color.Black
        Me.MyListe1.IsSingleChecked = True
        Me.MyListe1.Location = New System.Drawing.Point(8, 16)
        Me.MyListe1.Name = "MyListe1"
        Me.MyListe1.Size = New System.Drawing.Size(448, 192)
        Me.MyListe1.TabIndex = 190
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(208, 16)
        Me.Label1.TabIndex = 189
        Me.Label1.Text = "Variable contenant les valeurs d'origine"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListBox1
        '
        Me.ListBox1.ItemHeight = 14
        Me.ListBox1.Location = New System.Drawing.Point(472, 16)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(120, 396)
        Me.ListBox1.TabIndex = 191
        '
        'ListBox2
        '
        Me.ListBox2.ItemHeight = 14
        Me.ListBox2.Location = New System.Drawing.Point(600, 16)
        Me.ListBox2.Name = "ListBox2"
        Me.ListBox2.Size = New System.Drawing.Size(152, 396)
        Me.ListBox2.TabIndex = 192
        '
        'MMTChoixCorrespondance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(762, 464)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MMTChoixCorrespondance"
        Me.Text = "Choix d'une variable de correspondance"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
