' Holds the database's default values, keyed by integer ID and saved in SelrazoDB.Default.selrazo.
' Each entry ties a key name to one column of one table and a default text. The constructor loads
' the file; malformed rows and rows pointing at unknown tables are reported and dropped. The file
' is then rewritten so only accepted rows remain. Adding by name checks that the name is unique
' and tests the value against the target column before an ID is allocated. Add, Remove and
' ClearDefault change memory only; SaveSystemFile must be called to save them.
Imports Selrazo.Parseur

Namespace Database
Public Class MyDefaultValues
    Inherits System.Collections.DictionaryBase
    Private oDB As MyDatabase

    Public Sub New(ByVal Parent As MyDatabase)
        oDB = Parent
        ' Lecture de la liste des valeurs par défaut de la base
        Open()
    End Sub

    ''' <summary>
    ''' A missing ID returns Nothing.
    ''' </summary>
    Default Public Property Item(ByVal ID As Integer) As MyDefaultValue
        Get
            Try
                Return Dictionary.Item(ID)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyDefaultValue)
            Dictionary.Item(ID) = Value
        End Set
    End Property

    ''' <summary>
    ''' A linear scan ignoring case. The setter overwrites the first match under its ID and does
    ''' nothing when no name matches.
    ''' </summary>
    Default Public Property Item(ByVal KeyName As String) As MyDefaultValue
        Get
            For Each DE As DictionaryEntry In Dictionary
                Dim df As MyDefaultValue = Me.Item(DE.Key)
                If df.KeyName.ToUpper = KeyName.ToUpper Then
                    Return df
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MyDefaultValue)
            For Each DE As DictionaryEntry In Dictionary
                Dim df As MyDefaultValue = Me.Item(DE.Key)
                If df.KeyName.ToUpper = KeyName.ToUpper Then
                    Dictionary.Item(DE.Key) = Value
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Sub Add(ByVal ID As Integer, ByVal P As MyDefaultValue)
        Dictionary.Add(ID, P)
    End Sub

    ''' <summary>
    ''' The ID always comes from GetFreeID. Nothing is added, and no error is raised, when the name
    ''' is taken or the value fails IsValideDefautValue.
    ''' </summary>
    Public Sub Add(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal ColumnID As Integer, ByVal DefautValue As String)
        If Not KeyNameExiste(KeyName) Then
            If IsValideDefautValue(Table_ID, ColumnID, DefautValue) Then
                Dim NewID As Integer = GetFreeID()
                Dim df As MyDefaultValue = New MyDefaultValue(Parent, NewID, KeyName, Table_ID, ColumnID, DefautValue)
                Dictionary.Add(NewID, df)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column IDs are 1-based: ColumnID 1 reads variable index 0. The candidate value is assigned
    ''' to the column variable itself, so that variable keeps it afterwards. The value is accepted
    ''' when GetTypeValeur returns neither an empty string nor a comma.
    ''' </summary>
    Public Function IsValideDefautValue(ByVal Table_ID As Integer, ByVal ColumnID As Integer, ByVal DefautValue As String) As Boolean
        ' A table ID that the parent does not hold, or a missing column, makes the value invalid.
        Dim Table As MyDatabaseTable = oDB(Table_ID)
        If Not Table Is Nothing Then
            Dim Vari As MyVariable = Table.Table.mVariables(ColumnID - 1)
            If Not Vari Is Nothing Then
                Vari.Valeur = DefautValue
                Dim strT As String = Vari.GetTypeValeur
                If strT <> "," And strT <> "" Then
                    Return True
                End If
            End If
        End If
        Return False
    End Function

    Public Function GetFreeKeyName(ByVal TableName As String) As String
        Dim Index As Integer = 1
        ' Names have the form DF_, the table name in upper case, an underscore, and a number. For
        ' table Clients with DF_CLIENTS_1 taken, this returns DF_CLIENTS_2.
        Do While KeyNameExiste("DF_" & TableName.ToUpper & "_" & Index.ToString)
            Index += 1
        Loop
        Return "DF_" & TableName.ToUpper & "_" & Index.ToString
    End Function

    Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
        For Each DE As DictionaryEntry In Dictionary
            Dim P As MyDefaultValue = Me.Item(DE.Key)
            If P.KeyName.ToUpper = KeyName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function KeyExiste(ByVal ID_OBJECT As Integer) As Boolean
        Return Dictionary.Contains(ID_OBJECT)
    End Function

    ''' <summary>
    ''' Returns the smallest unused positive ID; for example, 2 when only 1 and 3 exist.
    ''' </summary>
    Friend Function GetFreeID() As Integer
        Dim Existe As Boolean = False
        Dim IDO As Integer = 1
        Do While Not Existe
            If Not Dictionary.Contains(IDO) Then
                Return IDO
            End If
            IDO += 1
        Loop
        Return -1
    End Function

    ''' <summary>
    ''' Unknown IDs are ignored.
    ''' </summary>
    Public Sub Remove(ByVal ID As Integer)
        If Dictionary.Contains(ID) Then
            Dictionary.Remove(ID)
        End If
    End Sub

    ''' <summary>
    ''' Copies the values, sorts them with Comparer, and returns them in a new list.
    ''' </summary>
    Public Function toArray(ByVal Comparer As System.Collections.IComparer) As ArrayList
        Dim Arr As New ArrayList()
        For Each DE As DictionaryEntry In Me
            Arr.Add(DE.Value)
        Next
        Arr.Sort(Comparer)
        Dim Arr2 As New ArrayList()
        For i As Integer = 0 To Arr.Count - 1
            Arr2.Add(Arr(i))
        Next
        Return Arr2
    End Function

    Public Function toArray() As ArrayList
        Dim Arr As ArrayList = toArray(New MyDatabaseDefaultValueComparer)
        Return Arr
    End Function

    Public Sub Open()
        OpenDatabaseDefault()
    End Sub

    Private Sub OpenDatabaseDefault()
        ' Entries are cleared first, so reopening replaces the in-memory set.
        Me.Clear()
        Dim Tab As New MyTable
        Tab.Fichier = FichierDEFAULT
            For i As Integer = 1 To Tab.N
        ' The Try sits inside the loop, so a failing row is reported with its line number and
        ' reading goes on with the next row.
        Try
                ' Fields 0 to 4 follow GetStructure: ID, KEY_NAME, TABLE_ID, COLUMN_ID,
                ' DEFAULT_VALUE. The default text itself is not checked and may be empty.
                Dim Ligne() As String = Tab.RecupLigneTexte(i)
                Dim ID_OBJECT As String = Ligne(0)
                Dim Name As String = Ligne(1)
                Dim TABLE_ID As String = Ligne(2)
                Dim ColumnID As String = Ligne(3)
                Dim DefautValue As String = Ligne(4)
                If IsNumeric(ID_OBJECT) And IsNumeric(TABLE_ID) And IsNumeric(ColumnID) And Name <> "" Then
                    If Not Dictionary.Contains(CInt(ID_OBJECT)) Then
                        ' A row is kept only when the table it refers to exists in the parent
                        ' database.
                        If oDB.Contains(CInt(TABLE_ID)) Then
                            Dim df As MyDefaultValue = New MyDefaultValue(oDB, ID_OBJECT, Name, TABLE_ID, ColumnID, DefautValue)
                            Dictionary.Add(CInt(ID_OBJECT), df)
                        Else
                            onMessageErreur("Problème dans la table système DEFAULT: Ligne " & i.ToString & ", TABLE_ID = " & TABLE_ID & " est introuvable.")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système DEFAULT: Ligne " & i.ToString & ", ID = " & TABLE_ID & " Key = " & ID_OBJECT & " en doublon")
                    End If
                Else
                    onMessageErreur("Problème dans la table système DEFAULT: Ligne " & i.ToString & ", ID = " & ID_OBJECT)
                End If
        Catch ex As Exception
            onMessageErreur("Problème dans la table système DEFAULT: Ligne " & i.ToString & ". " & ex.Message)
        End Try
            Next
        Tab.CloseTable()
        ' Rewriting the file straight after loading removes rejected and duplicate rows from it
        ' for good.
        SaveSystemFile()
    End Sub

    Public Sub ClearDefault(ByVal TABLE_ID As Integer)
        ' Keys are collected first and removed in a second loop, because removing from the
        ' dictionary while enumerating it would break the enumeration.
        Dim Arr As New ArrayList()
        For Each DE As DictionaryEntry In Me
            Dim df As MyDefaultValue = DE.Value
            If df.TableID = TABLE_ID Then
                Arr.Add(DE.Key)
            End If
        Next
        For i As Integer = 0 To Arr.Count - 1
            Dictionary.Remove(Arr(i))
        Next
    End Sub

    Public ReadOnly Property FichierDEFAULT() As String
        Get
            Return oDB.Path & "\SelrazoDB.Default.selrazo"
        End Get
    End Property

    Public Sub SaveSystemFile()
        ' On enregistre la chose en TABLE
        Dim Tab As New MyTable
        ' Uses the same temporary-file scheme as the views table: the real file is overwritten
        ' only after the temporary one is fully written and closed.
        Tab.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_Default", ".selrazo")
        Dim Struct As MyVariables = GetStructure()
        Tab.InitTab(Struct)
        Try
            Dim TV() As String = New String(4) {}
            Dim Arr As ArrayList = toArray(New MyIDatabaseComparer)
            For i As Integer = 0 To Arr.Count - 1
                Dim DW As MyDefaultValue = Arr(i)
                TV(0) = DW.ID_OBJECT.ToString
                TV(1) = DW.KeyName
                TV(2) = DW.TableID.ToString
                TV(3) = DW.ColumnID.ToString
                TV(4) = DW.DefaultValue
                Struct.SetValues(TV)
                Tab.RempliTab(Struct, False)
            Next
            Tab.RempliFin()
            Tab.CloseTable()
            IO.File.Copy(Tab.Fichier, FichierDEFAULT, True)
            IO.File.Delete(Tab.Fichier)
            oDB.onChange()
        Catch ex As Exception
            ' On failure the error goes to the parent and the temporary file is removed.
            onMessageErreur("Problème lors de l'enregistrement de la table système DEFAULT: " & ex.Message)
            Tab.RempliFin()
            Tab.CloseTable()
            IO.File.Delete(Tab.Fichier)
        End Try
    End Sub

    ''' <summary>
    ''' The column order must match the TV indices in SaveSystemFile and the Ligne indices in
    ''' OpenDatabaseDefault.
    ''' </summary>
    Public Shared Function GetStructure() As MyVariables
        ' Structure de la table de systeme des valeurs par défaut
        Dim Variables As New MyVariables

        Variables.Add("ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        Variables.Add("KEY_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
        Variables.Add("TABLE_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        Variables.Add("COLUMN_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        Variables.Add("DEFAULT_VALUE", MyVariable.TypeDeVariable.C, "", "", 512)

        Return Variables
    End Function

    Friend Sub onMessageErreur(ByVal msg As String)
        oDB.onMessageErreur(msg)
    End Sub

    Friend Sub onChange()
        oDB.onChange()
    End Sub

End Class
End Namespace
