' A dialog for building a temporary group named "TEMPORAIRE" on the map's zones, before the zones
' are regrouped. Zones are added one at a time from LZ, or all at once from an existing group
' chosen in LGr, and removed one at a time through LZSel. SetCarteControl must run before any
' button is used, because every handler reads mCC. Membership is written straight onto each zone's
' Groupes list, so it stays on the map after the form hides. The form only records the user's
' choice in IsApplique for the caller to read.
Imports System.Collections.Generic
Imports SELRAZO.Carte.Base

Namespace Formes.Duplication
Public Class ZonesARegrouper
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Reference à la carte
    Private mCC As CartesControl

    'Booleen qui defini si on a appliqué les parametres
    Public IsApplique As Boolean = False

    Private Sub ZonesARegrouper_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Desc.Text = "Si vous choisissez de ne pas donner un même identifiant à toutes les zones du groupe servant au regroupement, alors " & _
                    "seules les zones connexes seront regroupées sous le même identifiant. Par exemple, si vous essayé de regrouper des " & _
                    "régions de France continentale avec la corse, la corse gardera son identifiant alors que les autres seront regroupées si elles sont connexes."
    End Sub

#Region "Propriétés, Initialisation"

    ''' <summary>
    ''' Stores the map reference and then fills the lists, so this must be called before the form is
    ''' shown.
    ''' </summary>
    Friend Sub SetCarteControl(ByVal CC As CartesControl)
        mCC = CC
        Init()
    End Sub
    Friend Sub Init()

        'On met à jour les listes groupes comboboxes
        LZ.Items.Clear()
        Dim cts As MyCarte
        For Each cts In mCC.mCarte
            LZ.Items.Add(cts.Identifiant)
        Next
        ' Selects the first identifier so that Button5 has a default zone to add.
        If LZ.Items.Count > 0 Then LZ.Text = LZ.Items(0)

        'Mise à jour des listes boxes
        ReInitLGR()
    End Sub
    Private Sub ReInitLZSel()
        LZSel.Items.Clear()
        LZSel.Text = ""
        ' When no zone holds TEMPORAIRE, LZSel is left empty with blank text.
        If mCC.mCarte.GRExiste("TEMPORAIRE") Then
            Dim les As ArrayList
            les = mCC.mCarte.GetListeIDZonesDansGroupe("TEMPORAIRE")
            Dim i As Integer
            For i = 0 To les.Count - 1
                LZSel.Items.Add(les(i))
            Next
            LZSel.Text = LZSel.Items(0)
        End If
    End Sub
    Private Sub ReInitLGR()
        Dim s As Config.MyStringArray
        s = mCC.mCarte.GetListeGroupes()
        LGr.Items.Clear()
        Dim i As Integer
        For i = 0 To s.Count - 1
            LGr.Items.Add(s.Item(i))
        Next
        If s.Count > 0 Then LGr.Text = LGr.Items(0)
    End Sub
#End Region

#Region "Evenement - Ajouter une zone a regrouper"

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mCC.mCarte.IDExiste(LZ.Text) Then
            Dim c As MyCarte = mCC.mCarte(LZ.Text)
            ' The Contains check keeps a zone from getting TEMPORAIRE twice when it is added
            ' again.
            If Not c.Groupes.Contains("TEMPORAIRE") Then c.Groupes.Add("TEMPORAIRE")
            ReInitLZSel()
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Cancelling only clears the flag, so zones already tagged with TEMPORAIRE keep that
        ' group.
        IsApplique = False
        Me.Hide()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Both checks are needed because LZSel.Text can be blank or typed by hand.
        If mCC.mCarte.GRExiste("TEMPORAIRE") AndAlso mCC.mCarte.IDExiste(LZSel.Text) Then
            Dim c As MyCarte = mCC.mCarte(LZSel.Text)
            If c.Groupes.Contains("TEMPORAIRE") Then c.Groupes.Remove("TEMPORAIRE")
            ReInitLZSel()
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mCC.mCarte.GRExiste(LGr.Text) Then
            ' The returned collection is used only for its identifiers, and each zone is looked up
            ' again in mCC.mCarte so that the map's own zones receive the group.
            Dim z As MyCartes = mCC.mCarte.GetGroupeZoneClone(LGr.Text)
            Dim c As MyCarte
            For Each c In z
                If Not mCC.mCarte(c.Identifiant).Groupes.Contains("TEMPORAIRE") Then
                    mCC.mCarte(c.Identifiant).Groupes.Add("TEMPORAIRE")
                End If
            Next
            ReInitLZSel()
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        IsApplique = True
        Me.Hide()
    End Sub

#End Region

End Class
End Namespace
