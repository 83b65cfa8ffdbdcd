' Lets a caller read a table row by row through a named cursor, and keeps those cursors in a
' collection keyed by upper-cased name. A cursor's Position starts at row 1. Found tells whether a
' row remains, and Fetch returns that row and moves forward. Removing a cursor also closes its
' table and deletes the table's file.
Namespace Database

    ''' <summary>
    ''' Classe qui definie un curseur sur une table
    ''' </summary>
    Public Class MyCursor
        Private oDB As MyDatabase
        Public Name As String
        Public Ta As MyTable
        ''' <summary>
        ''' Rows are numbered from 1 to Ta.N. With N = 3, Fetch returns rows 1, 2 and 3, then
        ''' Nothing, and Found turns false once Position reaches 4.
        ''' </summary>
        Public Position As Integer = 1

        Public Sub New(ByVal Parent As MyDatabase, ByVal Nom As String, ByVal T As MyTable)
            oDB = Parent
            ' Upper-cased so that the collection's name lookups and keys line up.
            Name = Nom.ToUpper
            Ta = T
        End Sub

        Public Function Found() As Boolean
            If Position <= Ta.N Then Return True
            Return False
        End Function

        Public Function Fetch() As String()
            If Position <= Ta.N Then
                Fetch = Ta.RecupLigneTexte(Position)
                Position += 1
                Return Fetch
            End If
            Return Nothing
        End Function

    End Class

    Public Class MyCursors
        Inherits System.Collections.DictionaryBase


        Default Public Property Item(ByVal Name As String) As MyCursor
            Get
                Dim DE As DictionaryEntry
                Dim c As MyCursor
                For Each DE In Me
                    c = DE.Value
                    If c.Name.ToUpper = Name.ToUpper Then
                        Return c
                    End If
                Next DE
                Return Nothing
            End Get
            Set(ByVal Value As MyCursor)
                Dim DE As DictionaryEntry
                Dim c As MyCursor
                For Each DE In Me
                    c = DE.Value
                    If c.Name.ToUpper = Name.ToUpper Then
                        Dictionary(DE.Key) = Value
                        Exit For
                    End If
                Next DE
            End Set
        End Property

        Public Sub Add(ByVal Nom As String, ByVal C As MyCursor)
            ' The underlying hashtable rejects a second cursor with the same upper-cased name by
            ' throwing.
            Dictionary.Add(Nom.ToUpper, C)
        End Sub

        Public Sub Remove(ByVal Nom As String)
            If CursorExiste(Nom) Then
                Dim c As MyCursor = Item(Nom)
                ' The table is closed before its file is erased, and the entry is dropped from the
                ' dictionary last.
                c.Ta.CloseTable()
                c.Ta.EffaceFichier()
                Dictionary.Remove(Nom.ToUpper)
            End If
        End Sub

        Public Function CursorExiste(ByVal Name As String) As Boolean
            Dim DE As DictionaryEntry
            Dim c As MyCursor
            For Each DE In Dictionary
                c = DE.Value
                If c.Name.ToUpper = Name.ToUpper Then
                    Return True
                End If
            Next DE
            Return False
        End Function

    End Class

End Namespace
