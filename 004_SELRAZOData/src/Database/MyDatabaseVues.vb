' Keeps the database's views in memory, keyed by integer ID, and mirrors them to the
' SelrazoDB.Vues.selrazo system table in the database folder. The constructor loads that table at
' once, so the parent's Path must already be valid. Remove and MyDatabaseVue.Rename both end with
' SaveSystemFile, which rewrites the whole table through a temporary file and raises the parent's
' change notice. Name lookups scan every entry and compare names ignoring case, while ID lookups
' go straight to the dictionary.
Imports Selrazo.Parseur

Namespace Database
Public Class MyDatabaseVues
    Inherits System.Collections.DictionaryBase

    Private oDB As MyDatabase
    Public Sub New(ByVal Parent As MyDatabase)
        oDB = Parent
        Open()
    End Sub

    ''' <summary>
    ''' A missing ID returns Nothing rather than raising an error.
    ''' </summary>
    Default Public Property Item(ByVal ID As Integer) As MyDatabaseVue
        Get
            Try
                Return Dictionary.Item(ID)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyDatabaseVue)
            Dictionary.Item(ID) = Value
        End Set
    End Property

    ''' <summary>
    ''' A linear scan where the first entry whose name matches, ignoring case, wins. The setter
    ''' replaces that entry's value under its existing ID and adds nothing when no name matches.
    ''' </summary>
    Default Public Property Item(ByVal KeyName As String) As MyDatabaseVue
        Get
            For Each DE As DictionaryEntry In Dictionary
                Dim P As MyDatabaseVue = Me.Item(DE.Key)
                If P.KeyName.ToUpper = KeyName.ToUpper Then
                    Return P
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MyDatabaseVue)
            For Each DE As DictionaryEntry In Dictionary
                Dim P As MyDatabaseVue = Me.Item(DE.Key)
                If P.KeyName.ToUpper = KeyName.ToUpper Then
                    Dictionary.Item(DE.Key) = Value
                    Exit For
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The underlying Hashtable throws when the ID is already present; use GetFreeID to pick a new
    ''' one.
    ''' </summary>
    Public Sub Add(ByVal ID As Integer, ByVal P As MyDatabaseVue)
        Dictionary.Add(ID, P)
    End Sub

    Public Sub Add(ByVal Parent As MyDatabase, ByVal ID As Integer, ByVal KeyName As String, ByVal SQL As String)
        Dim DatabaseVue As MyDatabaseVue = New MyDatabaseVue(Parent, ID, KeyName, SQL)
        Add(ID, DatabaseVue)
    End Sub

    Public Function GetFreeKeyName() As String
        Dim Index As Integer = 1
        ' Counts up from 1 until a name is free, ignoring case. With Vue_1 and Vue_2 taken, it
        ' returns Vue_3.
        Do While KeyNameExiste("Vue_" & Index.ToString)
            Index += 1
        Loop
        Return "Vue_" & Index.ToString
    End Function

    Public Function KeyNameExiste(ByVal KeyName As String) As Boolean
        For Each DE As DictionaryEntry In Dictionary
            Dim P As MyDatabaseVue = Me.Item(DE.Key)
            If P.KeyName.ToUpper = KeyName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns -1 when no view has this name.
    ''' </summary>
    Public Function GetKeyIDFromName(ByVal KeyName As String) As Integer
        For Each DE As DictionaryEntry In Dictionary
            Dim P As MyDatabaseVue = Me.Item(DE.Key)
            If P.KeyName.ToUpper = KeyName.ToUpper Then
                Return P.ID_OBJECT
            End If
        Next
        Return -1
    End Function

    Public Function KeyExiste(ByVal ID As Integer) As Boolean
        Return Dictionary.Contains(ID)
    End Function

    ''' <summary>
    ''' Dropping a view also drops its entries in the parent's column list. Both the column system
    ''' file and this collection's file are then rewritten.
    ''' </summary>
    Public Sub Remove(ByVal ID As Integer)
        If Dictionary.Contains(ID) Then
            Dictionary.Remove(ID)
            ' Suppression des variables de la vue
            oDB.Columns.RemoveColumnsVue(ID)
            ' Et sauvegarde le fichier de la table de Systeme des variables
            oDB.Columns.SaveSystemFile()
            'Sauvegarde le fichier
            SaveSystemFile()
            oDB.onChange()
        End If
    End Sub

    Public Sub Remove(ByVal KeyName As String)
        ' An unknown name gives -1, which matches no entry unless one was stored under -1, so
        ' normally nothing is removed.
        Dim ID As Integer = GetKeyIDFromName(KeyName)
        Remove(ID)
    End Sub

    ''' <summary>
    ''' Returns the smallest unused positive ID; for example, 3 when IDs 1, 2 and 4 are taken.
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
    ''' Copies the values, sorts them with Comparer, and returns the result in a fresh list.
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

    ''' <summary>
    ''' The default order is by view name, ignoring case.
    ''' </summary>
    Public Function toArray() As ArrayList
        Dim Arr As ArrayList = toArray(New MyDatabaseVueComparer)
        Return Arr
    End Function

    Public Sub Open()
        OpenDatabaseVues()
    End Sub

    Private Sub OpenDatabaseVues()
        ' The collection is emptied first, so reopening replaces the views rather than merging
        ' them.
        Me.Clear()
        Dim Tab As New MyTable
        Tab.Fichier = FichierVUES
        ' The Try wraps the whole loop, so an exception on one row silently ends loading and the
        ' rows after it are not read.
        Try
            For i As Integer = 1 To Tab.N
                ' Fields 0 to 2 follow GetStructure: REQ_ID, REQ_NAME, SQL.
                Dim Ligne() As String = Tab.RecupLigneTexte(i)
                Dim ID_OBJECT As String = Ligne(0)
                Dim Name As String = Ligne(1)
                Dim SQL As String = Ligne(2)
                ' A row needs a numeric ID, a non-empty name and non-empty SQL. Rejected rows and
                ' duplicate-ID rows are reported through the parent and skipped.
                If IsNumeric(ID_OBJECT) And Name <> "" And SQL <> "" Then
                    If Not Dictionary.Contains(CInt(ID_OBJECT)) Then
                        Dim DatabaseVue As MyDatabaseVue = New MyDatabaseVue(oDB, ID_OBJECT, Name, SQL)
                        Dictionary.Add(CInt(ID_OBJECT), DatabaseVue)
                    Else
                        onMessageErreur("Problème dans la table système VUES: Ligne " & i.ToString & ", ID = " & ID_OBJECT & " en doublon")
                    End If
                Else
                    onMessageErreur("Problème dans la table système VUES: Ligne " & i.ToString & ", ID = " & ID_OBJECT)
                End If
            Next
        Catch ex As Exception
        End Try
        Tab.CloseTable()
    End Sub

    Public ReadOnly Property FichierVUES() As String
        Get
            Return oDB.Path & "\SelrazoDB.Vues.selrazo"
        End Get
    End Property

    Friend Sub SaveSystemFile()
        ' On enregistre la chose en TABLE
        Dim Tab As New MyTable
        ' Rows are first written to a temporary file. Only after that file is complete and closed
        ' is it copied over the real system file and deleted.
        Tab.NouveauFichier = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_Vues", ".selrazo")
        Dim Struct As MyVariables = GetStructure()
        Tab.InitTab(Struct)
        Try
            Dim TV() As String = New String(2) {}
            Dim Arr As ArrayList = toArray(New MyIDatabaseComparer)
            For i As Integer = 0 To Arr.Count - 1
                Dim DW As MyDatabaseVue = Arr(i)
                TV(0) = DW.ID_OBJECT.ToString
                TV(1) = DW.KeyName
                TV(2) = DW.SQL
                Struct.SetValues(TV)
                Tab.RempliTab(Struct, False)
            Next
            Tab.RempliFin()
            Tab.CloseTable()
            IO.File.Copy(Tab.Fichier, FichierVUES, True)
            IO.File.Delete(Tab.Fichier)
            oDB.onChange()
        Catch ex As Exception
            ' On failure the error is reported to the parent and the temporary file is discarded.
            onMessageErreur("Problème lors de la sauvegarde de la table système VUES: " & ex.Message)
            Tab.RempliFin()
            Tab.CloseTable()
            IO.File.Delete(Tab.Fichier)
        End Try
    End Sub

    ''' <summary>
    ''' The column order here must match the TV indices in SaveSystemFile and the Ligne indices in
    ''' OpenDatabaseVues.
    ''' </summary>
    Public Shared Function GetStructure() As MyVariables
        ' Structure de la table de systeme des vues
        Dim Variables As New MyVariables

        Variables.Add("REQ_ID", MyVariable.TypeDeVariable.Numeric, "0", "")
        Variables.Add("REQ_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
        Variables.Add("SQL", MyVariable.TypeDeVariable.C, "", "", 4096)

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
