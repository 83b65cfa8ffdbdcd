' Holds MyRapportStatistique items in a CollectionBase list, reachable by position or by string
' ID, with Add keeping IDs unique and pointing each item's oP back to this collection.
' SetParentCarte stores the map set and the report owner, which the by-name Remove needs to clear
' a matching entry from oC.ListeBMP. The key prefix of that entry depends on the owner's
' TypeParent. Drawing, hit testing, cloning and disposal all walk the items in list order, and
' serialization is handed to MySerialiseur.
Imports System.Runtime.Serialization
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers

Namespace Couches.Rapports

    <Serializable()> Partial Public Class MyRapportStatistiques
        Inherits CollectionBase
        Implements ICloneable, IDisposable, ISerializable

        ''' <summary>
        ''' Map set whose ListeBMP is cleaned when a report is removed by name; it is set only by
        ''' SetParentCarte or copied by Clone.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes
        <NonSerialized()> <NonSerialisable()> Public oIR As IRapportable

        Public Sub New()
        End Sub

        Default Public Property Item(ByVal Index As Integer) As MyRapportStatistique
            Get
                ' Any failure in the lookup or cast, such as an index outside 0 to Count - 1,
                ' makes the getter return Nothing instead of throwing.
                Dim res As MyRapportStatistique = Nothing
                Try
                    res = CType(Me.List(Index), MyRapportStatistique)
                Catch ex As Exception
                End Try
                Return res
            End Get
            Set(ByVal Value As MyRapportStatistique)
                ' Unlike Add, this setter neither checks for a duplicate ID nor sets the new
                ' item's oP.
                Me.List(Index) = Value
            End Set
        End Property

        Default Public Property Item(ByVal ID As String) As MyRapportStatistique
            Get
                ' Linear search on exact, case-sensitive ID, so the first match wins; Nothing
                ' means no item has that ID.
                For Each i As MyRapportStatistique In Me.List
                    If i.ID = ID Then
                        Return CType(i, MyRapportStatistique)
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyRapportStatistique)
                For Each i As MyRapportStatistique In Me.List
                    If i.ID = ID Then
                        ' The replacement keeps the old item's position; if no ID matches, nothing
                        ' changes.
                        Me.List(Me.List.IndexOf(i)) = Value
                        Exit For
                    End If
                Next
            End Set
        End Property

        Public Sub Add(ByVal Lig As MyRapportStatistique)
            ' A duplicate ID is dropped silently, so callers that need to know should check
            ' RapportExiste first.
            If Me.RapportExiste(Lig.ID) = False Then
                Lig.oP = Me
                MyBase.List.Add(Lig)
            End If
        End Sub

        Sub Remove(ByVal Index As Integer)
            ' Indices outside the list are ignored rather than raising an error.
            If Index >= 0 And Index < Me.Count Then
                Try
                    MyBase.List.RemoveAt(Index)
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' The ID match is exact but the ListeBMP key uses the upper-cased name: for example, Nom
        ''' "a1" under a Carte owner removes "RAPPORT STATISTIQUE A1". Without oIR, the ListeBMP
        ''' entry is left in place.
        ''' </summary>
        Sub Remove(ByVal Nom As String)
            For i As Integer = 0 To Me.List.Count - 1
                Dim R As MyRapportStatistique = CType(Me.List.Item(i), MyRapportStatistique)
                If Nom = R.ID Then
                    If oIR IsNot Nothing Then
                        Select Case oIR.TypeParent
                            Case Fonctions.TypeDeParent.Carte
                                If oC.ListeBMP.Contains("RAPPORT STATISTIQUE " + Nom.ToUpper) Then
                                    oC.ListeBMP.Remove("RAPPORT STATISTIQUE " + Nom.ToUpper)
                                End If
                            Case Fonctions.TypeDeParent.Flux
                                If oC.ListeBMP.Contains("RAPPORT STAT DES FLUX " + Nom.ToUpper) Then
                                    oC.ListeBMP.Remove("RAPPORT STAT DES FLUX " + Nom.ToUpper)
                                End If
                            Case Fonctions.TypeDeParent.Point
                                If oC.ListeBMP.Contains("RAPPORT STAT DES POINTS " + Nom.ToUpper) Then
                                    oC.ListeBMP.Remove("RAPPORT STAT DES POINTS " + Nom.ToUpper)
                                End If
                            Case Fonctions.TypeDeParent.Polygone
                                If oC.ListeBMP.Contains("RAPPORT STAT DES POLYGONES " + Nom.ToUpper) Then
                                    oC.ListeBMP.Remove("RAPPORT STAT DES POLYGONES " + Nom.ToUpper)
                                End If
                            Case Fonctions.TypeDeParent.Reseau
                                If oC.ListeBMP.Contains("RAPPORT STAT DES RESEAUX " + Nom.ToUpper) Then
                                    oC.ListeBMP.Remove("RAPPORT STAT DES RESEAUX " + Nom.ToUpper)
                                End If
                        End Select
                    End If
                    ' Leaves the loop as soon as the item is gone, because the list has shrunk and
                    ' the loop bound is now stale.
                    Me.Remove(i)
                    Exit For
                End If
            Next
        End Sub

        Public Function RapportExiste(ByVal ID As String) As Boolean
            For Each R As MyRapportStatistique In Me.List
                If R.ID = ID Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Overloads Sub SetParentCarte(ByVal Cs As MyCartes, ByVal IR As IRapportable)
            oC = Cs
            oIR = IR
        End Sub

        ''' <summary>
        ''' Returns the smallest free number after the prefix: with R1 and R3 present,
        ''' GetFreeID("R") tests R1, then R2, and returns "R2".
        ''' </summary>
        Friend Function GetFreeID(ByVal Prefix As String) As String
            Dim i As Integer = 1
            While Me.RapportExiste(Prefix + i.ToString)
                i += 1
            End While
            Return Prefix + i.ToString
        End Function

        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim r As MyRapportStatistique
            ' Items are painted in list order, so later reports are drawn over earlier ones.
            For Each r In Me.List
                r.Draw(g)
            Next
        End Sub

        Public Function GetRapport(ByVal x As Integer, ByVal y As Integer) As MyRapportStatistique
            Dim r As MyRapportStatistique
            ' The first hit in list order wins, which is the bottom-most report when several
            ' overlap.
            For Each r In Me.List
                If r.IsOnRapport(x, y) Then
                    Return r
                End If
            Next
            Return Nothing
        End Function

        Public Function IndexOf(ByVal R As MyRapportStatistique) As Integer
            For i As Integer = 0 To Me.List.Count - 1
                ' Compares by reference rather than by ID, so an equal copy is not found and the
                ' result is -1.
                If Me(i) Is R Then
                    Return i
                End If
            Next
            Return -1
        End Function

#Region "IDisposable Support"

        Public Sub Dispose() Implements IDisposable.Dispose
            Dim C As MyRapportStatistique
            ' Items are disposed but stay in the list.
            For Each C In List
                C.Dispose()
            Next
        End Sub

#End Region

#Region "ICloneable Support"

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The map set and owner references are shared with the copy, while each item is
            ' cloned. Adding the clones through Add makes their oP point to the new collection.
            Dim tmp As New MyRapportStatistiques
            tmp.oC = Me.oC
            tmp.oIR = Me.oIR
            Dim i As MyRapportStatistique
            For Each i In Me.List
                tmp.Add(CType(i.Clone, MyRapportStatistique))
            Next
            Return tmp
        End Function

#End Region

#Region "ISerializable Support"

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyClass.New()
            ' The collection contents are rebuilt from the stored values by MySerialiseur, with
            ' MyRapportStatistique given as the item type.
            MySerialiseur.SetValues(Me, info, GetType(MyRapportStatistique), True, False)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyRapportStatistique), True, False)
        End Sub

#End Region

    End Class

End Namespace
