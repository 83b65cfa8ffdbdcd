<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyAvertissement
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyAvertissement))
        Me.BarreBouton = New System.Windows.Forms.Panel
        Me.PanelDebut = New System.Windows.Forms.Panel
        Me.PanelOK = New System.Windows.Forms.Panel
        Me.btnOK = New System.Windows.Forms.Button
        Me.PanelOui = New System.Windows.Forms.Panel
        Me.btnOui = New System.Windows.Forms.Button
        Me.PanelNon = New System.Windows.Forms.Panel
        Me.btnNon = New System.Windows.Forms.Button
        Me.PanelCancel = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.PanelFermer = New System.Windows.Forms.Panel
        Me.btnFermer = New System.Windows.Forms.Button
        Me.PanelFin = New System.Windows.Forms.Panel
        Me.BarreBas = New System.Windows.Forms.Panel
        Me.BarreTitre = New System.Windows.Forms.Panel
        Me.PanelControls = New System.Windows.Forms.Panel
        Me.Texte = New System.Windows.Forms.Label
        Me.BarreBouton.SuspendLayout()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'BarreBouton
        '
        Me.BarreBouton.Controls.Add(Me.PanelDebut)
        Me.BarreBouton.Controls.Add(Me.PanelOK)
        Me.BarreBouton.Controls.Add(Me.btnOK)
        Me.BarreBouton.Controls.Add(Me.PanelOui)
        Me.BarreBouton.Controls.Add(Me.btnOui)
        Me.BarreBouton.Controls.Add(Me.PanelNon)
        Me.BarreBouton.Controls.Add(Me.btnNon)
        Me.BarreBouton.Controls.Add(Me.PanelCancel)
        Me.BarreBouton.Controls.Add(Me.btnCancel)
        Me.BarreBouton.Controls.Add(Me.PanelFermer)
        Me.BarreBouton.Controls.Add(Me.btnFermer)
        Me.BarreBouton.Controls.Add(Me.PanelFin)
        Me.BarreBouton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarreBouton.Location = New System.Drawing.Point(0, 229)
        Me.BarreBouton.Name = "BarreBouton"
        Me.BarreBouton.Size = New System.Drawing.Size(490, 30)
        Me.BarreBouton.TabIndex = 0
        '
        'PanelDebut
        '
        Me.PanelDebut.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelDebut.Location = New System.Drawing.Point(-150, 0)
        Me.PanelDebut.Name = "PanelDebut"
        Me.PanelDebut.Size = New System.Drawing.Size(20, 30)
        Me.PanelDebut.TabIndex = 0
        '
        'PanelOK
        '
        Me.PanelOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelOK.Location = New System.Drawing.Point(-130, 0)
        Me.PanelOK.Name = "PanelOK"
        Me.PanelOK.Size = New System.Drawing.Size(20, 30)
        Me.PanelOK.TabIndex = 0
        Me.PanelOK.Visible = False
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOK.Image = CType(resources.GetObject("btnOK.Image"), System.Drawing.Image)
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.Location = New System.Drawing.Point(-110, 0)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 30)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        Me.btnOK.Visible = False
        '
        'PanelOui
        '
        Me.PanelOui.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelOui.Location = New System.Drawing.Point(-10, 0)
        Me.PanelOui.Name = "PanelOui"
        Me.PanelOui.Size = New System.Drawing.Size(20, 30)
        Me.PanelOui.TabIndex = 0
        '
        'btnOui
        '
        Me.btnOui.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.btnOui.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnOui.Image = CType(resources.GetObject("btnOui.Image"), System.Drawing.Image)
        Me.btnOui.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOui.Location = New System.Drawing.Point(10, 0)
        Me.btnOui.Name = "btnOui"
        Me.btnOui.Size = New System.Drawing.Size(100, 30)
        Me.btnOui.TabIndex = 2
        Me.btnOui.Text = "Oui"
        Me.btnOui.Visible = False
        '
        'PanelNon
        '
        Me.PanelNon.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelNon.Location = New System.Drawing.Point(110, 0)
        Me.PanelNon.Name = "PanelNon"
        Me.PanelNon.Size = New System.Drawing.Size(20, 30)
        Me.PanelNon.TabIndex = 0
        Me.PanelNon.Visible = False
        '
        'btnNon
        '
        Me.btnNon.DialogResult = System.Windows.Forms.DialogResult.No
        Me.btnNon.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnNon.Image = CType(resources.GetObject("btnNon.Image"), System.Drawing.Image)
        Me.btnNon.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnNon.Location = New System.Drawing.Point(130, 0)
        Me.btnNon.Name = "btnNon"
        Me.btnNon.Size = New System.Drawing.Size(100, 30)
        Me.btnNon.TabIndex = 1
        Me.btnNon.Text = "Non"
        Me.btnNon.Visible = False
        '
        'PanelCancel
        '
        Me.PanelCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelCancel.Location = New System.Drawing.Point(230, 0)
        Me.PanelCancel.Name = "PanelCancel"
        Me.PanelCancel.Size = New System.Drawing.Size(20, 30)
        Me.PanelCancel.TabIndex = 0
        Me.PanelCancel.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCancel.Location = New System.Drawing.Point(250, 0)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 30)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Annuler"
        Me.btnCancel.Visible = False
        '
        'PanelFermer
        '
        Me.PanelFermer.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelFermer.Location = New System.Drawing.Point(350, 0)
        Me.PanelFermer.Name = "PanelFermer"
        Me.PanelFermer.Size = New System.Drawing.Size(20, 30)
        Me.PanelFermer.TabIndex = 0
        Me.PanelFermer.Visible = False
        '
        'btnFermer
        '
        Me.btnFermer.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnFermer.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnFermer.Image = CType(resources.GetObject("btnFermer.Image"), System.Drawing.Image)
        Me.btnFermer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnFermer.Location = New System.Drawing.Point(370, 0)
        Me.btnFermer.Name = "btnFermer"
        Me.btnFermer.Size = New System.Drawing.Size(100, 30)
        Me.btnFermer.TabIndex = 0
        Me.btnFermer.Text = "Fermer"
        Me.btnFermer.Visible = False
        '
        'PanelFin
        '
        Me.PanelFin.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelFin.Location = New System.Drawing.Point(470, 0)
        Me.PanelFin.Name = "PanelFin"
        Me.PanelFin.Size = New System.Drawing.Size(20, 30)
        Me.PanelFin.TabIndex = 0
        '
        'BarreBas
        '
        Me.BarreBas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BarreBas.Location = New System.Drawing.Point(0, 259)
        Me.BarreBas.Name = "BarreBas"
        Me.BarreBas.Size = New System.Drawing.Size(490, 10)
        Me.BarreBas.TabIndex = 0
        '
        'BarreTitre
        '
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarreTitre.Location = New System.Drawing.Point(0, 0)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(490, 50)
        Me.BarreTitre.TabIndex = 0
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Texte)
        Me.PanelControls.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelControls.Location = New System.Drawing.Point(0, 50)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(490, 179)
        Me.PanelControls.TabIndex = 1
        '
        'Texte
        '
        Me.Texte.AutoSize = True
        Me.Texte.Location = New System.Drawing.Point(22, 18)
        Me.Texte.Name = "Texte"
        Me.Texte.Size = New System.Drawing.Size(0, 13)
        Me.Texte.TabIndex = 0
        '
        'MyAvertissement
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(490, 269)
        Me.Controls.Add(Me.PanelControls)
        Me.Controls.Add(Me.BarreTitre)
        Me.Controls.Add(Me.BarreBouton)
        Me.Controls.Add(Me.BarreBas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyAvertissement"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Avertissement"
        Me.TopMost = True
        Me.BarreBouton.ResumeLayout(False)
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BarreBouton As System.Windows.Forms.Panel
    Friend WithEvents BarreBas As System.Windows.Forms.Panel
    Friend WithEvents BarreTitre As System.Windows.Forms.Panel
    Public WithEvents PanelControls As System.Windows.Forms.Panel
    Friend WithEvents Texte As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Public PanelOK As System.Windows.Forms.Panel
    Friend WithEvents btnOui As System.Windows.Forms.Button
    Public PanelOui As System.Windows.Forms.Panel
    Friend WithEvents btnNon As System.Windows.Forms.Button
    Public PanelNon As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Public PanelCancel As System.Windows.Forms.Panel
    Friend WithEvents btnFermer As System.Windows.Forms.Button
    Public PanelFermer As System.Windows.Forms.Panel
    Public PanelFin As System.Windows.Forms.Panel
    Public PanelDebut As System.Windows.Forms.Panel
End Class
