Partial Public Class MyDockFormPanelCarteNew
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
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
        Me.Splitter = New System.Windows.Forms.Panel()
        Me.BarreTitre = New MyPanel()
        Me.Panel3 = New MyPanel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PanelNomGroupe = New MyPanel()
        Me.NomGroupe = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelListeGroupe = New MyPanel()
        Me.ListeGroupe = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PanelIcon = New MyPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BarreTitre.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.PanelNomGroupe.SuspendLayout()
        Me.PanelListeGroupe.SuspendLayout()
        Me.SuspendLayout()
        '
        'Splitter
        '
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter.Location = New System.Drawing.Point(0, 0)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(925, 2)
        Me.Splitter.TabIndex = 0
        '
        'BarreTitre
        '
        Me.BarreTitre.Controls.Add(Me.Panel3)
        Me.BarreTitre.Controls.Add(Me.Panel2)
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarreTitre.Location = New System.Drawing.Point(0, 2)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(925, 20)
        Me.BarreTitre.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(380, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(545, 20)
        Me.Panel3.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PanelNomGroupe)
        Me.Panel2.Controls.Add(Me.PanelListeGroupe)
        Me.Panel2.Controls.Add(Me.PanelIcon)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(380, 20)
        Me.Panel2.TabIndex = 1
        '
        'PanelNomGroupe
        '
        Me.PanelNomGroupe.BackColor = System.Drawing.Color.Transparent
        Me.PanelNomGroupe.Controls.Add(Me.NomGroupe)
        Me.PanelNomGroupe.Controls.Add(Me.Label1)
        Me.PanelNomGroupe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelNomGroupe.Location = New System.Drawing.Point(180, 0)
        Me.PanelNomGroupe.Name = "PanelNomGroupe"
        Me.PanelNomGroupe.Size = New System.Drawing.Size(200, 20)
        Me.PanelNomGroupe.TabIndex = 2
        '
        'NomGroupe
        '
        Me.NomGroupe.Location = New System.Drawing.Point(48, 0)
        Me.NomGroupe.Name = "NomGroupe"
        Me.NomGroupe.Size = New System.Drawing.Size(152, 21)
        Me.NomGroupe.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label1.Location = New System.Drawing.Point(4, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Couche"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelListeGroupe
        '
        Me.PanelListeGroupe.BackColor = System.Drawing.Color.Transparent
        Me.PanelListeGroupe.Controls.Add(Me.ListeGroupe)
        Me.PanelListeGroupe.Controls.Add(Me.Label2)
        Me.PanelListeGroupe.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelListeGroupe.Location = New System.Drawing.Point(20, 0)
        Me.PanelListeGroupe.Name = "PanelListeGroupe"
        Me.PanelListeGroupe.Size = New System.Drawing.Size(160, 20)
        Me.PanelListeGroupe.TabIndex = 3
        '
        'ListeGroupe
        '
        Me.ListeGroupe.Location = New System.Drawing.Point(40, 0)
        Me.ListeGroupe.Name = "ListeGroupe"
        Me.ListeGroupe.Size = New System.Drawing.Size(120, 21)
        Me.ListeGroupe.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(6, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Nom"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelIcon
        '
        Me.PanelIcon.BackColor = System.Drawing.Color.Transparent
        Me.PanelIcon.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelIcon.Location = New System.Drawing.Point(0, 0)
        Me.PanelIcon.Name = "PanelIcon"
        Me.PanelIcon.Size = New System.Drawing.Size(20, 20)
        Me.PanelIcon.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 22)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(925, 255)
        Me.Panel1.TabIndex = 1
        '
        'MyDockFormPanelCarteNew
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BarreTitre)
        Me.Controls.Add(Me.Splitter)
        Me.Name = "MyDockFormPanelCarteNew"
        Me.Size = New System.Drawing.Size(925, 277)
        Me.BarreTitre.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.PanelNomGroupe.ResumeLayout(False)
        Me.PanelNomGroupe.PerformLayout()
        Me.PanelListeGroupe.ResumeLayout(False)
        Me.PanelListeGroupe.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
