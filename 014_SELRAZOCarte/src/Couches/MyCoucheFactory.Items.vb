Imports System.Xml.Serialization
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Graph
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Sorting
Imports Selrazo.Utilities.Spatiaux
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Formes.Tableaux
Imports Selrazo.Carte.Frm.Editeurs
Imports Selrazo.Carte.Controles
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Graph.Diagrammes

Namespace Couches
    ''' <summary>Représente le comportement des couches Selrazo (Carte, Polygone, Points, Réseau, Cercle et Flux).
    ''' </summary>
    Partial Public MustInherit Class MyCoucheFactory
        Inherits List(Of MyCoucheItemFactory)
        Implements ICoucheMSH, IAttributable, IEtiquettable, IRequetable

#Region " Legende du calque "

        ''' <summary>Calque de dessin des diagrammes.</summary>
        Friend Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            ' Without a map there is no dock manager to update.
            If Carte Is Nothing Then Exit Sub

            Graphs.SetParentCarte(Me)

            Dim LegDiag, GraphDiag As String
            ' Layers whose parent is not the map use prefixed names, so their dock keys differ
            ' from those of a map-level layer.
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte
                    LegDiag = GetCalqueLegendeDiagramme()
                    GraphDiag = GetCalqueLegendeDiagrammeGraph()
                Case Else
                    LegDiag = "LEGENDES DU " & GetCalqueLegendeDiagramme()
                    GraphDiag = "LEGENDES DU " & GetCalqueLegendeDiagrammeGraph()
            End Select

            ' An empty layer drops its layers and both dock entries and draws no legend.
            If Count = 0 Then
                RemoveCalques()

                Carte.mDockManager.Remove(LegDiag)
                Carte.mDockManager.Remove(GraphDiag)
                Exit Sub
            End If
            If Not Graphs.HasGraphs() Then
                Carte.mDockManager.Remove(LegDiag)
                Carte.mDockManager.Remove(GraphDiag)
                Exit Sub
            End If
            ' Before the first naming, any entries already docked under these names are removed so
            ' that Add below starts clean.
            If Graphs.Legend.Calque = Nothing Then
                Carte.mDockManager.Remove(LegDiag)
                Carte.mDockManager.Remove(GraphDiag)
            End If
            Graphs.Legend.Calque = LegDiag
            Graphs.GraphLegend.Calque = GraphDiag

            Graphs.ReinitialisationLegende()

            ' Both dock entries return the same Graphs object through
            ' GetCalqueLegendeDiagrammeObject.
            Carte.mDockManager.Add(Graphs.Legend, AddressOf DrawLegendeDiagramme, AddressOf GetCalqueLegendeDiagrammeObject)

            ' When graphs are shown as labels, the graph legend is not docked at all.
            If Graphs.IsGarphEtiquette() Then
                Carte.mDockManager.Remove(GraphDiag)
            Else
                Carte.mDockManager.Add(Graphs.GraphLegend, AddressOf DrawGraphLegende, AddressOf GetCalqueLegendeDiagrammeObject)
            End If

            ' When both legends share a non-floating anchor, only the legend is redrawn; otherwise
            ' each is redrawn separately.
            If Graphs.Legend.Ancre = Graphs.GraphLegend.Ancre And Graphs.Legend.Ancre <> AncreEnum.Flottant Then
                Carte.mDockManager.Redraw(Carte, Graphs.Legend)
            Else
                Carte.mDockManager.Redraw(Carte, Graphs.Legend)
                Carte.mDockManager.Redraw(Carte, Graphs.GraphLegend)
            End If
        End Sub

        Public Sub DrawLegende(g As Graphics) Implements ICoucheMSH.DrawLegende
            ' Legends are drawn only at a zoom where the layer is drawable.
            If IsDrawableZoom() Then Intervals.mLegends.Draw(g)
        End Sub
        Friend Sub DrawLegendeHisto(g As Graphics)
            If Not IsDrawableZoom() Then Exit Sub
            If Not Intervals.mGraphLegend.IsAffiche Then Exit Sub

            ' The graph legend is pointed at the current intervals before drawing.
            Intervals.mGraphLegend.SetGraph(Intervals)
            Intervals.DrawGraph(g)
        End Sub
        ''' <summary> Renvoi l'objet contenu dans le calque demandé. Utiliser par le dockManager. </summary>
        Friend Function GetCalqueLegendeDiagrammeObject() As Object
            Return Me.Graphs
        End Function

        ''' <summary>retourne la legende de diagramme</summary>
        Friend Function GetCalqueLegendeObject() As Object
            Return Me.Intervals.mLegends
        End Function

        ''' <summary>Calque de dessin des diagrammes.</summary>
        Friend Sub DrawLegendeDiagramme(g As Graphics)
            If Not IsDrawableZoom() Then Exit Sub

            Graphs.Legend.Draw(g)
        End Sub

        ''' <summary>Dessine le graph de la légende s'il existe.</summary>
        Public Sub DrawGraphLegende(g As Graphics) Implements ICoucheMSH.DrawGraphLegende
            If Not IsDrawableZoom() Then Exit Sub
            Graphs.DrawGraphLegende(g)
        End Sub

#End Region

#Region " Gestion des Items "

        ''' <summary>Ajoute un item à la factory</summary>
        ''' <param name="Lig">Item à ajouter.</param>
        ''' <param name="TestSuppression">Faut il tester la suppression de l'item si il existe déjà.</param>
        ''' <param name="SetProp">Faut il attribuer les propriétés aux objets.</param>
        Public Sub AddMSH(ByVal Lig As MyCoucheItemFactory, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
            ' Without TestSuppression, an item whose id already exists is added a second time;
            ' with it, only one earlier copy is removed.
            If TestSuppression Then Me.Remove(Lig.Identifiant)
            If SetProp Then SetProprietesTo(Lig)
            MyBase.Add(Lig)
        End Sub

        ''' <summary>Supprime un objet à la factory via son index.</summary>
        ''' <param name="Index">Index de l'objet à supprimer.</param>
        Public Overloads Sub Remove(ByVal Index As Integer)
            ' Out-of-range indexes are ignored rather than raising.
            If Index > Me.Count - 1 Or Index < 0 Then Exit Sub

            Try
                Me.RemoveAt(Index)
                ' The spatial index is rebuilt after every removal so that hit-tests match the
                ' list.
                ReBuildSpatialIndex()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Supprime un objet à la factory via son ID.</summary>
        ''' <param name="ID">Identifiant de l'item à supprimer.</param>
        Public Overloads Sub Remove(ByVal ID As String)
            For Each Item As MyCoucheItemFactory In Me
                If Item.Identifiant = ID Then
                    ' Exit Sub right after removing is required: continuing the For Each over a
                    ' List(Of T) after changing it throws. Only the first item with this id is
                    ' removed.
                    MyBase.Remove(Item)
                    ReBuildSpatialIndex()
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>Ajoute un objet à la factory seulement si aucun objet de même ID n'existe.</summary>
        ''' <param name="Lig">Objet à ajouter.</param>
        Public Overridable Sub AddIfNotExist(ByVal Lig As Couches.MyCoucheItemFactory)
            If Me.ItemExiste(Lig.Identifiant) Then Exit Sub

            SetProprietesTo(Lig)
            MyBase.Add(Lig)
        End Sub

        ''' <summary>Propose la boite de gestion des bordures si le calque est un ensemble.</summary>
        ''' <returns>True si la bordure a changé.</returns>
        Public Function SetBordProprietes() As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Reseau, Fonctions.TypeDeParent.Cercle

                    ' In a single-line If, the statements after the colon also belong to the If,
                    ' so Return True happens only when the dialog confirmed a change.
                    If Bord.SetBordureSimple Then ChangeProprietesItemsBordures() : Return True

                ' Point layers edit their bullet instead of a border.
                Case Fonctions.TypeDeParent.Point

                    If Puce.mPuce.SetProprietes() Then ChangeProprietesItems() : Return True

            End Select
            Return False
        End Function

        ''' <summary>Propose la boite de gestion des bordures si le calque est un ensemble.</summary>
        ''' <returns>True si la bordure a changé.</returns>
        Public Function SetBordProprietes(ByVal mSelectedIDs As Config.Index.MyRowIDArray) As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Reseau, Fonctions.TypeDeParent.Cercle
                    ' Cloned before the dialog edits Bord in place, so the previous style can be
                    ' put back after a minority edit.
                    Dim VieilleBordure As MyBord = Bord.Clone

                    If Bord.SetBordureSimple Then
                        ChangeProprietesItemsBordures(mSelectedIDs)
                        ' The layer's own border becomes the new default only when at least half
                        ' the items were changed; otherwise the old border is restored and only
                        ' the selected items keep the new one. Count / 2 is a floating division:
                        ' with 9 items, 4 selected gives 4 < 4.5 and reverts, while 5 selected
                        ' keeps it.
                        If mSelectedIDs.Count < Count / 2 Then Bord = VieilleBordure.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Point
                    Dim VieillePuce As MyPuce = Puce.mPuce.Clone
                    If Puce.mPuce.SetProprietes() Then
                        ChangeProprietesItems(mSelectedIDs)
                        ' Same half-of-the-items rule applied to the bullet.
                        If mSelectedIDs.Count < Count / 2 Then Puce.mPuce = VieillePuce.Clone
                        Return True
                    End If

            End Select
            Return False
        End Function

        ''' <summary>Ouvre la boite de gestion du background si le calque est un ensemble et seulement changer les éléments sélectionné.</summary>
        ''' <returns>True si la background a changé.</returns>
        Public Function SetBackGroundProprietes(ByVal mSelectedIDs As Config.Index.MyRowIDArray) As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Cercle
                    Dim VieilleCouleur As MyBackground = Back.Clone
                    If Back.SetBackgroundSimple Then
                        ChangeProprietesItems(mSelectedIDs)
                        ' Same half-of-the-items rule as for borders: under half selected restores
                        ' the previous background.
                        If mSelectedIDs.Count < Count / 2 Then Back = VieilleCouleur.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Flux
                    Dim VieilleCouleur As MyFleche = ToFlux.Fleche.Clone
                    If ToFlux.Fleche.SetFlecheSimple() Then
                        ChangeProprietesItems(mSelectedIDs)
                        ' Same half-of-the-items rule applied to the arrow.
                        If mSelectedIDs.Count < Count / 2 Then ToFlux.Fleche = VieilleCouleur.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Point
                    Dim VieillePuce As MyPuce = Puce.mPuce.Clone
                    If Puce.mPuce.SetProprietes() Then
                        ChangeProprietesItems(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then Puce.mPuce = VieillePuce.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Reseau
                    Dim VieilleBordure As MyBord = Bord.Clone
                    If Bord.SetBordureSimple Then
                        ' Network layers change their border instead of a fill.
                        ChangeProprietesItemsBordures(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then Bord = VieilleBordure.Clone
                        Return True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>Ouvre la boite de gestion du background si le calque est un ensemble.</summary>
        ''' <returns>True si la background a changé.</returns>
        Public Function SetBackGroundProprietes() As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Cercle
                    If Back.SetBackgroundSimple Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Flux
                    If ToFlux.Fleche.SetFlecheSimple Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Point
                    If Puce.mPuce.SetProprietes() Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Reseau
                    If Bord.SetBordureSimple Then ChangeProprietesItemsBordures() : Return True

            End Select
            Return False
        End Function


        ''' <summary>Ouvre la boite de gestion du background si le calque est un ensemble et seulement changer les éléments sélectionné.</summary>
        ''' <returns>True si la background a changé.</returns>
        Public Function SetInterieurProprietes(ByVal mSelectedIDs As Config.Index.MyRowIDArray) As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Cercle
                    Dim VieilleCouleur As MyBackground = Back.Clone
                    If Back.SetInterieurSimple Then
                        ChangeProprietesItems(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then Back = VieilleCouleur.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Flux
                    Dim VieilleCouleur As MyFleche = ToFlux.Fleche.Clone
                    If ToFlux.Fleche.SetFlecheSimple() Then
                        ChangeProprietesItems(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then ToFlux.Fleche = VieilleCouleur.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Point
                    Dim VieillePuce As MyPuce = Puce.mPuce.Clone
                    If Puce.mPuce.SetProprietes() Then
                        ChangeProprietesItems(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then Puce.mPuce = VieillePuce.Clone
                        Return True
                    End If

                Case Fonctions.TypeDeParent.Reseau
                    Dim VieilleBordure As MyBord = Bord.Clone
                    If Bord.SetBordureSimple Then
                        ChangeProprietesItemsBordures(mSelectedIDs)
                        If mSelectedIDs.Count < Count / 2 Then Bord = VieilleBordure.Clone
                        Return True
                    End If

            End Select
            Return False
        End Function

        ''' <summary>Ouvre la boite de gestion du background si le calque est un ensemble.</summary>
        ''' <returns>True si la background a changé.</returns>
        Public Function SetInterieurProprietes() As Boolean
            Select Case TypeParent
                Case Fonctions.TypeDeParent.Carte, Fonctions.TypeDeParent.Polygone, Fonctions.TypeDeParent.Cercle
                    If Back.SetInterieurSimple Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Flux
                    If ToFlux.Fleche.SetFlecheSimple() Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Point
                    If Puce.mPuce.SetProprietes() Then ChangeProprietesItems() : Return True

                Case Fonctions.TypeDeParent.Reseau
                    If Bord.SetBordureSimple Then ChangeProprietesItemsBordures() : Return True
            End Select
            Return False
        End Function

        ''' <summary>Change l'ensemble des propriétées des objects sélectionné par rapport aux propriétés du calque.</summary>
        ''' <param name="mSelectedIDs">Liste des iDs d'items sélectionnés.</param>
        Public Sub ChangeProprietesItems(ByVal mSelectedIDs As Config.Index.MyRowIDArray)
            Dim i As Integer = 0
            For i = 0 To mSelectedIDs.Count - 1
                ' Selected row ids are used directly as list positions; ids at or beyond Count are
                ' skipped.
                If mSelectedIDs(i) < Me.Count Then SetProprietesTo(Me.Item(mSelectedIDs(i)))
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects par rapport aux propriétés du calque.</summary>
        Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
            Dim i As Integer = 0
            For i = 0 To Count - 1
                SetProprietesTo(Me.Item(i))
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects bordures par rapport aux propriétés du calque.</summary>
        ''' <param name="mSelectedIDs">Liste des iDs d'items sélectionnés.</param>
        Public Sub ChangeProprietesItemsBordures(ByVal mSelectedIDs As Config.Index.MyRowIDArray)
            Dim i As Integer = 0
            For i = 0 To mSelectedIDs.Count - 1
                If mSelectedIDs(i) < Me.Count Then Me.Item(mSelectedIDs(i)).GetProprietesFromBord(Back.Bord)
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects bordures par rapport aux propriétés du calque.</summary>
        Public Sub ChangeProprietesItemsBordures()
            Dim i As Integer = 0
            For i = 0 To Count - 1
                Me.Item(i).GetProprietesFromBord(Back.Bord)
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects flèches par rapport aux propriétés du calque.</summary>
        ''' <param name="mSelectedIDs">Liste des iDs d'items sélectionnés.</param>
        Public Sub ChangeProprietesItemsFleches(ByVal mSelectedIDs As Config.Index.MyRowIDArray)
            Dim i As Integer = 0
            For i = 0 To mSelectedIDs.Count - 1
                If mSelectedIDs(i) < Me.Count Then Me.Item(mSelectedIDs(i)).GetProprietesFromFleche(Fleche)
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects flèches par rapport aux propriétés du calque.</summary>
        Public Sub ChangeProprietesItemsFleches()
            Dim i As Integer = 0
            For i = 0 To Count - 1
                Me.Item(i).GetProprietesFromFleche(Fleche)
            Next
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects intérieures par rapport aux propriétés du calque.</summary>
        ''' <param name="mSelectedIDs">Liste des iDs d'items sélectionnés.</param>
        Public Sub ChangeProprietesItemsInterieur(ByVal mSelectedIDs As Config.Index.MyRowIDArray)
            Dim i As Integer

            Select Case TypeParent

                ' Flux layers have arrows instead of fills.
                Case Fonctions.TypeDeParent.Flux
                    ChangeProprietesItemsFleches(mSelectedIDs)

                Case Else
                    For i = 0 To mSelectedIDs.Count - 1
                        If mSelectedIDs(i) < Me.Count Then Me.Item(mSelectedIDs(i)).GetProprietesFromBackground(Back.Interieur)
                    Next

            End Select
        End Sub

        ''' <summary>Change l'ensemble des propriétées des objects intérieures par rapport aux propriétés du calque.</summary>
        Public Sub ChangeProprietesItemsInterieur()
            Dim i As Integer

            Select Case TypeParent

                Case Fonctions.TypeDeParent.Flux
                    ChangeProprietesItemsFleches()

                Case Else
                    For i = 0 To Count - 1
                        Me.Item(i).GetProprietesFromBackground(Back.Interieur)
                    Next

            End Select
        End Sub

        ''' <summary>Affecte la propriété dessiner à tous les Items du calque.</summary>
        ''' <param name="IsDraw">Vrai ou faux.</param>
        Public Function SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Me.Item(i).IsDessine = IsDraw
            Next
        End Function

        ''' <summary>Vrai si au moins un objet du calque est dessinable.</summary>
        ''' <returns>True ou False.</returns>
        Public Function IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            Dim i As Integer
            For i = 0 To Me.Count - 1
                ' Falls through to the default False when no item is drawn or the layer is empty.
                If Me.Item(i).IsDessine Then Return True
            Next
        End Function

        ''' <summary>Vrai si tous les objets du calque sont dessinables.</summary>
        ''' <returns>True ou False.</returns>
        Public Function IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            Dim i As Integer
            For i = 0 To Me.Count - 1
                If Not Me.Item(i).IsDessine Then Return False
            Next
            ' An empty layer counts as all drawn (True), while IsDessine returns False for it.
            Return True
        End Function

        ''' <summary>Vrai si un objet du calque se trouve à la localisation.</summary>
        ''' <param name="x">Composante en X.</param>
        ''' <param name="y">Composante en Y.</param>
        ''' <returns>True ou False</returns>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem
            ' At an undrawable zoom, the result is the default False.
            If Not IsDrawableZoom() Then Exit Function

            If TreeQuadIndex Is Nothing Then Return GetItem(x, y) IsNot Nothing

            Dim ReelPoint As Parseur.GeoProjections.MyTriPoint = Carte.GetReelCoordonneesFromPTPBox(x, y)
            ' The query box is 2 units wide in map coordinates, centred on the click: a click
            ' mapped to (100, 50) searches from (99, 49) to (101, 51).
            Dim ObjQuad As List(Of Parseur.GeoProjections.IQuadObject) = TreeQuadIndex.Query(New Parseur.GeoProjections.MyRectangleF(ReelPoint.X - 1, ReelPoint.Y - 1, 2, 2))
            ' The first result answers True; an empty result falls through to False, as does an
            ' undrawable zoom.
            For i = 0 To ObjQuad.Count - 1
                Return True
            Next
        End Function

        ''' <summary>Renvoi l'objet à l'index correspondant à la localisation si celui ci est onObject.</summary>
        ''' <param name="x">Composante en X.</param>
        ''' <param name="y">Composante en Y.</param>
        ''' <returns>L'objet à la localisation sinon Nothing.</returns>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            If Not IsDrawableZoom() Then Exit Function

            If TreeQuadIndex Is Nothing Then
                For j As Integer = 0 To Me.Count - 1
                    Select Case TypeParent
                        Case Fonctions.TypeDeParent.Flux
                            If Me.Item(j).ToFlu.IsOnObject(x, y) = True Then Return Me.Item(j)

                        Case Else
                            If Me.Item(j).GetCarteBounds().Contains(New System.Drawing.Point(x, y)) Then Return Me.Item(j)
                    End Select
                Next
                Return Nothing
            End If

            Dim ReelPoint As Parseur.GeoProjections.MyTriPoint = Carte.GetReelCoordonneesFromPTPBox(x, y)
            Dim ObjQuad As List(Of Parseur.GeoProjections.IQuadObject) = TreeQuadIndex.Query(New Parseur.GeoProjections.MyRectangleF(ReelPoint.X - 1, ReelPoint.Y - 1, 2, 2))
            For i = 0 To ObjQuad.Count - 1
                ' Returns the first object of the query result, so the index's result order
                ' decides among overlapping items; Nothing if none.
                Return ObjQuad(i)
            Next

        End Function

        ''' <summary>Renvoi la ligne de l'objet à l'index correspondant à la localisation si celui ci est onObject.</summary>
        ''' <param name="x">Composante en X.</param>
        ''' <param name="y">Composante en Y.</param>
        ''' <returns>La ligne de l'objet à la localisation sinon -1.</returns>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            ' At an undrawable zoom, -1 is returned as for a miss.
            If Not IsDrawableZoom() Then Return -1

            Dim ObjQuad As List(Of Parseur.GeoProjections.IQuadObject)
            Dim ReelPoint As Parseur.GeoProjections.MyTriPoint = Carte.GetReelCoordonneesFromPTPBox(x, y)
            Dim i As Integer

            If TreeQuadIndex IsNot Nothing Then

                ObjQuad = TreeQuadIndex.Query(New Parseur.GeoProjections.MyRectangleF(ReelPoint.X - 1, ReelPoint.Y - 1, 2, 2))

                For i = 0 To ObjQuad.Count - 1
                    ' Returns the item's Row, not its position in this list.
                    Return ObjQuad(i).Row
                Next
            Else
                For i = 0 To Me.Count - 1
                    Select Case TypeParent
                        Case Fonctions.TypeDeParent.Flux
                            If Me.Item(i).ToFlu.IsOnObject(x, y) = True Then Return Me.Item(i).Row

                        Case Else
                            If Me.Item(i).GetCarteBounds().Contains(New System.Drawing.Point(x, y)) Then Return Me.Item(i).Row
                    End Select
                Next
            End If
            Return -1
        End Function

        ''' <summary>Renvoi le premier identifiant libre formé du suffixe suivi d'un numéro.</summary>
        ''' <returns>Le nouvel identifiant.</returns>
        Public Overridable Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
            ' Numbering starts at 1 and the first free number wins, so gaps are reused: with only
            ' "P2" present, suffix "P" gives "P1"; with "P1" and "P2", it gives "P3".
            Dim IndexID As Integer = 1
            While ItemExiste(Suffixe & IndexID.ToString)
                IndexID += 1
            End While
            Return Suffixe & IndexID.ToString
        End Function

        ''' <summary>Verifie si un item est présent dans la factory.</summary>
        ''' <param name="ID">ID à tester.</param>
        Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
            For Each Item As ICoucheItemMSH In Me
                If Item.Identifiant = ID Then Return True
            Next
        End Function

        ''' <summary>Retourne si la localisation est située sur la légende du calque.</summary>
        ''' <param name="x">Composante en X.</param>
        ''' <param name="y">Composante en Y.</param>
        ''' <returns>True si sur la légende.</returns>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            ' At an undrawable zoom, the result is the default False.
            If Not IsDrawableZoom() Then Exit Function
            Return Graphs.Legend.IsOnObject(x, y)
        End Function

        ''' <summary>Retourne si la localisation est située sur le graph de la légende du calque.</summary>
        ''' <param name="x">Composante en X.</param>
        ''' <param name="y">Composante en Y.</param>
        ''' <returns>True si sur le graph de la légende.</returns>
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            If Not IsDrawableZoom() Then Exit Function
            Return Graphs.GraphLegend.IsOnGraph(x, y)
        End Function

#End Region

#Region " Sauvegarde des tables "

        ''' <summary>Sauvegarde les path des fichiers utiliser par le calque.</summary>
        Public Overridable Sub SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            ' Without a loaded table there is no path to record.
            If TableSELRAZO Is Nothing Then Exit Sub
            PathTableSELRAZO = TableSELRAZO.Fichier
            SetLibrairieEtNom()
        End Sub

        ''' <summary>Permet de savoir quelle librairie était utilisé pour ce calque et mémorise le nom de la table.</summary>
        Public Sub SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            ' Without a stored path there is nothing to resolve.
            If PathTableSELRAZO = Nothing Then Exit Sub

            ' An unknown folder triggers an offer to register it as a library; the check is
            ' repeated below because the user may decline or cancel.
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(IO.Path.GetDirectoryName(PathTableSELRAZO)) Then
                If LANGMESSAGES.GetOuiNon("Carte.118", "PATH", IO.Path.GetDirectoryName(PathTableSELRAZO)) = System.Windows.Forms.DialogResult.Yes Then
                    With New Global.SELRAZO.Windows.Forms.Library(IO.Path.GetDirectoryName(PathTableSELRAZO))
                        .ShowDialog()
                    End With
                End If
            End If

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(IO.Path.GetDirectoryName(PathTableSELRAZO)) Then
                LibTableSELRAZO = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(IO.Path.GetDirectoryName(PathTableSELRAZO))
                NomFicTableSELRAZO = System.IO.Path.GetFileNameWithoutExtension(PathTableSELRAZO)
                ' The source shape file sits beside the table with the same base name:
                ' "dir\communes.selrazo" gives "communes" and "dir\communes.msh".
                FichierSourceMSH = System.IO.Path.Combine(IO.Path.GetDirectoryName(PathTableSELRAZO), NomFicTableSELRAZO & ".msh")
            End If
        End Sub

        ''' <summary>Ouvre la table SELRAZO et le fichier source du calque et fusionne la variable trait avec celle existante.</summary>
        ''' <returns>True si la table et le msh s'ouvre.</returns>
        Public Overridable Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH

            ' The stored path is tried first; otherwise the table is searched by name in the
            ' remembered library.
            If IO.File.Exists(PathTableSELRAZO) Then
                TableSELRAZO = New MyTable : TableSELRAZO.Fichier = PathTableSELRAZO
            Else
                If LibTableSELRAZO <> Nothing Then

                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTableSELRAZO) Then
                        Dim Chemin As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(LibTableSELRAZO)
                        ' The library lookup only finds the table under the ".selrazo" extension.
                        If System.IO.File.Exists(System.IO.Path.Combine(Chemin, NomFicTableSELRAZO & ".selrazo")) Then
                            PathTableSELRAZO = System.IO.Path.Combine(Chemin, NomFicTableSELRAZO & ".selrazo")
                            TableSELRAZO = New MyTable : TableSELRAZO.Fichier = PathTableSELRAZO
                        Else
                            LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.78") & NomFicTableSELRAZO & LANGMESSAGES.GetStringByNumber("Carte.79") & LibTableSELRAZO & "." & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.80"))
                            Return False
                        End If
                    Else
                        LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.82", "LIB", LibTableSELRAZO) & vbCrLf & LANGMESSAGES.GetStringByNumber("Carte.81"))
                        Return False
                    End If
                Else
                    ' With neither a library nor a path, only a warning is shown.
                    If PathTableSELRAZO = Nothing Then LANGMESSAGES.GetAvertissement("Carte.83", "GROUPE", GR) : Return False
                    MsgBox("Le fichier " & PathTableSELRAZO & " est introuvable." & vbCrLf & "Si vous disposez du fichier, créez l'arborescence, placez le dedans et réessayez." & vbCrLf & vbCrLf & "La carte est ouverte sans les points " & GR & ".", MsgBoxStyle.Information, LANGMESSAGES.GetStringByNumber("Avertissement"))
                    Return False
                End If
            End If

            ' The current variables are cloned so that their settings can be carried onto the list
            ' re-imported from the table.
            Dim varTemp As Base.Variables.MyVariables = Variables.Clone

            Variables = New Base.Variables.MyVariables
            Variables.AddImport(TableSELRAZO.VariablesAttributs)
            Variables.SetProprietes(varTemp)
            ' The clone is only needed while its properties are copied.
            varTemp.Dispose()

            ' An id index that no longer fits the new variable list is reset to -1, meaning no id
            ' variable.
            If IDIndex >= Variables.Count Then IDIndex = -1

            ' Falls back to the table's path with its extension replaced: "dir\pays.selrazo" gives
            ' "dir\pays.msh".
            If Not IO.File.Exists(FichierSourceMSH) Then FichierSourceMSH = PathTableSELRAZO.Substring(0, PathTableSELRAZO.LastIndexOf(".")) & ".msh"
            If Not IO.File.Exists(FichierSourceMSH) Then LANGMESSAGES.GetAvertissement("Carte.168", "FICHIER", FichierSourceMSH) : Return False

            Return True
        End Function

        ''' <summary> Ouvre une boite de sélection de variable si la variable Pathtable prend des valeurs fonction et affecte la variable au calque. </summary>
        Public Sub OuvreValeurFonction(ByVal Path As String, ByVal IndexID As Integer, ByVal Redessine As Boolean) Implements IAttributable.OuvreValeurFonction
            Dim Tb As New MyTable
            Tb.Fichier = Path
            ' Only a table with attribute variables leads to the dialog.
            If Not Tb.VariablesAttributs Is Nothing Then
                With New ValeursFonction(Path, IndexID)
                    If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        CarteControl.onAffichePGM(.Syntaxe)
                        CarteControl.onCompile(.Syntaxe, True, False)

                        'il faut determiner les ID et attribut pour la fonction
                        'retrouve les index des variables retenue
                        Dim TbTp As New MyTable
                        TbTp.Fichier = .FichierSortie
                        ' Positions are looked up by name in the generated output table, since
                        ' OuvreValeur takes positions in that file.
                        Dim IDvar As Integer = TbTp.VariablesAttributs.IndiceVariable(.VarID.Nom)
                        Dim iVal As Integer = TbTp.VariablesAttributs.IndiceVariable(.VarValeur(0).Nom)

                        OuvreValeur(.FichierSortie, IDvar, iVal, Redessine)
                    End If
                End With
            End If
        End Sub

        ''' <summary>Joint la table au calque par son identifiant et applique la variable de valeur.</summary>
        ''' <param name="Path">Chemin de la table à ouvrir.</param>
        Public Sub OuvreValeur(ByVal Path As String, ByVal iID As Integer, ByVal iVal As Integer, ByVal Redessine As Boolean) Implements IAttributable.OuvreValeur
            Dim TbTp As New MyTable
            TbTp.Fichier = Path

            ' NomVar is indexed one above the zero-based iID and iVal.
            Dim IDVar As String = TbTp.NomVar(iID + 1)
            Dim NomVar As String = TbTp.NomVar(iVal + 1)
            Dim VAR As Parseur.MyVariables = TbTp.VariablesAttributs

            ' Without a layer table, the table being joined becomes the layer's table after a
            ' warning.
            If TableSELRAZO Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.73")
                TableSELRAZO = New MyTable
                TableSELRAZO.Fichier = TbTp.Fichier
            End If

            ' The join needs the layer's id variable; without it nothing is joined.
            If IDIndex < 0 Then LANGMESSAGES.GetAvertissement("Carte.47") : Exit Sub

            ' The id variable's name is read before both tables are closed.
            Dim IDVARMIG As String = TableSELRAZO.mVariables.Item(IDIndex).Nom

            TableSELRAZO.CloseTable()
            TbTp.CloseTable()

            ' The join column must hold ids; otherwise the join is refused with its name in the
            ' warning.
            If Not Base.MyFichier.IsIDVar(TbTp.Fichier, iID) Then
                LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Carte.46", "TABLE", TbTp.Fichier).Replace("##CHID##", IDVar))
                Exit Sub
            End If

            'fusionne les variables
            Base.MyFichier.SetHandle(CarteControl)
            Base.MyFichier.JointureGaucheID(Me, TbTp, IDVARMIG, IDVar, False)
            Base.MyFichier.RemoveHandle(CarteControl)
            CarteControl.GenereSyntaxeJOINTUREFICHIER(TbTp.Fichier, IDVARMIG)
            ' The same path is assigned again after the join, before VariablesAttributs is read
            ' again below.
            TableSELRAZO.Fichier = TableSELRAZO.Fichier

            'redefini les variables
            VAR = TableSELRAZO.VariablesAttributs : iID = VAR.IndiceVariable(IDVARMIG) : iVal = VAR.IndiceVariable(NomVar)

            'attributs les nouvelles variables
            ClearValeurs(False)
            ' Old variables are cleared and rebuilt from the joined table's list.
            ClearVariables()
            InitVariables(VAR)

            ' The value variable is applied only if its name was found in the joined table;
            ' otherwise iVal is -1.
            If iVal > -1 Then SetValeurVar(NomVar, True, True) : CarteControl.GenereSyntaxeSETVALEURVAR(NomVar)
            ActiverCouche()

            CarteControl.onAfficheDonnees(CarteControl, TableSELRAZO.Fichier)
            CarteControl.DataBind(True)
            CarteControl.DCBind()
        End Sub

#End Region

    End Class


End Namespace
