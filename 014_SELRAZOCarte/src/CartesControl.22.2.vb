' Lets the user restyle, copy and paste styles between, and relabel the selected objects of the
' active map layer, and opens a statistics window for the selection. Every entry point reads the
' layer kind by parsing the text of mPanelDC.ListeGroupe as a TypeDeParent name, looks the layer
' up in mCarte by the name in mPanelDC.NomGroupe, and acts on the IDs held in mSelectedIDs, with
' the first selected ID serving as the template. Copying keeps a clone in the mCopy field for that
' kind and raises ClipBoardChanged, and pasting reads that field and then clears all six, so each
' paste needs a fresh copy. After any change, the layer is redrawn, then mCarte.RedrawBMPFinal is
' called, then P.Invalidate, so the composite bitmap is rebuilt before the panel repaints.
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Dessin.Cercles
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Dessin.Reseaux
Imports SELRAZO.Carte.Formes.Dessin.Flux
Imports SELRAZO.Config
Imports SELRAZO.Config.Index

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    'Copy/Paste

    Friend Sub ChangerProprietesSelection()
        ' Enum.Parse throws if the ListeGroupe text is not exactly a TypeDeParent member name. A
        ' kind that has no Case below falls through and nothing happens.
        Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
            Case Fonctions.TypeDeParent.Carte

                ' With an empty selection no dialog is shown. Otherwise the dialog opens on the
                ' first selected map item's mBack, so it starts from that item's current settings,
                ' and on OK that one result goes to every selected item.
                If mSelectedIDs.Count > 0 Then
                    Dim DZonesProprietes As Formes.Dessin.Cartes.DessinZonesProprietes
                    Dim R As MyCarte
                    Dim j As Integer

                    DZonesProprietes = New Formes.Dessin.Cartes.DessinZonesProprietes(mCarte, mCarte(mSelectedIDs(0)).mBack)
                    If DZonesProprietes.ShowDialog = DialogResult.OK Then
                        For j = 0 To mSelectedIDs.Count - 1
                            R = mCarte(mSelectedIDs(j))
                            ' An ID that resolves to Nothing is skipped, so one stale ID does not
                            ' stop the others from being updated.
                            If R IsNot Nothing Then
                                R.mBack.GetProprietesFromBackground(DZonesProprietes.mBack)
                            End If
                        Next
                        ' Contours and interior are redrawn before the final bitmap is composed.
                        ' Labels are redrawn only when the dialog reports HasEtiquetteChanged,
                        ' which avoids that work when only the fill or outline was edited.
                        mCarte.RedrawContours()
                        mCarte.RedrawInterieur()
                        If DZonesProprietes.HasEtiquetteChanged Then
                            mCarte.RedrawEtiquettes()
                        End If
                        mCarte.RedrawBMPFinal()
                        ' OpenPTS and OpenPTSItems run as a pair, and only while IsOpenPTS is
                        ' false, so repeated edits do not call them again once it reports true.
                        If Not mCarte.IsOpenPTS Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                        End If
                        ' The invalidate comes last, so the repaint uses the bitmap that
                        ' RedrawBMPFinal just rebuilt.
                        P.Invalidate()
                    End If
                End If

            Case Fonctions.TypeDeParent.Point

                If mSelectedIDs.Count > 0 Then
                    Dim mVilles, NVilles As Points.MyVilles
                    Dim DVillesProprietes As Formes.Dessin.Points.DessinVillesProprietes
                    Dim j As Integer
                    Dim V As Points.MyVille

                    ' If no point group carries the name shown in NomGroupe, the lookup yields
                    ' Nothing and the whole branch does nothing.
                    mVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                    If mVilles IsNot Nothing Then
                        ' The dialog edits a new MyVilles, not the live group. It is seeded from
                        ' the first selected point and shares the live group's TableSELRAZO, so
                        ' Cancel leaves the real points untouched.
                        NVilles = New Couches.Points.MyVilles
                        NVilles.GetProprietesFromVille(mVilles.Item(mSelectedIDs(0)))
                        NVilles.TableSELRAZO = mVilles.TableSELRAZO
                        DVillesProprietes = New Formes.Dessin.Points.DessinVillesProprietes(mCarte, NVilles)
                        If DVillesProprietes.ShowDialog = DialogResult.OK Then
                            For j = 0 To mSelectedIDs.Count - 1
                                V = mVilles.Item(mSelectedIDs(j))
                                If V IsNot Nothing Then
                                    ' Only the Puce of the dialog's scratch group is applied to
                                    ' each selected point. Other settings in the scratch group are
                                    ' not copied back.
                                    V.GetProprietesFrom(DVillesProprietes.mVilles.Puce)
                                End If
                            Next
                            ' The whole group is redrawn, not only the changed points, and then
                            ' the final bitmap is recomposed from it.
                            mVilles.Redraw()
                            mCarte.RedrawBMPFinal()
                            P.Invalidate()
                        End If
                    End If
                End If

            Case Fonctions.TypeDeParent.Polygone

                If mSelectedIDs.Count > 0 Then

                    Dim Polys, m As MyPolygones
                    Dim DPolygonesProprietes As Formes.Dessin.Polygones.DessinPolygonesProprietes
                    Dim j As Integer
                    Dim Poly As MyPolygone

                    ' Polygons follow the same scratch-copy pattern as points. A new MyPolygones
                    ' is seeded from the first selected polygon, and on OK its mBack is applied to
                    ' each selected polygon.
                    Polys = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                    If Polys IsNot Nothing Then
                        m = New Couches.Polygones.MyPolygones
                        m.GetProprietesFromPolygone(Polys.Item(mSelectedIDs(0)))
                        m.TableSELRAZO = Polys.TableSELRAZO
                        DPolygonesProprietes = New Formes.Dessin.Polygones.DessinPolygonesProprietes(mCarte, m)
                        If DPolygonesProprietes.ShowDialog = DialogResult.OK Then
                            For j = 0 To mSelectedIDs.Count - 1
                                Poly = Polys.Item(mSelectedIDs(j))
                                If Poly IsNot Nothing Then
                                    Poly.GetProprietesFrom(DPolygonesProprietes.mPolys.mBack)
                                End If
                            Next
                            Polys.Redraw()
                            mCarte.RedrawBMPFinal()
                            ' OpenPtsGroupeSelected is called after the final bitmap is rebuilt
                            ' and before the repaint, the same order used in the circle, network
                            ' and flow branches.
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If

            Case Fonctions.TypeDeParent.Cercle

                If mSelectedIDs.Count > 0 Then

                    Dim Cercles, m As MyCercles
                    Dim DCerclesProprietes As DessinCerclesProprietes
                    Dim j As Integer
                    Dim Cercle As MyCercle

                    ' Circles repeat the polygon pattern. The scratch MyCercles takes the first
                    ' selected circle's properties and the live table, and its mBack is pushed to
                    ' each selected circle on OK.
                    Cercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                    If Cercles IsNot Nothing Then
                        m = New MyCercles
                        m.GetProprietesFromCercle(Cercles.Item(mSelectedIDs(0)))
                        m.TableSELRAZO = Cercles.TableSELRAZO
                        DCerclesProprietes = New DessinCerclesProprietes(mCarte, m)
                        If DCerclesProprietes.ShowDialog = DialogResult.OK Then
                            For j = 0 To mSelectedIDs.Count - 1
                                Cercle = Cercles.Item(mSelectedIDs(j))
                                If Cercle IsNot Nothing Then
                                    Cercle.GetProprietesFrom(DCerclesProprietes.mCercles.mBack)
                                End If
                            Next
                            Cercles.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If

            Case Fonctions.TypeDeParent.Reseau

                If mSelectedIDs.Count > 0 Then

                    Dim mReseaux, m As MyReseaux
                    Dim DReseauxProprietes As DessinReseauxProprietes
                    Dim i As Integer
                    Dim Res As MyReseau

                    ' For networks, the property pushed to each selected item is the Trait line
                    ' style of the scratch MyReseaux, not a background.
                    mReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                    If mReseaux IsNot Nothing Then
                        m = New MyReseaux
                        m.GetProprietesFromReseau(mReseaux.Item(mSelectedIDs(0)))
                        m.TableSELRAZO = mReseaux.TableSELRAZO
                        DReseauxProprietes = New DessinReseauxProprietes(mCarte, m)
                        If DReseauxProprietes.ShowDialog = DialogResult.OK Then
                            For i = 0 To mSelectedIDs.Count - 1
                                Res = mReseaux.Item(mSelectedIDs(i))
                                If Res IsNot Nothing Then
                                    Res.GetProprietesFrom(DReseauxProprietes.mReseaux.Trait)
                                End If
                            Next
                            mReseaux.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If

            Case Fonctions.TypeDeParent.Flux

                If mSelectedIDs.Count > 0 Then

                    Dim mFluxes As MyFlux
                    Dim DFluxProprietes As DessinFluxProprietes
                    Dim i As Integer
                    Dim Flu As MyFlu

                    mFluxes = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                    If mFluxes IsNot Nothing Then
                        ' The flow dialog is built on the live flow group mFluxes itself rather
                        ' than on a scratch copy seeded from the first selected flow. On OK, the
                        ' dialog's mFlux.mBack is applied to every selected flow.
                        DFluxProprietes = New DessinFluxProprietes(mCarte, mFluxes)
                        If DFluxProprietes.ShowDialog = DialogResult.OK Then
                            For i = 0 To mSelectedIDs.Count - 1
                                Flu = mFluxes.Item(mSelectedIDs(i))
                                If Flu IsNot Nothing Then
                                    Flu.GetProprietesFrom(DFluxProprietes.mFlux.mBack)
                                End If
                            Next
                            mFluxes.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Edits the labels of all selected objects through one dialog. The dialog is filled from the
    ''' labels of the first selected item, and each label the user modifies is then matched by ID on
    ''' every selected item.
    ''' </summary>
    Friend Sub ChangerEtiquettesSelection()
        Dim Etiquetteur As Base.Divers.IEtiquettable
        Dim DEtiquettesModify As Formes.Dessin.Etiquettes.DessinEtiquettesModify
        Dim i, j As Integer
        Dim NEtiquette As MyEtiquette

        If mSelectedIDs.Count > 0 Then
            ' GetIEtiquettable supplies the labelled layer for the current selection. When it
            ' returns Nothing, the method does nothing.
            Etiquetteur = GetIEtiquettable()
            If Etiquetteur IsNot Nothing Then
                Dim v As Parseur.MyVariables
                If Etiquetteur.TableSELRAZO IsNot Nothing Then v = Etiquetteur.TableSELRAZO.VariablesAttributs()

                ' The labeller must also implement IDiscretisable, or this CType throws. Its
                ' indexer, given the first selected ID, supplies the label collection that the
                ' dialog displays.
                Dim Etiquettes As Couches.MyEtiquettes = CType(Etiquetteur, IDiscretisable)(mSelectedIDs(0)).Etiquettes
                If Etiquettes IsNot Nothing Then
                    DEtiquettesModify = New Formes.Dessin.Etiquettes.DessinEtiquettesModify(Etiquettes)
                    If DEtiquettesModify.ShowDialog = DialogResult.OK Then
                        ' Each label in ArrayModified is applied to the label with the same ID on
                        ' every selected item. For example, 2 modified labels and 3 selected items
                        ' give 6 text-property copies, each called with False as the second
                        ' argument.
                        For i = 0 To DEtiquettesModify.ArrayModified.Count - 1
                            NEtiquette = DEtiquettesModify.ArrayModified.Item(i)
                            For j = 0 To mSelectedIDs.Count - 1
                                Etiquetteur.ItemEtiquette(NEtiquette.ID, mSelectedIDs.Item(j)).T.GetProprietesFrom(NEtiquette.mT, False)
                                ' A label's relative position is copied only when the dialog's
                                ' IsPosition box is checked. Otherwise each item keeps its own
                                ' label placement.
                                If DEtiquettesModify.IsPosition.Checked Then
                                    Etiquetteur.ItemEtiquette(NEtiquette.ID, mSelectedIDs.Item(j)).PositionRelative = NEtiquette.PositionRelative
                                End If
                            Next
                        Next
                        ' Labels are redrawn and the composite rebuilt once, after all copies,
                        ' rather than once per item.
                        Etiquetteur.RedrawEtiquettes()
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                        ' Polygon and network layers then reopen through OpenPtsGroupeSelected,
                        ' and the map layer calls OpenPTS and OpenPTSItems only if IsOpenPTS is
                        ' false. Other layer kinds need no further step.
                        If TypeOf Etiquetteur Is MyPolygones Or TypeOf Etiquetteur Is MyReseaux Then
                            OpenPtsGroupeSelected()
                        ElseIf TypeOf (Etiquetteur) Is MyCartes Then
                            If Not mCarte.IsOpenPTS Then
                                mCarte.OpenPTS()
                                mCarte.OpenPTSItems()
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copy takes only the first selected item, clones it into the mCopy field for its kind, and
    ''' raises ClipBoardChanged once with its style object and once more for each of its labels
    ''' owned by the layer. For example, a polygon with two labels owned by Polys raises three
    ''' events.
    ''' </summary>
    Friend Sub CopierProprietesSelection()
        Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
            Case Fonctions.TypeDeParent.Carte
                If mSelectedIDs.Count > 0 Then
                    Dim m As MyCarte
                    m = mCarte(mSelectedIDs(0))
                    mCopyCarte = CType(m.Clone, MyCarte)
                    RaiseEvent ClipBoardChanged(m.mBack)
                    ' Map labels are enumerated as DictionaryEntry values, and a label is
                    ' announced only if its ParentObjet is mCarte itself.
                    For Each d As DictionaryEntry In m.mEtiquettes
                        Dim n As MyEtiquette = CType(d.Value, MyEtiquette)
                        If n.ParentObjet Is mCarte Then RaiseEvent ClipBoardChanged(n)
                    Next
                End If
            Case Fonctions.TypeDeParent.Point
                If mSelectedIDs.Count > 0 Then
                    Dim mVilles As Points.MyVilles
                    Dim m As Points.MyVille
                    mVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                    If mVilles IsNot Nothing Then
                        m = mVilles.Item(mSelectedIDs(0))
                        ' The point's style object is Puce rather than mBack, so that is what
                        ' listeners receive first.
                        mCopyVille = CType(m.Clone, Points.MyVille)
                        RaiseEvent ClipBoardChanged(m.Puce)
                        For Each n As MyEtiquette In m.mEtiquettes
                            ' A label whose ParentObjet is a different object from this group is
                            ' cloned with the point but not announced to listeners.
                            If n.ParentObjet Is mVilles Then RaiseEvent ClipBoardChanged(n)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Polygone
                If mSelectedIDs.Count > 0 Then
                    Dim Polys As MyPolygones
                    Dim m As MyPolygone
                    Polys = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                    If Polys IsNot Nothing Then
                        m = Polys.Item(mSelectedIDs(0))
                        mCopyPoly = CType(m.Clone, MyPolygone)
                        RaiseEvent ClipBoardChanged(m.mBack)
                        For Each n As MyEtiquette In m.mEtiquettes
                            If n.ParentObjet Is Polys Then RaiseEvent ClipBoardChanged(n)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Reseau
                If mSelectedIDs.Count > 0 Then
                    Dim mReseaux As MyReseaux
                    Dim m As MyReseau
                    mReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                    If mReseaux IsNot Nothing Then
                        m = mReseaux.Item(mSelectedIDs(0))
                        mCopyReseau = CType(m.Clone, MyReseau)
                        ' For a network the announced style is Trait, matching the property that
                        ' the dialog and paste paths use for networks.
                        RaiseEvent ClipBoardChanged(m.Trait)
                        For Each n As MyEtiquette In m.mEtiquettes
                            If n.ParentObjet Is mReseaux Then RaiseEvent ClipBoardChanged(n)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Cercle
                If mSelectedIDs.Count > 0 Then
                    Dim mCercles As MyCercles
                    Dim m As MyCercle
                    mCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                    If mCercles IsNot Nothing Then
                        m = mCercles.Item(mSelectedIDs(0))
                        mCopyCercle = CType(m.Clone, MyCercle)
                        RaiseEvent ClipBoardChanged(m.mBack)
                        For Each n As MyEtiquette In m.mEtiquettes
                            If n.ParentObjet Is mCercles Then RaiseEvent ClipBoardChanged(n)
                        Next
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux
                If mSelectedIDs.Count > 0 Then
                    Dim mFluxes As MyFlux
                    Dim m As MyFlu
                    mFluxes = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                    If mFluxes IsNot Nothing Then
                        m = mFluxes.Item(mSelectedIDs(0))
                        mCopyFlu = CType(m.Clone, MyFlu)
                        RaiseEvent ClipBoardChanged(m.mBack)
                        For Each n As MyEtiquette In m.mEtiquettes
                            If n.ParentObjet Is mFluxes Then RaiseEvent ClipBoardChanged(n)
                        Next
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Paste needs the mCopy field for the current layer kind to have been filled by an earlier
    ''' copy. Each selected item then takes that copy's style, and each of its labels takes the
    ''' properties of the copy's label with the same ID.
    ''' </summary>
    Friend Sub CollerProprietesSelection()
        Select Case CType([Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text), Fonctions.TypeDeParent)
            Case Fonctions.TypeDeParent.Carte
                If mSelectedIDs.Count > 0 Then
                    If mCopyCarte IsNot Nothing Then
                        Dim i As Integer
                        Dim m As MyCarte
                        For i = 0 To mSelectedIDs.Count - 1
                            m = mCarte(mSelectedIDs(i))
                            ' The map branch walks every selected item, and each one takes the
                            ' copied background before its labels are matched.
                            m.mBack.GetProprietesFromBackground(mCopyCarte.mBack)
                            ' Map labels are enumerated as dictionary entries, as in the copy.
                            For Each d As DictionaryEntry In m.mEtiquettes
                                Dim me1 As MyEtiquette = CType(d.Value, MyEtiquette)
                                ' The copy's labels are looked up by the target label's ID. A
                                ' label with no counterpart in the copy gives Nothing and keeps
                                ' its own properties.
                                Dim me2 As MyEtiquette = CType(mCopyCarte.mEtiquettes(me1.ID), MyEtiquette)
                                If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                            Next
                        Next
                        mCarte.RedrawContours()
                        mCarte.RedrawInterieur()
                        ' Unlike the property dialog, paste always redraws labels, because label
                        ' properties may have changed for every item.
                        mCarte.RedrawEtiquettes()
                        mCarte.RedrawBMPFinal()
                        If Not mCarte.IsOpenPTS Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                        End If
                        P.Invalidate()
                    End If
                End If
            Case Fonctions.TypeDeParent.Point
                If mSelectedIDs.Count > 0 Then
                    If mCopyVille IsNot Nothing Then
                        Dim mVilles As Points.MyVilles
                        mVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                        If mVilles IsNot Nothing Then
                            Dim i As Integer
                            Dim m As Points.MyVille
                            For i = 0 To mSelectedIDs.Count - 1
                                m = mVilles.Item(mSelectedIDs(i))
                                ' For points the pasted style is the Puce, applied through
                                ' GetProprietesFromPuce instead of a background copy.
                                m.Puce.GetProprietesFromPuce(mCopyVille.Puce)
                                For Each me1 As MyEtiquette In m.mEtiquettes
                                    Dim me2 As MyEtiquette = CType(mCopyVille.mEtiquettes(me1.ID), MyEtiquette)
                                    If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                                Next
                            Next
                            mVilles.Redraw()
                            mCarte.RedrawBMPFinal()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Polygone
                If mSelectedIDs.Count > 0 Then
                    If mCopyPoly IsNot Nothing Then
                        Dim Polys As MyPolygones
                        Polys = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                        If Polys IsNot Nothing Then
                            Dim i As Integer
                            Dim m As MyPolygone
                            For i = 0 To mSelectedIDs.Count - 1
                                m = Polys.Item(mSelectedIDs(i))
                                ' Polygons take the copied mBack background, and then their labels
                                ' are matched by ID against the copied polygon's labels.
                                m.mBack.GetProprietesFromBackground(mCopyPoly.mBack)
                                For Each me1 As MyEtiquette In m.mEtiquettes
                                    Dim me2 As MyEtiquette = CType(mCopyPoly.mEtiquettes(me1.ID), MyEtiquette)
                                    If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                                Next
                            Next
                            ' Group redraw, final bitmap, OpenPtsGroupeSelected and invalidate run
                            ' once after the loop, whatever the number of selected items.
                            Polys.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Reseau
                If mSelectedIDs.Count > 0 Then
                    If mCopyReseau IsNot Nothing Then
                        Dim mReseaux As MyReseaux
                        mReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                        If mReseaux IsNot Nothing Then
                            Dim i As Integer
                            Dim m As MyReseau
                            For i = 0 To mSelectedIDs.Count - 1
                                m = mReseaux.Item(mSelectedIDs(i))
                                ' For networks the line style goes through GetProprietesFromBord
                                ' on Trait, mirroring how the network copy announces Trait.
                                m.Trait.GetProprietesFromBord(mCopyReseau.Trait)
                                For Each me1 As MyEtiquette In m.mEtiquettes
                                    Dim me2 As MyEtiquette = CType(mCopyReseau.mEtiquettes(me1.ID), MyEtiquette)
                                    If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                                Next
                            Next
                            mReseaux.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Cercle
                If mSelectedIDs.Count > 0 Then
                    If mCopyCercle IsNot Nothing Then
                        Dim mCercles As MyCercles
                        mCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                        If mCercles IsNot Nothing Then
                            Dim i As Integer
                            Dim m As MyCercle
                            For i = 0 To mSelectedIDs.Count - 1
                                m = mCercles.Item(mSelectedIDs(i))
                                ' Circles, like polygons, take the copied mBack, and their labels
                                ' are then matched by ID against the copied circle.
                                m.mBack.GetProprietesFromBackground(mCopyCercle.mBack)
                                For Each me1 As MyEtiquette In m.mEtiquettes
                                    Dim me2 As MyEtiquette = CType(mCopyCercle.mEtiquettes(me1.ID), MyEtiquette)
                                    If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                                Next
                            Next
                            mCercles.Redraw()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux
                If mSelectedIDs.Count > 0 Then
                    Dim mFluxes As MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                    ' The flow branch tests the copy and the group in one condition. If either is
                    ' Nothing, nothing is applied.
                    If (Not mCopyFlu Is Nothing AndAlso Not mFluxes Is Nothing) Then
                        Dim i As Integer
                        Dim m As MyFlu
                        For i = 0 To mSelectedIDs.Count - 1
                            m = mFluxes.Item(mSelectedIDs(i))
                            m.mBack.GetProprietesFromBackground(mCopyFlu.mBack)
                            For Each me1 As MyEtiquette In m.mEtiquettes
                                Dim me2 As MyEtiquette = CType(mCopyFlu.mEtiquettes(me1.ID), MyEtiquette)
                                If me2 IsNot Nothing Then me1.GetProprietesFrom(me2)
                            Next
                        Next
                        mFluxes.Redraw()
                        mCarte.RedrawBMPFinal()
                        OpenPtsGroupeSelected()
                        P.Invalidate()
                    End If
                End If
        End Select
        ' All six copy slots are cleared on every call, whichever branch ran and even if nothing
        ' was pasted. For example, copying a polygon and then pasting while a point layer is
        ' active discards the polygon copy without using it.
        mCopyCarte = Nothing
        mCopyVille = Nothing
        mCopyPoly = Nothing
        mCopyReseau = Nothing
        mCopyFlu = Nothing
        mCopyCercle = Nothing
    End Sub

    ''' <summary>
    ''' GetTableSelection supplies the data table for the current selection. When it returns
    ''' Nothing, no statistics window is opened or updated.
    ''' </summary>
    Friend Sub VisualiserStatsSelection()
        Dim Ta As Data.MyTable
        Ta = GetTableSelection()
        If Not Ta Is Nothing Then
            VisualiserStatsSelection(Ta)
        End If
    End Sub

    ''' <summary>
    ''' A single StatsSelection window is reused. It is created and shown on first use, and
    ''' afterwards it receives the new table through SetTable and is made visible again, so a hidden
    ''' window comes back with current data instead of a second one being created.
    ''' </summary>
    Private Sub VisualiserStatsSelection(ByVal Ta As Data.MyTable)
        If DStatSelection Is Nothing Then
            DStatSelection = New Formes.Variables.StatsSelection(AppliForm, Ta, Me)
            DStatSelection.Show()
        Else
            DStatSelection.SetTable(Ta)
            DStatSelection.Visible = True
        End If
    End Sub

End Class
