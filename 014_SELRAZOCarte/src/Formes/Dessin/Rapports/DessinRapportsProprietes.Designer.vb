Namespace Formes.Dessin.Rapports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinRapportsProprietes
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
        Me.Var = New System.Windows.Forms.ComboBox
        Me.IsHisto = New System.Windows.Forms.CheckBox
        Me.IsRepart = New System.Windows.Forms.CheckBox
        Me.IsMoustache = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.L = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.H = New System.Windows.Forms.NumericUpDown
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label4 = New System.Windows.Forms.Label
        Me.ListeItems = New System.Windows.Forms.ListBox
        Me.AjoutItem = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ModifItem = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SupprItem = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Var)
        Me.PanelControls.Controls.Add(Me.IsHisto)
        Me.PanelControls.Controls.Add(Me.IsRepart)
        Me.PanelControls.Controls.Add(Me.IsMoustache)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.L)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.H)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.ListeItems)
        Me.PanelControls.Controls.Add(Me.AjoutItem)
        Me.PanelControls.Controls.Add(Me.ModifItem)
        Me.PanelControls.Controls.Add(Me.SupprItem)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(426, 232)
        Me.Label1.Name = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(184, 16)
        Me.Label1.Text = "Variable"
        Me.Var.Name = "Var"
        Me.Var.Location = New System.Drawing.Point(8, 24)
        Me.Var.Size = New System.Drawing.Size(184, 21)
        Me.Var.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.IsHisto.Name = "IsHisto"
        Me.IsHisto.Location = New System.Drawing.Point(8, 52)
        Me.IsHisto.Size = New System.Drawing.Size(184, 20)
        Me.IsHisto.Text = "Histogramme"
        Me.IsRepart.Name = "IsRepart"
        Me.IsRepart.Location = New System.Drawing.Point(8, 72)
        Me.IsRepart.Size = New System.Drawing.Size(184, 20)
        Me.IsRepart.Text = "Fonction de répartition"
        Me.IsMoustache.Name = "IsMoustache"
        Me.IsMoustache.Location = New System.Drawing.Point(8, 92)
        Me.IsMoustache.Size = New System.Drawing.Size(184, 20)
        Me.IsMoustache.Text = "Boîte à moustaches"
        Me.Label2.Name = "Label2"
        Me.Label2.Location = New System.Drawing.Point(8, 120)
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.Text = "Largeur"
        Me.L.Name = "L"
        Me.L.Location = New System.Drawing.Point(64, 118)
        Me.L.Size = New System.Drawing.Size(56, 20)
        Me.L.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.L.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.Label3.Name = "Label3"
        Me.Label3.Location = New System.Drawing.Point(8, 144)
        Me.Label3.Size = New System.Drawing.Size(56, 16)
        Me.Label3.Text = "Hauteur"
        Me.H.Name = "H"
        Me.H.Location = New System.Drawing.Point(64, 142)
        Me.H.Size = New System.Drawing.Size(56, 20)
        Me.H.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.H.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.Button3.Name = "Button3"
        Me.Button3.Location = New System.Drawing.Point(8, 172)
        Me.Button3.Size = New System.Drawing.Size(184, 32)
        Me.Button3.Text = "Arrière plan et bordures"
        Me.Label4.Name = "Label4"
        Me.Label4.Location = New System.Drawing.Point(208, 8)
        Me.Label4.Size = New System.Drawing.Size(208, 16)
        Me.Label4.Text = "Textes du rapport"
        Me.ListeItems.Name = "ListeItems"
        Me.ListeItems.Location = New System.Drawing.Point(208, 24)
        Me.ListeItems.Size = New System.Drawing.Size(208, 148)
        Me.AjoutItem.Name = "AjoutItem"
        Me.AjoutItem.Location = New System.Drawing.Point(208, 180)
        Me.AjoutItem.Size = New System.Drawing.Size(64, 24)
        Me.AjoutItem.Text = "Ajouter"
        Me.ModifItem.Name = "ModifItem"
        Me.ModifItem.Location = New System.Drawing.Point(280, 180)
        Me.ModifItem.Size = New System.Drawing.Size(64, 24)
        Me.ModifItem.Text = "Modifier"
        Me.SupprItem.Name = "SupprItem"
        Me.SupprItem.Location = New System.Drawing.Point(352, 180)
        Me.SupprItem.Size = New System.Drawing.Size(64, 24)
        Me.SupprItem.Text = "Supprimer"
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
        Me.Name = "DessinRapportsProprietes"
        Me.Text = "Propriétés du rapport statistique"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Var As System.Windows.Forms.ComboBox
    Friend WithEvents IsHisto As System.Windows.Forms.CheckBox
    Friend WithEvents IsRepart As System.Windows.Forms.CheckBox
    Friend WithEvents IsMoustache As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents L As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents H As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ListeItems As System.Windows.Forms.ListBox
    Friend WithEvents AjoutItem As Selrazo.Windows.Forms.Button
    Friend WithEvents ModifItem As Selrazo.Windows.Forms.Button
    Friend WithEvents SupprItem As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
