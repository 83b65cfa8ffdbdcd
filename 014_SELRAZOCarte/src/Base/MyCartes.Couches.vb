' Redraws each kind of map content held by MyCartes and turns it into tiled bitmap layers.
' Collections that draw themselves (layer groups, networks, polygons, circles, points, flows, GPS
' traces, insets, titles) are first bound to this map with SetParentCarte. Then non-empty groups
' redraw and empty ones drop their layers. Objects, charts, tables, reports, icons and the banner
' are painted here tile by tile: each tile from MyBMPCalques gets a transparent bitmap shifted by
' its offset, and the bitmap then goes to SaveCalque with a zero-based index. SaveCalque acts only
' on names already added to ListeBMP, so every painter registers its layer name first.
Imports Selrazo.Parseur
Imports Selrazo.Carte.Base.Divers
Imports MyBMPCalque = Selrazo.Carte.Base.Divers.MyBMPCalque
Imports MyBMPCalques = Selrazo.Carte.Base.Divers.MyBMPCalques
Imports System.IO
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Base.Fonctions
Imports System.Drawing.Imaging
Imports Selrazo.Carte.Aides
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Icones
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Utilities.Tableaux


Namespace Base
Partial Public Class MyCartes
   Inherits Couches.MyCoucheFactory
   Implements ICalque, IDrawable, ITableauAble, ICarte

#Region "Redraw"

   ' Redéssine tous les calques couches de la carte (voir MyCoucheFactory)
   ' On teste les calques de carte dont le nombre d'objet est différent 0 (bug car retire le calque même si visible = false)

   Friend Sub RedrawCouches(ByVal MovableOnly As Boolean)
      ' Both the group list and the insets are bound to this map before any group draws, so the
      ' groups redrawn below work against the current instance.
      mListeCouches.SetParentCarte(Me)
      mEncart.SetParentCarte(Me)

      Dim Cle As String
      Dim Kvp As System.Collections.Generic.KeyValuePair(Of String, MyCoucheFactory)

      For Each Kvp In mListeCouches

         Cle = Kvp.Key.ToUpper

         ' A group with items redraws its own layers and gets MovableOnly unchanged. An empty
         ' group has its layers removed instead of redrawn, so nothing of it stays on the map.
         If Kvp.Value.Count > 0 Then
            Kvp.Value.ReDrawIA(MovableOnly)
         Else
            Kvp.Value.RemoveCalques()
         End If

      Next

      ' The legend is rebuilt only on a full redraw; a MovableOnly pass leaves it as it is.
      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' Network groups follow the same redraw-or-remove rule as RedrawCouches. They are read through
   ''' DictionaryEntry, whose Value is assigned to a MyReseaux variable, so every value in Reseaux
   ''' must be a MyReseaux.
   ''' </summary>
   Friend Sub RedrawReseaux(ByVal MovableOnly As Boolean)
      mListeCouches.SetParentCarte(Me)
      mEncart.SetParentCarte(Me)
      Dim vReseaux As MyReseaux
      Dim kvp As DictionaryEntry
      Dim Cle As String
      Dim X As Boolean

      For Each kvp In Reseaux

         vReseaux = kvp.Value
         Cle = CStr(kvp.Key).ToUpper

         If vReseaux.Count > 0 Then
            X = True 'vérifie que le calque existe bien ?
            vReseaux.ReDrawIA(MovableOnly)
         Else
            vReseaux.RemoveCalques()
         End If
      Next

      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' The background's Oc is set to this map and the traces are bound with SetParentCarte(Me, True,
   ''' False). Each trace then redraws itself. Unlike the group painters, no legend is rebuilt here
   ''' and no trace has its layers removed.
   ''' </summary>
   Friend Sub RedrawTracesGPS(ByVal MovableOnly As Boolean) Implements ICarte.RedrawTracesGPS

      mBackGround.Oc = Me
      mTracesGPS.SetParentCarte(Me, True, False)

      Dim UneTraceGPS As MyTraceGPS
      For Each UneTraceGPS In mTracesGPS
         UneTraceGPS.Redraw(MovableOnly)
      Next

   End Sub

   ''' <summary>
   ''' Polygon groups: non-empty ones redraw, empty ones lose their layers, and the legend follows
   ''' on a full redraw.
   ''' </summary>
   Friend Sub RedrawPolygones(ByVal MovableOnly As Boolean)
      mListeCouches.SetParentCarte(Me)
      mEncart.SetParentCarte(Me)

      Dim vPolygone As MyPolygones
      Dim kvp As DictionaryEntry
      Dim Cle As String

      For Each kvp In Polygones

         vPolygone = kvp.Value
         Cle = CStr(kvp.Key).ToUpper

         If vPolygone.Count > 0 Then
            vPolygone.ReDrawIA(MovableOnly)
         Else
            vPolygone.RemoveCalques()
         End If
      Next

      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' Circle groups go through the same three steps as polygon groups.
   ''' </summary>
   Friend Sub RedrawCercles(ByVal MovableOnly As Boolean)
      mListeCouches.SetParentCarte(Me)
      mEncart.SetParentCarte(Me)

      Dim vCercle As MyCercles
      Dim kvp As DictionaryEntry
      Dim Cle As String

      For Each kvp In Cercles

         vCercle = kvp.Value
         Cle = CStr(kvp.Key).ToUpper

         If vCercle.Count > 0 Then
            vCercle.ReDrawIA(MovableOnly)
         Else
            vCercle.RemoveCalques()
         End If
      Next

      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' Point groups are read from Points and handled as MyVilles, with the same redraw-or-remove
   ''' rule.
   ''' </summary>
   Friend Sub RedrawVilles(ByVal MovableOnly As Boolean)
      mListeCouches.SetParentCarte(Me)
      mEncart.SetParentCarte(Me)

      Dim vVille As MyVilles
      Dim kvp As DictionaryEntry
      Dim Cle As String

      For Each kvp In Points

         Cle = kvp.Key
         vVille = kvp.Value

         If vVille.Count > 0 Then
            vVille.ReDrawIA(MovableOnly)
         Else
            vVille.RemoveCalques()
         End If

      Next kvp

      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' Flow groups bind only the group list to this map, not the insets, before the same
   ''' redraw-or-remove loop.
   ''' </summary>
   Friend Sub RedrawFlux(ByVal MovableOnly As Boolean)
      mListeCouches.SetParentCarte(Me)

      Dim vFlux As MyFlux
      Dim kvp As DictionaryEntry
      Dim Cle As String

      For Each kvp In Flux

         vFlux = kvp.Value
         Cle = CStr(kvp.Key).ToUpper

         If vFlux.Count > 0 Then
            vFlux.ReDrawIA(MovableOnly)
         Else
            vFlux.RemoveCalques()
         End If

      Next

      If MovableOnly = False Then
         mListeCouches.RedrawLegende()
      End If

   End Sub

   ''' <summary>
   ''' Object groups are painted here rather than by the groups themselves. Each non-empty group
   ''' gets a layer named OBJETS plus its upper-case key, and every tile of the map is redrawn for
   ''' it, with no test of where the objects lie.
   ''' </summary>
   Friend Sub RedrawObjets()
      mObjets.SetParentCarte(Me)

      Dim vObjets As MyObjets
      Dim kvp As DictionaryEntry
      Dim Cle As String
      Dim NbImagesX, i As Integer
      Dim CleCalq As String
      Dim BMP As Drawing.Bitmap
      Dim BMPBounds As Drawing.Rectangle
      Dim G As Drawing.Graphics

      For Each kvp In mObjets

         vObjets = kvp.Value
         Cle = CStr(kvp.Key).ToUpper

         If vObjets.Count > 0 Then

            CleCalq = "OBJETS " & Cle.ToUpper

            ' The layer entry must exist before SaveCalque is called, because SaveCalque ignores
            ' names missing from ListeBMP.
            If Not ListeBMP.Contains(CleCalq) Then
               ListeBMP.Add(CleCalq, New MyBMPCalque(False, Nothing))
            End If

            Me.onProgressInfoText("Dessin du groupe d'objets :" & Cle)
            onPerformStep()

            ' The tile count depends only on the map size, so it is the same for every layer.
            ' Tiles are numbered from 1 here while their files are indexed from 0, hence i - 1
            ' below.
            NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

            For i = 1 To NbImagesX

               onPerformStep()

               BMPBounds = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
               BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

               onProgressInfoText("Dessin du groupe d'objets :" & Cle & " " & i.ToString)
               ' Each tile bitmap takes the resolution from the map configuration, and the global
               ' ModeExport flag is set before drawing.
               BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
               Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
               G = Drawing.Graphics.FromImage(BMP)

               ' Shifting by the tile's negative offset lets items draw in whole-map pixels: for a
               ' tile at X = 2000, a point at x = 2100 lands at 100 in the bitmap. Clearing to
               ' transparent keeps areas without objects see-through.
               G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
               G.Clear(Color.Transparent)

               vObjets.Draw(G)

               ' The Graphics is released before the file is written and the bitmap right after,
               ' so neither is held from one tile to the next.
               G.Dispose()

               SaveCalque(BMP, CleCalq, i - 1)

               BMP.Dispose()

            Next i

         Else

            ' An emptied group loses its layer entry. Cle is already upper-case, so this name
            ' matches the one added above.
            ListeBMP.Remove("OBJETS " & Cle)

         End If

      Next kvp

   End Sub

   ''' <summary>
   ''' Each chart is redrawn through the per-ID overload, after the chart collection is bound to
   ''' this map.
   ''' </summary>
   Friend Sub RedrawGraphiques()

      mGraphiques.SetParentCarte(Me)

      For Each UnGraphique As MyGraphique In mGraphiques
         RedrawGraphiques(UnGraphique.ID)
      Next

   End Sub

   ''' <summary>
   ''' Paints one chart into its GRAPHIQUE layer. An unknown ID leaves everything unchanged.
   ''' Otherwise the tiles that touch the chart's bounds are drawn, and all other tiles are saved as
   ''' Nothing, which deletes their file.
   ''' </summary>
   Public Sub RedrawGraphiques(ByVal ID As String)
      Dim vGraphique As MyGraphique = mGraphiques(ID)
      If vGraphique Is Nothing Then Exit Sub
      ' The chart is read from its file, or fitted to its new size, before it is drawn.
      vGraphique.Redraw()

      Dim Cle As String
      Dim NbImagesX, i As Integer
      Dim CleCalq As String
      Dim BMP As Drawing.Bitmap
      Dim BMPBounds As Drawing.Rectangle
      Dim G As Drawing.Graphics

      Cle = vGraphique.ID.ToUpper

      CleCalq = "GRAPHIQUE " & Cle.ToUpper

      If Not ListeBMP.Contains(CleCalq) Then
         ListeBMP.Add(CleCalq, New MyBMPCalque(False, Nothing))
      End If

      Me.onProgressInfoText("Dessin du graphique :" & Cle)
      onPerformStep()
      ' Bounds are read after Redraw, so the tile test uses the chart's current size.
      Dim res As Drawing.Rectangle = vGraphique.GetBounds

      NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

      For i = 1 To NbImagesX

         onPerformStep()

         BMPBounds = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

         ' Only tiles overlapping the chart are painted. With two tiles in a row spanning x 0–1000
         ' and 1000–2000, a chart from x = 1200 to 1500 gets drawn only in the second tile, and
         ' the first tile is cleared.
         If BMPBounds.IntersectsWith(res) Then

            BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

            onProgressInfoText("Dessin du graphique :" & Cle & " " & i.ToString)

            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            G = Drawing.Graphics.FromImage(BMP)

            G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
            G.Clear(Color.Transparent)

            vGraphique.Draw(G)

            G.Dispose()

            SaveCalque(BMP, CleCalq, i - 1)

            BMP.Dispose()

         Else
            ' A tile without the chart is cleared rather than skipped, so a file left from an
            ' earlier position of the chart does not remain.
            SaveCalque(Nothing, CleCalq, i - 1)
         End If

      Next i

   End Sub

   ''' <summary>
   ''' Dessine tous les tableaux de la carte
   ''' </summary>
   Public Sub RedrawTableaux() Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawTableaux
      ' Every table is redrawn through the per-ID overload, after the table collection is bound to
      ' this map.
      mTableaux.SetParentCarte(Me)

      For Each Tableau As MyTableau In mTableaux
         RedrawTableaux(Tableau.ID)
      Next

   End Sub
   ''' <summary>
   ''' Dessin d'un tableau particulier.
   ''' </summary>
   Public Sub RedrawTableaux(ByVal ID As String) Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawTableaux
      ' Uses the same tile logic as the chart overload, under the TABLEAU layer name. The table is
      ' drawn as it is, with no Redraw step before its bounds are read.
      Dim vTableau As MyTableau = mTableaux(ID)
      If vTableau Is Nothing Then Exit Sub

      Dim Cle As String
      Dim NbImagesX, i As Integer
      Dim CleCalq As String
      Dim BMP As Drawing.Bitmap
      Dim BMPBounds As Drawing.Rectangle
      Dim G As Drawing.Graphics

      Cle = vTableau.ID.ToUpper

      CleCalq = "TABLEAU " & Cle.ToUpper

      If Not ListeBMP.Contains(CleCalq) Then
         ListeBMP.Add(CleCalq, New MyBMPCalque(False, Nothing))
      End If

      Me.onProgressInfoText("Dessin du tableau :" & Cle)
      onPerformStep()
      Dim res As Drawing.Rectangle = vTableau.GetBounds

      NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

      For i = 1 To NbImagesX

         onPerformStep()

         BMPBounds = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

         If BMPBounds.IntersectsWith(res) Then

            BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

            onProgressInfoText("Dessin du tableau :" & Cle & " " & i.ToString)

            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            G = Drawing.Graphics.FromImage(BMP)

            G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
            G.Clear(Color.Transparent)

            vTableau.Draw(G)

            G.Dispose()

            SaveCalque(BMP, CleCalq, i - 1)

            BMP.Dispose()

         Else
            SaveCalque(Nothing, CleCalq, i - 1)
         End If

      Next i

   End Sub

   'Dessine tous les encarts de la carte

   Public Sub RedrawEncart() Implements Selrazo.Carte.Base.Divers.ICarte.RedrawEncart
      ' Insets redraw themselves; this binds them to the map and calls Redraw on each.
      mEncart.SetParentCarte(Me)

      For Each UnEncart As MyEncart In mEncart
         UnEncart.Redraw()
      Next

   End Sub

   ' Redéssine tout les calques de résultats statistiques (Rapports)

   Public Overrides Sub RedrawRapports()
      ' Reports are bound with this map passed twice. Each report is then painted into its own
      ' RAPPORT STATISTIQUE layer with the same intersect-or-clear tile rule as charts.
      RapportStatistiques.SetParentCarte(Me, Me)

      Dim vRapport As MyRapportStatistique
      Dim Cle As String
      Dim NbImagesX, i As Integer
      Dim CleCalq As String
      Dim BMP As Drawing.Bitmap
      Dim BMPBounds As Drawing.Rectangle
      Dim G As Drawing.Graphics

      For Each vRapport In RapportStatistiques
         Cle = vRapport.ID.ToUpper

         CleCalq = "RAPPORT STATISTIQUE " & Cle.ToUpper
         If Not ListeBMP.Contains(CleCalq) Then
            ListeBMP.Add(CleCalq, New MyBMPCalque(False, Nothing))
         End If

         Me.onProgressInfoText("Dessin du rapport :" & Cle)
         onPerformStep()
         Dim res As Drawing.Rectangle = vRapport.GetBounds

         NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

         For i = 1 To NbImagesX

            onPerformStep()

            BMPBounds = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

            ' Tiles outside the report's bounds get Nothing, which deletes any earlier file for
            ' that tile.
            If BMPBounds.IntersectsWith(res) Then

               BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

               onProgressInfoText("Dessin du rapport :" & Cle & " " & i.ToString)

               BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
               Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
               G = Drawing.Graphics.FromImage(BMP)

               G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
               G.Clear(Color.Transparent)

               vRapport.Draw(G)

               G.Dispose()

               SaveCalque(BMP, CleCalq, i - 1)

               BMP.Dispose()

            Else
               SaveCalque(Nothing, CleCalq, i - 1)
            End If

         Next i

      Next vRapport

   End Sub

   ''' <summary>
   ''' Dessine toutes les icones 
   ''' </summary>
   Friend Sub RedrawIcones()

      ' Icon groups are painted by kind of parent: whole maps, points, polygons or networks. Each
      ' group has an ICONES layer. A tile is cleared instead of drawn when it misses the inset
      ' rectangle or when the icon file is absent.
      mIcones.SetParentCarte(Me)

      Dim kvp As DictionaryEntry
      Dim j, NbImagesX As Integer
      Dim Cle, CleCalq As String
      Dim BMP As Drawing.Bitmap
      Dim BMPBounds As Drawing.Rectangle
      Dim G As Drawing.Graphics
      Dim Icone As Couches.Icones.MyIcone
      Dim NoDraw As Boolean
      Dim X As Boolean ' sert à dire si au moins une icone existe
      Dim FileInfoIcone As System.IO.FileInfo

      Dim Region As Drawing.Region

      ' The map region, in the map's pixels as the icons' positions, is built only when icons are
      ' clipped to it, and it is disposed once after all groups are drawn.
      If mIcones.IsDrawOnlyIntersect = True Then
         Region = Me.GetRegionPBox
      End If

      ' Icons are drawn only when there is at least one group and TableSELRAZO is set. Otherwise X
      ' stays False and the icon legend layer is removed below.
      If mIcones.Count > 0 And TableSELRAZO Is Nothing = False Then

         X = True

         For Each kvp In mIcones

            Cle = kvp.Key
            CleCalq = "ICONES " & Cle.ToUpper

            If Not ListeBMP.Contains(CleCalq) Then
               ' Icon layers are the only ones here created with True as the first MyBMPCalque
               ' argument.
               ListeBMP.Add(CleCalq, New MyBMPCalque(True, Nothing))
            End If

            Me.onProgressInfoText("Dessin des icônes " & Cle)

            NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

            For j = 1 To NbImagesX

               onPerformStep()

               BMPBounds = MyBMPCalques.GetBoundsImage(j, Me.mWidth, Me.mHeight)

               NoDraw = False

               ' When RectangleEncart is set, tiles outside it are cleared and skipped, so icons
               ' appear only on tiles that overlap that rectangle.
               If RectangleEncart IsNot Nothing Then
                  If BMPBounds.IntersectsWith(RectangleEncart.ToRectangle) = False Then

                     SaveCalque(Nothing, CleCalq, j - 1)

                     NoDraw = True

                  End If
               End If

               If NoDraw = False Then

                  BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

                  onProgressInfoText("Dessin des icônes " & Cle & " " & j.ToString)

                  BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                  Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                  G = Drawing.Graphics.FromImage(BMP)

                  G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
                  G.Clear(Color.Transparent)

                  '11.9.0
                  Icone = kvp.Value

                  ' A missing icon file clears the tile below instead of drawing it, and the
                  ' bitmap already made for that tile is released unused.
                  If System.IO.File.Exists(Icone.Fichier) = True Then

                     FileInfoIcone = New System.IO.FileInfo(Icone.Fichier)

                     If mIcones.IsDrawOnlyIntersect = True Then
                        ' The clip is set for each tile because each Graphics is new. It
                        ' intersects with the map region built before the loop, which every group
                        ' shares.
                        G.SetClip(Region, Drawing.Drawing2D.CombineMode.Intersect)
                     End If 'If mIcones.IsDrawOnlyIntersect = True Then

                     Select Case Icone.IconeDest
                        Case TypeDeParent.Carte

                           ' Whole-map icons: each map in this collection gets one icon, tied to
                           ' its position in the file. The icon is centred on the map's major
                           ' bounds after they are converted from real coordinates to pixels.
                           For Each UneCarte As MyCarte In Me
                              Dim path As Drawing2D.GraphicsPath() = UneCarte.GetPath

                              Dim boundsMaj As New Parseur.GeoProjections.MyRectangleF(GetBoundsPBoxFromReelCoordonnees(UneCarte.GetBoundsMajeur(path)))

                              ' Icons sit at the centre of the major bounds, in the map's pixels.
                              ' With X = 10 and Width = 40, the point x is 10 + 20 = 30.
                              Dim Pt As Drawing.Point = New Drawing.Point(boundsMaj.X + boundsMaj.Width / 2, boundsMaj.Y + boundsMaj.Height / 2)

                              Icone.Draw(G, Me.TableSELRAZO, UneCarte.IndexPostionDansFichier, Pt)

                           Next

                        Case TypeDeParent.Point

                           ' Group icons need a group name that exists in the layer list. When the
                           ' name is empty or missing, nothing is drawn, but the transparent tile
                           ' is still saved as a file.
                           If Icone.NomGroupe <> "" Then

                              If mListeCouches.CleExiste(Icone.NomGroupe) = True Then

                                 Dim Points As MyVilles = DirectCast(Me.Points.Item(Icone.NomGroupe), MyVilles)

                                 Dim uneVille As MyVille, Pt As Drawing.Point
                                 For Each uneVille In Points
                                    ' Each point's icon goes at the point's map position and uses
                                    ' that point's row in the group's table.
                                    Pt = uneVille.GetPositionCarte
                                    Icone.Draw(G, Points.TableSELRAZO, uneVille.IndexPostionDansFichier, Pt)
                                 Next

                              End If

                           End If

                        Case TypeDeParent.Polygone

                           If Icone.NomGroupe <> "" Then

                              If mListeCouches.CleExiste(Icone.NomGroupe) = True Then

                                 Dim polys As MyPolygones = DirectCast(Me.Polygones.Item(Icone.NomGroupe), MyPolygones)
                                 ' Polygon point data is opened, first for the group and then for
                                 ' its items, before bounds are read. It is closed in reverse
                                 ' order after the loop.
                                 polys.OpenPTS()

                                 polys.OpenPTSItems()

                                 Dim uneVille As MyPolygone, Pt As Drawing.Point
                                 For Each uneVille In polys
                                    Dim bounds As Parseur.GeoProjections.MyRectangleF = uneVille.GetCarteBounds
                                    ' Each polygon's icon goes at the centre of its bounds in the
                                    ' map's pixels. With Y = 100 and Height = 50, the point y is 125.
                                    Pt = New Drawing.Point(bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2)
                                    Icone.Draw(G, polys.TableSELRAZO, uneVille.IndexPostionDansFichier, Pt)
                                 Next

                                 polys.ClosePTSItems()

                                 polys.ClosePTS()
                              End If 'If mListeCouches.CleExiste(Icone.NomGroupe) = True Then
                           End If

                        Case TypeDeParent.Reseau

                           If Icone.NomGroupe <> "" Then

                              If mListeCouches.CleExiste(Icone.NomGroupe) = True Then

                                 Dim rsxs As MyReseaux = DirectCast(Me.Reseaux.Item(Icone.NomGroupe), MyReseaux)
                                 rsxs.OpenPTS()

                                 Dim uneVille As MyReseau, Pt As Drawing.Point
                                 For Each uneVille In rsxs
                                    uneVille.OpenPTS()
                                    ' A network's icon goes at the middle vertex of its first
                                    ' part. With 5 points the index is Floor(5 / 2) = 2, the third
                                    ' point; with 4 points it is also 2. The network's points are
                                    ' opened only for this read.
                                    Dim vec As Parseur.GeoProjections.MyTriPoint = uneVille.mPts(0).mOp(CInt(Math.Floor(uneVille.mPts(0).mOp.Length / 2)))
                                    uneVille.ClosePTS()

                                    ' Real coordinates are converted to map pixels and rounded to
                                    ' the nearest whole point.
                                    Pt = Drawing.Point.Round(GetPTPBoxFromReelCoordonnees(vec))
                                    Icone.Draw(G, rsxs.TableSELRAZO, uneVille.IndexPostionDansFichier, Pt)
                                 Next

                                 rsxs.ClosePTS()

                              End If 'If mListeCouches.CleExiste(Icone.NomGroupe) = True Then

                           End If 'If Icone.NomGroupe <> "" Then

                     End Select

                     ' The tile is saved whether or not any icon was drawn on it.
                     G.Dispose()

                     SaveCalque(BMP, CleCalq, j - 1)

                     BMP.Dispose()

                  Else

                     G.Dispose()

                     SaveCalque(Nothing, CleCalq, j - 1)

                     BMP.Dispose()

                  End If ' If file.exists
               End If ' If NoDraw = False Then
            Next j

         Next kvp

      End If 'mIcones.Count > 0 Then

      ' The region is disposed once, after all groups, since every tile's clip was built from it.
      If Region IsNot Nothing Then
         Region.Dispose()
      End If

      'Pour la legende globale des icones
      If X = True And mIcones.IsLegend Then
         ' The global icon legend is drawn on every tile only when some icons were drawn and
         ' IsLegend is set. Otherwise an existing legend layer is dropped.
         Dim cleCalqLGE As String = "LEGENDE DES ICONES"
         If Not ListeBMP.Contains(cleCalqLGE) Then
            ListeBMP.Add(cleCalqLGE, New MyBMPCalque(False, Nothing))
         End If

         Me.onProgressInfoText("Dessin des légendes des icônes")

         NbImagesX = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

         For j = 1 To NbImagesX

            onPerformStep()

            BMPBounds = MyBMPCalques.GetBoundsImage(j, Me.mWidth, Me.mHeight)

            BMP = New Bitmap(BMPBounds.Width, BMPBounds.Height)

            onProgressInfoText("Dessin des légendes des icônes " & j.ToString)

            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            G = Drawing.Graphics.FromImage(BMP)

            G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
            G.Clear(Color.Transparent)

            mIcones.DrawLegende(G)

            G.Dispose()

            SaveCalque(BMP, cleCalqLGE, j - 1)

            BMP.Dispose()

         Next 'For j = 1 To NbImagesX

      ElseIf ListeBMP.Contains("LEGENDE DES ICONES") Then
         ListeBMP.Remove("LEGENDE DES ICONES")
      End If

   End Sub

   ''' <summary>
   ''' Dessine tous les titres (section TITRES des images SELRAZO 2.0 provenants du GPS ou de la PAO SELRAZO)
   ''' </summary>
   Friend Sub RedrawTitres()
      ' Titles redraw themselves once bound to this map.
      mTitre2.SetParentCarte(Me)

      For Each UnTitre As MyTitre2 In mTitre2
         UnTitre.Redraw()

      Next
   End Sub

   ''' <summary>
   ''' Dessine le bandeau IGN
   ''' </summary>
   Friend Sub RedrawBandeauIGN()

      ' The banner is drawn on every tile only when IsBandeauIGN is set and its text is not empty;
      ' otherwise its layer entry is removed. The entry is created with mTitre2 as its second
      ' argument.
      Dim Cle As String = "TEXTE BANDEAU"

      If IsBandeauIGN = True And TexteBandeauIGN <> "" Then

         If Not ListeBMP.Contains(Cle) Then
            ListeBMP.Add(Cle, New MyBMPCalque(False, mTitre2))
         End If

         Me.onProgressInfoText("Dessin du bandeau")

         Dim NbImagesX As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

         For i As Integer = 1 To NbImagesX

            onPerformStep()

            Dim BMPBounds As Drawing.Rectangle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

            Dim BMP As Drawing.Bitmap = New Bitmap(BMPBounds.Width, BMPBounds.Height)

            onProgressInfoText("Dessin du bandeau " & i.ToString)

            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True

            Dim G As Drawing.Graphics = Drawing.Graphics.FromImage(BMP)

            G.TranslateTransform(-BMPBounds.X, -BMPBounds.Y)
            G.Clear(Color.Transparent)

            DrawBandeauIGN(G)

            G.Dispose()

            ' This is the only painter here that sets ModeExport back to False. It does so right
            ' after the banner is drawn and before the file is saved.
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False

            SaveCalque(BMP, Cle, i - 1)

            BMP.Dispose()
         Next
      Else
         ListeBMP.Remove(Cle)
      End If

   End Sub

   ''' <summary>
   ''' Sauvegarde d'un calque d'une carte en mémoire vers un fichier
   ''' </summary>
   ''' <param name="B">Layer à sauvegarder</param>
   ''' <param name="Calque">Nom du calque</param>
   ''' <param name="i">Indice de l'image à sauvegarder</param>
   Friend Sub SaveCalque(ByVal B As Drawing.Bitmap, ByVal Calque As String, ByVal i As Integer) Implements ICarte.SaveCalque

      ' Writes one tile of a named layer. A name missing from ListeBMP does nothing, so the layer
      ' must be registered first. A bitmap is saved to that tile's file and marked present;
      ' Nothing deletes the file and marks it absent.
      Dim MyBMPCalque As MyBMPCalque = DirectCast(ListeBMP(Calque), MyBMPCalque)

      If Not MyBMPCalque Is Nothing Then

         ' The file names are set from the layer name on every call, before the tile's file is
         ' written or deleted.
         MyBMPCalque.SetFichier(Calque)

         If Not B Is Nothing Then

            B.Save(MyBMPCalque.Fichier(i))

            MyBMPCalque.IsFile(i) = True

         Else

            MyBMPCalque.DeleteFichier(i)
            MyBMPCalque.IsFile(i) = False

         End If

         ' The thumbnail is rebuilt only when the last tile is saved, so it reflects all tiles.
         ' With 4 tiles this happens on index 3, so a painter must end with the last tile for the
         ' thumbnail to change.
         Dim NbImageY As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
         If (NbImageY - 1) = i Then
            MyBMPCalque.Thumb = MyBMPCalque.GetThumbnail(48, 48)
         End If

      End If

   End Sub

#End Region

End Class


End Namespace
