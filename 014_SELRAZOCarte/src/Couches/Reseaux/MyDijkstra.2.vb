' Computes shortest routes over a set of line networks with Dijkstra's method. The constructor
' turns the networks of a MyReseaux into a graph of MyArete edges held in MyAretes and MySommet
' vertices held in MySommets, in one of three ways: one edge per pair of consecutive vertices, one
' edge per network between its named end nodes, or one edge per network between its first and last
' points. A SetCheminDijkstra overload resets the vertices, sets each edge's cost through
' SetValeurs, links the edge set to the vertex set and grows paths outward from the origin,
' returning the distance and path as text. After a run with a destination, SommetMinimum holds
' that destination, and GetReseauxCheminMinimum turns its path back into copies of the matching
' networks.
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections

Namespace Couches.Reseaux
    ''' <summary>
    ''' The graph is built once in the constructor and then reused: each SetCheminDijkstra call
    ''' resets the vertex state and recomputes the edge costs, so one instance can serve several
    ''' searches.
    ''' </summary>
    Public Class MyDijkstra
        'Objets principaux
        Public mAretes As MyAretes
        ''' <summary>
        ''' Vertices are keyed by node name or by point text. AffecteVisiteDijkstra updates the same
        ''' MySommet objects that GetSommetsVoisins returns from this set.
        ''' </summary>
        Public mSommets As MySommets
        ''' <summary>
        ''' Set by the SetCheminDijkstra overloads that take a destination and read by
        ''' GetReseauxCheminMinimum, which must therefore run after one of them.
        ''' </summary>
        Public SommetMinimum As MySommet 'Cible
        ''' <summary>
        ''' Only the destination overloads set this, to True, and only when the destination got a
        ''' path; nothing in this class sets it back to False.
        ''' </summary>
        Public FlagOK As Boolean = False

        'Parametres
        Public oRs As MyReseaux
        ''' <summary>
        ''' Selects the all-points graph. It is also passed to SetValeur, so edge costs come from
        ''' the coordinates instead of from the network table.
        ''' </summary>
        Public IsAllPoints As Boolean = False
        ''' <summary>
        ''' When True, costs are travel times from GetTempsParcours instead of raw edge values; only
        ''' the all-points constructor branch sets it.
        ''' </summary>
        Public IsVitesse As Boolean = False
        ''' <summary>
        ''' Every constructor branch sets this to True once the point data is opened and the
        ''' collections exist.
        ''' </summary>
        Public IsInit As Boolean = False
        ''' <summary>
        ''' The branch is chosen once: the all-points mode first, else named nodes when both node
        ''' column indexes are set, else the first and last points of each network. Each branch
        ''' reads only the first point array of a network and opens a network whose points are not
        ''' loaded yet. A vertex already known is never replaced; its new position goes to
        ''' CompareCoordonnees, so conflicting positions for one key can later be reported by
        ''' GetDoublons.
        ''' </summary>
        Public Sub New(ByVal Rs As MyReseaux, ByVal IsAllPoints As Boolean)
            Me.IsAllPoints = IsAllPoints
            oRs = Rs
            Dim myRs As MyReseau
            If Me.IsAllPoints Then
                IsVitesse = True
                oRs.OpenPTS()
                IsInit = True
                Dim mPts As MyTriPointArray
                mAretes = New MyAretes
                mSommets = New MySommets
                For Each myRs In Rs
                    If myRs.mPts.Count = 0 Then myRs.OpenPTS()
                    mPts = myRs.mPts.Item(0).mOp
                    If Not mPts Is Nothing Then
                        ' The loop stops at Count - 2 so that each point pairs with the next one:
                        ' three points P0, P1, P2 give the edges P0/P1 and P1/P2, and fewer than
                        ' two points give no edge.
                        For i As Integer = 0 To CType(mPts, ArrayList).Count - 2
                            Dim Pa As MyTriPoint = mPts.Item(i)
                            Dim Pb As MyTriPoint = mPts.Item(i + 1)
                            ' The coordinate overload compares both orientations with EqualsRound
                            ' at 9. A segment already met in either direction, even in another
                            ' network, is therefore not added again.
                            If Not mAretes.SommetExiste(Pa, Pb) Then
                                Dim mA As New MyArete(Pa.ToString & "/" & Pb.ToString, Pa, Pb)
                                mAretes.Add(Pa.ToString & "/" & Pb.ToString, mA)
                            End If
                            ' Each end of the segment becomes a vertex keyed by its point text;
                            ' when that vertex is seen again, the point only feeds
                            ' CompareCoordonnees.
                            If Not mSommets.SommetExiste(Pa) Then
                                Dim mS As New MySommet(Pa.ToString, Pa)
                                mSommets.Add(Pa.ToString, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(Pa.ToString)
                                mS.CompareCoordonnees(Pa)
                            End If
                            If Not mSommets.SommetExiste(Pb.ToString) Then
                                Dim mS As New MySommet(Pb.ToString, Pb)
                                mSommets.Add(Pb.ToString, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(Pb.ToString)
                                mS.CompareCoordonnees(Pb)
                            End If
                        Next
                    End If
                Next
            Else
                ' Named nodes are used only when both node column indexes are zero or more.
                If Rs.mNoeudOriIndex > -1 And Rs.mNoeudDestIndex > -1 Then
                    oRs.OpenPTS()
                    IsInit = True
                    mAretes = New MyAretes
                    mSommets = New MySommets
                    For Each myRs In Rs
                        If myRs.mPts.Count = 0 Then myRs.OpenPTS()
                        Dim mPts As MyTriPointArray = myRs.mPts.Item(0).mOp
                        ' Networks without a point array or with fewer than two points are
                        ' skipped, so they add neither an edge nor a vertex.
                        If Not mPts Is Nothing AndAlso CType(mPts, ArrayList).Count > 1 Then
                            ' Edge identity is the unordered pair of node names. A second network
                            ' joining the same two nodes in either order is ignored, and the first
                            ' network keeps the ID that SetValeur later uses to read its length or
                            ' table value.
                            If Not mAretes.SommetExiste(myRs.mNoeudOri, myRs.mNoeudDest) Then
                                Dim mA As New MyArete(myRs.ID, myRs.mNoeudOri, myRs.mNoeudDest, mPts.Item(0), mPts.Item(CType(mPts, ArrayList).Count - 1))
                                mAretes.Add(myRs.ID, mA)
                            End If
                            If Not mSommets.SommetExiste(myRs.mNoeudOri) Then
                                ' The origin node takes its position from the network's first
                                ' point, and the destination node takes its position from the last
                                ' point.
                                Dim mS As New MySommet(myRs.mNoeudOri, mPts.Item(0))
                                mSommets.Add(myRs.mNoeudOri, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(myRs.mNoeudOri)
                                mS.CompareCoordonnees(mPts.Item(0))
                            End If
                            If Not mSommets.SommetExiste(myRs.mNoeudDest) Then
                                Dim mS As New MySommet(myRs.mNoeudDest, mPts.Item(CType(mPts, ArrayList).Count - 1))
                                mSommets.Add(myRs.mNoeudDest, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(myRs.mNoeudDest)
                                mS.CompareCoordonnees(mPts.Item(CType(mPts, ArrayList).Count - 1))
                            End If
                        End If
                    Next
                Else
                    oRs.OpenPTS()
                    IsInit = True
                    mAretes = New MyAretes
                    mSommets = New MySommets
                    ' Without node columns, each network is one edge between its first and last
                    ' points, and the vertex keys are the text of those two points.
                    For Each myRs In Rs
                        If myRs.mPts.Count = 0 Then myRs.OpenPTS()
                        Dim mPts As MyTriPointArray = myRs.mPts.Item(0).mOp
                        If Not mPts Is Nothing AndAlso CType(mPts, ArrayList).Count > 1 Then
                            ' Duplicate edges are detected by coordinates with EqualsRound at 9,
                            ' in either direction, while the edge itself is keyed by network ID.
                            If Not mAretes.SommetExiste(mPts.Item(0), mPts.Item(CType(mPts, ArrayList).Count - 1)) Then
                                Dim mA As New MyArete(myRs.ID, mPts.Item(0), mPts.Item(CType(mPts, ArrayList).Count - 1))
                                mAretes.Add(myRs.ID, mA)
                            End If
                            If Not mSommets.SommetExiste(mPts.Item(0)) Then
                                Dim mS As New MySommet(mPts.Item(0).ToString, mPts.Item(0))
                                mSommets.Add(mPts.Item(0).ToString, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(mPts.Item(0).ToString)
                                mS.CompareCoordonnees(mPts.Item(0))
                            End If
                            If Not mSommets.SommetExiste(mPts.Item(CType(mPts, ArrayList).Count - 1).ToString) Then
                                Dim mS As New MySommet(mPts.Item(CType(mPts, ArrayList).Count - 1).ToString, mPts.Item(CType(mPts, ArrayList).Count - 1))
                                mSommets.Add(mPts.Item(CType(mPts, ArrayList).Count - 1).ToString, mS)
                            Else
                                Dim mS As MySommet = mSommets.Item(mPts.Item(CType(mPts, ArrayList).Count - 1).ToString)
                                mS.CompareCoordonnees(mPts.Item(CType(mPts, ArrayList).Count - 1))
                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Turns the last path found back into networks. Each consecutive pair of keys in
        ''' SommetMinimum.Chemin is matched against the networks in the same way the constructor
        ''' built the graph, and a Clone of the first matching network is added. The result is
        ''' attached to the same map through SetParentCarte. A pair with no match adds nothing, and
        ''' a path of zero or one key gives an empty collection.
        ''' </summary>
        Public Function GetReseauxCheminMinimum() As MyReseaux
            Dim myRs As New MyReseaux
            myRs.SetParentCarte(Me.oRs.oC)
            oRs.OpenPTS()
            If IsAllPoints Then
                ' Path keys are vertex positions: each consecutive pair is looked up among the
                ' consecutive vertices of each segment, and a segment is added once.
                Dim Ajoutes As New ArrayList
                For i As Integer = 1 To SommetMinimum.Chemin.Count - 1
                    Dim Ori As String = CType(SommetMinimum.Chemin.Item(i - 1), String)
                    Dim Dest As String = CType(SommetMinimum.Chemin.Item(i), String)
                    For j As Integer = 0 To oRs.Count - 1
                        Dim myR As MyReseau = oRs.Item(j)
                        If myR.mPts.Count = 0 Then myR.OpenPTS()
                        If SegmentContient(myR, Ori, Dest) Then
                            ' A long network spans many consecutive path pairs, so Ajoutes
                            ' remembers its ID and the network is cloned only once.
                            If Not Ajoutes.Contains(myR.ID) Then
                                Ajoutes.Add(myR.ID)
                                myRs.Add(myR.Clone)
                            End If
                            ' Only the first network that contains the pair is used, even when
                            ' several networks share that segment.
                            Exit For
                        End If
                    Next
                Next
            ElseIf oRs.mNoeudOriIndex > -1 And oRs.mNoeudDestIndex > -1 Then
                Dim Ori As String
                Dim Dest As String
                'Récupère le chemin minimum
                For i As Integer = 1 To SommetMinimum.Chemin.Count - 1
                    Ori = CType(SommetMinimum.Chemin.Item(i - 1), String)
                    Dest = CType(SommetMinimum.Chemin.Item(i), String)
                    For j As Integer = 0 To oRs.Count - 1
                        Dim myR As MyReseau = oRs.Item(j)
                        ' Every network examined is opened here. Networks that do not match are
                        ' closed again, while matched ones stay open.
                        myR.OpenPTS()
                        'Si c'est le cas, récupère le réseau 
                        If myR.mNoeudOri = Ori And myR.mNoeudDest = Dest Then
                            myRs.Add(myR.Clone)
                            Exit For
                        ElseIf myR.mNoeudDest = Ori And myR.mNoeudOri = Dest Then
                            myRs.Add(myR.Clone)
                            Exit For
                        Else
                            myR.ClosePTS()
                        End If
                    Next
                Next
            Else
                Dim Ori As String
                Dim Dest As String
                'Récupère le chemin minimum
                For i As Integer = 1 To SommetMinimum.Chemin.Count - 1
                    Ori = CType(SommetMinimum.Chemin.Item(i - 1), String)
                    Dest = CType(SommetMinimum.Chemin.Item(i), String)
                    For j As Integer = 0 To oRs.Count - 1
                        Dim myR As MyReseau = oRs.Item(j)
                        If myR.mPts.Count = 0 Then myR.OpenPTS()
                        ' In endpoint mode, the network's drawing path supplies its first and last
                        ' points, and their text is compared to the pair in either order.
                        Dim myPath As System.Drawing.Drawing2D.GraphicsPath = myR.GetPath
                        'Si c'est le cas, récupère le réseau 
                        If myPath.PathPoints(0).ToString = Ori And myPath.PathPoints(myPath.PathPoints.Length - 1).ToString = Dest Then
                            myRs.Add(myR.Clone)
                            Exit For
                        ElseIf myPath.PathPoints(0).ToString = Dest And myPath.PathPoints(myPath.PathPoints.Length - 1).ToString = Ori Then
                            myRs.Add(myR.Clone)
                            Exit For
                        Else
                            myR.ClosePTS()
                        End If
                    Next
                Next
            End If
            ' Closes the points of the source collection once all pairs are matched.
            oRs.ClosePTS()
            Return myRs
        End Function
        ''' <summary>
        ''' Returns True when the two keys are adjacent vertices of the network's first point array,
        ''' in either order: for points A, B, C the pair C, B matches but the pair A, C does not. A
        ''' network with no point array never matches.
        ''' </summary>
        Private Function SegmentContient(ByVal myR As MyReseau, ByVal Ori As String, ByVal Dest As String) As Boolean
            Dim mPts As MyTriPointArray = myR.mPts.Item(0).mOp
            If mPts Is Nothing Then Return False
            For k As Integer = 1 To CType(mPts, ArrayList).Count - 1
                Dim Pa As String = mPts.Item(k - 1).ToString
                Dim Pb As String = mPts.Item(k).ToString
                If (Pa = Ori And Pb = Dest) Or (Pa = Dest And Pb = Ori) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Point-to-point search over named nodes. NoeudOri and NoeudDest must both be keys of
        ''' mSommets, because Item returns Nothing for an unknown key and the Visited reads would
        ''' then fail. IndexDistance selects the edge cost as MyArete.SetValeur reads it, with -1
        ''' meaning the network length. The result is the destination's distance, a carriage return
        ''' and the path keys joined by "-&gt;", or an empty string when the destination is not
        ''' reached.
        ''' </summary>
        Public Function SetCheminDijkstra(ByVal NoeudOri As String, ByVal NoeudDest As String, ByVal IndexDistance As Integer) As String
            mSommets.Initialise()
            SetValeurs(oRs, IndexDistance)
            'Initialiser la valeur 
            mSommets.Aretes = mAretes
            Dim Chemin As New ArrayList
            ' The path used to reach the origin's neighbours starts with the origin itself; each
            ' neighbour stores its own copy with its key appended.
            Chemin.Add(NoeudOri)
            'Définir le voisinage
            Dim Voisins As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
            'Prendre les valeurs des aretes
            Dim iDijkstra As Integer
            ' The origin's neighbours get distance 0 plus their edge cost. For example, edges A-B
            ' of 4 and A-C of 1 give B = 4 by [A, B] and C = 1 by [A, C].
            AffecteVisiteDijkstra(Voisins, Chemin, 0)
            'Traiter le sommet
            mSommets.Item(NoeudOri).Visited = True
            iDijkstra = mAretes.CountVisited(True)
            'Boucler tant qu'on a pas tout visité 
            While mSommets.CountVisited(False) > 0
                If mSommets.Item(NoeudDest).Visited Then Exit While
                ' Continuing the example, C (distance 1) is settled before B (distance 4). Its
                ' unvisited neighbour B, through an edge C-B of 2, drops to 1 + 2 = 3 with path
                ' [A, C, B].
                Dim strNoeud As String = GetMinimumNoeudNotVisitedDijkstra()
                If strNoeud = "" Then Exit While
                Dim Distance As Double
                Dim mS As MySommet = mSommets.Item(strNoeud)
                ' The base distance is recomputed by summing the edge costs along mS.Chemin with
                ' GetValeurChemin, rather than taken from mS.Distance.
                Distance = GetValeurChemin(mS.Chemin)
                ' Only unvisited neighbours are updated, so settled vertices keep their distance
                ' and path.
                Voisins = mSommets.GetSommetsVoisins(strNoeud, False)
                AffecteVisiteDijkstra(Voisins, mS.Chemin, Distance)
                mSommets.Item(strNoeud).Visited = True
            End While

            'afficher results 
            SommetMinimum = mSommets.Item(NoeudDest)
            If SommetMinimum.Chemin.Count > 0 Then
                ' For distance 3 and path [A, C, B], the text is "3", a carriage return, then
                ' "A->C->B"; the Remove call drops the trailing "->".
                Dim Chem As String = SommetMinimum.Distance.ToString & vbCr
                For i As Integer = 0 To SommetMinimum.Chemin.Count - 1
                    Chem += SommetMinimum.Chemin.Item(i) + "->"
                Next
                Chem = Chem.Remove(Chem.Length - 2, 2)
                FlagOK = True
                Return Chem
            End If
            ' An empty path means the destination was never reached, so FlagOK keeps whatever
            ' value it had before.
            Return ""
            'A la fin on vérifient si on a bien notre sommet d'arrivée
        End Function
        ''' <summary>
        ''' Single-source search over named nodes. It runs the same loop without a destination stop,
        ''' so it continues until no reached vertex is left unvisited. The result joins, for each
        ''' vertex that has a path, its distance, a carriage return, the path joined by "-&gt;" and
        ''' a line feed, in the dictionary's enumeration order. SommetMinimum and FlagOK are not
        ''' changed.
        ''' </summary>
        Public Function SetCheminDijkstra(ByVal NoeudOri As String, ByVal IndexDistance As Integer) As String
            mSommets.Initialise()
            SetValeurs(oRs, IndexDistance)
            'Initialiser la valeur 
            mSommets.Aretes = mAretes
            Dim Chemin As New ArrayList
            Chemin.Add(NoeudOri)
            'Définir le voisinage
            Dim Voisins As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
            'Prendre les valeurs des aretes
            Dim iDijkstra As Integer
            AffecteVisiteDijkstra(Voisins, Chemin, 0)
            'Traiter le sommet
            mSommets.Item(NoeudOri).Visited = True
            iDijkstra = mAretes.CountVisited(True)
            'Boucler tant qu'on a pas tout visité 
            While mSommets.CountVisited(False) > 0
                Dim strNoeud As String = GetMinimumNoeudNotVisitedDijkstra()
                If strNoeud = "" Then Exit While
                Dim Distance As Double
                Dim mS As MySommet = mSommets.Item(strNoeud)
                Distance = GetValeurChemin(mS.Chemin)
                Voisins = mSommets.GetSommetsVoisins(strNoeud, False)
                AffecteVisiteDijkstra(Voisins, mS.Chemin, Distance)
                mSommets.Item(strNoeud).Visited = True
            End While

            'afficher results 
            Dim strChemin As String = ""
            ' Vertices that were never reached keep the empty path set by Initialise and are left
            ' out of the text.
            For Each de As DictionaryEntry In mSommets
                Dim mS As MySommet = de.Value
                If mS.Chemin.Count > 0 Then
                    strChemin += mS.Distance.ToString & vbCr
                    For i As Integer = 0 To mS.Chemin.Count - 1
                        strChemin += mS.Chemin.Item(i) + "->"
                    Next
                    strChemin = strChemin.Remove(strChemin.Length - 2, 2)
                    strChemin += vbLf
                End If
            Next
            Return strChemin
            'A la fin on vérifient si on a bien notre sommet d'arrivée
        End Function
        ''' <summary>
        ''' Same search as the named-node destination overload, but the origin and destination are
        ''' points. The origin's neighbours are found by coordinates with EqualsRound at 9, while
        ''' every later step and lookup uses the points' text as keys, which fits the graphs built
        ''' from point positions.
        ''' </summary>
        Public Function SetCheminDijkstra(ByVal NoeudOri As MyTriPoint, ByVal NoeudDest As MyTriPoint, ByVal IndexDistance As Integer) As String
            mSommets.Initialise()
            SetValeurs(oRs, IndexDistance)
            'Initialiser la valeur 
            mSommets.Aretes = mAretes
            Dim Chemin As New ArrayList
            Chemin.Add(NoeudOri.ToString)
            'Définir le voisinage
            Dim Voisins As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
            'Prendre les valeurs des aretes
            Dim iDijkstra As Integer
            AffecteVisiteDijkstra(Voisins, Chemin, 0)
            'Traiter le sommet
            mSommets.Item(NoeudOri.ToString).Visited = True
            iDijkstra = mAretes.CountVisited(True)
            'Boucler tant qu'on a pas tout visité 
            While mSommets.CountVisited(False) > 0
                If mSommets.Item(NoeudDest.ToString).Visited Then Exit While
                Dim strNoeud As String = GetMinimumNoeudNotVisitedDijkstra()
                If strNoeud = "" Then Exit While
                Dim Distance As Double
                Dim mS As MySommet = mSommets.Item(strNoeud)
                Distance = GetValeurChemin(mS.Chemin)
                Voisins = mSommets.GetSommetsVoisins(strNoeud, False)
                AffecteVisiteDijkstra(Voisins, mS.Chemin, Distance)
                mSommets.Item(strNoeud).Visited = True
            End While

            'afficher results 
            SommetMinimum = mSommets.Item(NoeudDest.ToString)
            If SommetMinimum.Chemin.Count > 0 Then
                Dim Chem As String = SommetMinimum.Distance.ToString & vbCr
                For i As Integer = 0 To SommetMinimum.Chemin.Count - 1
                    Chem += SommetMinimum.Chemin.Item(i) + "->"
                Next
                Chem = Chem.Remove(Chem.Length - 2, 2)
                FlagOK = True
                Return Chem
            End If
            Return ""
            'A la fin on vérifient si on a bien notre sommet d'arrivée
        End Function
        ''' <summary>
        ''' Single-source variant with a point as origin; its output has the same layout as the
        ''' named single-source overload.
        ''' </summary>
        Public Function SetCheminDijkstra(ByVal NoeudOri As MyTriPoint, ByVal IndexDistance As Integer) As String
            mSommets.Initialise()
            SetValeurs(oRs, IndexDistance)
            'Initialiser la valeur 
            mSommets.Aretes = mAretes
            Dim Chemin As New ArrayList
            Chemin.Add(NoeudOri.ToString)
            'Définir le voisinage
            Dim Voisins As MySommets = mSommets.GetSommetsVoisins(NoeudOri)
            'Prendre les valeurs des aretes
            Dim iDijkstra As Integer
            AffecteVisiteDijkstra(Voisins, Chemin, 0)
            'Traiter le sommet
            mSommets.Item(NoeudOri.ToString).Visited = True
            iDijkstra = mAretes.CountVisited(True)
            'Boucler tant qu'on a pas tout visité 
            While mSommets.CountVisited(False) > 0
                Dim strNoeud As String = GetMinimumNoeudNotVisitedDijkstra()
                If strNoeud = "" Then Exit While
                Dim Distance As Double
                Dim mS As MySommet = mSommets.Item(strNoeud)
                Distance = GetValeurChemin(mS.Chemin)
                Voisins = mSommets.GetSommetsVoisins(strNoeud, False)
                AffecteVisiteDijkstra(Voisins, mS.Chemin, Distance)
                mSommets.Item(strNoeud).Visited = True
            End While

            'afficher results 
            Dim strChemin As String = ""
            For Each de As DictionaryEntry In mSommets
                Dim mS As MySommet = de.Value
                If mS.Chemin.Count > 0 Then
                    strChemin += mS.Distance.ToString & vbCr
                    For i As Integer = 0 To mS.Chemin.Count - 1
                        strChemin += mS.Chemin.Item(i) + "->"
                    Next
                    strChemin = strChemin.Remove(strChemin.Length - 2, 2)
                    strChemin += vbLf
                End If
            Next
            Return strChemin
            'A la fin on vérifient si on a bien notre sommet d'arrivée
        End Function
        ''' <summary>
        ''' Relaxes each vertex of mS from the last key of Chemin. The edge cost is written into the
        ''' neighbour's Valeur before SetVisite reads it. When no edge joins the two vertices,
        ''' Valeur keeps its previous value.
        ''' </summary>
        Private Sub AffecteVisiteDijkstra(ByVal mS As MySommets, ByVal Chemin As ArrayList, ByVal distance As Double)
            Dim mA As MyArete
            'Parcourt des sommets 
            For Each de As DictionaryEntry In mS
                Dim mSm As MySommet = de.Value
                ' GetArete matches either orientation, so an undirected edge works from both of
                ' its ends.
                mA = mAretes.GetArete(Chemin.Item(Chemin.Count - 1), mSm.Noeud)
                If Not mA Is Nothing Then
                    ' In speed mode, an edge worth 45 costs 45 / 90 * 60 = 30 with the default
                    ' Vitesse.
                    If IsVitesse Then
                        mSm.Valeur = mA.GetTempsParcours
                    Else
                        mSm.Valeur = mA.Valeur
                    End If
                End If
                ' Looking the vertex up again by Noeud reaches the same object that
                ' GetSommetsVoisins put in mS, because those lists hold the objects taken from
                ' mSommets.
                mSommets.Item(mSm.Noeud).SetVisite(Chemin, distance)
            Next
        End Sub
        ''' <summary>
        ''' Linear scan over all vertices for the next one to settle, so each search step costs one
        ''' full pass over mSommets. On a tie, the vertex met first is kept, because only a strictly
        ''' smaller distance replaces the current choice.
        ''' </summary>
        Private Function GetMinimumNoeudNotVisitedDijkstra() As String
            Dim Noeud As String = ""
            Dim mDistance As Double = 0
            For Each de As DictionaryEntry In mSommets
                Dim mS As MySommet = de.Value
                ' IsInfini True means "not reached yet", because Initialise resets every node.
                ' Only unvisited reached nodes are candidates, whatever their total. When no node
                ' qualifies, the empty string is returned and the search loop stops.
                If Not mS.Visited And Not mS.IsInfini Then
                    If Noeud = "" Then
                        Noeud = mS.Noeud
                        mDistance = mS.Distance
                    Else
                        If mS.Distance < mDistance Then
                            Noeud = mS.Noeud
                            mDistance = mS.Distance
                        End If
                    End If
                End If
            Next
            Return Noeud
        End Function
        ''' <summary>
        ''' Among the edges touching NoeudDest whose both ends are marked, returns the one whose own
        ''' Chemin has the lowest cost by GetValeurChemin. On a tie the first edge met is kept, and
        ''' when no edge qualifies the result is Nothing. The list read here is the edge's Chemin,
        ''' filled by MyArete.SetVisite, not a vertex path.
        ''' </summary>
        Public Function GetMinimumChemin(ByVal NoeudDest As String) As MyArete
            Dim myV As MyAretes
            myV = mAretes.GetVoisins(NoeudDest, True)
            Dim Noeud As MyArete
            Dim mDistance As Double = 0
            For Each de As DictionaryEntry In myV
                Dim mV As MyArete = de.Value
                Dim mDist As Double = GetValeurChemin(mV.Chemin)
                If Noeud Is Nothing Then
                    Noeud = mV
                    mDistance = mDist
                Else
                    If mDist < mDistance Then
                        Noeud = mV
                        mDistance = mDist
                    End If
                End If
            Next
            Return Noeud
        End Function
        ''' <summary>
        ''' Same choice, with the destination matched against edge ends by coordinates with
        ''' EqualsRound at 9.
        ''' </summary>
        Public Function GetMinimumChemin(ByVal NoeudDest As MyTriPoint) As MyArete
            Dim myV As MyAretes
            myV = mAretes.GetVoisins(NoeudDest, True)
            Dim Noeud As MyArete
            Dim mDistance As Double = 0
            For Each de As DictionaryEntry In myV
                Dim mV As MyArete = de.Value
                Dim mDist As Double = GetValeurChemin(mV.Chemin)
                If Noeud Is Nothing Then
                    Noeud = mV
                    mDistance = mDist
                Else
                    If mDist < mDistance Then
                        Noeud = mV
                        mDistance = mDist
                    End If
                End If
            Next
            Return Noeud

        End Function
        ''' <summary>
        ''' Sums the costs of the edges between consecutive keys: [A, C, B] with A-C = 1 and C-B = 2
        ''' gives 3. A pair with no edge adds nothing, and a path of zero or one key gives 0. In
        ''' speed mode each edge adds its travel time instead.
        ''' </summary>
        Public Function GetValeurChemin(ByVal Chemin As ArrayList) As Double
            Dim distance As Double = 0
            Dim mA As MyArete

            For i As Integer = 1 To Chemin.Count - 1
                If mAretes.SommetExiste(Chemin(i), Chemin(i - 1)) Then
                    mA = mAretes.GetArete(Chemin(i), Chemin(i - 1))
                    If IsVitesse Then
                        distance += mA.GetTempsParcours
                    Else
                        distance += mA.Valeur
                    End If
                End If
            Next
            Return distance
        End Function
        ''' <summary>
        ''' Works like GetMinimumChemin but ranks the marked edges at NoeudDest by the number of
        ''' entries in their Chemin, so the fewest steps wins whatever the cost.
        ''' </summary>
        Public Function GetMinimumEtapes(ByVal NoeudDest As String) As MyArete
            Dim myV As MyAretes
            myV = mAretes.GetVoisins(NoeudDest, True)
            Dim Noeud As MyArete
            Dim mDistance As Double = 0
            For Each de As DictionaryEntry In myV
                Dim mV As MyArete = de.Value
                Dim mDist As Double = mV.Chemin.Count
                If Noeud Is Nothing Then
                    Noeud = mV
                    mDistance = mDist
                Else
                    If mDist < mDistance Then
                        Noeud = mV
                        mDistance = mDist
                    End If
                End If
            Next
            Return Noeud
        End Function
        ''' <summary>
        ''' Point form of GetMinimumEtapes, matching edge ends by coordinates with EqualsRound at 9.
        ''' </summary>
        Public Function GetMinimumEtapes(ByVal NoeudDest As MyTriPoint) As MyArete
            Dim myV As MyAretes
            myV = mAretes.GetVoisins(NoeudDest, True)
            Dim Noeud As MyArete
            Dim mDistance As Double = 0
            For Each de As DictionaryEntry In myV
                Dim mV As MyArete = de.Value
                Dim mDist As Double = mV.Chemin.Count
                If Noeud Is Nothing Then
                    Noeud = mV
                    mDistance = mDist
                Else
                    If mDist < mDistance Then
                        Noeud = mV
                        mDistance = mDist
                    End If
                End If
            Next
            Return Noeud
        End Function
        ''' <summary>
        ''' Recomputes every edge's Valeur from Rs before a search. SetCheminDijkstra passes its own
        ''' oRs, so the costs follow the current table or geometry.
        ''' </summary>
        Public Sub SetValeurs(ByVal Rs As MyReseaux, ByVal IndexDistance As Integer)
            'Initialiser les valeurs des aretes
            For Each de As DictionaryEntry In mAretes
                Dim mA As MyArete = de.Value
                mA.SetValeur(Rs, IndexDistance, Me.IsAllPoints)
            Next
        End Sub
#Region "IS2D Classe "
        ''' <summary>
        ''' Dictionary of edges with lookups by end name or by end point. Every lookup is a linear
        ''' scan over all edges and treats edges as undirected, matching either orientation.
        ''' </summary>
        Public Class MyAretes
            Inherits DictionaryBase
            ''' <summary>
            ''' Total written by CalculDistance.
            ''' </summary>
            Public Distance As Double = 0
            Public Sub New()
            End Sub
            ''' <summary>
            ''' Resets the run state of every edge. SetCheminDijkstra resets the vertices, not the
            ''' edges.
            ''' </summary>
            Public Sub Initialise()
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mA As MyArete = de.Value
                    mA.Initialise()
                Next
            End Sub
            ''' <summary>
            ''' A missing key reads as Nothing instead of throwing an error, and the setter adds a
            ''' new entry or replaces an existing one.
            ''' </summary>
            Default Public Property Item(ByVal Cle As String) As MyArete
                Get
                    If MyBase.Dictionary.Contains(Cle) Then
                        Return MyBase.Dictionary.Item(Cle)
                    End If
                    Return Nothing
                End Get
                Set(ByVal value As MyArete)
                    MyBase.Dictionary.Item(Cle) = value
                End Set
            End Property
            ''' <summary>
            ''' A duplicate key is ignored, so the first edge added under that key is kept.
            ''' </summary>
            Public Shadows Function Add(ByVal Cle As String, ByVal V As MyArete)
                If Not MyBase.Dictionary.Contains(Cle) Then MyBase.Dictionary.Add(Cle, V)
            End Function
            ''' <summary>
            ''' Removing a key that is not present does nothing.
            ''' </summary>
            Public Shadows Function Remove(ByVal Cle As String)
                If MyBase.Dictionary.Contains(Cle) Then MyBase.Dictionary.Remove(Cle)
            End Function
            Public Function CleExiste(ByVal Cle As String) As Boolean
                Return MyBase.Dictionary.Contains(Cle)
            End Function
            ''' <summary>
            ''' An edge counts as visited only when both of its ends are marked; pass False to count
            ''' all the other edges.
            ''' </summary>
            Public Function CountVisited(ByVal Visited As Boolean) As Integer
                Dim nc As Integer
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim s As MyArete = de.Value
                    If s.IsMarque = Visited Then
                        nc += 1
                    End If
                Next
                Return nc
            End Function
            ''' <summary>
            ''' Tests whether any edge joins the two names, in either order.
            ''' </summary>
            Public Function SommetExiste(ByVal NoeudA As String, ByVal NoeudB As String) As Boolean
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mA As MyArete = de.Value
                    If mA.mNoeudA = NoeudA And mA.mNoeudB = NoeudB Then
                        Return True
                    ElseIf mA.mNoeudB = NoeudA And mA.mNoeudA = NoeudB Then
                        Return True
                    End If
                Next
                Return False
            End Function
            Public Function GetArete(ByVal NoeudA As String, ByVal NoeudB As String) As MyArete
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mA As MyArete = de.Value
                    If mA.mNoeudA = NoeudA And mA.mNoeudB = NoeudB Then
                        Return mA
                    ElseIf mA.mNoeudB = NoeudA And mA.mNoeudA = NoeudB Then
                        Return mA
                    End If
                Next
                Return Nothing
            End Function
            ''' <summary>
            ''' Searches by the edge's ID field rather than by the dictionary key, and returns the
            ''' first match or Nothing.
            ''' </summary>
            Public Function GetSommet(ByVal Id As String) As MyArete
                Dim mA As New MyAretes
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.ID = Id Then
                        Return myV
                    End If
                Next
                Return Nothing
            End Function
            ''' <summary>
            ''' Collects every edge that has NoeudA at either end, keyed by ID so that each edge
            ''' appears once.
            ''' </summary>
            Public Function GetVoisins(ByVal NoeudA As String) As MyAretes
                Dim mA As New MyAretes
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.mNoeudA = NoeudA Then
                        mA.Add(myV.ID, myV)
                    ElseIf myV.mNoeudB = NoeudA Then
                        mA.Add(myV.ID, myV)
                    End If
                Next
                Return mA
            End Function
            ''' <summary>
            ''' Same as above, restricted to edges whose marked state, meaning both ends visited,
            ''' equals Visited.
            ''' </summary>
            Public Function GetVoisins(ByVal NoeudA As String, ByVal Visited As Boolean) As MyAretes
                Dim mA As New MyAretes
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.IsMarque = Visited Then
                        If myV.mNoeudA = NoeudA Then
                            mA.Add(myV.ID, myV)
                        ElseIf myV.mNoeudB = NoeudA Then
                            mA.Add(myV.ID, myV)
                        End If
                    End If
                Next
                Return mA
            End Function
            ''' <summary>
            ''' Coordinate form: both ends must match the given points with EqualsRound at 9, in
            ''' either order.
            ''' </summary>
            Public Function SommetExiste(ByVal NoeudA As MyTriPoint, ByVal NoeudB As MyTriPoint) As Boolean
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.CoordA.EqualsRound(NoeudA, 9) And myV.CoordB.EqualsRound(NoeudB, 9) Then
                        Return True
                    ElseIf myV.CoordB.EqualsRound(NoeudA, 9) And myV.CoordA.EqualsRound(NoeudB, 9) Then
                        Return True
                    End If
                Next
                Return False
            End Function
            Public Function GetArete(ByVal NoeudA As MyTriPoint, ByVal NoeudB As MyTriPoint) As MyArete
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.CoordA.EqualsRound(NoeudA, 9) And myV.CoordB.EqualsRound(NoeudB, 9) Then
                        Return myV
                    ElseIf myV.CoordB.EqualsRound(NoeudA, 9) And myV.CoordA.EqualsRound(NoeudB, 9) Then
                        Return myV
                    End If
                Next
                Return Nothing
            End Function
            Public Function GetVoisins(ByVal NoeudA As MyTriPoint) As MyAretes
                Dim mA As New MyAretes
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.CoordA.EqualsRound(NoeudA, 9) Then
                        mA.Add(myV.ID, myV)
                    ElseIf myV.CoordB.EqualsRound(NoeudA, 9) Then
                        mA.Add(myV.ID, myV)
                    End If
                Next
                Return mA
            End Function
            Public Function GetVoisins(ByVal NoeudA As MyTriPoint, ByVal Visited As Boolean) As MyAretes
                Dim mA As New MyAretes
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim myV As MyArete = de.Value
                    If myV.IsMarque = Visited Then
                        If myV.CoordA.EqualsRound(NoeudA, 9) Then
                            mA.Add(myV.ID, myV)
                        ElseIf myV.CoordB.EqualsRound(NoeudA, 9) Then
                            mA.Add(myV.ID, myV)
                        End If
                    End If

                Next
                Return mA
            End Function
            ''' <summary>
            ''' Sums the Distance of all edges into the Distance field, replacing the previous
            ''' total.
            ''' </summary>
            Public Sub CalculDistance()
                Distance = 0
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mA As MyArete = de.Value
                    Distance += mA.Distance
                Next
            End Sub
            Public Sub Dispose()
                Clear()
            End Sub
        End Class
        ''' <summary>
        ''' Undirected edge between two named ends with their points. It holds the cost used by the
        ''' search (Valeur) and its own visit state.
        ''' </summary>
        Public Class MyArete
            Public ID As String
            Public mNoeudA As String
            Public mNoeudB As String
            ''' <summary>
            ''' AVisited and BVisited mark the two ends of the edge; IsMarque needs both to be True.
            ''' </summary>
            Public AVisited As Boolean = False
            Public BVisited As Boolean = False
            ''' <summary>
            ''' Stays True until SetVisite first gives the edge a distance.
            ''' </summary>
            Public IsInfini As Boolean = True
            Public Distance As Double = 0.0
            ''' <summary>
            ''' Speed used by GetTempsParcours; it is 90 unless a caller changes it.
            ''' </summary>
            Public Vitesse As Double = 90 'Km/H
            Public Valeur As Double = 0.0
            ''' <summary>
            ''' False when the cost could not be read from the table, in which case Valeur is 0.
            ''' </summary>
            Public IsValeur As Boolean = False
            Public Chemin As New ArrayList
            Public CoordA As MyTriPoint
            Public CoordB As MyTriPoint
            ''' <summary>
            ''' Named-node form: the ends are node names and the points are the network's first and
            ''' last points.
            ''' </summary>
            Public Sub New(ByVal ID As String, ByVal NoeudA As String, ByVal NoeudB As String, ByVal CoordA As MyTriPoint, ByVal CoordB As MyTriPoint)
                Me.ID = ID
                mNoeudA = NoeudA
                mNoeudB = NoeudB
                Me.CoordA = CoordA
                Me.CoordB = CoordB
            End Sub
            ''' <summary>
            ''' Point form: the end names are the points' text, so lookups by name and by point
            ''' refer to the same ends.
            ''' </summary>
            Public Sub New(ByVal ID As String, ByVal CoordA As MyTriPoint, ByVal CoordB As MyTriPoint)
                Me.ID = ID
                mNoeudA = CoordA.ToString
                mNoeudB = CoordB.ToString
                Me.CoordA = CoordA
                Me.CoordB = CoordB
            End Sub
            ''' <summary>
            ''' Valeur is cleared too, so SetValeur must run again before the next search.
            ''' </summary>
            Public Sub Initialise()
                Distance = 0
                Valeur = 0
                IsValeur = False
                AVisited = False
                BVisited = False
                IsInfini = True
            End Sub
            Public Function IsMarque() As Boolean
                If AVisited And BVisited Then Return True
                Return False
            End Function
            ''' <summary>
            ''' A name that matches neither end changes nothing; when both ends share the name, only
            ''' end A is marked.
            ''' </summary>
            Public Sub SetMarque(ByVal Noeud As String)
                If Noeud = mNoeudA Then
                    AVisited = True
                ElseIf Noeud = mNoeudB Then
                    BVisited = True
                End If
            End Sub
            Public Sub SetMarque(ByVal Pt As System.Drawing.PointF)
                If Pt.Equals(CoordA) Then
                    AVisited = True
                ElseIf Pt.Equals(CoordB) Then
                    BVisited = True
                End If
            End Sub
            ''' <summary>
            ''' Cost rules: in all-points mode, the distance between the two points converted to
            ''' metres. Otherwise the network with this edge's ID is read from Rs. IndexDistance -1
            ''' means the network's length, or 1 per edge when Rs has no projection, so the search
            ''' then counts edges. Any other index reads that table column for the network's row.
            ''' </summary>
            Public Sub SetValeur(ByVal Rs As MyReseaux, ByVal IndexDistance As Integer, ByVal IsAllPoints As Boolean)
                If IsAllPoints Then
                    ' Dist is converted from the map's length unit to metres by passing it as both
                    ' coordinates of a point and taking X back.
                    Dim Dist As Double = Carte.Base.MyIntersection.Distance(CoordA, CoordB)
                    Dim dCoord As MyTriPoint = MyDISTANCE.ConversionDistancesEntree(New MyTriPoint(Dist, Dist), Rs.oC.mProjection.Unite)
                    dCoord = MyDISTANCE.ConversionDistancesSortie(dCoord, IProjection.UniteLongueur.V_METRE)
                    Dist = dCoord.X
                    Valeur = Dist
                    IsValeur = True
                    Exit Sub
                Else
                    ' Relies on the edge ID naming a network in Rs, which is how the named-node
                    ' and endpoint graphs key their edges.
                    Dim myR As MyReseau = Rs.Item(ID)
                    If IndexDistance = -1 Then
                        If Rs.mProjection Is Nothing Then
                            Valeur = 1
                            IsValeur = True
                            Exit Sub
                        End If
                        Valeur = Carte.Base.MyIntersection.GetLongueur(Rs, myR, Nothing, Nothing)
                        IsValeur = True
                        Exit Sub
                    Else
                        If MyVariable.IsTypeNumeric(Rs.Vars.Item(IndexDistance).mType) Then
                            Dim strDistance As String = Rs.TaSELRAZO.Cell(myR.IndexPostionDansFichier, IndexDistance + 1) 'Pour prendre en compte la colonne id du tableau
                            ' An empty cell or a lone comma gives cost 0 with IsValeur False; so
                            ' does text that CDbl cannot convert, such as "abc".
                            If Not (strDistance = Nothing Or strDistance = ",") Then
                                Try
                                    Valeur = CDbl(strDistance)
                                    IsValeur = True
                                Catch ex As Exception
                                    Valeur = 0
                                    IsValeur = False
                                End Try
                            Else
                                Valeur = 0
                                IsValeur = False
                            End If
                        ElseIf Rs.Vars.Item(IndexDistance).mType = MyVariable.TypeDeVariable.C Then
                            Valeur = 0
                            IsValeur = False
                            Exit Sub
                        End If
                    End If
                End If
            End Sub
            ''' <summary>
            ''' On first reach, the given list itself is stored, not a copy, and the edge ID is
            ''' appended to it, so the caller's list changes too. Later calls replace the path only
            ''' for a strictly shorter distance. Distance is the incoming distance plus Valeur, for
            ''' example 2 + 5 = 7.
            ''' </summary>
            Public Sub SetVisite(ByVal Chemin As ArrayList, ByVal Distance As Double)
                If IsInfini Then
                    Me.Chemin = Chemin
                    Chemin.Add(ID)
                    Me.Distance = Distance + Valeur
                    IsInfini = False
                    ' On first reach, end A is marked; end B is also marked only if A was already
                    ' marked before this call.
                    If AVisited Then
                        BVisited = True
                    End If
                    AVisited = True
                ElseIf Me.Distance > Distance + Valeur Then
                    Me.Distance = Distance + Valeur
                    Me.Chemin = Chemin
                    Chemin.Add(ID)
                End If
            End Sub
            ''' <summary>
            ''' Valeur divided by Vitesse, times 60: a Valeur of 180 at a speed of 90 gives 120.
            ''' </summary>
            Public Function GetTempsParcours()
                Return Valeur / Vitesse * 60
            End Function
        End Class
        ''' <summary>
        ''' Dictionary of vertices keyed by node name or point text, with neighbour lookups that go
        ''' through the attached edge set Aretes.
        ''' </summary>
        Public Class MySommets
            Inherits DictionaryBase
            Public Distance As Double = 0
            ''' <summary>
            ''' Must be assigned before any GetSommetsVoisins call; SetCheminDijkstra sets it from
            ''' mAretes on each run.
            ''' </summary>
            Public Aretes As MyAretes
            Public Sub New()
            End Sub
            Public Sub Initialise()
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mS As MySommet = de.Value
                    mS.Initialise()
                Next
            End Sub
            Default Public Property Item(ByVal Cle As String) As MySommet
                Get
                    If MyBase.Dictionary.Contains(Cle) Then
                        Return MyBase.Dictionary.Item(Cle)
                    End If
                    Return Nothing
                End Get
                Set(ByVal value As MySommet)
                    MyBase.Dictionary.Item(Cle) = value
                End Set
            End Property
            Public Shadows Function Add(ByVal Cle As String, ByVal V As MySommet)
                If Not MyBase.Dictionary.Contains(Cle) Then MyBase.Dictionary.Add(Cle, V)
            End Function
            Public Shadows Function Remove(ByVal Cle As String)
                If MyBase.Dictionary.Contains(Cle) Then MyBase.Dictionary.Remove(Cle)
            End Function
            Public Function CleExiste(ByVal Cle As String) As Boolean
                Return MyBase.Dictionary.Contains(Cle)
            End Function
            ''' <summary>
            ''' Counts vertices by their Visited flag; the search loop passes False to check whether
            ''' work remains.
            ''' </summary>
            Public Function CountVisited(ByVal Visited As Boolean) As Integer
                Dim nc As Integer
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim s As MySommet = de.Value
                    If s.IsMarque = Visited Then
                        nc += 1
                    End If
                Next
                Return nc
            End Function
            ''' <summary>
            ''' Coordinate test with EqualsRound at 9 against each vertex's stored position.
            ''' </summary>
            Public Function SommetExiste(ByVal Noeud As MyTriPoint) As Boolean
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mS As MySommet = de.Value
                    If mS.Coordonnees.EqualsRound(Noeud, 9) Then
                        Return True
                    End If
                Next
                Return False
            End Function
            ''' <summary>
            ''' Returns the vertices at the other end of every edge that touches the point, found
            ''' through Aretes. The list holds the same MySommet objects as this set.
            ''' </summary>
            Public Function GetSommetsVoisins(ByVal Noeud As MyTriPoint) As MySommets
                Dim mS As New MySommets
                For Each de As DictionaryEntry In Aretes
                    Dim co As MyArete = de.Value
                    If co.CoordA.EqualsRound(Noeud, 9) Then
                        mS.Add(co.CoordB.ToString, Item(co.CoordB.ToString))
                    ElseIf co.CoordB.EqualsRound(Noeud, 9) Then
                        mS.Add(co.mNoeudA, Item(co.CoordA.ToString))
                    End If
                Next
                Return mS
            End Function
            ''' <summary>
            ''' Same lookup, keeping only neighbours whose Visited flag equals the argument. The
            ''' other end must be a vertex key, because its flag is read directly.
            ''' </summary>
            Public Function GetSommetsVoisins(ByVal NoeudA As MyTriPoint, ByVal Visited As Boolean) As MySommets
                Dim mS As New MySommets
                For Each de As DictionaryEntry In Aretes
                    Dim co As MyArete = de.Value
                    If co.CoordA.EqualsRound(NoeudA, 9) Then
                        Dim moS As MySommet = Item(co.CoordB.ToString)
                        If moS.Visited = Visited Then
                            mS.Add(moS.Noeud, moS)
                        End If
                    ElseIf co.CoordB.EqualsRound(NoeudA, 9) Then
                        Dim moS As MySommet = Item(co.CoordA.ToString)
                        If moS.Visited = Visited Then
                            mS.Add(moS.Noeud, moS)
                        End If
                    End If
                Next
                Return mS
            End Function
            ''' <summary>
            ''' Name test that scans the Noeud field rather than the dictionary keys.
            ''' </summary>
            Public Function SommetExiste(ByVal Noeud As String) As Boolean
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mS As MySommet = de.Value
                    If mS.Noeud = Noeud Then
                        Return True
                    End If
                Next
                Return False
            End Function
            ''' <summary>
            ''' Neighbours by name through Aretes. Two edges leading to the same neighbour still
            ''' give one entry, because Add ignores repeated keys.
            ''' </summary>
            Public Function GetSommetsVoisins(ByVal Noeud As String) As MySommets
                Dim mS As New MySommets
                For Each de As DictionaryEntry In Aretes
                    Dim co As MyArete = de.Value
                    If co.mNoeudA = Noeud Then
                        mS.Add(co.mNoeudB, Item(co.mNoeudB))
                    ElseIf co.mNoeudB = Noeud Then
                        mS.Add(co.mNoeudA, Item(co.mNoeudA))
                    End If
                Next
                Return mS
            End Function
            ''' <summary>
            ''' Named form of the filtered lookup, used by the search loop with False so that only
            ''' unsettled vertices are relaxed.
            ''' </summary>
            Public Function GetSommetsVoisins(ByVal NoeudA As String, ByVal Visited As Boolean) As MySommets
                Dim mS As New MySommets
                For Each de As DictionaryEntry In Aretes
                    Dim co As MyArete = de.Value
                    If co.mNoeudA = NoeudA Then
                        Dim moS As MySommet = Item(co.mNoeudB)
                        If moS.Visited = Visited Then
                            mS.Add(moS.Noeud, moS)
                        End If

                    ElseIf co.mNoeudB = NoeudA Then
                        Dim moS As MySommet = Item(co.mNoeudA)
                        If moS.Visited = Visited Then
                            mS.Add(moS.Noeud, moS)
                        End If
                    End If
                Next
                Return mS
            End Function
            ''' <summary>
            ''' Returns True as soon as one vertex carries conflicting coordinates. Otherwise the
            ''' function ends without a Return and yields False, the Boolean default.
            ''' </summary>
            Public Function HasErreurDoublons() As Boolean
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mS As MySommet = de.Value
                    If mS.HasMultipleCoordonnees Then Return True
                Next
            End Function
            ''' <summary>
            ''' For each conflicting vertex, lists its first position and then every other position
            ''' that CompareCoordonnees recorded, all in one flat list.
            ''' </summary>
            Public Function GetDoublons() As ArrayList
                Dim mDoublons As New ArrayList
                For Each de As DictionaryEntry In MyBase.Dictionary
                    Dim mS As MySommet = de.Value
                    If mS.HasMultipleCoordonnees Then
                        mDoublons.Add(mS.Coordonnees)
                        For i As Integer = 0 To CType(mS.AutresCoordonnees, ArrayList).Count - 1
                            mDoublons.Add(mS.AutresCoordonnees.Item(i))
                        Next
                    End If
                Next
                Return mDoublons
            End Function
            Public Sub Dispose()
                Clear()
            End Sub
        End Class
        ''' <summary>
        ''' Vertex with its search state: Distance and Chemin hold the best known path from the
        ''' origin, and Valeur holds the cost of the edge it was last reached by.
        ''' </summary>
        Public Class MySommet
            Public Noeud As String
            Public Visited As Boolean = False
            Public Distance As Double = 0
            Public Valeur As Double = 0
            Public IsValeur As Boolean = False
            ''' <summary>
            ''' Stays True until the vertex is first reached; the next-vertex scan only picks
            ''' vertices where it is False.
            ''' </summary>
            Public IsInfini As Boolean = True
            Public Chemin As New ArrayList
            Public Coordonnees As MyTriPoint
            ''' <summary>
            ''' Set when the same key appeared with a position that differs from Coordonnees.
            ''' </summary>
            Public HasMultipleCoordonnees As Boolean = False
            Public AutresCoordonnees As New MyTriPointArray
            Public Sub New(ByVal Noeud As String, ByVal Coordonnees As MyTriPoint)
                Me.Noeud = Noeud
                Me.Coordonnees = Coordonnees
            End Sub
            ''' <summary>
            ''' Clears the run state but keeps the position and the record of duplicate positions,
            ''' which belong to the graph and not to one search.
            ''' </summary>
            Public Sub Initialise()
                Distance = 0
                Valeur = 0
                IsValeur = False
                Visited = False
                IsInfini = True
                Chemin = New ArrayList
            End Sub
            ''' <summary>
            ''' A point equal to Coordonnees under EqualsRound at 9 is ignored. Any other point is
            ''' stored once in AutresCoordonnees, using the list's Contains to skip repeats.
            ''' </summary>
            Public Sub CompareCoordonnees(ByVal Pt As MyTriPoint)
                If Not Pt.EqualsRound(Coordonnees, 9) Then
                    HasMultipleCoordonnees = True
                    If Not AutresCoordonnees.Contains(Pt) Then
                        AutresCoordonnees.Add(Pt)
                    End If
                End If
            End Sub
            Public Function IsMarque() As Boolean
                Return Visited
            End Function
            ''' <summary>
            ''' Each vertex keeps its own copy of the path plus its own key, so later changes to the
            ''' parent's path do not reach it. First reach always sets the distance; a later reach
            ''' replaces it only when strictly shorter, for example a stored 4 against 1 + 2 = 3
            ''' gives 3.
            ''' </summary>
            Public Sub SetVisite(ByVal Chemin As ArrayList, ByVal Distance As Double)
                If IsInfini Then
                    Me.Chemin = CType(Chemin.Clone, ArrayList)
                    Me.Chemin.Add(Noeud)
                    Me.Distance = Distance + Valeur
                    IsInfini = False
                ElseIf Me.Distance > Distance + Valeur Then
                    Me.Distance = Distance + Valeur
                    Me.Chemin = CType(Chemin.Clone, ArrayList)
                    Me.Chemin.Add(Noeud)
                End If
            End Sub
        End Class
#End Region
    End Class
End Namespace
