Namespace Formes.Transformations
Partial Class MyVoronoi
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TypeLISS As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LVar As System.Windows.Forms.ComboBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyVoronoi))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TypeLISS = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LVar = New System.Windows.Forms.ComboBox()
        Me.IsIntersection = New System.Windows.Forms.CheckBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fond = New System.Windows.Forms.Label()
        Me.IsDessin = New System.Windows.Forms.CheckBox()
        Me.IsExport = New System.Windows.Forms.CheckBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FondExport = New System.Windows.Forms.Label()
        Me.IsFermer = New System.Windows.Forms.CheckBox()
        Me.IsSuperpose = New System.Windows.Forms.CheckBox()
        Me.Message = New System.Windows.Forms.Label()
        Me.ProgressBar = New System.Windows.Forms.ProgressBar()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Message)
        Me.PanelControls.Controls.Add(Me.ProgressBar)
        Me.PanelControls.Controls.Add(Me.IsSuperpose)
        Me.PanelControls.Controls.Add(Me.IsFermer)
        Me.PanelControls.Controls.Add(Me.FondExport)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.IsExport)
        Me.PanelControls.Controls.Add(Me.IsDessin)
        Me.PanelControls.Controls.Add(Me.Fond)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.IsIntersection)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.LVar)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.TypeLISS)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(382, 210)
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
        Me.Button2.Location = New System.Drawing.Point(296, 231)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(208, 231)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 16)
        Me.Label3.TabIndex = 98
        Me.Label3.Text = "Type de graph"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TypeLISS
        '
        Me.TypeLISS.Location = New System.Drawing.Point(8, 24)
        Me.TypeLISS.Name = "TypeLISS"
        Me.TypeLISS.Size = New System.Drawing.Size(176, 22)
        Me.TypeLISS.TabIndex = 97
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(200, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(144, 16)
        Me.Label1.TabIndex = 100
        Me.Label1.Text = "Variable de poids"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LVar
        '
        Me.LVar.Location = New System.Drawing.Point(200, 24)
        Me.LVar.Name = "LVar"
        Me.LVar.Size = New System.Drawing.Size(176, 22)
        Me.LVar.TabIndex = 99
        '
        'IsIntersection
        '
        Me.IsIntersection.AutoSize = True
        Me.IsIntersection.Location = New System.Drawing.Point(8, 52)
        Me.IsIntersection.Name = "IsIntersection"
        Me.IsIntersection.Size = New System.Drawing.Size(188, 18)
        Me.IsIntersection.TabIndex = 101
        Me.IsIntersection.Text = "Intersection avec le fond de carte"
        Me.IsIntersection.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "FondCarteAdd"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(267, 52)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(109, 35)
        Me.Button3.TabIndex = 102
        Me.Button3.Text = "Fond de carte" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "de l'intersection"
        Me.Button3.Texte = Nothing
        '
        'Fond
        '
        Me.Fond.AutoSize = True
        Me.Fond.Location = New System.Drawing.Point(8, 73)
        Me.Fond.Name = "Fond"
        Me.Fond.Size = New System.Drawing.Size(74, 14)
        Me.Fond.TabIndex = 103
        Me.Fond.Text = "Fond de carte"
        '
        'IsDessin
        '
        Me.IsDessin.AutoSize = True
        Me.IsDessin.Location = New System.Drawing.Point(8, 103)
        Me.IsDessin.Name = "IsDessin"
        Me.IsDessin.Size = New System.Drawing.Size(135, 18)
        Me.IsDessin.TabIndex = 104
        Me.IsDessin.Text = "Dessiner le diagramme"
        Me.IsDessin.UseVisualStyleBackColor = True
        '
        'IsExport
        '
        Me.IsExport.AutoSize = True
        Me.IsExport.Location = New System.Drawing.Point(8, 122)
        Me.IsExport.Name = "IsExport"
        Me.IsExport.Size = New System.Drawing.Size(272, 18)
        Me.IsExport.TabIndex = 105
        Me.IsExport.Text = "Exporter le diagramme de Voronoï en fond de carte"
        Me.IsExport.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "FondCarteAdd"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(267, 163)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(109, 24)
        Me.Button4.TabIndex = 106
        Me.Button4.Text = "Exporter vers ..."
        Me.Button4.Texte = Nothing
        '
        'FondExport
        '
        Me.FondExport.AutoSize = True
        Me.FondExport.Location = New System.Drawing.Point(8, 163)
        Me.FondExport.Name = "FondExport"
        Me.FondExport.Size = New System.Drawing.Size(74, 14)
        Me.FondExport.TabIndex = 107
        Me.FondExport.Text = "Fond de carte"
        '
        'IsFermer
        '
        Me.IsFermer.AutoSize = True
        Me.IsFermer.Location = New System.Drawing.Point(8, 237)
        Me.IsFermer.Name = "IsFermer"
        Me.IsFermer.Size = New System.Drawing.Size(190, 18)
        Me.IsFermer.TabIndex = 108
        Me.IsFermer.Text = "Fermer la fenêtre après traitement"
        Me.IsFermer.UseVisualStyleBackColor = True
        '
        'IsSuperpose
        '
        Me.IsSuperpose.AutoSize = True
        Me.IsSuperpose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsSuperpose.Location = New System.Drawing.Point(8, 141)
        Me.IsSuperpose.Name = "IsSuperpose"
        Me.IsSuperpose.Size = New System.Drawing.Size(195, 19)
        Me.IsSuperpose.TabIndex = 109
        Me.IsSuperpose.Text = "Ouvrir le résultat en superposition"
        Me.IsSuperpose.UseVisualStyleBackColor = True
        '
        'Message
        '
        Me.Message.AutoSize = True
        Me.Message.Location = New System.Drawing.Point(8, 189)
        Me.Message.Name = "Message"
        Me.Message.Size = New System.Drawing.Size(39, 14)
        Me.Message.TabIndex = 111
        Me.Message.Text = "Label1"
        '
        'ProgressBar
        '
        Me.ProgressBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ProgressBar.Location = New System.Drawing.Point(8, 204)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(369, 21)
        Me.ProgressBar.TabIndex = 110
        '
        'MyVoronoi
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(382, 260)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyVoronoi"
        Me.Text = "Diagramme de Delaunay-Voronoï"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Fond As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsIntersection As System.Windows.Forms.CheckBox
    Friend WithEvents FondExport As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsExport As System.Windows.Forms.CheckBox
    Friend WithEvents IsDessin As System.Windows.Forms.CheckBox
    Friend WithEvents IsFermer As System.Windows.Forms.CheckBox
    Friend WithEvents IsSuperpose As System.Windows.Forms.CheckBox
    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
End Class
End Namespace
