' Keeps an ordered collection of MyGraphique items keyed by ID, comparing IDs without regard to
' case, and Add refuses an ID already present. It loads and saves the items as a Graphiques XML
' element, draws them in list order, finds the item under a point, and removes an item along with
' its cached bitmap in oC.ListeBMP. oC is set through SetParentCarte and is not serialized; Clone
' and Dispose pass through to each item.
Imports System.Xml
Imports SELRAZO.Config.MyXML
Imports System.Text
Namespace Couches.Graphiques
    <Serializable()> Public Class MyGraphiques
        Inherits CollectionBase
        Implements ICloneable, IDisposable, Runtime.Serialization.ISerializable
        ''' <summary>
        ''' Used only by Remove(Nom) to drop the cached bitmap; Nothing until SetParentCarte, and
        ''' carried over by neither Clone nor serialization.
        ''' </summary>
        <NonSerialized()> <Carte.Base.NonSerialisable()> Public oC As Base.MyCartes
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Replaces the contents with one item per Graphique child of the current node, its ID
        ''' taken from the Nom attribute. A name that is already present is dropped by Add, yet
        ''' Redraw still runs on the dropped item.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPath.XPathNodeIterator)
            Me.Clear()
            Dim RIt As XPath.XPathNodeIterator = It.Current.Select("Graphique")
            Do While RIt.MoveNext
                Dim ID As String
                ID = RIt.Current.GetAttribute("Nom", "")
                Dim L As MyGraphique = New MyGraphique
                L.ID = ID
                L.SetXML(RIt)
                Me.Add(L)
                L.Redraw()
            Loop
        End Sub
        ''' <summary>
        ''' Children are written one level deeper than the Graphiques element; with no items only
        ''' the optional header is returned, so an empty collection writes no element.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim Lig As MyGraphique
            Dim i As Integer
            Dim sb As New StringBuilder
            Dim T As String = ""
            For i = 1 To niveau
                T = T & vbTab
            Next
            Dim T2 As String = T & vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbNewLine)
                sb.Append(vbNewLine)
            End If
            If Me.Count > 0 Then
                SetBaliseOuvre(sb, niveau, "Graphiques")
                For i = 0 To Me.Count - 1
                    Lig = Me.Item(i)
                    sb.Append(Lig.GetXML(False, niveau + 1))
                Next
                SetBaliseFerme(sb, niveau, "Graphiques")
            End If
            Return sb.ToString
        End Function
        Default Public Property Item(ByVal Index As Integer) As MyGraphique
            Get
                ' Any failure reading the entry, including an index out of range, is swallowed and
                ' Nothing is returned.
                Dim a As MyGraphique
                Try
                    a = CType(MyBase.List.Item(Index), MyGraphique)
                Catch ex As Exception
                End Try
                Return a
            End Get
            Set(ByVal Value As MyGraphique)
                MyBase.List.Item(Index) = Value
            End Set

        End Property
        Default Public Property Item(ByVal ID As String) As MyGraphique
            Get
                ' The lookup ignores case, so "Pie" and "PIE" name the same item; the getter
                ' returns the first match, or Nothing when none matches.
                Dim Lig As MyGraphique
                For Each Lig In MyBase.List
                    If Lig.ID.ToUpper = ID.ToUpper Then
                        Return Lig
                    End If

                Next
            End Get
            Set(ByVal Value As MyGraphique)
                ' Replaces every item whose ID matches, ignoring case, and does nothing when none
                ' does.
                Dim Lig As MyGraphique
                Dim i As Integer
                For i = 0 To MyBase.List.Count - 1
                    Lig = CType(MyBase.List.Item(i), MyGraphique)
                    If Lig.ID.ToUpper = ID.ToUpper Then
                        MyBase.List.Item(i) = Value
                    End If
                Next
            End Set
        End Property
        Public Overloads Sub Add(ByVal Lig As MyGraphique)
            ' An item whose ID already exists, ignoring case, is skipped without any error.
            If Not GraphExiste(Lig.ID) Then
                MyBase.List.Add(Lig)
            End If
        End Sub
        Public Overloads Sub Remove(ByVal Index As Integer)
            ' Out-of-range indexes are ignored, and any exception from the removal is swallowed.
            If Index >= 0 And Index < Me.Count Then
                Try
                    MyBase.List.RemoveAt(Index)
                Catch ex As Exception

                End Try
            End If
        End Sub
        Public Overloads Sub Remove(ByVal Nom As String)
            'Suppression d'un graphique
            If GraphExiste(Nom) Then
                If Not oC Is Nothing Then
                    ' The cached bitmap key is "GRAPHIQUE " plus the upper-cased name, e.g. "Pie"
                    ' uses "GRAPHIQUE PIE".
                    If oC.ListeBMP.Contains("GRAPHIQUE " & Nom.ToUpper) Then
                        oC.ListeBMP.Remove("GRAPHIQUE " & Nom.ToUpper)
                    End If
                End If
                Dim i As Integer
                Dim g As MyGraphique
                For i = 0 To List.Count - 1
                    g = MyBase.List.Item(i)
                    If Nom.ToUpper = g.ID.ToUpper Then
                        Me.Remove(i)
                        ' Leaving at once matters: the loop bound was fixed before the removal, so
                        ' going on would read past the end of the shortened list.
                        Exit For
                    End If
                Next
            End If
        End Sub
        Public Sub SetParentCarte(ByVal Cs As Base.MyCartes)
            Me.oC = Cs
        End Sub
        Public Function GraphExiste(ByVal ID As String) As Boolean
            Dim Lig As MyGraphique
            For Each Lig In MyBase.List
                If Lig.ID.ToUpper = ID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns Prefix followed by the lowest free number counting from 1; with G1 and G2
        ''' present, "G" gives "G3".
        ''' </summary>
        Friend Function GetFreeID(ByVal Prefix As String) As String
            Dim i As Integer
            i = 1
            While GraphExiste(Prefix & i.ToString)
                i += 1
            End While
            Return Prefix & i.ToString
        End Function

        ''' <summary>
        ''' Items are painted in list order, so later items cover earlier ones.
        ''' </summary>
        Public Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                Me.Item(i).Draw(g)
            Next
        End Sub

        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                If Me.Item(i).IsOnGraph(x, y) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the first hit in list order, which is the item drawn lowest among those under
        ''' the point; Nothing when no item contains the point.
        ''' </summary>
        Public Function GetGraph(ByVal x As Integer, ByVal y As Integer) As MyGraphique
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                If Me.Item(i).IsOnGraph(x, y) Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Items are cloned one by one and re-added through Add; oC is not copied to the new
        ''' collection.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim GS As New MyGraphiques
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                GS.Add(CType(Me.Item(i).Clone(), MyGraphique))
            Next
            Return GS
        End Function
        ''' <summary>
        ''' Disposes each item but leaves them all in the list.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dim i As Integer
            For i = 0 To MyBase.List.Count - 1
                Me.Item(i).Dispose()
            Next
        End Sub
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            Me.New()
            ' Passes the item type and the same flags as GetObjectData, so reading and writing use
            ' matching arguments.
            Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyGraphique), True, False)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyGraphique), True, False)
        End Sub
    End Class
End Namespace
