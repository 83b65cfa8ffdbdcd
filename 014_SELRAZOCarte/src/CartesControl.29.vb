' Handles the end of a mouse drag of the map's legends, shows a distance readout for the selection
' rectangle, and runs hit tests on the control's corner and on the drawing frame border. For each
' legend kind, an EnCours method runs on every mouse move and a matching Fin method runs once on
' release. The two share the fields onLegende, IsPucesFlottantes, oldAncrage, NewAncrage, mPoint
' and mRectIsOn. Each Fin reads onLegende.Ancre, so onLegende must still be set when Fin runs, and
' Fin then clears it and resets both anchors to Flottant for the next drag.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Geometrie
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config.Index

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Propriétés"


#End Region

#Region "Divers"

    ''' <summary>
    ''' Ends a drag of the network legend. It handles two cases. If the legend was torn off its
    ''' anchor during the drag, it copies the result to the map's legend with a full redraw. If the
    ''' legend is floating, it redraws only what the move touched and records the move.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeReseauxFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim caro As IDockable
        caro = onLegende
        ' IsPucesFlottantes is set by an EnCours handler once the legend has been detached, so
        ' this block runs only when a real drag happened.
        If IsPucesFlottantes Then
            mCarte.mReseaux.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            ' The legend's Ancre is set back to oldAncrage before SetAncrage is called, so the
            ' dock manager sees a change from the old anchor to the new one rather than from
            ' Flottant.
            If oldAncrage <> NewAncrage Then
                mCarte.mReseaux.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mReseaux.mLegend, NewAncrage)
            End If
            mCarte.mReseaux.mLegend.Ancre = NewAncrage
            ' Bounds is assigned its own value, so this line has an effect only through the
            ' property setter, which runs again after the position change above.
            mCarte.mReseaux.mLegend.Bounds = mCarte.mReseaux.mLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        ' From here on, a legend that ends up anchored needs nothing more: the state is cleared
        ' and the method leaves before the partial redraw path.
        IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            mRectIsOn = New Rectangle()
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mReseaux.mLegend.mLeg.GetBounds)
        mCarte.mReseaux.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mReseaux.mLegend.Bounds = mCarte.mReseaux.mLegend.Bounds
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mReseaux.mLegend.mLeg.GetBounds))
        ' Records the move with the parent type, its keyword and the new top-left position.
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Reseau, "RESEAUX", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mReseaux.mLegend)
        If (oldAncrage = NewAncrage) Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = New Rectangle()
        ' Among these Fin handlers, only the network and polygon ones call OpenPtsGroupeSelected.
        OpenPtsGroupeSelected()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Called on each mouse move while the polygon legend is dragged. An anchored legend stays put
    ''' until the pointer moves more than 100 units from mPoint on at least one axis; then it is
    ''' switched to Flottant and follows the cursor.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendePolygonesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim caro As IDockable
        caro = onLegende
        If caro.Ancre <> AncreEnum.Flottant Then
            ' Exits only when both offsets are within 100. For example, mPoint (50, 50) and cursor
            ' (120, 140) stays anchored, while cursor (200, 60) detaches the legend.
            If (Math.Abs(mPoint.X - x) <= 100 And Math.Abs(mPoint.Y - y) <= 100) Then
                Exit Sub
            End If
            ' oldAncrage is captured only on the first detaching move, so later moves cannot
            ' overwrite the original anchor with Flottant.
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
            caro.Ancre = AncreEnum.Flottant
        Else
            ' For a legend that was already floating, the first move stores Flottant as
            ' oldAncrage.
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
        End If

        If onLegende.Ancre = AncreEnum.Flottant Then
            ' Centers the legend on the cursor. For example, with x = 300, y = 200 and a size of
            ' 120 × 80, the top-left becomes (240, 160).
            onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
            P.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Same sequence as the network Fin handler, applied to the polygon legend and recorded under
    ''' "POLYGONES".
    ''' </summary>
    Public Sub DefinitionDeplacementLegendePolygonesFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim caro As IDockable
        caro = onLegende
        If IsPucesFlottantes Then
            mCarte.mPolygones.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                mCarte.mPolygones.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mPolygones.mLegend, NewAncrage)
            End If
            mCarte.mPolygones.mLegend.Ancre = NewAncrage
            mCarte.mPolygones.mLegend.Bounds = mCarte.mPolygones.mLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            mRectIsOn = New Rectangle()
            Exit Sub
        End If


        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mPolygones.mLegend.mLeg.GetBounds)
        mCarte.mPolygones.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mPolygones.mLegend.Bounds = mCarte.mPolygones.mLegend.Bounds
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mPolygones.mLegend.mLeg.GetBounds))
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Polygone, "POLYGONES", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mPolygones.mLegend)
        If (oldAncrage = NewAncrage) Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = New Rectangle()
        OpenPtsGroupeSelected()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Same drag threshold and centering as the polygon handler, applied to the circle legend.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendecerclesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim caro As IDockable
        caro = onLegende
        If caro.Ancre <> AncreEnum.Flottant Then
            If (Math.Abs(mPoint.X - x) <= 100 And Math.Abs(mPoint.Y - y) <= 100) Then
                Exit Sub
            End If
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
            caro.Ancre = AncreEnum.Flottant
        Else
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
        End If

        ' After a detach the legend is always Flottant, so this exit is reached only when the
        ' 100-unit threshold was not passed.
        If onLegende.Ancre <> AncreEnum.Flottant Then Exit Sub
        onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
        P.Invalidate()

    End Sub

    ''' <summary>
    ''' Same release sequence for the circle legend, recorded under "CERCLES". Unlike the network
    ''' and polygon handlers, it does not call OpenPtsGroupeSelected.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendecerclesFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim caro As IDockable
        caro = onLegende
        If IsPucesFlottantes Then
            mCarte.mCercles.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                mCarte.mCercles.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mCercles.mLegend, NewAncrage)
            End If
            mCarte.mCercles.mLegend.Ancre = NewAncrage
            mCarte.mCercles.mLegend.Bounds = mCarte.mCercles.mLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            mRectIsOn = New Rectangle()
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mCercles.mLegend.mLeg.GetBounds)
        mCarte.mCercles.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mCercles.mLegend.Bounds = mCarte.mCercles.mLegend.Bounds
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mCercles.mLegend.mLeg.GetBounds))
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Cercle, "CERCLES", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mCercles.mLegend)
        If (oldAncrage = NewAncrage) Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = New Rectangle()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Drag step for the point legend, with the same 100-unit threshold before an anchored legend
    ''' detaches.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeVillesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim caro As IDockable
        caro = onLegende
        If caro.Ancre <> AncreEnum.Flottant Then
            If (Math.Abs(mPoint.X - x) <= 100 And Math.Abs(mPoint.Y - y) <= 100) Then
                Exit Sub
            End If
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
            caro.Ancre = AncreEnum.Flottant
        Else
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
        End If

        If onLegende.Ancre <> AncreEnum.Flottant Then Exit Sub
        onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
        P.Invalidate()

    End Sub

    ''' <summary>
    ''' Release step for the point legend, which is stored in mVilles and recorded with
    ''' TypeDeParent.Point under "POINTS".
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeVillesFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim caro As IDockable
        caro = onLegende
        If IsPucesFlottantes Then
            mCarte.mVilles.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                mCarte.mVilles.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mVilles.mLegend, NewAncrage)
            End If
            mCarte.mVilles.mLegend.Ancre = NewAncrage
            mCarte.mVilles.mLegend.Bounds = mCarte.mVilles.mLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            mRectIsOn = New Rectangle()
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mVilles.mLegend.mLeg.GetBounds)
        mCarte.mVilles.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mVilles.mLegend.Bounds = mCarte.mVilles.mLegend.Bounds
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mVilles.mLegend.mLeg.GetBounds))
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Point, "POINTS", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mVilles.mLegend)
        If (oldAncrage = NewAncrage) Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = New Rectangle()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Drag step for the flow legend, with the same threshold and centering as the other EnCours
    ''' handlers.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeFluxEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        Dim caro As IDockable
        caro = onLegende
        If caro.Ancre <> AncreEnum.Flottant Then
            If (Math.Abs(mPoint.X - x) <= 100 And Math.Abs(mPoint.Y - y) <= 100) Then
                Exit Sub
            End If
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
            caro.Ancre = AncreEnum.Flottant
        Else
            If Not IsPucesFlottantes Then oldAncrage = caro.Ancre
            IsPucesFlottantes = True
        End If

        If onLegende.Ancre <> AncreEnum.Flottant Then Exit Sub
        onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
        P.Invalidate()

    End Sub

    ''' <summary>
    ''' Release step for the flow legend, recorded under "FLUX".
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeFluxFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim caro As IDockable
        caro = onLegende
        If IsPucesFlottantes Then
            mCarte.mFlux.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
            If oldAncrage <> NewAncrage Then
                mCarte.mFlux.mLegend.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(mCarte.mFlux.mLegend, NewAncrage)
            End If
            mCarte.mFlux.mLegend.Ancre = NewAncrage
            mCarte.mFlux.mLegend.Bounds = mCarte.mFlux.mLegend.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = New Rectangle()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            P.Invalidate()
            IsPucesFlottantes = False
        End If
        IsPucesFlottantes = False
        If onLegende.Ancre <> AncreEnum.Flottant Then
            onLegende = Nothing
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
            mRectIsOn = New Rectangle()
            P.Invalidate()
            Exit Sub
        End If

        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mFlux.mLegend.mLeg.GetBounds)
        mCarte.mFlux.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        mCarte.mFlux.mLegend.Bounds = mCarte.mFlux.mLegend.Bounds
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mFlux.mLegend.mLeg.GetBounds))
        GenereSyntaxeDEPLACEMENTLEGENDE(TypeDeParent.Flux, "FLUX", onLegende.mLeg.mPosition.X, onLegende.mLeg.mPosition.Y, True, False)
        mCarte.mDockManager.Redraw(mCarte, mCarte.mFlux.mLegend)
        If (oldAncrage = NewAncrage) Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        onLegende = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        mRectIsOn = New Rectangle()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The icon legend has no anchor handling or threshold: it follows the cursor, centered, from
    ''' the first move.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeIconesEnCours(ByVal x As Short, ByVal y As Short)
        P.Cursor = Cursors.SizeAll
        onLegende.SetPosition(New Point(x - onLegende.Size.Width / 2, y - onLegende.Size.Height / 2))
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Commits the icon legend position by redrawing the icons and then the final bitmap. It
    ''' generates no move syntax and leaves oldAncrage and NewAncrage unchanged.
    ''' </summary>
    Public Sub DefinitionDeplacementLegendeIconesFin()
        P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        mCarte.mIcones.mLegend.mLeg.mPosition = onLegende.mLeg.mPosition
        ' The progress bar is sized 2 and brackets the two redraw calls below.
        InitialiseProgressBar(2)
        onDemarreProgress()
        mCarte.RedrawIcones()
        mCarte.RedrawBMPFinal()
        onFinProgress()
        onLegende = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows in panel 2 the length of the selection rectangle's diagonal. The length is given in
    ''' scale units when a scale is shown with a positive VFinal, otherwise in pixels, and in
    ''' projection units too when a projection exists.
    ''' </summary>
    Public Sub AfficheDistancePanel()
        Dim d As Single
        Dim Distance As Single
        Dim ratio As Single

        ' Distance from (0, 0) to (Width, Height), which is the selection's diagonal. For a 120 ×
        ' 160 selection this is 200 under the usual Euclidean measure.
        d = Stats.Distance(New PointF(0, 0), New PointF(mTempRectSelection.Width, mTempRectSelection.Height))
        If mCarte.mEchelle.IsAffiche And mCarte.mEchelle.VFinal > 0 Then
            ratio = d / mCarte.Bounds.Width
            ' Example: with d = 200 and a map width of 800, the ratio is 0.25. With VFinal = 50
            ' and PctWidth = 0.5, the distance is 50 × 0.25 / 0.5 = 25 units. A map width of 0
            ' does not throw with Single arithmetic; it yields infinity or NaN.
            Distance = mCarte.mEchelle.VFinal * ratio / mCarte.mEchelle.PctWidth

            If mCarte.mProjection Is Nothing Then
                ' In VB, a String compared with Nothing by = is also true for "", so an empty
                ' VFormat falls back to the "0.0" format as well.
                If mCarte.mEchelle.VFormat = Nothing Then
                    onAffichePanel(mCarte, 2, "Distance = " & Format(Distance, "0.0") & " " & mCarte.mEchelle.Unit.ToString() & Lang.GetString("CarteControl.Message96") & Format(d / mCarte.Bounds.Width, "0.000"), ModeDonneesPanel.Normal)
                Else
                    onAffichePanel(mCarte, 2, "Distance = " & Format(Distance, mCarte.mEchelle.VFormat) & " " & mCarte.mEchelle.Unit.ToString() & Lang.GetString("CarteControl.Message96") & Format(ratio, "0.000"), ModeDonneesPanel.Normal)
                End If
            Else
                ' Scales the on-screen ratio by the width of OrigineBounds to get a length in
                ' projection units. For example, a ratio of 0.25 with an original width of 40 000
                ' gives 10 000. The value is then passed through MyTriPoint and read back from X
                ' before it is formatted.
                Dim vv As Double = (d / mCarte.Bounds.Width) * mCarte.OrigineBounds.Width
                Dim T As New MyTriPoint(vv, vv)
                vv = T.X
                If mCarte.mEchelle.VFormat = Nothing Then
                    onAffichePanel(mCarte, 2, "Distance = " & Format(Distance, "0.0") & " " & mCarte.mEchelle.Unit.ToString() & "; Distance = " & Format(vv, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
                Else
                    onAffichePanel(mCarte, 2, "Distance = " & Format(Distance, mCarte.mEchelle.VFormat) & " " & mCarte.mEchelle.Unit.ToString() & Lang.GetString("CarteControl.Message96") & "; Distance = " & Format(vv, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
                End If
            End If
        Else
            ' Without a usable scale, the pixel length and its ratio to the map width are shown.
            ' With a projection, only the converted length is shown.
            If mCarte.mProjection Is Nothing Then
                onAffichePanel(mCarte, 2, "Distance = " & Format(d, "0.0") & " pixels" & Lang.GetString("CarteControl.Message96") & Format(d / mCarte.Bounds.Width, "0.000"), ModeDonneesPanel.Normal)
            Else
                Dim vv As Double = (d / mCarte.Bounds.Width) * mCarte.OrigineBounds.Width
                Dim T As New MyTriPoint(vv, vv)
                vv = T.X
                onAffichePanel(mCarte, 2, "Distance = " & Format(vv, "# ### ##0") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
            End If

        End If
    End Sub

    ''' <summary>
    ''' True when the point lies in the 8 × 8 square at the bottom-right of the control.
    ''' Rectangle.Contains includes the left and top edges but not the right and bottom ones, so for
    ''' a width of 400, x must be in 392..399.
    ''' </summary>
    Private Function IsOnCoinCarte(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim rect As New Rectangle(Me.Width - 8, Me.Height - 8, 8, 8)
        If rect.Contains(x, y) Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Resizes the control so that its bottom-right corner follows the given point, then repaints.
    ''' </summary>
    Private Sub DefinitionTailleFenetreEnCours(ByVal x As Integer, ByVal y As Integer)
        Me.Width = x
        Me.Height = y
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' True when the point lies on one of the four edges of mCarte.mCadreDessin, as judged by
    ''' MyIntersection.IsOnLine, or when IsOnCoinCadreDessin classifies it as
    ''' TypeDeBordObjet.Milieu.
    ''' </summary>
    Private Function IsOnBorderCadreDessin(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim a, b, c, d, e As Point
        Dim r As Rectangle = mCarte.mCadreDessin

        ' The corners run top-left (b), bottom-left (c), bottom-right (d), top-right (e). Pairing
        ' them in that order covers the left, bottom, right and top edges.
        b = New Point(r.X, r.Y)
        c = New Point(r.X, r.Y + r.Height)
        d = New Point(r.X + r.Width, r.Y + r.Height)
        e = New Point(r.X + r.Width, r.Y)

        a = New Point(x, y)
        If MyIntersection.IsOnLine(a, b, c) Then Return True
        If MyIntersection.IsOnLine(a, c, d) Then Return True
        If MyIntersection.IsOnLine(a, d, e) Then Return True
        If MyIntersection.IsOnLine(a, e, b) Then Return True
        ' This check runs only after all four edge tests have failed.
        If Me.IsOnCoinCadreDessin(a.X, a.Y) = TypeDeBordObjet.Milieu Then Return True
        Return False
    End Function

#End Region

End Class
