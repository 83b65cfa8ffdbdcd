' Represents one stored database view: its ID, its name, its SELECT text, and the columns it
' returned the last time it ran. ExecuteQueury cleans the SQL and runs it through a
' ClasseProcDATABASE. On success it copies the result's columns into the view and registers them
' again with the parent database's column list. Compile events and file-copy callbacks are passed
' on to the parent MyDatabase when one is set. Rename uses the parent's MyDatabaseVues collection
' to check for name clashes and to save the change.
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Database
Public Class MyDatabaseVue
    Implements IDatabaseObject

    Private oDB As MyDatabase
    ''' <summary>
    ''' Set to Vue in the constructor and exposed only read-only, so every instance reports itself
    ''' as a view.
    ''' </summary>
    Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
    Private mID As Integer
    Private mKeyName As String
    Private mSQL As String
    ''' <summary>
    ''' Column definitions of the view; each successful ExecuteQueury replaces them with a clone of
    ''' the result columns.
    ''' </summary>
    Private mVariables As New MyVariables

    Public Sub New(ByVal Parent As MyDatabase, ByVal ID As Integer, ByVal KeyName As String, ByVal SQL As String)
        oDB = Parent
        mID = ID
        mKeyName = KeyName
        mSQL = SQL
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Vue
    End Sub

    Public Property KeyName() As String
        Get
            Return mKeyName
        End Get
        Set(ByVal Value As String)
            mKeyName = Value
        End Set
    End Property

    Public Property SQL() As String
        Get
            Return mSQL
        End Get
        Set(ByVal Value As String)
            mSQL = Value
        End Set
    End Property

    Public Property Variables() As MyVariables
        Get
            Return mVariables
        End Get
        Set(ByVal Value As MyVariables)
            mVariables = Value
        End Set
    End Property

    Public ReadOnly Property DataBase() As MyDatabase
        Get
            Return oDB
        End Get
    End Property

    ''' <summary>
    ''' The query runs against DB, but column registration and the change notice always go to the
    ''' owning database oDB. Any exception is swallowed and Nothing is returned. A Nothing result
    ''' from the processor is also passed back as Nothing.
    ''' </summary>
    Public Function ExecuteQueury(ByVal DB As MyDatabase) As MyDatabaseTable
        Dim Proc As New ClasseProcDATABASE
        Proc.Database = DB
        AddHandler Proc.Compile, AddressOf Me.onCompile
        Try
            Dim Query As String = GetRequete()
            ' One trailing semicolon is dropped before execution, so "Select * From T;" becomes
            ' "Select * From T".
            If Query.EndsWith(";") Then
                Query = Query.Substring(0, Query.Length - 1)
            End If
            Dim Table As MyDatabaseTable = Proc.ExecuteQueury(Query)
            If Not Table Is Nothing Then
                mVariables = Table.Table.mVariables.Clone
                ' The view's old columns are removed before the new ones are added, so repeated
                ' runs do not pile up stale entries.
                DataBase.Columns.RemoveColumnsVue(ID_OBJECT)
                DataBase.Columns.AddColumnsVue(ID_OBJECT, mVariables, True)
                DataBase.onChange()
            End If
            Return Table
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Private Function GetRequete() As String
        Dim Contenu As String = mSQL
        Contenu = MyCodeFonctions.NettoyeCode(Contenu)
        Return Contenu
    End Function

    Public Sub Rename(ByVal Newname As String)
        ' The check ignores case and includes this view's own name. Changing only the case of the
        ' name, for example Vue_1 to VUE_1, therefore throws.
        If Not oDB.Vues.KeyNameExiste(Newname) Then
            KeyName = Newname
            oDB.Vues.SaveSystemFile()
        Else
            Throw New MyDatabaseException("La vue " & Newname & " existe déjà dans la base.")
        End If
    End Sub

    Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
        Get
            Return mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
    End Sub

    Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
        Get
            Return mTypeDBObjet
        End Get
    End Property

    Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
        Dim Texte As String = ""

        Texte = "Drop View " & KeyName & ";"

        Return Texte
    End Function

    ''' <summary>
    ''' With WithDrop True and KeyName Vue_1, the text is the drop statement, a CRLF, "Create View
    ''' Vue_1 As", a CRLF, then the SQL followed by a semicolon.
    ''' </summary>
    Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
        Dim Texte As String = ""
        If WithDrop Then
            Texte &= GetDropSyntaxe() & vbCrLf
        End If
        Texte &= "Create View " & KeyName & " As" & vbCrLf
        Texte &= SQL & ";"
        Return Texte
    End Function

    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        If Not oDB Is Nothing Then
            oDB.onCompile(Code, Silent, Forced)
        End If
    End Sub


    Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        If Not oDB Is Nothing Then
            oDB.onCopieFicSansDecomp(TabIn, TabOut, KeepVars)
        End If
    End Sub

End Class
End Namespace
