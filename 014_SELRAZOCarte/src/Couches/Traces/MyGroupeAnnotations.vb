' Groups several annotation collections of one GPS trace, each identified case-insensitively by
' its mCalque layer name. Add names each collection with the first free Annotations_n, and
' SetParent passes the trace down to every collection and mark. Drawing, hit-test and redraw calls
' forward to each collection in list order, and the first match wins for lookups. Remove also
' drops the collection's bitmap layer from the parent map, using the same key
' MyAnnotations.RedrawMarks builds.
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Parseur.GeoProjections


Namespace Couches.Traces


    Public Class MyGroupeAnnotations
        Inherits List(Of MyAnnotations)
        Implements ICloneable


        Public oP As MyTraceGPS

        ''' <summary>
        ''' The getter returns the first collection with that layer name; the setter replaces every
        ''' match, and neither one adds a collection.
        ''' </summary>
        Overloads Property GroupeAnnotations(ByVal Calque As String) As MyAnnotations
            Get
                For i = 0 To Count - 1
                    If Me(i).mCalque.ToUpper = Calque.ToUpper Then
                        Return Me(i)
                    End If
                Next
                Return Nothing
            End Get
            Set(value As MyAnnotations)
                For i = 0 To Count - 1
                    If Me(i).mCalque.ToUpper = Calque.ToUpper Then
                        Me(i) = value
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Overwrites any name g already carries: with Annotations_0 and Annotations_2 present, g
        ''' becomes Annotations_1.
        ''' </summary>
        Overloads Sub Add(ByVal g As MyAnnotations)
            g.mCalque = GetFreeCalque()
            MyBase.Add(g)
        End Sub

        Function GetFreeCalque() As String
            Dim n As String = "Annotations_"
            Dim i As Integer = 0
            ' Names are compared ignoring case.
            While AnnotationExist(n & i.ToString)
                i += 1
            End While
            Return n & i.ToString

        End Function
        Function AnnotationExist(ByVal Calque As String) As Boolean
            For i = 0 To Count - 1
                If Me(i).mCalque.ToUpper = Calque.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function
        Public Sub SetParent(ByVal T As MyTraceGPS)
            Me.oP = T
            For i = 0 To Count - 1
                Me(i).SetParent(T)
            Next
        End Sub
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            For i = 0 To Count - 1
                Me(i).ChangeRapportObjectsNonMovable(R)
            Next
        End Sub
        Public Function IsMark(ByVal index As Integer) As Boolean
            For i = 0 To Count - 1
                If Me(i).IsMark(index) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function IsOnMark(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i = 0 To Count - 1
                If Me(i).IsOnMark(x, y) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Returns the hit from the first collection that reports one, so overlapping marks resolve
        ''' by list order.
        ''' </summary>
        Public Function GetMark(ByVal x As Integer, ByVal y As Integer) As MyAnnotation
            For i = 0 To Count - 1
                If Me(i).IsOnMark(x, y) Then
                    Return Me(i).GetMark(x, y)
                End If
            Next
            Return Nothing
        End Function
        Public Function GetMark(ByVal index As Integer) As MyAnnotation
            For i = 0 To Count - 1
                If Me(i).IsMark(index) Then
                    Return Me(i).Mark(index)
                End If
            Next
            Return Nothing
        End Function

        Public Sub Draw(ByVal g As Graphics, ByVal ProjDest As IProjection, ByVal GetReelFromPTPBox As Selrazo.Carte.Couches.Traces.MyAnnotation.GetReelCoordonneesFromPTPBox, ByVal GetPTPBoxFromReel As Selrazo.Carte.Couches.Traces.MyAnnotation.GetPTPBoxFromReelCoordonnees)
            For i = 0 To Count - 1
                Me(i).Draw(g, ProjDest, GetReelFromPTPBox, GetPTPBoxFromReel)
            Next
        End Sub
        ''' <summary>
        ''' Hides List.Remove. Nothing is removed while the trace, its parent or the parent's oC is
        ''' unset, and the layer key must match the one MyAnnotations.RedrawMarks builds.
        ''' </summary>
        Shadows Sub Remove(ByVal a As MyAnnotations)

            If Me.oP Is Nothing Then Return
            If oP.oParent Is Nothing Then Return
            If oP.oParent.oC Is Nothing Then Return
            Dim n As Integer = IndexOf(a)
            If n > -1 Then

                Dim NomTrace As String = oP.ID.ToUpper
                Dim NomCalque As String = ("TRACES".ToUpper & " " & NomTrace & " " & a.mCalque.ToUpper)
                If oP.oParent.oC.BmpListe.Contains(NomCalque) Then
                    oP.oParent.oC.BmpListe.Remove(NomCalque)
                End If
                RemoveAt(n)
            End If

        End Sub


        Friend Sub RedrawMarks()
            If Me.oP Is Nothing Then Return
            If oP.oParent Is Nothing Then Return
            If oP.oParent.oC Is Nothing Then Return
            For i = 0 To Count - 1
                Me(i).RedrawMarks()
            Next
        End Sub

        ''' <summary>
        ''' Clones go through Add, so names are reassigned from Annotations_0 in list order: a
        ''' single collection named Annotations_3 comes back as Annotations_0. SetParent then links
        ''' the copies to the same trace.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim o As New MyGroupeAnnotations()
            For i = 0 To Count - 1
                o.Add(Me(i).Clone)
            Next
            o.SetParent(oP)
            Return o
        End Function
    End Class

End Namespace
