' A tool window for creating, renaming, deleting, editing and redrawing the isochrones held in a
' MyIsochrones collection. Isochrones are chosen by ID in the ListeGR combo box, and new names are
' typed in the AddGR text box. Both constructors keep the collection and take the map control from
' mIsochrones.oC.mP. On Load, Init fills the list and only then clears Lock, so selection events
' start to act. mIsochrone holds the current isochrone across the handlers, and each change that
' affects drawing rebuilds the map's final bitmap and invalidates its panel.
Imports SELRAZO.Carte.Couches.Isochrones

Namespace Formes.Dessin.Isochrones
Public Class DessinIsochrones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Private mIsochrones As MyIsochrones
    Private mIsochrone As MyIsochrone
    Private mCC As CartesControl

    ''' <summary>
    ''' Starts True so that filling and setting ListeGR during Init does not run the selection
    ''' handler; Load sets it False only after Init returns.
    ''' </summary>
    Private Lock As Boolean = True
    Sub New(ByVal Isochrones As MyIsochrones)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mIsochrones = Isochrones
        mCC = mIsochrones.oC.mP

    End Sub
    ''' <summary>
    ''' Preselects an isochrone, so ReInitLGR shows its ID rather than the first entry.
    ''' </summary>
    Sub New(ByVal Isochrones As MyIsochrones, ByVal Isochrone As MyIsochrone)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mIsochrones = Isochrones
        mIsochrone = Isochrone
        mCC = mIsochrones.oC.mP

    End Sub

    Private Sub DessinRapportGraphExternes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Init()
        Lock = False

    End Sub
    Friend Sub Init()
        ReInitLGR()
    End Sub
    ''' <summary>
    ''' Refills ListeGR from the collection and picks the selection in order: the kept mIsochrone,
    ''' then the name typed in AddGR if it exists, then the first item. With an empty collection and
    ''' no current isochrone, nothing is selected and mIsochrone stays Nothing. For example, after
    ''' adding "A" with no current isochrone, the AddGR branch selects "A".
    ''' </summary>
    Friend Sub ReInitLGR()

        ListeGR.Items.Clear()
        Dim iso As MyIsochrone
        For Each iso In mIsochrones
            ListeGR.Items.Add(iso.ID)
        Next
        If Not mIsochrone Is Nothing Then
            ListeGR.Text = mIsochrone.ID
        ElseIf mIsochrones.IsochroneExiste(AddGR.Text) Then
            ListeGR.Text = AddGR.Text
            mIsochrone = mIsochrones.Item(AddGR.Text)
        ElseIf ListeGR.Items.Count > 0 Then
            ListeGR.Text = CStr(ListeGR.Items.Item(0))
            mIsochrone = mIsochrones.Item(ListeGR.Text)
        End If
        ReInitIso()

    End Sub
    Friend Sub ReInitIso()

        If mIsochrone Is Nothing Then Exit Sub

    End Sub
    ''' <summary>
    ''' The new isochrone is added before SetProprietes runs; any result other than True removes it
    ''' again by ID, so the list is rebuilt only for accepted additions.
    ''' </summary>
    Private Sub Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If AddGR.Text <> "" Then
            If Not mIsochrones.IsochroneExiste(AddGR.Text) Then
                Dim IC As New MyIsochrone
                IC.ID = AddGR.Text
                IC.Oc = mIsochrones.oC
                mIsochrones.Add(IC)
                If IC.SetProprietes = True Then
                    ReInitLGR()
                Else
                    mIsochrones.Remove(IC.ID)
                End If
            Else
                MsgBox("L'isochrone " & AddGR.Text & " existe déjà !", MsgBoxStyle.Information, "Avertissement")
            End If
        Else
            MsgBox("Vous devez saisir un nom pour l'isochrone !", MsgBoxStyle.Information, "Avertissement")
        End If

    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click

        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            If AddGR.Text <> "" Then
                If Not mIsochrones.IsochroneExiste(AddGR.Text) Then
                    Select Case MsgBox("Etes-vous sûr de vouloir renommer l'isochrone " & ListeGR.Text & " en " & AddGR.Text & " ?", MsgBoxStyle.OkCancel, "Renommer l'isochrone " & ListeGR.Text)
                        Case MsgBoxResult.Ok
                            ' The existing object gets the new ID in place; ReInitLGR then reloads
                            ' the list from the collection's current IDs.
                            Dim IC As MyIsochrone = mIsochrones.Item(ListeGR.Text)
                            IC.ID = AddGR.Text
                            ReInitLGR()
                        Case MsgBoxResult.Cancel
                    End Select
                Else
                    MsgBox("L'isochrone " & AddGR.Text & " existe déjà !", MsgBoxStyle.Information, "Avertissement")
                End If
            Else
                MsgBox("Vous devez saisir un nom pour l'isochrone !", MsgBoxStyle.Information, "Avertissement")
            End If
        Else
            MsgBox("L'isochrone sélectionné n'existe pas ou plus !", MsgBoxStyle.Information, "Avertissement")
        End If

    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            Select Case MsgBox("Etes-vous sûr de vouloir supprimer l'isochrone " & ListeGR.Text & " ?", MsgBoxStyle.OkCancel, "Suppression de l'isochrone " & ListeGR.Text)
                Case MsgBoxResult.Ok
                    ' Clearing the current isochrone before removing it stops ReInitLGR from
                    ' reselecting the deleted entry, so it falls back to AddGR or the first item.
                    If Not mIsochrone Is Nothing AndAlso mIsochrone.ID = ListeGR.Text Then mIsochrone = Nothing
                    mIsochrones.Remove(ListeGR.Text)
                    ' Rebuilds the map bitmap and repaints the panel so the deleted isochrone
                    ' disappears from the display.
                    mIsochrones.oC.RedrawBMPFinal()
                    mCC.P.Invalidate()
                    ReInitLGR()
                Case MsgBoxResult.Cancel
            End Select
        Else
            MsgBox("L'isochrone sélectionné n'existe pas ou plus !", MsgBoxStyle.Information, "Avertissement")
        End If

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            Dim Isochrone As MyIsochrone = mIsochrones.Item(ListeGR.Text)
            ' The isochrone is redrawn and the map refreshed only when the property edit returns
            ' True.
            If Isochrone.SetProprietes = True Then
                Isochrone.Redraw()
                mCC.mCarte.RedrawBMPFinal()
                mCC.P.Invalidate()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Redraws the selected isochrone and refreshes the map without editing its properties.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            Dim Iso As MyIsochrone = mIsochrones.Item(ListeGR.Text)
            Iso.Redraw()
            mCC.mCarte.RedrawBMPFinal()
            mCC.P.Invalidate()
        End If

    End Sub
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged

        ' Ignores selection changes until Load has finished Init.
        If Lock Then Exit Sub

        ' Text that matches no ID leaves mIsochrone unchanged.
        If mIsochrones.IsochroneExiste(ListeGR.Text) Then
            mIsochrone = mIsochrones.Item(ListeGR.Text)
            ReInitIso()
        End If

    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click

        Me.Close()

    End Sub

End Class
End Namespace
