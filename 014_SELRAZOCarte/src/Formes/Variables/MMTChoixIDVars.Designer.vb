Namespace Formes.Variables
Partial Class MMTChoixIDVars
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Friend WithEvents ListVar As Selrazo.Windows.Forms.ListView
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ValTest As System.Windows.Forms.Label
    Friend WithEvents IsOK As System.Windows.Forms.Label

#Region " Windows Form Designer generated Code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTChoixIDVars))
        Me.ListVar = New Selrazo.Windows.Forms.ListView()
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ValTest = New System.Windows.Forms.Label()
        Me.IsOK = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsOK)
        Me.PanelControls.Controls.Add(Me.ValTest)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.ListVar)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(402, 304)
        '
        'ListVar
        '
        Me.ListVar.BackColor = System.Drawing.Color.White
        Me.ListVar.Location = New System.Drawing.Point(8, 24)
        Me.ListVar.Name = "ListVar"
        Me.ListVar.Size = New System.Drawing.Size(216, 272)
        Me.ListVar.SmallImageList = Nothing
        Me.ListVar.TabIndex = 170
        Me.ListVar.View = System.Windows.Forms.View.Details
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(296, 272)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Identifiants"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(240, 176)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(152, 88)
        Me.Button1.TabIndex = 175
        Me.Button1.Text = "Définir comme identifiant (chaque valeur dans le groupe doit-être unique)"
        Me.Button1.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(232, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 24)
        Me.Label2.TabIndex = 176
        Me.Label2.Text = "Valeur test de la variable sélectionnée"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ValTest
        '
        Me.ValTest.BackColor = System.Drawing.Color.Transparent
        Me.ValTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValTest.Location = New System.Drawing.Point(232, 56)
        Me.ValTest.Name = "ValTest"
        Me.ValTest.Size = New System.Drawing.Size(168, 16)
        Me.ValTest.TabIndex = 177
        Me.ValTest.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsOK
        '
        Me.IsOK.BackColor = System.Drawing.Color.Transparent
        Me.IsOK.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsOK.Location = New System.Drawing.Point(232, 80)
        Me.IsOK.Name = "IsOK"
        Me.IsOK.Size = New System.Drawing.Size(160, 72)
        Me.IsOK.TabIndex = 178
        Me.IsOK.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MMTChoixIDVars
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(402, 304)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Identifiants"
        Me.IsHeader = False
        Me.Name = "MMTChoixIDVars"
        Me.Text = "Choix de l'identifiant"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
