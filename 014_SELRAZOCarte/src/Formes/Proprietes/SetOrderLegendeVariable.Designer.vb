Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetOrderLegendeVariable
    Inherits Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetOrderLegendeVariable))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.MyListe2 = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(864, 554)
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(864, 554)
        Me.Panel1.TabIndex = 184
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Controls.Add(Me.Panel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(864, 514)
        Me.Panel3.TabIndex = 1
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.MyListe2)
        Me.Panel5.Controls.Add(Me.Label3)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(400, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(464, 514)
        Me.Panel5.TabIndex = 3
        '
        'MyListe2
        '
        Me.MyListe2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe2.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe2.ForeColor = System.Drawing.Color.Black
        Me.MyListe2.IsSingleChecked = True
        Me.MyListe2.Location = New System.Drawing.Point(8, 16)
        Me.MyListe2.Name = "MyListe2"
        Me.MyListe2.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe2.Size = New System.Drawing.Size(448, 480)
        Me.MyListe2.TabIndex = 174
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(208, 16)
        Me.Label3.TabIndex = 173
        Me.Label3.Text = "Variable de correspondance"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(400, 514)
        Me.Panel4.TabIndex = 2
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Fermer)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 514)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(864, 40)
        Me.Panel2.TabIndex = 0
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(776, 8)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(80, 24)
        Me.Fermer.TabIndex = 188
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(688, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 187
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'SetOrderLegendeVariable
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(864, 554)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.ImageString = "Tri"
        Me.IsHeader = False
        Me.Name = "SetOrderLegendeVariable"
        Me.Text = "Tri de la légende"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents MyListe2 As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
End Class
End Namespace
