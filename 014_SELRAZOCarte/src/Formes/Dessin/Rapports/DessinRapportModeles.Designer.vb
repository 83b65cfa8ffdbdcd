Namespace Formes.Dessin.Rapports
Partial Public Class DessinRapportModeles

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The preview bitmap and the report it shows are released with the dialog, however it closed.
        If disposing Then
            If mB IsNot Nothing Then mB.Dispose()
            If mSelRapp IsNot Nothing Then mSelRapp.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListeGR As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Rep As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Dispo As System.Windows.Forms.PictureBox

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DessinRapportModeles))
        Me.ListeGR = New System.Windows.Forms.ComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Rep = New System.Windows.Forms.Label
        Me.FD = New System.Windows.Forms.FolderBrowserDialog
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Dispo = New System.Windows.Forms.PictureBox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListeGR
        '
        Me.ListeGR.Location = New System.Drawing.Point(8, 24)
        Me.ListeGR.Name = "ListeGR"
        Me.ListeGR.Size = New System.Drawing.Size(184, 22)
        Me.ListeGR.TabIndex = 253
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(160, 16)
        Me.Label20.TabIndex = 252
        Me.Label20.Text = "Liste des rapports disponibles"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(232, 416)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 251
        Me.Fermer.Text = "Fermer"
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(128, 416)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 250
        Me.Button1.Text = "Appliquer"
        '
        'Button14
        '
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.Location = New System.Drawing.Point(8, 304)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(176, 32)
        Me.Button14.TabIndex = 268
        Me.Button14.Text = "Choisir un répertoire"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Rep
        '
        Me.Rep.BackColor = System.Drawing.Color.Transparent
        Me.Rep.Location = New System.Drawing.Point(16, 352)
        Me.Rep.Name = "Rep"
        Me.Rep.Size = New System.Drawing.Size(312, 40)
        Me.Rep.TabIndex = 269
        Me.Rep.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.Dispo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(338, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(424, 448)
        Me.Panel1.TabIndex = 270
        '
        'Dispo
        '
        Me.Dispo.BackColor = System.Drawing.Color.White
        Me.Dispo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Dispo.Location = New System.Drawing.Point(0, 0)
        Me.Dispo.Name = "Dispo"
        Me.Dispo.Size = New System.Drawing.Size(400, 360)
        Me.Dispo.TabIndex = 0
        Me.Dispo.TabStop = False
        '
        'DessinRapportModeles
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(762, 448)
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Controls.Add(Me.Rep)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.ListeGR)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "DessinRapportModeles"
        Me.Text = "Modèles de rapports statistiques"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
