' Keeps the foreign keys of a database in a dictionary keyed by object ID, loaded from and saved
' to a system file in the database folder. Creating the collection reads that file at once,
' regrouping records that hold one column each into keys. The read then runs CheckAllForeigns,
' which checks each table and rewrites the file, so opening also saves. Changes made through Add,
' Remove or ClearForeign stay in memory until SaveSystemFile writes a temporary file and copies it
' over the system file. Problems found in the file's rows, and failed saves, are reported to the
' parent database as messages.
Imports Selrazo.Config
Imports Selrazo.Matrice
Imports Selrazo.Parseur

Imports System.IO

Imports MySql.Data.MySqlClient

Namespace Database
Public Class MyForeignKeys
    Inherits DictionaryBase

    Dim oDB As MyDatabase

    Public Sub New(Parent As MyDatabase)
        oDB = Parent
        Open()
    End Sub

    ''' <summary>
    ''' Returns Nothing for an ID that is absent instead of failing.
    ''' </summary>
    Default Public Property Item(ID As Integer) As MyForeignKey
        Get
            Try
                Return Me.Dictionary.Item(ID)
            Catch ex As Exception
            End Try

            Return Nothing

        End Get
        Set(ByVal value As MyForeignKey)
            Me.Dictionary.Item(ID) = value
        End Set
    End Property
    ''' <summary>
    ''' Scans the whole dictionary comparing upper-cased names and returns the first match, or
    ''' Nothing.
    ''' </summary>
    Default Public Property Item(KeyName As String) As MyForeignKey
        Get
            For Each DictionaryEntry As DictionaryEntry In Me.Dictionary

                Dim F As MyForeignKey = Me.Item(DictionaryEntry.Key)
                If F.KeyName.ToUpper = KeyName.ToUpper Then
                    Return F
                End If

            Next
            Return Nothing
        End Get
        Set(ByVal value As MyForeignKey)
            For Each DictionaryEntry As DictionaryEntry In Me.Dictionary

                Dim F As MyForeignKey = Me.Item(DictionaryEntry.Key)
                If F.KeyName.ToUpper = KeyName.ToUpper Then
                    F = value
                End If

            Next
        End Set
    End Property

    ''' <summary>
    ''' Dictionary.Add throws when the ID is already present.
    ''' </summary>
    Public Sub Add(ID As Integer, P As MyForeignKey)
        Dictionary.Add(ID, P)
    End Sub
    ''' <summary>
    ''' Does nothing when the name is already taken, matched without regard to case; otherwise the
    ''' new key gets the lowest free ID.
    ''' </summary>
    Public Sub Add(Parent As MyDatabase, KeyName As String, Table_ID As Integer, ColumnIDs As ArrayList, Table_ID_REF As Integer)
        If Not KeyNameExiste(KeyName) Then
            If IsValideForeignKeyKey(Table_ID, ColumnIDs, Table_ID_REF) Then
                Dim P As New MyForeignKey(Parent, GetFreeID(), KeyName, Table_ID, ColumnIDs, Table_ID_REF)
                Dictionary.Add(P.ID_OBJECT, P)
            End If
        End If
    End Sub
    Public Function IsValideForeignKeyKey(Table_ID As Integer, ColumnIDs As ArrayList, Table_ID_REF As Integer) As Boolean
        '
        ' La validité n'est pas vérifié sous MYSQL
        '
        Return True
    End Function
    ''' <summary>
    ''' Counts up from 1 to the first unused name: for table orders with FK_ORDERS_1 already taken,
    ''' it returns FK_ORDERS_2.
    ''' </summary>
    Public Function GetFreeKeyName(TableName As String) As String
        Dim IXD As Integer = 1
        While KeyNameExiste("FK_" & TableName.ToUpper & "_" & IXD.ToString)
            IXD += 1
        End While

        Return "FK_" & TableName.ToUpper & "_" & IXD.ToString
    End Function
    Public Function KeyNameExiste(KeyName As String) As Boolean
        For Each DictionaryEntry As DictionaryEntry In Me.Dictionary
            Dim F As MyForeignKey = Me.Item(DictionaryEntry.Key)
            If F.KeyName.ToUpper = KeyName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function KeyExiste(ID_OBJECT As Integer) As Boolean
        Return Dictionary.Contains(ID_OBJECT)
    End Function
    ''' <summary>
    ''' Returns the smallest positive ID not in use, so gaps are reused: with IDs 1, 2 and 4
    ''' present, it returns 3.
    ''' </summary>
    Friend Function GetFreeID() As Integer
        Dim Res As Boolean = False
        Dim i As Integer = 1

        While Not Res
            If Not Dictionary.Contains(i) Then
                Return i
            End If

            i += 1
        End While

        Return -1
    End Function

    ''' <summary>
    ''' Removing an absent ID does nothing.
    ''' </summary>
    Public Sub Remove(ID As Integer)
        If (Dictionary.Contains(ID)) Then
            Dictionary.Remove(ID)
        End If
    End Sub

    ''' <summary>
    ''' Values are copied, sorted with the given comparer and copied again into the returned list,
    ''' so callers can reorder or change that list without touching the dictionary.
    ''' </summary>
    Public Function toArray(Comparer As System.Collections.IComparer) As System.Collections.ArrayList
        Dim P As System.Collections.ArrayList = New System.Collections.ArrayList
        Dim DictionnaryEntry As DictionaryEntry
        For Each DictionnaryEntry In Me
            P.Add(DictionnaryEntry.Value)
        Next

        P.Sort(Comparer)

        Dim P2 = New System.Collections.ArrayList
        For ixD As Integer = 0 To P.Count - 1
            P2.Add(P.Item(ixD))
        Next
        Return P2
    End Function
    Public Function toArray() As System.Collections.ArrayList
        ' The default order is by key name, without regard to case.
        Return toArray(New MyDatabaseForeignKeyComparer)
    End Function

    Public Sub Open()
        OpenDatabaseForeign()
    End Sub
    Private Sub OpenDatabaseForeign()
        ' Clearing first means a reopen rebuilds the collection from the file alone.
        Me.Clear()
        Dim TableF As New MyTable
        TableF.Fichier = FichierFOREIGN

        Try
            Dim Columns As New ArrayList
            Dim KEY_ID As String, KEY_NAME As String
            Dim TABLE_ID As String, TABLE_ID_REF As String, COLUMN_ID As String
            Dim ID_OBJECT As String, KEY_NAME_OBJECT As String
            Dim TABLE_ID_REF_OBJECT As String
            Dim ID_OBJECT_KEY As String
            Dim ID_OBJECT_TABLE As String
            '
            ' On lit la table systeme FOREIGN
            '
            For ixD As Integer = 1 To TableF.N
                ' Each row has its own handler, so a bad row is reported and reading goes on with
                ' the next one.
                Try
                Dim TR As String() = TableF.RecupLigneTexte(ixD)

                KEY_ID = TR(0)
                KEY_NAME = TR(1)
                TABLE_ID = TR(2)
                ' Field indexes follow GetStructure: index 3 is COLUMN_ID and index 4 is
                ' TABLE_ID_REF.
                TABLE_ID_REF = TR(4)
                COLUMN_ID = TR(3)
                If IsNumeric(TABLE_ID) And IsNumeric(TABLE_ID_REF) And IsNumeric(COLUMN_ID) And KEY_NAME <> "" Then
                    ' The duplicate test sees only keys already added, so the later rows of the
                    ' pending key, which share its ID, pass.
                    If Not Dictionary.Contains(CInt(KEY_ID)) Then
                        If Me.oDB.Contains(CInt(TABLE_ID)) Then

                            ' In VB an unset String equals an empty one, so the first valid row
                            ' falls through to the branch that starts the pending key.
                            If KEY_NAME <> ID_OBJECT_KEY And ID_OBJECT_KEY <> "" Then
                                Dim Key = New MyForeignKey(oDB, CInt(ID_OBJECT), ID_OBJECT_KEY, CInt(ID_OBJECT_TABLE), Columns, CInt(TABLE_ID_REF_OBJECT))
                                Me.Dictionary.Add(CInt(ID_OBJECT), Key)
                                Columns = New ArrayList
                                ID_OBJECT_KEY = KEY_NAME
                                ID_OBJECT = KEY_ID
                                ID_OBJECT_TABLE = TABLE_ID
                                TABLE_ID_REF_OBJECT = TABLE_ID_REF
                                Columns.Add(CInt(COLUMN_ID))
                            Else
                                If ID_OBJECT_KEY = "" Then
                                    ID_OBJECT_KEY = KEY_NAME
                                    ID_OBJECT = KEY_ID
                                    ID_OBJECT_TABLE = TABLE_ID
                                    TABLE_ID_REF_OBJECT = TABLE_ID_REF
                                    Columns.Add(CInt(COLUMN_ID))
                                Else
                                    Columns.Add(CInt(COLUMN_ID))
                                End If
                            End If


                        Else
                            Me.onMessageErreur("Problème dans la table système FOREIGN: Ligne " & ixD.ToString & ", TABLE_ID = " & TABLE_ID & " est introuvable.")
                        End If
                    Else
                        Me.onMessageErreur("Problème dans la table système FOREIGN: Ligne " & ixD.ToString & ", ID = " & TABLE_ID & " Key = " & KEY_NAME & " en doublon")
                    End If
                Else
                    Me.onMessageErreur("Problème dans la table système FOREIGN: Ligne " & ixD.ToString & ", ID = " & TABLE_ID)
                End If
                Catch exLigne As Exception
                    Me.onMessageErreur("Problème dans la table système FOREIGN: Ligne " & ixD.ToString & ", " & exLigne.Message)
                End Try

            Next
            ' Adds the last pending key, since no later row can trigger it.
            If Columns.Count > 0 Then
                Dim Key = New MyForeignKey(oDB, CInt(ID_OBJECT), ID_OBJECT_KEY, CInt(ID_OBJECT_TABLE), Columns, CInt(TABLE_ID_REF_OBJECT))
                Me.Dictionary.Add(CInt(ID_OBJECT), Key)
            End If
        Catch ex As Exception

        End Try
        TableF.CloseTable()

        ' The file is closed before CheckAllForeigns, which ends by rewriting it through
        ' SaveSystemFile.
        CheckAllForeigns()

    End Sub

    ''' <summary>
    ''' Only a table whose Table is loaded is looked at; a message naming the table and the key's
    ''' columns is sent for each key that table owns.
    ''' </summary>
    Public Sub CheckForeign(TABLE_ID As Integer, Save As Boolean)
        Dim DBT = Me.oDB.Item(TABLE_ID)

        If DBT IsNot Nothing Then
            If DBT.Table IsNot Nothing Then
                For Each DictionaryEntry As DictionaryEntry In Me
                    Dim K As MyForeignKey = CType(DictionaryEntry.Value, MyForeignKey)
                    If K.TableID = TABLE_ID Then
                        onMessageErreur("La table " & oDB.GetTableNameByID(TABLE_ID) & " comporte des doublons sur la clé : " & K.ToString)
                    End If
                Next
            End If
        End If
    End Sub
    Public Sub CheckAllForeigns()
        ' The database enumerates as entries keyed by table ID, which is the argument CheckForeign
        ' takes.
        For Each DictionaryEntry As DictionaryEntry In oDB
            CheckForeign(DictionaryEntry.Key, False)
        Next
        SaveSystemFile()
    End Sub

    Public Sub ClearForeign(TABLE_ID As Integer)
        ' Keys are collected first and removed afterwards, because a Hashtable cannot be changed
        ' while it is being enumerated. Keys on either side of the link, owning or referenced, are
        ' dropped, and the file is not saved here.
        Dim PK As New ArrayList
        For Each DictionaryEntry As DictionaryEntry In Me
            Dim K As MyForeignKey = CType(DictionaryEntry.Value, MyForeignKey)
            If K.TableID = TABLE_ID Or K.TableID_REF = TABLE_ID Then
                PK.Add(DictionaryEntry.Key)
            End If
        Next

        For ixD As Integer = 0 To PK.Count - 1
            Dictionary.Remove(PK.Item(ixD))
        Next
    End Sub

#Region "Fichier Foreign"
    ReadOnly Property FichierFOREIGN As String
        Get
            ' The system file sits in the folder given by the parent database's Path.
            Return oDB.Path & "\SelrazoDB.Foreign.selrazo"
        End Get
    End Property

    Public Sub SaveSystemFile() 'Enregistre le fichier foreign
        Dim TemTable As New MyTable
        ' Rows go to a temporary file first. The system file is only overwritten by the copy after
        ' every row is written; on failure the temporary file is deleted and the old system file
        ' is left untouched.
        TemTable.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Foreign", ".selrazo")
        Dim StrucP As MyVariables = GetStructure
        TemTable.InitTab(StrucP)
        Try
            ' One five-field buffer is reused. For each key, every field but COLUMN_ID stays set
            ' while one row per column is written, so a key's rows are adjacent, as
            ' OpenDatabaseForeign needs in order to regroup them.
            Dim Strs As String() = New String(4) {}
            Dim P As System.Collections.ArrayList = toArray(New MyIDatabaseComparer)
            For IxP As Integer = 0 To P.Count - 1
                Dim Key As MyForeignKey = CType(P.Item(IxP), MyForeignKey)
                Strs(0) = Key.ID_OBJECT.ToString
                Strs(1) = Key.KeyName
                Strs(2) = Key.TableID.ToString
                Strs(4) = Key.TableID_REF.ToString
                For i As Integer = 0 To Key.ColumnIDs.Count - 1
                    Strs(3) = Key.ColumnIDs(i).ToString()
                    StrucP.SetValues(Strs)
                    TemTable.RempliTab(StrucP, False)
                Next
            Next
            TemTable.RempliFin()
            TemTable.CloseTable()
            System.IO.File.Copy(TemTable.Fichier, FichierFOREIGN, True)
            System.IO.File.Delete(TemTable.Fichier)
            ' The parent database is notified only after a successful write.
            oDB.onChange()
        Catch ex As Exception
            TemTable.RempliFin()
            TemTable.CloseTable()
            System.IO.File.Delete(TemTable.Fichier)
            Me.onMessageErreur("Problème lors de l'enregistrement de la table système FOREIGN: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The column order here fixes the field indexes OpenDatabaseForeign reads: ID 0, KEY_NAME 1,
    ''' TABLE_ID 2, COLUMN_ID 3, TABLE_ID_REF 4.
    ''' </summary>
    Public Shared Function GetStructure() As MyVariables
        Dim M As New MyVariables

        M.Add("ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        M.Add("KEY_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
        M.Add("TABLE_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        M.Add("COLUMN_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        M.Add("TABLE_ID_REF", MyVariable.TypeDeVariable.Numeric, "0", "")

        Return M
    End Function
#End Region

    ''' <summary>
    ''' Messages from this collection go through the parent database.
    ''' </summary>
    Friend Sub onMessageErreur(msg As String)
        oDB.onMessageErreur(msg)
    End Sub
    Friend Sub onChange()
        oDB.onChange()
    End Sub
End Class
End Namespace
