Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseForeign
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Requis par le Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par Windows Form Designer
    'Elle peut être modifiée à l'aide du Windows Form Designer.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Liste As System.Windows.Forms.ComboBox
    Friend WithEvents MyListeRef As Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents ListeCle As Selrazo.Windows.Forms.TextBox
    Public WithEvents ListeCleRef As Selrazo.Windows.Forms.TextBox
    Public WithEvents NomCle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    'La procédure substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'REMARQUE : la procédure suivante est requise par le Windows Form Designer
    'Elle peut être modifiée à l'aide du Windows Form Designer.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DatabaseForeign))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.MyListe = New Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListeCle = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Liste = New System.Windows.Forms.ComboBox
        Me.MyListeRef = New Selrazo.Data.Formes.Database.DatabaseListeVariableCheckCtrl
        Me.ListeCleRef = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.NomCle = New Selrazo.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.NomCle)
        Me.PanelControls.Controls.Add(Me.ListeCleRef)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.MyListeRef)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Liste)
        Me.PanelControls.Controls.Add(Me.ListeCle)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Name = "PanelControls"
        Me.PanelControls.Size = New System.Drawing.Size(906, 382)
        '
        'Fermer
        '
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.Location = New System.Drawing.Point(808, 328)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.DockPadding.All = 1
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = False
        Me.MyListe.Location = New System.Drawing.Point(8, 40)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Size = New System.Drawing.Size(472, 240)
        Me.MyListe.TabIndex = 173
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.Location = New System.Drawing.Point(696, 328)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Appliquer"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 280)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(464, 16)
        Me.Label1.TabIndex = 175
        Me.Label1.Text = "Liste des variables ordonnées de la clé étrangère"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeCle
        '
        Me.ListeCle.BackColor = System.Drawing.Color.White
        Me.ListeCle.Enabled = False
        Me.ListeCle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListeCle.Lines = New String(-1) {}
        Me.ListeCle.Location = New System.Drawing.Point(8, 296)
        Me.ListeCle.Name = "ListeCle"
        Me.ListeCle.Size = New System.Drawing.Size(472, 24)
        Me.ListeCle.TabIndex = 176
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(488, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(152, 16)
        Me.Label2.TabIndex = 194
        Me.Label2.Text = "Liste des tables"
        '
        'Liste
        '
        Me.Liste.ItemHeight = 14
        Me.Liste.Location = New System.Drawing.Point(488, 16)
        Me.Liste.Name = "Liste"
        Me.Liste.Size = New System.Drawing.Size(176, 22)
        Me.Liste.TabIndex = 193
        '
        'MyListeRef
        '
        Me.MyListeRef.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListeRef.DockPadding.All = 1
        Me.MyListeRef.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListeRef.ForeColor = System.Drawing.Color.Black
        Me.MyListeRef.IsSingleChecked = False
        Me.MyListeRef.Location = New System.Drawing.Point(488, 40)
        Me.MyListeRef.Name = "MyListeRef"
        Me.MyListeRef.Size = New System.Drawing.Size(408, 240)
        Me.MyListeRef.TabIndex = 195
        '
        'ListeCleRef
        '
        Me.ListeCleRef.BackColor = System.Drawing.Color.White
        Me.ListeCleRef.Enabled = False
        Me.ListeCleRef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ListeCleRef.Lines = New String(-1) {}
        Me.ListeCleRef.Location = New System.Drawing.Point(488, 296)
        Me.ListeCleRef.Name = "ListeCleRef"
        Me.ListeCleRef.Size = New System.Drawing.Size(408, 24)
        Me.ListeCleRef.TabIndex = 197
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(488, 280)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(400, 16)
        Me.Label4.TabIndex = 196
        Me.Label4.Text = "Liste des variables ordonnées de la clé primaire"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomCle
        '
        Me.NomCle.BackColor = System.Drawing.Color.White
        Me.NomCle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomCle.Lines = New String(-1) {}
        Me.NomCle.Location = New System.Drawing.Point(8, 344)
        Me.NomCle.Name = "NomCle"
        Me.NomCle.Size = New System.Drawing.Size(264, 24)
        Me.NomCle.TabIndex = 198
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 328)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(216, 16)
        Me.Label5.TabIndex = 199
        Me.Label5.Text = "Nom de la clé étrangère"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DatabaseForeign
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(906, 432)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "VariableAnalyse"
        Me.IsHeader = True
        Me.Name = "DatabaseForeign"
        Me.Text = "Deéfinition de clé étrangère"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
