' Shows a map's data control in a window of its own: on load it takes the data control out of the
' map panel, hides that panel and docks the control here, and on closing it puts the control back
' and shows the panel again, so Load and Closing must run as a pair. The two group lists here
' mirror the panel's lists: each choice is written to the panel's combo box and read back.
' BindNomGroupes fills the panel's name list from the map collection that matches the chosen group
' type.
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Parseur

Namespace Formes.Variables
Public Class DonneesPanel
    Private mCC As CartesControl
    Public Sub New(ByVal CC As CartesControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.mCC = CC
        ' The window title is the data control's Fichier value, read once at construction.
        Me.Text = CC.mDC.Fichier
    End Sub

    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Déplacer mDC dans le formulaire
        Me.mCC.mPanelDC.Panel1.Controls.Remove(Me.mCC.mDC)
        Me.mCC.Focus()

        ' The panel is hidden while its data control lives here; Closing makes it visible again.
        Me.mCC.mPanelDC.SetVisibility(False)
        Me.mCC.mDC.Dock = DockStyle.Fill

        Me.SuspendLayout()
        ' Panel1 is removed and added back after the data control so that it comes later in the
        ' control collection than the docked control, which decides how the two share the form's
        ' space.
        Me.Controls.Remove(Me.Panel1)
        Me.Controls.Add(Me.mCC.mDC)
        Me.Controls.Add(Me.Panel1)
        Me.ResumeLayout(False)

        Me.ListeGroupe.Items.Clear()

        ' The group list holds every TypeDeParent name, which is the text BindNomGroupes parses
        ' back.
        For Each sO As String In [Enum].GetNames(GetType(TypeDeParent))
            Me.ListeGroupe.Items.Add(sO)
        Next

        Me.ListeGroupe.Text = Me.mCC.mPanelDC.ListeGroupe.Text
        BindNomGroupes()
        Me.NomGroupe.Text = Me.mCC.mPanelDC.NomGroupe.Text
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Replacer mDC sur le formulaire d'origine
        Me.Controls.Remove(Me.mCC.mDC)
        Me.mCC.mPanelDC.Panel1.Controls.Add(Me.mCC.mDC)
        Me.mCC.mPanelDC.SetVisibility(True)
    End Sub

    Private Sub ListeGroupe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGroupe.SelectedIndexChanged
        ' The choice goes to the panel's list first and is read back, so both lists show the value
        ' the panel kept.
        Me.mCC.mPanelDC.ListeGroupe.Text = Me.ListeGroupe.Text
        Me.ListeGroupe.Text = Me.mCC.mPanelDC.ListeGroupe.Text
    End Sub

    Private Sub NomGroupe_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomGroupe.SelectedIndexChanged
        Me.mCC.mPanelDC.NomGroupe.Text = Me.NomGroupe.Text
        Me.NomGroupe.Text = Me.mCC.mPanelDC.NomGroupe.Text
    End Sub

    ''' <summary>
    ''' Fills the panel's NomGroupe, not the local one, with the keys of the map collection for the
    ''' chosen type; Carte adds nothing, and with no map loaded the list is left untouched.
    ''' </summary>
    Public Sub BindNomGroupes()
        If Me.mCC.mCarte Is Nothing Then Return

        Dim TypeParent As TypeDeParent
        ' The parse ignores case but throws if the panel's text is not a TypeDeParent name.
        TypeParent = [Enum].Parse(GetType(TypeDeParent), Me.mCC.mPanelDC.ListeGroupe.Text, True)

        Me.mCC.mPanelDC.NomGroupe.Items.Clear()


        Select Case TypeParent
            Case TypeDeParent.Carte
            Case TypeDeParent.Point
                For Each DE As DictionaryEntry In Me.mCC.mCarte.Points
                    Me.mCC.mPanelDC.NomGroupe.Items.Add(DE.Key)
                Next
            Case TypeDeParent.Flux
                For Each DE As DictionaryEntry In Me.mCC.mCarte.Flux
                    Me.mCC.mPanelDC.NomGroupe.Items.Add(DE.Key)
                Next
            Case TypeDeParent.Polygone
                For Each DE As DictionaryEntry In Me.mCC.mCarte.Polygones
                    Me.mCC.mPanelDC.NomGroupe.Items.Add(DE.Key)
                Next
            Case TypeDeParent.Cercle
                For Each DE As DictionaryEntry In Me.mCC.mCarte.Cercles
                    Me.mCC.mPanelDC.NomGroupe.Items.Add(DE.Key)
                Next
            Case TypeDeParent.Reseau
                For Each DE As DictionaryEntry In Me.mCC.mCarte.Reseaux
                    Me.mCC.mPanelDC.NomGroupe.Items.Add(DE.Key)
                Next
        End Select
        ' The first key is preselected, e.g. Points keys A and B leave A shown; an empty
        ' collection leaves the text as it was.
        If Me.mCC.mPanelDC.NomGroupe.Items.Count > 0 Then
            Me.mCC.mPanelDC.NomGroupe.Text = Me.mCC.mPanelDC.NomGroupe.Items(0)
        End If
        Me.Focus()
    End Sub

End Class
End Namespace
