Namespace GeoProjections
''' <summary>
''' Collection of MySegment edges. Zones starts with one slot so Chainage can write Zones(0) first.
''' After Chainage, Zones(k) is the number of segments of zone k in the result, closing segment
''' included. SLimitrof holds edges that DeleteAdd found in both merged collections, and only those
''' edges let Chainage join segments with different IDs.
''' </summary>
Public Class MySegments
    Inherits CollectionBase
    Implements ICloneable

    ''' <summary>
    ''' Dans la reduction du Chainse array, liste tous les zone traitée
    ''' Chainage()
    ''' </summary>
    Public Zones() As Integer = New Integer(0) {}

    ''' <summary>
    ''' Liste des segments qui étaient limitrophes
    ''' </summary>
    Public SLimitrof As New ArrayList

    ''' <summary>
    ''' Construction d'une collection de segments depuis une tripointarray
    ''' </summary>
    ''' <param name="Pts">Array source</param>
    ''' <param name="ID">Le nom que vous voulez donner au segment</param>
    Sub New(ByVal Pts As MyTriPointArray, ByVal ID As String)
        Add(Pts, ID)
    End Sub

    Sub New()
    End Sub

    ''' <summary>
    ''' Collection
    '''   By index) Peut rerounr Nothing ou un MySegment
    ''' </summary>
    ''' <value>n° de l'index</value>
    Default Public Property Item(ByVal Index As Integer) As MySegment
        Get
            ' Out-of-range indexes return Nothing instead of throwing. The setter still throws.
            Try
                Return DirectCast(List(Index), MySegment)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MySegment)
            List(Index) = Value
        End Set
    End Property


    ''' <summary>
    '''   Ajoute un MySegment à la collection
    ''' </summary>
    ''' <param name="Lig">MySegment</param>
    Public Sub Add(ByVal Lig As MySegment)
        List.Add(Lig)
    End Sub

    ''' <summary>
    ''' Ajout d'un segment pas bouts.
    ''' </summary>
    ''' <remarks>Boolean</remarks>
    Public Function AddAndJoin(ByVal Lig As MySegment, ByVal Conn As MySegment.TypeDeConnexion) As Boolean
        ' Needs at least one segment: on an empty collection Item returns Nothing and the next
        ' line throws. Joins only at the tail, matching the last end point within 9 decimals. The
        ' added segment is reversed when needed so the chain keeps one direction. False leaves the
        ' collection unchanged.
        Dim MySeg As MySegment = Item(List.Count - 1)

        If MySeg.Y.EqualsRound(Lig.X, 9) Then
            Add(Lig)
            Return True
        End If
        If MySeg.Y.EqualsRound(Lig.Y, 9) Then
            Add(Lig.CloneReversePoints)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    '''   Ajout d'un segment pas bouts.
    ''' </summary>
    ''' <param name="Lig">MySegment</param>
    ''' <returns>True si l'insertion en non possible</returns>
    ''' <remarks>Boolean</remarks>
    Public Function InsertAndJoin2Sens(ByVal Lig As MySegment) As Boolean
        ' Needs at least one segment. Tries the tail before the head. True means Lig or its
        ' reversed copy was added.
        Dim SegFirst As MySegment = Item(0)
        Dim SegLast As MySegment = Item(List.Count - 1)
        If SegLast.Y.EqualsRound(Lig.X, 9) Then
            Add(Lig)
            Return True
        End If
        If SegLast.Y.EqualsRound(Lig.Y, 9) Then
            Add(Lig.CloneReversePoints())
            Return True
        End If
        ' At the head, Lig must end where the first segment starts, so a match on Lig.X is
        ' inserted reversed.
        If SegFirst.X.EqualsRound(Lig.Y, 9) Then
            List.Insert(0, Lig)
            Return True
        End If
        If SegFirst.X.EqualsRound(Lig.X, 9) Then
            List.Insert(0, Lig.CloneReversePoints())
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Remplis la collection à partir du tableau de points.
    ''' Ne controle pas les doublons.
    ''' Joint la fin d'une ligne au début d'un autre.
    ''' </summary>
    ''' <param name="Pts">Les points du Pcz</param>
    ''' <param name="ID">Le nom "Pcz" de ce segment</param>
    ''' <remarks>Ne coupe pas les segment kia ont deux touches aux mêmes points</remarks>
    Public Sub Add(ByVal Pts As MyTriPointArray, ByVal ID As String)
        Dim SegPred As New MySegment
        Dim Seg As MySegment
        Dim Inc As Integer
        ' Replaces any previous content.
        List.Clear()
        ' Builds a closed ring: points A, B, C, D give AB, BC, CD and the closing DA. Zero-length
        ' segments are skipped by exact X/Y comparison, while duplicate removal uses 9-decimal
        ' rounding.
        For Inc = 1 To Pts.Length - 1
            ' Segments hold references to the array's points, so neighbouring segments share the
            ' same point objects.
            Seg = New MySegment(ID, Pts.Item(Inc - 1), Pts.Item(Inc))
            If Not Seg.X.Equals(Seg.Y) Then
                Add(Seg)
            End If
        Next
        Seg = New MySegment(ID, Pts.Item(Pts.Length - 1), Pts.Item(0))

        If Not Seg.X.Equals(Seg.Y) Then
            Add(Seg)
        End If

        ElimineDoublons()
    End Sub


    ''' <summary>
    ''' Supprime un index de la collection
    ''' </summary>
    ''' <param name="Index">No d'index</param>
    Public Sub Remove(ByVal Index As Integer)
        'Verifie si l'element existe
        If Index > Count - 1 Then
            ' Out-of-range indexes are ignored silently.
            Exit Sub
        ElseIf Index < 0 Then
            Exit Sub
        End If

        Try
            List.RemoveAt(Index)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary> 
    ''' Concatenation de deux ligne.
    ''' Doublon destruction si existe
    ''' Emboit les extremités si les points des extrémités sont en limite de convergence 
    ''' </summary>
    ''' <param name="S">l'autre ligne que vous voulez ajouter</param>
    ''' <remarks>MySegments</remarks>
    Public Function Fusionne(ByVal S As MySegments) As MySegments
        ' Modifies and returns this instance, and S is only read. Edges present in both are
        ' removed and kept in SLimitrof. Two squares sharing one side leave their six outer sides,
        ' and the shared side goes to SLimitrof.
        Dim MySeg As MySegment

        ' Only this collection's zero-length segments are removed here. Those in S are dropped by
        ' DeleteAdd.
        NettoyeSegmentsNuls()

        For Each MySeg In S
            DeleteAdd(MySeg)
        Next
        Return Me
    End Function

    ''' <summary>
    '''   Doublon destruction si existe
    ''' </summary>
    ''' <param name="Seg">MySegment à tester/ajouter</param>
    ''' <returns>Boolean. True: Le segmnet existe, false: n'existait pas et ajouté</returns>
    ''' <remarks>Un segment plus petit qu'un autre n'est pas considéré comme un doublon</remarks>
    Public Function DeleteAdd(ByVal Seg As MySegment) As Boolean
        Dim MySeg As MySegment
        Dim I As Integer
        ' Searches from the end and removes only the first equal segment found. The incoming Seg
        ' is then not added.
        For I = List.Count - 1 To 0 Step -1
            MySeg = Item(I)
            If MySeg.Egale(Seg) Then
                MySeg.IsLimitrof = True
                SLimitrof.Add(MySeg)
                Remove(I)
                Return True
            End If
        Next
        ' A zero-length Seg is neither added nor reported, and the result is still False.
        If Not Seg.X.Equals(Seg.Y) Then
            Add(Seg)
        End If
        Return False
    End Function

    Public Sub NettoyeSegmentsNuls()
        Dim S As MySegment
        Dim I As Integer
        For I = List.Count - 1 To 0 Step -1
            S = Item(I)
            If S.X.Equals(S.Y) Then
                Remove(I)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Nettoyage des doublons.
    ''' Les connexions multiples sur un point ise
    ''' </summary>
    ''' <remarks>
    ''' MATRICE DES CONTACTS (chercher moyen rapide)
    ''' Esp 3 emplacement
    '''   1 = Supprimem
    '''   2 = 2 ligne sont confondues(a supprimer une)
    '''   4 = Multiple (un point touche plusieur ligne)
    '''       Peut avoir doublon dans doblon
    '''   CALCUL SI 2 LIGNE UNIQUEMENT
    '''      X1=Y2 est Equivalent seg.X et MySEg.Y
    '''      X1=X2 est Equivalent seg.X et MySEg.X
    '''      Y1=Y2 est Equivalent seg.Y et MySEg.Y
    '''      Y1=X2 est Equivalent seg.Y et MySEg.X
    '''   Une ligne touche à 2 ligne au début ou à la fin
    '''      X1=Y2 et Y1=X2 Doublon
    '''      X1=X2 et Y1=Y2 Doublon
    '''   Triple
    '''      (Y1=Y2 et X1=X2) et (Y1=X2 et X1=Y2) Doublon
    ''' </remarks>
    Public Sub ElimineDoublons()
        ' Net effect: every edge found two or more times (within 9 decimals, either direction) is
        ' removed entirely, so an edge walked out and back leaves no trace. The first pass keeps
        ' only the earliest copy of each edge, and the second pass removes that copy.
        Dim Seg As MySegment
        Dim Seg2 As MySegment
        Dim Inc As Integer
        Dim Dbl As New ArrayList

        '----------------------------------------------------
        ' Recherche 
        '----------------------------------------------------
        For Inc = List.Count - 1 To 1 Step -1
            Seg = Item(Inc)

            For Inc2 As Integer = Inc - 1 To 0 Step -1
                Seg2 = Item(Inc2)

                '----------------------------------------------------
                ' Si doublons
                '----------------------------------------------------
                If Seg.Egale(Seg2) Then
                    ' Removing the later index leaves the lower indexes, still to be scanned, in
                    ' place.
                    Remove(Inc)
                    Dbl.Add(Seg2)
                    Exit For

                End If
            Next
        Next

        '----------------------------------------------------
        ' Toute les lignes en doublons
        '----------------------------------------------------
        Dim Nb As Integer
        For Inc = 0 To Dbl.Count - 1
            Seg = CType(Dbl(Inc), MySegment)

            If Not Seg Is Nothing Then
                ' After the first pass no two remaining segments are equal, so Nb is 1 while the
                ' kept copy is present and 0 once an earlier entry of Dbl has removed it.
                Nb = GetNbConnexion(Seg)

                '----------------------------------------------------
                ' Si une seul connexion supprimme
                ' Si plus de deux connexion on laisse
                '----------------------------------------------------
                If Nb = 1 Then
                    Dim N As Integer = GetIndice(Seg)
                    Remove(N)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the default 0 when nothing matches. ElimineDoublons calls it only after a match was
    ''' counted.
    ''' </summary>
    Private Function GetIndice(ByVal S As MySegment) As Integer
        Dim Seg As MySegment
        Dim I As Integer

        For I = 0 To List.Count - 1
            Seg = Item(I)
            If Seg.Egale(S) Then
                Return I
            End If
        Next
    End Function

    ''' <summary>
    ''' Nombre de connexion du segment paramètre sur le segment actuel 
    ''' </summary>
    ''' <param name="S">Segment à tester par rapport au segmnet actuel</param>
    ''' <returns>Nombre de connexion</returns>
    ''' <remarks>
    ''' 0 connexion = outil inutile
    ''' 1 connexion = Possible Limitrophe ou Dangle
    ''' 2 connexiuon = Manque un points
    ''' </remarks>
    Public Function GetNbConnexion(ByVal S As MySegments) As Integer
        ' Counts every matching pair, so a segment repeated in S is counted each time.
        Dim Nb As Integer = 0
        Dim MySeg As MySegment
        Dim Seg As MySegment
        For Inc As Integer = List.Count - 1 To 0 Step -1
            Seg = DirectCast(List(Inc), MySegment)
            For Each MySeg In S
                If Seg.Egale(MySeg) Then
                    Nb += 1
                End If
            Next
        Next
        Return Nb
    End Function

    ''' <summary>
    ''' Nombre de connexion du segment paramètre sur le segment actuel 
    ''' </summary>
    ''' <param name="S">Segment à tester par rapport au segmnet actuel</param>
    ''' <returns>Nombre de connexion</returns>
    ''' <remarks>
    ''' 0 connexion = outil inutile
    ''' 1 connexion = Possible Limitrophe ou Dangle
    ''' 2 connexiuon = Manque un points
    ''' </remarks>
    Public Function GetNbConnexion(ByVal S As MySegment) As Integer
        Dim Nb As Integer = 0
        Dim Seg As MySegment
        For Inc As Integer = List.Count - 1 To 0 Step -1
            Seg = DirectCast(List(Inc), MySegment)
            If Seg.Egale(S) Then
                Nb += 1
            End If
        Next
        Return Nb
    End Function

    ''' <summary>
    ''' Le segment est il égal à un Segment de la collection
    ''' </summary>
    ''' <returns>-1 si le segment est dans la collection, sinon 0</returns>
    Public Function IsLimitrof(ByVal S As MySegment) As Integer
        ' -1 and 0 are the Integer values of True and False, so CBool on the result gives the
        ' Boolean answer.
        Dim Seg As MySegment
        For Index As Integer = 0 To List.Count - 1
            Seg = DirectCast(List(Index), MySegment)
            If Seg.Egale(S) Then
                Return -1
            End If
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Réunis les lignes possédant le même nom et forme des lignes ouvertes maximun 
    ''' </summary>
    ''' <returns>MySegments</returns>
    ''' <remarks>Un ligne fémée sera ouverte pour avoir un maximum de vertex
    ''' REATTACHE LES SEGMENTS ENSEMBLE SI LES PROJECTIONS SONT IDENTIQUES</remarks>
    Public Function ChainageSimple() As MySegments
        ' Consumes this collection: joined segments are removed, and those that never touch the
        ' chain stay behind.
        Dim Result As New MySegments

        If List.Count = 0 Then
            Return Result
        End If
        ' Seeds the chain with the last segment.
        Result.Add(CType(Item(List.Count - 1), MySegment))
        Remove(List.Count - 1)
RESTART:
        For I As Integer = 0 To Count - 1
            Dim Seg As MySegment = Item(I)

            ' After a join, Remove shifts the indexes and the open ends change, so the scan
            ' restarts from 0. It ends after a full pass with no join.
            If Result.InsertAndJoin2Sens(Seg) Then
                Remove(I)
                GoTo RESTART
            End If
        Next

        ' Closes the chain back to its start unless the ends are exactly equal. This segment has
        ' no ID.
        Dim Lim As New MySegment

        Lim.X = Result(Result.Count - 1).Y
        Lim.Y = Result(0).X
        If Not Lim.X.Equals(Lim.Y) Then
            Result.Add(Lim)
        End If

        ' Zones is copied unchanged. This method does not count zones.
        Result.Zones = CType(Zones.Clone(), Integer())

        Return Result
    End Function

    ''' <summary>
    ''' Réunis les lignes possédant le même nom et forme des lignes ouvertes maximun 
    ''' </summary>
    ''' <returns>MySegments</returns>
    ''' <remarks>Un ligne fémée sera ouverte pour avoir un maximum de vertex
    '''          Insertion des limites sur le bord du rectangle</remarks>
    Public Function Chainage() As MySegments
        ' Consumes this collection, building one closed zone after another into a single result
        ' and recording each zone's segment count in Zones.
        Dim First As MySegment
        Dim Curr As MySegment
        Dim Inc As Integer
        Dim Trouve As Boolean = True
        Dim Result As New MySegments
        Dim No As Integer = 1
        Dim NoZone As Integer = 0

        While True
            If List.Count = 0 Then
                Return Result
            End If
            ' The seed is a copy. Segments joined afterwards are added as they are or as reversed
            ' copies.
            First = CType(Item(List.Count - 1).Clone, MySegment)
            Remove(List.Count - 1)
            Result.Add(First)

            ' Commence par le dernier
            ' En cas de doublon, le dernier sera l'effectif
            Curr = Result.Item(Result.Count - 1)
            Trouve = False
            Inc = List.Count - 1
            While Inc >= 0
                Dim Test As MySegment = Item(Inc)
                ' Connexe reports a touch at either end, but AddAndJoin accepts only a touch at
                ' Curr's end point, so segments touching Curr's start point stay in the list.
                ' Equal or reversed-equal segments give Aucune and are never joined.
                Dim T As MySegment.TypeDeConnexion = Curr.Connexe(Test)

                If T = MySegment.TypeDeConnexion.Aucune Then
                    Inc -= 1
                Else
                    Dim DoDo As Boolean = True

                    '-------------------------------------------------------
                    ' Pas de liason entre les deux Zones pcz à moins que
                    ' Ces limites
                    ' Chaque zone Pcz est monosens, donc pas possiblité de
                    ' Liason si l'ID est différent
                    '-------------------------------------------------------
                    If Curr.ID <> Test.ID Then
                        ' Segments with different IDs join only where the candidate touches an
                        ' edge in SLimitrof.
                        If Not HasLimitrofConnexion(Test) Then
                            DoDo = False
                        End If
                    End If

                    If DoDo Then
                        If Result.AddAndJoin(Test, T) Then
                            Curr = Result.Item(Result.Count - 1)
                            Remove(Inc)
                            ' Indexes shifted after Remove and the open end moved, so the scan
                            ' starts again from the end.
                            Inc = List.Count - 1
                            No += 1
                        Else
                            Inc -= 1
                        End If
                    Else
                        Inc -= 1
                    End If
                End If
            End While

            '-------------------------------------------------------
            ' Ferme la zone uniquemnt !!!!!!!
            '-------------------------------------------------------
            Dim Lim As New MySegment

            Lim.X = Curr.Y
            Lim.Y = First.X
            If Not Lim.X.Equals(Lim.Y) Then
                Result.Add(Lim)
                No += 1
            End If
            ' No counts the seed, each joined segment and the closing one. A seed, two joins and a
            ' closing segment give 4.
            Zones(NoZone) = No

            If List.Count <= 0 Then
                Exit While
            End If

            ' Grows Zones by one slot before the next zone. This instance's Zones changes as well
            ' as the copy given to the result.
            ReDim Preserve Zones(Zones.Length)
            NoZone += 1
            No = 1
        End While

        Result.Zones = CType(Zones.Clone(), Integer())

        Return Result
    End Function

    ''' <summary>
    ''' Réunis les lignes possédant le même nom et forme des lignes ouvertes maximun 
    ''' </summary>
    ''' <returns>MySegments</returns>
    ''' <remarks>Un ligne fémée sera ouverte pour avoir un maximum de vertex
    '''          Insertion des limites sur le bord du rectangle</remarks>
    Public Function ChainageArray() As ArrayList
        ' Same chaining as Chainage, but each zone is returned as its own MySegments in the list
        ' and Zones is not touched. The zone collections start with an empty SLimitrof.
        Dim First As MySegment
        Dim Curr As MySegment
        Dim Inc As Integer
        Dim Trouve As Boolean = True
        Dim Result As New ArrayList
        Dim No As Integer = 1
        Dim NoZone As Integer = 0

        If List.Count = 0 Then
            Return Result
        End If

        While True
            Dim MS As New MySegments
            First = CType(Item(List.Count - 1).Clone, MySegment)
            Remove(List.Count - 1)
            MS.Add(First)

            ' Commence par le dernier
            ' En cas de doublon, le dernier sera l'effectif
            Curr = MS.Item(MS.Count - 1)
            Trouve = False
            Inc = List.Count - 1
            While Inc >= 0
                Dim Test As MySegment = Item(Inc)
                Dim T As MySegment.TypeDeConnexion = Curr.Connexe(Test)

                If T = MySegment.TypeDeConnexion.Aucune Then
                    Inc -= 1
                Else
                    Dim DoDo As Boolean = True

                    '-------------------------------------------------------
                    ' Pas de liason entre les deux Zones pcz à moins que
                    ' Ces limites
                    ' Chaque zone Pcz est monosens, donc pas possiblité de
                    ' Liason si l'ID est différent
                    '-------------------------------------------------------
                    If Curr.ID <> Test.ID Then
                        ' HasLimitrofConnexion reads this instance's SLimitrof, not the zone's.
                        If Not HasLimitrofConnexion(Test) Then
                            DoDo = False
                        End If
                    End If

                    If DoDo Then
                        If MS.AddAndJoin(Test, T) Then
                            Curr = MS.Item(MS.Count - 1)
                            Remove(Inc)
                            Inc = List.Count - 1
                            No += 1
                        Else
                            Inc -= 1
                        End If
                    Else
                        Inc -= 1
                    End If
                End If
            End While

            '-------------------------------------------------------
            ' Ferme la zone uniquemnt !!!!!!!
            '-------------------------------------------------------
            Dim Lim As New MySegment

            Lim.X = Curr.Y
            Lim.Y = First.X
            If Not Lim.X.Equals(Lim.Y) Then
                MS.Add(Lim)
                No += 1
            End If
            Result.Add(MS)

            If List.Count <= 0 Then
                Exit While
            End If

            NoZone += 1
            No = 1
        End While


        Return Result
    End Function

    Private Function HasLimitrofConnexion(ByVal S As MySegment) As Boolean
        Dim Seg As MySegment
        '-------------------------------------------------------
        ' Pas de liason entre les deux Zones pcz à moins que
        ' Ces limites
        ' Chaque zone Pcz est monosens, donc pas possiblité de
        ' Liason si l'ID est différent
        '-------------------------------------------------------

        Dim I As Integer
        For I = 0 To SLimitrof.Count - 1
            Seg = CType(SLimitrof(I), MySegment)

            ' Only a single shared end point counts, because a candidate equal to a limit edge
            ' gives Aucune. With an empty SLimitrof this is always False, so segments with
            ' different IDs never join.
            If Not S.Connexe(Seg) = MySegment.TypeDeConnexion.Aucune Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function HasLimitrof() As Boolean
        If SLimitrof.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function ToMyTripointArray() As MyTriPointArray
        Dim Inc As Integer
        Dim Result As New MyTriPointArray
        Dim Seg As MySegment

        For Inc = 0 To Count - 1
            Seg = Item(Inc)

            ' Takes each start point and then the last end point. Gaps between segments are not
            ' checked, so the output follows the points only for a collection chained end to
            ' start.
            Result.AddSansBounds(Seg.X)
        Next

        If Count > 0 Then
            Result.AddSansBounds(Item(Count - 1).Y)

            ' Repeats the first point when the ring is open, comparing X and Y exactly. Segments
            ' AB and BC give A, B, C, A.
            If Not Result(0).Equals(Result(Result.Count - 1)) Then
                Result.AddSansBounds(CType(Result(0).Clone, MyTriPoint))
            End If
            ' Bounds are computed once here instead of on every add. An empty collection returns
            ' an array without this call.
            Result.CalculBounds()
        End If

        Return Result
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Result As New MySegments
        For Each MySeg As MySegment In List
            Result.Add(CType(MySeg.Clone, MySegment))
        Next
        ' ArrayList.Clone is shallow, so SLimitrof entries are shared with the original. Zones is
        ' not copied, and the clone keeps the default one-slot array.
        Result.SLimitrof = CType(SLimitrof.Clone, ArrayList)
        Return Result
    End Function

End Class


''' <summary>
''' Segment from point X to point Y, carrying the ID of the zone it came from.
''' </summary>
Public Class MySegment
    Implements ICloneable

    Public X As MyTriPoint
    Public Y As MyTriPoint

    Public ID As String
    Public IsLimitrof As Boolean = False
    Sub New()
    End Sub


    ''' <summary>
    ''' Créer un segment à partir de deux points et un ID
    ''' </summary>
    ''' <param name="ID">L'iID du segment</param>
    ''' <param name="X">Le point 1</param>
    ''' <param name="Y">Le point 2</param>
    Public Sub New(ByVal ID As String, ByVal X As MyTriPoint, ByVal Y As MyTriPoint)
        Me.ID = ID
        ' Stores the given point objects, not copies.
        Me.X = X
        Me.Y = Y
    End Sub


    ''' <summary>
    ''' Créer un segment à partir de deux points
    ''' </summary>
    ''' <param name="X">Point 1</param>
    ''' <param name="Y">Point 2</param>
    Public Sub New(ByVal X As MyTriPoint, ByVal Y As MyTriPoint)
        Me.X = X
        Me.Y = Y
    End Sub


    ''' <summary>
    ''' Direction-insensitive equality at 9 decimals on X and Y. Z is ignored.
    ''' </summary>
    Public Function Egale(ByVal Seg As MySegment) As Boolean
        If X.EqualsRound(Seg.X, 9) And Y.EqualsRound(Seg.Y, 9) Then
            Return True
        ElseIf X.EqualsRound(Seg.Y, 9) And Y.EqualsRound(Seg.X, 9) Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Names which end of this segment (1) touches which end of the other (2). Aucune means there
    ''' is no single shared end.
    ''' </summary>
    Public Enum TypeDeConnexion
        X1X2
        X1Y2
        Y1X2
        Y1Y2
        Aucune
    End Enum

    ''' <summary>
    ''' Est ce que l'instance est connexes au Segments paramètres ?
    ''' </summary>
    ''' <param name="Seg">MySegment à tester</param>
    ''' <returns>Le type de connexe ou None</returns>
    Public Function Connexe(ByVal Seg As MySegment) As TypeDeConnexion
        ' A shared end counts only when the other ends differ, so equal or reversed-equal segments
        ' give Aucune. The checks run in this order and the first match wins.
        If X.EqualsRound(Seg.X, 9) And Not Y.EqualsRound(Seg.Y, 9) Then
            Return TypeDeConnexion.X1X2
        ElseIf X.EqualsRound(Seg.Y, 9) And Not Y.EqualsRound(Seg.X, 9) Then
            Return TypeDeConnexion.X1Y2
        ElseIf Not X.EqualsRound(Seg.X, 9) And Y.EqualsRound(Seg.Y, 9) Then
            Return TypeDeConnexion.Y1Y2
        ElseIf Not X.EqualsRound(Seg.Y, 9) And Y.EqualsRound(Seg.X, 9) Then
            Return TypeDeConnexion.Y1X2
        End If
        Return TypeDeConnexion.Aucune
    End Function


    ''' <summary>
    ''' Retourne un segment dont les points ont été interverti
    ''' </summary>
    ''' <returns>MySegment</returns>
    Public Function CloneReversePoints() As MySegment
        ' Points are copied, so changing the result leaves this segment unchanged.
        Dim Result As New MySegment
        Result.X = CType(Y.Clone, MyTriPoint)
        Result.Y = CType(X.Clone, MyTriPoint)
        Result.ID = ID
        Result.IsLimitrof = IsLimitrof
        Return Result
    End Function


    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Result As New MySegment

        Result.X = CType(X.Clone, MyTriPoint)
        Result.Y = CType(Y.Clone, MyTriPoint)
        Result.ID = ID
        Result.IsLimitrof = IsLimitrof

        Return Result
    End Function

End Class
End Namespace
