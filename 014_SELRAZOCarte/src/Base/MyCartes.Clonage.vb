' Clones a map collection in several depths, answers hit-tests that tell which legend, report or
' sub-map lies under a pixel, draws the banner text, and supplies the options, thumbnails and row
' geometry of the map's layer menu. The clone methods start from the base-class clone and then
' copy or re-clone each attached part. Parts that point back to their map are re-pointed at the
' new copy, so edits on the copy never reach the source. Dispose releases bitmaps and handlers
' through DisposeBMP before clearing the sub-collections and the cartes themselves.
#Region "Imports"

Imports System.IO
Imports Selrazo.Utilities
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Geo

#End Region

Namespace Base

    Partial Public Class MyCartes
        Inherits MyCoucheFactory
        Implements Selrazo.Carte.Base.Divers.ICalque, Selrazo.Carte.Base.Divers.IDrawable, Selrazo.Utilities.Tableaux.ITableauAble, Selrazo.Carte.Base.Divers.ICarte

#Region "Calques sur la carte"

        ''' <summary>
        ''' Draws TexteBandeauIGN in a band 30 pixels in from the right edge (vertical) or the
        ''' bottom edge (horizontal), centred along that edge by the measured text width. For
        ''' example, with mHeight = 600 and a text 200 wide, the vertical band starts at y = 200 and
        ''' is rotated 90 degrees so the text runs downward. With any other orientation the matrix
        ''' stays identity and the text lands at the top-left corner.
        ''' </summary>
        Friend Sub DrawBandeauIGN(ByVal g As Graphics)
            Dim B As SolidBrush
            Dim SF As StringFormat
            Dim S As SizeF = g.MeasureString(TexteBandeauIGN, PoliceBandeauIGN)
            Dim R As New RectangleF(0, 0, S.Width, S.Height)
            ' The graphics state is saved here and restored at the end, so the translation,
            ' rotation and anti-aliasing set below do not leak into whatever the caller draws
            ' next.
            Dim Oldgrs As Drawing2D.GraphicsState = g.Save()
            Dim myMatrix As New Drawing2D.Matrix()
            If OrientationBandeau = Fonctions.Orientation.Vertical Then
                myMatrix.Translate(mWidth - 30, (mHeight - S.Width) / 2)
                myMatrix.Rotate(90)
            ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
                myMatrix.Translate((mWidth - S.Width) / 2, mHeight - 30)
            End If
            g.MultiplyTransform(myMatrix)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            SF = New StringFormat()
            SF.Alignment = StringAlignment.Near
            SF.LineAlignment = StringAlignment.Center
            B = New SolidBrush(CouleurBandeauIGN)
            g.DrawString(TexteBandeauIGN, PoliceBandeauIGN, B, R, SF)
            B.Dispose()
            SF.Dispose()
            myMatrix.Dispose()
            g.Restore(Oldgrs)
        End Sub


        Friend Sub DrawContourOnly(ByVal g As Graphics)
            Dim C As MyCarte
            ' Delegates to each carte in collection order, so every sub-map outlines itself on the
            ' same Graphics.
            For Each C In Me
                C.DrawContourOnly(g)
            Next
        End Sub

        ''' <summary>
        ''' Converts the pixel to real-world coordinates, asks the quad-tree for the objects
        ''' covering that point, and returns the Row of the first hit. When the query is empty the
        ''' loop body never runs and the result is -1.
        ''' </summary>
        Public Function GetCarteIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            Dim MyLocalPoint As Selrazo.Parseur.GeoProjections.MyTriPoint = GetReelCoordonneesFromPTPBox(x, y)
            Dim N As List(Of Selrazo.Parseur.GeoProjections.IQuadObject) = TreeQuadIndex.Query(MyLocalPoint)
            Dim C As Integer
            For C = 0 To N.Count - 1
                Return N.Item(C).Row
            Next
            Return -1
        End Function

#End Region

#Region "Identifie la zone de la légende qu'on survole"

        ''' <summary>
        ''' Each IsOn* test below returns True only when every guard passes; in any other case the
        ''' function falls through and returns the Boolean default False. This one needs a factory
        ''' with at least one interval and a hit on the interval legend.
        ''' </summary>
        Public Function IsOnLegendeAnalyse(ByVal IA As Couches.MyCoucheFactory, ByVal x As Integer, ByVal y As Integer) As Boolean
            If IA IsNot Nothing AndAlso IA.Intervals IsNot Nothing Then
                If IA.Intervals.Count > 0 Then
                    If IA.Intervals.mLegends.IsOnObject(x, y) Then
                        Return True
                    End If
                End If
            End If
        End Function

        Public Function IsOnLegendeDiagrammes(ByVal IA As Couches.MyCoucheFactory, ByVal x As Integer, ByVal y As Integer) As Boolean
            If IA IsNot Nothing AndAlso IA.Graphs IsNot Nothing Then
                ' The guard looks at the diagram legend count, but the hit itself is tested
                ' against the legend object of that same Graphs instance.
                If IA.Graphs.Legend.Count <> 0 Then
                    If IA.Graphs.Legend.IsOnObject(x, y) Then
                        Return True
                    End If
                End If
            End If
        End Function

        Public Function IsOnLegendeGraphDiagramme(ByVal IA As Couches.MyCoucheFactory, ByVal x As Integer, ByVal y As Integer) As Boolean
            If IA IsNot Nothing AndAlso IA.Graphs IsNot Nothing Then
                ' Uses the same count guard as IsOnLegendeDiagrammes, but tests the point against
                ' the graph legend area (GraphLegend.IsOnGraph) instead of the legend items.
                If IA.Graphs.Legend.Count <> 0 Then
                    If IA.Graphs.GraphLegend.IsOnGraph(x, y) Then
                        Return True
                    End If
                End If
            End If
        End Function

        Public Function IsOnLegendeGraph(ByVal IA As Couches.MyCoucheFactory, ByVal x As Integer, ByVal y As Integer) As Boolean
            If IA IsNot Nothing AndAlso IA.Intervals IsNot Nothing Then
                If IA.Intervals.Count > 0 Then
                    ' The interval graph legend counts only while it is displayed, so a hidden
                    ' graph never captures the pointer even though its area may still contain the
                    ' point.
                    If IA.Intervals.mGraphLegend.IsAffiche Then
                        If IA.Intervals.IsOnGraph(x, y) Then
                            Return True
                        End If
                    End If
                End If
            End If
        End Function

        Public Function IsOnRapport(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' Statistical reports are tested before the reports held by the layer list; the first
            ' hit returns True, and no hit at all gives False.
            For Each R As Carte.Couches.Rapports.MyRapportStatistique In RapportStatistiques
                If R.IsOnRapport(x, y) Then
                    Return True
                End If
            Next
            If mListeCouches.IsOnRapport(x, y) Then Return True
        End Function

        Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As Carte.Couches.Rapports.MyRapportStatistique
            ' Layer-list reports take priority here, the reverse of the order in IsOnRapport; when
            ' no layer report is hit, the result is whatever RapportStatistiques.GetRapport
            ' returns for the point.
            If mListeCouches.IsOnRapport(x, y) Then
                Return mListeCouches.GetRapport(x, y)
            End If
            Return RapportStatistiques.GetRapport(x, y)
        End Function

        Public Function IsOnLegendeCouches(ByVal IA As Couches.MyCoucheFactory, ByVal x As Integer, ByVal y As Integer) As Boolean
            ' IA is only checked for Nothing; the hit test itself runs on the layer-list legend of
            ' this map.
            If mListeCouches.Legende.Count <> 0 AndAlso IA IsNot Nothing Then
                If mListeCouches.Legende.IsOnObject(x, y) Then
                    Return True
                End If
            End If
        End Function


        Public Function IsOnLegendeIcones(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' Icon legend hit test: an empty legend never reports a hit.
            If mIcones.mLegend.Count <> 0 Then
                If mIcones.mLegend.IsOnObject(x, y) Then
                    Return True
                End If
            End If
        End Function

#End Region

#Region "Clonage"

        ''' <summary>
        ''' Builds a new polygon layer from the cartes of this map and registers it in the layer
        ''' list under a unique group name. For example, a source file "communes.msh" gives the
        ''' group "COMMUNES", which GetFreeGroupe then adjusts as needed before Add. The file name
        ''' must contain a dot; without one, LastIndexOf returns -1 and Substring throws.
        ''' </summary>
        Public Function CloneToPolygones() As Couches.MyPolygones
            Dim MyNewLayer As MyCoucheFactory = MyCoucheFactory.GetNewCouche(Fonctions.TypeDeParent.Polygone)
            ' SetCloneBase must run before the FileInfo line, because the group name is taken from
            ' the new layer's FichierSourceMSH, which is read right after it.
            Me.SetCloneBase(MyNewLayer)
            Dim mInfo As New FileInfo(MyNewLayer.FichierSourceMSH)
            Dim Groupe As String = mInfo.Name.Substring(0, mInfo.Name.LastIndexOf(".")).ToUpper
            Groupe = mListeCouches.GetFreeGroupe(Groupe)
            mListeCouches.Add(Groupe, MyNewLayer)
            ' Labels of this map are moved to the new layer once at map level here, and again per
            ' polygon inside the loop.
            mEtiquettes.ChangeParent(Me, MyNewLayer)
            Dim MyCarte As MyCarte, MyPoly As Couches.MyPolygone
            ' Each carte becomes one polygon whose Parent and labels are pointed at the new layer
            ' before it is added, so the layer owns every polygon it holds.
            For Each MyCarte In Me
                MyPoly = MyCarte.CloneToPolygone
                MyPoly.Parent = MyNewLayer
                MyPoly.Etiquettes.ChangeParent(Me, MyNewLayer)
                MyNewLayer.Add(MyPoly)
            Next
            ' A value index of -1 means no variable is displayed, and the layer keeps its default
            ' rendering.
            If MyNewLayer.ValeurIndex > -1 Then
                'premier cas : on est en column : c'est le plus facile
                Dim MyVariable As Parseur.MyVariable = MyNewLayer.TableSELRAZO.VariablesAttributs()(MyNewLayer.ValeurIndex)
                If MyVariable IsNot Nothing Then
                    ' The variable exists in the table, so the existing discretisation is
                    ' reapplied: categories for categorical values, intervals otherwise. The
                    ' SansRedraw variants leave any redraw to the caller.
                    If MyNewLayer.ValueType = Fonctions.TypeValeur.Categorielle Then
                        MyNewLayer.AppliquerCategoriesSansRedraw()
                    Else
                        MyNewLayer.AppliquerIntervallesSansRedraw()
                    End If
                Else
                    'les données de cette carte ne viennent pas de MessIdee
                    'on change donc la valeur du collège pour positionner la variable sur la nouvelle valeur.
                    If MyNewLayer.ValueType = Fonctions.TypeValeur.Categorielle Then
                        ' No variable was found at that index, so the category or value index is
                        ' set from this map's own ValeurIndex.
                        MyNewLayer.SetCategorieIndex(ValeurIndex)
                    Else
                        MyNewLayer.SetValeurIndex(ValeurIndex)
                    End If
                End If
            End If
            Return CType(MyNewLayer, MyPolygones)
        End Function


        ''' <summary>
        ''' Full clone: copies everything except the spatial index, then has the copy load its own
        ''' index through LoadAsyncSpatialIndex.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements Selrazo.Carte.Base.Divers.ICarte.Clone
            Dim NewObj As MyCartes
            NewObj = CloneSansSpatialIndex()
            NewObj.LoadAsyncSpatialIndex()
            Return NewObj
        End Function

        ''' <summary>
        ''' IsSpatialIndex = False returns the copy with no spatial index at all. With True, IsAsync
        ''' picks between LoadAsyncSpatialIndex and ReBuildSpatialIndexAsync.
        ''' </summary>
        Public Overloads Function Clone(ByVal IsSpatialIndex As Boolean, ByVal IsAsync As Boolean) As Object Implements Selrazo.Carte.Base.Divers.ICarte.Clone
            Dim NewObj As MyCartes
            NewObj = CloneSansSpatialIndex()
            If IsSpatialIndex Then
                If IsAsync Then
                    NewObj.LoadAsyncSpatialIndex()
                Else
                    NewObj.ReBuildSpatialIndexAsync()
                End If

            End If
            Return NewObj
        End Function

        ''' <summary>
        ''' Clone une partie de la carte.
        ''' </summary>
        ''' <remarks>la table SELRAZO n'est pas clonée. Utiliser le spatialIndex de la carte mère.</remarks>
        Public Function CloneOpenRaster() As MyCartes
            Dim NewObj As MyCartes
            'on appel directement la fonction de la classe de base
            NewObj = MyBase.Clone
            NewObj.mWidth = mWidth
            NewObj.mHeight = mHeight

            NewObj.mOpenRaster = CType(mOpenRaster.Clone(), Carte.Couches.Rasters.MyOpenRaster)
            ' The cloned raster is re-parented to the new map, so its drawing and size follow the
            ' copy, not the source.
            NewObj.mOpenRaster.SetParentCarte(NewObj)

            NewObj.LibelleCarte = Me.LibelleCarte
            NewObj.LabelValeur = Me.LabelValeur
            NewObj.NiveauCarte = Me.NiveauCarte
            NewObj.NiveauDetail = Me.NiveauDetail
            NewObj.IDCarte = Me.IDCarte
            NewObj.mBackGround = CType(mBackGround.Clone, Divers.MyCadreBackground)
            NewObj.mIsComplet = Me.mIsComplet
            NewObj.mIsEvaluation = Me.mIsEvaluation
            NewObj.mIsExpire = mIsExpire
            NewObj.OrigineBounds = CType(OrigineBounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.Bounds = CType(Bounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.mTransform = CType(mTransform.Clone, Carte.Base.Transformations.MyTransforms)
            ' mCadreDessin is assigned directly rather than through Clone, unlike the fields above
            ' it; the same holds in the other clone methods.
            NewObj.mCadreDessin = mCadreDessin
            Return NewObj
        End Function


        ''' <summary>
        ''' Deep copy used by both Clone overloads. Each sub-collection is cloned, and any part
        ''' holding a back-reference (SetParentCarte, oC, SetParent) is re-pointed at NewObj
        ''' immediately after cloning.
        ''' </summary>
        Public Function CloneSansSpatialIndex() As MyCartes
            Dim NewObj As MyCartes
            'on appel directement la fonction de la classe de base
            NewObj = MyBase.Clone

            NewObj.onFiche = CType(onFiche.Clone, Couches.Divers.MyFiche)
            NewObj.mIsUndoRedoPossible = Me.mIsUndoRedoPossible
            NewObj.mIsochrone = CType(mIsochrone.Clone, Carte.Couches.Isochrones.MyIsochrones)
            NewObj.mTitre2 = CType(mTitre2.Clone, Carte.Couches.Titres.MyTitre2s)
            NewObj.mImages = CType(mImages.Clone, Carte.Couches.Images.MyImages)

            NewObj.mListeCouches = CType(mListeCouches.Clone, Carte.Couches.MyListeCouches)
            ' Without this call the cloned layer list would still report to the source map.
            NewObj.mListeCouches.SetParentCarte(NewObj)

            NewObj.mEncart = CType(mEncart.Clone, Carte.Couches.Duplication.MyEncarts)
            NewObj.mEncart.SetParentCarte(NewObj)

            NewObj.mObjets = CType(mObjets.Clone, Carte.Couches.Objets.MyGroupesObjets)
            NewObj.mFlecheNord = CType(mFlecheNord.Clone, Carte.Couches.Geo.MyFlecheNord)
            NewObj.mFlecheNord.oC = NewObj
            NewObj.mEchelle = CType(mEchelle.Clone, Carte.Couches.Geo.MyEchelle)
            NewObj.mEchelle.oC = NewObj

            NewObj.mDockManager = CType(mDockManager.Clone, Carte.Base.Divers.MyDockManager)
            NewObj.mDockManager.oC = NewObj
            NewObj.mRasters = CType(mRasters.Clone, Carte.Couches.Rasters.MyGroupesRasters)
            NewObj.mRasters.SetParentCarte(NewObj)

            NewObj.mOpenRaster = CType(mOpenRaster.Clone(), Carte.Couches.Rasters.MyOpenRaster)
            NewObj.mOpenRaster.SetParentCarte(NewObj)

            NewObj.mIcones = CType(mIcones.Clone, Carte.Couches.Icones.MyIcones)
            NewObj.mMeridiens = CType(mMeridiens.Clone, Carte.Couches.Geo.MyMeridiens)
            NewObj.mParalleles = CType(mParalleles.Clone, Carte.Couches.Geo.MyParalleles)
            NewObj.mGlobe = CType(mGlobe.Clone, Carte.Couches.Geo.MyGlobe)
            NewObj.mCarte3D = CType(mCarte3D.Clone, Carte.Couches.Carte3D.MyCarte3D)
            NewObj.mTableaux = CType(mTableaux.Clone, Utilities.Tableaux.MyTableaux)
            Dim i As Integer
            ' Fiches are appended one clone at a time to the new map's own mFiches list.
            For i = 0 To mFiches.Count - 1
                NewObj.mFiches.Add(CType(mFiches(i).Clone, Carte.Couches.Divers.MyFiche))
            Next
            ' An existing calque list is cloned and its AddCalque and RemoveCalque events are
            ' wired to the copy's ChangeCalque, so changes on the copy notify the copy. With no
            ' list, the copy builds fresh calques instead.
            If ListeBMP IsNot Nothing Then
                NewObj.ListeBMP = CType(ListeBMP.Clone, Carte.Base.Divers.MyBMPCalques)
                NewObj.ListeBMP.SetParent(NewObj)
                AddHandler NewObj.ListeBMP.AddCalque, AddressOf NewObj.ChangeCalque
                AddHandler NewObj.ListeBMP.RemoveCalque, AddressOf NewObj.ChangeCalque
            Else
                NewObj.InitialiseCalques(True)
            End If

            NewObj.mWidth = Me.mWidth
            NewObj.mHeight = Me.mHeight
            NewObj.IsBandeauIGN = IsBandeauIGN
            NewObj.TexteBandeauIGN = TexteBandeauIGN
            NewObj.OrientationBandeau = OrientationBandeau
            ' The banner font is cloned rather than shared, so disposing one map's font leaves the
            ' other map's font intact.
            NewObj.PoliceBandeauIGN = CType(PoliceBandeauIGN.Clone(), Font)
            NewObj.CouleurBandeauIGN = CouleurBandeauIGN
            NewObj.LibelleCarte = Me.LibelleCarte
            NewObj.LabelValeur = Me.LabelValeur
            NewObj.NiveauCarte = Me.NiveauCarte
            NewObj.NiveauDetail = Me.NiveauDetail
            NewObj.IDCarte = Me.IDCarte

            Dim C As MyCarte

            ' Cartes are added with False, and the ID index is built once after the loop, over the
            ' complete set of cartes.
            For Each C In Me
                NewObj.Add(CType(C.Clone, MyCarte), False)
            Next
            NewObj.ConstruitIDIndex()

            NewObj.mBackGround = CType(mBackGround.Clone, Divers.MyCadreBackground)
            NewObj.mIsComplet = Me.mIsComplet
            NewObj.mIsEvaluation = Me.mIsEvaluation
            NewObj.mIsExpire = mIsExpire
            NewObj.OrigineBounds = CType(OrigineBounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.Bounds = CType(Bounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.mTransform = CType(mTransform.Clone, Carte.Base.Transformations.MyTransforms)
            ' Labels are cloned after the cartes are added and indexed, then bound to the new map
            ' through GetParentObjetFrom.
            NewObj.mEtiquettes = CType(mEtiquettes.Clone, Carte.Couches.MyEtiquettes)
            NewObj.mEtiquettes.GetParentObjetFrom(NewObj, False)
            NewObj.mCadreDessin = mCadreDessin
            Return NewObj
        End Function

        ''' <summary>
        ''' Renvoie une carte avec les cartes clonées mais pas leurs points.
        ''' </summary>
        Public Function CloneOnlyCartesSansPts() As MyCartes
            ' Starts from the base clone like the others, but each carte comes from its own
            ' CloneOnlyCartesSansPts, and no layers, rasters or other sub-collections are copied.
            Dim NewObj As MyCartes
            NewObj = MyBase.Clone

            NewObj.mWidth = Me.mWidth
            NewObj.mHeight = Me.mHeight
            NewObj.LibelleCarte = Me.LibelleCarte
            NewObj.LabelValeur = Me.LabelValeur
            NewObj.NiveauCarte = Me.NiveauCarte
            NewObj.NiveauDetail = Me.NiveauDetail
            NewObj.IDCarte = Me.IDCarte
            Dim C As MyCarte
            'on rajoute maintenant les cartes
            For Each C In Me
                ' Same pattern as the full clone: add without the per-item step, then build the ID
                ' index once at the end.
                NewObj.Add(C.CloneOnlyCartesSansPts, False)
            Next
            NewObj.ConstruitIDIndex()

            NewObj.mBackGround = CType(mBackGround.Clone, Divers.MyCadreBackground)
            NewObj.mIsComplet = Me.mIsComplet
            NewObj.mIsEvaluation = Me.mIsEvaluation
            NewObj.mIsExpire = mIsExpire
            NewObj.OrigineBounds = CType(OrigineBounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.Bounds = CType(Bounds.Clone, Parseur.GeoProjections.MyRectangleF)
            NewObj.mTransform = CType(mTransform.Clone, Carte.Base.Transformations.MyTransforms)
            NewObj.mEtiquettes = CType(mEtiquettes.Clone, Carte.Couches.MyEtiquettes)
            NewObj.mEtiquettes.GetParentObjetFrom(NewObj, False)
            NewObj.mCadreDessin = mCadreDessin
            Return NewObj
        End Function


        ''' <summary>
        ''' Releases the bitmaps and fiches, then detaches this map's ChangeCalque handlers from
        ''' ListeBMP. ListeBMP must be non-null here, since DisposeTHUMB and RemoveHandler both use
        ''' it.
        ''' </summary>
        Public Sub DisposeBMP()
            DisposeTHUMB()
            RemoveHandler ListeBMP.AddCalque, AddressOf ChangeCalque
            RemoveHandler ListeBMP.RemoveCalque, AddressOf ChangeCalque
        End Sub

        Private Sub EffaceImageTemporaires()
            ListeBMP.EffaceImageTemporaires()
        End Sub

        ''' <summary>
        ''' Disposes the calque list, the final composite bitmap if present, and every fiche, then
        ''' empties the fiche list so no disposed fiche stays reachable from it.
        ''' </summary>
        Private Sub DisposeTHUMB()
            Dim i As Integer
            ListeBMP.Dispose()
            If BMPFinal IsNot Nothing Then BMPFinal.Dispose()
            For i = 0 To mFiches.Count - 1
                mFiches.Item(i).Dispose()
            Next
            mFiches.Clear()
        End Sub

        ''' <summary>
        ''' Teardown order: bitmaps and handlers first, then layers, graphs, intervals and reports,
        ''' then the sub-collections, the cartes, the control reset, the variables and the table.
        ''' Any exception skips the remaining steps and is discarded by the empty Catch.
        ''' </summary>
        Public Overrides Sub Dispose() Implements IDisposable.Dispose
            Try
                DisposeBMP()
                mListeCouches.Dispose()
                Graphs.Dispose()
                Intervals.Dispose()
                RapportStatistiques.Dispose()
                mGraphiques.Clear()
                mTableaux.Clear()
                mEncart.Clear()
                mIsochrone.Clear()
                mDockManager.Clear()
                mEtiquettes.Clear()
                If mImages IsNot Nothing Then mImages.Dispose()
                Dim C As MyCarte

                'on enlève les cellules
                For Each C In Me
                    ' Each carte is disposed before Clear empties the collection.
                    C.Dispose()
                    C = Nothing
                Next

                If CarteControl IsNot Nothing Then
                    CarteControl.Reset()
                End If

                Variables.Dispose()
                If TableSELRAZO IsNot Nothing Then
                    TableSELRAZO.CloseTable()
                End If
                Clear()
                GC.Collect()
            Catch ex As Exception
            End Try
        End Sub

#End Region

#Region "Calque Interface"

        ''' <summary>
        ''' Menu size for this calque. It must match the cases handled in CalqueOptionName,
        ''' CalqueSetOption and CalqueOptionVignette, which each cover indices 0 to 10.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Divers.ICalque.CalqueNbOption
            Return 11
        End Function

        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    ' The opacity entry shows the current percentage in its label, so the text
                    ' changes with mOpacite.
                    Return "Opacité (" & mOpacite.ToString() & " %)"
                Case 1
                    Return "Intérieur"
                Case 2
                    Return "Bordures"
                Case 3
                    Return "Etiquettes"
                Case 4
                    Return "Diagrammes"
                Case 5
                    Return "Discrétisation"
                Case 6
                    Return "Légendes"
                Case 7
                    Return "Icônes"
                Case 8
                    Return "Trier"
                Case 9
                    Return "Modifier le dessin"
                Case 10
                    Return "Nouveau polygone"
                Case Else
                    ' Indices outside 0 to 10 give an empty label.
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' The setters used in cases 0, 1, 2 and 6 return True only when the user changed
        ''' something. Only then are the affected parts redrawn, followed by the final composite and
        ''' the control refresh.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If SetOpacite() Then
                        RedrawBMPFinal()
                        Invalidate()
                    End If
                Case 1
                    ' Interior changes also redraw symbols, which sit on top of the interior,
                    ' before the composite is rebuilt.
                    If Back.SetInterieurSimple() Then
                        ChangeProprietesItemsInterieur()
                        RedrawInterieur()
                        RedrawSymboles()
                        RedrawBMPFinal()
                        Invalidate()
                    End If
                Case 2
                    If Back.Bord.SetBordureSimple() Then
                        ChangeProprietesItemsBordures()
                        RedrawContours()
                        RedrawBMPFinal()
                        Invalidate()
                    End If
                Case 3
                    SetEtiquettes(True)
                Case 4
                    SetDiagrammes(Graphs.TypeGraph)
                Case 5
                    CType(Me, Divers.IDiscretisable).SetClasseQuartile()
                Case 6
                    Dim d As Divers.IDiscretisable = CType(Me, Divers.IDiscretisable)
                    If d.Intervals.SetLegende() Then
                        RedrawLegende()
                        RedrawBMPFinal()
                        Invalidate()
                    End If
                Case 7
                    CarteControl.DessinIcones()
                Case 8
                    TriMSH()
                Case 9
                    ModifyItem()
                Case 10
                    AddNewItem()
            End Select

        End Sub


        ''' <summary>
        ''' Returns a W x H thumbnail for the given menu entry on a transparent background, drawn
        ''' into a rectangle 4 pixels narrower than the bitmap. An unknown index returns a blank
        ''' transparent bitmap, and the caller owns the result.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements Divers.ICalque.CalqueOptionVignette
            Dim B As New Bitmap(CInt(W), CInt(H))
            Dim G As Graphics = Graphics.FromImage(B)
            Dim R As RectangleF, P As Drawing2D.GraphicsPath
            G.Clear(Color.Transparent)
            R = New RectangleF(0, 0, CType(W - 4, Single), H)
            Select Case Index
                Case 0
                    Config.Symboles.MySymbole.DrawMIS(G, "Loupe", True, R)
                Case 1
                    P = New Drawing2D.GraphicsPath
                    P.AddRectangle(R)
                    Back.Interieur.Draw(G, P)
                    P.Dispose()
                Case 2
                    P = New Drawing2D.GraphicsPath
                    ' The border preview is a single horizontal line across the middle, drawn with
                    ' the map's border style.
                    P.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                    Back.Bord.Draw(G, P, False)
                    P.Dispose()
                Case 3
                    Config.Symboles.MySymbole.DrawMIS(G, "Texte", True, R)
                Case 4
                    Config.Symboles.MySymbole.DrawMIS(G, "Barres3D", True, R)
                Case 5
                    Config.Symboles.MySymbole.DrawMIS(G, "Discretisation", True, R)
                Case 6
                    Config.Symboles.MySymbole.DrawMIS(G, "Legende", True, R)
                Case 7
                    Config.Symboles.MySymbole.DrawMIS(G, "NuagePoints", True, R)
                Case 8
                    Config.Symboles.MySymbole.DrawMIS(G, "Tri", True, R)
                Case 9
                    Config.Symboles.MySymbole.DrawMIS(G, "CarteSelection", True, R)
                Case 10
                    Config.Symboles.MySymbole.DrawMIS(G, "PolygoneAdd", True, R)
            End Select
            G.Dispose()
            Return B
        End Function

        Public Function CalqueHeight() As Short Implements Divers.ICalque.CalqueHeight
            ' A 36-pixel header plus one 16-pixel row per option: 36 + 16 × 11 = 212.
            Return CType(36 + 16 * CalqueNbOption(), Short)
        End Function

        Public Function CalqueOptionHeight() As Short Implements Divers.ICalque.CalqueOptionHeight
            Return 16
        End Function

        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Divers.ICalque.CalqueIndexFromX
            ' Inverse of CalqueHeight: x = 70 gives (70 − 36) / 16 = 2.125, which Int truncates to
            ' 2 (Bordures). Values below 36 give a negative index because Int rounds down; x = 30
            ' gives −1, which CalqueOptionName treats as the empty default.
            Return CType(Int((x - 36) / 16), Short)
        End Function

        Public Sub AddNewItem() Implements Selrazo.Carte.Base.Divers.IDrawable.AddNewItem
            ' Opens the zone-drawing form with no identifier, for a new polygon.
            Dim DI As New Formes.Dessin.Cartes.DessinZonesIdentifiant(CarteControl.AppliForm, mP)
            DI.Show()
        End Sub

        Public Sub ModifyItem(ByVal ID As String) Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
            ' The editing form opens only for an identifier that exists in this map; an unknown ID
            ' does nothing.
            If IDExiste(ID) Then
                Dim DI As New Formes.Dessin.Cartes.DessinZonesIdentifiant(CarteControl.AppliForm, mP, ID)
                DI.Show()
            End If
        End Sub

        Public Sub ModifyItem() Implements Selrazo.Carte.Base.Divers.IDrawable.ModifyItem
            ' Editing needs exactly one selected carte: none or several show a warning, one opens
            ' the editor with that carte's Identifiant.
            If SelectedIDs.Count = 0 Then
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.170")
            ElseIf SelectedIDs.Count = 1 Then
                ModifyItem(Me(SelectedIDs(0)).Identifiant)
            Else
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.169")
            End If
        End Sub

#End Region

#Region "Interface Selrazo.utilities.IBMPListe"


        Public Property BmpListe() As Utilities.Tableaux.IBmpListe Implements Selrazo.Utilities.Tableaux.ITableauAble.BmpListe
            Get
                Return ListeBMP
            End Get
            Set(ByVal Value As Utilities.Tableaux.IBmpListe)
                ' The assigned value must be a MyBMPCalques; any other IBmpListe makes CType
                ' throw.
                ListeBMP = CType(Value, Carte.Base.Divers.MyBMPCalques)
            End Set
        End Property

        Public Property FilesID() As Config.Index.MyRowIDArray Implements Selrazo.Utilities.Tableaux.ITableauAble.FilesID
            Set(ByVal Value As Config.Index.MyRowIDArray)
                mFileIDs = Value
            End Set
            Get
                Return mFileIDs
            End Get
        End Property

        ''' <summary>
        ''' Ajoute une liste de fichiers BMP en accès disque à partir de la marge indiquée en pixel.
        ''' </summary>
        ''' <param name="R">Marge en pixel de la scène</param>
        Public Sub AddFilesID(ByVal R As Rectangle) Implements Selrazo.Utilities.Tableaux.ITableauAble.AddFilesID
            ' Merges the existing file IDs with the IDs that MyBMPCalques.GetFileIDs computes for
            ' the map size and the margin R.
            mFileIDs = Config.Index.MyRowIDArray.Union(mFileIDs, Base.Divers.MyBMPCalques.GetFileIDs(mWidth, mHeight, R))
        End Sub

#End Region

#Region "Interface ICarte"

        Public Sub Invalidate() Implements Selrazo.Utilities.Tableaux.ITableauAble.Invalidate
            ' With no control attached there is nothing to repaint, so the call does nothing.
            If CarteControl IsNot Nothing Then
                CarteControl.P.Invalidate()
            End If
        End Sub

        Public Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements Base.Divers.ICarte.IsExpire
            ' A map with no control is treated as expired; otherwise the control decides, with
            ' CheckComplet passed through.
            Return CarteControl Is Nothing OrElse CarteControl.IsExpire(CheckComplet)
        End Function

#End Region

    End Class

End Namespace
