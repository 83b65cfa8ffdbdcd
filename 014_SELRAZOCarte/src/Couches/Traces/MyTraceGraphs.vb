Namespace Couches.Traces
#Region "Namespace - Proprietes"


    Partial Public Class MyTraceGraphs
        Inherits List(Of MyTraceGraph)
        Implements ICloneable, IDisposable
        Public oP As MyTraceGPS
        Public mCadre As String
        Public mSpline As String
        Public mBord As String
        Public mTexteGauche As String
        Public mTexteBas As String
        Public mTitreGauche As String
        Public mTitreBas As String
        Public mBoundsGraph As Drawing.Rectangle
        ''' <summary>
        ''' One entry per drawing position, each holding an index into the underlying list;
        ''' Item(Integer) reads it to map position to graph.
        ''' </summary>
        Public mOrderDraw As New Selrazo.Config.Index.MyRowIDArray
        Public mIsAutoAxe As Boolean
        Public mAncre As Selrazo.Carte.Base.Divers.AncreEnum = Selrazo.Carte.Base.Divers.AncreEnum.HautGauche

        Default Public Overloads Property Item(ByVal ID As String) As MyTraceGraph
            Get
                ' Me(C) goes through the Item(Integer) overload below, so this and the other loops
                ' over Me(C) visit graphs in drawing order rather than list order.
                For C As Integer = 0 To Count - 1
                    ' Ids are compared without case and the first match wins; Nothing is returned
                    ' when none matches.
                    If Me(C).Id.ToUpper = ID.ToUpper Then Return Me(C)
                Next
                Return Nothing

            End Get
            Set(ByVal value As MyTraceGraph)
                For C As Integer = 0 To Count - 1
                    ' Every graph with this id is replaced. With no match, the collection is left
                    ' unchanged.
                    If Me(C).Id.ToUpper = ID.ToUpper Then Me(C) = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Retourne le <see cref="MyTraceGraph">Graph</see> Best en donnant les valeur des champs <see cref="MyTraceGraph.mVarX">VarX</see> et <see cref="MyTraceGraph.mVarY">VarY</see> 
        ''' </summary>
        ''' <param name="VarX">Nom de variable X (en X)</param>
        ''' <param name="VarY">Nom de variable Y (en Y)</param>
        ''' <returns>Le <see cref="MyTraceGraph">Graph</see> trouvé, sinon <see cref="Nothing">Nothing</see></returns>
        ''' <remarks>Seul les graph de type Normal peuvent etre identifié par les champs <see cref="MyTraceGraph.mVarX">VarX</see> et <see cref="MyTraceGraph.mVarY"></see></remarks>
        Public Property ItemNormal(ByVal VarX As String, ByVal VarY As String) As MyTraceGraph
            Get
                For C As Integer = 0 To Count - 1
                    If Me(C).mVarX = VarX And Me(C).mVarY = VarY And Me(C).mTypeGraph = MyTraceGraph.TypeGraph.Normal Then Return Me(C)
                Next
                Return Nothing
            End Get
            Set(ByVal value As MyTraceGraph)
                For C As Integer = 0 To Count - 1
                    ' The setter matches on VarX and VarY only, whatever the graph type, and
                    ' replaces every match.
                    If Me(C).mVarX = VarX And Me(C).mVarY = VarY Then Me(C) = value
                Next
            End Set
        End Property


        ''' <summary>
        ''' Item suivant l'ordre de dessin
        ''' </summary>
        ''' <param name="index">Index</param>
        ''' <value><see cref="MyTraceGraph">Graph</see></value>
        ''' <returns><see cref="MyTraceGraph">Graph</see></returns>
        ''' <remarks></remarks>
        Default Public Overloads Property Item(ByVal index As Integer) As MyTraceGraph
            Get
                ' index is a drawing position, not a list index. Outside 0 to Count - 1 the getter
                ' returns Nothing and the setter does nothing.
                If index > -1 And index < Count Then Return MyBase.Item(mOrderDraw(index))
                Return Nothing
            End Get
            Set(ByVal value As MyTraceGraph)
                If index > -1 And index < Count Then MyBase.Item(mOrderDraw(index)) = value
            End Set
        End Property

        ''' <summary>
        ''' Ajoute un <see cref="MyTraceGraph">Graph</see> à la collection
        ''' </summary>
        ''' <param name="g"><see cref="MyTraceGraph">Graph</see></param>
        ''' <remarks>L'identifiant est géré automatiquement</remarks>
        Public Overloads Sub Add(ByVal g As MyTraceGraph)
            ' Any Id already on g is replaced, so ids stay unique within this collection.
            g.Id = GetFreeID()
            MyBase.Add(g)
            ' The new graph takes the last drawing position, so it is drawn after all existing
            ' graphs.
            mOrderDraw.Add(Count - 1)
        End Sub

        ''' <summary>
        ''' Ajoute un <see cref="MyTraceGraph">Graph</see> à la collection par l'intermédiare des champs <see cref="MyTraceGraph.mVarX">VarX</see> et <see cref="MyTraceGraph.mVarY"></see> 
        ''' </summary>
        ''' <param name="VarX">Nom de variable X (en X)</param>
        ''' <param name="VarY">Nom de variable Y (en Y)</param>
        ''' <remarks>L'identifiant est géré automatiquement</remarks>
        Public Overloads Sub Add(ByVal VarX As String, ByVal VarY As String)
            ' A second Normal graph on the same X/Y pair is not added; the call returns silently.
            If GraphNormalExist(VarX, VarY) = False Then
                Dim GraphNew As New MyTraceGraph
                GraphNew.mVarX = VarX
                GraphNew.mVarY = VarY
                GraphNew.SetParent(oP, False)
                ' Me(Count - 1) is the graph last in drawing order, so a new graph inherits the
                ' settings of the one drawn last.
                If Count > 0 Then GraphNew.GetProprietesFrom(Me(Count - 1))
                GraphNew.Id = GetFreeID()
                Add(GraphNew)
            End If

        End Sub


        Public Overloads Sub Add(ByVal VarX As String, ByVal VarY As String, ByVal TG As MyTraceGraph.TypeGraph)
            ' Nothing is added unless TG is Normal, and not when a Normal graph on this X/Y pair
            ' exists.
            If GraphNormalExist(VarX, VarY) = False And TG = MyTraceGraph.TypeGraph.Normal Then
                Dim GraphNew As New MyTraceGraph
                GraphNew.mVarX = VarX
                GraphNew.mVarY = VarY
                GraphNew.mTypeGraph = TG
                If Count > 0 Then GraphNew.GetProprietesFrom(Me(Count - 1))
                GraphNew.SetParent(oP, False)
                GraphNew.Id = GetFreeID()
                Add(GraphNew)

            End If

        End Sub


        ''' <summary>
        ''' Retire un <see cref="MyTraceGraph">Graph</see> de la collection
        ''' </summary>
        ''' <param name="g">Le <see cref="MyTraceGraph">Graph</see> à retirer</param>
        ''' <remarks></remarks>
        Public Overloads Sub Remove(ByVal g As MyTraceGraph)
            Dim index As Integer = IndexOf(g)
            Dim pos As Integer = -1
            For C As Integer = 0 To mOrderDraw.Count - 1
                If mOrderDraw(C) = index Then pos = C
            Next

            For C As Integer = 0 To mOrderDraw.Count - 1
                If mOrderDraw(C) > index Then
                    mOrderDraw(C) -= 1
                End If
            Next

            mOrderDraw.RemoveAt(pos)
            RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Retire un <see cref="MyTraceGraph">Graph</see> à une position donnée
        ''' </summary>
        ''' <param name="i">L'index</param>
        ''' <remarks></remarks>
        Public Overloads Sub Remove(ByVal i As Integer)
            Dim index As Integer = mOrderDraw(i)
            For C As Integer = 0 To mOrderDraw.Count - 1
                If mOrderDraw(C) > index Then
                    mOrderDraw(C) -= 1
                End If
            Next

            mOrderDraw.RemoveAt(i)
            RemoveAt(index)
        End Sub

        Public Overloads Sub Clear()
            mOrderDraw.Clear()
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' Renvoi l'index de l'ordre d'affichage d'un <see cref="MyTraceGraph">Graph</see> donné dans la collection
        ''' </summary>
        ''' <param name="g">Le <see cref="MyTraceGraph">Graph</see></param>
        ''' <returns>L'index dans la collection, -1 sinon</returns>
        ''' <remarks></remarks>
        Public Function GetOrder(ByVal g As MyTraceGraph) As Integer
            ' Returns the position in the underlying list through MyBase.Item. Ids are compared
            ' with case here, unlike GraphExist.
            For C As Integer = 0 To Count - 1
                Dim tg As MyTraceGraph = MyBase.Item(C)
                If g.Id = tg.Id Then Return C
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Génére un identifiant
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Exemple "Graph_0","Graph_1"...</remarks>
        Public Function GetFreeID() As String
            Dim ID As String = "Graph_"
            Dim N As Integer = 0
            ' Takes the lowest free number, compared without case. With Graph_0 and Graph_2
            ' present, this returns "Graph_1".
            While GraphExist(ID & N.ToString)
                N += 1
            End While

            Return ID & N.ToString

        End Function

        ''' <summary>
        ''' Change le <see cref="MyTraceGPS">GPS</see> parent
        ''' </summary>
        ''' <param name="T">Le <see cref="MyTraceGPS">GPS</see> parent</param>
        ''' <remarks>Attention à cette fonction, ne pas utiliser automatiquement</remarks>
        Public Sub SetParent(ByVal T As MyTraceGPS, ByVal FromClone As Boolean)
            ' FromClone is passed unchanged to each graph.
            oP = T
            For C As Integer = 0 To Count - 1
                Me(C).SetParent(T, FromClone)
            Next
        End Sub

        ''' <summary>
        ''' Keeps the settings of it as the shared ones for the collection, then pushes them to
        ''' every other graph.
        ''' </summary>
        Public Sub SetProprietesTo(ByVal it As MyTraceGraph)
            mTitreGauche = it.mTitreGauche
            mTitreBas = it.mTitreBas

            mTexteGauche = it.mTexteGauche
            mTexteBas = it.mTexteBas
            mSpline = it.mSpline
            mBord = it.mBord
            mCadre = it.mCadre
            mAncre = it.mAncre
            ' Taken from the Bounds property of it.
            mBoundsGraph = it.Bounds

            mIsAutoAxe = it.mIsAutoAxe

            For C As Integer = 0 To Count - 1
                ' Reference comparison: it is skipped even when it sits in this collection.
                If Me(C) Is it = False Then
                    Me(C).GetProprietesFrom(it)
                End If

            Next

        End Sub

        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            For C As Integer = 0 To Count - 1
                Me(C).ChangeRapportObjectsNonMovable(R)
            Next
        End Sub

        ''' <summary>
        ''' Indique si le <see cref="MyTraceGraph">Graph</see> avec le singne ID passé en paramètre existe dans la collection
        ''' </summary>
        ''' <param name="ID">Identifiant du Graph</param>
        ''' <returns>Boolean</returns>
        ''' <remarks>Pas de comparaison de casse</remarks>
        Public Function GraphExist(ByVal ID As String) As Boolean
            For C As Integer = 0 To Count - 1
                If Me(C).Id.ToUpper = ID.ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Indique si le <see cref="MyTraceGraph">Graph</see> Normal avec le singne VarX et VarY passé en paramètre existe dans la collection
        ''' </summary>
        ''' <param name="VarX">Identifiant du Graph en X</param>
        ''' <param name="VarY">Identifiant du Graph en Y</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function GraphNormalExist(ByVal VarX As String, ByVal VarY As String) As Boolean
            For C As Integer = 0 To Count - 1
                If Me(C).mVarX = VarX And Me(C).mVarY = VarY And Me(C).mTypeGraph = MyTraceGraph.TypeGraph.Normal Then Return True
            Next
            Return False
        End Function

#End Region

#Region "Private - Inheritance"

#Region "ICloneable"

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim NewList As New MyTraceGraphs
            ' The parent is shared by reference with the source collection.
            NewList.oP = oP
            For C As Integer = 0 To Count - 1
                ' Me(C) follows drawing order, and Add gives each copy a fresh id in the new list.
                ' The copy's list order is therefore the source's drawing order, with positions 0
                ' to Count - 1 in order.
                NewList.Add(CType(Me(C).Clone, MyTraceGraph))
            Next

            NewList.mTitreGauche = mTitreGauche
            NewList.mTitreBas = mTitreBas
            NewList.mTexteGauche = mTexteGauche
            NewList.mTexteBas = mTexteBas
            NewList.mSpline = mSpline
            NewList.mBord = mBord
            NewList.mCadre = mCadre
            NewList.mAncre = mAncre
            NewList.mBoundsGraph = mBoundsGraph
            NewList.mIsAutoAxe = mIsAutoAxe

            Return NewList
        End Function

#End Region

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Pour détecter les appels redondants

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The flag makes a second Dispose call a no-op.
            If Not Me.disposedValue Then
                For C As Integer = 0 To Count - 1
                    ' Each graph is disposed before the list is emptied, so disposed graphs do not
                    ' stay reachable through the collection.
                    Me(C).Dispose()
                Next
                ' Clear empties the drawing order as well as the list.
                Me.Clear()
            End If
            Me.disposedValue = True
        End Sub

        ' Ce code est ajouté par Visual Basic pour bien implémenter le modèle Supprimable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ne changez pas ce code. Placez le code de nettoyage dans Dispose(disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#End Region

    End Class
End Namespace
