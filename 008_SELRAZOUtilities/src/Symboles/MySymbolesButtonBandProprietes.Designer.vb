Namespace Symboles
Partial Class MySymbolesButtonBandProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MySymbolesButtonBandProprietes))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label
        Me.ListeBarres = New System.Windows.Forms.ComboBox
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.BBPerso = New Selrazo.Utilities.Symboles.MySymboleButtonListeControl
        Me.mLBB = New Selrazo.Utilities.Symboles.MySymboleButtonListeControl
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.ListeBarres)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.BBPerso)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.mLBB)
        Me.PanelControls.Size = New System.Drawing.Size(594, 386)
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
        Me.Button2.Location = New System.Drawing.Point(487, 400)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 55
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(0, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 16)
        Me.Label1.TabIndex = 58
        Me.Label1.Text = "Liste des boutons disponibles"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ListeBarres
        '
        Me.ListeBarres.Location = New System.Drawing.Point(307, 24)
        Me.ListeBarres.Name = "ListeBarres"
        Me.ListeBarres.Size = New System.Drawing.Size(216, 22)
        Me.ListeBarres.TabIndex = 59
        Me.ListeBarres.Text = "ComboBox1"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Add"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(8, 302)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(119, 26)
        Me.Button3.TabIndex = 60
        Me.Button3.Text = "Créer une barre ..."
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Supprimer"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(8, 368)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(119, 24)
        Me.Button4.TabIndex = 61
        Me.Button4.Text = "Supprimer"
        Me.Button4.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Disquette"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(133, 368)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(117, 25)
        Me.Button5.TabIndex = 62
        Me.Button5.Text = "Sauvegarder"
        Me.Button5.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(307, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 16)
        Me.Label2.TabIndex = 63
        Me.Label2.Text = "Barre d'outils sélectionnée"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.ImageString = "Add"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(133, 302)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(117, 26)
        Me.Button1.TabIndex = 64
        Me.Button1.Text = "Créer un bouton ..."
        Me.Button1.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.ImageString = "Rafraichir"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(133, 334)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(117, 26)
        Me.Button6.TabIndex = 65
        Me.Button6.Text = "Modifier un bouton ..."
        Me.Button6.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.ImageString = "Rafraichir"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(8, 334)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(119, 26)
        Me.Button7.TabIndex = 66
        Me.Button7.Text = "Modifier une barre ..."
        Me.Button7.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(256, 113)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(45, 24)
        Me.Button8.TabIndex = 67
        Me.Button8.Text = ">>"
        Me.Button8.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(257, 153)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(45, 24)
        Me.Button9.TabIndex = 68
        Me.Button9.Text = "<<"
        Me.Button9.Texte = Nothing
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.ImageString = "LoupePlus"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(8, 398)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(119, 26)
        Me.Button10.TabIndex = 69
        Me.Button10.Text = "Propriétés du potar de zoom"
        Me.Button10.Texte = Nothing
        '
        'BBPerso
        '
        Me.BBPerso.Location = New System.Drawing.Point(307, 50)
        Me.BBPerso.Name = "BBPerso"
        Me.BBPerso.Size = New System.Drawing.Size(284, 342)
        Me.BBPerso.TabIndex = 57
        '
        'mLBB
        '
        Me.mLBB.Location = New System.Drawing.Point(0, 24)
        Me.mLBB.Name = "mLBB"
        Me.mLBB.Size = New System.Drawing.Size(250, 272)
        Me.mLBB.TabIndex = 56
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "Lunettes"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(307, 400)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(104, 24)
        Me.Button11.TabIndex = 70
        Me.Button11.Text = "Afficher"
        Me.Button11.Texte = Nothing
        '
        'MySymbolesButtonBandProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(594, 436)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MySymbolesButtonBandProprietes"
        Me.Text = "Proprietes des barres d'outils"
        Me.PanelControls.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents mLBB As MySymboleButtonListeControl
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents BBPerso As Selrazo.Utilities.Symboles.MySymboleButtonListeControl
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListeBarres As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
End Class
End Namespace
