' Applies a series of map-procedure options, one Gestion method per option, to the open map in
' mCC.mCarte or to the current layer IA: point symbols, zoom, layer label and zoom range, raster
' overlays, legends, charts, information cards and inset maps. Each handler first checks its
' preconditions and throws MyErreurException when the map or a needed layer is missing. Most
' handlers then read arguments through Op.Args, where the value passed to GetString, GetInteger,
' GetNumber or GetColor is the fallback, so an argument left out often keeps the current value.
' Inside the Try blocks, MyErreurException and MyAttentionException are rethrown, while any other
' exception becomes an ATTENTION line on the InfoLog event and processing continues. The event
' helpers near the end prefix and raise those log lines, and Dispose releases the map before its
' container mCC.
#Region "Imports"

Imports System.Drawing
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Zoom
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Couches.Duplication

#End Region

Namespace Procedures
    Partial Public Class ClasseProcCOUCHEMSH
        Implements IDisposable

#Region "Options"

#Region "POINTS"

        ''' <summary>
        ''' Sets the bullet symbol of point items from the preset named by PUCE. Only point layers
        ''' are changed; every other layer type just logs a warning and is left untouched. With a
        ''' selection, only the selected items get the symbol. Without one, the layer-wide symbol is
        ''' replaced and then pushed to all items.
        ''' </summary>
        Private Sub GestionPOINTS(ByVal Op As MyOption)

            ' These preconditions raise MyErreurException outside the Try, so they stop the option
            ' before any argument is read.
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de points.", Op)
            If IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)

            ' When Op.IsInit is false the method returns without changing anything or logging.
            If Op.IsInit Then
                Try
                    If IsSelection Then
                        Select Case IA.TypeParent
                            Case TypeDeParent.Carte
                                onInfoLogATTENTION("L'option POINTS ne peut s'appliquer qu'à une couche de points")
                            Case TypeDeParent.Point
                                Dim ItemsVilles As MyVilles = IA
                                Dim CVille As MyVille, CPuceCVille As Couches.MyPuce

                                ' Each selection index is shifted by one before lookup, so
                                ' selection index 0 asks ItemByPositionDansFichier for position 1.
                                For I = 0 To ArrayIndexSelection.Count - 1
                                    CVille = ItemsVilles.ItemByPositionDansFichier(ArrayIndexSelection(I) + 1)
                                    CPuceCVille = CVille.Puce
                                    ' The preset is looked up on every pass. An unknown PUCE name
                                    ' changes no item and logs nothing.
                                    If MyPuces.Instance.ContainsKey(Op.Args("PUCE").GetString("")) Then
                                        CPuceCVille.mPuce = MyPuces.Instance.Item(Op.Args("PUCE").GetString("")).Clone
                                    End If
                                Next
                            Case TypeDeParent.Reseau
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de réseaux")
                            Case TypeDeParent.Polygone
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de polygônes")
                            Case TypeDeParent.Flux
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de flux")
                            Case TypeDeParent.Cercle
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de cercles")
                        End Select
                    Else
                        Select Case IA.TypeParent
                            Case TypeDeParent.Carte
                                onInfoLogATTENTION("L'option POINTS ne peut s'appliquer qu'à une couche de points")
                            Case TypeDeParent.Point
                                ' Without a selection, the layer is fetched again from the map's
                                ' layer list by IA.NomCouche and used as a MyVilles.
                                Dim ItemsVilles As MyVilles = mCC.mCarte.mListeCouches.Item(IA.NomCouche)
                                If MyPuces.Instance.ContainsKey(Op.Args("PUCE").GetString("")) Then
                                    ItemsVilles.Puce.mPuce = MyPuces.Instance.Item(Op.Args("PUCE").GetString("")).Clone
                                End If
                                ' This runs even when PUCE names no preset, so the items are
                                ' refreshed from whatever symbol the layer already holds.
                                ItemsVilles.ChangeProprietesItemsPuces()
                            Case TypeDeParent.Reseau
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de réseaux")
                            Case TypeDeParent.Polygone
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de polygônes")
                            Case TypeDeParent.Flux
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de flux")
                            Case TypeDeParent.Cercle
                                onInfoLogATTENTION("L'option POINTS ne peut pas s'appliquer à une couche de cercles")
                        End Select
                    End If
                    ' Messages attached to the option are echoed to the log only after the work
                    ' above finished without an exception.
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If
                Catch ex1 As MyErreurException
                    Throw ex1
                Catch ex1 As MyAttentionException
                    Throw ex1
                Catch ex As Exception
                    ' Any other failure, such as an invalid cast to MyVilles, is logged as a
                    ' warning and the procedure goes on.
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option POINTS, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                Finally
                End Try
            End If
        End Sub
#End Region

#Region "ZOOM"

        ''' <summary>
        ''' Zooms the map in one of several ways, chosen by which arguments are present. SELECTION
        ''' and X/Y/WIDTH/HEIGHT build a picture-box rectangle that is zoomed to at the end of the
        ''' method. The CENTREX/CENTREY, LONGITUDE/LATITUDE and PCT forms call ZoomToReel at once.
        ''' If no known combination is given, a warning lists the accepted forms.
        ''' </summary>
        Private Sub GestionZOOM(ByVal Op As MyOption)

            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
            If IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)

            ' IsZoom and mRect carry the rectangle-based branches to the shared ZoomToPBox call
            ' after the Try. The point-based branches leave IsZoom False, so that final block is
            ' skipped for them.
            Dim IsZoom As Boolean = False
            Dim mRect As MyRectangleF

            If Op.IsInit Then
                Try
                    ' The branches are tested in order, so the forms carrying PCT must come before
                    ' the same forms without PCT; otherwise CENTREX and CENTREY alone would always
                    ' win.
                    If Op.Args("SELECTION").IsInit Then
                        Dim MyCouche As MyCoucheFactory = IA
                        If IsSelection Then
                            ' With a selection, the zoom rectangle is the union of the map bounds
                            ' of the selected items. The first index sets the rectangle and each
                            ' later one is merged into it.
                            If MyCouche.Count >= 1 Then
                                mRect = New MyRectangleF()
                                Dim Items As MyCoucheItemFactory
                                For I = 0 To ArrayIndexSelection.Count - 1
                                    Try
                                        ' Indices are shifted by one as in GestionPOINTS. An item
                                        ' that throws is skipped silently and does not stop the
                                        ' loop.
                                        Items = MyCouche.ItemByPositionDansFichier(ArrayIndexSelection(I) + 1)
                                        If I = 0 Then
                                            mRect = Items.GetCarteBounds
                                        Else
                                            mRect.Union(Items.GetCarteBounds)
                                        End If
                                    Catch ex As Exception
                                    End Try
                                Next
                                IsZoom = True
                            End If
                        Else
                            ' Without a selection, the whole layer's bounds are used. IA may also
                            ' be the map itself, which is a MyCoucheFactory too.
                            mRect = MyCouche.GetCarteBounds
                            IsZoom = True
                        End If
                        If Op.IsMessages Then onInfoLog(Op.GetMessages)
                    ElseIf Op.Args("X").IsInit And Op.Args("Y").IsInit And _
                    Op.Args("WIDTH").IsInit And Op.Args("HEIGHT").IsInit Then
                        ' X, Y, WIDTH and HEIGHT are taken as real-world coordinates and converted
                        ' to a picture-box rectangle before the shared zoom.
                        Dim LargeurLongitude As Double = Op.Args("X").GetNumber(0)
                        Dim HauteurLatitude As Double = Op.Args("Y").GetNumber(0)
                        Dim mWidth As Double = Op.Args("WIDTH").GetNumber(0)
                        Dim mHeight As Double = Op.Args("HEIGHT").GetNumber(0)
                        ' A zero or negative size is rejected here with a warning, and no zoom is
                        ' made.
                        If mWidth > 0 And mHeight > 0 Then
                            Dim RECTPTP As RectangleF = mCC.mCarte.GetBoundsPBoxFromReelCoordonnees(New MyRectangleF(LargeurLongitude, HauteurLatitude, mWidth, mHeight))
                            mRect = New MyRectangleF(RECTPTP.X, RECTPTP.Y, RECTPTP.Width, RECTPTP.Height)
                            IsZoom = True
                        Else
                            onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " & vbNewLine & "ATTENTION:" & vbTab & "vous devez spécifier les options WIDTH et HEIGHT > 0")
                        End If
                    ElseIf Op.Args("CENTREX").IsInit And Op.Args("CENTREY").IsInit And _
                    Op.Args("PCT").IsInit Then
                        Dim CENTREX As Double = Op.Args("CENTREX").GetNumber(0)
                        Dim CENTREY As Double = Op.Args("CENTREY").GetNumber(0)
                        ' PCT is a percentage of scale and defaults to 100 if it cannot be read.
                        Dim PCT As Integer = Op.Args("PCT").GetInteger(100)
                        Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                        ZOOM.ZoomToReel(CENTREX, CENTREY, PCT, False, False)
                        ZOOM.Dispose()
                    ElseIf Op.Args("CENTREX").IsInit And Op.Args("CENTREY").IsInit Then
                        Dim CENTREX As Double = Op.Args("CENTREX").GetNumber(0)
                        Dim CENTREY As Double = Op.Args("CENTREY").GetNumber(0)
                        ' Without PCT the current zoom is kept: a ZoomFactor of 1.5 gives PCT 150,
                        ' so the map is only recentred.
                        Dim PCT As Integer = mCC.mCarte.ZoomFactor * 100
                        Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                        ZOOM.ZoomToReel(CENTREX, CENTREY, PCT, False, False)
                        ZOOM.Dispose()
                    ElseIf Op.Args("LONGITUDE").IsInit And Op.Args("LATITUDE").IsInit And _
                    Op.Args("PCT").IsInit Then
                        Dim LONGITUDE As Double = Op.Args("LONGITUDE").GetNumber(0)
                        Dim LATITUDE As Double = Op.Args("LATITUDE").GetNumber(0)
                        Dim PCT As Integer = Op.Args("PCT").GetInteger(100)
                        Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                        ' This is the same call as the CENTREX branch, except that the fourth
                        ' argument is True when the centre is given as LONGITUDE and LATITUDE.
                        ZOOM.ZoomToReel(LONGITUDE, LATITUDE, PCT, True, False)
                        ZOOM.Dispose()
                    ElseIf Op.Args("LONGITUDE").IsInit And Op.Args("LATITUDE").IsInit Then
                        Dim LONGITUDE As Double = Op.Args("LONGITUDE").GetNumber(0)
                        Dim LATITUDE As Double = Op.Args("LATITUDE").GetNumber(0)
                        Dim PCT As Integer = mCC.mCarte.ZoomFactor * 100
                        Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                        ZOOM.ZoomToReel(LONGITUDE, LATITUDE, PCT, True, False)
                        ZOOM.Dispose()
                    ElseIf Op.Args("PCT").IsInit Then
                        Dim CoordonneesReellesCentre As MyTriPoint
                        ' With PCT alone, the centre is the middle of the picture box converted to
                        ' real coordinates. For an 800 x 600 map that is pixel (400, 300).
                        CoordonneesReellesCentre = mCC.mCarte.GetReelCoordonneesFromPTPBox(mCC.mCarte.mWidth / 2, mCC.mCarte.mHeight / 2)
                        Dim CENTREX As Double = CoordonneesReellesCentre.X
                        Dim CENTREY As Double = CoordonneesReellesCentre.Y
                        Dim PCT As Integer = Op.Args("PCT").GetInteger(100)
                        Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                        ZOOM.ZoomToReel(CENTREX, CENTREY, PCT, False, False)
                        ZOOM.Dispose()
                    Else
                        onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " & vbNewLine & "ATTENTION:" & vbTab & "vous devez spécifier les arguments" & vbNewLine & _
                    "ATTENTION:" & vbTab & "X, Y, WIDTH et HEIGHT ou" & vbNewLine & _
                    "ATTENTION:" & vbTab & "SELECTION ou" & vbNewLine & _
                    "ATTENTION:" & vbTab & "CENTREX, CENTREY et PCT ou" & vbNewLine & _
                    "ATTENTION:" & vbTab & "CENTREX, CENTREY ou" & vbNewLine & _
                    "ATTENTION:" & vbTab & "LONGITUDE, LATITUDE et PCT" & vbNewLine & _
                    "ATTENTION:" & vbTab & "LONGITUDE, LATITUDE")
                    End If
                Catch ex1 As MyErreurException
                    Throw ex1
                Catch ex1 As MyAttentionException
                    Throw ex1
                Catch ex As Exception
                    ' Errors from the zoom calls or from argument parsing end up here as a
                    ' warning, so the procedure is not interrupted.
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)

                Finally
                End Try
            End If
            If IsZoom Then
                ' This final check also covers an empty selection or bounds with no area. In that
                ' case a warning is logged instead of zooming.
                If mRect.Width > 0 And mRect.Height > 0 Then
                    Dim ZOOM As New MyZoom(mCC, MyZoom.ModeEnum.Zoom)
                    ZOOM.ZoomToPBox(mRect, True, False)
                    ZOOM.Dispose()
                    ' After a rectangle zoom, the container is put back in Normal edit mode. The
                    ' point-based branches do not change the mode.
                    mCC.Mode = Fonctions.ModificationMode.Normal
                Else
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option ZOOM")
                End If
            End If

        End Sub

#End Region

#Region "LABELCOUCHE"
        ''' <summary>
        ''' Sets the current layer's label to TEXTE. Leaving TEXTE out sets an empty label, because
        ''' the fallback here is "" rather than the current label.
        ''' </summary>
        Private Sub GestionLABELCOUCHE(ByVal Op As MyOption)

            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
            If IA Is Nothing Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)

            If Op.IsInit Then
                Try
                    IA.LabelCouche = Op.Args("TEXTE").GetString("")
                    If Op.IsMessages Then
                        onInfoLog(Op.GetMessages)
                    End If
                Catch ex1 As MyErreurException
                    Throw ex1
                Catch ex1 As MyAttentionException
                    Throw ex1
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option LABELCOUCHE, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                Finally
                End Try
            End If
        End Sub
#End Region

#Region "CALQUECOUCHE"
        ''' <summary>
        ''' Changes the order and visibility of a raster overlay in mCC.mCarte.ListeBMP. With
        ''' NOMCALQUE the overlay is found by its upper-cased name, and the current layer is not
        ''' needed. Without NOMCALQUE the overlay tied to the current layer is used, and only
        ''' visibility can change.
        ''' </summary>
        Private Sub GestionCALQUECOUCHE(ByVal Op As MyOption)

            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
            ' IA is required only when NOMCALQUE is absent.
            If IA Is Nothing And Not Op.Args("NOMCALQUE").IsInit Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)

            If Op.IsInit Then
                If Op.Args("NOMCALQUE").IsInit Then
                    ' Names are stored upper-case, so NOMCALQUE is upper-cased for the lookup and
                    ' for InsertOrder. An unknown name does nothing.
                    Dim CCal As MyBMPCalque = mCC.mCarte.ListeBMP.Item(Op.Args("NOMCALQUE").GetString("").ToUpper)
                    If Not CCal Is Nothing Then
                        If Op.Args("POSITION").IsInit Then
                            ' POSITION defaults to -1 when unreadable, which sends the overlay to
                            ' the first place.
                            Dim MyIndex As Integer = Op.Args("POSITION").GetInteger(-1)
                            ' POSITION is clamped to the list. With 4 overlays, 7 becomes 3 and -5
                            ' becomes 0.
                            If MyIndex > -1 And MyIndex < mCC.mCarte.ListeBMP.Count Then
                                mCC.mCarte.ListeBMP.InsertOrder(MyIndex, Op.Args("NOMCALQUE").GetString("").ToUpper)
                            ElseIf MyIndex <= -1 Then
                                mCC.mCarte.ListeBMP.InsertOrder(0, Op.Args("NOMCALQUE").GetString("").ToUpper)
                            ElseIf MyIndex >= mCC.mCarte.ListeBMP.Count Then
                                mCC.mCarte.ListeBMP.InsertOrder(mCC.mCarte.ListeBMP.Count - 1, Op.Args("NOMCALQUE").GetString("").ToUpper)
                            End If
                        End If
                        If Op.Args("OPACITE").IsInit Then
                            Dim mOpacite As Integer = Op.Args("OPACITE").GetInteger(0)
                        End If
                        ' VISIBLE is checked before NOTVISIBLE, so it wins if both are given.
                        ' Nothing is redrawn when the overlay is already in the asked state.
                        If Op.Args("VISIBLE").IsInit Then
                            If Not CCal.Visible Then
                                ' The overlay's RedrawChanged flag is saved and cleared while
                                ' Visible changes and the final bitmap is redrawn once. It is then
                                ' restored, so the flag ends as it was.
                                Dim OldRedrawChanged As Boolean = CCal.RedrawChanged
                                CCal.RedrawChanged = False
                                CCal.Visible = True
                                mCC.mCarte.RedrawBMPFinal()
                                CCal.RedrawChanged = OldRedrawChanged
                            End If
                        ElseIf Op.Args("NOTVISIBLE").IsInit Then
                            If CCal.Visible Then
                                Dim OldRedrawChanged As Boolean = CCal.RedrawChanged
                                CCal.RedrawChanged = False
                                CCal.Visible = False
                                mCC.mCarte.RedrawBMPFinal()
                                CCal.RedrawChanged = OldRedrawChanged
                            End If
                        End If
                    End If
                Else
                    ' Only this branch is wrapped in a Try. Failures in the NOMCALQUE branch
                    ' propagate to the caller unchanged.
                    Try
                        ' The overlay is looked up by the layer object IA itself, not by a name.
                        Dim CCal As MyBMPCalque = mCC.mCarte.ListeBMP.Item(IA)
                        If Not CCal Is Nothing Then
                            If Op.Args("VISIBLE").IsInit Then
                                If Not CCal.Visible Then
                                    Dim OldRedrawChanged As Boolean = CCal.RedrawChanged
                                    CCal.RedrawChanged = False
                                    CCal.Visible = True
                                    mCC.mCarte.RedrawBMPFinal()
                                    CCal.RedrawChanged = OldRedrawChanged
                                End If
                            ElseIf Op.Args("NOTVISIBLE").IsInit Then
                                If CCal.Visible Then
                                    Dim OldRedrawChanged As Boolean = CCal.RedrawChanged
                                    CCal.RedrawChanged = False
                                    CCal.Visible = False
                                    mCC.mCarte.RedrawBMPFinal()
                                    CCal.RedrawChanged = OldRedrawChanged
                                End If
                            End If
                        End If
                        If Op.IsMessages Then
                            onInfoLog(Op.GetMessages)
                        End If
                    Catch ex1 As MyErreurException
                        Throw ex1
                    Catch ex1 As MyAttentionException
                        Throw ex1
                    Catch ex As Exception
                        onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option CALQUECOUCHE, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                    Finally
                    End Try
                End If
            End If
        End Sub
#End Region

#Region "SetPlageZOOM"
        ''' <summary>
        ''' Sets the zoom range in which a layer is shown. With NOMCOUCHE it targets a raster layer
        ''' of mCC.mCarte.mRasters; otherwise it targets the current layer IA.
        ''' </summary>
        Private Sub GestionSETPLAGEZOOM(ByVal Op As MyOption)

            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
            If IA Is Nothing And Not Op.Args("NOMCOUCHE").IsInit Then Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)

            If Op.IsInit Then
                Try
                    ' INF defaults to 0 and SUP to 10000000, so an omitted bound leaves that side
                    ' effectively open.
                    Dim Inf As Integer = Op.Args("INF").GetInteger(0)
                    Dim Sup As Integer = Op.Args("SUP").GetInteger(10000000)
                    If Op.Args("NOMCOUCHE").IsInit Then
                        If mCC.mCarte.mRasters.CleExiste(Op.Args("NOMCOUCHE").GetString("")) Then
                            Dim Rasters As MyRasters = mCC.mCarte.mRasters.Item(Op.Args("NOMCOUCHE").GetString(""))
                            ' Raster limits are stored divided by 100, so INF 50 and SUP 400
                            ' become 0.5 and 4. Layer limits below are stored as given.
                            Rasters.ZoomLimiteInf = Inf / 100
                            Rasters.ZoomLimiteSup = Sup / 100
                        Else
                            ' An unknown raster name only logs a warning, and no limit is changed.
                            onInfoLogATTENTION("La couche de rasters " & Op.Args("NOMCOUCHE").GetString("") & " n'existe pas. Option SETPLAGEZOOM")
                        End If
                    Else
                        IA.ZoomLimiteInf = Inf
                        IA.ZoomLimiteSup = Sup
                    End If
                    If Op.IsMessages Then onInfoLog(Op.GetMessages)
                Catch ex1 As MyErreurException
                    Throw ex1
                Catch ex1 As MyAttentionException
                    Throw ex1
                Catch ex As Exception
                    onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option SETPLAGEZOOM, " & vbNewLine & "ATTENTION:" & vbTab & ex.Message)
                Finally
                End Try
            End If
        End Sub
#End Region

#Region "ENCART"
        ''' <summary>
        ''' LEGENDE sets the class legend of the current layer: its texts (Texte, TexteDeb,
        ''' TexteFin), orientation, anchor, style (Nom), font (TEXTE...) and position (Left, Top),
        ''' or hides it (Masquer). Arguments left out keep their values.
        ''' </summary>
        Private Sub GestionLEGENDE(ByVal Op As MyOption)
            ' The legend of the current layer's intervals is updated by the shared helper below.
            If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche n'est définie pour y associer une légende.", Op)
            SetLegendeFromOption(Me.IA.Intervals.mLegends, Op)
        End Sub

        ''' <summary>
        ''' Shared so that other procedures can apply the same LEGENDE arguments to any MyLegends.
        ''' Each argument that is left out falls back to the legend's current value.
        ''' </summary>
        Friend Shared Sub SetLegendeFromOption(ByVal L As Legendes.MyLegends, ByVal Op As MyOption)
            ' MASQUER is re-read on every call. Leaving it out shows a legend that was hidden, and
            ' giving it hides the legend and skips all other arguments.
            L.IsMasquer = Op.Args("MASQUER").IsInit
            If L.IsMasquer Then Exit Sub
            ' The three texts are set together. Each falls back to the legend's current macro text
            ' for that part.
            L.SetLegende(Op.Args("TEXTE").GetString(L.MacroTexte), Op.Args("TEXTEDEB").GetString(L.FirstMacroTexte), Op.Args("TEXTEFIN").GetString(L.LastMacroTexte))
            If Op.Args("ORIENTATION").IsInit Then [Enum].TryParse(Op.Args("ORIENTATION").GetString(""), True, L.Orientation)
            Dim A As AncreEnum
            ' ANCRE is parsed into a local, ignoring case, and assigned only on success. An
            ' unknown name leaves the anchor unchanged.
            If Op.Args("ANCRE").IsInit AndAlso [Enum].TryParse(Op.Args("ANCRE").GetString(""), True, A) Then L.Ancre = A
            ' A NOM that names no saved legend style is ignored silently. The style is loaded
            ' before the font and position so those arguments override the preset.
            If Op.Args("NOM").IsInit AndAlso Graph.MyLegend.NomExist(Op.Args("NOM").GetString("")) Then L.mLeg = Graph.MyLegend.Open(Op.Args("NOM").GetString(""))
            ' Font arguments prefixed with TEXTE are read on top of the current text settings of
            ' mLeg.
            L.mLeg.mT = MyTexte.GetTexteFromOption(Op, "TEXTE", L.mLeg.mT)
            ' LEFT and TOP each fall back to the current coordinate, so either can be moved alone.
            L.mLeg.mPosition = New Point(Op.Args("LEFT").GetInteger(L.mLeg.mPosition.X), Op.Args("TOP").GetInteger(L.mLeg.mPosition.Y))
            ' This pushes the new settings to the legend items; it must come after every property
            ' above is set.
            L.ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' LEGENDEDIAGRAMMES sets the legend of the current layer's diagrams, as the option of the
        ''' same name of PROC CARTE does.
        ''' </summary>
        Private Sub GestionLEGENDEDIAGRAMMES(ByVal Op As MyOption)
            ' The diagram legend of the current layer's graphs is edited directly. The flags
            ' MASQUER and ISIMBRIQUE are reset whenever they are absent.
            If Me.IA Is Nothing Then Throw New MyErreurException("Aucune couche n'est définie pour y associer une légende de diagrammes.", Op)
            Dim L As Couches.Diagrammes.MyGraphDiagrammeLegend = Me.IA.Graphs.GraphLegend
            L.IsMasquer = Op.Args("MASQUER").IsInit
            L.IsImbrique = Op.Args("ISIMBRIQUE").IsInit
            ' The values are stored separated by ";" but given with ",". For example, stored
            ' "10;20;30" is offered as "10,20,30" for the fallback, and VALEURS "5,15" is stored
            ' as "5;15".
            L.ListeValeurs = Op.Args("VALEURS").GetString(L.ListeValeurs.Replace(";", ",")).Replace(",", ";")
            ' The centre falls back to the current one through CInt, so a fractional centre is
            ' rounded, for example 12.6 to 13.
            L.CenterGraph = New PointF(Op.Args("CENTREX").GetInteger(CInt(L.CenterGraph.X)), Op.Args("CENTREY").GetInteger(CInt(L.CenterGraph.Y)))
        End Sub

        ''' <summary>
        ''' GRAPHIQUE ID = name FICHIER = chart.mmg X = Y = WIDTH = HEIGHT = puts a saved chart on
        ''' the map (X, Y its centre); ISTRANSPARENT with COLORTRANSPARENT makes a colour see-through;
        ''' SUPPRIMER removes it. A new chart starts at 300 x 200 in the middle of the map.
        ''' </summary>
        Private Sub GestionGRAPHIQUE(ByVal Op As MyOption)
            ' ID names the chart in the map's chart collection and is required; an empty ID throws
            ' a MyAttentionException.
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas ajouter de graphique.", Op)
            Dim Nom As String = Op.Args("ID").GetString("")
            If Nom = "" Then Throw New MyAttentionException("L'option GRAPHIQUE requiert l'argument ID.", Op)
            Dim Gs As Couches.Graphiques.MyGraphiques = mCC.mCarte.mGraphiques
            ' SUPPRIMER removes the chart and returns before any other argument is read.
            If Op.Args("SUPPRIMER").IsInit Then
                Gs.Remove(Nom)
                Exit Sub
            End If
            ' An existing chart is updated in place; otherwise a new one is created and added
            ' before it is configured.
            Dim G As Couches.Graphiques.MyGraphique = Gs(Nom)
            If G Is Nothing Then
                G = New Couches.Graphiques.MyGraphique
                G.ID = Nom
                G.Size = New Size(300, 200)
                ' A new chart is centred with integer division, so a 1001 x 700 map puts it at
                ' (500, 350).
                G.Position = New Point(mCC.mCarte.mWidth \ 2, mCC.mCarte.mHeight \ 2)
                Gs.Add(G)
            End If
            If Op.Args("FICHIER").IsInit Then
                ' The file name is resolved with the .mmg extension. It is stored on the chart
                ' before the existence check, which throws if the file is missing.
                G.Fichier = Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), ".mmg", False)
                If Not IO.File.Exists(G.Fichier) Then Throw New MyAttentionException("Le graphique " & Op.Args("FICHIER").GetString("") & " n'existe pas.", Op)
            End If
            ' X, Y, WIDTH and HEIGHT each keep the chart's current value when absent.
            G.Position = New Point(Op.Args("X").GetInteger(G.Position.X), Op.Args("Y").GetInteger(G.Position.Y))
            G.Size = New Size(Op.Args("WIDTH").GetInteger(G.Size.Width), Op.Args("HEIGHT").GetInteger(G.Size.Height))
            ' ISTRANSPARENT is reset on every call when absent, while COLORTRANSPARENT keeps its
            ' current colour.
            G.IsCouleurTransparent = Op.Args("ISTRANSPARENT").IsInit
            G.CouleurTransparent = Op.Args("COLORTRANSPARENT").GetColor(G.CouleurTransparent)
            ' Only this chart is redrawn, by its ID.
            mCC.mCarte.RedrawGraphiques(Nom)
        End Sub

        ''' <summary>
        ''' FICHES sets the information card shown on the map items: the card style of the preset
        ''' NOM, its title (TITRE), text (TEXTE), link (TEXTELIEN, LIEN), photo and size; the cards
        ''' are shown with ACTIVE and hidden with INACTIVE.
        ''' </summary>
        Private Sub GestionFICHES(ByVal Op As MyOption)
            ' The map's single card settings object onFiche is edited in place.
            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de fiches.", Op)
            Dim F As Couches.Divers.MyFiche = mCC.mCarte.onFiche
            If Op.Args("NOM").IsInit Then
                Dim P As Couches.Divers.MyFiche = Couches.Divers.MyFiche.Open(Op.Args("NOM").GetString(""))
                If P Is Nothing Then Throw New MyAttentionException("La fiche " & Op.Args("NOM").GetString("") & " n'existe pas.", Op)
                ' A preset given by NOM is copied first, so the later arguments override it. An
                ' unknown preset throws a MyAttentionException.
                F.GetProprietesFrom(P, False)
            End If
            F.Text = Op.Args("TITRE").GetString(F.Text)
            F.mMacroTexte = Op.Args("TEXTE").GetString(F.mMacroTexte)
            F.mLinkText = Op.Args("TEXTELIEN").GetString(F.mLinkText)
            F.mLinkValue = Op.Args("LIEN").GetString(F.mLinkValue)
            F.mPhoto = Op.Args("PHOTO").GetString(F.mPhoto)
            F.mSize = New Size(Op.Args("WIDTH").GetInteger(F.mSize.Width), Op.Args("HEIGHT").GetInteger(F.mSize.Height))
            ' If both ACTIVE and INACTIVE are given, INACTIVE wins because it is applied last.
            ' With neither, IsActive is unchanged.
            If Op.Args("ACTIVE").IsInit Then F.IsActive = True
            If Op.Args("INACTIVE").IsInit Then F.IsActive = False
        End Sub

        ''' <summary>
        ''' Creates or updates an inset map identified by ID in mCC.mCarte.mEncart. A new inset
        ''' copies the properties of the last inset in the list. Its centre may be given in real,
        ''' screen or longitude/latitude coordinates. The inset is added if new and then redrawn.
        ''' </summary>
        Private Sub GestionENCART(ByVal Op As MyOption)

            If mCC.mCarte Is Nothing Then Throw New MyErreurException("Aucun fond de carte n'est ouvert.", Op)
            Dim mEncarts As MyEncarts = mCC.mCarte.mEncart
            If Op.Args("ID").IsInit Then
                Dim mEncart As New MyEncart()
                ' The inset is found by its label. The New MyEncart made just above is replaced in
                ' both branches.
                If mEncarts.LibelleExiste(Op.Args("ID").GetString("")) Then
                    mEncart = mEncarts.ItemByLibelle(Op.Args("ID").GetString(""))
                Else
                    mEncart = New MyEncart()
                    ' A new inset starts from the settings of the last one in the collection, so
                    ' consecutive insets share their styling.
                    If mEncarts.Count > 0 Then
                        Dim LastCalque As MyEncart = mEncarts.Item(mEncarts.Count - 1)
                        mEncart.GetProprietesFrom(LastCalque)
                    End If
                End If

                ' The inset is linked to the current map before any coordinate conversion or
                ' redraw uses it.
                mEncart.oC = mCC.mCarte
                mEncart.mLibelle = Op.Args("ID").GetString("")
                ' An empty text defaults to the ID. LIBELLE below can still override it.
                If mEncart.mTexte.MacroTexte = "" Then mEncart.mTexte.MacroTexte = mEncart.mLibelle
                mEncart.mRapport = Op.Args("RAPPORT").GetNumber(mEncart.mRapport)
                ' CENTREX and CENTREY are read first as real coordinates. ISECRAN or ISLONGLAT
                ' then reinterpret them, with ISECRAN tested first.
                mEncart.Centre = New MyTriPoint(Op.Args("CENTREX").GetNumber(mEncart.Centre.X), Op.Args("CENTREY").GetNumber(mEncart.Centre.Y))
                If Op.Args("ISECRAN").IsInit Then
                    'Projection à partir des coordonnées à l'écran
                    mEncart.Centre = mCC.mCarte.GetReelCoordonneesFromPTPBox(mEncart.Centre.ToPointF)
                ElseIf Op.Args("ISLONGLAT").IsInit Then
                    '1er Cas : Ancre dans la Carte
                    If Not mCC.mCarte.Projection Is Nothing Then
                        ' Longitude and latitude need a map projection. The centre is first passed
                        ' through ConversionDistancesSortie with the projection's unit.
                        mEncart.Centre = MyDISTANCE.ConversionDistancesSortie(mEncart.Centre, mCC.mCarte.Projection.Unite)
                        Dim MyProjectionSource, MyProjection As IProjection
                        Dim MyProjectionCarte As New MyProjectionTransform
                        MyProjection = mCC.mCarte.Projection
                        ' The source is the projection with ID 1000, marked as longitude/latitude
                        ' coordinates. It is transformed to the map's own projection.
                        MyProjectionSource = GeoProjections.Declarations.Projections.ProjByID(1000)
                        MyProjectionSource.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                        MyProjectionCarte.ProjectionSource = MyProjectionSource
                        MyProjectionCarte.ProjectionDestination = MyProjection
                        Try
                            mEncart.Centre = MyProjectionCarte.Transform(mEncart.Centre)
                        Catch ex As Exception
                            onInfoLogATTENTION("Un problème de conversion Longitude / Latitude est survenu, vérifiez les valeurs saisies pour les arguments CENTREX et CENTREY de l'option SETENCART.")
                            ' On a failed conversion, or when no projection is set, the method
                            ' exits before the inset is added or redrawn.
                            Exit Sub
                        End Try
                    Else
                        onInfoLogATTENTION("Aucune projection n'est définie, vous ne pouvez pas utiliser les coordonnées Longitude / Latitude de l'option SETENCART.")
                        Exit Sub
                    End If
                End If
                ' Each screen bound falls back to the current value through CInt, so fractional
                ' bounds are rounded.
                mEncart.ScreenBounds = New MyRectangleF(Op.Args("X").GetInteger(CInt(mEncart.ScreenBounds.X)), Op.Args("Y").GetInteger(CInt(mEncart.ScreenBounds.Y)), Op.Args("WIDTH").GetInteger(CInt(mEncart.ScreenBounds.Width)), Op.Args("HEIGHT").GetInteger(CInt(mEncart.ScreenBounds.Height)))

                If Op.Args("TEXTE").IsInit Then
                    mEncart.mTexte.GetProprietesFromOpen(New MyTexte(Op.Args("ID").GetString("TEXTE")), False)
                End If

                ' LIBELLE replaces the text shown on the inset, and otherwise the current text is
                ' kept.
                mEncart.mTexte.MacroTexte = Op.Args("LIBELLE").GetString(mEncart.mTexte.MacroTexte)

                ' These two flags and the shape are reset on every call. Leaving ISMASQUEORIGINE,
                ' ISMASQUEDESTINATION or ISELLIPSE out clears them to off and Rectangle.
                mEncart.IsBackOrigine = Op.Args("ISMASQUEORIGINE").IsInit
                mEncart.IsBackEncart = Op.Args("ISMASQUEDESTINATION").IsInit
                mEncart.Forme = MyEncart.TypeBackground.Rectangle
                If Op.Args("ISELLIPSE").IsInit Then mEncart.Forme = MyEncart.TypeBackground.Ellipse
                ' Background settings prefixed MASQUEORIGINE and MASQUEDESTINATION are read on top
                ' of the current backgrounds.
                mEncart.BackOrigine = MyBackground.GetFromOption(Op, "MASQUEORIGINE", mEncart.BackOrigine, True)
                mEncart.BackEncart = MyBackground.GetFromOption(Op, "MASQUEDESTINATION", mEncart.BackEncart, True)
                If Op.Args("ANCRE").IsInit Then
                    Dim strAncre As String = Op.Args("ANCRE").GetString("Flottant")
                    ' Here ANCRE is parsed with case sensitivity. On failure, the warning reports
                    ' the value Ancre holds after the failed parse.
                    If Not [Enum].TryParse(strAncre, mEncart.Ancre) Then
                        onInfoLogATTENTION("Mauvaise valeurs pour l'argument ANCRE de l'option ENCART")
                        onInfoLogATTENTION("La valeur " & mEncart.Ancre.ToString & " a été utilisée")
                    End If
                End If
                ' The inset is added only if new; an existing one was edited in place.
                If Not mEncarts.LibelleExiste(mEncart.mLibelle) Then
                    mEncarts.Add(mEncart)
                End If
                ' The inset is redrawn whether it is new or updated.
                mEncart.Redraw()
            Else
                ' Without ID nothing is changed and only a warning is logged.
                onInfoLogATTENTION("Vous devez définir l'argument ID avec l'option SETENCART.")
            End If
        End Sub
#End Region

#End Region

#Region "Functions"

        ''' <summary>
        ''' Resolves which layer an option targets from the first present argument, in the order
        ''' COUCHE, CARTE, POLYGONE, RESEAU, POINT, FLUX, CERCLE. With none of them it falls back to
        ''' the map, which is also a MyCoucheFactory.
        ''' </summary>
        Private Function GetCoucheFactory(ByVal Op As MyOption) As MyCoucheFactory
            If Op.Args("COUCHE").IsInit Then
                ' The value CARTE, in any case, selects the map itself. Any other value is
                ' upper-cased and looked up in the map's layer list.
                If Op.Args("COUCHE").GetString("").ToUpper = "CARTE" Then
                    Return mCC.mCarte
                Else
                    Return mCC.mCarte.mListeCouches.Item(Op.Args("COUCHE").GetString("").ToUpper)
                End If
            ElseIf Op.Args("CARTE").IsInit Then
                Return mCC.mCarte
            ElseIf Op.Args("POLYGONE").IsInit Then
                Return mCC.mCarte.mListeCouches.Item(Op.Args("POLYGONE").GetString("").ToUpper)
            ElseIf Op.Args("RESEAU").IsInit Then
                Return mCC.mCarte.mListeCouches.Item(Op.Args("RESEAU").GetString("").ToUpper)
            ElseIf Op.Args("POINT").IsInit Then
                Return mCC.mCarte.mListeCouches.Item(Op.Args("POINT").GetString("").ToUpper)
            ElseIf Op.Args("FLUX").IsInit Then
                Return mCC.mCarte.mListeCouches.Item(Op.Args("FLUX").GetString("").ToUpper)
            ElseIf Op.Args("CERCLE").IsInit Then
                Return mCC.mCarte.mListeCouches.Item(Op.Args("CERCLE").GetString("").ToUpper)
            Else
                Return mCC.mCarte
            End If
        End Function
#End Region

#Region "Events"

        Protected Sub onCarteProducted_(ByVal GR As CartesControl)
            RaiseEvent CarteProducted(GR)
        End Sub

        ''' <summary>
        ''' Warning lines get the prefix "ATTENTION:" and a tab, the format the option handlers use
        ''' for recoverable problems.
        ''' </summary>
        Protected Sub onInfoLogATTENTION(ByVal Info As String)
            RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
        End Sub

        ''' <summary>
        ''' Note lines get the prefix "NOTE:" and a tab.
        ''' </summary>
        Protected Sub onInfoLogNOTE(ByVal Info As String)
            RaiseEvent InfoLog("NOTE:" & vbTab & Info)
        End Sub

        ''' <summary>
        ''' The text is raised unchanged, as for the echoed option messages.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

        ''' <summary>
        ''' Raises Compile with the given code and flags for a listener to handle.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub

        ''' <summary>
        ''' Forwards a status panel message to the container for its current map, always in Normal
        ''' data mode.
        ''' </summary>
        Public Sub onAffichePanel(ByVal Index As Short, ByVal Info As String)
            mCC.onAffichePanel(mCC.Carte, Index, Info, ModeDonneesPanel.Normal)
        End Sub

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' The map is disposed before mCC, which is disposed unconditionally.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not mCC.mCarte Is Nothing Then mCC.mCarte.Dispose()
            mCC.Dispose()
        End Sub

#End Region

#Region "Excep"

        ''' <summary>
        ''' Raised for conditions that stop the procedure, such as no open map or no selected layer;
        ''' the handlers' catch blocks rethrow it.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception

            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            ''' <summary>
            ''' This builds a three-line message, each line prefixed "ERREUR:" and a tab. The lines
            ''' give the option name with a notice that processing stops, then the message, then the
            ''' option's text.
            ''' </summary>
            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message & vbNewLine & "ERREUR:" & vbTab & Op.ToString)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub

        End Class

        Partial Private Class MyAttentionException
            Inherits Exception

            ''' <summary>
            ''' Raised for problems in a single option, such as a missing ID or file. The handlers
            ''' rethrow it instead of turning it into a log line.
            ''' </summary>
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

        End Class
#End Region

    End Class
End Namespace
