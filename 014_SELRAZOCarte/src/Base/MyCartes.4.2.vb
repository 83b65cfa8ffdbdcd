' Keeps a layer of map zones (MyCarte items) and manages label sets, removal and ID lookup, path
' opening, text macros, graphic selection, zone groups, the spatial index and layer extents.
' Lookups by ID use the optional ID index mIDIndexIndex when it exists, and otherwise a linear
' scan that resumes from the shared cursor iAccel. Removing items shifts row positions, so the ID
' index stays consistent only if ConstruitIDIndex is called afterwards, which the ReconstruitIndex
' flag requests. Region selection and spatial-index rebuilding depend on each item's points or
' paths being open, and open them on demand. The quadtree mTreeQuad is shared by selection, the
' included-region query and the partial index rebuild.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config.Index
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Utilities
Imports Def = SELRAZO.Config.Déclarations

Namespace Base

Partial Public Class MyCartes
    Inherits CollectionBase
    Implements System.ICloneable
    Implements System.IDisposable
    Implements System.Runtime.Serialization.ISerializable
    Implements ICalque
    Implements IDiscretisable
    Implements IAttributable
    Implements ILegendable
    Implements IEtiquettable
    Implements IDrawable
    Implements IRapportable
    Implements IRequetable
    Implements ITableauAble
    Implements ICarte

#Region "Méthodes globales sur les cartes"
    ''' <summary>
    ''' Acts only when this collection owns the label set with that ID. It then copies the set's
    ''' macro text into the same-ID label of every item and marks each one as displayed.
    ''' </summary>
    Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
        If mEtiquettes.CleExiste(ID) Then
            Dim e As IEtiquettes = mEtiquettes(ID)
            If e.ParentObjet Is Me Then
                For Each Cs As MyCarte In Me.List
                    With Cs.mEtiquettes(ID)
                        .MacroTexte = e.MacroTexte
                        .IsAffiche = True
                    End With
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' A label set is cleared from the layer and then removed from the dictionary, but only when
    ''' this collection is its parent. Sets owned by other objects are left untouched.
    ''' </summary>
    Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
        If mEtiquettes.CleExiste(ID) Then
            Dim e As IEtiquettes = _
              mEtiquettes(ID)
            If e.ParentObjet Is Me Then
                mEtiquettes.ClearEtiquettesCouche(ID)
                mEtiquettes.Remove(ID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works on a single item chosen by its row position, not by its ID.
    ''' </summary>
    Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
        Me(Index).mEtiquettes.RemoveSimple(ID)
    End Sub
    ''' <summary>
    ''' Stores the result of Et.Clone under Et.ID in the item at that row position.
    ''' </summary>
    Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
        Me(Index).mEtiquettes.AddSimple(Et.ID, Et.Clone)
    End Sub

    ''' <summary>
    ''' Copies this layer's background settings into the item R.
    ''' </summary>
    Public Sub SetProprietesTo(ByRef R As MyCarte)
        R.mBack.GetProprietesFromBackground(Me.mBack)
    End Sub
    ''' <summary>
    ''' Background settings come from R. ChangeProprietesItems then runs so the items reflect the
    ''' new settings.
    ''' </summary>
    Public Sub GetProprietesFromCartes(ByRef R As MyCartes)
        mBack.GetProprietesFromBackground(R.mBack)
        ChangeProprietesItems()
    End Sub
    Public Sub GetProprietesFromCarte(ByRef R As MyCarte)
        mBack.GetProprietesFromBackground(R.mBack)
        ChangeProprietesItems()
    End Sub
#End Region

#Region "Méthodes de remplissage de la collection"

    ''' <summary>
    ''' Starts at the current count and steps up until an ID is unused. With three items whose IDs
    ''' are "0", "1" and "3", it tests "3" (taken) and returns "4".
    ''' </summary>
    Private Function GetFreeID() As String
        Dim Valeur As Integer = Me.Count
        While IDExiste(Valeur.ToString)
            Valeur += 1
        End While
        Return Valeur.ToString
    End Function
    ''' <summary>
    ''' Numbering starts at 1 after the prefix. With prefix "Z" and "Z1" already present, it returns
    ''' "Z2".
    ''' </summary>
    Public Function GetFreeID(ByVal Suffixe As String) As String
        Dim Valeur As Integer = 1
        While IDExiste(Suffixe & Valeur.ToString)
            Valeur += 1
        End While
        Return Suffixe & Valeur.ToString
    End Function
    ''' <summary>
    ''' With an ID index, the first row found for each ID is collected and the rows are sorted, then
    ''' removed from the highest down. Deleting rows 2 and 5 in that order keeps row 5 valid when it
    ''' is reached. IDs that are not found are skipped. Without an index, each ID is removed by a
    ''' scan, and the index rebuild runs at most once, at the end.
    ''' </summary>
    Public Sub Remove(ByVal AIDToRemove As ArrayList, ByVal ReconstruitIndex As Boolean)
        If Not (mIDIndexIndex Is Nothing) Then
            Dim RowsToRemove As New MyRowIDArray
            For i As Integer = 0 To AIDToRemove.Count - 1
                Dim v As New MyStringIndexValue(AIDToRemove(i))
                Dim RowIDArray As MyRowIDArray = mIDIndexIndex.SearchEgal(v)
                If RowIDArray.Count > 0 Then RowsToRemove.Add(RowIDArray(0))
            Next
            RowsToRemove.Sort()
            For i As Integer = RowsToRemove.Count - 1 To 0 Step -1
                Me.List.RemoveAt(RowsToRemove(i))
            Next
        Else
            For i As Integer = 0 To AIDToRemove.Count - 1
                Remove(AIDToRemove(i), False)
            Next
        End If
        If ReconstruitIndex Then
            ConstruitIDIndex()
        End If
    End Sub
    ''' <summary>
    ''' The ID index is tried first. If it finds nothing, the code falls back to a scan from iAccel
    ''' to the end, then from the start. After a removal, iAccel moves to one before the removed
    ''' row, clamped at 0: removing row 4 leaves it at 3. Without ReconstruitIndex, index entries
    ''' for later rows point one position too far.
    ''' </summary>
    Public Sub Remove(ByVal Id As String, ByVal ReconstruitIndex As Boolean)
        If Not (mIDIndexIndex Is Nothing) Then
            Dim v As New MyStringIndexValue(Id)
            Dim RowIDArray As MyRowIDArray = mIDIndexIndex.SearchEgal(v)
            If RowIDArray.Count > 0 Then
                Me.List.RemoveAt(RowIDArray(0))
                If ReconstruitIndex Then
                    ConstruitIDIndex()
                End If
                Exit Sub
            End If
        End If
        For i As Integer = iAccel To Me.List.Count - 1
            Dim C_ID As String = CType(List.Item(i), MyCarte).ID
            If C_ID = Id Then
                iAccel = i - 1
                If iAccel = -1 Then iAccel = 0
                List.RemoveAt(i)
                If ReconstruitIndex Then
                    ConstruitIDIndex()
                End If
                Exit Sub
            End If
        Next
        For i As Integer = 0 To System.Math.Min(iAccel, Me.List.Count - 1)
            Dim C_ID As String = _
                    CType(List.Item(i), MyCarte).ID
            If C_ID = Id Then
                iAccel = i - 1
                If iAccel = -1 Then iAccel = 0
                List.RemoveAt(i)
                If ReconstruitIndex Then
                    ConstruitIDIndex()
                End If
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' An out-of-range row is ignored silently, and any exception from the removal or the rebuild
    ''' is swallowed.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer, ByVal ReconstruitIndex As Boolean)
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        Try
            Me.List.RemoveAt(Index)
            If ReconstruitIndex Then
                ConstruitIDIndex()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A miss in the ID index does not end the search; the linear scan still runs. The scan goes
    ''' from iAccel to the end and then wraps from 0 to iAccel - 1. Both loops check bounds because
    ''' iAccel can lie outside the list after removals. A hit moves iAccel to that row, so repeated
    ''' nearby lookups, as in GetFreeID, stay short.
    ''' </summary>
    Public Function IDExiste(ByVal ID As String) As Boolean
        If Not (mIDIndexIndex Is Nothing) Then
            Dim v As New MyStringIndexValue(ID)
            Dim ID_Row As MyRowIDArray = mIDIndexIndex.SearchEgal(v)
            If ID_Row.Count > 0 Then Return True
        End If
        For i As Integer = iAccel To Me.List.Count - 1
            If i >= 0 Then
                Dim C_ID As String = CType(List.Item(i), MyCarte).ID
                If C_ID = ID Then
                    iAccel = i
                    Return True
                End If
            End If
        Next
        For i As Integer = 0 To iAccel - 1
            If i < Me.List.Count Then
                Dim C_ID As String = _
                        CType(List.Item(i), MyCarte).ID
                If C_ID = ID Then
                    iAccel = i
                    Return True
                End If
            End If
        Next
        Return False
    End Function

#End Region

#Region "Utilitaires IDictionaryA, Arrays etc..."
    '---------------------------------------------------
    'Lien entre les cartes et le reste de la carte
    '--------------------------------------------------
    Public Sub OpenPaths()
        ' Builds the graphic paths of every item that has point data.
        For Each c As MyCarte In List
            If Not (c.mPts Is Nothing) Then
                c.mPts.OpenPath()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Takes only the items returned by a quadtree query; each element is cast to MyCarte.
    ''' </summary>
    Public Sub OpenPaths(ByVal LQuad As List(Of IQuadObject))
        For Each c As MyCarte In LQuad
            If Not (c.mPts Is Nothing) Then
                c.mPts.OpenPath()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Disposes each path and sets the array to Nothing. SelectRegion detects that state and
    ''' reopens the paths when it needs them.
    ''' </summary>
    Public Sub ClosePaths()
        For Each c As MyCarte In List
            If Not (c.mPts Is Nothing) Then
                If Not (c.mPts.Path Is Nothing) Then
                    For i As Integer = 0 To c.mPts.Path.Length - 1
                        If Not (c.mPts.Path(i) Is Nothing) Then
                            c.mPts.Path(i).Dispose()
                        End If
                    Next
                    c.mPts.Path = Nothing
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Replaces "&amp;" followed by decimal digits with the character of that code when it is
    ''' between 1 and 255. For "A&amp;65B", the digits give 6 and then 65, and "&amp;65" becomes
    ''' Chr(65), giving "AAB". Digits stop being read once the value passes 100, so "&amp;1234"
    ''' reads 123, and "4" stays as text. Replace changes every occurrence of that sequence. A
    ''' trailing "&amp;" ends the loop.
    ''' </summary>
    Public Function GetTexteASCII(ByVal St As String) As String
        If St Is Nothing Then Return St
        Dim n As Integer
        Dim S1 As String = St
        Do Until n = -1
            If S1.IndexOf("&", n) >= 0 Then
                n = S1.IndexOf("&", n)
                Dim i As Integer = 0
                If n + 1 < S1.Length Then
                    Do Until Not IsNumeric(S1.Substring(n + 1, 1)) Or _
                                i > 100

                        i = 10 * i + CInt(S1.Substring(n + 1, 1))
                        n += 1
                        If n + 1 >= S1.Length Then Exit Do
                    Loop
                Else
                    Exit Do
                End If
                If i > 0 And i < 256 Then
                    S1 = S1.Replace("&" & i.ToString, Chr(i))
                    ' The cursor moves back by the number of digits removed, so the search resumes
                    ' just after the inserted character.
                    n -= i.ToString.Length
                End If
                n += 1
            Else
                Exit Do
            End If
        Loop
        Return S1
    End Function
    ''' <summary>
    ''' Replaces the literal, case-sensitive macros with this layer's values. Statistics macros are
    ''' then expanded, and legend macros too when an interval classification exists.
    ''' </summary>
    Public Function GetTexteTitre(ByVal St As String) As String
        If St Is Nothing Then Return St
        Dim S1 As String = St
        S1 = S1.Replace("&libelle", LibelleCarte)
        S1 = S1.Replace("&valeur", LabelValeur)
        S1 = S1.Replace("&id", IDCarte)
        S1 = S1.Replace("&niveau", NiveauCarte.ToString)
        S1 = S1.Replace("&detail", NiveauDetail.ToString)
        S1 = S1.Replace("&nb", Count.ToString)
        S1 = Me.Stat.GetTexte(S1)
        If Not mInterval Is Nothing Then
            S1 = mInterval.mLegends.GetTexteGlobal(S1)
        End If
        Return S1
    End Function
    ''' <summary>
    ''' Returns the five sub-collections in a fixed order: polygons, towns, networks, circles,
    ''' flows.
    ''' </summary>
    Public Function GetArrayIDictionaryIA() As ArrayList
        Dim arr As New ArrayList
        arr.Add(mPolygones)
        arr.Add(mVilles)
        arr.Add(mReseaux)
        arr.Add(mCercles)
        arr.Add(mFlux)
        Return arr
    End Function

    Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject)
        Get
            Return mTreeQuad
        End Get
        Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
            mTreeQuad = value
        End Set
    End Property
#End Region

#Region "Les calques"

#Region "Nom du calque"
    ''' <summary>
    ''' Nothing changes unless a SELRAZO table is attached. When one is, the table file and the MSH
    ''' source both move to the new base name, and the points are closed and reopened so they are
    ''' read from the renamed file. A path shorter than four characters makes Substring throw.
    ''' </summary>
    Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche
        ' The last four characters are taken as the extension, so "zones.dbf" gives
        ' "zones.selrazo" and "zones.msh".
        Dim NewPathSelrazo As String = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
        Dim NewPathPts As String = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
        If Not TableSELRAZO Is Nothing Then
            TableSELRAZO.Fichier = NewPathSelrazo
            FichierSourceMSH = NewPathPts
            ClosePTS()
            OpenPTS()
        End If
    End Sub
#End Region
#End Region
#Region "Propriétés des carroyages"
    ''' <summary>
    ''' Returns the fixed layer names first, then the ID of each label set whose parent is this
    ''' collection. As a side effect, a label whose parent has the same layer name is rebound to
    ''' this collection before the ownership test.
    ''' </summary>
    Public Function GetListeCalques() As Config.MyStringArray Implements IAttributable.GetListeCalques
        Dim ListeCalques As New Config.MyStringArray
        Dim NameCarroyage As String = NomCouche.ToUpper
        ListeCalques.Add(Calque_INTERIEUR)
        ListeCalques.Add(Calque_CARROYAGE)
        ListeCalques.Add(Calque_CONTOURS)
        ListeCalques.Add(Calque_CONTOURS2)
        ListeCalques.Add(Calque_CONTOURS3D)
        ListeCalques.Add(Calque_DIAGRAMMES)
        ListeCalques.Add(Calque_INTERIEUR_ICONES)
        ListeCalques.Add(Calque_LEGENDES)
        ListeCalques.Add("LEGENDES DES CLASSES HISTO")
        ListeCalques.Add(Calque_LEGENDESDIAGRAMMES)
        ListeCalques.Add("LEGENDES DES DIAGRAMMES GRAPH")
        ListeCalques.Add(Calque_SYMBOLE)
        For Each kvp As DictionaryEntry In mEtiquettes
            Dim e As MyEtiquette = kvp.Value
            If TypeOf e Is MyEtiquette Then
                If e.ParentObjet.NomCouche = NomCouche Then
                    e.ParentObjet = Me
                End If
            End If
            Dim IEt As IEtiquettable = e.ParentObjet
            If IEt Is Me Then
                ListeCalques.Add(e.ID)
            End If
        Next
        Return ListeCalques
    End Function
    Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
        MyIAttributableUtilities.RemoveCalques(Me, Me)
    End Sub

#End Region

#Region "Affichage des cartes"
    ''' <summary>
    ''' A redraw is requested only when the value actually changes and Redraw is True. SetVisible
    ''' runs on every assignment, so the other layers are updated even when the value is unchanged.
    ''' </summary>
    Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
        Get
            Return mIsCoucheVisible
        End Get
        Set(ByVal Value As Boolean)
            Dim bRedraw As Boolean = False
            If Not mIsCoucheVisible = Value Then
                mIsCoucheVisible = Value
                If Redraw Then
                    bRedraw = True
                End If
            End If
            SetVisible(bRedraw)

        End Set
    End Property

    Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
        MyIAttributableUtilities.SetVisible(Me, Me, Redraw)
    End Sub
#End Region

#Region "Sélection graphique sur les cartes couches"
    ''' <summary>
    ''' Returns row positions 0 to Count - 1, not IDs.
    ''' </summary>
    Public Function SelectALL() As MyRowIDArray Implements IAttributable.SelectALL
        Dim _IDSelected As New MyRowIDArray
        For i As Integer = 0 To Count - 1
            _IDSelected.Add(i)
        Next
        Return _IDSelected
    End Function

    ''' <summary>
    ''' The region's bounds are measured with a temporary Graphics from mP, which is disposed at
    ''' once. When the quadtree exists, it narrows the candidates to items overlapping those bounds;
    ''' otherwise every item is tested. Each match adds the item's Row.
    ''' </summary>
    Public Function SelectRegion(ByVal R As Region, ByVal Inter As Fonctions.TypeIntersection) As MyRowIDArray Implements IAttributable.SelectRegion
        Dim _IDSelected As New MyRowIDArray()

        Dim g As Graphics = mP.CreateGraphics
        Dim rb As RectangleF = R.GetBounds(g)
        Dim vBounds As New MyRectangleF(rb.X, rb.Y, rb.Width, rb.Height)
        g.Dispose()
        Dim lq As List(Of IQuadObject)
        If Not mTreeQuad Is Nothing Then
            lq = mTreeQuad.Query(vBounds)
        Else
            lq = New List(Of IQuadObject)
            For i As Integer = 0 To Count - 1
                lq.Add(Me(i))
            Next
        End If

        Select Case Inter
            ' Centroid mode opens an item's points when needed and tests the centre of its main
            ' part.
            Case Fonctions.TypeIntersection.Centroid
                For i As Integer = 0 To lq.Count - 1
                    Dim Cs As MyCarte = lq(i)
                    If Not Cs.IsOpenPTS Then
                        Cs.OpenPTS()
                    End If
                    Dim p As MyTriPoint = Cs.mPts(Cs.GetMajeurPointsIndex()).Center
                    If MyIntersection.IsCentroid(R, p.ToPointF()) Then
                        _IDSelected.Add(lq(i).Row)
                    End If
                Next
            ' Paths are opened for the candidates only when the first item has none, so this
            ' assumes every item shares that state. Items still without a path are skipped.
            Case Fonctions.TypeIntersection.Inclusion
                If Me.Count > 0 Then
                    If Me(0).mPts.Path Is Nothing Then _
                    OpenPaths(lq)
                End If
                For i As Integer = 0 To lq.Count - 1
                    Dim Cs As MyCarte = lq(i)
                    If Not (Cs.mPts.Path Is Nothing) Then
                        If MyIntersection.IsInclus(R, Cs.mPts.Path) Then
                            _IDSelected.Add(lq(i).Row)
                        End If
                    End If
                Next
            ' Uses the same path-opening rule as inclusion, but accepts any overlap with the
            ' region.
            Case Fonctions.TypeIntersection.Intersection
                If Me.Count > 0 Then
                    If Me(0).mPts.Path Is Nothing Then _
                    OpenPaths(lq)
                End If
                For i As Integer = 0 To lq.Count - 1
                    Dim Cs As MyCarte = lq(i)
                    If Not (Cs.mPts.Path Is Nothing) Then
                        If MyIntersection.IsIntersect(R, Cs.mPts.Path) Then
                            _IDSelected.Add(lq(i).Row)
                        End If
                    End If
                Next

        End Select
        Return _IDSelected
    End Function
    ''' <summary>
    ''' Requires mTreeQuad. The panel rectangle is converted to real coordinates for the query. A
    ''' path is added only if its bounds lie entirely within the view, that is, if clipping its
    ''' bounds leaves them unchanged. Bounds of (10,10,20,20) in an 800x600 view qualify; a path
    ''' crossing an edge is cropped, so it fails the test.
    ''' </summary>
    Public Function GetRegionCartesIncluses() As Region
        Dim RV As New RectangleF(0, 0, mP.P.Width, mP.P.Height)
        Dim vBounds As MyRectangleF = Me.GetReelBoundsFromPTPBox(RV)
        Dim lq As List(Of IQuadObject) = mTreeQuad.Query(vBounds)
        Dim reg As New Region
        reg.MakeEmpty()
        For i As Integer = 0 To lq.Count - 1
            Dim Cs As MyCarte = CType(lq(i), MyCarte)
            Dim pt() As GraphicsPath = Cs.GetPath
            For Each p As GraphicsPath In pt
                Dim r As RectangleF = RectangleF.Intersect(RV, p.GetBounds())
                If r.Equals(p.GetBounds()) Then
                    reg.Union(p)
                End If
            Next
        Next
        Return reg
    End Function
#End Region

#Region "Les groupes de zones d'une carte"

    ''' <summary>Vide les propriétés groupes de toutes les cartes de la couche</summary>
    Public Sub ClearGroupes()
        For Each cs As MyCarte In List
            cs.mGroupes.Clear()
        Next
    End Sub

    ''' <summary>Renvoie vrai si le nom du groupe GR existe, Faux sinon</summary>
    ''' <param name="GR">Groupe à vérifier</param>
    Public Function GRExiste(ByVal GR As String) As Boolean
        ' Stops at the first item that belongs to the group.
        For Each cs As MyCarte In List
            If cs.mGroupes.Contains(GR) Then Return True
        Next
        Return False
    End Function

    ''' <summary>Renvoie la liste de tous les noms de groupes de zones de la couche</summary>
    Public Function GetListeGroupes() As Config.MyStringArray
        Dim Liste As New Config.MyStringArray
        For Each cs As MyCarte In List
            For i As Integer = 0 To cs.mGroupes.Count - 1
                ' Uses a linear Contains check, so names keep the order of their first appearance
                ' and are not repeated.
                If Not Liste.Contains(cs.mGroupes(i)) Then
                    Liste.Add(cs.mGroupes(i))
                End If
            Next
        Next
        Return Liste
    End Function
    ''' <summary>
    ''' Maps each group name to the rows of its members. For example, items 0 and 2 in group "A"
    ''' give {"A": [0, 2]}. An item in several groups appears under each of them.
    ''' </summary>
    Public Function GetListeGroupesWithIDs() As Hashtable
        Dim Liste As New Hashtable
        For index As Integer = 0 To Me.List.Count - 1
            Dim cs As MyCarte = Me(index)
            For v As Integer = 0 To cs.mGroupes.Count - 1
                Dim gr As String = cs.mGroupes(v)
                If Not Liste.Contains(gr) Then
                    Liste.Add(gr, New MyRowIDArray)
                End If
                Dim rs As MyRowIDArray = CType(Liste(gr), MyRowIDArray)
                rs.Add(index)
            Next
        Next
        Return Liste
    End Function
    ''' <summary>Renvoie la liste des carteIDs suivant le groupe choisi</summary>
    Public Function GetListeIDZonesDansGroupe(ByVal GR As String) As ArrayList
        ' Returns zone IDs, not rows, in collection order.
        Dim ListeIDZones As New ArrayList
        For i As Integer = 0 To Me.List.Count - 1
            Dim Cs As MyCarte = Me(i)
            If Cs.mGroupes.Contains(GR) Then
                ListeIDZones.Add(Cs.ID)
            End If
        Next
        Return ListeIDZones
    End Function

#End Region

#Region " Browse "
    ''' <summary>
    ''' Stores the drawing frame rectangle.
    ''' </summary>
    Public Sub SetCadreDessin(ByVal R As Rectangle)
        mCadreDessin = R
    End Sub
#End Region

#Region "Calcul des centres des zones"
    ''' <summary>
    ''' For each item, computes the centre of the main point set; this collection is passed to the
    ''' calculation.
    ''' </summary>
    Friend Sub CalculeCentres()
        For i As Integer = 0 To Count - 1
            Me(i).mPts.GetMajeurPoints.CalculCentreFromPtBox(Me)
        Next
    End Sub
#End Region

#Region "Création de l'index spatial"
    ''' <summary>
    ''' Replaces the quadtree with a new one holding every item. Points of the layer and of each
    ''' item are opened only if they were closed, and closed again afterwards, so the caller's open
    ''' state is kept while Insert has geometry to read.
    ''' </summary>
    Public Sub ReBuildSpatialIndex() Implements IAttributable.ReBuildSpatialIndex

        mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
        Dim bIsOpenPTS As Boolean = IsOpenPTS
        If Not bIsOpenPTS Then OpenPTS()

        For i As Integer = 0 To Me.List.Count - 1
            Dim bIsOpenPTS2 As Boolean = Me(i).mIsOpenPTS
            If Not bIsOpenPTS2 Then Me(i).OpenPTS()
            mTreeQuad.Insert(Me(i))
            If Not bIsOpenPTS2 Then Me(i).ClosePTS()
        Next
        If Not bIsOpenPTS Then ClosePTS()
    End Sub
    ''' <summary>
    ''' Without a tree, a full rebuild runs. Otherwise only the items the current tree returns for
    ''' the visible bounds go into the new tree, with their parent set to Cs. Items outside the view
    ''' are therefore missing from the index until a full rebuild. The five sub-collections are then
    ''' rebuilt with the same arguments.
    ''' </summary>
    Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements IAttributable.ReBuildSpatialIndex, ICarte.ReBuildSpatialIndex
        Dim tmpTree As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
        If mTreeQuad Is Nothing Then
            ReBuildSpatialIndex()
        Else
            Dim lq As List(Of IQuadObject) = mTreeQuad.Query(VisibleReelBounds)
            Dim bIsOpenPTS As Boolean = IsOpenPTS
            If Not bIsOpenPTS Then OpenPTS()
            For i As Integer = 0 To lq.Count - 1
                Dim c As MyCarte = _
                    CType(lq(i), MyCarte)

                Dim bIsOpenPTS2 As Boolean = c.mIsOpenPTS
                If Not bIsOpenPTS2 Then c.OpenPTS()
                c.oParent = Cs
                tmpTree.Insert(c)
                If Not bIsOpenPTS2 Then c.ClosePTS()
            Next
            If Not bIsOpenPTS Then ClosePTS()

            mTreeQuad = tmpTree
        End If

        mPolygones.ReBuildSpatialIndex(Cs, VisibleReelBounds)
        mFlux.ReBuildSpatialIndex(Cs, VisibleReelBounds)
        mVilles.ReBuildSpatialIndex(Cs, VisibleReelBounds)
        mReseaux.ReBuildSpatialIndex(Cs, VisibleReelBounds)
        mCercles.ReBuildSpatialIndex(Cs, VisibleReelBounds)
    End Sub
#End Region

#Region "Calcul de l'ouverture"
    ''' <summary>
    ''' Fits the layer's original extent into the configured map area, keeping its proportions, and
    ''' centres it. The scale is 1 / max(rw, rh) whether the extent is larger or smaller than the
    ''' area. For example, a 2000x1000 extent in an 800x600 area gives rw = 2.5, rh ≈ 1.67 and r =
    ''' 0.4. The result is 800x400, placed at CarteLeft and CarteTop + 100.
    ''' </summary>
    Public Function GetBoundsOuverture() As MyRectangleF
        Dim Rect As MyRectangleF = OrigineBounds.Clone
        ' The origin is reset to (0,0), so only the size carries over from OrigineBounds.
        Rect = New MyRectangleF(0, 0, OrigineBounds.Width, OrigineBounds.Height)
        Dim w_ As Integer = Def.CONFIG.CARTE.CadreWidth
        Dim h_ As Integer = Def.CONFIG.CARTE.CadreHeight

        Dim rw As Double = Rect.Width / Def.CONFIG.CARTE.CarteWidth
        Dim rh As Double = Rect.Height / Def.CONFIG.CARTE.CarteHeight

        Dim r As Double
        If rw > 1 Or rh > 1 Then
            r = 1 / System.Math.Max(rw, rh)
        Else
            r = 1 / System.Math.Max(rw, rh)
        End If
        Rect = New MyRectangleF(Rect.X * r, Rect.Y * r, Rect.Width * r, Rect.Height * r)
        Rect = New MyRectangleF(Def.CONFIG.CARTE.CarteLeft + (Def.CONFIG.CARTE.CarteWidth - Rect.Width) / 2, Def.CONFIG.CARTE.CarteTop + (Def.CONFIG.CARTE.CarteHeight - Rect.Height) / 2, Rect.Width, Rect.Height)
        Return Rect
    End Function
#End Region

#Region "Calcul de l'emprise de la couche"

    ''' <summary>
    ''' Recomputes each item's rectangle and unions them into the layer extent. The first rectangle
    ''' seeds the result while it is still empty. Only rectangles with positive width and height
    ''' extend it, so degenerate items, such as a single point, do not enlarge a non-empty extent.
    ''' OrigineBounds receives the result and Bounds receives r.Clone.
    ''' </summary>
    Public Function SetOrigineBounds() As MyRectangleF
        Dim r As New MyRectangleF
        For i As Integer = 0 To Me.List.Count - 1
            Dim Cs As MyCarte = Me(i)
            Cs.InitRectangle()
            Dim r2 As MyRectangleF = Cs.mRect
            If r.Width = 0 And r.Height = 0 Then r = r2
            If r2.Width > 0 And r2.Height > 0 Then
                r = MyRectangleF.Union(r, r2)
            End If
        Next
        OrigineBounds = r
        Bounds = r.Clone
        Return r
    End Function

#End Region

End Class
End Namespace
