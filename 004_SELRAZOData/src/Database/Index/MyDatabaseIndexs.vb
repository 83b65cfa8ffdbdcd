' Keeps the database's index definitions in a dictionary keyed by index ID and persists them in a
' system file in the database folder. The constructor loads that file through Open, grouping its
' one-row-per-column records into index objects. Add and the item setters change only the
' in-memory set. Remove and ClearIndex rewrite the file through SaveSystemFile, which then signals
' a change on the parent database. Every method relies on the parent reference, which supplies the
' file path, the table lookup and the error and change notifications.
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config
Imports Selrazo.Parseur

Imports System.Collections

Namespace Database.Index
Public Class MyDatabaseIndexs
    Inherits DictionaryBase

    ''' <summary>
    ''' Parent database; must be set before loading because FichierINDEX and the table check in
    ''' OpenDatabaseIndex read it.
    ''' </summary>
    Private oDB As MyDatabase
    Default Property Item(ByVal ID As Integer) As MyDatabaseIndex
        Get
            ' A missing ID leaves the result as Nothing instead of raising an exception, and so
            ' does a stored value of another type.
            Try
                Item = CType(Me.Dictionary.Item(ID), MyDatabaseIndex)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal value As MyDatabaseIndex)
            Me.Dictionary.Item(ID) = value
        End Set
    End Property
    ''' <summary>
    ''' Linear search that compares key names in upper case, so "inx_a_1" finds "INX_A_1"; it
    ''' returns Nothing when no index matches.
    ''' </summary>
    Default Property Item(ByVal KeyName As String) As MyDatabaseIndex
        Get
            Dim OneEntry As DictionaryEntry
            Dim P As MyDatabaseIndex
            For Each OneEntry In Me.Dictionary
                P = Me.Item(OneEntry.Key)
                If P.KeyName.ToUpper = KeyName.ToUpper Then Return P
            Next
        End Get
        Set(ByVal value As MyDatabaseIndex)
            Dim OneEntry As DictionaryEntry
            Dim P As MyDatabaseIndex
            ' Replaces the first index whose key name matches case-insensitively; when none
            ' matches, the value is not added.
            For Each OneEntry In Me.Dictionary
                P = Me.Item(OneEntry.Key)
                If P.KeyName.ToUpper = KeyName.ToUpper Then
                    Me.Dictionary.Item(OneEntry.Key) = value
                    Exit Property
                End If
            Next
        End Set
    End Property


    ''' <summary>
    ''' Adds without saving the system file; the dictionary's Add throws if the ID is already
    ''' present.
    ''' </summary>
    Public Sub Add(ByVal ID As Integer, ByVal P As MyDatabaseIndex)
        Me.Dictionary.Add(ID, P)
    End Sub

    Public Sub Add(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal ID As Integer, ByVal TABLE_ID As Integer, ByVal ColumnIDs As ArrayList, ByVal TOrder As MyOrderValueArray, ByVal IsUnique As Boolean)
        Dim P As New MyDatabaseIndex(Parent, KeyName, ID, TABLE_ID, ColumnIDs, TOrder, IsUnique)
        Me.Dictionary.Add(ID, P)
    End Sub


    ''' <summary>
    ''' Counts n up from 1 until INX_&lt;TABLE&gt;_&lt;n&gt; is unused, case-insensitively; for
    ''' table "clients" with INX_CLIENTS_1 and INX_CLIENTS_2 taken, it returns INX_CLIENTS_3.
    ''' </summary>
    Public Function GetFreeKeyName(ByVal TableName As String) As String
        Dim CompteTest As Integer = 1
        While KeyNameExiste("INX_" & TableName.ToUpper & "_" & CompteTest.ToString)
            CompteTest = CompteTest + 1
        End While
        Return "INX_" & TableName.ToUpper & "_" & CompteTest.ToString
    End Function
    Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
        Dim OneEntry As DictionaryEntry
        Dim P As MyDatabaseIndex
        For Each OneEntry In Me.Dictionary
            P = Me.Item(OneEntry.Key)
            If P.KeyName.ToUpper = KeyName.ToUpper Then Return True
        Next
        Return False
    End Function
    Public Function KeyExiste(ByVal ID As Integer) As Boolean
        Return Me.Dictionary.Contains(ID)
    End Function
    Public Sub Remove(ByVal ID As Integer)
        If Dictionary.Contains(ID) Then
            Dim oIndex As MyDatabaseIndex
            oIndex = Me.Item(ID)
            ' The index file is closed before it is deleted so an open handle cannot block the
            ' delete. A failed delete is ignored, and the entry is still removed and the system
            ' file rewritten.
            If IO.File.Exists(oIndex.FichierINDEX) Then
                oIndex.CloseTableIndex()
                Try
                    IO.File.Delete(oIndex.FichierINDEX)
                Catch ex As Exception

                End Try
            End If
            Me.Dictionary.Remove(ID)
            SaveSystemFile()
        End If
    End Sub
    ''' <summary>
    ''' Returns the smallest positive ID not in use, scanning upward from 1; with IDs 1, 2 and 4
    ''' taken it returns 3.
    ''' </summary>
    Public Function GetFreeID() As Integer
        Dim TrouveID As Boolean = False
        Dim ID As Integer = 1
        While TrouveID = False
            If Dictionary.Contains(ID) = False Then
                Return ID
            Else
                ID = ID + 1
            End If
        End While
        Return -1
    End Function
    ''' <summary>
    ''' Copies the index objects out, sorts them with the given comparer and returns them as a new
    ''' list; the dictionary itself is not reordered.
    ''' </summary>
    Public Function toArray(ByVal Comparer As IComparer) As ArrayList
        Dim AL As New ArrayList
        Dim OneEntry As DictionaryEntry
        For Each OneEntry In Me
            AL.Add(OneEntry.Value)
        Next
        AL.Sort(Comparer)

        Dim NAL As New ArrayList
        Dim j As Integer
        For j = 0 To AL.Count - 1
            NAL.Add(AL(j))
        Next
        Return NAL
    End Function
    Public Function toArray() As ArrayList
        Return toArray(New MyDatabaseIndexComparer)
    End Function


    Public Sub Open()
        OpenDatabaseIndex()
    End Sub
    ''' <summary>
    ''' The system file holds one row per indexed column: ID, key name, table ID, column ID, order
    ''' and an optional unique flag. Consecutive rows with the same key name form one index, whose
    ''' ID, table and unique flag come from the group's first row.
    ''' </summary>
    Private Sub OpenDatabaseIndex()

        ' Clearing first makes a reload replace the set instead of merging into it.
        Me.Clear()

        Dim table As New MyTable
        table.Fichier = Me.FichierINDEX()
        Dim oLigne() As String
        Dim i As Integer

        Dim Key As String
        Dim Key1, OI0 As String
        Dim OI1, OC1, OIdTable As String
        Dim IsUnique2 As Boolean
        Dim IsUnique As Boolean
        Dim Etat As String
        Dim AOColumnID As ArrayList
        Dim OK As MyOrderValueArray
        Dim Order_ As String
        Dim IDColumn As String
        Try
            Key1 = ""
            OI0 = ""
            OIdTable = ""

            AOColumnID = New ArrayList
            OK = New MyOrderValueArray
            For i = 1 To table.N
                oLigne = table.RecupLigneTexte(i)
                OI1 = oLigne(0) 'ID
                Key = oLigne(1) 'Key
                IDColumn = oLigne(2) 'TableID
                ' Rows with five fields or fewer are treated as unique.
                If oLigne.Length > 5 Then
                    Etat = oLigne(5)
                    If Etat = "1" Then IsUnique2 = True Else IsUnique2 = False
                Else
                    Etat = "1"
                    IsUnique2 = True
                End If
                OC1 = oLigne(3) 'ColumnID
                Order_ = oLigne(4)

                ' Rows with a non-numeric table or column ID or an empty key name are reported and
                ' skipped. So are rows whose ID belongs to an index already stored during this
                ' load and rows naming a table the database lacks.
                If IsNumeric(IDColumn) And IsNumeric(OC1) And Key <> "" Then
                    If Not Dictionary.Contains(CInt(OI1)) Then
                        If oDB.Contains(CInt(IDColumn)) Then
                            ' A new key name closes the pending group, which is stored as an
                            ' index, and this row starts the next group. Example: rows (5,
                            ' INX_A_1, column 1), (5, INX_A_1, column 2), (6, INX_B_1, column 1)
                            ' give index 5 on columns 1 and 2 when the third row arrives, then
                            ' index 6 after the loop.
                            If Key <> Key1 And Key1 <> "" Then
                                Dim o As MyDatabaseIndex
                                o = New MyDatabaseIndex(oDB, Key1, CInt(OI0), CInt(OIdTable), AOColumnID, OK, IsUnique)
                                Dictionary.Add(CInt(OI0), o)
                                AOColumnID = New ArrayList
                                OK = New MyOrderValueArray
                                Key1 = Key
                                OI0 = OI1
                                OIdTable = IDColumn
                                IsUnique = IsUnique2
                                AOColumnID.Add(CInt(OC1))
                                OK.Add(CInt(Order_))
                            Else
                                If Key1 = "" Then
                                    Key1 = Key
                                    OI0 = OI1
                                    OIdTable = IDColumn
                                    IsUnique = IsUnique2
                                    AOColumnID.Add(CInt(OC1))
                                    OK.Add(CInt(Order_))
                                Else
                                    AOColumnID.Add(CInt(OC1))
                                    OK.Add(CInt(Order_))
                                End If
                            End If
                        Else
                            Me.onMessageErreur("Problème dans la table système INDEX: Ligne " & i.ToString & ", TABLE_ID = " & IDColumn & " est introuvable.")
                        End If
                    Else
                        Me.onMessageErreur("Problème dans la table système INDEX: Ligne " & i.ToString & ", ID = " & IDColumn & " Key = " & Key & " en doublon")
                    End If
                Else
                    Me.onMessageErreur("Problème dans la table système INDEX: Ligne " & i.ToString & ", ID = " & IDColumn)
                End If
            Next
            ' The last group has no following key change, so it is stored here.
            If AOColumnID.Count > 0 Then
                Dim o As MyDatabaseIndex
                o = New MyDatabaseIndex(oDB, Key1, CInt(OI0), CInt(OIdTable), AOColumnID, OK, IsUnique)
                Dictionary.Add(CInt(OI0), o)
            End If
        Catch ex As Exception

        End Try
        ' Any exception ends the load early but keeps the indexes already added; the table is
        ' closed in both cases.
        table.CloseTable()
    End Sub
    Public Sub ClearIndex(ByVal TABLE_ID As Integer)
        Dim AL As New ArrayList
        Dim OneEntry As DictionaryEntry
        Dim Index As MyDatabaseIndex
        ' Keys are collected first and removed afterwards, since removing entries while
        ' enumerating the dictionary would break the enumeration. Each removal rewrites the system
        ' file.
        For Each OneEntry In Me
            Index = OneEntry.Value
            If Index.TABLE_ID = TABLE_ID Then
                AL.Add(OneEntry.Key)
            End If
        Next
        Dim i As Integer
        For i = 0 To AL.Count - 1
            Me.Remove(CInt(AL(i)))
        Next
    End Sub
    Public ReadOnly Property FichierINDEX() As String
        Get
            Return oDB.Path & "\" & "SelrazoDB.Index.selrazo"
        End Get
    End Property
    Public Sub SaveSystemFile()
        Dim Table As New MyTable

        ' Rows go to a temporary file that replaces the real file only once the write has
        ' completed.
        Table.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Index", ".selrazo")
        Dim Variables As MyVariables = GetStructure()
        Table.InitTab(Variables)

        Try
            Dim AL As ArrayList
            ' One buffer is reused for every row: fields 0, 1, 2 and 5 stay the same within an
            ' index while 3 and 4 change per column, in the positions defined by GetStructure.
            Dim Valeurs(5) As String
            AL = Me.toArray(New MyIDatabaseComparer)
            Dim i As Integer
            Dim Index As MyDatabaseIndex
            For i = 0 To AL.Count - 1
                Index = CType(AL(i), MyDatabaseIndex)

                Valeurs(0) = Index.ID_OBJECT.ToString
                Valeurs(1) = Index.KeyName
                Valeurs(2) = Index.TABLE_ID.ToString
                If Index.IsUnique Then
                    Valeurs(5) = "1"
                Else
                    Valeurs(5) = "0"
                End If
                Dim j As Integer
                For j = 0 To Index.ColumnIDs.Count - 1
                    Valeurs(3) = Index.ColumnIDs(j).ToString
                    ' CByte needs the order to lie between 0 and 255; a value outside that range
                    ' throws and sends the save to the error branch.
                    Valeurs(4) = CByte(CType(Index.Orders(j), Integer)).ToString
                    Variables.SetValues(Valeurs)
                    Table.RempliTab(Variables, False)
                Next
            Next
            Table.RempliFin()
            Table.CloseTable()
            System.IO.File.Copy(Table.Fichier, FichierINDEX, True)
            System.IO.File.Delete(Table.Fichier)
            oDB.onChange()
        Catch ex As Exception
            ' On failure the temporary file is closed and deleted, and the problem is reported to
            ' the parent.
            Table.RempliFin()
            Table.CloseTable()
            System.IO.File.Delete(Table.Fichier)
            Me.onMessageErreur("Problème lors de l'enregistrement de la table système INDEX: " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Column layout of the system file. Its positions match those written by SaveSystemFile and
    ''' read by OpenDatabaseIndex; the key name column is 256 wide.
    ''' </summary>
    Public Shared Function GetStructure() As MyVariables
        Dim results As New MyVariables
        results.Add("ID", MyVariable.TypeDeVariable.Int32, "0", "")
        results.Add("KEY_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
        results.Add("TABLE_ID", MyVariable.TypeDeVariable.Int32, "0", "")
        results.Add("COLUMN_ID", MyVariable.TypeDeVariable.Int32, "0", "")
        results.Add("ORDER", MyVariable.TypeDeVariable.[Byte], "0", "")
        results.Add("UNIQUE", MyVariable.TypeDeVariable.[Boolean], "0", "")

        Return results
    End Function

    Friend Sub onMessageErreur(ByVal msg As String)
        oDB.onMessageErreur(msg)
    End Sub

    Friend Sub onChange()
        oDB.onChange()
    End Sub
    ''' <summary>
    ''' The set is loaded from disk during construction, so oDB is assigned first.
    ''' </summary>
    Public Sub New(ByVal Parent As MyDatabase)
        oDB = Parent
        Open()
    End Sub

End Class
End Namespace
