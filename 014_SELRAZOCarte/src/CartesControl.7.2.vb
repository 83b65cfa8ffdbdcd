' Opens the dialogs and property windows that edit one part of the loaded map, such as titles,
' legends, borders, fills, scale, banner, smoothing, grid and labels, and then redraws what the
' change touched. Most methods first check that a map (mCarte) is loaded and show a warning box
' otherwise; several also stop when IsExpire returns True. The layer to edit comes either from
' GetIAttributableSelected or from the group type and name shown in mPanelDC. Once a dialog is
' applied, the code updates the affected items, redraws that layer, rebuilds the final composite
' with RedrawBMPFinal or RedrawBMPFinalPartiel, and invalidates panel P so the control repaints.
' Progress-bar calls wrap the longer redraws.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Fonctions
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Zones
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.MNT
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Serialisation

''' <summary>
''' Partie traitant des méthodes nécessitant des formes graphiques.
''' </summary>
Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Méthodes"

#Region "Méthodes autres formes"

    ''' <summary>
    ''' Shows the rotation view dialog for the current map and then redraws the map whatever the
    ''' dialog returned.
    ''' </summary>
    Public Sub Fenetre3D() Implements ICarteControl.Fenetre3D
        If Not mCarte Is Nothing Then
            Dim FRot As New Formes.Transformations.MyVueRotation(mCarte)
            Dim Res As DialogResult = FRot.ShowDialog
            ' The redraw uses the control's current width and height, so the map is sized to the
            ' control as it is now.
            mCarte.ReDraw(Me.Width, Me.Height)
        Else
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
    End Sub
    ''' <summary>
    ''' Opens the identifier-change form for the selected layer; nothing happens, and no message
    ''' appears, when no layer is selected.
    ''' </summary>
    Public Sub ChangeVariableIdentifiant() Implements ICarteControl.ChangeVariableIdentifiant
        If Not mCarte Is Nothing Then
            Dim mIA As IAttributable = GetIAttributableSelected()
            If Not mIA Is Nothing Then
                Dim ChangeID As New Formes.Variables.ChangeIDIAttributable(mCarte)
                ' The change itself is carried out by onChangeID when the form raises ChangeID;
                ' this method does nothing more after the dialog closes.
                AddHandler ChangeID.ChangeID, AddressOf onChangeID
                ChangeID.ShowDialog()
            End If

        Else
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
    End Sub

    ''' <summary>
    ''' Edits the map titles in a modal dialog and, on OK, redraws the titles, the docked blocks and
    ''' the final bitmap.
    ''' </summary>
    Public Function Titres() As Boolean Implements ICarteControl.Titres
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler des titres.", MsgBoxStyle.Exclamation, "Avertissement")
        Else

            ' mFileIDs is rebuilt from empty as the union of the bitmap file IDs that each title's
            ' bounds cover before editing. For example, two titles covering IDs {1,2} and {2,3}
            ' give {1,2,3}.
            mCarte.mFileIDs.Clear()
            For i As Integer = 0 To mCarte.Titres.Count - 1
                Dim mTitre As MyTitre2 = mCarte.Titres(i)
                mCarte.mFileIDs = SELRAZO.Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTitre.GetBounds))
            Next
            ' The dialog works directly on the map's Titres collection, so applied edits are
            ' already in place when it returns.
            Dim FTitres As New Formes.Dessin.Titres.DessinTitres(mCarte.Titres)
            Dim res As Object = FTitres.ShowDialog()
            If res = DialogResult.OK Then
                ' The dock manager's redraw is locked while RedrawTitres runs, then unlocked, and
                ' a single RedrawAll is issued. Only after that is the final composite rebuilt, so
                ' it includes the redrawn docked blocks.
                mCarte.mDockManager.LockRedraw = True
                mCarte.RedrawTitres()
                mCarte.mDockManager.LockRedraw = False
                mCarte.mDockManager.RedrawAll()
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
            End If
            ' The form is closed whether or not OK was chosen.
            FTitres.Close()
        End If
    End Function
    ''' <summary>
    ''' Entry point for diagrams. It returns silently if there is no map, the map is empty, it has
    ''' no variables, or IsExpire is True.
    ''' </summary>
    Public Sub Diagrammes() Implements ICarteControl.Diagrammes
        If mCarte Is Nothing Then Exit Sub
        If mCarte.Count = 0 Then Exit Sub
        If mCarte.Vars Is Nothing Then Exit Sub
        If IsExpire(False) Then Exit Sub
        Dim mVars As MyVariables
        ' Only variables returned by GetVarsSupPotentielles can feed diagrams. When there are
        ' none, nothing is opened and no message is shown.
        mVars = mCarte.Vars.GetVarsSupPotentielles
        If mVars.Count <> 0 Then
            DiagrammesAvecSup()
        End If
    End Sub
    ''' <summary>
    ''' Opens the diagram dialog for the selected layer. Flux layers are excluded, as is the case
    ''' where no layer is selected.
    ''' </summary>
    Public Sub DiagrammesAvecSup() Implements ICarteControl.DiagrammesAvecSup

        If mCarte Is Nothing Then Exit Sub
        If IsExpire(False) Then Exit Sub
        Dim mIA As IAttributable = GetIAttributableSelected()
        If Not mIA Is Nothing AndAlso (Not TypeOf mIA Is MyFlux) Then
            Dim FDiag As New Formes.Dessin.Diagrammes.DiagrammeVSUP(mCarte, mIA)

            Dim Res As DialogResult = FDiag.ShowDialog
            If Res = DialogResult.OK Then 'Si on a appliqué

                ' After Apply, the layer's statistics are recomputed first, then its diagrams and
                ' their legend are redrawn, then the final composite.
                mIA.CalculeSTATS()
                mIA.RedrawDiagrammes()
                mIA.RedrawLegendeDiagrammes()
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
            End If
            FDiag.Close()

        End If

    End Sub

    ''' <summary>
    ''' Edits bullet properties. Only a selected point layer gets its own bullet edited and redrawn.
    ''' </summary>
    Public Function Puces() Implements ICarteControl.Puces
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les puces.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            Dim mPuce As New SELRAZO.Utilities.Dessin.MyPuce()
            Dim mIA As IAttributable = GetIAttributableSelected()
            ' For a point layer, mPuce is replaced by the layer's own Puce.mPuce, so the edits go
            ' straight to that layer. SetProprietes returning True means the user applied them.
            If Not mIA Is Nothing AndAlso mIA.TypeParent = TypeDeParent.Point Then 'Cas particuliers, les puces des points peuvent être modifiées pour chaque ville
                Dim mVilles As MyVilles = mIA
                mPuce = mVilles.Puce.mPuce
                If mPuce.SetProprietes Then
                    ' The new bullet settings are pushed down to each item of the layer before the
                    ' layer is redrawn.
                    mVilles.ChangeProprietesItemsPuces()
                    ' Two progress steps are set up for the two redraws that follow: the layer,
                    ' then the final bitmap.
                    Me.InitialiseProgressBar(2)
                    Me.onDemarreProgress()
                    mVilles.RedrawVilles()
                    mCarte.RedrawBMPFinal()
                    Me.onFinProgress()
                    Me.P.Invalidate()
                End If
            Else
                mPuce.SetProprietes()
            End If

        End If

    End Function
    ''' <summary>
    ''' Edits the border of the group selected in mPanelDC: the map background, a point layer's
    ''' bullet, or a flux, polygon, circle or network layer. It then pushes the change to the
    ''' group's items and redraws.
    ''' </summary>
    Public Function Bordures() Implements ICarteControl.Bordures
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les bordures.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If
        Dim mBord As MyBordReseau
        Dim lVilles As MyVilles
        Dim lFlux As MyFlux
        Dim lPolygones As MyPolygones
        Dim lCercles As MyCercles
        Dim lReseaux As MyReseaux
        ' [Enum].Parse throws an ArgumentException if the group list text is not a TypeDeParent
        ' name, for example when it is empty.
        Dim mParent As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text)
        Select Case mParent
            Case TypeDeParent.Carte
                mBord = mCarte.mBack.Bord
            Case TypeDeParent.Point
                ' Layers are looked up by the group name shown in the panel. A name that is not
                ' found leaves mBord as Nothing, which ends the method further down.
                lVilles = mCarte.mVilles.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lVilles Is Nothing Then mBord = lVilles.Puce.mPuce.mBack.Bord
            Case TypeDeParent.Flux
                lFlux = mCarte.mFlux.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lFlux Is Nothing Then mBord = lFlux.mBack.Bord
            Case TypeDeParent.Polygone
                lPolygones = mCarte.mPolygones.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lPolygones Is Nothing Then mBord = lPolygones.mBack.Bord
            Case TypeDeParent.Cercle
                lCercles = mCarte.mCercles.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lCercles Is Nothing Then mBord = lCercles.mBack.Bord
            Case TypeDeParent.Reseau
                lReseaux = mCarte.mReseaux.Item(Me.mPanelDC.NomGroupe.Text)
                ' Networks have no background object; their line style Trait serves as the border
                ' to edit.
                If Not lReseaux Is Nothing Then mBord = lReseaux.Trait
        End Select
        ' Also reached when the type matched no case above.
        If mBord Is Nothing Then Exit Function
        mBord.SetBordure()
        Select Case mParent
            Case TypeDeParent.Carte
                ' Three progress steps are set up for the base map because three redraws follow:
                ' flat contours, 3D contours and the final bitmap.
                mCarte.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(3)
                Me.onDemarreProgress()
                mCarte.RedrawContours()
                mCarte.RedrawContours3D()
                mCarte.RedrawBMPFinal()
                ' For the base map, the point layer is opened with OpenPTS and OpenPTSItems after
                ' the redraw, but only when it is not already open.
                If mCarte.IsOpenPTS = False Then
                    mCarte.OpenPTS()
                    mCarte.OpenPTSItems()
                End If
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Point
                lVilles.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lVilles.RedrawVilles()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Flux
                lFlux.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lFlux.RedrawFlux()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Polygone
                lPolygones.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lPolygones.RedrawPolygones()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                ' Polygon and network groups also call OpenPtsGroupeSelected once progress has
                ' ended.
                OpenPtsGroupeSelected()
                Me.P.Invalidate()
            Case TypeDeParent.Cercle
                lCercles.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lCercles.RedrawCercles()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Reseau
                lReseaux.ChangeProprietesItemsBordures()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lReseaux.RedrawReseaux()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                OpenPtsGroupeSelected()
                Me.P.Invalidate()
        End Select
    End Function
    ''' <summary>
    ''' Edits the interior fill (MyPathBackground) of the selected group, using the same group
    ''' lookup and redraw pattern as Bordures.
    ''' </summary>
    Public Function InterieurZones() Implements ICarteControl.InterieurZones
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les bordures.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        End If
        Dim mBack As MyPathBackground
        Dim lVilles As MyVilles
        Dim lFlux As MyFlux
        Dim lPolygones As MyPolygones
        Dim lCercles As MyCercles
        Dim mParent As TypeDeParent = [Enum].Parse(GetType(TypeDeParent), Me.mPanelDC.ListeGroupe.Text)
        Select Case mParent
            Case TypeDeParent.Carte
                mBack = mCarte.mBack
            Case TypeDeParent.Point
                lVilles = mCarte.mVilles.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lVilles Is Nothing Then mBack = lVilles.Puce.mPuce.mBack
            Case TypeDeParent.Flux
                lFlux = mCarte.mFlux.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lFlux Is Nothing Then mBack = lFlux.mBack
            Case TypeDeParent.Polygone
                lPolygones = mCarte.mPolygones.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lPolygones Is Nothing Then mBack = lPolygones.mBack
            Case TypeDeParent.Cercle
                lCercles = mCarte.mCercles.Item(Me.mPanelDC.NomGroupe.Text)
                If Not lCercles Is Nothing Then mBack = lCercles.mBack
            Case TypeDeParent.Reseau
                ' Network layers have no fill. After the warning, mBack stays Nothing, so the
                ' method exits at the check below.
                MsgBox("La couche sélectionnée est une couche de réseaux et ne possède pas de propriétés correspondantes ", MsgBoxStyle.Exclamation, "Avertissement")
        End Select
        If mBack Is Nothing Then Exit Function
        ' SetInterieur edits the fill held in mBack.Back. The Select that follows has no Reseau
        ' case, because that case never gets this far.
        mBack.Back.SetInterieur()
        Select Case mParent
            Case TypeDeParent.Carte
                mCarte.ChangeProprietesItemsInterieur()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                mCarte.RedrawInterieur()
                mCarte.RedrawBMPFinal()
                If mCarte.IsOpenPTS = False Then
                    mCarte.OpenPTS()
                    mCarte.OpenPTSItems()
                End If
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Point
                lVilles.ChangeProprietesItemsInterieur()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lVilles.RedrawVilles()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Flux
                lFlux.ChangeProprietesItemsInterieur()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lFlux.RedrawFlux()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                Me.P.Invalidate()
            Case TypeDeParent.Cercle
                lCercles.ChangeProprietesItemsInterieur()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lCercles.RedrawCercles()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                OpenPtsGroupeSelected()
                Me.P.Invalidate()
            Case TypeDeParent.Polygone
                lPolygones.ChangeProprietesItemsInterieur()
                Me.InitialiseProgressBar(2)
                Me.onDemarreProgress()
                lPolygones.RedrawPolygones()
                mCarte.RedrawBMPFinal()
                Me.onFinProgress()
                OpenPtsGroupeSelected()
                Me.P.Invalidate()
        End Select
    End Function
    ''' <summary>
    ''' Edits the scale bar in a dialog. On OK, the dialog's own copy (FechEch.mEchelle) is copied
    ''' into the map's scale and the scale's dock is redrawn.
    ''' </summary>
    Public Function Echelle() Implements ICarteControl.Echelle
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler l'échelle.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            Dim FechEch As New Formes.Proprietes.DefEchelle(mCarte)
            Dim Res As DialogResult = FechEch.ShowDialog
            If Res = DialogResult.OK Then 'Si on a appliqué
                ' The previous anchor is saved before the copy. If the scale left a docked anchor
                ' for a different one, the block it left is redrawn; a previously floating scale
                ' has no block to redraw.
                Dim lAncre As AncreEnum = mCarte.mEchelle.Ancre
                mCarte.mEchelle.GetProprietesFrom(FechEch.mEchelle)
                If lAncre <> mCarte.mEchelle.Ancre And lAncre <> AncreEnum.Flottant Then
                    mCarte.mDockManager.RedrawByBlock(lAncre)
                End If
                mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
            End If
            FechEch.Close()
            ' mFileIDs is cleared after the dialog closes, whether or not the changes were
            ' applied.
            mCarte.mFileIDs.Clear()
        End If
    End Function
    ''' <summary>
    ''' Lets the user reposition the legend of the selected layer. This requires the layer to have a
    ''' table and at least one interval, that is, an analysis already run.
    ''' </summary>
    Public Sub LegendesPositions() Implements ICarteControl.LegendesPositions
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les légendes.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If IsExpire(False) Then Exit Sub


        Dim mIA As IAttributable = GetIAttributableSelected()

        If Not mIA Is Nothing AndAlso Not mIA.TableSELRAZO Is Nothing Then
            If mIA.Intervals.Count = 0 Then
                MsgBox("Vous devez d'abord lancer une analyse avant de manipuler les légendes.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            End If
            ' The file IDs covered by the legend before the move are taken first, then merged with
            ' those it covers after SetPositions. The partial rebuild therefore repaints both
            ' spots: a legend moving from files {4,5} to {5,6} refreshes {4,5,6}.
            mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mIA.Intervals.mLegends.mLeg.GetBounds)
            mIA.Intervals.mLegends.SetPositions()
            mCarte.mFileIDs = SELRAZO.Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mIA.Intervals.mLegends.mLeg.GetBounds))
            mIA.RedrawLegende()
            mCarte.RedrawBMPFinalPartiel()
            Me.P.Invalidate()

            ' Polygon and network layers reopen the selected group's points. The base map opens
            ' its point layer only when it is not already open.
            If TypeOf mIA Is MyPolygones Or TypeOf mIA Is MyReseaux Then
                Me.OpenPtsGroupeSelected()
            ElseIf TypeOf mIA Is MyCartes Then
                If mCarte.IsOpenPTS Then Exit Sub
                mCarte.OpenPTS()
                mCarte.OpenPTSItems()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Edits the legend of the selected layer. It keeps a clone so it can compare the result or
    ''' restore positions on cancel, and it picks between a full layer redraw and a legend-only
    ''' partial redraw.
    ''' </summary>
    Public Sub Legendes() Implements ICarteControl.Legendes
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les légendes.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Sub
        End If
        If IsExpire(False) Then Exit Sub


        Dim mIA As IAttributable = GetIAttributableSelected()

        If Not mIA Is Nothing AndAlso Not mIA.TableSELRAZO Is Nothing Then
            If mIA.Intervals.Count = 0 Then
                MsgBox("Vous devez d'abord lancer une analyse avant de manipuler les légendes.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            End If
            ' The clone in onLegende holds the legend as it was before editing. It is used to
            ' compare the missing-value entry after Apply and to restore positions if the user
            ' cancels.
            Me.onLegende = mIA.Intervals.mLegends.Clone

            ' FilesID starts with the areas of the graph legend and the legend before editing, so
            ' the partial rebuild also covers the area they leave.
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(mIA.Intervals.mGraphLegend.GetBounds)
            mCarte.AddFilesID(mIA.Intervals.mLegends.mLeg.GetBounds)
            ' SetLegende returns True when the user applied the edits.
            If mIA.Intervals.SetLegende() Then
                ' The intervals or categories are reapplied without a redraw, so that the items
                ' take the new legend styles before any drawing happens.
                If mIA.ValueType = TypeValeur.Numerique Then
                    mIA.AppliquerIntervallesSansRedraw()
                ElseIf mIA.ValueType = TypeValeur.Categorielle Then
                    mIA.AppliquerCategoriesSansRedraw()
                End If
                Dim isredraw As Boolean = False
                ' A full layer redraw is needed if the missing-value entry was added or removed,
                ' or if its background changed. For example, turning the entry on when it was off
                ' sets isredraw to True; a change of colours only in ordinary classes leaves it
                ' False.
                If Me.onLegende.IsManquant <> mIA.Intervals.mLegends.IsManquant Then isredraw = True
                If Me.onLegende.IsManquant AndAlso mIA.Intervals.mLegends.IsManquant Then
                    Dim mLeg1 As MyLegend = Me.onLegende.GetManquant
                    Dim mLeg2 As MyLegend = mIA.Intervals.mLegends.GetManquant
                    If Not mLeg1.BackManquant.Egale(mLeg2.BackManquant) Then isredraw = True
                End If
                If isredraw Then
                    mCarte.onInitialiseProgressBar(4)
                    Me.onDemarreProgress()
                    mIA.Redraw()
                    mCarte.RedrawBMPFinal()
                    Me.onFinProgress()
                Else
                    ' On the partial path, the areas after editing are added to those collected
                    ' before, and only the legend is redrawn.
                    mCarte.AddFilesID(mIA.Intervals.mGraphLegend.GetBounds)
                    mCarte.AddFilesID(mIA.Intervals.mLegends.GetBounds)
                    mIA.RedrawLegende()
                    mCarte.RedrawBMPFinalPartiel()
                End If
                If TypeOf mIA Is MyPolygones Or TypeOf mIA Is MyReseaux Then
                    Me.OpenPtsGroupeSelected()
                ElseIf TypeOf mIA Is MyCartes Then
                    If Not mCarte.IsOpenPTS Then
                        mCarte.OpenPTS()
                        mCarte.OpenPTSItems()
                    End If
                End If
            Else
                ' On cancel, the legend positions are restored from the clone taken before the
                ' dialog opened.
                mIA.Intervals.mLegends.GetPositionsFrom(Me.onLegende)
            End If
            ' The clone is released so that it is not reused by the next legend edit.
            Me.onLegende = Nothing
            Me.P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Loads legend settings from the file at Path and applies them to the selected layer. It does
    ''' nothing when no map is loaded or no layer is selected, and it warns when no analysis has
    ''' been run.
    ''' </summary>
    Public Function OuvreMIGLGD(ByVal Path As String) Implements ICarteControl.OuvreMIGLGD
        If mCarte Is Nothing Then


        Else

            Dim mIA As IAttributable = GetIAttributableSelected()

            If Not mIA Is Nothing Then
                Dim lInter As MyIntervals = mIA.Intervals
                If lInter Is Nothing Then Exit Function
                If lInter.Count = 0 Then
                    MsgBox("Vous devez d'abord lancer une analyse avant de manipuler les légendes.", MsgBoxStyle.Exclamation, "Avertissement")
                    Exit Function
                End If

                If IsExpire(False) Then Exit Function
                ' LoadLEGENDE returning Nothing leaves the layer unchanged.
                Dim mLeg As MyLegends = MyOuverture.LoadLEGENDE(Path)
                If Not mLeg Is Nothing Then
                    ' Called with the layer type, the layer name and the path once the file has
                    ' loaded, before the properties are copied into the layer's legends.
                    GenereSyntaxeOUVRELEGENDE(mIA.TypeParent, mIA.NomCouche, Path)
                    lInter.mLegends.GetProprietesFromObjets(mLeg)
                    Me.InitialiseProgressBar(2)
                    Me.onDemarreProgress()
                    mIA.RedrawLegende()
                    mCarte.RedrawBMPFinal()
                    Me.onFinProgress()
                    Me.P.Invalidate()
                End If

            End If
        End If

    End Function
    ''' <summary>
    ''' Edits the background frame. SetCadreBackGround returns True when applied, and the progress
    ''' calls here go through mCarte rather than through this control.
    ''' </summary>
    Public Function GestionArrierePlan() Implements ICarteControl.GestionArrierePlan
        If Not mCarte Is Nothing Then
            If mCarte.mBackGround.SetCadreBackGround Then
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.RedrawCadreAP()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                Me.P.Invalidate()
            End If
        Else
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler l'arrière plan et les images de fond.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
    End Function
    ''' <summary>
    ''' Opens the image window modelessly with Show, without checking that a map is loaded.
    ''' </summary>
    Public Function GestionImages() Implements ICarteControl.GestionImages
        Dim FImages As New SELRAZO.Carte.Formes.Dessin.Images.DessinImages(Me.AppliForm, Me)
        FImages.Show()
    End Function
    ''' <summary>
    ''' Opens the tooltip settings for the map.
    ''' </summary>
    Public Function InfosBulles() Implements ICarteControl.InfosBulles
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les infos-bulles.", MsgBoxStyle.Exclamation, "Avertissement")
            Exit Function
        Else
            ' The tooltip settings object is given a reference to this control before its
            ' properties window opens.
            Me.mCarte.onFiche.mCC = Me
            mCarte.onFiche.SetProprietes()
        End If
    End Function
    ''' <summary>
    ''' Edits the text banner. The form is filled from the map's current banner values, and they are
    ''' copied back only when the form reports IsApplique.
    ''' </summary>
    Public Function AffichageBandeau() Implements ICarteControl.AffichageBandeau
        If Not mCarte Is Nothing Then
            Dim FBandeau As New SELRAZO.Carte.Formes.Proprietes.Bandeau
            FBandeau.IsBandeau.Checked = mCarte.IsBandeauIGN
            FBandeau.TBandeau.Text = mCarte.TexteBandeauIGN
            FBandeau.OrienteBandeau.Text = mCarte.OrientationBandeau.ToString
            FBandeau.PText.BackColor = mCarte.CouleurBandeauIGN
            FBandeau.FD.Font = mCarte.PoliceBandeauIGN
            FBandeau.ShowDialog()
            If FBandeau.IsApplique Then
                mCarte.IsBandeauIGN = FBandeau.IsBandeau.Checked
                mCarte.TexteBandeauIGN = FBandeau.TBandeau.Text
                ' The orientation is read back by parsing the combo text into
                ' Fonctions.Orientation; text that is not a member name makes Parse throw.
                mCarte.OrientationBandeau = [Enum].Parse(GetType(Fonctions.Orientation), FBandeau.OrienteBandeau.Text)
                mCarte.CouleurBandeauIGN = FBandeau.PText.BackColor
                mCarte.PoliceBandeauIGN = FBandeau.FD.Font
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.RedrawBandeauIGN()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                ' Invalidate(True) also repaints child controls, not only panel P.
                Me.Invalidate(True)
            End If
            FBandeau.Close()
        Else
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'afficher un bandeau de texte.", MsgBoxStyle.Exclamation, "Avertissement")
        End If
    End Function


    ''' <summary>
    ''' Opens the colour scheme dialog modally for this control; no map check is made here.
    ''' </summary>
    Public Function SchemaCouleurs() Implements ICarteControl.SchemaCouleurs
        Dim fSchema As New Formes.Discretisation.SchemaCouleurs(Me)
        fSchema.ShowDialog()
        fSchema.Close()
    End Function
    ''' <summary>
    ''' Opens the bullet scheme dialog modally for this control; no map check is made here.
    ''' </summary>
    Public Function SchemaPuces() Implements ICarteControl.SchemaPuces
        Dim fSchema As New Formes.Discretisation.SchemaPuces(Me)
        fSchema.ShowDialog()
        fSchema.Close()
    End Function

    ''' <summary>
    ''' Opens the border scheme dialog modally for this control; no map check is made here.
    ''' </summary>
    Public Function SchemaBordures() Implements ICarteControl.SchemaBordures
        Dim fSchema As New Formes.Discretisation.SchemaBordures(Me)
        fSchema.ShowDialog()
        fSchema.Close()
    End Function

    ''' <summary>
    ''' Lance la fenêtre de rééchantillonnage des couleurs, ce qui permet ensuite de lisser les couleurs.
    ''' </summary>
    Public Function LissageCouleurs() Implements ICarteControl.LissageCouleurs
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant d'appliquer des transformations.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            If IsExpire(True) Then Exit Function
            ' When intervals exist, the user picks both the smoothing type and the radius mode.
            ' Otherwise the type is fixed to FluideOnePass and only the radius mode and value are
            ' read.
            If mCarte.mInterval.Count > 0 Then 'Si on est en mode choroplèthe
                Dim mPanel As New Formes.Transformations.ChoixRayon(Me)
                Dim Res As DialogResult = mPanel.ShowDialog

                If Res = DialogResult.OK Then
                    ' Both values come from parsing the combo box text into the smoothing enums;
                    ' text that is not a member name makes Parse throw.
                    Dim lTypeLISS As SELRAZO.Carte.Base.Discretisation.MyLissageCouleurs.TypeDeLissage = [Enum].Parse(GetType(Carte.Base.Discretisation.MyLissageCouleurs.TypeDeLissage), mPanel.TypeLISS.Text)
                    Dim lRayonLISS As SELRAZO.Carte.Base.Discretisation.MyLissageCouleurs.RayonLissage = [Enum].Parse(GetType(Carte.Base.Discretisation.MyLissageCouleurs.RayonLissage), mPanel.RayonLISS.Text)
                    Dim lRayon As Integer = Convert.ToInt32(mPanel.Rayon.Value)
                    mCarte.LissageCouleurs(lTypeLISS, lRayonLISS, lRayon)
                End If
            Else
                Dim mPanel As New Formes.Transformations.ChoixRayon(Me)
                Dim Res As DialogResult = mPanel.ShowDialog
                If Res = DialogResult.OK Then
                    Dim lTypeLISS As SELRAZO.Carte.Base.Discretisation.MyLissageCouleurs.TypeDeLissage = MyLissageCouleurs.TypeDeLissage.FluideOnePass
                    Dim lRayonLISS As SELRAZO.Carte.Base.Discretisation.MyLissageCouleurs.RayonLissage = [Enum].Parse(GetType(Carte.Base.Discretisation.MyLissageCouleurs.RayonLissage), mPanel.RayonLISS.Text)
                    Dim lRayon As Integer = Convert.ToInt32(mPanel.Rayon.Value)
                    mCarte.LissageCouleurs(lTypeLISS, lRayonLISS, lRayon)
                End If
            End If

            ' mRayonLissage is reset to 0 whether or not the dialog was applied.
            mRayonLissage = 0
        End If
    End Function
    ''' <summary>
    ''' Edits the grid overlay. When SetProprietes reports an Apply, the grid and then the final
    ''' bitmap are redrawn.
    ''' </summary>
    Public Function Carroyage() Implements ICarteControl.Carroyage
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de créer un carroyage.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            If IsExpire(True) Then Exit Function
            If mCarte.mCarroyage.SetProprietes Then
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.mCarroyage.Redraw()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                Me.P.Invalidate()
            End If
        End If
    End Function
#End Region
#Region "Méthodes contextuelles"
    ''' <summary>
    ''' Undo and Redo are delegated to the map and do nothing when no map is loaded.
    ''' </summary>
    Public Sub Undo() Implements ICarteControl.Undo
        If mCarte Is Nothing Then Exit Sub
        mCarte.Undo()
    End Sub
    Public Sub Redo() Implements ICarteControl.Redo
        If mCarte Is Nothing Then Exit Sub
        mCarte.Redo()

    End Sub

    ''' <summary>
    ''' Edits label settings. After an Apply, the labels of the map and of the items in each of its
    ''' layer dictionaries are redrawn before the final bitmap.
    ''' </summary>
    Public Sub Etiquettes() Implements ICarteControl.Etiquettes
        If mCarte Is Nothing Then
            MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler les étiquettes.", MsgBoxStyle.Exclamation, "Avertissement")
        Else
            If mCarte.mEtiquettes.SetProprietes(mCarte) Then
                mCarte.RedrawEtiquettes()
                ' GetArrayIDictionaryIA returns a list of dictionaries, and each dictionary is
                ' walked entry by entry.
                Dim listIDictionaryIA As ArrayList = mCarte.GetArrayIDictionaryIA
                For i As Integer = 0 To listIDictionaryIA.Count - 1
                    Dim iDictionaryIA As IDictionary = listIDictionaryIA(i)
                    Dim mIEnumerator As IDictionaryEnumerator = iDictionaryIA.GetEnumerator
                    Dim mEntry As DictionaryEntry
                    Dim mItemIA As IEtiquettable
                    While (mIEnumerator.MoveNext())
                        mEntry = mIEnumerator.Current
                        ' Each entry value is treated as an IEtiquettable, so a value that does
                        ' not implement it fails at this assignment.
                        mItemIA = mEntry.Value
                        mItemIA.RedrawEtiquettes()
                    End While
                Next
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
            End If
        End If

    End Sub

#End Region
#End Region
End Class
