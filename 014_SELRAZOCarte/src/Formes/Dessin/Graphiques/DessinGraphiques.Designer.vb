Namespace Formes.Dessin.Graphiques
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinGraphiques
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListeID = New System.Windows.Forms.ComboBox
        Me.Ajouter = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Supprimer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.Path = New System.Windows.Forms.TextBox
        Me.Parcourir = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.L = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.H = New System.Windows.Forms.NumericUpDown
        Me.IsTransparent = New System.Windows.Forms.CheckBox
        Me.PTrans = New System.Windows.Forms.PictureBox
        Me.Info = New System.Windows.Forms.Label
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Ajouter)
        Me.PanelControls.Controls.Add(Me.Supprimer)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Path)
        Me.PanelControls.Controls.Add(Me.Parcourir)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.L)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.H)
        Me.PanelControls.Controls.Add(Me.IsTransparent)
        Me.PanelControls.Controls.Add(Me.PTrans)
        Me.PanelControls.Controls.Add(Me.Info)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(426, 232)
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(200, 16)
        Me.Label1.Text = "Graphique"
        Me.ListeID.Name = "ListeID"
        Me.ListeID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListeID.Location = New System.Drawing.Point(8, 24)
        Me.ListeID.Size = New System.Drawing.Size(216, 21)
        Me.Ajouter.Name = "Ajouter"
        Me.Ajouter.Location = New System.Drawing.Point(232, 22)
        Me.Ajouter.Size = New System.Drawing.Size(88, 24)
        Me.Ajouter.ImageString = "Ajouter"
        Me.Ajouter.Text = "Ajouter"
        Me.Supprimer.Name = "Supprimer"
        Me.Supprimer.Location = New System.Drawing.Point(328, 22)
        Me.Supprimer.Size = New System.Drawing.Size(88, 24)
        Me.Supprimer.ImageString = "Supprimer"
        Me.Supprimer.Text = "Supprimer"
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Size = New System.Drawing.Size(320, 16)
        Me.Label2.Text = "Fichier du graphique (.mmg)"
        Me.Path.Name = "Path"
        Me.Path.Location = New System.Drawing.Point(8, 72)
        Me.Path.Size = New System.Drawing.Size(312, 20)
        Me.Path.ReadOnly = True
        Me.Parcourir.Name = "Parcourir"
        Me.Parcourir.Location = New System.Drawing.Point(328, 70)
        Me.Parcourir.Size = New System.Drawing.Size(88, 24)
        Me.Parcourir.Text = "Parcourir"
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(8, 108)
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.Text = "Centre X"
        Me.X.Name = "X"
        Me.X.Location = New System.Drawing.Point(64, 106)
        Me.X.Size = New System.Drawing.Size(72, 20)
        Me.X.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.X.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(152, 108)
        Me.Label4.Size = New System.Drawing.Size(56, 16)
        Me.Label4.Text = "Centre Y"
        Me.Y.Name = "Y"
        Me.Y.Location = New System.Drawing.Point(208, 106)
        Me.Y.Size = New System.Drawing.Size(72, 20)
        Me.Y.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.Y.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(8, 136)
        Me.Label5.Size = New System.Drawing.Size(56, 16)
        Me.Label5.Text = "Largeur"
        Me.L.Name = "L"
        Me.L.Location = New System.Drawing.Point(64, 134)
        Me.L.Size = New System.Drawing.Size(72, 20)
        Me.L.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.L.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.L.Value = New Decimal(New Integer() {300, 0, 0, 0})
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(152, 136)
        Me.Label6.Size = New System.Drawing.Size(56, 16)
        Me.Label6.Text = "Hauteur"
        Me.H.Name = "H"
        Me.H.Location = New System.Drawing.Point(208, 134)
        Me.H.Size = New System.Drawing.Size(72, 20)
        Me.H.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.H.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.H.Value = New Decimal(New Integer() {200, 0, 0, 0})
        Me.IsTransparent.Name = "IsTransparent"
        Me.IsTransparent.Location = New System.Drawing.Point(8, 164)
        Me.IsTransparent.Size = New System.Drawing.Size(160, 20)
        Me.IsTransparent.Text = "Couleur transparente"
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Location = New System.Drawing.Point(176, 164)
        Me.PTrans.Size = New System.Drawing.Size(40, 20)
        Me.PTrans.BackColor = System.Drawing.Color.White
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PTrans.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Info.Name = "Info"
        Me.Info.Location = New System.Drawing.Point(8, 192)
        Me.Info.Size = New System.Drawing.Size(408, 16)
        Me.Info.ForeColor = System.Drawing.Color.DarkRed
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Location = New System.Drawing.Point(208, 212)
        Me.Appliquer.Size = New System.Drawing.Size(96, 24)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.Text = "Appliquer"
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Location = New System.Drawing.Point(320, 212)
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Text = "Fermer"
        Me.ClientSize = New System.Drawing.Size(426, 248)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "DessinGraphiques"
        Me.Text = "Graphiques de la carte"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents Ajouter As Selrazo.Windows.Forms.Button
    Friend WithEvents Supprimer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Path As System.Windows.Forms.TextBox
    Friend WithEvents Parcourir As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents L As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents H As System.Windows.Forms.NumericUpDown
    Friend WithEvents IsTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents Info As System.Windows.Forms.Label
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
