' Wraps one table of a MyDatabase by binding a table name to a .selrazo file opened as a MyTable.
' Inserts and updates pass through primary-key, foreign-key and check-constraint validation before
' the row is written. Indexes belonging to the table are then kept in step. Adding, dropping or
' moving a column rewrites the 1-based column numbers stored in the database's primary keys,
' indexes, foreign keys and default values, saves their system files, and rebuilds the column
' metadata. The class also resolves WHERE clauses to row ids, reports file sizes, renames the
' table's files, and dumps the table and its dependent objects to a BinaryWriter.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Database.Solver
Imports System.Text

Namespace Database
''' <summary>
''' Every key, index, constraint, default and query is matched to this table by comparing its table
''' id with the ID field, which ID_OBJECT exposes.
''' </summary>
Public Class MyDatabaseTable
    Implements IDatabaseObject

    ''' <summary>
    ''' Parent database whose PrimaryKeys, Indexs, ForeignKeys, CheckConstraints, DefaultValues,
    ''' Requetes and Columns collections are read and modified by nearly every member.
    ''' </summary>
    Private oDB As MyDatabase
    ''' <summary>
    ''' Public id of the table; ID_OBJECT reads and writes this same field, so changing either
    ''' changes how every key and index finds this table.
    ''' </summary>
    Public ID As Integer

    ''' <summary>
    ''' Initialised to Table and not reassigned anywhere in this class.
    ''' </summary>
    Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet = IDatabaseObject.TypeDatabaseObjet.Table
    Private mTa As MyTable
    Private mTableName As String
    Private mAlias As String
    ''' <summary>
    ''' Path of the .selrazo file; HasMSH, HasMSX, Dump and DeleteFiles strip its extension to reach
    ''' the .msh and .msx files beside it.
    ''' </summary>
    Private Fullpath As String
    ''' <summary>
    ''' Only the second constructor can set this flag.
    ''' </summary>
    Private mIsTemporaire As Boolean = False

    ''' <summary>
    ''' Goes through the TableName setter, so the .selrazo file must already exist in the database
    ''' folder or MyDatabaseException is thrown; with a Nothing parent no table is opened and mTa
    ''' stays Nothing.
    ''' </summary>
    Public Sub New(ByVal Parent As MyDatabase, ByVal ID As Integer, ByVal Nom As String)
        oDB = Parent
        Me.ID = ID
        Me.TableName = Nom
    End Sub

    ''' <summary>
    ''' Wraps an already open MyTable under the given name without checking any file; Fullpath is
    ''' taken from the table's Fichier, so the name and the file need not match.
    ''' </summary>
    Public Sub New(ByVal Parent As MyDatabase, ByVal ID As Integer, ByVal Ta As MyTable, ByVal TempName As String, ByVal IsTemporaire As Boolean)
        oDB = Parent
        Me.ID = ID
        mIsTemporaire = IsTemporaire
        mTableName = TempName
        Fullpath = Ta.Fichier

        mTa = Ta
    End Sub

    ''' <summary>
    ''' Tries DatabaseName_TEMP1, _TEMP2 and so on until TableExiste says no. Example: if MYDB_TEMP1
    ''' and MYDB_TEMP2 exist, the loop stops at i = 3 and returns MYDB_TEMP3. The name is not
    ''' registered here, so it stays free only until some table takes it.
    ''' </summary>
    Public Shared Function GetFreeTemporaireTableName(ByVal DB As MyDatabase) As String
        Dim PropName, St As String
        Dim i As Integer

        PropName = DB.DatabaseName

        i = 1
        While DB.TableExiste(PropName & "_TEMP" & i.ToString)
            i += 1
        End While

        St = PropName & "_TEMP" & i.ToString
        Return St
    End Function

#Region "Table data"

    Public Property TableName() As String
        Get
            Return mTableName
        End Get
        Set(ByVal Value As String)
            ' Only a name whose .selrazo file exists in the database folder is accepted. Otherwise
            ' MyDatabaseException is thrown. Without a parent database the assignment is ignored.
            ' Each accepted name opens a new MyTable on that file.
            If oDB IsNot Nothing Then
                If IO.File.Exists(Config.Fonctions.RenvoiFichier(oDB.Path & IO.Path.DirectorySeparatorChar & Value, ".selrazo", False)) Then
                    Fullpath = Config.Fonctions.RenvoiFichier(oDB.Path & IO.Path.DirectorySeparatorChar & Value, ".selrazo", False)
                    mTableName = Value
                    mTa = New MyTable
                    mTa.Fichier = Fullpath
                Else
                    Throw New MyDatabaseException("La table " & Value & " n'existe pas.")
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter swaps the MyTable only; mTableName and Fullpath keep their old values, so
    ''' file-based members such as Rename, Dump and HasMSH still work on the previous path.
    ''' </summary>
    Public Property Table() As MyTable
        Get
            Return mTa
        End Get
        Set(ByVal value As MyTable)
            mTa = value
        End Set
    End Property

    Public ReadOnly Property DataBase() As MyDatabase
        Get
            Return oDB
        End Get
    End Property

    Public ReadOnly Property IsTemporaire() As Boolean
        Get
            Return mIsTemporaire
        End Get
    End Property

    ''' <summary>
    ''' A Nothing alias is turned into "" on read, so string concatenation in SetNameVariablesAlias
    ''' never meets Nothing.
    ''' </summary>
    Public Property [Alias]() As String
        Get
            If mAlias = Nothing Then
                mAlias = ""
            End If
            Return mAlias
        End Get
        Set(ByVal value As String)
            mAlias = value
        End Set
    End Property

    ''' <summary>
    ''' Strips an "__alias_" prefix from each variable name, cutting after the first underscore
    ''' found from position 2. Example: "__t1_Code" has that underscore at index 4, so it becomes
    ''' "Code". A name is left prefixed if the stripped form already appears in the old or the new
    ''' list, which keeps the renamed columns distinct. RenameVars then receives the full old and
    ''' new lists in matching order.
    ''' </summary>
    Public Sub RemoveNameVariablesAlias()
        Dim ANew As ArrayList
        Dim AOld As ArrayList = Table.mVariables.ToArrayNames()
        ANew = CType(AOld.Clone, ArrayList)

        For u As Integer = 0 To ANew.Count - 1
            Dim Nom As String = CStr(ANew(u))
            If Nom.StartsWith("__") AndAlso Nom.IndexOf("_", 2) > 0 Then
                Nom = Nom.Substring(Nom.IndexOf("_", 2) + 1)
                If Not AOld.Contains(Nom) And Not ANew.Contains(Nom) Then
                    ANew(u) = Nom
                End If
            End If
        Next

        Table.RenameVars(AOld, ANew)
    End Sub

    ''' <summary>
    ''' Puts the current alias in front of every variable, replacing any existing "__x_" prefix
    ''' first. Example: with alias "a", both "Code" and "__b_Code" become "__a_Code". With an empty
    ''' alias "Code" becomes "___Code", and RemoveNameVariablesAlias finds the underscore at index 2
    ''' and gives "Code" back.
    ''' </summary>
    Public Sub SetNameVariablesAlias()
        Dim ANew As ArrayList
        Dim AOld As ArrayList = Table.mVariables.ToArrayNames()
        ANew = CType(AOld.Clone, ArrayList)

        For u As Integer = 0 To ANew.Count - 1
            Dim Nom As String = CStr(ANew(u))
            If Nom.StartsWith("__") AndAlso Nom.IndexOf("_", 2) > 0 Then
                Nom = Nom.Substring(Nom.IndexOf("_", 2) + 1)
            End If
            Nom = "__" & [Alias] & "_" & Nom
            ANew(u) = Nom
        Next

        Table.RenameVars(AOld, ANew)
    End Sub

#End Region

#Region "Contrôles des valeurs"
    ''' <summary>
    ''' Checks run in a fixed order: primary key (only when CheckPrimary is set), then foreign keys,
    ''' then check constraints. The first failure returns False, and each failing check has already
    ''' reported its reason through oDB.onMessageErreur.
    ''' </summary>
    Public Function ValidateRow(ByVal St() As String, _
                            ByVal CheckPrimary As Boolean, ByVal Numligne As Integer) As Boolean
        If CheckPrimary Then
            If Not ValidateRowPrimary(St, Numligne) Then
                Return False
            End If
        End If

        If Not ValidateRowForeign(St) Then
            Return False
        End If

        If Not ValidateRowCheck(St) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Searches the primary-key index for the row's key values. No match accepts the row. Exactly
    ''' one match is accepted only when it is row Numligne itself, as in an update that kept its
    ''' key. AddRow passes -1, so any match fails there. With more than one match no branch returns,
    ''' and the function ends with Boolean's default, False, without a message. A table without a
    ''' primary key always passes.
    ''' </summary>
    Public Function ValidateRowPrimary(ByVal St() As String, ByVal Numligne As Integer) As Boolean
        Dim Pk As MyPrimaryKey
        Dim Res As MyRowIDArray

        'Validate Primary Keys
        Pk = GetPrimaryKey()
        If Pk IsNot Nothing Then

            '   Verify Primary Key existence
            Res = Pk.IX.SearchEgal(St, True)

            'la clé n'existe pas'
            If Res.Count = 0 Then
                Return True
                'la clé existe                
            ElseIf Res.Count = 1 AndAlso Res(0) = Numligne Then
                'Ce n'est pas un nouveau enregistrement, la clé existe mais la clé de cette ligne est inchangé
                Return True
            ElseIf Res.Count = 1 Then
                ' The first message names the key and its definition, the second the offending
                ' values.
                oDB.onMessageErreur("Table " & TableName & " : violation de la clé primaire " & Pk.KeyName & " " & Pk.ToString)
                oDB.onMessageErreur("Valeurs : " & Pk.PrimaryKeyValues(St))
                Return False
            End If

        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Scans every foreign key of the database and validates only those whose TableID is this
    ''' table, which is the referencing side. It stops at the first failing key.
    ''' </summary>
    Public Function ValidateRowForeign(ByVal St() As String) As Boolean
        Dim kvp As DictionaryEntry
        Dim FK As MyForeignKey

        'Vérification des clés Etrangère Existante
        For Each kvp In oDB.ForeignKeys
            FK = kvp.Value
            If FK.TableID = ID_OBJECT Then
                If Not ValidateRowForeign(FK, St) Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' The existence test itself is left to the foreign key. On failure three messages are sent, in
    ''' this order: the key, the referenced table with its primary key, and the row's values.
    ''' </summary>
    Public Function ValidateRowForeign(ByVal FK As MyForeignKey, ByVal St() As String) As Boolean
        If Not FK.ForeignKeyExiste(St) Then
            oDB.onMessageErreur("Table " & TableName & ", violation de clé étrangère " & FK.KeyName & " " & FK.ToString)
            oDB.onMessageErreur("Table de référence : " & FK.ReferenceTable.TableName & ", clé primaire " & FK.ReferenceTable.GetPrimaryKey.ToString)
            oDB.onMessageErreur("Valeurs : " & FK.ForeignKeyValues(St))
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Same scan as ValidateRowForeign, applied to the database's check constraints owned by this
    ''' table.
    ''' </summary>
    Public Function ValidateRowCheck(ByVal St() As String) As Boolean
        Dim kvp As DictionaryEntry
        Dim CK As MyCheckConstraint

        'Vérification des Constraintes
        For Each kvp In oDB.CheckConstraints
            CK = kvp.Value
            If CK.TableID = ID_OBJECT Then
                If Not ValidateRowCheck(CK, St) Then
                    Return False
                End If
            End If
        Next

        Return True
    End Function

    Public Function ValidateRowCheck(ByVal CK As MyCheckConstraint, ByVal St() As String) As Boolean
        'Vérification des Constraintes
        If Not CK.Checked(St) Then
            oDB.onMessageErreur("Table " & TableName & ", violation de la contrainte " & CK.KeyName & ", " & CK.ToString)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Lets every default value owned by this table fill its column in the row, in the enumeration
    ''' order of oDB.DefaultValues. The array SetDefault returns replaces TableRow each time, so
    ''' callers must use the returned array rather than the one they passed.
    ''' </summary>
    Public Function SetDefaults(ByVal TableRow() As String) As String()
        Dim DV As MyDefaultValue
        Dim kvp As DictionaryEntry

        For Each kvp In oDB.DefaultValues
            DV = kvp.Value

            If DV.TableID = ID Then
                TableRow = DV.SetDefault(mTa.mVariables, TableRow, mTa.EncodeIN)
            End If
        Next

        Return TableRow
    End Function

    ''' <summary>
    ''' Resets the variables' current values, then builds an array with one Nothing entry per
    ''' variable, lets the table's defaults fill it, and writes it back. Columns without a default
    ''' stay Nothing. With zero variables the array is empty.
    ''' </summary>
    Public Sub ClearValeurs()
        Dim DV As MyDefaultValue
        Dim kvp As DictionaryEntry

        mTa.mVariables.ClearValeurs()

        Dim TabVariables(mTa.mVariables.Count - 1) As String

        For Each kvp In oDB.DefaultValues
            DV = kvp.Value

            If DV.TableID = ID Then
                TabVariables = DV.SetDefault(mTa.mVariables, TabVariables, mTa.EncodeIN)
            End If
        Next

        mTa.mVariables.SetValues(TabVariables)
    End Sub

#End Region

#Region "Table Rows Modifications"
    ''' <summary>
    ''' ListeColonnesChanged holds 0-based column positions, while primary-key ColumnIDs are
    ''' 1-based, hence the +1. Example: if column 0 changed and the key uses ColumnID 1, M_OLD
    ''' becomes True and the primary check runs. Otherwise only foreign keys and check constraints
    ''' are validated. On success the row is written, and then every index whose key values changed
    ''' is updated.
    ''' </summary>
    Public Function UpdateRow(ByVal i As Integer, ByVal TableRow() As String, ByVal ListeColonnesChanged As MyRowIDArray) As Boolean
        Dim Pk As MyPrimaryKey
        Dim M_OLD, M_NEW As Boolean
        Dim OldLigne() As String

        Pk = GetPrimaryKey()
        M_OLD = False
        If Pk IsNot Nothing Then
            For u As Integer = 0 To ListeColonnesChanged.Count - 1
                If Pk.ColumnIDs.Contains(ListeColonnesChanged(u) + 1) Then
                    M_OLD = True
                    Exit For
                End If
            Next
        End If

        M_NEW = False

        If ValidateRow(TableRow, M_OLD, i) Then
            ' The old row has to be read before mTa.UpdateRow overwrites it, because
            ' UpdatePKandIndexs removes index entries by the old key values.
            OldLigne = mTa.RecupLigneTexte(i)
            mTa.UpdateRow(i, TableRow)
            UpdatePKandIndexs(i, OldLigne, TableRow)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Defaults are applied before validation, so constraints see the filled values. After
    ''' mTa.AddRow the new row is the last one, and mTa.N is used as its 1-based row id for the
    ''' index entries.
    ''' </summary>
    Public Function AddRow(ByVal TableRow() As String) As Boolean

        TableRow = SetDefaults(TableRow)

        If ValidateRow(TableRow, True, -1) Then
            mTa.AddRow(TableRow)
            AddPKandIndexs(mTa.N, TableRow)
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Column v of the target row is taken from source column AIndices(v), so the new row has
    ''' exactly AIndices.Count values. Each source row gets defaults and full validation and is
    ''' written to a copy from GetCopieTableToAdd, not to the live file. On the first invalid row
    ''' the copy is closed and deleted and False is returned, leaving the table file as it was. When
    ''' every row passes, the copy replaces the table file.
    ''' </summary>
    Public Function AddTable(ByVal Ta2 As MyTable, ByVal AIndices As ArrayList) As Boolean
        Dim Ta As MyTable
        Dim InsertIndex As Boolean
        Dim N As Integer

        Ta = mTa.GetCopieTableToAdd
        InsertIndex = HasIndex()
        N = mTa.N
        Dim ANew(AIndices.Count - 1) As String
        Dim R As String()
        For u As Integer = 1 To Ta2.N
            R = Ta2.RecupLigneTexte(u)

            For v As Integer = 0 To AIndices.Count - 1
                ANew(v) = R(AIndices(v))
            Next

            ANew = SetDefaults(ANew)

            If ValidateRow(ANew, True, -1) Then
                Ta.InsertRow(ANew)
                If InsertIndex Then
                    ' Below 100 source rows, index entries are added row by row. From 100 rows on,
                    ' the indexes are rebuilt once after the copy instead.
                    If Ta2.N < 100 Then
                        AddPKandIndexs(N + u, ANew)
                    End If
                End If
            Else
                Ta.RempliFin()
                Ta.CloseTable()
                IO.File.Delete(Ta.Fichier)
                Return False
            End If
        Next

        'Vider table mère
        Ta.RempliFin()
        Ta.CloseTable()
        ' The finished copy overwrites the table's own file and is then deleted; the original file
        ' is changed only here, after all rows passed.
        IO.File.Copy(Ta.Fichier, mTa.Fichier, True)
        IO.File.Delete(Ta.Fichier)
        ' Assigning Fichier its own value runs the property setter again, after the file on disk
        ' has been replaced.
        mTa.Fichier = mTa.Fichier

        If InsertIndex Then
            If Ta2.N >= 100 Then
                ReconstruitIndex()
            Else
                ' The appended rows are the last Ta2.N of the table. Example: 50 rows added to a
                ' table that now holds 250 give u from 201 to 250.
                For u As Integer = mTa.N - Ta2.N + 1 To mTa.N
                    Dim TabRow() As String = mTa.RecupLigneTexte(u)
                    AddPKandIndexs(u, TabRow)
                Next
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same flow as the mapped overload, but each source row is passed on as read, so Ta2's column
    ''' positions are used directly as this table's positions.
    ''' </summary>
    Public Function AddTable(ByVal Ta2 As MyTable) As Boolean
        Dim Ta As MyTable
        Dim InsertIndex As Boolean
        Dim N As Integer

        Ta = mTa.GetCopieTableToAdd
        InsertIndex = HasIndex()
        N = mTa.N
        Dim TabRow As String()
        For u As Integer = 1 To Ta2.N
            TabRow = Ta2.RecupLigneTexte(u)
            TabRow = SetDefaults(TabRow)

            If ValidateRow(TabRow, True, -1) Then
                Ta.InsertRow(TabRow)
                If InsertIndex Then
                    If Ta2.N < 100 Then
                        AddPKandIndexs(N + u, TabRow)
                    End If
                End If
            Else
                Ta.RempliFin()
                Ta.CloseTable()
                IO.File.Delete(Ta.Fichier)
                Return False
            End If

        Next

        'Vider table mère
        Ta.RempliFin()
        Ta.CloseTable()
        IO.File.Copy(Ta.Fichier, mTa.Fichier, True)
        IO.File.Delete(Ta.Fichier)
        mTa.Fichier = mTa.Fichier

        If InsertIndex Then
            If Ta2.N >= 100 Then
                ReconstruitIndex()
            Else
                For u As Integer = mTa.N - Ta2.N + 1 To mTa.N
                    Dim R As String() = mTa.RecupLigneTexte(u)
                    AddPKandIndexs(u, R)
                Next
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads each variable's value with the table's input encoding in Vars order, so that order
    ''' must match the table's column order, then goes through AddRow(String()) for defaults and
    ''' validation.
    ''' </summary>
    Public Function AddRow(ByVal Vars As MyVariables) As Boolean
        Dim TabVal(Vars.Count - 1) As String
        For u As Integer = 0 To Vars.Count - 1
            TabVal(u) = Vars.Item(u).GetValue(mTa.EncodeIN)
        Next

        Return AddRow(TabVal)
    End Function

    ''' <summary>
    ''' No constraint is checked here, including foreign keys of other tables that may refer to this
    ''' row. The row is read before deletion because DeletePKandIndexs removes index entries by its
    ''' values. The method always returns True.
    ''' </summary>
    Public Function DeleteRow(ByVal i As Integer) As Boolean
        Dim MaLigne As String()
        MaLigne = mTa.RecupLigneTexte(i)
        mTa.DeleteRow(i)
        DeletePKandIndexs(MaLigne)

        Return True
    End Function


#End Region

#Region "(Alter/Add/Drop) Variable"


    ''' <summary>
    ''' All-or-nothing check that stops at the first column that cannot be dropped; an empty list
    ''' returns True.
    ''' </summary>
    Public Function CanDropColumns(ByVal ANames As MyStringArray) As Boolean
        Dim u As Integer

        For u = 0 To ANames.Count - 1
            If Not CanDropColumn(ANames(u)) Then
                Return False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' A column can be dropped only if it exists and is not part of the primary key, any foreign
    ''' key owned by this table, or any of its indexes. Default values are not checked here.
    ''' </summary>
    Public Function CanDropColumn(ByVal Name As String) As Boolean
        If Not mTa.mVariables.VariableExiste(Name) Then
            Return False
        End If

        If IsPrimaryKeyColumn(Name) Then
            Return False
        End If

        If IsForeignKeyColumn(Name) Then
            Return False
        End If

        If IsIndexVariable(Name) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Positions are read from a clone taken before the alteration, because mTa.AlterVariable moves
    ''' the columns. RidArr gets one entry per position u, derived from where u lies relative to
    ''' iOld and iAfter. ReorderIndices later reads entry k as the old 0-based position for slot k.
    ''' When the column is neither moved first nor placed after another column, no list is built and
    ''' only the column metadata is rebuilt.
    ''' </summary>
    Public Function AlterColumn(ByVal VOld As MyVariable, ByVal VNew As MyVariable, _
                                     ByVal VAfter As MyVariable, ByVal IsFirst As Boolean) As Boolean
        Dim VS As MyVariables
        Dim RidArr As MyRowIDArray

        VS = mTa.mVariables.Clone
        RidArr = New MyRowIDArray

        If VAfter IsNot Nothing Or IsFirst Then
            Dim iAfter As Integer = -1
            If Not IsFirst Then
                iAfter = VS.IndiceVariable(VAfter.Nom)
            End If
            Dim iOld As Integer = VS.IndiceVariable(VOld.Nom)

            If IsFirst Then
                RidArr.Add(iOld)

                For u As Integer = 0 To VS.Count - 1
                    Dim V As MyVariable = VS.Item(u)
                    If u < iOld Then
                        RidArr.Add(u + 1)
                    ElseIf u > iOld Then
                        RidArr.Add(u)
                    End If
                Next
            Else
                For u As Integer = 0 To VS.Count - 1
                    Dim V As MyVariable = VS.Item(u)

                    If u < iAfter And u < iOld Then
                        RidArr.Add(u)
                    ElseIf u > iAfter And u > iOld Then
                        RidArr.Add(u)
                    ElseIf u < iAfter And u > iOld Then
                        RidArr.Add(u - 1)
                    ElseIf u > iAfter And u < iOld Then
                        RidArr.Add(u + 1)
                    ElseIf u = iAfter And u < iOld Then
                        RidArr.Add(u)
                        RidArr.Add(iOld)
                    ElseIf u = iAfter And u > iOld Then
                        RidArr.Add(u - 1)
                        RidArr.Add(iOld)
                    End If
                Next
            End If
        End If

        ' Nothing outside the table changes unless AlterVariable succeeds, and an empty RidArr
        ' skips the remapping.
        If mTa.AlterVariable(VOld, VNew, VAfter, IsFirst) Then
            If VAfter IsNot Nothing Or IsFirst Then
                If RidArr.Count > 0 Then
                    ReorderIndices(RidArr)
                End If
            Else
                'Metadata columns
                oDB.Columns.RemoveColumnsTable(ID_OBJECT)
                oDB.Columns.AddColumnsTable(ID_OBJECT, mTa.mVariables, True)
            End If
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Because CanDropColumn refuses key, foreign-key and index columns, the dropped column's own
    ''' ID cannot appear in those lists. The column's 0-based position i is read before the drop,
    ''' since it no longer exists afterwards.
    ''' </summary>
    Public Function DropColumn(ByVal Name As String) As Boolean
        Dim StructChange As Boolean
        Dim i As Integer

        If Not CanDropColumn(Name) Then
            Return False
        End If

        i = mTa.mVariables.IndiceVariable(Name)

        If mTa.DropVariable(Name) Then
            DataBase.Columns.CheckColumnsTable(ID_OBJECT, True)
            Dim A, A2, A3 As ArrayList
            Dim isSave As Boolean
            Dim Pk As MyPrimaryKey
            Dim idx As MyDatabaseIndex
            Dim Fk As MyForeignKey
            Dim Dv As MyDefaultValue

            A = GetArrayIndexs()
            A2 = GetArrayForeignKeys()
            A3 = GetArrayDefaults()

            'TRAITEMENT INDICES
            'PrimaryKey
            Pk = GetPrimaryKey()
            If Pk IsNot Nothing Then
                StructChange = False
                For j As Integer = 0 To Pk.ColumnIDs.Count - 1
                    If Pk.ColumnIDs(j) > i Then
                        Pk.ColumnIDs(j) = Pk.ColumnIDs(j) - 1
                        StructChange = True
                        Exit For
                    End If
                Next

                If StructChange Then
                    oDB.PrimaryKeys.SaveSystemFile()
                End If
            End If

            'Index
            isSave = False
            For j As Integer = 0 To A.Count - 1
                idx = A.Item(j)
                For k As Integer = 0 To idx.ColumnIDs.Count - 1
                    If idx.ColumnIDs(k) > i Then
                        idx.ColumnIDs(k) = idx.ColumnIDs(k) - 1
                        isSave = True
                        Exit For
                    End If
                Next
            Next

            If isSave Then
                oDB.Indexs.SaveSystemFile()
            End If

            'ForeignKeys
            isSave = False
            For j As Integer = 0 To A2.Count - 1
                Fk = A2.Item(j)

                For k As Integer = 0 To Fk.ColumnIDs.Count - 1
                    If Fk.ColumnIDs(k) > i Then
                        Fk.ColumnIDs(k) = Fk.ColumnIDs(k) - 1
                        isSave = True
                        Exit For
                    End If
                Next
            Next

            If isSave Then
                oDB.ForeignKeys.SaveSystemFile()
            End If

            'DefaultValues
            isSave = False
            ' For default values, Exit For leaves the whole loop, so the scan ends at the first
            ' default whose ColumnID was lowered.
            For j As Integer = 0 To A3.Count - 1
                Dv = A3.Item(j)

                If Dv.ColumnID > i Then
                    Dv.ColumnID = Dv.ColumnID - 1
                    isSave = True
                    Exit For
                End If
            Next

            If isSave Then
                oDB.DefaultValues.SaveSystemFile()
            End If

            'Metadata columns
            oDB.Columns.RemoveColumnsTable(ID_OBJECT)
            oDB.Columns.AddColumnsTable(ID_OBJECT, mTa.mVariables, True)

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' A name that already exists is refused before anything changes. Appending at the end shifts
    ''' no position, so only the metadata is rebuilt. Inserting first or after a column raises the
    ''' stored 1-based IDs above a threshold i.
    ''' </summary>
    Public Function AddColumn(ByVal V As MyVariable, ByVal First As Boolean, ByVal After As String) As Boolean
        Dim StructChange As Boolean
        Dim i As Integer

        If mTa.mVariables.VariableExiste(V.Nom) Then
            Return False
        End If

        If mTa.AddVariable(V, First, After) Then
            DataBase.Columns.CheckColumnsTable(ID_OBJECT, True)

            If First Or After <> "" Then
                Dim A, A2, A3 As ArrayList
                Dim isSave As Boolean
                Dim Pk As MyPrimaryKey
                Dim idx As MyDatabaseIndex
                Dim Fk As MyForeignKey
                Dim Dv As MyDefaultValue
                ' Example: columns A, B, C with X added after A. A keeps index 0, so i = 1. B's ID
                ' goes from 2 to 3 and C's from 3 to 4, matching the order A, X, B, C.
                i = 1
                If After <> "" Then 'Add after
                    i = mTa.mVariables.IndiceVariable(After) + 1 'i is the previous index !
                End If

                A = GetArrayIndexs()
                A2 = GetArrayForeignKeys()
                A3 = GetArrayDefaults()

                'TRAITEMENT INDICES
                'PrimaryKey
                Pk = GetPrimaryKey()
                If Pk IsNot Nothing Then
                    StructChange = False
                    For j As Integer = 0 To Pk.ColumnIDs.Count - 1
                        If Pk.ColumnIDs(j) > i Then
                            Pk.ColumnIDs(j) = Pk.ColumnIDs(j) + 1
                            StructChange = True
                            Exit For
                        End If
                    Next

                    If StructChange Then
                        oDB.PrimaryKeys.SaveSystemFile()
                    End If
                End If

                'Index
                isSave = False
                For j As Integer = 0 To A.Count - 1
                    idx = A.Item(j)
                    For k As Integer = 0 To idx.ColumnIDs.Count - 1
                        If idx.ColumnIDs(k) > i Then
                            idx.ColumnIDs(k) = idx.ColumnIDs(k) + 1
                            isSave = True
                            Exit For
                        End If
                    Next
                Next
                If isSave Then
                    oDB.Indexs.SaveSystemFile()
                End If

                'ForeignKeys
                isSave = False
                For j As Integer = 0 To A2.Count - 1
                    Fk = A2.Item(j)

                    For k As Integer = 0 To Fk.ColumnIDs.Count - 1
                        If Fk.ColumnIDs(k) > i Then
                            Fk.ColumnIDs(k) = Fk.ColumnIDs(k) + 1
                            isSave = True
                            Exit For
                        End If
                    Next
                Next

                If isSave Then
                    oDB.ForeignKeys.SaveSystemFile()
                End If

                'DefaultValues
                isSave = False
                For j As Integer = 0 To A3.Count - 1
                    Dv = A3.Item(j)

                    If Dv.ColumnID > i Then
                        Dv.ColumnID = Dv.ColumnID + 1
                        isSave = True
                        Exit For
                    End If
                Next

                If isSave Then
                    oDB.DefaultValues.SaveSystemFile()
                End If
            End If

            'Metadata columns
            oDB.Columns.RemoveColumnsTable(ID_OBJECT)
            oDB.Columns.AddColumnsTable(ID_OBJECT, mTa.mVariables, True)

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' OldIndices(k) is read as the old 0-based position of the column now in slot k. Every stored
    ''' 1-based ID equal to OldIndices(k)+1 becomes k+1, and IDs already equal to k+1 are left
    ''' alone. Example: OldIndices [1, 0, 2] turns ID 2 into 1 and ID 1 into 2, and leaves ID 3
    ''' unchanged. Each object's file is saved only if one of its IDs moved, and the column metadata
    ''' is always rebuilt.
    ''' </summary>
    Public Sub ReorderIndices(ByVal OldIndices As MyRowIDArray)
        Dim A, A2, A3 As ArrayList
        Dim isSave As Boolean
        Dim Pk As MyPrimaryKey
        Dim idx As MyDatabaseIndex
        Dim Fk As MyForeignKey
        Dim Dv As MyDefaultValue

        A = GetArrayIndexs()
        A2 = GetArrayForeignKeys()
        A3 = GetArrayDefaults()

        'TRAITEMENT INDICES
        'PrimaryKey
        Pk = GetPrimaryKey()
        If Pk IsNot Nothing Then
            isSave = False
            For j As Integer = 0 To Pk.ColumnIDs.Count - 1
                For k As Integer = 0 To OldIndices.Count - 1
                    ' Exit For stops a remapped ID from being matched again by a later k, so each
                    ' ID changes at most once.
                    If Pk.ColumnIDs(j) = OldIndices(k) + 1 And k + 1 <> Pk.ColumnIDs(j) Then
                        Pk.ColumnIDs(j) = k + 1
                        isSave = True
                        Exit For
                    End If
                Next
            Next

            If isSave Then
                oDB.PrimaryKeys.SaveSystemFile()
            End If
        End If

        'Index
        isSave = False
        For j As Integer = 0 To A.Count - 1
            idx = A.Item(j)
            For k As Integer = 0 To idx.ColumnIDs.Count - 1
                For l As Integer = 0 To OldIndices.Count - 1
                    If idx.ColumnIDs(k) = OldIndices(l) + 1 And l + 1 <> idx.ColumnIDs(k) Then
                        idx.ColumnIDs(k) = l + 1
                        isSave = True
                        Exit For
                    End If
                Next
            Next
        Next
        If isSave Then
            oDB.Indexs.SaveSystemFile()
        End If

        'ForeignKeys
        isSave = False
        For j As Integer = 0 To A2.Count - 1
            Fk = A2.Item(j)

            For k As Integer = 0 To Fk.ColumnIDs.Count - 1
                For l As Integer = 0 To OldIndices.Count - 1

                    If Fk.ColumnIDs(k) = OldIndices(l) + 1 And l + 1 <> Fk.ColumnIDs(k) Then
                        Fk.ColumnIDs(k) = l + 1
                        isSave = True
                        Exit For
                    End If
                Next
            Next
        Next
        If isSave Then
            oDB.ForeignKeys.SaveSystemFile()
        End If

        'DefaultValues
        isSave = False
        For j As Integer = 0 To A3.Count - 1
            Dv = A3.Item(j)

            For k As Integer = 0 To OldIndices.Count - 1
                If Dv.ColumnID = OldIndices(k) + 1 And Not k + 1 = Dv.ColumnID Then
                    Dv.ColumnID = k + 1
                    isSave = True
                    Exit For
                End If
            Next
        Next

        If isSave Then
            oDB.DefaultValues.SaveSystemFile()
        End If

        'Metadata columns
        oDB.Columns.RemoveColumnsTable(ID_OBJECT)
        oDB.Columns.AddColumnsTable(ID_OBJECT, mTa.mVariables, True)
    End Sub
#End Region

#Region "Table Index"
    ''' <summary>
    ''' Mets à jour le dictionnaire des indices associé.
    ''' </summary>
    ''' <param name="RowID">Identifiant de la ligne</param>
    ''' <param name="TableRow">Ligne à insérer</param>
    ''' <remarks></remarks>
    Private Sub AddPKandIndexs(ByVal RowID As Integer, ByVal TableRow As String())
        ' Adds the row under RowID to every index in oDB.Indexs whose TABLE_ID is this table.
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                Idx.Insert(RowID, TableRow, True)
            End If

        Next
    End Sub

    ''' <summary>
    ''' Lets AddTable skip all index work when the table has no index at all.
    ''' </summary>
    Private Function HasIndex() As Boolean
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        For Each kvp In oDB.Indexs
            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Rebuilds each index owned by this table, with the same effect as the public
    ''' ReconstruireIndexs, only gathering the indexes from oDB.Indexs directly.
    ''' </summary>
    Private Sub ReconstruitIndex()
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                Idx.ConstruitIndex(True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' An index is touched only when the old and new rows differ in its key values. Its entry is
    ''' removed by the old values and re-added under the same RowID with the new ones.
    ''' </summary>
    Private Sub UpdatePKandIndexs(ByVal RowID As Integer, ByVal OldTableRow As String(), ByVal TableRow As String())
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex
        Dim OK As Boolean

        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                OK = Idx.IsSameKeyValues(OldTableRow, TableRow)
                If Not OK Then
                    Idx.Delete(OldTableRow, False)
                    Idx.Insert(RowID, TableRow, True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Entries are found by the row's values, so the row must be read before it is removed from the
    ''' table.
    ''' </summary>
    Private Sub DeletePKandIndexs(ByVal TableRow As String())
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                Idx.Delete(TableRow, True)
            End If
        Next
    End Sub
#End Region

#Region "Solve SQL Where"
    'Pour : Update et Delete
    ''' <summary>
    ''' Retourne les indices des lignes satisfaisant la condition donnée
    ''' </summary>
    ''' <param name="Where">Condition SQL</param>
    ''' <returns>Array </returns>
    ''' <remarks></remarks>
    Public Function GetRowIDsFromWhereClause(ByVal Where As String) As MyRowIDArray
        ' The solver first gives the candidate rows for the clause's first level. When such a
        ' level exists, the rest of the phrase is handed to a new solver, after the first one is
        ' disposed. If that solver accepts the phrase, the result is the candidates intersected
        ' with its solution, or the candidates alone when nothing is left. Otherwise ClasseParseur
        ' evaluates the phrase against each candidate row's values.
        Dim i As Integer = 0

        Dim P As MyPhraseSolver
        Dim RidArr As MyRowIDArray = New MyRowIDArray

        P = New MyPhraseSolver(Me, Nothing, Where)
        Dim RIDs As MyRowIDArray = P.GetFirstLevelRIDs()

        If P.HasFirstLevel Then
            Where = P.GetPhraseFirstLevel
            P.Dispose()
            P = New MyPhraseSolver(Me, Nothing, Where)
        End If

        If P.IsValide Or Where = "" Then
            If Where = "" Then
                RidArr = RIDs
            Else
                RidArr = MyRowIDArray.Intersect(RIDs, P.Solve)
            End If
        Else
            Dim CP As New Parseur.ClasseParseur
            CP.PasseVariables(mTa.mVariables, mTa.EncodeIN)
            CP.Phrase = Where
            Dim Ligne As String()

            For u As Integer = 0 To RIDs.Count - 1

                Ligne = mTa.RecupLigneTexte(RIDs(u))

                If CP.IsUseVariable Then
                    CP.PasseValues(Ligne)
                    CP.Calcule()
                End If

                If CP.Resultat Then
                    RidArr.Add(u)
                End If
            Next
        End If

        P.Dispose()

        Return RidArr
    End Function
#End Region

#Region "Syntaxe SQL Create Table"

    ''' <summary>
    ''' Returns 0 when the table file does not exist.
    ''' </summary>
    Public Function GetSizeTable() As Long
        Dim FI As IO.FileInfo
        Dim Size As Long = 0

        If IO.File.Exists(mTa.Fichier) Then
            FI = New IO.FileInfo(mTa.Fichier)
            Size += FI.Length
        End If

        Return Size
    End Function

    ''' <summary>
    ''' Sums the FichierINDEX sizes of this table's indexes, counting missing files as 0.
    ''' </summary>
    Public Function GetSizeIndexs() As Long
        Dim Size As Long = 0
        Dim FI As IO.FileInfo
        Dim A As ArrayList
        Dim Im As MyDatabaseIndex

        A = GetArrayIndexs()
        For j As Integer = 0 To A.Count - 1
            Im = A(j)

            If IO.File.Exists(Im.FichierINDEX) Then
                FI = New IO.FileInfo(Im.FichierINDEX)
                Size += FI.Length
            End If
        Next

        Return Size
    End Function

    ''' <summary>
    ''' Looks for .msh and .msx files named after TableName in the database folder; a missing file
    ''' adds 0.
    ''' </summary>
    Public Function GetSizeFondDeCarte() As Long
        Dim Size As Long = 0
        Dim FI As IO.FileInfo

        If IO.File.Exists(oDB.Path & IO.Path.DirectorySeparatorChar & TableName & ".msh") Then
            FI = New IO.FileInfo(oDB.Path & IO.Path.DirectorySeparatorChar & TableName & ".msh")
            Size += FI.Length
        End If
        If IO.File.Exists(oDB.Path & IO.Path.DirectorySeparatorChar & TableName & ".msx") Then
            FI = New IO.FileInfo(oDB.Path & IO.Path.DirectorySeparatorChar & TableName & ".msx")
            Size += FI.Length
        End If

        Return Size
    End Function

    ''' <summary>
    ''' Total size: table file, plus .msh and .msx files, plus index files.
    ''' </summary>
    Public Function GetSize() As Long
        Dim Size As Long = 0

        Size += GetSizeTable()
        Size += GetSizeFondDeCarte()
        Size += GetSizeIndexs()

        Return Size
    End Function

    Public Sub ReconstruireIndexs()
        Dim Im As MyDatabaseIndex
        Dim A As ArrayList

        A = GetArrayIndexs()
        For j As Integer = 0 To A.Count - 1
            Im = A(j)
            Im.ConstruitIndex(True)
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when the current input encoding and Enc have the same body name, ignoring case.
    ''' Otherwise the rows are written to a temporary .selrazo file with Enc as its output encoding
    ''' and the same variable layout. That file then replaces the table file and is deleted.
    ''' </summary>
    Public Sub ChangeEncoding(ByVal Enc As System.Text.Encoding)
        If mTa.EncodeIN.BodyName.ToUpper <> Enc.BodyName.ToUpper Then
            Dim Ta2 As MyTable

            Ta2 = New MyTable
            Ta2.EncodeOUT = Enc
            Ta2.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_ChangeEncode", ".selrazo")
            Ta2.InitTab(mTa.mVariables.Clone)
            Ta2.RempliBrutFromTable(mTa, False)

            IO.File.Copy(Ta2.Fichier, mTa.Fichier, True)
            IO.File.Delete(Ta2.Fichier)
            mTa.Fichier = mTa.Fichier
        End If
    End Sub

    ''' <summary>
    ''' A name already used in the database is refused. The .msh and .msx files are moved first,
    ''' then the .selrazo file. After that the TABLES system file is saved with LockChange set
    ''' around the call, and the MyTable is pointed at the new path last. On any exception only the
    ''' name and path fields are restored, so files already copied stay where they are. The error is
    ''' reported as the table being in use.
    ''' </summary>
    Public Sub Rename(ByVal Newname As String)
        Dim oldName As String
        Dim oldFichierName As String

        If Not oDB.TableExiste(Newname) Then
            oldName = mTableName
            oldFichierName = Fullpath
            Try
                mTableName = Newname
                Fullpath = Config.Fonctions.RenvoiFichier(oDB.Path & IO.Path.DirectorySeparatorChar & mTableName, ".selrazo", False)

                If IO.File.Exists(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msh") Then
                    IO.File.Copy(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msh", _
                                 oDB.Path & IO.Path.DirectorySeparatorChar & mTableName & ".msh", True)
                    IO.File.Delete(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msh")
                End If
                If IO.File.Exists(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msx") Then
                    IO.File.Copy(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msx", _
                                 oDB.Path & IO.Path.DirectorySeparatorChar & mTableName & ".msx", True)
                    IO.File.Delete(oDB.Path & IO.Path.DirectorySeparatorChar & oldName & ".msx")
                End If

                IO.File.Copy(oldFichierName, Fullpath, True)
                IO.File.Delete(oldFichierName)

                oDB.LockChange = True
                oDB.SaveSystemFileTABLES()
                oDB.LockChange = False

                mTa.Fichier = Fullpath
            Catch ex As Exception
                mTableName = oldName
                Fullpath = oldFichierName
                Throw New MyDatabaseException("La table " & oldName & " est en cours d'utilisation.")
            End Try
        Else
            Throw New MyDatabaseException("La table " & Newname & " existe déjà dans la base.")
        End If
    End Sub

#End Region

#Region "Solver liés à la clé primaire"
    ''' <summary>
    ''' Looks up the primary key by ID. Its 1-based ColumnIDs are lowered by one to index
    ''' VariablesAttributs, and Nothing entries are skipped. The result is an empty collection when
    ''' there is no table or no key.
    ''' </summary>
    Public Function GetPrimaryKeyVariables() As MyVariables
        Dim kvp As MyPrimaryKey
        Dim v As MyVariable

        kvp = oDB.PrimaryKeys.Item(ID)

        Dim VARS As New MyVariables

        If mTa IsNot Nothing AndAlso kvp IsNot Nothing Then
            For u As Integer = 0 To kvp.ColumnIDs.Count - 1
                v = mTa.VariablesAttributs.Item(kvp.ColumnIDs(u) - 1)

                If v IsNot Nothing Then
                    VARS.Add(v)
                End If
            Next
        End If

        Return VARS
    End Function

    ''' <summary>
    ''' Returns whatever PrimaryKeys.Item gives for this ID; callers in this class test the result
    ''' for Nothing before using it.
    ''' </summary>
    Public Function GetPrimaryKey() As MyPrimaryKey

        Return oDB.PrimaryKeys.Item(ID)
    End Function

    Public Function IsPrimaryKeyColumn(ByVal C As String) As Boolean
        Dim VARS As MyVariables

        VARS = GetPrimaryKeyVariables()

        If VARS.VariableExiste(C) Then
            Return True
        End If

        Return False
    End Function
#End Region

#Region "Solver liés aux clés étrangères"
    ''' <summary>
    ''' Collects the columns of every foreign key owned by this table. A column used by several keys
    ''' is added once, by name.
    ''' </summary>
    Public Function GetForeignKeysVariables() As MyVariables
        Dim kvp As DictionaryEntry
        Dim Fk As MyForeignKey
        Dim v As MyVariable
        Dim VARS As New MyVariables

        For Each kvp In oDB.ForeignKeys
            Fk = kvp.Value
            If Fk.TableID = ID Then
                For u As Integer = 0 To Fk.ColumnIDs.Count - 1
                    v = mTa.VariablesAttributs.Item(Fk.ColumnIDs(u) - 1)
                    If v IsNot Nothing Then
                        If Not VARS.VariableExiste(v.Nom) Then
                            VARS.Add(v)
                        End If
                    End If
                Next
            End If
        Next

        Return VARS
    End Function

    ''' <summary>
    ''' Returns an empty collection when FK is Nothing or belongs to another table.
    ''' </summary>
    Public Function GetForeignKeyVariables(ByVal FK As MyForeignKey) As MyVariables
        Dim v As MyVariable
        Dim VARS As New MyVariables

        If FK IsNot Nothing AndAlso FK.TableID = ID Then
            For u As Integer = 0 To FK.ColumnIDs.Count - 1
                v = mTa.VariablesAttributs.Item(FK.ColumnIDs(u) - 1)
                If v IsNot Nothing Then
                    If Not VARS.VariableExiste(v.Nom) Then
                        VARS.Add(v)
                    End If
                End If
            Next
        End If

        Return VARS
    End Function

    Public Function IsForeignKeyColumn(ByVal C As String) As Boolean
        Dim VARS As MyVariables

        VARS = GetForeignKeysVariables()

        If VARS.VariableExiste(C) Then
            Return True
        End If

        Return False
    End Function
#End Region

#Region "Index variables"
    ''' <summary>
    ''' Matches the name against each index's own variable list, not the table's.
    ''' </summary>
    Public Function IsIndexVariable(ByVal Name As String) As Boolean
        Dim A As ArrayList
        Dim Idx As MyDatabaseIndex

        A = GetArrayIndexs()

        For u As Integer = 0 To A.Count - 1
            Idx = A.Item(u)
            If Idx.mVariables.VariableExiste(Name) Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the first index on the column in oDB.Indexs enumeration order, or Nothing;
    ''' GetArrayIndexsVariable returns all of them.
    ''' </summary>
    Public Function GetIndexVariable(ByVal Name As String) As MyDatabaseIndex
        Dim A As ArrayList
        Dim Idx As MyDatabaseIndex

        A = GetArrayIndexs()

        For u As Integer = 0 To A.Count - 1
            Idx = A.Item(u)
            If Idx.mVariables.VariableExiste(Name) Then
                Return Idx
            End If
        Next

        Return Nothing
    End Function
#End Region

#Region "Get(Indexs/ForeignKeys/Requetes/Default) ArrayList"
    ''' <summary>
    ''' Builds a new list on each call, so callers may keep it while the database collection
    ''' changes.
    ''' </summary>
    Public Function GetArrayIndexs() As ArrayList
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        Dim D As New ArrayList
        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If Idx.TABLE_ID = ID_OBJECT Then
                D.Add(Idx)
            End If
        Next

        Return D
    End Function

    Public Function GetArrayForeignKeys() As ArrayList
        Dim kvp As DictionaryEntry
        Dim Fk As MyForeignKey

        Dim D As New ArrayList
        For Each kvp In oDB.ForeignKeys

            Fk = oDB.ForeignKeys.Item(kvp.Key)

            If Fk.TableID = ID_OBJECT Then
                D.Add(Fk)
            End If
        Next

        Return D
    End Function

    Public Function GetArrayDefaults() As ArrayList
        Dim kvp As DictionaryEntry
        Dim Dv As MyDefaultValue

        Dim D As New ArrayList
        For Each kvp In oDB.DefaultValues

            Dv = oDB.DefaultValues.Item(kvp.Key)

            If Dv.TableID = ID_OBJECT Then
                D.Add(Dv)
            End If
        Next

        Return D
    End Function

    Public Function GetArrayCheckConstraints() As ArrayList
        Dim kvp As DictionaryEntry
        Dim Ch As MyCheckConstraint

        Dim D As New ArrayList
        For Each kvp In oDB.CheckConstraints

            Ch = kvp.Value

            If Ch.TableID = ID_OBJECT Then
                D.Add(Ch)
            End If
        Next

        Return D
    End Function

    Public Function GetArrayRequetes() As ArrayList
        Dim kvp As DictionaryEntry
        Dim Ch As MyDatabaseRequete

        Dim D As New ArrayList
        For Each kvp In oDB.Requetes

            Ch = kvp.Value

            If Ch.TABLE_ID = ID_OBJECT Then
                D.Add(Ch)
            End If
        Next

        Return D
    End Function

    Public Function GetArrayIndexsVariable(ByVal Name As String) As ArrayList
        Dim kvp As DictionaryEntry
        Dim Idx As MyDatabaseIndex

        Dim D As New ArrayList
        For Each kvp In oDB.Indexs

            Idx = oDB.Indexs.Item(kvp.Key)

            If (Idx.TABLE_ID = ID_OBJECT) AndAlso Idx.mVariables.VariableExiste(Name) Then
                D.Add(Idx)
            End If
        Next

        Return D
    End Function

#End Region

#Region "Get Syntaxe SQL de la table"
    ''' <summary>
    ''' The trailing space lets Dump append the Bulk Values rows directly.
    ''' </summary>
    Public Function GetSQLDataSyntaxeInsertInto() As String
        Dim St As String = ""

        St &= "Insert Into " & TableName & " "

        Return St
    End Function

    ''' <summary>
    ''' Rows ideb to ifin, 1-based and inclusive, each become " Bulk Values (...)", separated by
    ''' CRLF and closed with ";". Numeric values get their comma replaced by a dot, so "3,5" becomes
    ''' 3.5. A range outside 1..N returns "". With ideb greater than ifin inside that range, only
    ''' ";" is returned.
    ''' </summary>
    Public Function GetSQLDataSyntaxe(ByVal ideb As Integer, ByVal ifin As Integer) As String
        If ideb >= 1 And ifin <= mTa.N Then
            Dim StB As New StringBuilder
            For u As Integer = ideb To ifin
                StB.Append(" Bulk Values ")
                Dim R As String() = mTa.RecupLigneTexte(u)

                ' mapage explicite (pas besoin de liste dans Insert Into, accélère l'insertion
                StB.Append("(")
                Dim v As MyVariable
                For i As Integer = 0 To mTa.mVariables.Count - 1
                    v = mTa.mVariables.Item(i)

                    If MyVariable.IsTypeNumeric(v.mType) Then
                        StB.Append(R(i).Replace(",", "."))
                    Else
                        ' Backslashes are doubled before quotes are escaped. The other order would
                        ' double the backslash just added before each quote. Example: It's becomes
                        ' 'It\'s'.
                        R(i) = R(i).Replace("\", "\\")
                        R(i) = R(i).Replace("'", "\'")
                        StB.Append("'")
                        StB.Append(R(i))
                        StB.Append("'")
                    End If

                    If i < mTa.mVariables.Count - 1 Then
                        StB.Append(",")
                    End If
                Next
                StB.Append(")")
                If u < ifin Then
                    StB.Append(vbCrLf)
                End If
            Next

            StB.Append(";")

            Return StB.ToString
        End If
        Return ""
    End Function

    Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
        Dim St As String
        St = "Drop Table " & TableName & ";"
        Return St
    End Function

    ''' <summary>
    ''' The column list has one tab-indented line per variable, commas between them, and ");" on its
    ''' own line.
    ''' </summary>
    Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
        Dim St As String = ""

        If WithDrop Then
            St &= GetDropSyntaxe() & vbCrLf
        End If

        St &= "Create Table " & TableName & " (" & vbCrLf
        Dim v As MyVariable
        For i As Integer = 0 To mTa.mVariables.Count - 1
            v = mTa.mVariables.Item(i)
            St &= vbTab & v.ToDatabaseExportString() & " "
            If i < mTa.mVariables.Count - 1 Then
                St &= "," & vbCrLf
            Else
                St &= vbCrLf
            End If
        Next
        St &= ");" & vbCrLf

        Return St
    End Function

    ''' <summary>
    ''' Writes to FW, when given, and returns as text the statements for this table's indexes,
    ''' foreign keys, defaults, check constraints and queries. In SQL mode an index is written as
    ''' its create statement. Otherwise a header with the .idx file's size is written, followed by
    ''' that file's raw bytes, and only the create statement goes into the returned text. Foreign
    ''' keys only go into the returned text.
    ''' </summary>
    Public Function GetSyntaxeContrainte(ByVal FW As IO.BinaryWriter, ByVal WithDrop As Boolean, ByVal WithSQL As Boolean, ByVal Buffer As Integer) As String
        Dim ARR As ArrayList
        Dim TST As String
        Dim s As String = ""
        Dim r As Integer
        Dim k, n As Integer
        Dim lon As Long
        Dim Iduck As MyDatabaseIndex
        Dim FKey As MyForeignKey
        Dim DefV As MyDefaultValue
        Dim CkC As MyCheckConstraint
        Dim Req As MyDatabaseRequete
        Dim Bin As Byte()
        Dim SR As IO.FileStream
        Dim BR As IO.BinaryReader

        ARR = GetArrayIndexs()
        For k = 0 To ARR.Count - 1
            Iduck = ARR.Item(k)

            If WithSQL Then
                TST = Iduck.GetCreateSyntaxe(WithDrop) & vbCrLf
                If FW IsNot Nothing Then
                    ' Written as characters, like the table's Insert block: the restore skips only one
                    ' byte of Write(String)'s length prefix, which takes 2 from 128 bytes on.
                    FW.Write(TST.ToCharArray)
                End If
                s &= TST
            Else
                ' The .idx path is FichierINDEX with its last four characters replaced, so
                ' "I1.xyz" becomes "I1.idx".
                Dim FIN As New IO.FileInfo(Iduck.FichierINDEX.Substring(0, Iduck.FichierINDEX.Length - 4) & ".idx")
                TST = Iduck.GetCreateIDXSyntaxe & " Length " & FIN.Length.ToString() & " ;"

                If FW IsNot Nothing Then
                    FW.Write(TST.ToCharArray)
                    SR = New IO.FileStream(Iduck.FichierINDEX.Substring(0, Iduck.FichierINDEX.Length - 4) & ".idx", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                    BR = New IO.BinaryReader(SR)
                    ' Bytes are copied in chunks of 1024*Buffer, and Buffer must be at least 1 for
                    ' lon to advance. Example: 2500 bytes with Buffer 1 are read as 1024, 1024 and
                    ' then the remaining 452. lon jumps to the last byte of each chunk, and the
                    ' loop step adds one more.
                    r = 1024 * Buffer
                    n = 0
                    For lon = 1 To FIN.Length
                        If lon + r - 1 <= FIN.Length Then
                            Bin = BR.ReadBytes(r)
                            n = n + r
                            lon = lon + (r - 1)
                        Else
                            Bin = BR.ReadBytes((FIN.Length - lon + 1))
                            n = n + (FIN.Length - lon + 1)
                            lon = FIN.Length
                        End If
                        FW.Write(Bin)
                    Next

                    BR.Close()
                    SR.Close()
                    TST = Iduck.GetCreateSyntaxe(WithDrop) & vbCrLf
                    s &= TST
                End If
            End If
        Next

        'FOREIGNKEYS
        ARR = GetArrayForeignKeys()
        For k = 0 To ARR.Count - 1
            FKey = ARR.Item(k)

            ' A dump writes the foreign keys after all its tables (MyDatabase.Dump), so the tables they
            ' reference are restored first.
            TST = FKey.GetCreateSyntaxe(WithDrop) & vbCrLf
            s &= TST
        Next

        'DEFAULTVALUES
        ARR = GetArrayDefaults()
        For k = 0 To ARR.Count - 1
            DefV = ARR.Item(k)

            TST = DefV.GetCreateSyntaxe(WithDrop) & vbCrLf
            If FW IsNot Nothing Then
                FW.Write(TST.ToCharArray)
            End If
            s &= TST
        Next

        'CHECKCONSTRAINTS
        ARR = GetArrayCheckConstraints()
        For k = 0 To ARR.Count - 1
            CkC = ARR.Item(k)

            TST = CkC.GetCreateSyntaxe(WithDrop) & vbCrLf
            If FW IsNot Nothing Then
                FW.Write(TST.ToCharArray)
            End If
            s &= TST
        Next

        'QUERIES
        ARR = GetArrayRequetes()
        For k = 0 To ARR.Count - 1
            Req = ARR.Item(k)

            TST = Req.GetCreateSyntaxe(WithDrop) & vbCrLf
            If FW IsNot Nothing Then
                FW.Write(TST.ToCharArray)
            End If
            s &= TST
        Next

        Return s
    End Function

    ''' <summary>
    ''' Writes, in this order, the create or drop text, the data, the constraint block from
    ''' GetSyntaxeContrainte, and then the .msh and .msx files. r is the same chunk size used for
    ''' every raw file copy below.
    ''' </summary>
    Public Sub Dump(ByVal FW As IO.BinaryWriter, ByVal WithData As Boolean, ByVal WithDrop As Boolean, ByVal WithSql As Boolean, ByVal Buffer As Integer)
        Dim St, SyntQ As String
        Dim FQ, FQBIN As IO.FileInfo

        Dim SR As IO.FileStream
        Dim BR As IO.BinaryReader
        Dim r, i, n As Integer
        Dim lon As Long
        Dim Bin As Byte()

        ' Without SQL, only the optional drop statement comes before the raw .selrazo content.
        If WithSql Then
            FW.Write((GetCreateSyntaxe(WithDrop) & vbCrLf & vbCrLf).ToCharArray)
        Else
            If WithDrop Then
                FW.Write((GetDropSyntaxe() & vbCrLf & vbCrLf).ToCharArray)
            End If
        End If

        r = 1024 * Buffer
        If WithData Then
            If WithSql Then
                St = GetSQLDataSyntaxeInsertInto()
                i = 1
                For n = 1 To mTa.N
                    ' Batches close when n is 10000 past the batch start, or at the last row.
                    ' Example: 25000 rows give statements for rows 1–10001, 10002–20002 and
                    ' 20003–25000. An empty table writes no Insert statement.
                    If n - i = 10000 Or n = mTa.N Then
                        ' Written as characters, without the length prefix of Write(String): from 128 bytes on
                        ' that prefix takes 2 bytes or more, of which the restore only skips one.
                        FW.Write((St & GetSQLDataSyntaxe(i, n)).ToCharArray)
                        FW.Write(vbCrLf)
                        i = n + 1
                    End If
                Next
            Else
                Dim s As String = IO.Path.ChangeExtension(Fullpath, Nothing)
                FQ = New IO.FileInfo(s & ".selrazo")
                ' The byte length in the header tells a reader how many raw .selrazo bytes follow
                ' it.
                SyntQ = "Create SELRAZO " & TableName & " Length " & FQ.Length.ToString() & " ;"
                FW.Write(SyntQ.ToCharArray)
                SR = New IO.FileStream(s & ".selrazo", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                BR = New IO.BinaryReader(SR)
                n = 0
                For lon = 1 To FQ.Length
                    If lon + r - 1 <= FQ.Length Then
                        Bin = BR.ReadBytes(r)
                        n = n + r
                        lon = lon + (r - 1)
                    Else
                        Bin = BR.ReadBytes((FQ.Length - lon + 1))
                        n = n + (FQ.Length - lon + 1)
                        lon = FQ.Length
                    End If
                    FW.Write(Bin)
                Next
                BR.Close()
                SR.Close()
            End If
        End If

        GetSyntaxeContrainte(FW, WithDrop, WithSql, Buffer)

        If HasMSH() Then
            Dim s As String = IO.Path.ChangeExtension(Fullpath, Nothing)
            FQ = New IO.FileInfo(s & ".msh")
            FQBIN = New IO.FileInfo(s & ".msx")
            ' One header carries both lengths, then the .msh bytes and the .msx bytes follow back
            ' to back.
            SyntQ = "Create MSH " & TableName & " Length " & FQ.Length.ToString() & " LengthMSX " & FQBIN.Length.ToString() & " ;"
            FW.Write(SyntQ.ToCharArray)
            SR = New IO.FileStream(s & ".msh", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            BR = New IO.BinaryReader(SR)
            n = 0
            For lon = 1 To FQ.Length
                If lon + r - 1 <= FQ.Length Then
                    Bin = BR.ReadBytes(r)
                    n = n + r
                    lon = lon + (r - 1)
                Else
                    Bin = BR.ReadBytes((FQ.Length - lon + 1))
                    n = n + (FQ.Length - lon + 1)
                    lon = FQ.Length
                End If
                FW.Write(Bin)
            Next
            BR.Close()
            SR.Close()
            SR = New IO.FileStream(s & ".msx", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            BR = New IO.BinaryReader(SR)
            n = 0
            For lon = 1 To FQBIN.Length
                If lon + r - 1 <= FQBIN.Length Then
                    Bin = BR.ReadBytes(r)
                    n = n + r
                    lon = lon + (r - 1)
                Else
                    Bin = BR.ReadBytes((FQBIN.Length - lon + 1))
                    n = n + (FQBIN.Length - lon + 1)
                    lon = FQBIN.Length
                End If
                FW.Write(Bin)
            Next
            BR.Close()
            SR.Close()
        End If
    End Sub

    ''' <summary>
    ''' Only the .msh file is checked; HasMSX checks the .msx file separately.
    ''' </summary>
    Public Function HasMSH() As Boolean
        Dim s As String = IO.Path.ChangeExtension(Fullpath, Nothing)
        If IO.File.Exists(s & ".msh") Then
            Return True
        End If
        Return False
    End Function

    Public Function HasMSX() As Boolean
        Dim s As String = IO.Path.ChangeExtension(Fullpath, Nothing)
        If IO.File.Exists(s & ".msx") Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The table file is removed by its MyTable. Errors while deleting the .msh and .msx files are
    ''' swallowed, so the method continues even if they are locked.
    ''' </summary>
    Public Sub DeleteFiles()
        Dim s As String
        If Table IsNot Nothing Then
            Table.EffaceFichier()
        End If
        If HasMSH() Then
            s = IO.Path.ChangeExtension(Fullpath, Nothing)
            Try
                IO.File.Delete(s & ".msh")
            Catch ex As Exception
            End Try
        End If
        If HasMSX() Then
            s = IO.Path.ChangeExtension(Fullpath, Nothing)
            Try
                IO.File.Delete(s & ".msx")
            Catch ex As Exception
            End Try
        End If
    End Sub
#End Region


    ''' <summary>
    ''' Same storage as the public ID field.
    ''' </summary>
    Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
        Get
            Return ID
        End Get
        Set(ByVal value As Integer)
            ID = value
        End Set
    End Property

    ''' <summary>
    ''' Opens the data form modally on the table; does nothing when no MyTable is loaded.
    ''' </summary>
    Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
        Dim propForm As Selrazo.Data.Formes.Donnees

        If mTa IsNot Nothing Then

            propForm = New Selrazo.Data.Formes.Donnees(mTa, TableName)

            propForm.ShowDialog()

        End If

    End Sub

    Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
        Get
            Return mTypeDBObjet
        End Get
    End Property

End Class
End Namespace
