' Connects the data-entry panel to the map's layer groups, so the attribute table shown always
' belongs to the layer kind and group the user picked. The kind comes from the panel's ListeGroupe
' text, parsed case-insensitively into TypeDeParent. The group name in NomGroupe then selects an
' entry in one of mCarte's collections (mVilles, mFlux, mPolygones, mCercles, mReseaux). On a
' change, the current selection and data source are closed, an ACTIVERCOUCHE command is generated,
' the layer's file is opened with mDC.OuvreDonnees, and DCBind republishes the layer's ID and
' value variable names. The other public methods look up the current attributable layer through
' GetIAttributableSelected and pass the work to it, or turn 1-based row numbers from the table
' into the 0-based indices kept in mSelectedIndice and mSelectedIDs.
Imports System.IO
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.CSV
Imports SELRAZO.Data.SHP
Imports SELRAZO.Data.DBF
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Parseur.Expression
Imports SELRAZO.Data
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.SIG
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.TraceForm
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Labels
Imports SELRAZO.Carte.Couches.Points.PtsDessin
Imports SELRAZO.Carte.Couches.SIG.MapInfo
Imports SELRAZO.Carte.Params
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Imports SELRAZO.Carte.Base.Commandes
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Geocodage

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements SELRAZO.Carte.Base.Divers.ICarteControl

#Region "Ouverture / Fermeture des intérfaces de saisie des données"

    ''' <summary>
    ''' Runs when the group name changes while the layer kind stays the same. Unlike
    ''' mPanelDC_GroupeChanged it does not refill the name list, so NomGroupe.Text must already hold
    ''' a name from the current kind's collection. If ListeGroupe.Text is not a TypeDeParent name,
    ''' Enum.Parse throws before anything is cleared.
    ''' </summary>
    Friend Sub mPanelDC_NomGroupeChanged(ByVal NomGroupe As String, ByVal LoadPoints As Boolean)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)

        ' The selection and any open point sets are cleared before the data source is closed, so
        ' the layer about to be opened starts with no selection carried over from the previous
        ' one.
        ClearSelected()
        CloseAllPts()

        mDC.Close()

        Select Case TP
            Case TypeDeParent.Carte
                ' At map level there are no named groups, so the group-name panel is hidden and
                ' the ACTIVERCOUCHE command is generated with an empty name.
                mPanelDC.PanelNomGroupe.Visible = False
                GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Carte, "")
                ' The attribute table is opened only when the map has a data descriptor and its
                ' file is really on disk; in every other case the attribute commands are switched
                ' off instead.
                If mCarte.TaSELRAZO IsNot Nothing Then
                    If IO.File.Exists(mCarte.TaSELRAZO.Fichier) Then

                        ' Point sets, their items and paths are loaded once, only when the caller
                        ' asks for them and they are not open yet, so a second pass through here
                        ' does not reload them.
                        If mCarte.IsOpenPTS = False And LoadPoints = True Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                            mCarte.OpenPaths()
                        End If
                        ' DCBind reads the indices stored on the layer and raises the matching
                        ' change events, so it has to run after the file is opened and the panel
                        ' text is set; attribute commands are enabled last.
                        mDC.OuvreDonnees(mCarte.TaSELRAZO.Fichier)
                        mPanelDC.Text = mCarte.TaSELRAZO.Fichier
                        DCBind()
                        onAttributsActivate()
                    Else
                        onAttributsDeActivate()
                    End If
                Else
                    onAttributsDeActivate()
                End If
            ' When the name is not found in the collection, nothing is opened and neither
            ' onAttributsActivate nor onAttributsDeActivate is called, so the attribute menu keeps
            ' whatever state it had.
            Case TypeDeParent.Point
                Dim td = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                If td IsNot Nothing Then
                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Point, mPanelDC.NomGroupe.Text)
                    If td.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(td.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(td.TaSELRAZO.Fichier)
                            mPanelDC.Text = td.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                End If
            Case TypeDeParent.Flux
                Dim td = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If td IsNot Nothing Then
                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Flux, mPanelDC.NomGroupe.Text)
                    If td.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(td.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(td.TaSELRAZO.Fichier)
                            mPanelDC.Text = td.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                End If
            Case TypeDeParent.Polygone
                Dim td = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If td IsNot Nothing Then
                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Polygone, mPanelDC.NomGroupe.Text)
                    If td.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(td.TaSELRAZO.Fichier) Then
                            ' Polygon and network groups also open the points of the selected
                            ' group before their table, but only when LoadPoints is True. Point,
                            ' flux and circle groups never do this here.
                            If LoadPoints = True Then
                                OpenPtsGroupeSelected()
                            End If
                            mDC.OuvreDonnees(td.TaSELRAZO.Fichier)
                            mPanelDC.Text = td.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                End If
            Case TypeDeParent.Cercle
                Dim td = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If td IsNot Nothing Then
                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Cercle, mPanelDC.NomGroupe.Text)
                    If td.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(td.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(td.TaSELRAZO.Fichier)
                            mPanelDC.Text = td.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                End If
            Case TypeDeParent.Reseau
                Dim td = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If td IsNot Nothing Then
                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Reseau, mPanelDC.NomGroupe.Text)
                    If td.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(td.TaSELRAZO.Fichier) Then
                            If LoadPoints = True Then
                                OpenPtsGroupeSelected()
                            End If
                            mDC.OuvreDonnees(td.TaSELRAZO.Fichier)
                            mPanelDC.Text = td.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                End If
        End Select

        ' Raised on every path, including the ones where no group was found, so the attribute menu
        ' is always rebuilt after a name change.
        RaiseEvent ReinitMenuAttributs()
    End Sub


    ''' <summary>
    ''' Refills the group-name combo with the keys of the collection that matches the kind in
    ''' ListeGroupe, in that collection's enumeration order. The Carte case adds nothing, so the
    ''' list stays empty. The first name is then selected, so callers that read NomGroupe.Text right
    ''' after get the first group, or the old text if the list is empty.
    ''' </summary>
    Public Sub BindNomGroupes()
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)

        mPanelDC.NomGroupe.Items.Clear()

        Select Case TP
            Case TypeDeParent.Carte
            Case TypeDeParent.Point
                For Each td As DictionaryEntry In mCarte.mVilles
                    mPanelDC.NomGroupe.Items.Add(td.Key)
                Next
            Case TypeDeParent.Flux
                For Each td As DictionaryEntry In mCarte.mFlux
                    mPanelDC.NomGroupe.Items.Add(td.Key)
                Next
            Case TypeDeParent.Polygone
                For Each td As DictionaryEntry In mCarte.mPolygones
                    mPanelDC.NomGroupe.Items.Add(td.Key)
                Next
            Case TypeDeParent.Cercle
                For Each td As DictionaryEntry In mCarte.mCercles
                    mPanelDC.NomGroupe.Items.Add(td.Key)
                Next
            Case TypeDeParent.Reseau
                For Each td As DictionaryEntry In mCarte.mReseaux
                    mPanelDC.NomGroupe.Items.Add(td.Key)
                Next
        End Select

        If mPanelDC.NomGroupe.Items.Count > 0 Then
            mPanelDC.NomGroupe.Text = mPanelDC.NomGroupe.Items(0)
        End If
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Runs when the layer kind changes. Gr picks the branch, but BindNomGroupes fills the name
    ''' list from ListeGroupe.Text, so that text is expected to already match Gr; otherwise the
    ''' names come from another kind's collection.
    ''' </summary>
    Friend Sub mPanelDC_GroupeChanged(ByVal Gr As String, ByVal loadPoints As Boolean)
        If mCarte Is Nothing Then Exit Sub

        ClearSelected()
        CloseAllPts()

        ' The name list is rebuilt before any lookup, so each branch below works on the first
        ' group of the new kind, as chosen by BindNomGroupes.
        BindNomGroupes()

        mDC.Close()

        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), Gr, True)
        Select Case TP

            Case TypeDeParent.Carte
                GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Carte, "")

                mPanelDC.PanelNomGroupe.Visible = False
                If mCarte.TaSELRAZO IsNot Nothing Then
                    If IO.File.Exists(mCarte.TaSELRAZO.Fichier) Then
                        If mCarte.IsOpenPTS = False And loadPoints = True Then
                            mCarte.OpenPTS()
                            mCarte.OpenPTSItems()
                            mCarte.OpenPaths()
                        End If

                        mDC.OuvreDonnees(mCarte.TaSELRAZO.Fichier)
                        mPanelDC.Text = mCarte.TaSELRAZO.Fichier
                        DCBind()
                        onAttributsActivate()
                    Else
                        onAttributsDeActivate()
                    End If
                Else
                    onAttributsDeActivate()
                End If
                ' The map level is neither a flux, a network nor a circle layer, so all three kind
                ' flags are lowered.
                onIsFlux(False)
                onIsReseaux(False)
                onIsCercle(False)

            Case TypeDeParent.Point
                ' A kind with no groups falls back to map level: the name panel is hidden and the
                ' panel's group is set to Carte.
                If mCarte.mVilles.Count > 0 Then
                    mPanelDC.PanelNomGroupe.Visible = True

                    ' The looked-up group is used without a null check, so this relies on
                    ' NomGroupe.Text holding a key of mVilles, as BindNomGroupes sets it when the
                    ' collection is not empty.
                    Dim Ville As MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)

                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Point, mPanelDC.NomGroupe.Text)


                    If Ville.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(Ville.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(Ville.TaSELRAZO.Fichier)
                            mPanelDC.Text = Ville.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                Else
                    mPanelDC.PanelNomGroupe.Visible = False
                    mPanelDC.SetGroupe(TypeDeParent.Carte.ToString)
                End If
                onIsFlux(False)
                onIsReseaux(False)
                onIsCercle(False)

            Case TypeDeParent.Flux
                If mCarte.mFlux.Count > 0 Then
                    mPanelDC.PanelNomGroupe.Visible = True

                    Dim Flux As MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)

                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Flux, mPanelDC.NomGroupe.Text)

                    If Flux.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(Flux.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(Flux.TaSELRAZO.Fichier)
                            mPanelDC.Text = Flux.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                    ' The other flags are lowered before the flux flag is raised, so at most one
                    ' of the three kind flags is True when the branch ends.
                    onIsReseaux(False)
                    onIsCercle(False)
                    onIsFlux(True)
                Else
                    mPanelDC.PanelNomGroupe.Visible = False

                    mPanelDC.SetGroupe(TypeDeParent.Carte.ToString)
                    onIsFlux(False)
                    onIsReseaux(False)
                    onIsCercle(False)
                End If

            Case TypeDeParent.Polygone
                If mCarte.mPolygones.Count > 0 Then
                    mPanelDC.PanelNomGroupe.Visible = True

                    Dim Polygones As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)

                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Polygone, mPanelDC.NomGroupe.Text)
                    If Polygones.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(Polygones.TaSELRAZO.Fichier) Then
                            ' As in the name-change handler, polygon groups open the selected
                            ' group's points before their table only when loadPoints is True.
                            If loadPoints = True Then
                                OpenPtsGroupeSelected()
                            End If
                            mDC.OuvreDonnees(Polygones.TaSELRAZO.Fichier)
                            mPanelDC.Text = Polygones.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If
                Else
                    mPanelDC.PanelNomGroupe.Visible = False

                    mPanelDC.SetGroupe(TypeDeParent.Carte.ToString)
                End If
                onIsFlux(False)
                onIsCercle(False)
                onIsReseaux(False)

            Case TypeDeParent.Cercle
                If mCarte.mCercles.Count > 0 Then
                    mPanelDC.PanelNomGroupe.Visible = True

                    Dim Cercles As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)

                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Cercle, mPanelDC.NomGroupe.Text)
                    If Cercles.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(Cercles.TaSELRAZO.Fichier) Then
                            mDC.OuvreDonnees(Cercles.TaSELRAZO.Fichier)
                            mPanelDC.Text = Cercles.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If

                    ' For circles, onIsCercle(True) is raised only when at least one circle group
                    ' exists; the empty case lowers all three flags.
                    onIsFlux(False)
                    onIsReseaux(False)
                    onIsCercle(True)
                Else
                    mPanelDC.PanelNomGroupe.Visible = False

                    mPanelDC.SetGroupe(TypeDeParent.Carte.ToString)
                    onIsFlux(False)
                    onIsCercle(False)
                    onIsReseaux(False)
                End If

            Case TypeDeParent.Reseau
                If mCarte.mReseaux.Count > 0 Then
                    mPanelDC.PanelNomGroupe.Visible = True

                    Dim Reseaux As MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)

                    GenereSyntaxeACTIVERCOUCHE(TypeDeParent.Reseau, mPanelDC.NomGroupe.Text)
                    If Reseaux.TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(Reseaux.TaSELRAZO.Fichier) Then
                            ' Network groups load the selected group's points before their table,
                            ' under the same loadPoints condition as polygons.
                            If loadPoints = True Then
                                OpenPtsGroupeSelected()
                            End If
                            mDC.OuvreDonnees(Reseaux.TaSELRAZO.Fichier)
                            mPanelDC.Text = Reseaux.TaSELRAZO.Fichier
                            DCBind()
                            onAttributsActivate()
                        Else
                            onAttributsDeActivate()
                        End If
                    Else
                        onAttributsDeActivate()
                    End If

                    onIsFlux(False)
                    onIsCercle(False)
                    onIsReseaux(True)
                Else
                    mPanelDC.PanelNomGroupe.Visible = False

                    mPanelDC.SetGroupe(TypeDeParent.Carte.ToString)
                    onIsFlux(False)
                    onIsCercle(False)
                    onIsReseaux(False)
                End If
        End Select
        ' The menu is rebuilt and focus returns to the control on every path, including the
        ' fallback to map level.
        RaiseEvent ReinitMenuAttributs()

        Me.Focus()
    End Sub


    ''' <summary>
    ''' Passes the redraw flag to the attributable layer that matches the panel's current kind and
    ''' group. Nothing happens when no such layer exists.
    ''' </summary>
    Public Sub DataBind(ByVal Redessine As Boolean)
        If mCarte Is Nothing Then Exit Sub
        Dim Att As IAttributable = GetIAttributableSelected()
        If Att IsNot Nothing Then
            Att.DataBind(Redessine)
        End If
        Me.Focus()
    End Sub



    ''' <summary>
    ''' Turns the variable indices stored on the active layer into variable names and raises the
    ''' matching change events, so listeners show which columns are in use. An index of -1 means not
    ''' set and is skipped. For example, mIDIndex = 2 raises onChangeID with the name of
    ''' Vars.Item(2), while mValeurIndex = -1 raises nothing for the value.
    ''' </summary>
    Public Sub DCBind()
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)

        Select Case TP

            ' Map level publishes only the ID and value variables.
            Case TypeDeParent.Carte
                If mCarte.mIDIndex > -1 Then
                    If mCarte.Vars IsNot Nothing Then
                        Dim TV As MyVariable = mCarte.Vars.Item(mCarte.mIDIndex)
                        If TV IsNot Nothing Then
                            onChangeID(TV.Nom)
                        End If
                    End If
                End If

                If mCarte.mValeurIndex > -1 Then
                    If mCarte.Vars IsNot Nothing Then
                        Dim TV As MyVariable = mCarte.Vars.Item(mCarte.mValeurIndex)
                        If TV IsNot Nothing Then
                            onChangeValeur(TV.Nom)
                        End If
                    End If
                End If


            ' Point groups publish the same two variables as the map; when the name is not in
            ' mVilles, no event is raised.
            Case TypeDeParent.Point
                Dim Ville As MyVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)

                If Ville IsNot Nothing Then


                    If Ville.mIDIndex > -1 Then
                        If Ville.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Ville.Vars.Item(Ville.mIDIndex)
                            If TV IsNot Nothing Then
                                onChangeID(TV.Nom)
                            End If
                        End If
                    End If


                    If Ville.mValeurIndex > -1 Then
                        If Ville.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Ville.Vars.Item(Ville.mValeurIndex)
                            If TV IsNot Nothing Then
                                onChangeValeur(TV.Nom)
                            End If
                        End If
                    End If
                End If

            ' Flux groups publish four variables: ID, origin ID, destination ID and value, each
            ' only when its index is set.
            Case TypeDeParent.Flux
                Dim Flux As MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)

                If Flux IsNot Nothing Then
                    If Flux.mIDIndex > -1 Then
                        If Flux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Flux.Vars.Item(Flux.mIDIndex)
                            If TV IsNot Nothing Then
                                onChangeID(TV.Nom)
                            End If
                        End If
                    End If
                    If Flux.mIDOriIndex > -1 Then
                        If Flux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Flux.Vars.Item(Flux.mIDOriIndex)
                            If TV IsNot Nothing Then
                                onChangeIDORI(TV.Nom)
                            End If
                        End If
                    End If
                    If Flux.mIDDestIndex > -1 Then
                        If Flux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Flux.Vars.Item(Flux.mIDDestIndex)
                            If TV IsNot Nothing Then
                                onChangeIDDEST(TV.Nom)
                            End If
                        End If
                    End If

                    If Flux.mValeurIndex > -1 Then
                        If Flux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Flux.Vars.Item(Flux.mValeurIndex)
                            If TV IsNot Nothing Then
                                onChangeValeur(TV.Nom)
                            End If
                        End If
                    End If
                End If


            ' Polygon groups publish only ID and value.
            Case TypeDeParent.Polygone
                Dim Polygones As MyPolygones = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                If Polygones IsNot Nothing Then
                    If Polygones.mIDIndex > -1 Then
                        If Polygones.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Polygones.Vars.Item(Polygones.mIDIndex)
                            If TV IsNot Nothing Then
                                onChangeID(TV.Nom)
                            End If
                        End If
                    End If

                    If Polygones.mValeurIndex > -1 Then
                        If Polygones.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Polygones.Vars.Item(Polygones.mValeurIndex)
                            If TV IsNot Nothing Then
                                onChangeValeur(TV.Nom)
                            End If
                        End If
                    End If
                End If

            ' Circle groups add the radius variable through onChangeRayonCercleVar, after ID and
            ' value.
            Case TypeDeParent.Cercle
                Dim Cercles As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)

                If Cercles IsNot Nothing Then
                    If Cercles.mIDIndex > -1 Then
                        If Cercles.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Cercles.Vars.Item(Cercles.mIDIndex)
                            If TV IsNot Nothing Then
                                onChangeID(TV.Nom)
                            End If
                        End If
                    End If

                    If Cercles.mValeurIndex > -1 Then
                        If Cercles.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Cercles.Vars.Item(Cercles.mValeurIndex)
                            If TV IsNot Nothing Then
                                onChangeValeur(TV.Nom)
                            End If
                        End If
                    End If

                    If Cercles.mRayonIndex > -1 Then
                        If Cercles.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Cercles.Vars.Item(Cercles.mRayonIndex)
                            If TV IsNot Nothing Then
                                onChangeRayonCercleVar(TV.Nom)
                            End If
                        End If
                    End If

                End If

            ' Network groups raise their origin and destination node variables through the same
            ' onChangeIDORI and onChangeIDDEST events that flux groups use for their origin and
            ' destination IDs.
            Case TypeDeParent.Reseau
                Dim Reseaux As MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                If Reseaux IsNot Nothing Then
                    If Reseaux.mIDIndex > -1 Then
                        If Reseaux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Reseaux.Vars.Item(Reseaux.mIDIndex)
                            If TV IsNot Nothing Then
                                onChangeID(TV.Nom)
                            End If
                        End If
                    End If

                    If Reseaux.mValeurIndex > -1 Then
                        If Reseaux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Reseaux.Vars.Item(Reseaux.mValeurIndex)
                            If TV IsNot Nothing Then
                                onChangeValeur(TV.Nom)
                            End If
                        End If
                    End If

                    If Reseaux.mNoeudOriIndex > -1 Then
                        If Reseaux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Reseaux.Vars.Item(Reseaux.mNoeudOriIndex)
                            If TV IsNot Nothing Then
                                onChangeIDORI(TV.Nom)
                            End If
                        End If
                    End If

                    If Reseaux.mNoeudDestIndex > -1 Then
                        If Reseaux.Vars IsNot Nothing Then
                            Dim TV As MyVariable = Reseaux.Vars.Item(Reseaux.mNoeudDestIndex)
                            If TV IsNot Nothing Then
                                onChangeIDDEST(TV.Nom)
                            End If
                        End If
                    End If

                End If

        End Select
        Me.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' Index is a 1-based position within mSelectedIDs, not a row number. The stored IDs are
    ''' already 0-based, so no 1 is subtracted from the looked-up value. For example, after
    ''' SelectLignes with IDs {5, 9}, the list holds {4, 8}, and SelectLigneSelection(2) sets
    ''' mSelectedIndice to 8. Index 0 or a value past the list's count falls outside its range.
    ''' </summary>
    Public Sub SelectLigneSelection(ByVal Index As Integer)
        If mCarte Is Nothing Then Exit Sub
        mSelectedIndice = mSelectedIDs(Index - 1)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Index is a 1-based row number from the table: row 1 becomes mSelectedIndice 0.
    ''' </summary>
    Public Sub SelectLigne(ByVal Index As Integer)
        If mCarte Is Nothing Then Exit Sub
        mSelectedIndice = Index - 1
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Replaces the previous multi-selection entirely. Each 1-based row ID is stored minus 1, so
    ''' IDs {1, 3} become {0, 2}, and an empty array leaves no row selected.
    ''' </summary>
    Public Sub SelectLignes(ByVal IDValues As SELRAZO.Data.Database.Index.MyRowIDArray)
        If mCarte Is Nothing Then Exit Sub
        mSelectedIDs.Clear()
        For i As Integer = 0 To IDValues.Count - 1
            mSelectedIDs.Add(IDValues(i) - 1)
        Next
        P.Invalidate()
    End Sub


#Region "Liaison des KeyValue"


    ''' <summary>
    ''' Search results are given, still 1-based, to the attributable layer for the current kind and
    ''' group. No conversion is done here, unlike in SelectLignes.
    ''' </summary>
    Public Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray)
        If mCarte Is Nothing Then Exit Sub
        Dim AT As IAttributable = GetIAttributableSelected()
        If AT IsNot Nothing Then
            AT.SetResultatRechercheMultiple(A)
        End If
    End Sub

    ''' <summary>
    ''' Moves the panel to a given kind and group without a check on mCarte. For Carte only the kind
    ''' text is set and the group name is left as it was. The ACTIVERCOUCHE command is generated
    ''' whatever the kind.
    ''' </summary>
    Friend Sub SetPanelObjet(ByVal TP As TypeDeParent, ByVal NomGroupe As String)
        Select Case TP
            Case TypeDeParent.Carte
                mPanelDC.ListeGroupe.Text = TP.ToString
            Case Else
                mPanelDC.ListeGroupe.Text = TP.ToString
                mPanelDC.NomGroupe.Text = NomGroupe
        End Select
        GenereSyntaxeACTIVERCOUCHE(TP, NomGroupe)
    End Sub

    ''' <summary>
    ''' The SETID command is generated before the variable is applied, and only when an attributable
    ''' layer is selected. With no layer, neither step happens.
    ''' </summary>
    Public Sub SetIDVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Dim AT As IAttributable = GetIAttributableSelected()
        If AT IsNot Nothing Then
            GenereSyntaxeSETID(NomVar)
            AT.SetIDVar(NomVar)
        End If
    End Sub

    ''' <summary>
    ''' Renaming is handled entirely by the selected attributable layer; nothing is redrawn or bound
    ''' again here.
    ''' </summary>
    Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Dim AT As IAttributable = GetIAttributableSelected()
        If AT IsNot Nothing Then
            AT.ChangeNomVariable(OldVar, NewVar)
        End If
    End Sub

    ''' <summary>
    ''' Passes the modified variable name to the selected attributable layer, which decides what to
    ''' recompute.
    ''' </summary>
    Public Sub ModifieVariable(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Dim AT As IAttributable = GetIAttributableSelected()
        If AT IsNot Nothing Then
            AT.ModifieVariable(NomVar)
        End If
    End Sub

    ''' <summary>
    ''' The diagram variable is set on the selected layer with two fixed flag values, False and
    ''' True, which this method never changes.
    ''' </summary>
    Public Sub SetDiagrammesVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim AT As IAttributable = GetIAttributableSelected()
        If AT IsNot Nothing Then
            AT.SetDiagrammesVar(NomVar, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Sets the origin variable for flux and network groups only; other kinds are ignored. A name
    ''' that is not among the group's variables changes nothing.
    ''' </summary>
    Public Sub SetIDORIVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Select Case TP
            Case TypeDeParent.Flux
                Dim Flux As MyFlux = mCarte.mFlux(mPanelDC.NomGroupe.Text)
                If Flux IsNot Nothing Then
                    ' The flux group must hold at least one item and have a data descriptor before
                    ' the origin index is changed.
                    If Flux.Count > 0 And Flux.TaSELRAZO IsNot Nothing Then
                        If Flux.Vars.VariableExiste(NomVar) Then
                            Dim i As Integer = Flux.Vars.IndiceVariable(NomVar)
                            ' The flux keeps its current origin type and GRORI value; only the
                            ' variable index changes.
                            Flux.SetIDOriIndex(i, Flux.TypeDeFluORI, Flux.GRORI)
                            ' The progress bar is set for 2 steps, one for redrawing the flux
                            ' layer and one for the final composite bitmap. The flux layer is
                            ' redrawn first because the composite is rebuilt from it.
                            InitialiseProgressBar(2)
                            onDemarreProgress()
                            ProgressInfoText("Dessin des flux")
                            mCarte.RedrawFlux(False)
                            mCarte.RedrawBMPFinal()
                            onFinProgress()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Reseau
                Dim Reseau As MyReseaux = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                ' AndAlso makes sure Reseau is not Nothing before its count and descriptor are
                ' read.
                If Reseau IsNot Nothing AndAlso (Reseau.Count > 0 And Reseau.TaSELRAZO IsNot Nothing) Then
                    If Reseau.Vars.VariableExiste(NomVar) Then
                        Dim i As Integer = Reseau.Vars.IndiceVariable(NomVar)
                        ' For networks only the origin node index is changed; nothing is redrawn
                        ' here.
                        Reseau.SetNoeudOriIndex(i)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Sets the radius variable of the current circle group and redraws it; any other kind, an
    ''' empty group, a group with no data descriptor, or an unknown variable name changes nothing.
    ''' </summary>
    Public Sub SetRayonCercleVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim TP As TypeDeParent = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Select Case TP
            Case TypeDeParent.Cercle
                Dim Cercle As MyCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                If Cercle IsNot Nothing AndAlso (Cercle.Count > 0 And Cercle.TaSELRAZO IsNot Nothing) Then
                    If Cercle.Vars.VariableExiste(NomVar) Then
                        Dim i As Integer = Cercle.Vars.IndiceVariable(NomVar)
                        ' After the radius index changes, only this circle group is redrawn, then
                        ' the final map bitmap, inside a 2-step progress run matching those two
                        ' redraws.
                        Cercle.SetVarRayonIndex(i)
                        InitialiseProgressBar(2)
                        onDemarreProgress()
                        ProgressInfoText("Dessin des cercles")
                        Cercle.RedrawCercles()
                        mCarte.RedrawBMPFinal()
                        onFinProgress()
                        P.Invalidate()
                    End If
                End If
        End Select
    End Sub

#End Region


End Class
