Namespace Formes.Dessin.Objets
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinObjetsProprietes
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
        Me.TypeObjet = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Tension = New System.Windows.Forms.NumericUpDown
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PApercu = New System.Windows.Forms.PictureBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.TypeObjet)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Tension)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(426, 216)
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Size = New System.Drawing.Size(176, 16)
        Me.Label1.Text = "Forme des objets"
        Me.TypeObjet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TypeObjet.Location = New System.Drawing.Point(8, 24)
        Me.TypeObjet.Size = New System.Drawing.Size(176, 21)
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Size = New System.Drawing.Size(108, 16)
        Me.Label2.Text = "Tension des courbes"
        Me.Tension.DecimalPlaces = 1
        Me.Tension.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Tension.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Tension.Location = New System.Drawing.Point(122, 56)
        Me.Tension.Size = New System.Drawing.Size(62, 20)
        Me.Button3.Location = New System.Drawing.Point(8, 88)
        Me.Button3.Size = New System.Drawing.Size(176, 64)
        Me.Button3.Text = "Paramétrer l'arrière plan et les bordures"
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(200, 8)
        Me.PApercu.Size = New System.Drawing.Size(216, 184)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(208, 200)
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.Text = "Appliquer"
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(320, 200)
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.Text = "Fermer"
        Me.ClientSize = New System.Drawing.Size(426, 232)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.Name = "DessinObjetsProprietes"
        Me.Text = "Propriétés du groupe d'objets"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.Tension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TypeObjet As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Tension As System.Windows.Forms.NumericUpDown
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
End Class
End Namespace
