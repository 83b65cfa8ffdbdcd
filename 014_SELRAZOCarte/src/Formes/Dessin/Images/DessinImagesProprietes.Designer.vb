Namespace Formes.Dessin.Images
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinImagesProprietes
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
        Me.Path = New System.Windows.Forms.TextBox
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.L = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.H = New System.Windows.Forms.NumericUpDown
        Me.IsProportion = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Opacite = New System.Windows.Forms.NumericUpDown
        Me.IsTransparent = New System.Windows.Forms.CheckBox
        Me.PTrans = New System.Windows.Forms.PictureBox
        Me.IsCadre = New System.Windows.Forms.CheckBox
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Path)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.L)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.H)
        Me.PanelControls.Controls.Add(Me.IsProportion)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Opacite)
        Me.PanelControls.Controls.Add(Me.IsTransparent)
        Me.PanelControls.Controls.Add(Me.PTrans)
        Me.PanelControls.Controls.Add(Me.IsCadre)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(426, 232)
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(320, 16)
        Me.Label1.Text = "Fichier de l'image"
        Me.Path.Name = "Path"
        Me.Path.Location = New System.Drawing.Point(8, 24)
        Me.Path.Size = New System.Drawing.Size(320, 20)
        Me.Path.ReadOnly = True
        Me.Button6.Name = "Button6"
        Me.Button6.Location = New System.Drawing.Point(336, 22)
        Me.Button6.Size = New System.Drawing.Size(80, 24)
        Me.Button6.Text = "Parcourir"
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Size = New System.Drawing.Size(24, 16)
        Me.Label2.Text = "X"
        Me.X.Name = "X"
        Me.X.Location = New System.Drawing.Point(32, 54)
        Me.X.Size = New System.Drawing.Size(64, 20)
        Me.X.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(104, 56)
        Me.Label3.Size = New System.Drawing.Size(24, 16)
        Me.Label3.Text = "Y"
        Me.Y.Name = "Y"
        Me.Y.Location = New System.Drawing.Point(128, 54)
        Me.Y.Size = New System.Drawing.Size(64, 20)
        Me.Y.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(8, 84)
        Me.Label4.Size = New System.Drawing.Size(24, 16)
        Me.Label4.Text = "L"
        Me.L.Name = "L"
        Me.L.Location = New System.Drawing.Point(32, 82)
        Me.L.Size = New System.Drawing.Size(64, 20)
        Me.L.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.L.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Label5.Name = "Label5"
        Me.Label5.Location = New System.Drawing.Point(104, 84)
        Me.Label5.Size = New System.Drawing.Size(24, 16)
        Me.Label5.Text = "H"
        Me.H.Name = "H"
        Me.H.Location = New System.Drawing.Point(128, 82)
        Me.H.Size = New System.Drawing.Size(64, 20)
        Me.H.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.H.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.IsProportion.Name = "IsProportion"
        Me.IsProportion.Location = New System.Drawing.Point(8, 108)
        Me.IsProportion.Size = New System.Drawing.Size(184, 20)
        Me.IsProportion.Text = "Conserver les proportions"
        Me.Label6.Name = "Label6"
        Me.Label6.Location = New System.Drawing.Point(8, 136)
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.Text = "Opacité (0 à 100 %)"
        Me.Opacite.Name = "Opacite"
        Me.Opacite.Location = New System.Drawing.Point(128, 134)
        Me.Opacite.Size = New System.Drawing.Size(64, 20)
        Me.IsTransparent.Name = "IsTransparent"
        Me.IsTransparent.Location = New System.Drawing.Point(8, 160)
        Me.IsTransparent.Size = New System.Drawing.Size(150, 20)
        Me.IsTransparent.Text = "Couleur transparente"
        Me.PTrans.Name = "PTrans"
        Me.PTrans.Location = New System.Drawing.Point(160, 160)
        Me.PTrans.Size = New System.Drawing.Size(32, 20)
        Me.PTrans.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.IsCadre.Name = "IsCadre"
        Me.IsCadre.Location = New System.Drawing.Point(8, 184)
        Me.IsCadre.Size = New System.Drawing.Size(184, 20)
        Me.IsCadre.Text = "Cadre"
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Location = New System.Drawing.Point(208, 56)
        Me.PApercu.Size = New System.Drawing.Size(208, 148)
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Button1.Name = "Button1"
        Me.Button1.Location = New System.Drawing.Point(208, 212)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Text = "Appliquer"
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Location = New System.Drawing.Point(320, 212)
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Text = "Fermer"
        Me.ClientSize = New System.Drawing.Size(426, 248)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "DessinImagesProprietes"
        Me.Text = "Propriétés de l'image"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Opacite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PTrans, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Path As System.Windows.Forms.TextBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents X As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Y As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents L As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents H As System.Windows.Forms.NumericUpDown
    Friend WithEvents IsProportion As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Opacite As System.Windows.Forms.NumericUpDown
    Friend WithEvents IsTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents PTrans As System.Windows.Forms.PictureBox
    Friend WithEvents IsCadre As System.Windows.Forms.CheckBox
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
