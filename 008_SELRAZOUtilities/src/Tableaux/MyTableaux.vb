' Keeps the tables of one owner as a list with unique IDs. SetXML replaces the whole list from the
' Tableau children of a node. SetXMLStyle reads only the first Tableau child and copies its
' properties into every table. GetXML writes the list back inside a Tableaux element. Add links
' each table to this collection through oP and ignores a repeated ID. Removing by name also drops
' the table's bitmap from the owner oC, so SetParentCarte must come first; drawing and hit-testing
' go through the tables in list order.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Drawing
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Utilities.Serialisation
Imports System.Runtime.Serialization
Namespace Tableaux
<Serializable()> Public Class MyTableaux
    Inherits CollectionBase
    Implements ICloneable
    Implements ISerializable
    ''' <summary>
    ''' Owner holding BmpListe; not serialized, and Clone shares the same reference.
    ''' </summary>
    <NonSerializedAttribute()> Public oC As ITableauAble

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Clears first, then adds one table per Tableau child; because Add ignores repeated IDs, a
    ''' second table with the same Nom is parsed and then dropped.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim S As String
        Clear()

        Dim It2 As XPathNodeIterator

        It2 = It.Current.Select("Tableau")
        While It2.MoveNext
            S = It2.Current.GetAttribute("Nom", "")
            Dim Tab As New MyTableau
            Tab.ID = S
            Tab.SetXML(It2)
            Add(Tab)
        End While
        '--------------------------------------
    End Sub
    ''' <summary>
    ''' The parsed table only acts as a style template and is never added; without a Tableau child
    ''' nothing changes.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        Dim S As String


        Dim It2 As XPathNodeIterator


        It2 = It.Current.Select("Tableau")
        If It2.MoveNext Then
            S = It2.Current.GetAttribute("Nom", "")
            Dim Tab As New MyTableau
            Tab.ID = S
            Tab.SetXML(It2)


            For K As Integer = 0 To Count - 1
                Dim Ta As MyTableau = Me(K)
                Ta.GetProprietesFrom(Tab)
            Next
        End If
    End Sub
    ''' <summary>
    ''' An empty collection writes no Tableaux element at all, only the XML header when IsHeader is
    ''' set.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim S, T As String
        S = ""
        Dim Tab As String
        Tab = ""

        '-----------------Tags Tabulation------------------------------
        Dim Tabulation As String = ""
        Dim TabulationOnly As String = ""
        '-------------------------------------------------------------


        For K As Integer = 1 To niveau
            Tabulation &= vbTab
        Next
        TabulationOnly = Tabulation & vbTab

        '------------------------------------------------------
        ' On ecrit le Header XML
        '------------------------------------------------------
        If IsHeader Then S = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf

        If Me.Count > 0 Then
            S = S & Tabulation & "<Tableaux>" & vbCrLf
            For K As Integer = 0 To Count - 1
                Dim Ta As MyTableau = Me(K)
                S = S & Ta.GetXML(False, niveau + 1)
            Next
            S = S & Tabulation & "</Tableaux>" & vbCrLf
        End If

        Return S
    End Function

    ''' <summary>
    ''' Reading a bad index returns Nothing because the exception is swallowed; writing one still
    ''' throws from the underlying list.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyTableau
        Get
            Try
                Return CType(List.Item(Index), MyTableau)
            Catch ex As Exception

            End Try

            Return Nothing
        End Get
        Set(ByVal Value As MyTableau)
            List.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Reading returns the first table with that ID. Writing replaces every match, does nothing for
    ''' Nothing or for an unknown ID, and leaves the replacement's own ID and oP as they are.
    ''' </summary>
    Default Public Property Item(ByVal ID As String) As MyTableau
        Get
            For Each Tab As MyTableau In List
                If Tab.ID = ID Then
                    Return Tab
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MyTableau)
            If Value Is Nothing Then Return
            For K As Integer = 0 To List.Count - 1
                If CType(List(K), MyTableau).ID = ID Then
                    List(K) = Value
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' A table whose ID is already present is ignored without an error.
    ''' </summary>
    Public Sub Add(ByVal Lig As MyTableau)
        If Not TableauExiste(Lig.ID) Then

            Lig.oP = Me

            List.Add(Lig)
        End If
    End Sub
    ''' <summary>
    ''' An index outside 0 to Count-1 is ignored.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Index >= 0 And Index < Count Then
            Try
                List.RemoveAt(Index)
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' The ID match is case-sensitive while the bitmap key is upper-cased, so "Ventes" removes key
    ''' "TABLEAU VENTES". Exit For is required because removal shrinks the list the loop is
    ''' indexing.
    ''' </summary>
    Public Sub Remove(ByVal Nom As String)
        Dim T As MyTableau
        Dim I As Integer
        For I = 0 To List.Count - 1
            T = CType(Me.List(I), MyTableau)
            If Nom = T.ID Then

                If oC.BmpListe.Contains("TABLEAU " & Nom.ToUpper) Then
                    oC.BmpListe.Remove("TABLEAU " & Nom.ToUpper)
                End If

                Remove(I)
                Exit For
            End If
        Next
    End Sub
    Public Function TableauExiste(ByVal ID As String) As Boolean
        Dim Var As MyTableau
        For Each Var In List
            If Var.ID = ID Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Sub SetParentCarte(ByVal Cs As ITableauAble)
        oC = Cs
    End Sub
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        Dim Ta As MyTableau
        For Each Ta In List
            Ta.ChangeRapportObjectsNonMovable(R)
        Next
    End Sub
    ''' <summary>
    ''' Returns Prefix when it is free and not empty, otherwise the first free Prefix followed by a
    ''' number from 1: with "Tab" and "Tab1" taken, it returns "Tab2". An empty prefix always gets a
    ''' number.
    ''' </summary>
    Public Function GetFreeID(ByVal Prefix As String) As String
        Dim K As Integer
        If Not TableauExiste(Prefix) And Prefix <> "" Then Return Prefix
        K = 1
        While TableauExiste(Prefix & K.ToString)
            K = K + 1
        End While
        Return Prefix & K.ToString
    End Function

    ''' <summary>
    ''' Tables are drawn in list order, so a later table paints over an earlier one.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        Dim Tab As MyTableau
        For Each Tab In List
            Tab.Draw(g)
        Next
    End Sub
    ''' <summary>
    ''' Returns the first table in list order that reports the point, or Nothing.
    ''' </summary>
    Public Function GetTableau(ByVal x As Integer, ByVal y As Integer) As MyTableau
        For Each T As MyTableau In List
            If T.IsOnTableau(x, y) Then
                Return T
            End If
        Next
        Return Nothing
    End Function
    Public Function IsOnTableau(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each T As MyTableau In List
            If T.IsOnTableau(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Matches by reference, not by ID.
    ''' </summary>
    Function IndexOf(ByVal R As MyTableau) As Integer
        For K As Integer = 0 To List.Count - 1
            If Me(K) Is R Then
                Return K
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The clones go back through Add, so each clone's oP points to the new collection.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim Ta As New MyTableaux
        Ta.oC = Me.oC
        For Each T As MyTableau In List
            Ta.Add(CType(T.Clone(), MyTableau))
        Next
        Return Ta
    End Function
#Region "Serialisation"

    ''' <summary>
    ''' Internal constructor that actually does the work of deserialization
    ''' </summary>
    ''' <param name="info">Serialization info</param>
    ''' <param name="context">Streaming context</param>
    ''' <remarks>Note both parameters are by value, NOT by reference</remarks>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' Me.New() runs first, then MySerialiseur restores the fields using MyTableau as the
        ' element type.
        MySerialiseur.SetValues(Me, info, GetType(MyTableau), True, False)
    End Sub

    ''' <summary>
    ''' Implements the gettings the data for serializing the calling object
    ''' </summary>
    ''' <param name="info">Serialization info</param>
    ''' <param name="context">Streaming context</param>
    ''' <remarks>Note both parameters are by value, NOT by reference</remarks>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyTableau), True, False)
    End Sub
#End Region
End Class
End Namespace
