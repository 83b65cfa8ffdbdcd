Imports Selrazo.Geocodage.Tsp
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches.Reseaux
Imports Selrazo.Carte.Base.MyIntersection

Namespace Couches.Reseaux

''' <summary>
''' Class qui gère l'algo de dijkstra
''' </summary>
''' <remarks></remarks>
Partial Public Class MyDijkstra

#Region "Les Classes"

    Public Class MyAretes
        Inherits System.Collections.Generic.List(Of MyArete)
        '-----------------------------------------------------------------------------------------        
        Private mTreeQuad As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
        Public Distance As Double = 0
        '-----------------------------------------------------------------------------------------
        ''' <summary>
        ''' Méthode qui initialise toutes les aretes, principalement la marque de visite
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialise()
            For Each V As MyArete In Me
                V.Initialise()
            Next
        End Sub
        ''' <summary>
        ''' Methode qui Ajoute une clé
        ''' </summary>
        ''' <param name="s"></param>
        ''' <remarks></remarks>
        Public Shadows Sub Add(ByVal s As MyArete)
            ' Add is Shadows, so adding through a List(Of MyArete) reference skips the quad-tree
            ' insert, and the spatial searches will not see that edge.
            MyBase.Add(s)
            mTreeQuad.Insert(s)
        End Sub
        ''' <summary>
        ''' Méthode qui indique si le tableau contient la valeur V
        ''' </summary>
        ''' <param name="V"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Function Contains(ByVal V As MyArete) As Boolean
            Dim Value As MyArete
            ' Identity is the bounding rectangle, not the node names or the object reference.
            Value = MyBase.Find(Function(o As MyArete) o.Bounds.Equals(V.Bounds))
            If Not Value Is Nothing Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui supprime une clé du tableau
        ''' </summary>
        ''' <param name="Cle"></param>
        ''' <remarks></remarks>
        Public Shadows Function Remove_(ByVal Cle As String)
            For Each S As MyArete In Me
                If S.IndexPoisitonDanFichier = Cle Then
                    ' This removes the edge from the list only; the quad tree keeps it until
                    ' ReBuildSpatialIndex runs.
                    MyBase.Remove(S)
                    Exit For
                End If
            Next
        End Function
        ''' <summary>
        ''' Méthode qui indique si la clé existe dans le tableau
        ''' </summary>
        ''' <param name="Cle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CleExiste_(ByVal Cle As String) As Boolean
            Dim Value As MyArete
            Value = MyBase.Find(Function(o As MyArete) o.IndexPoisitonDanFichier = Cle)
            If Not Value Is Nothing Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui compte le nombre d'item marqués
        ''' </summary>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CountVisited(ByVal Visited As Boolean) As Integer
            CountVisited = 0
            For Each V As MyArete In Me
                If V.IsMarque() = Visited Then CountVisited += 1
            Next
        End Function
        ''' <summary>
        ''' Méthode qui indique si un couple d'aretes a un arete en commun
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="NoeudB"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SommetExiste(ByVal NoeudA As String, ByVal NoeudB As String) As Boolean
            For Each S As MyArete In Me
                ' Both orientations match, so A-B and B-A are the same edge.
                If S.mNoeudA = NoeudA And S.mNoeudB = NoeudB Then Return True
                If S.mNoeudB = NoeudA And S.mNoeudA = NoeudB Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui retourne une arete
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="NoeudB"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetArete(ByVal NoeudA As String, ByVal NoeudB As String) As MyArete
            For Each S As MyArete In Me
                If S.mNoeudA = NoeudA And S.mNoeudB = NoeudB Then Return S
                If S.mNoeudB = NoeudA And S.mNoeudA = NoeudB Then Return S
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Méthode qui retourne une arete
        ''' </summary>
        ''' <param name="Id"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSommet_(ByVal Id As String) As MyArete
            Dim mAretes As New MyAretes
            For Each Obj As MyArete In Me
                If Obj.IndexPoisitonDanFichier = Id Then Return Obj
            Next
            Return Nothing
        End Function
        '-----------------------------------------------------------------------------------------
        ''' <summary>
        ''' Méthode qui retourne les Aretes voisines d'une arête connues par la chaine de connections
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins_(ByVal ID As String) As MyAretes
            Dim V As MyArete = Find(Function(o As MyArete) o.IndexPoisitonDanFichier = ID)
            Dim mAretes As New MyAretes
            If Not V Is Nothing Then Return GetVoisins(V)
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui retourne les voisins d'un sommet voir toutes ceux qui ont un arc commun
        ''' </summary>
        ''' <param name="Arete"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins(ByVal Arete As MyArete) As MyAretes
            ' The query returns candidates whose bounds intersect. The loop then drops the edge
            ' itself, identified by equal bounds, and keeps only edges touching this edge's CoordA
            ' end.
            Dim Result As List(Of IQuadObject) = mTreeQuad.Query(Arete.Bounds)
            Dim mAretes As New MyAretes
            For i = 0 To Result.Count - 1
                Dim vArete As MyArete = CType(Result(i), MyArete)
                If Not vArete.mBounds.Equals(Arete.Bounds) Then
                    If vArete.CoordA.Equals(Arete.CoordA) Then
                        mAretes.Add(vArete)
                    ElseIf vArete.CoordB.Equals(Arete.CoordA) Then
                        mAretes.Add(vArete)
                    End If
                End If
            Next
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui retourne les Aretes voisines d'une arête connues par la chaine de connections
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins(ByVal ID As String, ByVal Visited As Boolean) As MyAretes
            Dim V As MyArete = Find(Function(o As MyArete) o.IndexPoisitonDanFichier = ID)
            Dim mAretes As New MyAretes
            If Not V Is Nothing Then Return GetVoisins(V, Visited)
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui retourne les voisins d'un sommet voir toutes ceux qui ont un arc commun
        ''' </summary>
        ''' <param name="Arete"></param>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins(ByVal Arete As MyArete, ByVal Visited As Boolean) As MyAretes
            Dim Result As List(Of IQuadObject) = mTreeQuad.Query(Arete.Bounds)
            Dim mAretes As New MyAretes
            For i = 0 To Result.Count - 1
                Dim vArete As MyArete = CType(Result(i), MyArete)
                ' Same as the overload above, but only edges whose two ends are both marked (or
                ' both not, per Visited) are kept.
                If Not vArete.mBounds.Equals(Arete.Bounds) AndAlso vArete.IsMarque() = Visited Then
                    If vArete.CoordA.Equals(Arete.CoordA) Then
                        mAretes.Add(vArete)
                    ElseIf vArete.CoordB.Equals(Arete.CoordA) Then
                        mAretes.Add(vArete)
                    End If
                End If
            Next
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui retourne si les sommets existent
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="NoeudB"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SommetExiste(ByVal NoeudA As MyTriPoint, ByVal NoeudB As MyTriPoint) As Boolean
            Dim B As New MyRectangleF(NoeudA, NoeudB)
            If Not mTreeQuad Is Nothing Then
                Dim Result As List(Of IQuadObject) = mTreeQuad.Query(B)
                For i = 0 To Result.Count - 1
                    Dim V As MyArete = CType(Result(i), MyArete)
                    ' The quad-tree result is filtered to edges whose two end points are exactly
                    ' these two nodes, in either orientation.
                    If V.Relie(NoeudA, NoeudB) Then Return True
                Next
            Else
                Dim Results As List(Of MyArete) = FindAll(Function(o As MyArete) o.CoordA.Equals(NoeudA) Or o.CoordB.Equals(NoeudB))
                For Each V As MyArete In Results
                    If V.Relie(NoeudA, NoeudB) Then Return True
                Next
            End If
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui retourne une arete
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="NoeudB"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetArete(ByVal NoeudA As MyTriPoint, ByVal NoeudB As MyTriPoint) As MyArete
            Dim B As New MyRectangleF(NoeudA, NoeudB)
            Dim Result As List(Of IQuadObject) = mTreeQuad.Query(B)
            For i = 0 To Result.Count - 1
                Dim V As MyArete = CType(Result(i), MyArete)
                If V.Relie(NoeudA, NoeudB) Then Return V
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Méthode qui retourne les voisins d'un sommet voir toutes ceux qui ont un arc commun
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins(ByVal NoeudA As MyTriPoint) As MyAretes
            Dim mAretes As New MyAretes
            For Each V As MyArete In Me
                ' Coordinates are compared after rounding to 9 decimals, so nearly identical
                ' points count as the same node. This is a full scan and does not use the quad
                ' tree.
                If V.CoordA.EqualsRound(NoeudA, 9) Then
                    mAretes.Add(V)
                ElseIf V.CoordB.EqualsRound(NoeudA, 9) Then
                    mAretes.Add(V)
                End If
            Next
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui retourne les arete voisines selon le paramètre visite
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetVoisins(ByVal NoeudA As MyTriPoint, ByVal Visited As Boolean) As MyAretes
            Dim mAretes As New MyAretes
            For Each V As MyArete In Me
                If V.IsMarque() = Visited Then
                    If V.CoordA.EqualsRound(NoeudA, 9) Then
                        mAretes.Add(V)
                    ElseIf V.CoordB.EqualsRound(NoeudA, 9) Then
                        mAretes.Add(V)
                    End If
                End If
            Next
            Return mAretes
        End Function
        ''' <summary>
        ''' Méthode qui reconstuit l'index spacial
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReBuildSpatialIndex()
            ' Rebuilds from the current list contents. This is needed after Remove_ or any change
            ' made by bypassing the shadowed Add.
            mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            For Each V As MyArete In Me
                mTreeQuad.Insert(V)
            Next
        End Sub
        ''' <summary>
        ''' Methode qui calcule la distance totale en prenant en compte chaque objet
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CalculDistance()
            Distance = 0
            For Each V As MyArete In Me
                ' This sums the edges' Distance fields, not Valeur or travel time.
                Distance += V.Distance
            Next
        End Sub
        '-----------------------------------------------------------------------------------------
        Public Sub Dispose()
            Clear()
        End Sub
    End Class

    Public Class MyArete
        Implements IQuadObject

        Public IndexPoisitonDanFichier As Integer

        Public mNoeudA As String
        Public mNoeudB As String
        Public AVisited As Boolean = False
        Public BVisited As Boolean = False

        Public IsInfini As Boolean = True
        Public Distance As Double = 0
        Public Vitesse As Double = 90
        Public Valeur As Double = 0

        Public IsValeur As Boolean = False

        Public Chemin As New MyChemins

        Public CoordA As MyTriPoint
        Public CoordB As MyTriPoint
        ''' <summary>
        ''' Whether the edge joins exactly these two nodes, in either orientation.
        ''' </summary>
        Public Function Relie(ByVal NoeudA As MyTriPoint, ByVal NoeudB As MyTriPoint) As Boolean
            Return (CoordA.Equals(NoeudA) And CoordB.Equals(NoeudB)) Or (CoordA.Equals(NoeudB) And CoordB.Equals(NoeudA))
        End Function

        Public mBounds As MyRectangleF

#Region "IQuadObject"
        Public Property Bounds() As MyRectangleF Implements Parseur.GeoProjections.IQuadObject.Bounds
            Get
                Return mBounds
            End Get
            Set(ByVal value As MyRectangleF)
                ' rien
            End Set
        End Property

        Public Event BoundsChanged As EventHandler Implements Parseur.GeoProjections.IQuadObject.BoundsChanged

        Public ReadOnly Property Row() As Integer Implements Parseur.GeoProjections.IQuadObject.Row
            Get
                ' Edges have no table row, so -1 is returned.
                Return -1
            End Get
        End Property
#End Region

        Public Sub New(ByVal ID As Integer, ByVal NoeudA As String, ByVal NoeudB As String, ByVal CoordA As MyTriPoint, ByVal CoordB As MyTriPoint)
            IndexPoisitonDanFichier = ID
            mNoeudA = NoeudA
            mNoeudB = NoeudB
            Me.CoordA = CoordA
            Me.CoordB = CoordB
            ' Bounds are fixed here from the two coordinates; the Bounds setter ignores
            ' assignments, and BoundsChanged is never raised.
            mBounds = New MyRectangleF(CoordA, CoordB)
        End Sub
        Public Sub New(ByVal ID As Integer, ByVal CoordA As MyTriPoint, ByVal CoordB As MyTriPoint)
            IndexPoisitonDanFichier = ID
            mNoeudA = CoordA.ToString
            ' Node names are the coordinates' text, so names and vertex keys built from ToString
            ' agree for this constructor.
            mNoeudB = CoordB.ToString
            Me.CoordA = CoordA
            Me.CoordB = CoordB
            mBounds = New MyRectangleF(CoordA, CoordB)
        End Sub
        ''' <summary>
        ''' Méthode qui initialise la marque de visite ainsi que la distance et la valeur
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialise()
            Distance = 0
            Valeur = 0
            IsValeur = False
            AVisited = False
            BVisited = False
            IsInfini = True
        End Sub
        ''' <summary>
        ''' Méthode qui indique si les deux sommets son marqués
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsMarque() As Boolean
            ' True only when both ends are marked.
            If AVisited = True And BVisited = True Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui marque le sommet à TRUE
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetMarque(ByVal Noeud As String)
            ' If both names are equal, only the A end is marked.
            If Noeud = mNoeudA Then
                AVisited = True
            ElseIf Noeud = mNoeudB Then
                BVisited = True
            End If
        End Sub
        ''' <summary>
        ''' Methode qui marque le sommet en l'identifiant par son couple de cordonnée
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <remarks></remarks>
        Public Sub SetMarque(ByVal Pt As PointF)
            If Pt.Equals(CoordA) Then
                AVisited = True
            ElseIf Pt.Equals(CoordB) Then
                BVisited = True
            End If
        End Sub
        ''' <summary>
        ''' Methode qui définit la valeur de chaque arete (distance ou temps)
        ''' </summary>
        ''' <param name="Rs"></param>
        ''' <param name="IndexDistance"></param>
        ''' <remarks></remarks>
        Public Sub SetValeur(ByVal Rs As MyReseaux, ByVal IndexDistance As Integer, ByVal IndexVitesse As Integer, ByVal IsAllPoints As Boolean)
            If Not IsAllPoints Then
                Dim rsItem As MyReseau = CType(Rs.ItemByPositionDansFichier(IndexPoisitonDanFichier), MyReseau)
                ' With IndexVitesse -1 or a non-numeric column, Vitesse keeps its current value,
                ' which is 90 unless an earlier call changed it.
                If IndexVitesse > -1 AndAlso MyVariable.IsTypeNumeric(Rs.Variables(IndexVitesse).mType) Then
                    ' Table columns are offset by one from the variable index.
                    Dim sVitesse As String = Rs.TableSELRAZO.Cell(rsItem.IndexPostionDansFichier, IndexVitesse + 1)
                    ' In VB a String compared with = to Nothing is also True for "", so an empty
                    ' cell or a lone "," falls back to speed 90.
                    If Not (sVitesse = Nothing Or sVitesse = ",") Then
                        Try
                            ' CDbl parses using the current culture, and any failure gives speed
                            ' 90.
                            Vitesse = CDbl(sVitesse)
                        Catch ex As Exception
                            Vitesse = 90
                        End Try
                    Else
                        Vitesse = 90
                    End If
                End If
                If IndexDistance = -1 Then
                    If Rs.Projection Is Nothing Then
                        ' Without a projection every edge weighs 1, so the shortest path is the
                        ' one with the fewest edges.
                        Valeur = 1
                        IsValeur = True
                    Else
                        Valeur = GetLongueur(Rs, rsItem, Nothing, Nothing)
                        IsValeur = True
                    End If
                Else
                    ' A column that is neither numeric nor date-time leaves Valeur and IsValeur as
                    ' they were.
                    If MyVariable.IsTypeNumeric(Rs.Variables(IndexDistance).mType) Then
                        Dim sDistance As String = Rs.TableSELRAZO.Cell(rsItem.IndexPostionDansFichier, IndexDistance + 1)
                        If Not (sDistance = Nothing Or sDistance = ",") Then
                            Try
                                ' An empty or unparseable distance gives Valeur 0 with IsValeur
                                ' False.
                                Valeur = CDbl(sDistance)
                                IsValeur = True
                            Catch ex As Exception
                                Valeur = 0
                                IsValeur = False
                            End Try
                        Else
                            Valeur = 0
                            IsValeur = False
                        End If
                    ElseIf Rs.Variables(IndexDistance).mType = MyVariable.TypeDeVariable.Datetime Then
                        Valeur = 0
                        IsValeur = False
                    End If
                End If
            Else
                ' In all-points mode the weight is the straight length between the segment's two
                ' coordinates, ignoring the table columns; on a map without a projection it stays
                ' in the map's units.
                Dim D As Double
                D = Base.MyIntersection.Distance(CoordA, CoordB)
                ' The length is passed as both X and Y of a point because the conversion routines
                ' take points. X then carries the length, converted from the map's unit into
                ' metres.
                If Rs.Carte.Projection IsNot Nothing Then
                    Dim Pt As MyTriPoint = MyDISTANCE.ConversionDistancesEntree(New MyTriPoint(D, D), Rs.Carte.Projection.Unite)
                    Pt = MyDISTANCE.ConversionDistancesSortie(Pt, IProjection.UniteLongueur.METRES)
                    D = Pt.X
                End If
                Valeur = D
                IsValeur = True
            End If
        End Sub
        ''' <summary>
        ''' Méthode qui retourne le temps passé sur un tronçon, sa velocité et sa distance
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTempsParcours()
            ' Worked example: Valeur 30 with Vitesse 90 gives 30 / 90 * 60 = 20. Vitesse 0 yields
            ' an infinite value in Double arithmetic, not an exception.
            Return Valeur / Vitesse * 60
        End Function
    End Class
    '-----------------------------------------------------------------------------------------

    Public Class MySommets
        Inherits DictionaryBase

        Public Distance As Double = 0
        Public Aretes As MyAretes
        ''' <summary>
        ''' Méthode qui initialise tous les sommets
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialise()
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                V.Initialise()
            Next
        End Sub
        Default Public Property Item(ByVal Cle As String) As MySommet
            Get
                ' A missing key yields Nothing instead of throwing.
                If Dictionary.Contains(CType(Cle, String)) Then
                    Return CType(Dictionary(CType(Cle, String)), MySommet)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MySommet)
                ' The setter adds the key or replaces its value.
                Dictionary(CType(Cle, String)) = CType(Value, MySommet)
            End Set
        End Property
        ''' <summary>
        ''' Retourne un Sommet par son index
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ReadOnly Property ItemByIndex(ByVal Index As Integer) As MySommet
            Get
                ' This is a linear scan, and the first vertex with that Index wins.
                For Each Entry As DictionaryEntry In Me
                    Dim V As MySommet = CType(Entry.Value, MySommet)
                    If V.Index = Index Then Return V
                Next
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Ajoute Une Clé
        ''' </summary>
        ''' <param name="Cle"></param>
        ''' <param name="V"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Add(ByVal Cle As String, ByVal V As MySommet)
            ' A key already present is ignored, so the first vertex stored under it is kept.
            If Not Dictionary.Contains(CType(Cle, String)) Then
                Dictionary.Add(CType(Cle, String), CType(V, MySommet))
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Supprime une clé
        ''' </summary>
        ''' <param name="Cle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Function Remove(ByVal Cle As String)
            If Dictionary.Contains(CType(Cle, String)) Then
                Dictionary.Remove(CType(Cle, String))
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Indique si la clé existe
        ''' </summary>
        ''' <param name="Cle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(CType(Cle, String))
        End Function
        ''' <summary>
        ''' Compte le nombre de sommet selon La valeur visited
        ''' </summary>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CountVisited(ByVal Visited As Boolean) As Integer
            CountVisited = 0
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                If V.IsMarque() = Visited Then CountVisited += 1
            Next
        End Function
        ''' <summary>
        ''' Méthode qui indique si le sommet existe
        ''' </summary>
        ''' <param name="Noeud"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SommetExiste(ByVal Noeud As MyTriPoint) As Boolean
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                If V.Coordonnees.EqualsRound(Noeud, 9) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Méthode qui retourne les Sommets voisins d'un sommet par une chaine de connection
        ''' </summary>
        ''' <param name="Noeud"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSommetsVoisins(ByVal Noeud As String) As MySommets
            Dim mAretesIn1 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.mNoeudA = Noeud)
            Dim mAretesIn2 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.mNoeudB = Noeud)
            Dim Matrices As New MySommets
            For Each V As MyArete In mAretesIn1
                ' Neighbours are looked up by the opposite end's node name. Repeated
                ' neighbours collapse because Add ignores duplicate keys.
                Matrices.Add(V.mNoeudB, Item(V.mNoeudB))
            Next
            For Each V As MyArete In mAretesIn2
                Matrices.Add(V.mNoeudA, Item(V.mNoeudA))
            Next
            Return Matrices
        End Function
        ''' <summary>
        ''' Méthode qui retournes les sommets voisins d'un sommet par une chaine de connection
        ''' </summary>
        ''' <param name="Noeud"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSommetsVoisins(ByVal Noeud As MyTriPoint) As MySommets
            Dim mAretesIn1 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.CoordA.Equals(Noeud))
            Dim mAretesIn2 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.CoordB.Equals(Noeud))
            Dim Matrices As New MySommets
            For Each V As MyArete In mAretesIn1
                Matrices.Add(V.CoordB.ToString, Item(V.CoordB.ToString))
            Next
            For Each V As MyArete In mAretesIn2
                Matrices.Add(V.CoordA.ToString, Item(V.CoordA.ToString))
            Next
            Return Matrices
        End Function
        ''' <summary>
        ''' Méthode qui retournes les sommets voisins d'un sommet par une chaine de connection
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSommetsVoisins(ByVal NoeudA As String, ByVal Visited As Boolean) As MySommets
            Dim mAretesIn1 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.mNoeudA = NoeudA)
            Dim mAretesIn2 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.mNoeudB = NoeudA)
            Dim Matrices As New MySommets

            For Each V As MyArete In mAretesIn1
                Dim S As MySommet = Item(V.mNoeudB)
                ' Only neighbours whose Visited equals the argument are returned, keyed by their
                ' Noeud.
                If S.Visited = Visited Then Matrices.Add(S.Noeud, S)
            Next
            For Each V As MyArete In mAretesIn2
                Dim S As MySommet = Item(V.mNoeudA)
                If S.Visited = Visited Then Matrices.Add(S.Noeud, S)
            Next
            Return Matrices
        End Function
        ''' <summary>
        ''' Méthode qui retournes les sommets voisins d'un sommet par une chaine de connection
        ''' </summary>
        ''' <param name="NoeudA"></param>
        ''' <param name="Visited"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSommetsVoisins(ByVal NoeudA As MyTriPoint, ByVal Visited As Boolean) As MySommets
            Dim mAretesIn1 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.CoordA.Equals(NoeudA))
            Dim mAretesIn2 As List(Of MyArete) = Aretes.FindAll(Function(o As MyArete) o.CoordB.Equals(NoeudA))
            Dim Matrices As New MySommets

            For Each V As MyArete In mAretesIn1
                Dim S As MySommet = Item(V.CoordB.ToString)
                If S.Visited = Visited Then Matrices.Add(S.Noeud, S)
            Next
            For Each V As MyArete In mAretesIn2
                Dim S As MySommet = Item(V.CoordA.ToString)
                If S.Visited = Visited Then Matrices.Add(S.Noeud, S)
            Next
            Return Matrices
        End Function
        ''' <summary>
        ''' Retourne true ssi le sommet existe
        ''' </summary>
        ''' <param name="Noeud"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SommetExiste(ByVal Noeud As String) As Boolean
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                If V.Noeud = Noeud Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Indique si un sommet a plusieurs représentation spatiales
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function HasErreurDoublons() As Boolean
            ' When no vertex has several locations, the loop falls through and the function
            ' returns its default, False.
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                If V.HasMultipleCoordonnees Then Return True
            Next
        End Function
        ''' <summary>
        ''' Retourne la liste des sommets doublons
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDoublons() As ArrayList
            Dim ArrayList As New ArrayList
            For Each entry As DictionaryEntry In Dictionary
                Dim V As MySommet = CType(entry.Value, MySommet)
                If V.HasMultipleCoordonnees Then
                    ' Each flagged vertex contributes its main coordinate followed by all its
                    ' other recorded coordinates.
                    ArrayList.Add(V.Coordonnees)
                    For i = 0 To V.AutresCoordonnees.Count - 1
                        ArrayList.Add(V.AutresCoordonnees(i))
                    Next
                End If
            Next
            Return ArrayList
        End Function

        Public Sub Dispose()
            Clear()
        End Sub
    End Class

    Public Class MySommet
        '-----------------------------------------------------------------------------------------
        Public Index As Integer
        Public Noeud As String
        Public Visited As Boolean = False
        Public Distance As Double = 0
        Public Valeur As Double = 0
        Public IsValeur As Boolean = False
        Public IsInfini As Boolean = True
        '-----------------------------------------------------------------------------------------
        Public Chemin As New MyChemins
        '-----------------------------------------------------------------------------------------
        Public Coordonnees As MyTriPoint
        Public HasMultipleCoordonnees As Boolean = False
        Public AutresCoordonnees As New MyTriPointArray
        '-----------------------------------------------------------------------------------------        
        Public Sub New(ByVal Noeud As String, ByVal Coordonnees As MyTriPoint)
            Me.Noeud = Noeud
            Me.Coordonnees = Coordonnees
            ' Vertices built without an index get -1, which ItemByIndex can never match for a real
            ' position.
            Index = -1
        End Sub
        Public Sub New(ByVal index As Integer, ByVal Noeud As String, ByVal Coordonnees As MyTriPoint)
            Me.Noeud = Noeud
            Me.Coordonnees = Coordonnees
            Me.index = index
        End Sub
        ''' <summary>
        ''' Méthode qui initialise Visite, Marque , Distance et Valeur
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Initialise()
            Distance = 0
            Valeur = 0
            IsValeur = False
            Visited = False
            IsInfini = True
            ' A new list is assigned instead of clearing the old one, so a Chemin taken from an
            ' earlier run is left intact.
            Chemin = New MyChemins
        End Sub
        ''' <summary>
        ''' Si plusieurs coordonnees même sommet
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <remarks></remarks>
        Public Sub CompareCoordonnees(ByVal Pt As MyTriPoint)
            ' Coordinates within 9-decimal rounding of the first one are not duplicates. A
            ' differing point is stored once in AutresCoordonnees.
            If Pt.EqualsRound(Coordonnees, 9) = False Then
                HasMultipleCoordonnees = True
                If Not AutresCoordonnees.Contains(Pt) Then AutresCoordonnees.AddSansBounds(Pt)
            End If
        End Sub
        ''' <summary>
        ''' Test si un Noeud a été visité
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsMarque() As Boolean
            IsMarque = Visited
        End Function
        ''' <summary>
        ''' Ajoute un sommet voisin à un chemin, affecte une valeur au sommet
        ''' </summary>
        ''' <param name="Chemin">Le chemin à suivre</param>
        ''' <param name="A">L'arete choisie, et sa valeur</param>
        ''' <remarks></remarks>
        Public Sub SetVisite(ByVal Chemin As MyChemins, ByVal A As MyArete, ByVal Distance As Double)
            ' On first reach the vertex takes a copy of the caller's path plus itself and the edge
            ' used, and its Distance becomes the caller's distance plus Valeur. Valeur must
            ' already hold this edge's weight; AffecteVisiteDijkstra sets it just before the call.
            If IsInfini Then
                Me.Chemin = CType(Chemin.Clone(), MyChemins)
                Me.Chemin.Add(New MyChemin(Me, A))
                Me.Distance = Distance + Valeur
                IsInfini = False
            Else
                ' A later path replaces the stored one only when it is strictly shorter, so a path
                ' of equal cost keeps the one found first.
                If Me.Distance > Distance + Valeur Then
                    Me.Distance = Distance + Valeur
                    Me.Chemin = CType(Chemin.Clone, MyChemins)
                    Me.Chemin.Add(New MyChemin(Me, A))
                End If
            End If
        End Sub

    End Class
    '-----------------------------------------------------------------------------------------

    Public Class MyChemins : Inherits Generic.List(Of MyChemin)
        Implements ICloneable

        ''' <summary>
        ''' The entries are new MyChemin objects, but they point to the same MySommet and MyArete.
        ''' Adding to the copy leaves the original list unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Retour As New MyChemins
            For i = 0 To Count - 1
                Retour.Add(New MyChemin(Me(i).Sommet, Me(i).Arete))
            Next
            Return Retour
        End Function
    End Class

    '-----------------------------------------------------------------------------------------
    Public Class MyChemin
        Public Arete As MyArete
        Public Sommet As MySommet

        Public Sub New(ByVal Sommet As MySommet, ByVal Arete As MyArete)
            Me.Arete = Arete
            Me.Sommet = Sommet
        End Sub

        ''' <summary>
        ''' The vertex's name: the path text and the vertex and edge lookups along a path read it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Sommet.Noeud
        End Function
    End Class

#End Region

    Public mAretes As MyAretes
    Public mSommets As MySommets
    Public SommetMinimum As MySommet
    Public FlagOK As Boolean = False
    Public IsAllPoints As Boolean = False
    Public IsVitesse As Boolean = False
    Public IsInit As Boolean = False
    Public oRs As MyReseaux


    Public Sub New(ByVal R As DistanceMatrixResults, ByVal lSommet As MyTriPointArray)
        IsInit = True
        mAretes = New MyAretes
        mSommets = New MySommets
        For a = 0 To lSommet.Count - 1
            ' Vertex Index is the point's position in lSommet, and the key is its coordinate text.
            mSommets.Add(lSommet(a).ToString, New MySommet(a, lSommet(a).ToString, lSommet(a)))
        Next

        For b = 0 To R.Count - 1
            Dim CoordOri As MyTriPoint = lSommet(R(b).StartID)
            Dim CoordDest As MyTriPoint = lSommet(R(b).DestinationID)
            ' A result whose two points span an existing edge's rectangle is skipped, so only the
            ' first distance for a pair is kept.
            If Not mAretes.SommetExiste(CoordOri, CoordDest) Then
                ' The edge ID is the result's position, and StartID and DestinationID index into
                ' lSommet.
                Dim Sommet As MyArete = New MyArete(b.ToString, CoordOri, CoordDest)
                Sommet.Distance = R(b).Distance
                ' Valeur is filled here and oRs is not set, so SetTourneeNNA and the coordinate
                ' overload of SetCheminDijkstra can run with IsSetValeurs False.
                Sommet.Valeur = Sommet.Distance
                mAretes.Add(Sommet)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Constructeur qui prend en charge tous les points
    ''' </summary>
    ''' <param name="IsAllPoints"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Rs As MyReseaux, ByVal IsAllPoints As Boolean)
        ' With Rs Nothing nothing is built: mAretes and mSommets stay Nothing and IsInit stays
        ' False.
        If Not Rs Is Nothing Then
            Me.IsAllPoints = IsAllPoints
            oRs = Rs
            If Me.IsAllPoints Then
                'toutes les coordonnées d'un réseau
                IsVitesse = True
                oRs.OpenPTS()
                IsInit = True
                mAretes = New MyAretes
                mSommets = New MySommets
                For Each Rs_ As MyReseau In Rs
                    ' Points are loaded on demand, and only the first part of each item is used.
                    If Rs_.mPts.Count = 0 Then Rs_.OpenPTS()
                    Dim Pts As MyTriPointArray = Rs_.mPts(0).mOp
                    If Pts IsNot Nothing Then
                        ' A polyline of n points gives n - 1 segments, and one with a single point
                        ' gives none.
                        For i = 0 To Pts.Count - 2
                            Dim CoordOri As MyTriPoint = Pts(i)
                            Dim CoordDest As MyTriPoint = Pts(i + 1)
                            ' A segment joining the same two points as one already present is not
                            ' added again.
                            If Not mAretes.SommetExiste(CoordOri, CoordDest) Then
                                ' Every segment of one item carries the same file position as its
                                ' ID, so lookups by ID find only the first of them.
                                Dim Sommet As New MyArete(Rs_.IndexPostionDansFichier, CoordOri, CoordDest)
                                mAretes.Add(Sommet)
                            End If
                            If Not mSommets.SommetExiste(CoordOri) Then
                                Dim SommetA As New MySommet(CoordOri.ToString, CoordOri)
                                mSommets.Add(CoordOri.ToString, SommetA)
                            Else
                                Dim SommetA As MySommet = mSommets(CoordOri.ToString)
                                ' An existing vertex reached with a different coordinate is
                                ' recorded as a duplicate location.
                                SommetA.CompareCoordonnees(CoordOri)
                            End If
                            If Not mSommets.SommetExiste(CoordDest.ToString) Then
                                Dim SommetB As New MySommet(CoordDest.ToString, CoordDest)
                                mSommets.Add(CoordDest.ToString, SommetB)
                            Else
                                Dim SommetB As MySommet = mSommets(CoordDest.ToString)
                                SommetB.CompareCoordonnees(CoordDest)
                            End If
                        Next
                    End If
                Next
            ElseIf Rs.mNoeudOriIndex > -1 And Rs.mNoeudDestIndex > -1 Then
                oRs.OpenPTS()
                IsInit = True
                mAretes = New MyAretes
                mSommets = New MySommets
                For Each Rs_ As MyReseau In Rs
                    If Rs_.mPts.Count = 0 Then Rs_.OpenPTS()
                    Dim Pts As MyTriPointArray = Rs_.mPts(0).mOp
                    ' Items with fewer than two points cannot form an edge and are skipped.
                    If Pts IsNot Nothing AndAlso Pts.Count > 1 Then
                        If Not mAretes.SommetExiste(Rs_.mNoeudOri, Rs_.mNoeudDest) Then
                            ' The edge runs between the item's named nodes and uses the first and
                            ' last points as their positions.
                            Dim Sommet As New MyArete(Rs_.IndexPostionDansFichier, Rs_.mNoeudOri, Rs_.mNoeudDest, Pts(0), Pts(Pts.Count - 1))
                            mAretes.Add(Sommet)
                        End If
                        If Not mSommets.SommetExiste(Rs_.mNoeudOri) Then
                            Dim SommetA As New MySommet(Rs_.mNoeudOri, Pts(0))
                            mSommets.Add(Rs_.mNoeudOri, SommetA)
                        Else
                            Dim SommetA As MySommet = mSommets(Rs_.mNoeudOri)
                            SommetA.CompareCoordonnees(Pts(0))
                        End If
                        If Not mSommets.SommetExiste(Rs_.mNoeudDest) Then
                            Dim SommetB As New MySommet(Rs_.mNoeudDest, Pts(Pts.Count - 1))
                            mSommets.Add(Rs_.mNoeudDest, SommetB)
                        Else
                            Dim SommetB As MySommet = mSommets(Rs_.mNoeudDest)
                            SommetB.CompareCoordonnees(Pts(Pts.Count - 1))
                        End If
                    End If
                Next
            Else
                'extremites des reseaux
                oRs.OpenPTS()
                IsInit = True
                mAretes = New MyAretes
                mSommets = New MySommets
                For Each Rs_ As MyReseau In Rs
                    If Rs_.mPts.Count = 0 Then Rs_.OpenPTS()
                    Dim Pts As MyTriPointArray = Rs_.mPts(0).mOp
                    If Pts IsNot Nothing AndAlso Pts.Count > 1 Then
                        ' Without node columns the item's two end points become the nodes, keyed
                        ' by coordinate text.
                        If Not mAretes.SommetExiste(Pts(0), Pts(Pts.Count - 1)) Then
                            Dim Sommet As New MyArete(Rs_.IndexPostionDansFichier, Pts(0), Pts(Pts.Count - 1))
                            mAretes.Add(Sommet)
                        End If
                        If Not mSommets.SommetExiste(Pts(0)) Then
                            Dim SommetA As New MySommet(Pts(0).ToString, Pts(0))
                            mSommets.Add(Pts(0).ToString, SommetA)
                        Else
                            Dim SommetA As MySommet = mSommets(Pts(0).ToString)
                            SommetA.CompareCoordonnees(Pts(0))
                        End If
                        If Not mSommets.SommetExiste(Pts(Pts.Count - 1).ToString) Then
                            Dim SommetB As New MySommet(CStr(Pts(Pts.Count - 1).ToString), Pts(Pts.Count - 1))
                            mSommets.Add(Pts(Pts.Count - 1).ToString, SommetB)
                        Else
                            Dim SommetB As MySommet = mSommets(Pts(Pts.Count - 1).ToString)
                            SommetB.CompareCoordonnees(Pts(Pts.Count - 1))
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Méthode qui retourne les reseaux entre deux sommets déterminés par l'algo de dijkstra
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetReseauxCheminMinimum() As MyReseaux
        Dim mRs As New MyReseaux
        mRs.SetParentCarte(oRs.Carte)
        oRs.OpenPTS()
        oRs.OpenPTSItems()
        If oRs.mNoeudOriIndex > -1 And oRs.mNoeudDestIndex > -1 Then
            ' Consecutive path entries are paired starting at index 1, so a path with fewer than
            ' two entries adds nothing. SommetMinimum is set only by the overloads that take a
            ' destination.
            For i = 1 To SommetMinimum.Chemin.Count - 1
                Dim mNoeudA As String = SommetMinimum.Chemin(i - 1).ToString
                Dim mNoeudB As String = SommetMinimum.Chemin(i).ToString
                For j = 0 To oRs.Count - 1
                    Dim rsItem As MyReseau = CType(oRs(j), MyReseau)
                    ' Either orientation of an item matches. The first matching item is cloned
                    ' into the result, in path order.
                    If rsItem.mNoeudOri = mNoeudA And rsItem.mNoeudDest = mNoeudB Then
                        mRs.Add(rsItem.Clone)
                        Exit For
                    ElseIf rsItem.mNoeudDest = mNoeudA And rsItem.mNoeudOri = mNoeudB Then
                        mRs.Add(rsItem.Clone)
                        Exit For
                    Else
                        ' Items scanned past without a match have their points closed again.
                        rsItem.ClosePTS()
                    End If
                Next
            Next
        Else
            For i = 1 To SommetMinimum.Chemin.Count - 1
                Dim mNoeudA As String = SommetMinimum.Chemin(i - 1).ToString
                Dim mNoeudB As String = SommetMinimum.Chemin(i).ToString
                For j = 0 To oRs.Count - 1
                    Dim rsItem As MyReseau = CType(oRs(j), MyReseau)
                    If rsItem.mPts.Count = 0 Then rsItem.OpenPTS()
                    Dim Pts As System.Drawing.Drawing2D.GraphicsPath = rsItem.GetPath()
                    If Pts.PathPoints(0).ToString = mNoeudA And Pts.PathPoints(Pts.PathPoints.Length - 1).ToString = mNoeudB Then
                        mRs.Add(rsItem.Clone)
                        Exit For
                    ElseIf Pts.PathPoints(0).ToString = mNoeudB And Pts.PathPoints(Pts.PathPoints.Length - 1).ToString = mNoeudA Then
                        mRs.Add(rsItem.Clone)
                        Exit For
                    Else
                        rsItem.ClosePTS()
                    End If
                Next
            Next
        End If
        ' The source network's points are closed; the returned items are clones.
        oRs.ClosePTS()
        Return mRs
    End Function
    ''' <summary>
    ''' Méthode qui retourne le plus cours chemin par rapport à deux noeforigin et noeudDest
    ''' </summary>
    ''' <param name="NoeudOri"></param>
    ''' <param name="NoeudDest"></param>
    ''' <param name="IndexDistance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCheminDijkstra(ByVal NoeudOri As String, ByVal NoeudDest As String, ByVal IndexDistance As Integer, ByVal IndiceVitesse As Integer) As String
        ' Order matters: vertices are reset, edge weights are computed, then the vertex set is
        ' given the edges that GetSommetsVoisins reads.
        mSommets.Initialise()
        SetValeurs(oRs, IndexDistance, IndiceVitesse)
        mSommets.Aretes = mAretes
        'Boucle trpu grande
        Dim SommetA As MySommet = mSommets(NoeudOri)
        Dim CheminALazer As New MyChemins
        ' The path starts with the origin and no edge. GetValeurChemin skips Nothing edges, so the
        ' origin adds 0.
        CheminALazer.Add(New MyChemin(SommetA, Nothing))
        Dim Compte As Integer
        Dim Matrices As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
        ' The origin's neighbours are relaxed before the origin is marked visited. The origin
        ' itself never gets a Chemin or a Distance, so when the destination is the origin the
        ' result is "".
        AffecteVisiteDijkstra(Matrices, CheminALazer, 0)
        ' mSommets returns Nothing for an unknown name, so an origin absent from the graph raises
        ' a NullReferenceException on this line.
        mSommets(NoeudOri).Visited = True

        Compte = mAretes.CountVisited(True)
        'Tant qu'il y a des sommets qui n'ont pas ete Visite
        Do While mSommets.CountVisited(False) > 0
            ' Once the destination is visited its distance is final, so the search stops early
            ' instead of settling the whole graph.
            If mSommets(NoeudDest).Visited = True Then Exit Do
            Dim nextNoeud As String = Me.GetMinimumNoeudNotVisitedDijkstra()
            If nextNoeud = "" Then Exit Do
            Dim SommetB As MySommet = mSommets(nextNoeud)
            ' The chosen vertex's distance is recomputed by summing edge weights along its stored
            ' path. This matches its Distance only if the same IsVitesse choice is used here as
            ' during relaxation.
            Dim Distance As Double = GetValeurChemin(SommetB.Chemin)
            ' Only unvisited neighbours are relaxed, because a visited vertex already holds its
            ' final distance.
            Matrices = mSommets.GetSommetsVoisins(nextNoeud, False)
            AffecteVisiteDijkstra(Matrices, SommetB.Chemin, Distance)
            mSommets(nextNoeud).Visited = True
        Loop

        'Rechercher le sommetMin

        SommetMinimum = mSommets(NoeudDest)
        If SommetMinimum.Chemin.Count > 0 Then
            Dim a As String = SommetMinimum.Distance.ToString & vbCr
            For i = 0 To SommetMinimum.Chemin.Count - 1
                a = a & SommetMinimum.Chemin(i).ToString & "->"
            Next
            ' Strips the trailing "->". For example, "12.5" CR "A->B->" becomes "12.5" CR "A->B".
            a = a.Remove(a.Length - 2, 2)
            ' FlagOK is only ever set to True here, so it stays True after a later call that finds
            ' no path.
            FlagOK = True
            Return a
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Méthode qui retourne le plus cours chemin par rapport à un noeudorigin 
    ''' </summary>
    ''' <param name="NoeudOri"></param>
    ''' <param name="IndexDistance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCheminDijkstra(ByVal NoeudOri As String, ByVal IndexDistance As Integer, ByVal IndiceVitesse As Integer) As String
        mSommets.Initialise()
        SetValeurs(oRs, IndexDistance, IndiceVitesse)
        mSommets.Aretes = mAretes
        'Boucle trpu grande
        Dim SommetA As MySommet = mSommets(NoeudOri)
        Dim CheminALazer As New MyChemins
        CheminALazer.Add(New MyChemin(SommetA, Nothing))
        Dim Compte As Integer
        Dim Matrices As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
        AffecteVisiteDijkstra(Matrices, CheminALazer, 0)

        mSommets(NoeudOri).Visited = True

        Compte = mAretes.CountVisited(True)
        'Tant qu'il y a des sommets qui n'ont pas ete Visite
        Do While mSommets.CountVisited(False) > 0
            Dim nextNoeud As String = Me.GetMinimumNoeudNotVisitedDijkstra()
            If nextNoeud = "" Then Exit Do
            Dim SommetB As MySommet = mSommets(nextNoeud)
            Dim Distance As Double = GetValeurChemin(SommetB.Chemin)
            Matrices = mSommets.GetSommetsVoisins(nextNoeud, False)
            AffecteVisiteDijkstra(Matrices, SommetB.Chemin, Distance)
            mSommets(nextNoeud).Visited = True
        Loop

        'Rechercher le sommetMin
        Dim Liste As String = ""
        ' One block per reached vertex: distance, CR, the path, LF. The origin and unreached
        ' vertices add nothing, and the order follows the dictionary's hashtable enumeration, not
        ' distance.
        For Each entry As DictionaryEntry In mSommets
            Dim V As MySommet = CType(entry.Value, MySommet)
            If V.Chemin.Count > 0 Then
                Liste = Liste & V.Distance.ToString & vbCr
                For i = 0 To V.Chemin.Count - 1
                    Liste = Liste & V.Chemin(i).ToString() & "->"
                Next
                Liste = Liste.Remove(Liste.Length - 2, 2) & vbLf
            End If
        Next
        Return Liste
    End Function
    ''' <summary>
    ''' Méthode qui construit une tournée non optimisée (NNA)
    ''' </summary>
    ''' <param name="NoeudOri"></param>
    ''' <param name="IndexDistance"></param>
    ''' <param name="IndiceVitesse"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetTourneeNNA(ByVal NoeudOri As MyTriPoint, ByVal IndexDistance As Integer, ByVal IndiceVitesse As Integer, ByVal IsSetValeurs As Boolean, ByVal IsMessage As Boolean, ByVal IsAll As Boolean) As MyChemins
        mSommets.Initialise()
        If IsSetValeurs Then
            SetValeurs(oRs, IndexDistance, IndiceVitesse)
        End If
        mSommets.Aretes = mAretes
        'Boucle trpu grande
        Dim CheminALazer As New MyChemins
        CheminALazer.Add(New MyChemin(mSommets(NoeudOri.ToString), Nothing))
        Dim Compte As Integer
        Dim Matrices As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
        AffecteVisiteDijkstra(Matrices, CheminALazer, 0)

        mSommets(NoeudOri.ToString).Visited = True

        Compte = mSommets.CountVisited(True)
        Dim LastNoeud As String = NoeudOri.ToString
        'Tant qu'il y a des sommets qui n'ont pas ete Visite
        Do While mSommets.CountVisited(False) > 0
            ' Candidates are only the vertices the first relaxation reached, that is, direct
            ' neighbours of the origin. With a full distance matrix that is every point.
            Dim nextNoeud As String = Me.GetMinimumNoeudNotVisitedFrom(LastNoeud)
            If nextNoeud = "" Then Exit Do
            Dim SommetOri As MySommet = mSommets(LastNoeud)
            Dim SommetDest As MySommet = mSommets(nextNoeud)
            ' Each stop is stored with the edge from the previous stop, so the tour can be summed
            ' with GetValeurChemin.
            Dim Arete As MyArete = mAretes.GetArete(SommetOri.Coordonnees, SommetDest.Coordonnees)
            CheminALazer.Add(New MyChemin(SommetDest, Arete))
            mSommets(nextNoeud).Visited = True
            LastNoeud = nextNoeud
            Compte = mSommets.CountVisited(True)
        Loop

        ' The tour starts at the origin with no edge and does not return to it. It stops when no
        ' unvisited candidate remains.
        Return CheminALazer
    End Function
    ''' <summary>
    ''' Méthode qui retourne le plus cours chemin par rapport à deux noeforigin et noeudDest
    ''' </summary>
    ''' <param name="NoeudOri"></param>
    ''' <param name="NoeudDest"></param>
    ''' <param name="IndexDistance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCheminDijkstra(ByVal NoeudOri As MyTriPoint, ByVal NoeudDest As MyTriPoint, ByVal IndexDistance As Integer, ByVal IndiceVitesse As Integer, ByVal IsSetValeurs As Boolean, ByVal IsMessage As Boolean, ByVal IsAll As Boolean) As String
        mSommets.Initialise()
        If IsSetValeurs Then
            SetValeurs(oRs, IndexDistance, IndiceVitesse)
        End If
        mSommets.Aretes = mAretes
        'Boucle trpu grande
        Dim CheminALazer As New MyChemins
        CheminALazer.Add(New MyChemin(mSommets(NoeudOri.ToString), Nothing))
        Dim Compte As Integer
        Dim Matrices As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
        AffecteVisiteDijkstra(Matrices, CheminALazer, 0)

        mSommets(NoeudOri.ToString).Visited = True

        Compte = mSommets.CountVisited(True)
        Dim LastNoeud As String = ""
        'Tant qu'il y a des sommets qui n'ont pas ete Visite
        Do While mSommets.CountVisited(False) > 0
            ' With IsAll True the search continues past the destination until every reachable
            ' vertex is settled.
            If mSommets(NoeudDest.ToString).Visited = True And IsAll = False Then Exit Do
            Dim nextNoeud As String = Me.GetMinimumNoeudNotVisitedDijkstra()
            If nextNoeud = "" Then Exit Do
            Dim SommetB As MySommet = mSommets(nextNoeud)
            Dim Distance As Double = GetValeurChemin(SommetB.Chemin)
            Matrices = mSommets.GetSommetsVoisins(nextNoeud, False)
            AffecteVisiteDijkstra(Matrices, SommetB.Chemin, Distance)
            mSommets(nextNoeud).Visited = True
            LastNoeud = nextNoeud
            Compte = mSommets.CountVisited(True)
        Loop

        'Rechercher le sommetMin
        SommetMinimum = mSommets(NoeudDest.ToString)
        ' The text is built only when IsMessage is True. Otherwise "" is returned even when a path
        ' exists, and FlagOK is left unchanged, but SommetMinimum is still set.
        If SommetMinimum.Chemin.Count > 0 And IsMessage = True Then
            Dim a As String = SommetMinimum.Distance.ToString & vbCr
            For i = 0 To SommetMinimum.Chemin.Count - 1
                a = a & SommetMinimum.Chemin(i).Sommet.Coordonnees.ToString & "->"
            Next
            a = a.Remove(a.Length - 2, 2)
            FlagOK = True
            Return a
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Méthode qui retourne le plus cours chemin par rapport à un noeudorigin 
    ''' </summary>
    ''' <param name="NoeudOri"></param>
    ''' <param name="IndexDistance"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetCheminDijkstra(ByVal NoeudOri As MyTriPoint, ByVal IndexDistance As Integer, ByVal IndiceVitesse As Integer) As String
        mSommets.Initialise()
        SetValeurs(oRs, IndexDistance, IndiceVitesse)
        mSommets.Aretes = mAretes
        'Boucle trpu grande
        Dim CheminALazer As New MyChemins
        CheminALazer.Add(New MyChemin(mSommets(NoeudOri.ToString), Nothing))
        Dim Compte As Integer
        Dim Matrices As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
        AffecteVisiteDijkstra(Matrices, CheminALazer, 0)

        mSommets(NoeudOri.ToString).Visited = True

        Compte = mAretes.CountVisited(True)
        'Tant qu'il y a des sommets qui n'ont pas ete Visite
        Do While mSommets.CountVisited(False) > 0
            Dim nextNoeud As String = Me.GetMinimumNoeudNotVisitedDijkstra()
            If nextNoeud = "" Then Exit Do
            Dim SommetB As MySommet = mSommets(nextNoeud)
            Dim Distance As Double = GetValeurChemin(SommetB.Chemin)
            Matrices = mSommets.GetSommetsVoisins(nextNoeud, False)
            AffecteVisiteDijkstra(Matrices, SommetB.Chemin, Distance)
            mSommets(nextNoeud).Visited = True
        Loop

        'Rechercher le sommetMin
        Dim Liste As String = ""
        For Each entry As DictionaryEntry In mSommets
            Dim V As MySommet = CType(entry.Value, MySommet)
            If V.Chemin.Count > 0 Then
                Liste = Liste & V.Distance.ToString & vbCr
                For i = 0 To V.Chemin.Count - 1
                    Liste = Liste & V.Chemin(i).ToString() & "->"
                Next
                Liste = Liste.Remove(Liste.Length - 2, 2) & vbLf
            End If
        Next
        Return Liste
    End Function
    ''' <summary>
    ''' Affectation des sommets voisins en fonction d'un sommet visité
    ''' </summary>
    ''' <param name="mS"></param>
    ''' <remarks></remarks>
    Private Sub AffecteVisiteDijkstra(ByVal mS As MySommets, ByVal Chemin As MyChemins, ByVal distance As Double)
        Dim Arete As MyArete
        For Each entry As DictionaryEntry In mS
            Dim SommetARegarder As MySommet = CType(entry.Value, MySommet)
            ' The edge is found by the rectangle spanned by the path's last vertex and the
            ' neighbour. A neighbour with no such edge is skipped.
            Arete = mAretes.GetArete(Chemin(Chemin.Count - 1).Sommet.Coordonnees, SommetARegarder.Coordonnees)
            If Not Arete Is Nothing Then
                If IsVitesse Then
                    ' With IsVitesse the weight is travel time, Valeur / Vitesse * 60; otherwise
                    ' it is Valeur itself.
                    SommetARegarder.Valeur = Arete.GetTempsParcours()
                Else
                    SommetARegarder.Valeur = Arete.Valeur
                End If
                mSommets(SommetARegarder.Noeud).SetVisite(Chemin, Arete, distance)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Méthode qui retourne le noeudnonvisit avec la distance + petite
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMinimumNoeudNotVisitedDijkstra() As String
        GetMinimumNoeudNotVisitedDijkstra = ""
        Dim distance As Double = 0
        For Each entry As DictionaryEntry In mSommets
            Dim SommetRetourne As MySommet = CType(entry.Value, MySommet)
            ' Only unvisited vertices already reached are candidates, whatever their Distance.
            ' Initialise leaves IsInfini True until SetVisite first reaches a vertex, so unreached
            ' vertices are never chosen. When no candidate is left the result stays "", and that
            ' is what ends the main loops.
            If SommetRetourne.Visited = False And Not SommetRetourne.IsInfini Then
                If GetMinimumNoeudNotVisitedDijkstra = "" Then
                    GetMinimumNoeudNotVisitedDijkstra = SommetRetourne.Noeud
                    distance = SommetRetourne.Distance
                Else
                    ' The comparison is strict, so on equal distances the vertex met first in the
                    ' dictionary's enumeration order wins.
                    If SommetRetourne.Distance < distance Then
                        GetMinimumNoeudNotVisitedDijkstra = SommetRetourne.Noeud
                        distance = SommetRetourne.Distance
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Méthode qui retourne le noeudnonvisit avec la distance + petite
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetMinimumNoeudNotVisitedFrom(ByVal Noeud As String) As String
        GetMinimumNoeudNotVisitedFrom = ""
        Dim distance As Double = 0
        For Each entry As DictionaryEntry In mSommets
            Dim SommetRetourne As MySommet = CType(entry.Value, MySommet)
            If SommetRetourne.Visited = False And Not SommetRetourne.IsInfini Then
                ' The edge is looked up from the candidate to the last stop, and candidates are
                ' compared on its raw Distance field, not on Valeur or travel time.
                Dim ArreteMin As MyArete = mAretes.GetArete(SommetRetourne.Coordonnees, mSommets(Noeud).Coordonnees)
                If ArreteMin Is Nothing Then
                    ' A candidate without a direct edge to the last stop is not considered.
                ElseIf GetMinimumNoeudNotVisitedFrom = "" Then
                    GetMinimumNoeudNotVisitedFrom = SommetRetourne.Noeud
                    distance = ArreteMin.Distance
                Else
                    If ArreteMin.Distance < distance Then
                        GetMinimumNoeudNotVisitedFrom = SommetRetourne.Noeud
                        distance = ArreteMin.Distance
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' retourne l'arete en commun entre le sommet visité et le sommet non visité
    ''' ayant la distance la plus courte des deux. (Pour la souris)
    ''' </summary>
    ''' <param name="NoeudDest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMinimumChemin(ByVal NoeudDest As String) As MyArete
        ' Among the edges at the given ID whose two ends are both marked, this picks the one with
        ' the lowest path value; ties keep the first. It returns Nothing when no edge qualifies.
        Dim ListeArete As MyAretes = mAretes.GetVoisins(NoeudDest, True)
        Dim deci As MyArete
        Dim pivot As Double = 0
        For Each Arete As MyArete In ListeArete
            Dim val_ As Double = GetValeurChemin(Arete.Chemin)
            If deci Is Nothing Then
                deci = Arete
                pivot = val_
            Else
                If val_ < pivot Then
                    deci = Arete
                    pivot = val_
                End If
            End If
        Next
        Return deci
    End Function
    ''' <summary>
    ''' retourne l'arete en commun entre le sommet visité et le sommet non visité
    ''' ayant la distance la plus courte des deux. (Pour la souris)
    ''' </summary>
    ''' <param name="NoeudDest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMinimumChemin(ByVal NoeudDest As MyTriPoint) As MyArete
        Dim ListeArete As MyAretes = mAretes.GetVoisins(NoeudDest, True)
        Dim deci As MyArete
        Dim pivot As Double = 0
        For Each Arete As MyArete In ListeArete
            Dim val_ As Double = GetValeurChemin(Arete.Chemin)
            If deci Is Nothing Then
                deci = Arete
                pivot = val_
            Else
                If val_ < pivot Then
                    deci = Arete
                    pivot = val_
                End If
            End If
        Next
        Return deci
    End Function
    ''' <summary>
    ''' Méthode qui retourne la valeur d'un chemin
    ''' </summary>
    ''' <param name="Chemin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetValeurChemin(ByVal Chemin As MyChemins) As Double
        ' Only path entries that carry an edge are summed. The weight rule must match the one
        ' AffecteVisiteDijkstra used.
        Dim ValeurChemin As Double = 0
        For i = 0 To Chemin.Count - 1
            Dim Arete As MyArete = Chemin(i).Arete
            If Not Arete Is Nothing Then
                If IsVitesse Then
                    ValeurChemin += Arete.GetTempsParcours()
                Else
                    ValeurChemin += Arete.Valeur
                End If
            End If
        Next
        Return ValeurChemin
    End Function
    ''' <summary>
    ''' retourne l'arete en commun entre le sommet visité et le sommet non visité
    ''' ayant le moins d'étapes
    ''' </summary>
    ''' <param name="NoeudDest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMinimumEtapes(ByVal NoeudDest As String) As MyArete
        ' As GetMinimumChemin, but this ranks by the number of entries in each edge's Chemin.
        Dim ListeArete As MyAretes = mAretes.GetVoisins(NoeudDest, True)
        Dim deci As MyArete
        Dim pivot As Double = 0
        For Each Arete As MyArete In ListeArete
            Dim nbEtapes As Double = Arete.Chemin.Count
            If deci Is Nothing Then
                deci = Arete
                pivot = nbEtapes
            Else
                If nbEtapes < pivot Then
                    deci = Arete
                    pivot = nbEtapes
                End If
            End If
        Next
        Return deci
    End Function
    ''' <summary>
    ''' retourne l'arete en commun entre le sommet visité et le sommet non visité
    ''' ayant le moins d'étapes 
    ''' </summary>
    ''' <param name="NoeudDest"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetMinimumEtapes(ByVal NoeudDest As MyTriPoint) As MyArete
        Dim ListeArete As MyAretes = mAretes.GetVoisins(NoeudDest, True)
        Dim deci As MyArete
        Dim pivot As Double = 0
        For Each Arete As MyArete In ListeArete
            Dim nbEtapes As Double = Arete.Chemin.Count
            If deci Is Nothing Then
                deci = Arete
                pivot = nbEtapes
            Else
                If nbEtapes < pivot Then
                    deci = Arete
                    pivot = nbEtapes
                End If
            End If
        Next
        Return deci
    End Function
    ''' <summary>
    ''' Méthode qui assigne sa valeur à chaque arete, temps = Longeur/Vitesse ou dl
    ''' </summary>
    ''' <param name="Rs"></param>
    ''' <param name="IndexDistance"></param>
    ''' <remarks></remarks>
    Public Sub SetValeurs(ByVal Rs As MyReseaux, ByVal IndexDistance As Integer, ByVal IndexVitesse As Integer)
        ' IsAllPoints decides whether weights come from geometry or from the table columns.
        For Each Arete As MyArete In mAretes
            Arete.SetValeur(Rs, IndexDistance, IndexVitesse, IsAllPoints)
        Next
    End Sub
End Class
End Namespace
