' Builds an undirected graph from a set of networks and computes a maximum flow between chosen
' groups of nodes by Ford–Fulkerson labelling. Each node pair gets one edge, with its own capacity
' and flow in each direction. The constructor turns each network's path into an edge and two
' vertices, then fills the neighbour lists. SetFlotFordFulkerson reads capacities from two
' attribute columns, links a fictitious source to every chosen origin and every chosen destination
' to a fictitious sink, and repeats labelling and augmentation until the sink can no longer be
' reached. SetResultats, GetTexte and MAJTableSelrazo use the final flows only once FlagOK is set,
' and the collections share vertex and edge objects by reference, so a change made through one is
' seen through the others.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports Selrazo.Parseur

Namespace Couches.Reseaux
Partial Public Class MyFordFulkerson

#Region "Classes"

    ''' <summary>
    ''' Edge collection keyed by string (network identifiers for real edges, SOURCEn or PUITn for
    ''' fictitious ones); lookups by node pair scan every entry, so each GetArete or SommetExiste
    ''' call is one pass over all edges.
    ''' </summary>
    Public Class MyAretes
        Inherits DictionaryBase

        Public Distance As Double = 0

        ''' <summary>
        ''' Clears flows and resets the infinite flags on every edge; capacities are kept, so a new
        ''' run starts from the capacities already loaded.
        ''' </summary>
        Public Sub Initialise()
            Dim Item As DictionaryEntry
            Dim A As MyArete
            For Each Item In Dictionary
                A = Item.Value
                A.Initialise()
            Next
        End Sub

        ''' <summary>
        ''' A missing key reads as Nothing instead of raising; the setter adds the key or replaces
        ''' its edge.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyArete
            Get
                If Dictionary.Contains(Cle) Then
                    Return Dictionary.Item(Cle)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyArete)
                Dictionary.Item(Cle) = Value
            End Set
        End Property

        ''' <summary>
        ''' A duplicate key is ignored, so the first edge registered under a key is kept.
        ''' </summary>
        Public Function Add(ByVal Cle As String, ByVal V As MyArete)
            If Not Dictionary.Contains(Cle) Then
                Dictionary.Add(Cle, V)
            End If
        End Function

        Public Function Remove(ByVal Cle As String)
            If Dictionary.Contains(Cle) Then
                Dictionary.Remove(Cle)
            End If
        End Function

        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(Cle)
        End Function

        ''' <summary>
        ''' True when an edge joins the two nodes in either orientation, so (x, y) and (y, x) give
        ''' the same answer; the constructor relies on this to keep one edge per node pair.
        ''' </summary>
        Public Function SommetExiste(ByVal NoeudA As String, ByVal NoeudB As String) As Boolean
            Dim Item As DictionaryEntry
            Dim A As MyArete
            For Each Item In Dictionary
                A = Item.Value
                If A.mNoeudA = NoeudA And A.mNoeudB = NoeudB Then
                    Return True
                End If

                If A.mNoeudB = NoeudA And A.mNoeudA = NoeudB Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the first edge joining the two nodes in either orientation, or Nothing; since
        ''' mNoeudA may be either argument, callers pick the direction through the node they start
        ''' from.
        ''' </summary>
        Public Function GetArete(ByVal NoeudA As String, ByVal NoeudB As String) As MyArete
            Dim Item As DictionaryEntry
            Dim A As MyArete
            For Each Item In Dictionary
                A = Item.Value
                If A.mNoeudA = NoeudA And A.mNoeudB = NoeudB Then
                    Return A
                End If

                If A.mNoeudB = NoeudA And A.mNoeudA = NoeudB Then
                    Return A
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Among the vertices of MS adjacent to NoeudOri, picks the one whose edge scores highest,
        ''' the score being the larger of the residual capacity leaving NoeudOri and the flow coming
        ''' back into it. For example, a residual of 3 and a return flow of 5 score 5. Ties keep the
        ''' first vertex met, and Nothing is returned when no vertex of MS is adjacent.
        ''' </summary>
        Public Function GetSommetMaxCapacite(ByVal NoeudOri As String, ByVal MS As MySommets)
            Dim Voisin As MySommet = Nothing
            Dim Max As Double
            Dim A As MyArete
            Dim Item As DictionaryEntry
            Dim OBJ As MySommet
            Dim C As Integer
            For Each Item In MS
                OBJ = Item.Value
                A = GetArete(NoeudOri, OBJ.Noeud)
                If Not A Is Nothing Then
                    ' The edge may be stored either way round, so this branch selects the A-to-B
                    ' or B-to-A fields that describe travel out of NoeudOri.
                    If A.mNoeudA = NoeudOri Then
                        C = 1
                        Dim CBA As Double = A.GetCapaciteResiduelleAversB
                        Dim VBA As Double = A.ValeurFlotBversA
                        If Voisin Is Nothing Then
                            Voisin = OBJ
                            Max = Math.Max(CBA, VBA)
                        Else
                            If Math.Max(CBA, VBA) > Max Then
                                Voisin = OBJ
                                Max = Math.Max(CBA, VBA)
                            End If
                        End If
                    Else
                        C = -1
                        Dim CBA As Double = A.GetCapaciteResiduelleBversA
                        Dim VBA As Double = A.ValeurFlotAversB
                        If Voisin Is Nothing Then
                            Voisin = OBJ
                            Max = Math.Max(CBA, VBA)
                        Else
                            If Math.Max(CBA, VBA) > Max Then
                                Voisin = OBJ
                                Max = Math.Max(CBA, VBA)
                            End If
                        End If
                    End If
                End If
            Next
            Return Voisin
        End Function
        Public Shadows Sub Dispose()
            MyBase.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' One undirected link between two nodes, with independent capacity and flow for each
    ''' direction. ID is its key in MyAretes and, for real edges, the network identifier looked up
    ''' when capacities are loaded.
    ''' </summary>
    Public Class MyArete
        Public ID As String
        Public mNoeudA As String
        Public mNoeudB As String
        Public CoordA As PointF
        Public CoordB As PointF
        ''' <summary>
        ''' These flags are set here, in Initialise and in the SetValeur methods, but the saturation
        ''' and residual computations below use only the numeric capacities.
        ''' </summary>
        Public IsInfiniAversB As Boolean = True
        Public IsInfiniBversA As Boolean = True
        Public CapaciteAversB As Double = 0
        Public CapaciteBversA As Double = 0
        Public ValeurFlotAversB As Double = 0
        Public ValeurFlotBversA As Double = 0
        Public Sub New(ByVal ID As String, ByVal NoeudA As String, ByVal NoeudB As String, ByVal CoordA As PointF, ByVal CoordB As PointF)
            Me.ID = ID
            mNoeudA = NoeudA
            mNoeudB = NoeudB
            Me.CoordA = CoordA
            Me.CoordB = CoordB
        End Sub

        Public Sub Initialise()
            IsInfiniAversB = True
            IsInfiniBversA = True
            ValeurFlotAversB = 0
            ValeurFlotBversA = 0
        End Sub
        ''' <summary>
        ''' Indexed by the node the flow leaves from: mNoeudA reads or writes the A-to-B flow and
        ''' mNoeudB the B-to-A flow; any other node reads 0, and writes for it are dropped.
        ''' </summary>
        Default Public Property ValeurFlot(ByVal Noeud As String) As Double
            Get
                If Noeud = mNoeudA Then
                    Return ValeurFlotAversB
                ElseIf Noeud = mNoeudB Then
                    Return ValeurFlotBversA
                End If
                Return 0
            End Get
            Set(ByVal value As Double)
                If Noeud = mNoeudA Then
                    ValeurFlotAversB = value
                ElseIf Noeud = mNoeudB Then
                    ValeurFlotBversA = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Saturation is exact equality of flow and capacity, so a direction with zero capacity
        ''' counts as saturated from the start and is never labelled forward.
        ''' </summary>
        Public Function IsSatureAversB() As Boolean
            If ValeurFlotAversB = CapaciteAversB Then Return True
            Return False
        End Function
        Public Function IsSatureBversA() As Boolean
            If ValeurFlotBversA = CapaciteBversA Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Room left in the A-to-B direction; for example, capacity 5 with flow 3 gives 2.
        ''' </summary>
        Public Function GetCapaciteResiduelleAversB() As Double
            Return CapaciteAversB - ValeurFlotAversB
        End Function
        Public Function GetCapaciteResiduelleBversA() As Double
            Return CapaciteBversA - ValeurFlotBversA
        End Function

        ''' <summary>
        ''' The flow already sent from A to B, which is the amount that pushing back from B to A
        ''' could cancel.
        ''' </summary>
        Public Function GetCapaciteBackwardAversB() As Double
            Return ValeurFlotAversB
        End Function
        Public Function GetCapaciteBackwardBversA() As Double
            Return ValeurFlotBversA
        End Function

        ''' <summary>
        ''' A node not on this edge gives True, so such a query never lets labelling advance.
        ''' </summary>
        Public Function IsSature(ByVal Noeud As String) As Boolean
            If Noeud = mNoeudA Then
                Return IsSatureAversB()
            ElseIf Noeud = mNoeudB Then
                Return IsSatureBversA()
            End If
            Return True
        End Function
        ''' <summary>
        ''' True when nothing flows out of Noeud along this edge; an unknown node also gives True,
        ''' which blocks backward labelling.
        ''' </summary>
        Public Function IsAntiSature(ByVal Noeud As String) As Boolean
            If Noeud = mNoeudA Then
                Return ValeurFlotAversB = 0
            ElseIf Noeud = mNoeudB Then
                Return ValeurFlotBversA = 0
            End If
            Return True
        End Function
        ''' <summary>
        ''' Capacity in the direction leaving Noeud; 0 for a node not on the edge.
        ''' </summary>
        Public Function GetCapacite(ByVal Noeud As String) As Double
            If Noeud = mNoeudA Then
                Return CapaciteAversB
            ElseIf Noeud = mNoeudB Then
                Return CapaciteBversA
            End If
            Return 0
        End Function
        Public Function GetCapaciteResiduelle(ByVal Noeud As String) As Double
            If Noeud = mNoeudA Then
                Return GetCapaciteResiduelleAversB()
            ElseIf Noeud = mNoeudB Then
                Return GetCapaciteResiduelleBversA()
            End If
            Return 0
        End Function

        Public Function GetCapaciteBackward(ByVal Noeud As String) As Double
            If Noeud = mNoeudA Then
                Return GetCapaciteBackwardAversB()
            ElseIf Noeud = mNoeudB Then
                Return GetCapaciteBackwardBversA()
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Loads the A-to-B capacity from the table row of the network whose identifier is this
        ''' edge's ID. Index -1 gives a finite zero capacity. A numeric column is read at cell
        ''' column IndexFlot + 1, and empty text, a lone comma or a failed conversion gives 0. A
        ''' C-type column gives 0, and any other type leaves the capacity and flag as they were.
        ''' </summary>
        Public Sub SetValeurAversB(ByVal Rs As MyReseaux, ByVal IndexFlot As Integer)
            If IndexFlot = -1 Then
                Me.CapaciteAversB = 0
                Me.IsInfiniAversB = False
                Exit Sub
            End If
            Dim R As MyReseau = Rs(Me.ID)
            If MyVariable.IsTypeNumeric(Rs.Variables(IndexFlot).mType) Then
                Dim V As String = Rs.TableSELRAZO.Cell(R.IndexPostionDansFichier, IndexFlot + 1)
                If Not (V = Nothing Or V = ",") Then
                    Try
                        ' Implicit string-to-Double conversion; text that does not convert throws,
                        ' and the Catch falls back to capacity 0.
                        Me.CapaciteAversB = V
                        Me.IsInfiniAversB = False
                    Catch ex As Exception
                        Me.CapaciteAversB = 0.0
                        Me.IsInfiniAversB = False
                    End Try
                Else
                    Me.CapaciteAversB = 0.0
                    Me.IsInfiniAversB = False
                End If
            ElseIf Rs.Variables(IndexFlot).mType = MyVariable.TypeDeVariable.C Then
                Me.CapaciteAversB = 0.0
                Me.IsInfiniAversB = False
                Exit Sub
            End If
        End Sub

        ''' <summary>
        ''' Same rules as SetValeurAversB, filling the B-to-A capacity instead.
        ''' </summary>
        Public Sub SetValeurBversA(ByVal Rs As MyReseaux, ByVal IndexFlot As Integer)
            If IndexFlot = -1 Then
                Me.CapaciteBversA = 0
                Me.IsInfiniBversA = False
                Exit Sub
            End If
            Dim R As MyReseau = Rs(Me.ID)
            If MyVariable.IsTypeNumeric(Rs.Variables(IndexFlot).mType) Then
                Dim V As String = Rs.TableSELRAZO.Cell(R.IndexPostionDansFichier, IndexFlot + 1)
                If Not (V = Nothing Or V = ",") Then
                    Try
                        Me.CapaciteBversA = V
                        Me.IsInfiniBversA = False
                    Catch ex As Exception
                        Me.CapaciteBversA = 0.0
                        Me.IsInfiniBversA = False
                    End Try
                Else
                    Me.CapaciteBversA = 0.0
                    Me.IsInfiniBversA = False
                End If
            ElseIf Rs.Variables(IndexFlot).mType = MyVariable.TypeDeVariable.C Then
                Me.CapaciteBversA = 0.0
                Me.IsInfiniBversA = False
                Exit Sub
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Vertex collection keyed by node name. Aretes must be assigned before GetSuccesseursCapables
    ''' is called; the MyFordFulkerson constructor does this once the graph is built.
    ''' </summary>
    Public Class MySommets
        Inherits DictionaryBase

        Public Distance As Double = 0
        Public Aretes As MyAretes

        ''' <summary>
        ''' Puts every vertex back in the unlabelled state before a labelling pass.
        ''' </summary>
        Public Sub Initialise()
            Dim Item As DictionaryEntry
            Dim S As MySommet
            For Each Item In Dictionary
                S = Item.Value
                S.Initialise()
            Next
        End Sub

        Default Public Property Item(ByVal Cle As String) As MySommet
            Get
                If Dictionary.Contains(Cle) Then
                    Return Dictionary.Item(Cle)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MySommet)
                Dictionary.Item(Cle) = Value
            End Set
        End Property

        ''' <summary>
        ''' A later Add with the same node name is ignored, so the first vertex registered under a
        ''' name is kept.
        ''' </summary>
        Public Function Add(ByVal Cle As String, ByVal V As MySommet)
            If Not Dictionary.Contains(Cle) Then
                Dictionary.Add(Cle, V)
            End If
        End Function

        Public Function Remove(ByVal Cle As String)
            If Dictionary.Contains(Cle) Then
                Dictionary.Remove(Cle)
            End If
        End Function

        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(Cle)
        End Function

        Public Function SommetExiste(ByVal Noeud As String) As Boolean
            Return Dictionary.Contains(Noeud)
        End Function

        ''' <summary>
        ''' For an unknown node, Item returns Nothing and reading Successeurs then throws.
        ''' </summary>
        Public Function GetSuccesseurs(ByVal Noeud As String) As ArrayList
            Dim S As MySommet = Me.Item(Noeud)
            Return S.Successeurs
        End Function

        ''' <summary>
        ''' Keeps the neighbours whose edge has a positive capacity leaving Noeud; the current flow
        ''' is not considered, so a saturated edge still qualifies.
        ''' </summary>
        Public Function GetSuccesseursCapables(ByVal Noeud As String) As ArrayList
            Dim AL As New ArrayList
            Dim S As MySommet = Me.Item(Noeud)
            For I As Integer = 0 To S.Successeurs.Count - 1
                Dim A As MyArete = Aretes.GetArete(S.Noeud, S.Successeurs.Item(I))
                If Not A Is Nothing Then
                    If A.GetCapacite(S.Noeud) > 0 Then
                        AL.Add(S.Successeurs.Item(I))
                    End If
                End If
            Next
            Return AL
        End Function

        ''' <summary>
        ''' Builds a new collection holding the same vertex objects that are in the Marqued state.
        ''' Visited and unlabelled vertices are left out, so each labelling round sees only the
        ''' vertices labelled since the last snapshot.
        ''' </summary>
        Public Function GetSommetsMarqueNonTraite() As MySommets
            Dim R As New MySommets
            Dim Item As DictionaryEntry
            Dim S As MySommet
            For Each Item In Me
                S = Item.Value
                If S.Marque Then
                    R.Add(S.Noeud, S)
                End If
            Next
            Return R
        End Function
        ''' <summary>
        ''' Returns True as soon as one vertex has received differing endpoint coordinates from two
        ''' networks.
        ''' </summary>
        Public Function HasErreurDoublons() As Boolean
            Dim Item As DictionaryEntry
            Dim S As MySommet
            For Each Item In Dictionary
                S = Item.Value
                If S.HasMultipleCoordonnees Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' For each such vertex, adds its first coordinate followed by every other coordinate seen;
        ''' a vertex met at three distinct points adds three entries.
        ''' </summary>
        Public Function GetDoublons() As ArrayList
            Dim AL As New ArrayList
            Dim Item As DictionaryEntry
            Dim S As MySommet
            For Each Item In Dictionary
                S = Item.Value
                If S.HasMultipleCoordonnees Then
                    AL.Add(S.Coordonnees)
                    For I As Integer = 0 To S.AutresCoordonnees.Count - 1
                        AL.Add(S.AutresCoordonnees.Item(I))
                    Next
                End If
            Next
            Return AL
        End Function
        Public Shadows Sub Dispose()
            MyBase.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' Graph vertex with undirected adjacency (Successeurs holds neighbour names for both edge
    ''' directions) plus the labelling state used by Ford–Fulkerson.
    ''' </summary>
    Public Class MySommet
        Public Noeud As String
        Public Successeurs As New ArrayList
        ''' <summary>
        ''' Name of the vertex that labelled this one; following these names from the sink back to
        ''' the source gives the augmenting path.
        ''' </summary>
        Public PreviousNoeud As String
        ''' <summary>
        ''' Normal means unlabelled, Marqued means labelled but not yet scanned, and Visited means
        ''' scanned.
        ''' </summary>
        Public Etat As EtatEnum = EtatEnum.Normal
        ''' <summary>
        ''' Plus means reached by pushing more flow forward from PreviousNoeud; Moins means reached
        ''' by cancelling flow that this vertex sends to PreviousNoeud.
        ''' </summary>
        Public Sens As SensMarque = SensMarque.Plus
        Public IsFictif As Boolean = False
        Public Coordonnees As PointF
        Public HasMultipleCoordonnees As Boolean = False
        Public AutresCoordonnees As New ArrayList

        Public Enum SensMarque
            Plus
            Moins
        End Enum

        Public Enum EtatEnum
            Normal
            Marqued
            Visited
        End Enum
        Public Sub New(ByVal Noeud As String, ByVal Coordonnees As PointF)
            Me.Noeud = Noeud
            Me.Coordonnees = Coordonnees
        End Sub
        ''' <summary>
        ''' Only Etat is reset. Sens and PreviousNoeud are left for the next MarqueSommet to
        ''' overwrite, and the path walk reads them only on vertices labelled in the current pass.
        ''' </summary>
        Public Sub Initialise()
            Etat = EtatEnum.Normal
        End Sub
        ''' <summary>
        ''' A neighbour already listed is not added again, so two networks between the same nodes
        ''' give one entry.
        ''' </summary>
        Public Sub AddSuccesseur(ByVal Noeud As String)
            If Not Successeurs.Contains(Noeud) Then
                Successeurs.Add(Noeud)
            End If
        End Sub

        Public Sub MarqueSommet(ByVal Sens As SensMarque, ByVal Noeud As String)
            Me.Sens = Sens
            PreviousNoeud = Noeud
            Etat = EtatEnum.Marqued
        End Sub

        ''' <summary>
        ''' True only in the Marqued state.
        ''' </summary>
        Public ReadOnly Property Marque() As Boolean
            Get
                If Etat = EtatEnum.Marqued Then Return True
            End Get
        End Property
        Public ReadOnly Property Traite() As Boolean
            Get
                If Etat = EtatEnum.Visited Then Return True
            End Get
        End Property

        Public Function SetState(ByVal Etat As EtatEnum)
            Me.Etat = Etat
        End Function

        ''' <summary>
        ''' Records each distinct endpoint coordinate that differs from the first one seen for this
        ''' node; fictitious vertices are exempt. PointF.Equals compares exact values, so a tiny
        ''' rounding difference already counts as a second coordinate.
        ''' </summary>
        Public Sub CompareCoordonnees(ByVal Pt As PointF)
            If Not Me.IsFictif = True Then
                If Not Pt.Equals(Me.Coordonnees) = True Then
                    Me.HasMultipleCoordonnees = True
                    If Not Me.AutresCoordonnees.Contains(Pt) Then
                        Me.AutresCoordonnees.Add(Pt)
                    End If
                End If
            End If
        End Sub
    End Class

#End Region

    Public mAretes As MyAretes
    Public mSommets As MySommets
    Public SommetMinimum As MySommet
    ''' <summary>
    ''' Set once a maximum flow has been computed; until then SetResultats and MAJTableSelrazo do
    ''' nothing and GetTexte returns empty text.
    ''' </summary>
    Public FlagOK As Boolean = False
    ''' <summary>
    ''' Node names of the chosen origins; this same list object becomes the neighbour list of the
    ''' fictitious source.
    ''' </summary>
    Public Source As ArrayList
    ''' <summary>
    ''' Node names of the chosen destinations; this same list object becomes the neighbour list of
    ''' the fictitious sink.
    ''' </summary>
    Public Destination As ArrayList
    ''' <summary>
    ''' Names of the fictitious source and sink now in the graph, kept so the next run can remove
    ''' them.
    ''' </summary>
    Private SommetFictifA As String
    Private SommetFictifB As String
    ''' <summary>
    ''' Attribute variables of the A-to-B and B-to-A capacity columns, reused to format flows and
    ''' capacities as text and to set the format of the new columns.
    ''' </summary>
    Public V1 As MyVariable
    Public V2 As MyVariable
    ''' <summary>
    ''' True only when the constructor found origin and destination columns and built the graph;
    ''' otherwise mAretes and mSommets stay Nothing.
    ''' </summary>
    Public IsInit As Boolean = False
    Public oRs As MyReseaux


    ''' <summary>
    ''' Each network whose path has at least two points becomes an edge from its origin node to its
    ''' destination node, keyed by its identifier, unless an edge already joins those nodes in
    ''' either orientation. The first path point places the origin vertex and the last places the
    ''' destination vertex; a later network that reaches an existing vertex at another point flags
    ''' it through CompareCoordonnees.
    ''' </summary>
    Public Sub New(ByVal Rs As MyReseaux)
        oRs = Rs
        'Ce sommets fictifs permettent de répondre au contraintes de source unique et d'arrivée unique.
        If Rs.mNoeudOriIndex > -1 And Rs.mNoeudDestIndex > -1 Then
            oRs.OpenPTS()
            IsInit = True
            mAretes = New MyAretes
            mSommets = New MySommets
            Dim R As MyReseau
            Dim Path As GraphicsPath
            Dim Arete As MyArete
            Dim SOriA As MySommet
            Dim SOriB As MySommet
            Dim SDestA As MySommet
            Dim SDestB As MySommet
            For Each R In Rs
                ' Points are loaded on demand, so a network without them is opened before its path
                ' is requested.
                If R.mPts.Count = 0 Then
                    R.OpenPTS()
                End If
                Path = R.GetPath
                If Not Path Is Nothing Then
                    If Path.PathPoints.Length > 1 Then
                        If Not mAretes.SommetExiste(R.mNoeudOri, R.mNoeudDest) Then
                            Arete = New MyArete(R.Identifiant, R.mNoeudOri, R.mNoeudDest, Path.PathPoints(0), Path.PathPoints(Path.PathPoints.Length - 1))
                            mAretes.Add(R.Identifiant, Arete)
                        End If
                        If Not mSommets.SommetExiste(R.mNoeudOri) Then
                            SOriA = New MySommet(R.mNoeudOri, Path.PathPoints(0))
                            mSommets.Add(R.mNoeudOri, SOriA)
                        Else
                            SOriB = mSommets.Item(R.mNoeudOri)
                            SOriB.CompareCoordonnees(Path.PathPoints(0))

                        End If

                        If Not mSommets.SommetExiste(R.mNoeudDest) Then
                            SDestA = New MySommet(R.mNoeudDest, Path.PathPoints(Path.PathPoints.Length - 1))
                            mSommets.Add(R.mNoeudDest, SDestA)
                        Else
                            SDestB = mSommets.Item(R.mNoeudDest)
                            SDestB.CompareCoordonnees(Path.PathPoints(Path.PathPoints.Length - 1))
                        End If

                    End If
                End If
            Next
            ' Neighbours are filled only after all edges exist, so each vertex lists every
            ' neighbour whatever the order in which networks were read.
            SetSuccesseurs()

            ' Gives the vertex collection access to the edges for its own GetSuccesseursCapables.
            mSommets.Aretes = mAretes
        Else
            MsgBox("Vous devez définir les variables contenant les noeuds d'origine et de destination des réseaux", MsgBoxStyle.Information, "Sommets des réseaux")
        End If
    End Sub

    ''' <summary>
    ''' Lists each endpoint as a neighbour of the other, making adjacency undirected; direction is
    ''' handled only through the per-direction capacities and flows.
    ''' </summary>
    Public Sub SetSuccesseurs()
        Dim item As DictionaryEntry
        Dim A As MyArete
        Dim S1, S2 As MySommet
        For Each Item In mAretes
            A = Item.Value
            S1 = mSommets.Item(A.mNoeudA)
            S1.AddSuccesseur(A.mNoeudB)
            S2 = mSommets.Item(A.mNoeudB)
            S2.AddSuccesseur(A.mNoeudA)
        Next
    End Sub



    ''' <summary>
    ''' Same rule as MySommets.GetSuccesseursCapables: keeps the neighbours reached over an edge
    ''' with positive capacity leaving S, whatever the current flow.
    ''' </summary>
    Public Function GetSuccesseursCapables(ByVal S As MySommet) As ArrayList
        Dim AL As New ArrayList
        For I As Integer = 0 To S.Successeurs.Count - 1
            Dim A As MyArete = mAretes.GetArete(S.Noeud, S.Successeurs.Item(I))
            If Not A Is Nothing Then
                If A.GetCapacite(S.Noeud) > 0 Then
                    AL.Add(S.Successeurs.Item(I))
                End If
            End If
        Next
        Return AL
    End Function


    ''' <summary>
    ''' Shows the Ford–Fulkerson form built around this object and the given map control.
    ''' </summary>
    Public Sub LanceFordFulkerson(ByVal CC As CartesControl, ByVal Appliform As Object)
        FordFulkerson(CC, Appliform, oRs)
    End Sub

    Public Sub FordFulkerson(ByVal CC As CartesControl, ByVal Appliform As Object, ByVal Rs As MyReseaux)
        Dim fFF As New Carte.Formes.Dessin.Reseaux.FordFulkerson(Appliform, CC, Me)
        fFF.Show()
    End Sub

    ''' <summary>
    ''' Removes the previous run's fictitious source and sink, their entries in the neighbours'
    ''' lists and the edges joining them, so repeated runs do not pile up extra vertices. The final
    ''' sweep catches any edge that still names either vertex.
    ''' </summary>
    Private Sub ClearSommmetsFictifs()
        Dim S As MySommet
        Dim A As MyArete
        If Not SommetFictifA = "" Then
            If mSommets.SommetExiste(SommetFictifA) Then
                S = mSommets.Item(SommetFictifA)
                For I As Integer = 0 To S.Successeurs.Count - 1
                    Dim O As MySommet = mSommets.Item(S.Successeurs.Item(I))
                    O.Successeurs.Remove(SommetFictifA)
                    A = mAretes.GetArete(S.Noeud, S.Successeurs.Item(I))
                    mAretes.Remove(A.ID)
                Next
                mSommets.Remove(SommetFictifA)
            End If
        End If
        If Not SommetFictifB = "" Then
            If mSommets.SommetExiste(SommetFictifB) Then
                S = mSommets.Item(SommetFictifB)
                For I As Integer = 0 To S.Successeurs.Count - 1
                    Dim O As MySommet = mSommets.Item(S.Successeurs.Item(I))
                    O.Successeurs.Remove(SommetFictifB)
                    A = mAretes.GetArete(S.Noeud, S.Successeurs.Item(I))
                    mAretes.Remove(A.ID)
                Next
                mSommets.Remove(SommetFictifB)
            End If
        End If
        Dim Item As DictionaryEntry
        For Each Item In mAretes
            A = Item.Value
            If A.mNoeudA = SommetFictifA Or A.mNoeudA = SommetFictifB Or A.mNoeudB = SommetFictifA Or A.mNoeudB = SommetFictifB Then
                mAretes.Remove(A.ID)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds a fictitious source joined to every origin in Source and a fictitious sink joined to
    ''' every destination in Destination, turning the many-to-many problem into one with a single
    ''' source and sink. Names take the first free numeric suffix, for example SOURCE2 when a node
    ''' SOURCE1 already exists, and edge keys are chosen the same way among the existing edge keys.
    ''' </summary>
    Private Sub SetSommetsFictifs()
        ClearSommmetsFictifs()
        Dim R As Integer = 1
        Do While mSommets.SommetExiste("SOURCE" & R.ToString)
            R += 1
        Loop
        Dim ID As String = "SOURCE" & R.ToString

        Dim S As MySommet = New MySommet(ID, New PointF(-1025639.25, -0.21561654))
        S.IsFictif = True
        ' Each origin also gets the source added to its own neighbour list, so labelling can cross
        ' this link in both directions.
        S.Successeurs = Source
        mSommets.Add("SOURCE" & R.ToString, S)
        SommetFictifA = "SOURCE" & R.ToString
        For I As Integer = 0 To Source.Count - 1
            Dim S1 As MySommet = mSommets.Item(Source.Item(I))
            S1.Successeurs.Add(SommetFictifA)
        Next

        R = 1
        Do While mSommets.SommetExiste("PUIT" & R.ToString)
            R += 1
        Loop
        ID = "PUIT" & R.ToString
        S = New MySommet(ID, New PointF(-1236.5698, -0.21561654))
        S.IsFictif = True
        S.Successeurs = Destination
        mSommets.Add("PUIT" & R.ToString, S)
        SommetFictifB = "PUIT" & R.ToString

        For I As Integer = 0 To Destination.Count - 1
            Dim S1 As MySommet = mSommets.Item(Destination.Item(I))
            S1.Successeurs.Add(SommetFictifB)
        Next
        ' Maj sums every real capacity in both directions, so a path that crosses a real edge is
        ' limited by that edge before the fictitious ones; for example, real edges of 5/0 and 3/2
        ' give Maj = 10.
        Dim Maj As Double = 0

        Dim Item As DictionaryEntry
        Dim A As MyArete
        For Each Item In mAretes
            A = Item.Value
            Maj += A.CapaciteAversB + A.CapaciteBversA
        Next

        For I As Integer = 0 To Source.Count - 1
            R = 1
            Do While mAretes.CleExiste("SOURCE" & R.ToString)
                R += 1
            Loop
            ' Source edges run from the fictitious source to the origin, so their A-to-B direction
            ' carries flow into the network; no coordinates are given.
            Dim Ar As MyArete = New MyArete("SOURCE" & R.ToString, SommetFictifA, Source.Item(I), Nothing, Nothing)
            Ar.CapaciteAversB = Maj
            Ar.CapaciteBversA = Maj
            mAretes.Add("SOURCE" & R.ToString, Ar)
        Next
        For I As Integer = 0 To Destination.Count - 1
            R = 1
            Do While mAretes.CleExiste("PUIT" & R.ToString)
                R += 1
            Loop
            ' Sink edges run from the destination to the fictitious sink, so their A-to-B
            ' direction carries flow out of the network.
            Dim Ar As MyArete = New MyArete("PUIT" & R.ToString, Destination.Item(I), SommetFictifB, Nothing, Nothing)
            Ar.CapaciteAversB = Maj
            Ar.CapaciteBversA = Maj
            mAretes.Add("PUIT" & R.ToString, Ar)
        Next

    End Sub

    ''' <summary>
    ''' Runs the whole computation: A and B hold the origin and destination node names, and the two
    ''' indexes pick the attribute columns used as A-to-B and B-to-A capacities. Capacities are
    ''' loaded before the fictitious vertices are rebuilt, so the loaders skip the previous run's
    ''' fictitious edges instead of looking up their keys among the networks.
    ''' </summary>
    Public Function SetFlotFordFulkerson(ByVal A As ArrayList, ByVal B As ArrayList, ByVal IndexAversB As Integer, ByVal IndexBversA As Integer) As String
        Source = A
        Destination = B
        V1 = oRs.TableSELRAZO.VariablesAttributs()(IndexAversB)
        V2 = oRs.TableSELRAZO.VariablesAttributs()(IndexBversA)
        SetValeursAversB(oRs, IndexAversB)
        SetValeursBversA(oRs, IndexBversA)

        SetSommetsFictifs()
        mSommets.Initialise()
        ' Every run starts from zero flow; the capacities loaded above are untouched.
        ReInitialiserFlot()
        Dim Sortie As Boolean = False
        Dim Erreur As String
        Dim Item As DictionaryEntry

        ' Each pass labels outward from the fictitious source. If the sink is reached, flow is
        ' pushed along the labelled path and a new pass starts; otherwise the current flow is
        ' maximal, as in standard Ford–Fulkerson.
        Do While Not Sortie
            mSommets.Initialise()
            ' The source is labelled with an empty predecessor, which ends the path walk.
            mSommets.Item(SommetFictifA).MarqueSommet(MySommet.SensMarque.Plus, "")

            Dim MS As MySommets = mSommets.GetSommetsMarqueNonTraite
            ' Works in rounds: each round scans the vertices labelled in the previous one and
            ' labels their unlabelled neighbours, which the next snapshot picks up.
            Do While MS.Count > 0
                For Each Item In MS
                    Dim S As MySommet = Item.Value
                    Dim Succ As ArrayList = S.Successeurs
                    ' Forward labels are tried first, so a neighbour reachable both ways is
                    ' labelled Plus and the backward loop then skips it.
                    For I2 As Integer = 0 To Succ.Count - 1
                        Dim O As MySommet = mSommets.Item(Succ.Item(I2))
                        If O.Etat = MySommet.EtatEnum.Normal Then
                            Dim M As MyArete = mAretes.GetArete(S.Noeud, O.Noeud)
                            If Not M.IsSature(S.Noeud) Then
                                O.MarqueSommet(MySommet.SensMarque.Plus, S.Noeud)
                            End If
                        End If
                    Next
                    For I2 As Integer = 0 To Succ.Count - 1
                        Dim O As MySommet = mSommets.Item(Succ.Item(I2))
                        If O.Etat = MySommet.EtatEnum.Normal Then
                            Dim M As MyArete = mAretes.GetArete(S.Noeud, O.Noeud)
                            ' A backward label needs flow from O toward S, which it can take back.
                            If Not M.IsAntiSature(O.Noeud) Then
                                O.MarqueSommet(MySommet.SensMarque.Moins, S.Noeud)
                            End If
                        End If
                    Next
                    ' A scanned vertex leaves the Marqued state, so GetSommetsMarqueNonTraite
                    ' never returns it again, and the rounds end once no new vertex is labelled.
                    S.Etat = MySommet.EtatEnum.Visited
                Next
                MS = mSommets.GetSommetsMarqueNonTraite
            Loop
            ' The sink is scanned like any labelled vertex, so reaching it in this pass leaves it
            ' Visited; any other state means no augmenting path exists.
            If mSommets.Item(SommetFictifB).Etat <> MySommet.EtatEnum.Visited Then
                FlagOK = True

                Me.SetResultats()
                Exit Do
            End If
            ' Reached only when the sink was labelled, so a complete predecessor chain back to the
            ' source exists.
            Me.AugmenterFlot()
        Loop
        Return Erreur
    End Function

    ''' <summary>
    ''' Walks the predecessor chain from the sink to the source. On Plus links it adds Theta to the
    ''' flow leaving the predecessor, and on Moins links it removes Theta from the flow this vertex
    ''' sends to its predecessor. Theta is taken before any flow changes, since the walk alters the
    ''' values it depends on.
    ''' </summary>
    Public Sub AugmenterFlot()
        Dim Theta As Double = Me.GetValeurAugmentation
        Dim S As MySommet = mSommets.Item(SommetFictifB)
        While S.Noeud <> SommetFictifA
            If S.Sens = MySommet.SensMarque.Plus And S.Etat = MySommet.EtatEnum.Visited Then
                Dim C As MyArete = mAretes.GetArete(S.PreviousNoeud, S.Noeud)
                C.ValeurFlot(S.PreviousNoeud) = C.ValeurFlot(S.PreviousNoeud) + Theta
            ElseIf S.Sens = MySommet.SensMarque.Moins And S.Etat = MySommet.EtatEnum.Visited Then
                Dim C As MyArete = mAretes.GetArete(S.PreviousNoeud, S.Noeud)
                C.ValeurFlot(S.Noeud) = C.ValeurFlot(S.Noeud) - Theta
            End If
            S = mSommets.Item(S.PreviousNoeud)
        End While
    End Sub

    ''' <summary>
    ''' Theta is the smallest slack along the path: residual capacity for Plus links and current
    ''' reverse flow for Moins links. For example, Plus links with residuals 10, 4 and 7 give 4, and
    ''' adding a Moins link carrying flow 2 gives 2.
    ''' </summary>
    Public Function GetValeurAugmentation() As Double
        Dim V As Double
        Dim Premier As Boolean = True
        Dim S As MySommet = mSommets.Item(SommetFictifB)
        While S.Noeud <> SommetFictifA
            If S.Sens = MySommet.SensMarque.Plus And S.Etat = MySommet.EtatEnum.Visited Then
                Dim C As MyArete = mAretes.GetArete(S.PreviousNoeud, S.Noeud)
                If Premier Then
                    V = C.GetCapaciteResiduelle(S.PreviousNoeud)
                    Premier = False
                Else
                    V = Math.Min(V, C.GetCapaciteResiduelle(S.PreviousNoeud))
                End If
            ElseIf S.Sens = MySommet.SensMarque.Moins And S.Etat = MySommet.EtatEnum.Visited Then
                Dim C As MyArete = mAretes.GetArete(S.PreviousNoeud, S.Noeud)
                If Premier Then
                    V = C.ValeurFlot(S.Noeud)
                    Premier = False
                Else
                    V = Math.Min(V, C.ValeurFlot(S.Noeud))
                End If
            End If
            ' The source's predecessor is empty, and the loop condition already stops the walk
            ' there.
            If S.PreviousNoeud <> "" Then
                S = mSommets.Item(S.PreviousNoeud)
            End If
        End While
        Return V
    End Function
    ''' <summary>
    ''' Clears the finished state and all flows, keeping capacities.
    ''' </summary>
    Public Sub ReInitialiserFlot()
        FlagOK = False
        mAretes.Initialise()
    End Sub
    ''' <summary>
    ''' Copies the capacities and flows of each network's edge onto the network as formatted text,
    ''' using V1 for A to B and V2 for B to A; zero or negative values become empty text. Networks
    ''' sharing a node pair share one edge and so show the same values.
    ''' </summary>
    Public Sub SetResultats()
        If FlagOK Then
            For I As Integer = 0 To oRs.Count - 1
                Dim R As MyReseau = oRs(I)
                Dim Ar As MyArete = mAretes.GetArete(R.mNoeudOri, R.mNoeudDest)
                If Ar.CapaciteAversB > 0 Then
                    V1.Valeur = Ar.CapaciteAversB.ToString
                    R.mCapaciteAversB = V1.GetFormattedValue
                Else
                    R.mCapaciteAversB = ""
                End If
                If Ar.ValeurFlotAversB > 0 Then
                    V1.Valeur = Ar.ValeurFlotAversB.ToString
                    R.mFlotAversB = V1.GetFormattedValue
                Else
                    R.mFlotAversB = ""
                End If


                If Ar.CapaciteBversA > 0 Then
                    V2.Valeur = Ar.CapaciteBversA.ToString
                    R.mCapaciteBversA = V2.GetFormattedValue
                Else
                    R.mCapaciteBversA = ""
                End If

                If Ar.ValeurFlotBversA > 0 Then
                    V2.Valeur = Ar.ValeurFlotBversA.ToString
                    R.mFlotBversA = V2.GetFormattedValue
                Else
                    R.mFlotBversA = ""
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Rewrites the attribute table with two extra numeric columns holding the A-to-B and B-to-A
    ''' flows. Rows are written to a temporary file, which then replaces the original before the
    ''' data is reloaded into the control.
    ''' </summary>
    Public Sub MAJTableSelrazo(ByVal CC As CartesControl)
        If FlagOK Then
            Dim TT As New Selrazo.Data.MyTable
            TT.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "TempFlots", "selrazo")

            Dim Var As MyVariables = oRs.TableSELRAZO.VariablesAttributs()
            Var.Add(Var.GetFreeName("FLOT_A_VERS_B"), MyVariable.TypeDeVariable.Numeric, V1.mFormat, "Flot maximum de A vers B")
            Var.Add(Var.GetFreeName("FLOT_B_VERS_A"), MyVariable.TypeDeVariable.Numeric, V2.mFormat, "Flot maximum de B vers A")
            TT.InitTab(Var)
            For I As Integer = 0 To oRs.Count - 1
                Dim R As MyReseau = oRs(I)
                Dim Ar As MyArete = mAretes.GetArete(R.mNoeudOri, R.mNoeudDest)
                Dim B() As String = oRs.TableSELRAZO.RecupLigneTexte(R.IndexPostionDansFichier)
                ' Rows are rewritten in network order, so each network's row index becomes its
                ' 1-based position in the new file.
                R.IndexPostionDansFichier = I + 1
                ' ReDim to upper bound Length + 1 adds two slots; for example, a row of 5 values
                ' becomes 7, and indexes 5 and 6 receive the two flows.
                ReDim Preserve B(B.Length + 1)
                B(B.Length - 2) = Ar.ValeurFlotAversB.ToString
                B(B.Length - 1) = Ar.ValeurFlotBversA.ToString
                Var.SetValues(B)
                TT.RempliTab(Var, True)
            Next
            TT.RempliFin()
            ' Both tables are closed before the temporary file is copied over the original and
            ' then deleted.
            oRs.TableSELRAZO.CloseTable()
            TT.CloseTable()

            System.IO.File.Copy(TT.Fichier, oRs.TableSELRAZO.Fichier, True)
            System.IO.File.Delete(TT.Fichier)
            ' La table relit l'en-tête du fichier élargi, pour que les capacités suivantes soient lues aux bonnes colonnes
            oRs.TableSELRAZO.CalculN()

            ' Reloading the data source and rebinding makes the control show the rewritten table.
            CC.mDC.OuvreDonnees(oRs.TableSELRAZO.Fichier)
            CC.DCBind()
        End If
    End Sub

    ''' <summary>
    ''' The total flow is the sum of what leaves the fictitious source toward each origin, formatted
    ''' with the A-to-B variable; the text stays empty until a run has finished.
    ''' </summary>
    Public ReadOnly Property GetTexte() As String
        Get
            If FlagOK Then
                Dim V As Double = 0
                Dim S As MySommet = mSommets.Item(Me.SommetFictifA)
                For I As Integer = 0 To S.Successeurs.Count - 1
                    Dim O As MySommet = mSommets.Item(S.Successeurs.Item(I))
                    Dim M As MyArete = mAretes.GetArete(S.Noeud, O.Noeud)
                    V += M.ValeurFlot(S.Noeud)
                Next
                V1.Valeur = V.ToString
                Dim A As String = V1.GetFormattedValue
                GetTexte = "Le flot maximum est de:" & vbNewLine & A
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Applies the A-to-B column to every real edge; edges touching a fictitious vertex are skipped
    ''' because their keys are not network identifiers and their capacity is Maj.
    ''' </summary>
    Public Sub SetValeursAversB(ByVal Rs As MyReseaux, ByVal IndexFlot As Integer)
        Dim Item As DictionaryEntry
        Dim A As MyArete
        Dim S1, S2 As MySommet
        For Each Item In mAretes
            A = Item.Value
            S1 = mSommets.Item(A.mNoeudA)
            S2 = mSommets.Item(A.mNoeudB)
            If Not (S1.IsFictif Or S2.IsFictif) Then
                A.SetValeurAversB(Rs, IndexFlot)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Applies the B-to-A column to every real edge, skipping fictitious ones for the same reason.
    ''' </summary>
    Public Sub SetValeursBversA(ByVal Rs As MyReseaux, ByVal IndexFlot As Integer)
        Dim Item As DictionaryEntry
        Dim A As MyArete
        Dim S1, S2 As MySommet
        For Each Item In mAretes
            A = Item.Value
            S1 = mSommets.Item(A.mNoeudA)
            S2 = mSommets.Item(A.mNoeudB)
            If Not (S1.IsFictif Or S2.IsFictif) Then
                A.SetValeurBversA(Rs, IndexFlot)
            End If
        Next
    End Sub

    Public Function GetFlotMaximum(ByVal NoeudDest As String) As MyArete

    End Function

End Class
End Namespace
