' Keeps a database's primary keys in memory, keyed by table ID, and mirrors them to a system file
' with one KEY_NAME, TABLE_ID, COLUMN_ID row per key column. Construction loads that file and
' regroups consecutive rows into keys. It attaches each key to an index in the database's index
' collection, reports tables whose key shows problems, then rewrites the file from memory. Each
' MyPrimaryKey holds its table, its name and its 1-based column IDs, keeps a matching index
' through CreateOrModifyTableauIndex, and uses that index for duplicate and existence checks. Load
' and save errors are reported through the owning database rather than thrown.
Namespace Database
    Public Class MyPrimaryKeys
        Inherits System.Collections.DictionaryBase
        ''' <summary>
        ''' Owning database; it supplies the folder path, the table list, the index collection and
        ''' the error and change notifications.
        ''' </summary>
        Dim oDB As MyDatabase

        ''' <summary>
        ''' Loading happens in the constructor, so the parent must already expose its Path, its
        ''' tables and its Indexs collection.
        ''' </summary>
        Public Sub New(ByVal Parent As MyDatabase)
            oDB = Parent
            Open()
        End Sub

        ''' <summary>
        ''' Entries are keyed by table ID, so each table holds at most one primary key; any lookup
        ''' failure yields Nothing.
        ''' </summary>
        Public Overloads Property Item(ByVal TABLE_ID As Integer) As MyPrimaryKey
            Get
                Try
                    Return Dictionary.Item(TABLE_ID)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyPrimaryKey)
                Dictionary.Item(TABLE_ID) = Value
            End Set
        End Property
        ''' <summary>
        ''' Linear, case-insensitive search by key name; the getter returns Nothing when no key
        ''' matches, and the setter then does nothing.
        ''' </summary>
        Public Overloads Property Item(ByVal KeyName As String) As MyPrimaryKey
            Get
                Dim pk As MyPrimaryKey
                For Each de As DictionaryEntry In Dictionary
                    pk = Me.Item(de.Key)
                    If pk.KeyName.ToUpper = KeyName.ToUpper Then Return pk
                Next
            End Get
            Set(ByVal Value As MyPrimaryKey)
                Dim pk As MyPrimaryKey
                For Each de As DictionaryEntry In Dictionary
                    pk = Me.Item(de.Key)
                    If pk.KeyName.ToUpper = KeyName.ToUpper Then
                        Dictionary.Item(de.Key) = Value
                        Exit For
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Ajoute une clé primaire de la table nommée.
        ''' </summary>
        Public Overloads Sub Add(ByVal ID As Integer, ByVal P As MyPrimaryKey)
            ' Dictionary.Add raises an exception if the table ID is already present.
            Dictionary.Add(ID, P)
        End Sub
        ''' <summary>
        ''' A table that already has a key is left unchanged and no new key object is built;
        ''' otherwise the new key creates or rebinds its index before being stored.
        ''' </summary>
        Public Overloads Sub Add(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal ColumnIDs As ArrayList)
            If Not HasAlreadyPrimaryKey(Table_ID) Then
                Dim PK As New MyPrimaryKey(Parent, KeyName, Table_ID, ColumnIDs, True)
                Me.Add(Table_ID, PK)
            End If
        End Sub
        ''' <summary>
        ''' Scans the stored values by their TableID rather than testing the dictionary key, so it
        ''' also finds keys stored under a different ID.
        ''' </summary>
        Public Function HasAlreadyPrimaryKey(ByVal TABLE_ID As Integer) As Boolean
            Dim de As DictionaryEntry
            Dim pK As MyPrimaryKey
            For Each de In Me
                pK = de.Value
                If pK.TableID = TABLE_ID Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Case-insensitive probe for the first unused suffix: for table "client" with PK_CLIENT_1
        ''' taken, the loop tries 1, then 2, and returns PK_CLIENT_2.
        ''' </summary>
        Public Function GetFreeKeyName(ByVal TableName As String) As String
            Dim i As Integer = 1
            While KeyNameExiste("PK_" & TableName.ToUpper & "_" & i.ToString)
                i += 1
            End While
            Return "PK_" & TableName.ToUpper & "_" & i.ToString
        End Function
        ''' <summary>
        ''' Returns False when the loop finds no case-insensitive match.
        ''' </summary>
        Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
            Dim de As DictionaryEntry
            Dim pK As MyPrimaryKey
            For Each de In Dictionary
                pK = Me.Item(de.Key)
                If pK.KeyName.ToUpper = KeyName.ToUpper Then Return True
            Next
        End Function
        Public Function KeyExiste(ByVal TABLE_ID As Integer) As Boolean
            Return (Dictionary.Contains(TABLE_ID))
        End Function
        ''' <summary>
        ''' Also drops the key's index from the database, matched by the index's ID_OBJECT, so the
        ''' key must have an index attached; unknown IDs are ignored.
        ''' </summary>
        Public Overloads Sub Remove(ByVal ID As Integer)
            If Dictionary.Contains(ID) Then
                Dim pk As MyPrimaryKey = Me.Item(ID)
                If oDB.Indexs.KeyExiste(pk.IX.ID_OBJECT) Then oDB.Indexs.Remove(pk.IX.ID_OBJECT)

                Dictionary.Remove(ID)
            End If
        End Sub

        ''' <summary>
        ''' Returns the keys sorted by the comparer in a fresh list, so callers can change that list
        ''' without touching this collection.
        ''' </summary>
        Public Overloads Function toArray(ByVal Comparer As System.Collections.IComparer) As ArrayList
            Dim A As New ArrayList
            Dim de As DictionaryEntry
            For Each de In Me
                A.Add(de.Value)
            Next
            A.Sort(Comparer)

            Dim B As New ArrayList
            For i As Integer = 0 To A.Count - 1
                B.Add(A.Item(i))
            Next
            Return B
        End Function
        ''' <summary>
        ''' Default ordering, also used when writing the system file.
        ''' </summary>
        Public Overloads Function toArray() As ArrayList
            Return toArray(New MyIDatabaseComparer)
        End Function
#Region "Lecture de la Table Systeme PRIMARY"
        Public Sub Open()
            OpenDatabasePrimary()
        End Sub

        ''' <summary>
        ''' Rows are expected in key order: consecutive rows with the same KEY_NAME form one key,
        ''' and a group is stored only when the next name starts or the file ends.
        ''' </summary>
        Private Sub OpenDatabasePrimary()

            ' Reloading starts from an empty collection.
            Clear()

            Dim T As New MyTable
            T.Fichier = FichierPRIMARY
            Try
                Dim ColumnIDs As New ArrayList
                Dim Key As String
                Dim KEY_ID As String
                Dim COLUMN_ID As String

                Dim ID As String
                Dim TABLE_ID As String

                Dim I As Integer

                ' T.N is the row count, and rows are read starting at 1.
                For I = 1 To T.N
                    Try
                    Dim s() As String = T.RecupLigneTexte(I)
                    Key = s(0)
                    KEY_ID = s(1)
                    COLUMN_ID = s(2)
                    ' A row with a non-numeric table or column ID or an empty name is reported and
                    ' skipped, and so is any row that throws while being read.
                    If IsNumeric(KEY_ID) And IsNumeric(COLUMN_ID) And Not Key = "" Then
                        ' KEY_ID holds the table ID, and a table that already received a stored
                        ' key is reported as a duplicate. The group still being built is not yet
                        ' in the dictionary, so its own rows pass this test.
                        If Not Dictionary.Contains(CInt(KEY_ID)) Then
                            If oDB.Contains(CInt(KEY_ID)) Then
                                ' Trace: rows (PK_A_1,3,1), (PK_A_1,3,2), (PK_B_1,5,1) first give
                                ' ID=PK_A_1, TABLE_ID=3 and columns [1], then columns [1,2]. The
                                ' third row stores PK_A_1 for table 3 and opens PK_B_1 with [1].
                                If Not Key = ID And Not ID = "" Then
                                    ' TABLE_ID is still text here and is converted to Integer for
                                    ' the Add call, which builds the key's index straight away.
                                    Me.Add(oDB, ID, TABLE_ID, ColumnIDs)
                                    ' A new list is needed because the stored key keeps the
                                    ' previous list object.
                                    ColumnIDs = New ArrayList
                                    ID = Key
                                    TABLE_ID = KEY_ID
                                    ColumnIDs.Add(CInt(COLUMN_ID))
                                ElseIf ID = "" Then
                                    ID = Key
                                    TABLE_ID = KEY_ID
                                    ColumnIDs.Add(CInt(COLUMN_ID))
                                Else
                                    ColumnIDs.Add(CInt(COLUMN_ID))
                                End If
                            Else
                                Me.onMessageErreur("Problème dans la table système PRIMARY: Ligne " & I.ToString & _
                                    ", TABLE_ID = " & KEY_ID & " est introuvable.")
                            End If
                        Else
                            Me.onMessageErreur("Problème dans la table système PRIMARY: Ligne " & I.ToString & _
                                               ", ID = " & KEY_ID & " Key = " & Key & " en doublon")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système PRIMARY: Ligne " & I.ToString & _
                                        ", ID = " & KEY_ID)
                    End If

                    Catch ex As Exception
                        onMessageErreur("Problème dans la table système PRIMARY: Ligne " & I.ToString & ", " & ex.Message)
                    End Try
                Next
                ' Stores the last group, which no following row closed.
                If ColumnIDs.Count > 0 Then
                    Me.Add(oDB, ID, TABLE_ID, ColumnIDs)
                End If

            Catch ex As Exception
            End Try
            ' The file is closed before every table's key is checked; that check also rewrites the
            ' file from memory, dropping rows rejected above.
            T.CloseTable()
            CheckAllPrimarys()

        End Sub

#End Region

        ''' <summary>
        ''' Recherche les doublons de la clé sur la table et les signale.
        ''' </summary>
        Public Sub CheckPrimary(ByVal TABLE_ID As Integer, ByVal Save As Boolean)
            ' Tables without loaded data or without a key are skipped; the Save argument is not
            ' used.
            Dim V As MyDatabaseTable = oDB.Item(TABLE_ID)
            If Not V Is Nothing Then
                If Not V.Table Is Nothing Then
                    Dim Pk As MyPrimaryKey = Me.Item(TABLE_ID)
                    If Not Pk Is Nothing Then
                        ' Checked is False both when the index's own flag is False and when no
                        ' index is attached, so both cases produce this message.
                        If Not Pk.Checked Then
                            '/*Il a visiblement des doublons sur la clé primaire.*/
                            onMessageErreur("La table " & oDB.GetTableNameByID(TABLE_ID) & " comporte des doublons sur la clé : " & Pk.ToString)
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Iterates the database's own entries, whose keys are table IDs, so tables without a
        ''' primary key are visited too and skipped inside CheckPrimary.
        ''' </summary>
        Public Sub CheckAllPrimarys()
            Dim de As DictionaryEntry
            For Each de In oDB
                CheckPrimary(de.Key, False)
            Next
            SaveSystemFile()
        End Sub
        ''' <summary>
        ''' IDs are collected first and removed afterwards, because removing entries while
        ''' enumerating the dictionary would invalidate the enumerator.
        ''' </summary>
        Public Sub ClearPrimary(ByVal TABLE_ID As Integer)
            Dim A As New ArrayList
            Dim de As DictionaryEntry
            Dim Pk As MyPrimaryKey

            For Each de In Me
                Pk = de.Value
                If Pk.TableID = TABLE_ID Then A.Add(de.Key)
            Next
            For i As Integer = 0 To A.Count - 1
                Remove(A.Item(i))
            Next
        End Sub

        ''' <summary>
        ''' Fixed file name inside the database folder.
        ''' </summary>
        Public ReadOnly Property FichierPRIMARY() As String
            Get
                Return oDB.Path & "\" & "SelrazoDB.Primary.selrazo"
            End Get
        End Property

#Region "Sauvegarde de la Table Systeme PRIMARY"

        ''' <summary>
        ''' Rows go to a free temporary file, which is copied over the system file only after every
        ''' row is written, so a failure leaves the previous file in place; the temporary file is
        ''' deleted on both paths.
        ''' </summary>
        Public Sub SaveSystemFile()
            Dim T As New MyTable
            T.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Primary", ".selrazo")
            Dim vars As Parseur.MyVariables = GetStructure()
            T.InitTab(vars)

            Try
                Dim PK As MyPrimaryKey
                Dim S() As String

                ' One three-value buffer, in GetStructure's column order, is reused for every row.
                ReDim S(2)
                Dim A As ArrayList = toArray()
                Dim i, j As Integer
                For i = 0 To A.Count - 1
                    PK = A.Item(i)
                    S(0) = PK.KeyName
                    S(1) = PK.TableID.ToString
                    ' A key with n columns produces n rows repeating its name and table ID; a key
                    ' with no columns writes nothing and is absent after the next load.
                    For j = 0 To PK.ColumnIDs.Count - 1
                        S(2) = PK.ColumnIDs.Item(j).ToString
                        vars.SetValues(S)
                        T.RempliTab(vars, False)
                    Next
                Next

                T.RempliFin()
                T.CloseTable()
                IO.File.Copy(T.Fichier, FichierPRIMARY, True)
                IO.File.Delete(T.Fichier)
                ' Listeners are notified only after a successful save.
                oDB.onChange()

            Catch ex As Exception
                T.RempliFin()
                T.CloseTable()
                IO.File.Delete(T.Fichier)
                onMessageErreur("Problème lors de l'enregistrement de la table système PRIMARY: " & ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Shared so the layout is available without a collection; the column order must match the
        ''' s(0), s(1), s(2) reads in OpenDatabasePrimary.
        ''' </summary>
        Public Shared Function GetStructure() As Parseur.MyVariables
            Dim vars As New Parseur.MyVariables
            '/*Définition de la structure logique de la table système PRIMARY.*/
            vars.Add("KEY_NAME", Parseur.MyVariable.TypeDeVariable.C, "", "", 256)
            vars.Add("TABLE_ID", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
            vars.Add("COLUMN_ID", Parseur.MyVariable.TypeDeVariable.Int32, "0", "")
            Return vars
        End Function

#End Region

#Region "Event Handlers"
        ''' <summary>
        ''' Both handlers forward to the owning database.
        ''' </summary>
        Friend Sub onMessageErreur(ByVal msg As String)
            oDB.onMessageErreur(msg)
        End Sub

        Friend Sub onChange()
            oDB.onChange()
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' One table's primary key: its name, its table ID and its 1-based column IDs, plus the index
    ''' used to search it and detect duplicates.
    ''' </summary>
    Public Class MyPrimaryKey
        Implements IDatabaseObject

        Dim oDB As MyDatabase
        Private mTableID As Integer
        Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
        Private mKeyName As String
        Private mColumnIDs As ArrayList

        ''' <summary>
        ''' Index bound to this key by CreateOrModifyTableauIndex; it stays Nothing until then, or
        ''' when no database is given.
        ''' </summary>
        Friend IX As Index.MyDatabaseIndex

        ''' <summary>
        ''' The column list is stored as given, not copied, so the caller must not reuse it; with
        ''' IsCreateIndex the index is found or created and built at once.
        ''' </summary>
        Public Sub New(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal ColumnIDs As ArrayList, ByVal IsCreateIndex As Boolean)
            oDB = Parent
            mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.PrimaryKey
            mTableID = Table_ID

            mKeyName = KeyName
            mTableID = Table_ID
            mColumnIDs = ColumnIDs

            If IsCreateIndex Then
                CreateOrModifyTableauIndex(True)
            End If
        End Sub
        ''' <summary>
        ''' False when no index is attached, otherwise the index's own flag; CheckPrimary reports
        ''' duplicates whenever this is False.
        ''' </summary>
        Public ReadOnly Property Checked() As Boolean
            Get
                If IX Is Nothing Then Return False
                Return IX.Checked
            End Get
        End Property

        Public ReadOnly Property TableID() As Integer
            Get
                Return mTableID
            End Get
        End Property

        Public Property KeyName() As String
            Get
                Return mKeyName
            End Get
            Set(ByVal Value As String)
                mKeyName = Value
            End Set
        End Property
        Public ReadOnly Property ColumnIDs() As ArrayList
            Get
                Return mColumnIDs
            End Get
        End Property

        Public ReadOnly Property DataBase() As MyDatabase
            Get
                Return oDB
            End Get
        End Property

        ''' <summary>
        ''' Order-insensitive comparison by count and membership: [1,2] and [2,1] count as the same
        ''' key, so ModifyKey ignores a pure reordering.
        ''' </summary>
        Public Function IsSameKey(ByVal ColumnIDs As ArrayList) As Boolean
            If ColumnIDs.Count <> mColumnIDs.Count Then Return False
            For i As Integer = 0 To ColumnIDs.Count - 1
                If Not mColumnIDs.Contains(ColumnIDs.Item(i)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Contrôle si deux valeurs dans deux tableaux de valeurs sont identique sur la clé.
        ''' </summary>
        Public Function IsSameKeyValues(ByVal OldRow() As String, ByVal NewRow() As String) As Boolean
            ' Column IDs are 1-based and row arrays 0-based, so column 3 is compared at index 2.
            ' When an index exists it decides instead; otherwise only the key columns are
            ' compared.
            If IX IsNot Nothing Then
                Return IX.IsSameKeyValues(OldRow, NewRow)
            End If
            For i As Integer = 0 To mColumnIDs.Count - 1
                If OldRow(mColumnIDs.Item(i) - 1) <> NewRow(mColumnIDs.Item(i) - 1) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Construit controls whether an existing index is rebuilt after its columns change; a
        ''' newly created index is always built.
        ''' </summary>
        Public Sub ModifyKey(ByVal ColumnIDs As ArrayList, ByVal Construit As Boolean)
            If Not IsSameKey(ColumnIDs) Then
                mColumnIDs = ColumnIDs
                CreateOrModifyTableauIndex(Construit)
            End If
        End Sub

        ''' <summary>
        ''' Unlike IsSameKey this check is order-sensitive: key [1,2] against index [2,1] fails and
        ''' causes the index columns to be reset.
        ''' </summary>
        Friend Function HasIndexOK() As Boolean
            If Me.IX Is Nothing Then Return False
            If Me.mColumnIDs.Count <> Me.IX.ColumnIDs.Count Then Return False
            For i As Integer = 0 To Me.mColumnIDs.Count - 1
                If Me.mColumnIDs(i) <> Me.IX.ColumnIDs(i) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' The index is located by the key's name, and a found index gets the key's exact name.
        ''' Columns are cloned so later edits to this key's list do not alias the index, and every
        ''' column sorts ascending. Nothing happens without a database.
        ''' </summary>
        Friend Sub CreateOrModifyTableauIndex(ByVal Construit As Boolean)
            If Not oDB Is Nothing Then
                IX = oDB.Indexs.Item(mKeyName)
                If Not IX Is Nothing Then
                    If IX.KeyName <> KeyName Then IX.KeyName = KeyName

                    If Not HasIndexOK() Then
                        IX.ColumnIDs = mColumnIDs.Clone
                        Dim Or_ As New Index.MyOrderValueArray
                        For i As Integer = 0 To mColumnIDs.Count - 1
                            Or_.Add(Index.MyIndexValue.SortOrder.Asc)
                        Next
                        IX.Orders = Or_
                        If Construit Then IX.ConstruitIndex(True)
                    End If
                Else
                    ' No index carries this name, so one is added under a free ID with
                    ' all-ascending orders and then always built, whatever Construit says.
                    Dim Or_ As New Index.MyOrderValueArray
                    For i As Integer = 0 To mColumnIDs.Count - 1
                        Or_.Add(Index.MyIndexValue.SortOrder.Asc)
                    Next
                    oDB.Indexs.Add(oDB, mKeyName, oDB.Indexs.GetFreeID, mTableID, _
                                                       mColumnIDs, Or_, True)
                    IX = oDB.Indexs.Item(mKeyName)
                    IX.ConstruitIndex(True)
                End If
            End If
        End Sub

        ''' <summary>
        ''' True when the index finds at least one row equal to TableRow on the key columns; without
        ''' an index the answer is always False.
        ''' </summary>
        Public Function KeyExiste(ByVal TableRow() As String) As Boolean
            If Not IX Is Nothing Then
                Dim A As Index.MyRowIDArray = IX.SearchEgal(TableRow, True)
                If A.Count > 0 Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' A holds key values in the key's column order, and they are placed into an otherwise
        ''' empty full-width row. For columns [3,1] and A = (x, y), S(2)=x and S(0)=y before the
        ''' index is searched.
        ''' </summary>
        Public Function ForeignKeyExiste(ByVal A As ArrayList) As Boolean
            Dim T As MyDatabaseTable = oDB.Item(mTableID)
            If Not T Is Nothing Then
                Dim S(T.Table.mVariables.Count - 1) As String
                For i As Integer = 0 To mColumnIDs.Count - 1
                    S(mColumnIDs.Item(i) - 1) = A(i)
                Next
                Return KeyExiste(S)
            End If
            Return False
        End Function

        ''' <summary>
        ''' Shadows rather than Overrides, so only calls made through a MyPrimaryKey reference get
        ''' this column-name list, such as the one in CheckPrimary's message, e.g. "ID, CODE".
        ''' </summary>
        Shadows Function ToString() As String
            Dim i As Integer
            Dim Texte As String

            For i = 0 To mColumnIDs.Count - 1
                Dim CID As Integer = mColumnIDs.Item(i)
                Dim CO As MyDatabaseColumn = oDB.Columns(TableID, -1, CID)
                Texte &= CO.ColumnName
                If i < mColumnIDs.Count - 1 Then Texte &= ", "
            Next
            Return Texte
        End Function

        ''' <summary>
        ''' Builds "name = value" pairs from the table's variables, e.g. "ID = 5, CODE = A" for a
        ''' two-column key.
        ''' </summary>
        Public Function PrimaryKeyValues(ByVal TableRow() As String) As String
            Dim i As Integer
            Dim PkValues As String
            Dim Tab As MyDatabaseTable = oDB(TableID)
            For i = 0 To mColumnIDs.Count - 1
                PkValues = PkValues & Tab.Table.mVariables(mColumnIDs.Item(i) - 1).Nom & " = " & TableRow(mColumnIDs.Item(i) - 1)
                If i < mColumnIDs.Count - 1 Then PkValues = PkValues & ", "
            Next
            Return PkValues
        End Function

        ''' <summary>
        ''' Tests whether the given variables are unique across every row of the table. Each row's
        ''' key values are sorted with a uniqueness comparer, and any two equal neighbours mean
        ''' False. Tables with zero or one row return True.
        ''' </summary>
        Public Shared Function IsPrimaryKey(ByVal Table As MyTable, _
                                             ByVal PrimaryVars As Parseur.MyVariables) As Boolean
            Dim IVs As New Index.MyIndexValues
            IVs.IsUnique = True
            Dim IndexVals As New ArrayList
            Dim SortOrders As New Index.MyOrderValueArray
            For i As Integer = 0 To PrimaryVars.Count - 1
                ' The +1 matches the 1-based column IDs used elsewhere in this class, where
                ' mVariables is read at columnID - 1.
                IndexVals.Add(Table.mVariables.IndiceVariable(PrimaryVars.Item(i).Nom) + 1)
                SortOrders.Add(Index.MyIndexValue.SortOrder.Asc)
            Next
            For N As Integer = 1 To Table.N
                Dim RowValsPartielles() As String = Table.RecupLigneTexte(N)
                IVs.Add(N, RowValsPartielles, IndexVals, PrimaryVars, SortOrders, False, True)
            Next
            Dim Comparer As New Index.MyIndexValueComparer
            Comparer.IsUnique = True
            IVs.Sort(Comparer)
            ' After sorting, equal values sit next to each other, so checking adjacent pairs is
            ' enough.
            For i As Integer = 1 To IVs.Count - 1
                If Comparer.Compare(IVs(i - 1), IVs(i)) = 0 Then Return False
            Next
            Return True
        End Function

#Region "IDatabaseObject"

        ''' <summary>
        ''' A primary key's object ID is its table ID, so setting it changes TableID too.
        ''' </summary>
        Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
            Get
                Return mTableID
            End Get
            Set(ByVal Value As Integer)
                mTableID = Value
            End Set
        End Property

        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
        End Sub

        Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet _
                     Implements IDatabaseObject.TypeDBObjet
            Get
                Return mTypeDBObjet
            End Get
        End Property

        ''' <summary>
        ''' Empty when the table no longer exists.
        ''' </summary>
        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            Dim SQL As String = ""
            Dim T As MyDatabaseTable = oDB.Item(mTableID)
            If Not T Is Nothing Then
                SQL = "Alter Table " & T.TableName & " Drop PrimaryKey " & Me.KeyName & ";"
            End If
            Return SQL
        End Function

        Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Dim SQL As String = ""
            Dim T As MyDatabaseTable = oDB.Item(mTableID)
            If Not T Is Nothing Then
                If WithDrop Then
                    SQL = SQL & GetDropSyntaxe() & vbCrLf
                End If
                ' Column names come from the table's GetPrimaryKeyVariables, not from this key's
                ' ColumnIDs.
                SQL = SQL & "Alter Table " & T.TableName & " Add PrimaryKey " & Me.KeyName & " ("
                Dim Variables As Parseur.MyVariables = T.GetPrimaryKeyVariables
                Dim var As Parseur.MyVariable
                Dim i As Integer
                For i = 0 To Variables.Count - 1
                    var = Variables.Item(i)
                    SQL = SQL & var.Nom
                    If i < Variables.Count - 1 Then
                        SQL = SQL & ","
                    End If
                Next
                SQL = SQL & ");"
            End If
            Return SQL
        End Function

#End Region

    End Class

End Namespace
