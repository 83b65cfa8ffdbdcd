' Keeps the in-memory catalogue of all table and view columns for one database, keyed by column
' ID, and mirrors it to the COLUMNS system file under the database path. The constructor loads
' that file row by row and checks each row against the parent's tables and views. Bad rows are
' reported through the parent's error callback. It then reconciles the catalogue with each table's
' current variables and rewrites the file. Add, update and remove calls only edit the dictionary
' in memory. SaveSystemFile, called directly or through a Save flag, persists them: it writes rows
' in comparer order and drops columns whose table or view no longer exists.
Imports System.Collections
Imports System.IO
Imports Selrazo.Parseur

Namespace Database
''' <summary>
''' Orders tables by name while ignoring case, so names differing only in case compare equal.
''' </summary>
Public Class MyDatabaseTableComparer : Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer()
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
 Implements IComparer.Compare

        Dim CompareResult As Integer

        Dim a As MyDatabaseTable
        Dim b As MyDatabaseTable
        a = CType(x, MyDatabaseTable)
        b = CType(y, MyDatabaseTable)

        CompareResult = ObjectCompare.Compare(a.TableName, b.TableName)

        Return CompareResult

    End Function
End Class

''' <summary>
''' Columns use the same table, view and ordinal order as MyDatabaseColumnsComparer, and every other
''' object kind compares by ID_OBJECT. The branch is chosen from x alone, so when x is a column, y
''' is converted to a column as well.
''' </summary>
Public Class MyIDatabaseComparer : Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer()
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
 Implements IComparer.Compare

        Dim CompareResult As Integer

        Dim a As IDatabaseObject
        Dim b As IDatabaseObject
        a = CType(x, IDatabaseObject)
        b = CType(y, IDatabaseObject)

        If TypeOf (x) Is MyDatabaseColumn Then
            Dim ca As MyDatabaseColumn = x
            Dim cb As MyDatabaseColumn = y
            CompareResult = ObjectCompare.Compare(ca.TableID, cb.TableID)
            If (CompareResult = 0) And (ca.TableID = -1) Then
                CompareResult = ObjectCompare.Compare(ca.VueID, cb.VueID)
            End If
            If CompareResult = 0 Then
                CompareResult = ObjectCompare.Compare(ca.OrdinalPosition, cb.OrdinalPosition)
            End If
        Else
            CompareResult = ObjectCompare.Compare(a.ID_OBJECT, b.ID_OBJECT)
        End If

        Return CompareResult

    End Function
End Class

Public Class MyDatabaseColumns : Inherits DictionaryBase

    Private oDB As MyDatabase
    Public Sub New(ByVal Parent As MyDatabase)
        oDB = Parent
        ' Loading runs inside the constructor, so the parent's tables and views are consulted for
        ' the existence checks at this point.
        Open()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As MyDatabaseColumn
        Get
            ' Returns Nothing both for a missing ID and for any failure during the cast.
            Try
                Return CType(Dictionary.Item(Index), MyDatabaseColumn)
            Catch ex As Exception
                Return Nothing
            End Try
        End Get

        Set(ByVal value As MyDatabaseColumn)
            ' Errors while storing are ignored; assigning to an absent ID adds a new entry,
            ' because the underlying dictionary indexer adds a key that is not present.
            Try
                Dictionary.Item(Index) = value
            Catch ex As Exception

            End Try
        End Set
    End Property

    ''' <summary>
    ''' Finds a column by owner and 1-based ordinal position with a linear scan; pass -1 for the
    ''' owner kind that is not wanted. For each entry the table match is tried before the view
    ''' match, and the first hit in dictionary enumeration order wins.
    ''' </summary>
    Default Public Property Item(ByVal TABLE_ID As Integer, ByVal VUE_ID As Integer, ByVal OrdinalPosition As Integer) As MyDatabaseColumn
        Get
            For Each de As DictionaryEntry In Me
                Dim P As MyDatabaseColumn = CType(de.Value, MyDatabaseColumn)
                If TABLE_ID > -1 Then
                    If P.TableID = TABLE_ID And P.OrdinalPosition = OrdinalPosition Then
                        Return P
                    End If
                End If
                If VUE_ID > -1 Then
                    If P.VueID = VUE_ID And P.OrdinalPosition = OrdinalPosition Then
                        Return P
                    End If
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As MyDatabaseColumn)
            For Each de As DictionaryEntry In Me
                Dim P As MyDatabaseColumn = CType(de.Value, MyDatabaseColumn)
                If TABLE_ID > -1 Then
                    If P.TableID = TABLE_ID And P.OrdinalPosition = OrdinalPosition Then
                        ' The value replaces the entry under the matched column's key, and Exit
                        ' Property follows at once, so enumeration stops right after the
                        ' dictionary changes. If nothing matches, nothing is added.
                        Dictionary.Item(de.Key) = value
                        Exit Property
                    End If
                End If
                If VUE_ID > -1 Then
                    If P.VueID = VUE_ID And P.OrdinalPosition = OrdinalPosition Then
                        Dictionary.Item(de.Key) = value
                        Exit Property
                    End If
                End If
            Next
        End Set
    End Property

    Public Sub Add(ByVal ID As Integer, ByVal P As MyDatabaseColumn)
        ' Dictionary.Add throws if the ID is already a key.
        Dictionary.Add(ID, P)
    End Sub

    Public Sub Add(ByVal Parent As MyDatabase, ByVal ID As Integer,
                   ByVal TableID As Integer, ByVal VueID As Integer,
                   ByVal OrdinalPosition As Integer,
                   ByVal Var As MyVariable)
        Dim P As New MyDatabaseColumn(Parent, ID, TableID, VueID, OrdinalPosition, Var)
        Add(ID, P)
    End Sub

    ''' <summary>
    ''' Returns the columns sorted by table, view and ordinal position; this is the row order that
    ''' SaveSystemFile writes.
    ''' </summary>
    Public Function toArray() As ArrayList
        Dim MyArray As New ArrayList
        Dim DB As DictionaryEntry
        For Each DB In Me
            MyArray.Add(DB.Value)
        Next
        MyArray.Sort(New MyDatabaseColumnsComparer)
        Dim Ta As New ArrayList
        For i As Integer = 0 To MyArray.Count - 1
            Ta.Add(MyArray.Item(i))
        Next
        Return Ta
    End Function

    Public Sub Open()
        OpenDatabaseColumns()
    End Sub

    Private Sub OpenDatabaseColumns()
        ' Empties the dictionary first, so reopening replaces the catalogue instead of merging
        ' into it.
        Clear()

        Dim MD As New MyTable
        MD.Fichier = FichierCOLUMNS

        Dim COLUMN_ID As String
        Dim COLUMN_NAME As String
        Dim TABLE_ID As String
        Dim ORDINAL_POSITION As String
        Dim COLUMN_TYPE As String
        Dim VUE_ID As String
        Dim COLUMN_LENGTH As String
        Dim COLUMN_FORMAT As String
        Dim COLUMN_LABEL As String

            For i As Integer = 1 To MD.N
        ' Each row has its own Try, so an exception in one row is reported with its row number and
        ' the loop continues with the next row.
        Try
                ' Fields 0 to 4 are required; a shorter row raises an index error, which is caught
                ' and reported below.
                Dim Ts() As String = MD.RecupLigneTexte(i)
                COLUMN_ID = Ts(0)
                TABLE_ID = Ts(1)
                ORDINAL_POSITION = Ts(2)
                COLUMN_NAME = Ts(3)
                COLUMN_TYPE = Ts(4)
                ' Shorter rows get defaults: no view (-1), length 64, and empty format and label.
                VUE_ID = "-1"
                If Ts.Length > 5 Then VUE_ID = Ts(5)
                COLUMN_LENGTH = "64"
                If Ts.Length > 6 Then COLUMN_LENGTH = Ts(6)
                COLUMN_FORMAT = ""
                If Ts.Length > 7 Then COLUMN_FORMAT = Ts(7)
                COLUMN_LABEL = ""
                If Ts.Length > 8 Then COLUMN_LABEL = Ts(8)

                ' Type text N maps to Numeric and C maps to C; any other text is parsed
                ' case-insensitively as an enum member name, and anything unparsable falls back to
                ' C. For example, "int32" becomes Int32 and "xyz" becomes C.
                Dim TypeVar As MyVariable.TypeDeVariable = MyVariable.TypeDeVariable.C
                Try
                    If COLUMN_TYPE = "N" Then
                        TypeVar = MyVariable.TypeDeVariable.Numeric
                    ElseIf COLUMN_TYPE = "C" Then
                        TypeVar = MyVariable.TypeDeVariable.C
                    Else
                        TypeVar = CType([Enum].Parse(GetType(MyVariable.TypeDeVariable), COLUMN_TYPE, True), MyVariable.TypeDeVariable)
                    End If

                Catch ex As Exception
                    TypeVar = MyVariable.TypeDeVariable.C
                End Try

                ' A row is taken as a table column when TABLE_ID is numeric and not -1, and only
                ' otherwise as a view column; both cases need a numeric ID, ordinal and length and
                ' a non-empty name. For example, row 5,2,1,NAME,C,7 becomes a column of table 2,
                ' and its VUE_ID of 7 is replaced by -1.
                If IsNumeric(COLUMN_ID) And IsNumeric(TABLE_ID) And TABLE_ID <> "-1" And IsNumeric(ORDINAL_POSITION) And COLUMN_NAME <> "" And IsNumeric(COLUMN_LENGTH) Then
                    ' A duplicate ID keeps the first row loaded and reports each later one.
                    If Not Dictionary.Contains(CInt(COLUMN_ID)) Then
                        ' Existence is checked through the table name that the parent resolves
                        ' from the ID.
                        If oDB.TableExiste(oDB.GetTableNameByID(CInt(TABLE_ID))) Then
                            Dim P As New MyDatabaseColumn(oDB, CInt(COLUMN_ID), CInt(TABLE_ID), -1, CInt(ORDINAL_POSITION), COLUMN_NAME, TypeVar.ToString, CInt(COLUMN_LENGTH), COLUMN_FORMAT, COLUMN_LABEL)
                            Me.Dictionary.Add(CInt(COLUMN_ID), P)
                        Else
                            onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ", ID = " & COLUMN_ID & ". TABLE_ID = " & TABLE_ID & " est introuvable.")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ", ID = " & COLUMN_ID & " en doublon")
                    End If
                ElseIf IsNumeric(COLUMN_ID) And IsNumeric(VUE_ID) And VUE_ID <> "-1" And IsNumeric(ORDINAL_POSITION) And COLUMN_NAME <> "" And IsNumeric(COLUMN_LENGTH) Then
                    If Not Dictionary.Contains(CInt(COLUMN_ID)) Then
                        ' A view column is accepted only if the parent's views collection returns
                        ' an object for that view ID.
                        If oDB.Vues.Item(CInt(VUE_ID)) IsNot Nothing Then
                            Dim P As New MyDatabaseColumn(oDB, CInt(COLUMN_ID), -1, CInt(VUE_ID), CInt(ORDINAL_POSITION), COLUMN_NAME, TypeVar.ToString, CInt(COLUMN_LENGTH), COLUMN_FORMAT, COLUMN_LABEL)
                            Me.Dictionary.Add(CInt(COLUMN_ID), P)
                        Else
                            onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ", ID = " & COLUMN_ID & ". VUE_ID = " & VUE_ID & " est introuvable.")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ", ID = " & COLUMN_ID & " en doublon")
                    End If
                Else
                    onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ", ID = " & COLUMN_ID)
                End If
        Catch ex As Exception
            onMessageErreur("Problème dans la table système COLUMNS: Ligne " & i.ToString & ". " & ex.Message)
        End Try
            Next

        MD.CloseTable()
        ' CheckAllColumns adds or updates entries from each table's current variables and then
        ' rewrites the file, so every open also saves.
        CheckAllColumns()

    End Sub

    ''' <summary>
    ''' Matches are collected first and removed afterwards, because removing keys while enumerating
    ''' the dictionary would invalidate the enumerator. Passing -1 matches every view column, since
    ''' view columns carry TableID -1. Nothing is saved here.
    ''' </summary>
    Public Sub RemoveColumnsTable(ByVal TABLE_ID As Integer)
        Dim T As New ArrayList
        For Each de As DictionaryEntry In Me
            Dim P As MyDatabaseColumn = CType(de.Value, MyDatabaseColumn)
            If P.TableID = TABLE_ID Then
                T.Add(P)
            End If
        Next
        For i As Integer = 0 To T.Count - 1
            Dictionary.Remove(CType(T.Item(i), MyDatabaseColumn).ID)
        Next
    End Sub

    Public Sub RemoveColumnsVue(ByVal VUE_ID As Integer)
        Dim T As New ArrayList
        For Each de As DictionaryEntry In Me
            Dim P As MyDatabaseColumn = CType(de.Value, MyDatabaseColumn)
            If P.VueID = VUE_ID Then
                T.Add(P)
            End If
        Next
        For i As Integer = 0 To T.Count - 1
            Dictionary.Remove(CType(T.Item(i), MyDatabaseColumn).ID)
        Next
    End Sub

    ''' <summary>
    ''' Matches variables to columns by position: variable i updates the column at ordinal i+1, or a
    ''' new column is created with the smallest free ID. Existing columns beyond Vars.Count are left
    ''' alone. For example, with 3 variables and stored positions 1 to 5, positions 1 to 3 are
    ''' overwritten and 4 and 5 remain.
    ''' </summary>
    Public Sub AddColumnsTable(ByVal TABLE_ID As Integer, ByVal Vars As MyVariables, ByVal Save As Boolean)
        For i As Integer = 0 To Vars.Count - 1
            Dim V As MyVariable = Vars.Item(i)
            Dim C As MyDatabaseColumn = Me.Item(TABLE_ID, -1, i + 1)
            If C IsNot Nothing Then
                C.ColumnName = V.Nom
                C.ColumnType = V.mType.ToString
                C.ColumnLength = V.Longueur
                C.ColumnFormat = V.mFormat
                C.ColumnLabel = V.Label
            Else
                Dim ID As Integer = GetFreeID()
                C = New MyDatabaseColumn(oDB, ID, TABLE_ID, -1, i + 1, V)
                Me.Add(ID, C)
            End If
        Next
        If Save Then
            SaveSystemFile()
        End If
    End Sub

    ''' <summary>
    ''' Same reconciliation as AddColumnsTable, keyed by view ID, with new columns getting TableID
    ''' -1.
    ''' </summary>
    Public Sub AddColumnsVue(ByVal VUE_ID As Integer, ByVal Vars As MyVariables, ByVal Save As Boolean)
        For i As Integer = 0 To Vars.Count - 1
            Dim V As MyVariable = Vars.Item(i)
            Dim C As MyDatabaseColumn = Me.Item(-1, VUE_ID, i + 1)
            If C IsNot Nothing Then
                C.ColumnName = V.Nom
                C.ColumnType = V.mType.ToString
                C.ColumnLength = V.Longueur
                C.ColumnFormat = V.mFormat
                C.ColumnLabel = V.Label
            Else
                Dim ID As Integer = GetFreeID()
                C = New MyDatabaseColumn(oDB, ID, -1, VUE_ID, i + 1, V)
                Me.Add(ID, C)
            End If
        Next
        If Save Then
            SaveSystemFile()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the table ID is unknown or its table object is not loaded; otherwise it
    ''' syncs the columns from the table's variable attributes.
    ''' </summary>
    Public Sub CheckColumnsTable(ByVal TABLE_ID As Integer, ByVal Save As Boolean)
        Dim DT As MyDatabaseTable = oDB.Item(TABLE_ID)
        If DT Is Nothing Then Exit Sub
        If DT.Table Is Nothing Then Exit Sub
        Dim Vars As MyVariables = DT.Table.VariablesAttributs()
        AddColumnsTable(TABLE_ID, Vars, Save)
    End Sub

    Public Sub CheckAllColumns()
        ' Iterates the parent database as a dictionary keyed by table ID and syncs each table
        ' without saving, then saves once at the end.
        For Each de As DictionaryEntry In oDB
            CheckColumnsTable(CType(de.Key, Integer), False)
        Next
        SaveSystemFile()
    End Sub

    Public ReadOnly Property FichierCOLUMNS() As String
        Get
            ' The file sits directly in the database folder, joined to the path with a backslash.
            Return oDB.Path & "\SelrazoDB.Columns.selrazo"
        End Get
    End Property

    Friend Sub SaveSystemFile()
        Dim SelrazoSys As New MyTable
        ' Rows go to a new temporary file, which is copied over the real file only after every row
        ' is written; a failure leaves the previous file in place.
        SelrazoSys.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_Columns", ".selrazo")
        Dim Vars As MyVariables = GetStructure()
        SelrazoSys.InitTab(Vars)
        Try
            ' Nine slots, one per field of GetStructure in the same order; the same array is
            ' refilled for every row.
            Dim S(8) As String

            ' Looping over a sorted copy lets orphan columns be removed from the dictionary inside
            ' the loop.
            Dim T As ArrayList = toArray()
            For j As Integer = 0 To T.Count - 1
                Dim COLUMN As MyDatabaseColumn = CType(T.Item(j), MyDatabaseColumn)
                S(0) = COLUMN.ID.ToString
                S(1) = COLUMN.TableID.ToString
                S(2) = COLUMN.OrdinalPosition.ToString
                S(3) = COLUMN.ColumnName
                S(4) = COLUMN.ColumnType
                S(5) = COLUMN.VueID.ToString
                S(6) = COLUMN.ColumnLength.ToString
                S(7) = COLUMN.ColumnFormat
                S(8) = COLUMN.ColumnLabel
                ' A column is written if its TableID is a table key of the parent, or else if its
                ' VueID is a known view; otherwise it is removed from the catalogue and not
                ' written.
                If oDB.KeyExiste(COLUMN.TableID) Then
                    Vars.SetValues(S)
                    SelrazoSys.RempliTab(Vars, False)
                Else
                    If oDB.Vues.KeyExiste(COLUMN.VueID) Then
                        Vars.SetValues(S)
                        SelrazoSys.RempliTab(Vars, False)
                    Else
                        Me.Dictionary.Remove(COLUMN.ID)
                    End If
                End If
            Next

            SelrazoSys.RempliFin()
            SelrazoSys.CloseTable()
            File.Copy(SelrazoSys.Fichier, FichierCOLUMNS, True)
            File.Delete(SelrazoSys.Fichier)
            oDB.onChange()
        Catch ex As Exception
            ' On failure the temporary file is closed and deleted and the error is reported; the
            ' real file stays as it was and onChange is not raised. Orphans removed before the
            ' failure stay removed from memory.
            SelrazoSys.RempliFin()
            SelrazoSys.CloseTable()
            File.Delete(SelrazoSys.Fichier)
            onMessageErreur("Problème lors de l'enregistrement de la table système COLUMNS: " & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Field order here matches both the S array in SaveSystemFile and the Ts indexes read in
    ''' OpenDatabaseColumns.
    ''' </summary>
    Shared Function GetStructure() As MyVariables
        Dim Vars As New MyVariables

        Vars.Add("COLUMN_ID", MyVariable.TypeDeVariable.Int32, "0", "")
        Vars.Add("TABLE_ID", MyVariable.TypeDeVariable.Int32, "0", "")
        Vars.Add("ORDINAL_POSITION", MyVariable.TypeDeVariable.Int32, "0", "")
        Vars.Add("COLUMN_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
        Vars.Add("COLUMN_TYPE", MyVariable.TypeDeVariable.C, "", "", 20)
        Vars.Add("VUE_ID", MyVariable.TypeDeVariable.Int32, "0", "")
        Vars.Add("COLUMN_LENGTH", MyVariable.TypeDeVariable.Int32, "0", "")
        Vars.Add("COLUMN_FORMAT", MyVariable.TypeDeVariable.C, "", "", 20)
        Vars.Add("COLUMN_LABEL", MyVariable.TypeDeVariable.C, "", "", 256)

        Return Vars
    End Function

    ''' <summary>
    ''' Returns the smallest positive integer not yet used as a key; for keys 1, 2 and 4 it returns
    ''' 3.
    ''' </summary>
    Private Function GetFreeID() As Integer
        Dim ID As Integer = 1
        Dim Ok As Boolean = False
        Do Until Ok
            If Not Dictionary.Contains(ID) Then
                Return ID
            End If
            ID = ID + 1
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' Errors and change notifications are forwarded to the parent database.
    ''' </summary>
    Friend Sub onMessageErreur(ByVal msg As String)
        oDB.onMessageErreur(msg)
    End Sub

    Friend Sub onChange()
        oDB.onChange()
    End Sub

End Class
End Namespace
