Namespace Formes.Assistants
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FusionMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ListeGrIN As Selrazo.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents AddGr As Selrazo.Windows.Forms.Button
    Friend WithEvents SupprGr As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents ListeGrOUT As Selrazo.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FusionMSH))
        Me.FDest = New Selrazo.Windows.Forms.TextBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ListeGrIN = New Selrazo.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ListeGrOUT = New Selrazo.Windows.Forms.ListView()
        Me.AddGr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SupprGr = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.SupprGr)
        Me.PanelControls.Controls.Add(Me.AddGr)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.ListeGrOUT)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.ListeGrIN)
        Me.PanelControls.Controls.Add(Me.FDest)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Size = New System.Drawing.Size(506, 344)
        '
        'FDest
        '
        Me.FDest.BackColor = System.Drawing.Color.White
        Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FDest.Lines = New String(-1) {}
        Me.FDest.Location = New System.Drawing.Point(16, 328)
        Me.FDest.Name = "FDest"
        Me.FDest.Size = New System.Drawing.Size(480, 24)
        Me.FDest.TabIndex = 133
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "FolderOpen"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(408, 304)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 24)
        Me.Button1.TabIndex = 132
        Me.Button1.Text = "Parcourir"
        Me.Button1.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 312)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 16)
        Me.Label1.TabIndex = 131
        Me.Label1.Text = "Fichier Cynorel Shape .msh en sortie "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 174
        Me.Label3.Text = "Liste des groupes disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeGrIN
        '
        Me.ListeGrIN.BackColor = System.Drawing.Color.White
        Me.ListeGrIN.Location = New System.Drawing.Point(8, 24)
        Me.ListeGrIN.Name = "ListeGrIN"
        Me.ListeGrIN.Size = New System.Drawing.Size(216, 272)
        Me.ListeGrIN.SmallImageList = Nothing
        Me.ListeGrIN.TabIndex = 173
        Me.ListeGrIN.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(280, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 176
        Me.Label2.Text = "Liste des groupes à fusionner"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeGrOUT
        '
        Me.ListeGrOUT.BackColor = System.Drawing.Color.White
        Me.ListeGrOUT.Location = New System.Drawing.Point(280, 24)
        Me.ListeGrOUT.Name = "ListeGrOUT"
        Me.ListeGrOUT.Size = New System.Drawing.Size(216, 272)
        Me.ListeGrOUT.SmallImageList = Nothing
        Me.ListeGrOUT.TabIndex = 175
        Me.ListeGrOUT.View = System.Windows.Forms.View.Details
        '
        'AddGr
        '
        Me.AddGr.Back = Nothing
        Me.AddGr.Bord = Nothing
        Me.AddGr.IconFile = ""
        Me.AddGr.ImageString = ""
        Me.AddGr.IsBack = False
        Me.AddGr.IsBord = False
        Me.AddGr.IsTexte = False
        Me.AddGr.Location = New System.Drawing.Point(232, 144)
        Me.AddGr.Name = "AddGr"
        Me.AddGr.Size = New System.Drawing.Size(40, 24)
        Me.AddGr.TabIndex = 182
        Me.AddGr.Text = ">"
        Me.AddGr.Texte = Nothing
        '
        'SupprGr
        '
        Me.SupprGr.Back = Nothing
        Me.SupprGr.Bord = Nothing
        Me.SupprGr.IconFile = ""
        Me.SupprGr.ImageString = ""
        Me.SupprGr.IsBack = False
        Me.SupprGr.IsBord = False
        Me.SupprGr.IsTexte = False
        Me.SupprGr.Location = New System.Drawing.Point(232, 184)
        Me.SupprGr.Name = "SupprGr"
        Me.SupprGr.Size = New System.Drawing.Size(40, 24)
        Me.SupprGr.TabIndex = 183
        Me.SupprGr.Text = "<"
        Me.SupprGr.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = ""
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(400, 368)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 24)
        Me.Button5.TabIndex = 185
        Me.Button5.Text = "Fermer"
        Me.Button5.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = ""
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = ""
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(288, 368)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(104, 24)
        Me.Button6.TabIndex = 184
        Me.Button6.Text = "Lancer"
        Me.Button6.Texte = Nothing
        '
        'FusionMSH
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(506, 394)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "FusionMSH"
        Me.Text = "FusionMSH"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
