' A dialog where the user picks a parent type and, for types other than Carte, a layer name from
' the entries of a background dictionary, and Vs tracks the variable set of the matching entry. On
' load it fills ParentORI with the TypeDeParent enum names and preselects the active background.
' Changing the parent type rebuilds the layer list, and changing the layer updates Vs. Button3
' opens a phrase assistant built on the current Vs, and Button1 closes with OK only when the
' dictionary resolves the chosen type and layer.
Imports Selrazo.Data
Imports Selrazo.Projet.Interfaces

Namespace Formes
Public Class Selection
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Starts as the constructor argument and is replaced whenever a matching entry is found, so
    ''' the phrase assistant sees the latest selection.
    ''' </summary>
    Private Vs As Selrazo.Parseur.MyVariables
    Private mDico As Dico.MyDicoFonds
    Private oO As Outils.MyOutils

    Public Sub New(ByVal oParent As Outils.MyOutils, ByVal Dico As Dico.MyDicoFonds, ByVal Vs As Selrazo.Parseur.MyVariables)
        InitializeComponent()
        Me.Vs = Vs
        mDico = Dico
        oO = oParent
    End Sub

    Private Sub Rechercher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Nom As String
        ParentORI.Items.Clear()
        ' ParentORI only ever holds enum names, so Enum.Parse on its text succeeds once an item is
        ' chosen.
        For Each Nom In System.Enum.GetNames(GetType(Carte.Fonctions.TypeDeParent))
            ParentORI.Items.Add(Nom)
        Next

        If mDico.ActiveFond IsNot Nothing Then
            ParentORI.Text = mDico.ActiveFond.TP.ToString
            ' This runs before GRORI.Text is set because BindNomGroupesORI clears the list and
            ' selects its first item, and the active layer name must win.
            BindNomGroupesORI()
            GRORI.Text = mDico.ActiveFond.NomCouche
        End If
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim frmAssistPHRASE As Selrazo.Data.AssistPHRASE
        frmAssistPHRASE = New Selrazo.Data.AssistPHRASE(Vs)
        If frmAssistPHRASE.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Syntaxe.Text = frmAssistPHRASE.GetSyntaxe
        End If
        frmAssistPHRASE.Close()
        frmAssistPHRASE.Dispose()
    End Sub
    Private Sub ParentORI_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ParentORI.SelectedIndexChanged
        BindNomGroupesORI()
    End Sub

    Public Sub BindNomGroupesORI()
        Dim oParentORI As Carte.Fonctions.TypeDeParent
        Dim oD As IDiscretisable
        Dim i As Integer
        ' Enum.Parse throws when ParentORI.Text is not an enum name, for example when it is empty.
        oParentORI = CInt([Enum].Parse(GetType(Carte.Fonctions.TypeDeParent), ParentORI.Text))
        GRORI.Items.Clear()

        Select Case oParentORI
            Case Carte.Fonctions.TypeDeParent.Carte
                ' Carte entries have no layer to choose, so the layer combo and its label are
                ' hidden.
                GRORI.Visible = False
                LORI.Visible = False
            Case Else
                GRORI.Visible = True
                LORI.Visible = True
        End Select
        Select Case oParentORI
            Case Carte.Fonctions.TypeDeParent.Carte
                ' Vs ends as the variables of the last Carte entry, and keeps its previous value
                ' if none match.
                For i = 0 To mDico.Count - 1
                    oD = DirectCast(oO(mDico(i)), IDiscretisable)
                    If oD.TP = oParentORI Then
                        Vs = oD.Variables
                    End If
                Next
            Case Else
                ' Duplicate layer names among matching entries are all listed.
                For i = 0 To mDico.Count - 1
                    oD = DirectCast(oO(mDico(i)), IDiscretisable)
                    If oD.TP = oParentORI Then
                        GRORI.Items.Add(oD.NomCouche)
                    End If
                Next
        End Select
        If GRORI.Items.Count > 0 Then GRORI.Text = GRORI.Items(0)
    End Sub
    Private Sub GRORI_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GRORI.SelectedIndexChanged
        Dim oParentORI As Carte.Fonctions.TypeDeParent
        Dim oD As IDiscretisable
        Dim i As Integer
        oParentORI = CInt([Enum].Parse(GetType(Carte.Fonctions.TypeDeParent), ParentORI.Text))

        Select Case oParentORI
            Case Carte.Fonctions.TypeDeParent.Carte
                For i = 0 To mDico.Count - 1
                    oD = DirectCast(oO(mDico(i)), IDiscretisable)
                    If oD.TP = oParentORI Then
                        Vs = oD.Variables
                    End If
                Next
            Case Else
                For i = 0 To mDico.Count - 1
                    oD = DirectCast(oO(mDico(i)), IDiscretisable)
                    ' Both type and layer name must match, and the last match wins.
                    If oD.TP = oParentORI AndAlso oD.NomCouche = GRORI.Text Then
                        Vs = oD.Variables
                    End If
                Next
        End Select
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' If no background matches, the dialog stays open with no message.
        If mDico.GetIOFond(ParentORI.Text, GRORI.Text) IsNot Nothing Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
