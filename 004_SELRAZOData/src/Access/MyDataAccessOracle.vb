' Connects to an Oracle database through the ADO.NET provider factory registered as
' "Oracle.DataAccess.Client", runs SQL into DataSets and copies query rows into the Parseur table.
' Connexion only checks that a connection can be opened. Each query then builds and closes its own
' connection from GetConnectionString. Results persist between calls: RequeteSql fills dsData,
' which ListeColonnes and StockRequeteDansTable read afterwards, and ListeDesTables fills dsTables
' and LTables, which GetFirstSheetName reads. Errors are mostly logged through OnInfolog or
' signalled by clearing IsRSActivated, while StockRequeteDansTable raises InvalidCastException
' when there is no data.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MyVariable
Imports System.Text

Namespace Access
Public Class MyDataAccessOracle
    Inherits MyDataAccessFactory

    ' Object de connexion
    Private _cnxConnexion As IDbConnection
    'Command SQL
    Private _cmdCommand As IDbCommand
    ' DataReader
    Private _dreReader As IDataReader
    ' Datasets
    'Tableaux complet
    Public dsTables As DataSet
    ''' <summary>
    ''' Holds the result of the latest RequeteSql. It is replaced by a new empty DataSet at the
    ''' start of each call, so a failed query leaves it with no tables.
    ''' </summary>
    Public dsData As DataSet

    Public Overrides Function Connexion() As Boolean

        ConnectionString = GetConnectionString()

        Dim conn As System.Data.Common.DbConnection
        Try
            ' GetFactory throws if the provider is not registered; catching it here turns that
            ' into a logged failure and a False result.
            conn = System.Data.Common.DbProviderFactories.GetFactory("Oracle.DataAccess.Client").CreateConnection()
            conn.ConnectionString = ConnectionString
        Catch ex As Exception
            Connected = False
            OnInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
            OnInfolog("ERREUR:" & vbTab & ex.Message)
            Return False
        End Try
        Try
            ' The connection is opened only to validate the settings. Finally closes it whether or
            ' not Open succeeded, so nothing stays open after Connexion.
            conn.Open()
        Catch ex As Exception
            Connected = False
            OnInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
            OnInfolog("ERREUR:" & vbTab & "Vérifiez que Oracle Data Provider.Net pour le .Net Framework 4.0 est bien installé")
            OnInfolog("ERREUR:" & vbTab & ex.Message)
            Return False
        Finally
            conn.close()
        End Try

        ' Reached only when Open succeeded, because both failing branches return first.
        Connected = True
        OnInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Base)

        Return True

    End Function


    ''' <summary>
    ''' Opens a fresh connection for each call and fills dsData with a 120-second command timeout.
    ''' Any exception is swallowed and IsRSActivated cleared, so callers detect failure by dsData
    ''' having no tables.
    ''' </summary>
    Public Overrides Sub RequeteSql(ByVal StrSQL As String)
        dsData = New DataSet
        Dim factory = System.Data.Common.DbProviderFactories.GetFactory("Oracle.DataAccess.Client")
        Dim conn = factory.CreateConnection()
        conn.ConnectionString = GetConnectionString()
        Try
            conn.Open()
            Dim cmd = conn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = StrSQL

            Dim adp = factory.CreateDataAdapter
            adp.SelectCommand = cmd
            adp.Fill(dsData)
        Catch ex As Exception
            IsRSActivated = False
        Finally
            conn.Close()
        End Try

    End Sub

    Public Overrides Sub CloseConnexion()
        ' Only resets the flag; queries in this class already close their own connections.
        If Connected Then
            Connected = False
        End If
    End Sub

    Public Overrides Sub CloseRecordset()
        If IsRSActivated Then
            IsRSActivated = False
        End If
    End Sub

    Public Overrides Sub MoveFirst()
        If IsRSActivated Then
            ' Positions are 1-based, matching StockDansTable, which sets Position = j + 1 for row
            ' index j.
            Position = 1
        End If
    End Sub

    Public Overrides Sub Move(ByVal n As Integer)
        If IsRSActivated Then
            Position = n
        End If
    End Sub

    Public Overrides Sub MoveLast()
        If IsRSActivated Then
        End If
    End Sub

    Public Overrides Sub MoveNext()
        If IsRSActivated Then
            Position += 1
        End If
    End Sub

    ''' <summary>
    ''' Provider utilisé
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Property Provider() As Declarations.ProviderEnum
        Get
            ' Always reports ORACLE; the setter discards the value.
            Return Declarations.ProviderEnum.ORACLE
        End Get
        Set(Value As Declarations.ProviderEnum)
        End Set
    End Property

    Public Overrides Function GetProvider() As String
        ' This OLE DB provider name is not used by the factory-based connections in this class.
        Return "MSDAORA.1"
    End Function

    Public Overrides Function GetConnectionString() As String
        ' The built string is cached in ConnexionStr, so later changes to User, Base, Server or
        ' PassWord have no effect until ConnexionStr is reset to "". For example, User U, Base DB
        ' and Server S give "User ID=U;Data Source=DB;Server=S;PassWord=...;Persist Security
        ' Info=False".
        If ConnexionStr <> "" Then
            GetConnectionString = ConnexionStr
        Else
            ConnexionStr = "User ID=" & User & ";Data Source=" & Base & ";Server=" & Server & ";PassWord=" & PassWord & ";Persist Security Info=False"
            Return ConnexionStr
        End If
    End Function


    Public Overrides Function GetTypeVar(ByVal DBType As Object) As TypeDeVariable
        Dim t As Type

        ' DBType must be a System.Type, or CType throws. Matching is on the full type name:
        ' System.Int32 maps to Int64, System.Int64 to Decimal, and any unlisted name such as
        ' System.Byte[] maps to NonDefini.
        t = CType(DBType, Type)
        Select Case t.ToString
            Case "System.Boolean"
                Return TypeDeVariable.[Boolean]
            Case "System.String"
                Return TypeDeVariable.C
            Case "System.Decimal", "System.Double", "System.Single"
                Return TypeDeVariable.[Double]
            Case "System.DateTime"
                Return TypeDeVariable.Datetime
            Case "System.Time"
                Return TypeDeVariable.Time
            Case "System.[SByte]"
                Return TypeDeVariable.[Byte]
            Case "System.Int16"
                Return TypeDeVariable.Int32
            Case "System.Int32"
                Return TypeDeVariable.Int64
            Case "System.Int64"
                Return TypeDeVariable.[Decimal]
            Case Else
                Return TypeDeVariable.NonDefini
        End Select
    End Function

    Public Overrides Sub ListeDesTables()
        ' LTables receives the table names from user_tables in the order returned. On an exception
        ' the method returns with LTables empty, and IsRSActivated ends False on both paths.
        LTables = New List(Of String)
        dsTables = New DataSet
        Dim factory = System.Data.Common.DbProviderFactories.GetFactory("Oracle.DataAccess.Client")
        Dim conn = factory.CreateConnection()
        conn.ConnectionString = GetConnectionString()
        Try
            Dim cmd = conn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "SELECT table_name FROM user_tables"

            Dim adp = factory.CreateDataAdapter
            adp.SelectCommand = cmd
            adp.Fill(dsTables)
            For i As Integer = 0 To (dsTables.Tables(0).Rows.Count - 1)
                LTables.Add(dsTables.Tables(0).Rows(i)("TABLE_NAME").ToString)
            Next
        Catch ex As Exception
            IsRSActivated = False
            Return
        Finally
            conn.Close()
        End Try
        IsRSActivated = False
    End Sub

    Public Function ListeColonnes(ByVal table As String) As List(Of DataColumn)
        Dim _liste As New List(Of DataColumn)
        ' The name is spliced into SQL, so only word characters, $, # and dots are accepted, as in
        ' SCHEMA.TABLE. Nothing or any other name returns an empty list without querying.
        If table Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(table, "^[\w$#.]+$") Then Return _liste
        ' Reads the whole table only to obtain column metadata, and overwrites dsData as a side
        ' effect.
        RequeteSql("SELECT * FROM " & table)

        If dsData IsNot Nothing AndAlso dsData.Tables.Count > 0 Then
            Dim dt As DataTable = dsData.Tables(0)
            For Each column As DataColumn In dt.Columns
                _liste.Add(column)
            Next
        End If
        Return _liste
    End Function

    Public Overrides Sub ListeDesVues()
        'Code spécifique
        IsRSActivated = False
    End Sub

    Public Overrides Function GetFirstSheetName() As String
        If Not IsRSActivated Then ListeDesTables()
        ' When no row matches, the function ends without Return, so the result is Nothing.
        If dsTables IsNot Nothing AndAlso dsTables.Tables(0).Rows.Count > 0 Then Return dsTables.Tables(0).Rows(0)("TABLE_NAME").ToString
    End Function

    Public Overrides Sub StockRequeteDansTable()
        Try
            ' Zero rows or a missing dsData raise InvalidCastException, which is rethrown to the
            ' caller with the same message. Other errors, such as Tables(0) missing after a failed
            ' query, are only logged.
            If dsData IsNot Nothing Then
                If dsData.Tables(0).Rows.Count > 0 Then
                    StockDansTable()
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Aucune ligne retournée.")
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de lecture des données.")
            End If
        Catch ex As InvalidCastException
            Throw New InvalidCastException(ex.Message)
        Catch ex As Exception
            OnInfolog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
        End Try
    End Sub

    Private Function GetMaxLengthVar(ByVal dt As DataTable, ByVal i As Integer) As Integer
        ' Returns the longest string form of column i over all rows, skipping DBNull, with a
        ' minimum of 1. Values "AB", null and "XYZ" give 3; no rows or all nulls give 1.
        Dim longueur% = 1, l%
        For j As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(j)
            If TypeOf dr(i) IsNot DBNull Then
                l = dr(i).ToString.Length
                If l > longueur Then longueur = l
            End If
        Next
        Return longueur
    End Function

    ''' <summary>
    ''' Overridable Sub
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub StockDansTable()
        ' Table must be assigned by the caller before rows can be stored.
        If Table Is Nothing Then
            OnInfolog("ERREUR:" & vbTab & "Aucune table n'est ouverte")
            Return
        End If

        Dim _variables As New MyVariables
        Dim dt As DataTable = dsData.Tables(0)

        ' Defines one variable per column, named by upper-casing the column name and removing
        ' spaces before validation ("Nom client" becomes "NOMCLIENT"). Non-numeric types also get
        ' a width from GetMaxLengthVar.
        For i As Short = 0 To dt.Columns.Count - 1
            Dim DC As DataColumn = dt.Columns(i)
            Dim V As TypeDeVariable = GetTypeVar(DC.DataType)

            If IsTypeNumeric(V) Then
                _variables.Add(_variables.GetValideVarName(DC.ColumnName.ToUpper.Replace(" ", "")), V, "", "")
            Else
                Dim longueur% = GetMaxLengthVar(dt, i)
                _variables.Add(_variables.GetValideVarName(DC.ColumnName.ToUpper.Replace(" ", "")), V, "", "", longueur)
            End If
        Next

        ' Rows are written after initialisation and read back by column index i, so _variables
        ' must keep the DataTable's column order.
        Table.InitTab(_variables)

        For j As Integer = 0 To dt.Rows.Count - 1
            Dim dr As DataRow = dt.Rows(j)

            For i As Integer = 0 To dt.Columns.Count - 1
                Dim v As MyVariable = _variables.Item(i)
                If IsTypeNumeric(v.mType) Then
                    ' A null numeric value is written as the literal ",", whereas character
                    ' columns use "".
                    If TypeOf dr(i) Is DBNull Then
                        v.Valeur = ","
                    Else
                        Select Case v.mType
                            Case TypeDeVariable.Datetime, TypeDeVariable.Time
                                ' Dates become OLE Automation numbers, so noon on 1 January 1900
                                ' gives 2.5, formatted in the current culture.
                                v.Valeur = DateTime.Parse(dr(i).ToString).ToOADate().ToString
                            Case TypeDeVariable.Time
                                v.Valeur = DateTime.Parse(dr(i).ToString).ToOADate().ToString
                            Case Else
                                v.Valeur = dr(i).ToString
                        End Select
                    End If
                ElseIf v.mType = TypeDeVariable.C Then
                    If TypeOf dr(i) Is DBNull Then
                        v.Valeur = ""
                    Else
                        v.Valeur = dr(i).ToString
                    End If
                End If

            Next
            ' Appends one row per record; Position then counts stored rows from 1, and the count
            ' is shown through OnAffichePanel.
            Table.RempliTab(_variables, True)
            Position = j + 1
            OnAffichePanel(0, "Obs " & Position.ToString)
        Next

        ' Called once, after the last row has been stored.
        Table.RempliFin()

    End Sub

End Class
End Namespace
