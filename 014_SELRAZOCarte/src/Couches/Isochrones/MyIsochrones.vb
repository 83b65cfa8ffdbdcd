' Holds an ordered, case-insensitive, ID-keyed collection of MyIsochrone items that belong to a
' parent MyCartes map set. SetXML rebuilds the list from "Isochrone" nodes, and SetXMLStyle then
' applies styles to the items already loaded, so the content must be read before the styles.
' GetXML writes the items back inside an "Isochrones" element. The parent reference oC is shared
' with every item and is used on removal to drop the item's cached bitmap entry. Duplicate IDs are
' refused by Add, so XML loading, cloning and user additions all go through that check.
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Carte.Couches.Isochrones
Imports Selrazo.Carte.Formes.Dessin.Isochrones
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Namespace Couches.Isochrones
<Serializable()> Partial Public Class MyIsochrones
    Inherits CollectionBase
    Implements ICloneable, IDisposable, ISerializable

    ''' <summary>
    ''' Parent map set, copied into each item's Oc; it is excluded from serialization, so it must be
    ''' set again after deserializing or cloning.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

    Public Sub New()
    End Sub

#Region "Héritages"
    ''' <summary>
    ''' Clears the list first, so the result holds only the nodes read here. A node whose Nom
    ''' repeats an earlier one, in any case, is dropped by Add.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Clear()
        Dim ItemC As XPathNodeIterator = It.Current.Select("Isochrone")
        While ItemC.MoveNext
            Dim Nom As String = ItemC.Current.GetAttribute("Nom", "")
            Dim Isoc As New MyIsochrone
            Isoc.ID = Nom
            ' The item gets its parent before it parses its own XML, so the parsing can already
            ' use the map set.
            Isoc.Oc = oC
            Isoc.SetXML(ItemC)
            Add(Isoc)
        End While
    End Sub

    ''' <summary>
    ''' Matches style nodes to items by position, not by ID. If there are fewer nodes than items,
    ''' each extra item copies its properties from the one before it, so with 3 items and 1 node,
    ''' items 1 and 2 both end up like item 0.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        Dim ItemC As XPathNodeIterator = It.Current.Select("Isochrone")
        For i As Integer = 0 To Count - 1
            Dim MyB As MyIsochrone = Me(i)
            If ItemC.MoveNext Then
                MyB.SetXMLStyle(ItemC)
            Else
                If i > 0 Then
                    MyB.GetProprietesFrom(Me(i - 1))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Indents with niveau tabs and gives each child one level deeper. An empty collection writes
    ''' no element at all, only the header when IsHeader is set.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sb As New Text.StringBuilder
        Dim tab As String = ""
        For i As Integer = 1 To niveau
            tab &= vbTab
        Next
        Dim tabn As String = tab & vbTab
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbNewLine)
            sb.Append(vbNewLine)
        End If
        If Count > 0 Then
            MyXML.SetBaliseOuvre(sb, niveau, "Isochrones")
            For Each Ch As MyIsochrone In Me
                sb.Append(Ch.GetXML(False, niveau + 1))
            Next
            MyXML.SetBaliseFerme(sb, niveau, "Isochrones")
        End If
        Return sb.ToString
    End Function

    Default Public Property Item(ByVal Index As Integer) As MyIsochrone
        Get
            ' An index out of range is caught, and the getter then returns Nothing instead of
            ' throwing.
            Try
                Return DirectCast(List.Item(Index), MyIsochrone)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal value As MyIsochrone)
            List.Item(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Lookup ignores case. If no item matches, the getter returns Nothing and the setter does
    ''' nothing.
    ''' </summary>
    Default Public Property Item(ByVal ID As String) As MyIsochrone
        Get
            For Each Dess As MyIsochrone In List
                If Dess.ID.ToUpper = ID.ToUpper Then
                    Return Dess
                End If
            Next
        End Get
        Set(ByVal Val As MyIsochrone)
            For i As Integer = 0 To List.Count - 1
                Dim Dess As MyIsochrone = DirectCast(List(i), MyIsochrone)
                If Dess.ID.ToUpper = ID.ToUpper Then
                    List(i) = Val
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' An item whose ID already exists, in any case, is ignored without any error.
    ''' </summary>
    Public Sub Add(ByVal Lig As MyIsochrone)
        If Not IsochroneExiste(Lig.ID) Then
            List.Add(Lig)
        End If
    End Sub


    Public Sub Remove(ByVal Index As Integer)
        If (Index >= 0 And Index < Me.Count) Then
            Try
                List.RemoveAt(Index)
            Catch ex As Exception
            End Try
        End If
    End Sub

    Public Sub Remove(ByVal Nom As String)
        If IsochroneExiste(Nom) Then
            ' The bitmap cache key is "ISOCHRONE " followed by the name in upper case, so "iso1"
            ' removes "ISOCHRONE ISO1".
            If oC IsNot Nothing AndAlso oC.ListeBMP.Contains("ISOCHRONE " & Nom.ToUpper) Then
                oC.ListeBMP.Remove("ISOCHRONE " & Nom.ToUpper)
            End If

            For i As Integer = 0 To List.Count - 1
                Dim Lig As MyIsochrone = DirectCast(List(i), MyIsochrone)
                If Nom.ToUpper = Lig.ID.ToUpper Then
                    Remove(i)
                    ' Stops after the first match, because removing an item shifts the later
                    ' indexes.
                    Exit For
                End If
            Next
        End If
    End Sub

#End Region


#Region "Propriétés"

    Public Sub SetParentCarte(ByVal Cs As MyCartes)
        oC = Cs
        For Each Dess As MyIsochrone In Me
            Dess.Oc = oC
        Next
    End Sub
#End Region

#Region "Fonctionnalités"

    Public Function IsochroneExiste(ByVal ID As String) As Boolean
        For Each Access As MyIsochrone In List
            If Access.ID.ToUpper = ID.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Tries suffixes from 1 upward and returns the first one that is free. With "Iso1" and "Iso2"
    ''' taken, the prefix "Iso" gives "Iso3".
    ''' </summary>
    Friend Function GetFreeID(ByVal Prefix As String) As String
        Dim i As Integer = 1
        While IsochroneExiste(Prefix & i.ToString)
            i += 1
        End While
        Return Prefix & i.ToString()
    End Function

    Public Function SetProprietes() As Boolean
        Dim D As New DessinIsochrones(Me)
        If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Interfaces : Clonable, Serialisable"

    ''' <summary>
    ''' Each item is cloned and added through Add, but the copy's oC is left unset.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim Lig As New MyIsochrones
        For i As Integer = 0 To List.Count - 1
            Lig.Add(DirectCast(Item(i).Clone, MyIsochrone))
        Next
        Return Lig
    End Function

#End Region

#Region "Serialisation"
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyIsochrone), True, False)
    End Sub

    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyIsochrone), True, False)
    End Sub
#End Region

#Region "IDisposable"

    ''' <summary>
    ''' Clearing the list is the only release step. The parent reference stays in place.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Clear()
    End Sub

#End Region

End Class
End Namespace
