''' <summary>
''' Holds the open graphs and tracks which one is active through mIndex and mGraph, which Add,
''' Remove, SelectGraph and even reading Item keep in step. Each added graph is bound to the shared
''' GraphControl and announced through AjouteGraph.
''' </summary>
Public Class MyGraphs
    Inherits CollectionBase
    'Collection de MyGraph
    Public mGR As GraphControl
    Public mGraph As MyGraph
    Dim mIndex As Short = 0

    Public Event AjouteGraph(ByVal Nb As Short)
    Public Sub New(ByVal GR As GraphControl)
        mGR = GR
    End Sub

    Public ReadOnly Property ActiveIndex() As Short
        Get
            Return mIndex
        End Get
    End Property

    Public Property SelectGraph() As MyGraph
        Get
            Return CType(List.Item(mIndex), MyGraph)
        End Get
        Set(ByVal value As MyGraph)
            ' IndexOf gives the first match, or -1 for a graph not in the list.
            mIndex = List.IndexOf(value)
            mGraph = value
        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As MyGraph
        Get
            Try
                ' Reading an item also makes it active; an out-of-range index returns Nothing and
                ' leaves the active graph unchanged.
                mGraph = CType(List.Item(Index), MyGraph)
                mIndex = CType(Index, Short)
                Return CType(List.Item(Index), MyGraph)
            Catch ex As Exception

            End Try

            Return Nothing

        End Get
        Set(ByVal value As MyGraph)
            List(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal Graph As MyGraph)

        List.Add(Graph)
        ' IndexOf finds the first match, so a graph added twice reports its earlier position.
        mIndex = CType(List.IndexOf(Graph), Short)
        mGraph = Graph
        mGraph.setGraphControl(mGR)
        RaiseEvent AjouteGraph(mIndex)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then
        Else
            Try
                List.RemoveAt(Index)
                ' Example: with three graphs and the third active, removing it clamps mIndex to 1,
                ' while removing the first shifts it from 2 to 1. When the list empties, mIndex
                ' stays 0 and mGraph becomes Nothing.
                If Index < mIndex Then
                    mIndex -= 1S
                ElseIf Index = mIndex Then
                    If mIndex > Count - 1 AndAlso mIndex > 0 Then
                        mIndex = CShort(Count - 1)
                    End If
                    If Count > 0 Then
                        mGraph = CType(List.Item(mIndex), MyGraph)
                    Else
                        mGraph = Nothing
                    End If
                End If
            Catch ex As Exception
                MsgBox("Element déjà supprimé")
            End Try

        End If
    End Sub


End Class
