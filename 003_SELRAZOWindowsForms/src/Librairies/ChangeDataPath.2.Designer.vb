Namespace Librairies
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeDataPath
    Inherits MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChangeDataPath))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.FD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Button3 = New SELRAZO.Windows.Forms.MyToolBoxStyle.Button(Me.components)
        Me.DataPath = New System.Windows.Forms.Label()
        Me.Button5 = New SELRAZO.Windows.Forms.MyToolBoxStyle.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.IsCopier = New System.Windows.Forms.CheckBox()
        Me.IsSupprimer = New System.Windows.Forms.CheckBox()
        Me.Button1 = New SELRAZO.Windows.Forms.MyToolBoxStyle.Button(Me.components)
        Me.NewDataPath = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.NewDataPath)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.IsSupprimer)
        Me.PanelControls.Controls.Add(Me.IsCopier)
        Me.PanelControls.Controls.Add(Me.DataPath)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(326, 170)
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(221, 190)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "Fermer"
        Me.Button3.Texte = Nothing
        '
        'DataPath
        '
        Me.DataPath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DataPath.Location = New System.Drawing.Point(3, 32)
        Me.DataPath.Name = "DataPath"
        Me.DataPath.Size = New System.Drawing.Size(319, 40)
        Me.DataPath.TabIndex = 37
        Me.DataPath.Text = "DataPath"
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Librairies"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(119, 75)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(203, 26)
        Me.Button5.TabIndex = 36
        Me.Button5.Text = "Modifier"
        Me.Button5.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(3, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(223, 20)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Chemin des librairies Cynorel actuel"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsCopier
        '
        Me.IsCopier.AutoSize = True
        Me.IsCopier.Location = New System.Drawing.Point(3, 142)
        Me.IsCopier.Name = "IsCopier"
        Me.IsCopier.Size = New System.Drawing.Size(202, 18)
        Me.IsCopier.TabIndex = 38
        Me.IsCopier.Text = "Copier les données depuis la source"
        Me.IsCopier.UseVisualStyleBackColor = True
        '
        'IsSupprimer
        '
        Me.IsSupprimer.AutoSize = True
        Me.IsSupprimer.Location = New System.Drawing.Point(3, 166)
        Me.IsSupprimer.Name = "IsSupprimer"
        Me.IsSupprimer.Size = New System.Drawing.Size(200, 18)
        Me.IsSupprimer.TabIndex = 39
        Me.IsSupprimer.Text = "Supprimer les données de la source"
        Me.IsSupprimer.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(119, 190)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 40
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'NewDataPath
        '
        Me.NewDataPath.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NewDataPath.Location = New System.Drawing.Point(3, 99)
        Me.NewDataPath.Name = "NewDataPath"
        Me.NewDataPath.Size = New System.Drawing.Size(319, 40)
        Me.NewDataPath.TabIndex = 41
        Me.NewDataPath.Text = "Label1"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(3, 75)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 21)
        Me.Label2.TabIndex = 42
        Me.Label2.Text = "Nouveau chemin"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ChangeDataPath
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(326, 220)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = True
        Me.Name = "ChangeDataPath"
        Me.Text = "Assitant de gestion des librairies"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
