' Connects to SQL Server through the System.Data.SqlClient provider factory and copies query
' results into the inherited Table. Each call opens its own short-lived connection and closes it
' in a Finally block. The only state that persists is flags and DataSets. RequeteSql fills dsData,
' and StockRequeteDansTable or StockDansTable later turn dsData's first DataTable into MyVariables
' rows. ListeDesTables fills dsTables and LTables, which GetFirstSheetName reads. Errors are
' reported through onInfolog or by clearing IsRSActivated rather than being thrown, except for the
' InvalidCastException raised when a query yields no rows.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Selrazo.Parseur

Namespace Access
    Public Class MyDataAccessSqlServer
        Inherits MyDataAccessFactory

        Dim mCmd As SqlCommand
        Dim mAdapter As SqlDataAdapter
        Dim tblSchema As DataTable
        Dim dsViews As DataSet
        ''' <summary>
        ''' Holds the INFORMATION_SCHEMA.tables result from ListeDesTables; its first DataTable is
        ''' read by GetFirstSheetName.
        ''' </summary>
        Public dsTables As DataSet
        ''' <summary>
        ''' Replaced by a new empty DataSet on every RequeteSql call, so after a failed query it has
        ''' no tables rather than the previous result.
        ''' </summary>
        Public dsData As DataSet

        ''' <summary>
        ''' Only tests that the server can be reached: the connection is opened and then closed in
        ''' Finally, so Connected records the test result and holds no live connection.
        ''' </summary>
        Public Overrides Function Connexion() As Boolean
            ' Storing the result caches the string, because GetConnectionString returns
            ' ConnectionString unchanged once it is non-empty, so later changes to Server or Base
            ' are ignored.
            ConnectionString = GetConnectionString()
            Dim cnn
            Dim Connex = Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            cnn = Connex.CreateConnection()
            Try
                cnn.ConnectionString = ConnectionString
            Catch ex As Exception
                Connected = False

                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
                onInfolog("ERREUR:" & vbTab & ex.Message)
                Return False
            End Try
            Try
                cnn.Open()
            Catch ex As Exception
                Connected = False
                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
                onInfolog("ERREUR:" & vbTab & ex.Message)

                Return False
            Finally
                cnn.close()
            End Try
            Connected = True
            onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Base)
            Return True
        End Function

        ''' <summary>
        ''' Runs StrSQL and loads every result set into dsData, setting IsRSActivated to True on
        ''' success and False on any exception, which is swallowed here.
        ''' </summary>
        Public Overrides Sub RequeteSql(StrSQL As String)
            'Déclaration des variables
            Dim LCommand
            Dim LAdapter

            dsData = New DataSet
            Dim Connex = Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim cnn = Connex.CreateConnection

            cnn.ConnectionString = GetConnectionString()
            Try
                cnn.Open()

                LCommand = cnn.CreateCommand
                ' Allows the query up to 120 seconds before the command times out.
                LCommand.CommandTimeout = 120
                LCommand.CommandText = StrSQL

                LAdapter = Connex.CreateDataAdapter
                LAdapter.SelectCommand = LCommand


                LAdapter.Fill(dsData)
            Catch ex As Exception
                IsRSActivated = False
                Exit Sub
            Finally
                cnn.Close()

            End Try
            IsRSActivated = True
        End Sub

        Public Overrides Sub CloseConnexion()
            If Connected Then
                Connected = False
            End If
        End Sub

        Public Overrides Sub CloseRecordset()
            If IsRSActivated Then
                IsRSActivated = False
            End If
        End Sub

        ''' <summary>
        ''' Position is 1-based here, matching the Position = j + 1 numbering used by
        ''' StockDansTable.
        ''' </summary>
        Public Overrides Sub MoveFirst()
            If IsRSActivated Then
                Position = 1
            End If
        End Sub

        Public Overrides Sub Move(n As Integer)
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
                Position = Position + 1
            End If
        End Sub

        Public Overrides Property Provider As Declarations.ProviderEnum
            Get
                Return Declarations.ProviderEnum.SQLSERVER
            End Get
            Set(value As Declarations.ProviderEnum)

            End Set
        End Property

        Public Overrides Function GetProvider() As String
            Return "sqloledb"
        End Function

        ''' <summary>
        ''' Builds the string from Server and Base, adding credentials only when User is non-empty.
        ''' For example, Server "S1" and Base "B1" with no User give "Data Source=S1;Initial
        ''' Catalog=B1".
        ''' </summary>
        Public Overrides Function GetConnectionString() As String
            If ConnectionString <> "" Then Return ConnectionString
            ConnexionStr = "Data Source=" & Server & ";Initial Catalog=" & Base
            If User <> "" Then ConnexionStr = ConnexionStr & ";User Id=" & User & ";Password=" & PassWord
            Return ConnexionStr
        End Function

        ''' <summary>
        ''' Maps a column's .NET type, passed as an Object holding a Type, to a MyVariable type by
        ''' its full name. For example, System.Single becomes Numeric, and any unlisted name becomes
        ''' NonDefini.
        ''' </summary>
        Public Overrides Function GetTypeVar(DBType As Object) As MyVariable.TypeDeVariable

            Dim c As Type = DBType
            Select Case c.ToString
                Case "System.Boolean"
                    Return MyVariable.TypeDeVariable.[Boolean]
                Case "System.String"
                    Return MyVariable.TypeDeVariable.C
                Case "System.Decimal", "System.Double", "System.Single"
                    Return MyVariable.TypeDeVariable.Numeric
                Case "System.DateTime"
                    Return MyVariable.TypeDeVariable.Datetime
                Case "System.TimeSpan"
                    Return MyVariable.TypeDeVariable.Time
                Case "System.[SByte]"
                    Return MyVariable.TypeDeVariable.C
                Case "System.Int16"
                    Return MyVariable.TypeDeVariable.Int16
                Case "System.Int32"
                    Return MyVariable.TypeDeVariable.Int32
                Case "System.Int64"
                    Return MyVariable.TypeDeVariable.Int64
                Case Else
                    Return MyVariable.TypeDeVariable.NonDefini
            End Select
        End Function

        ''' <summary>
        ''' Reads INFORMATION_SCHEMA.tables into dsTables and collects each TABLE_NAME into LTables.
        ''' That view lists views as well as base tables.
        ''' </summary>
        Public Overrides Sub ListeDesTables()
            Dim LCommand
            Dim LAdapter

            LTables = New List(Of String)
            dsTables = New DataSet
            Dim Connex = Common.DbProviderFactories.GetFactory("System.Data.SqlClient")

            Dim cnn = Connex.CreateConnection
            cnn.ConnectionString = GetConnectionString()
            Try

                LCommand = cnn.CreateCommand
                LCommand.CommandTimeout = 120
                LCommand.CommandText = "Select * from INFORMATION_SCHEMA.tables"


                LAdapter = Connex.CreateDataAdapter
                LAdapter.SelectCommand = LCommand


                ' The connection is never opened explicitly, so Fill opens it and closes it again
                ' itself.
                LAdapter.Fill(dsTables)
                For i As Integer = 0 To dsTables.Tables(0).Rows.Count - 1
                    'V1 : Ajout à la liste des tables les tables et vues (NON VALIDE en V2)

                    LTables.Add(dsTables.Tables(0).Rows(i)("TABLE_NAME").ToString)
                Next


            Catch ex As Exception
                IsRSActivated = False

                Exit Sub
            Finally
                cnn.Close()
            End Try

            ' IsRSActivated is left False even on success, so GetFirstSheetName reruns this query
            ' on every call.
            IsRSActivated = False
        End Sub

        ''' <summary>
        ''' Fetches a single row only to learn the column definitions. A failed query leaves dsData
        ''' with no tables, and the guard below then returns an empty list.
        ''' </summary>
        Function ListeColonnes(table As String) As List(Of DataColumn)
            Dim LCol As New List(Of DataColumn)
            RequeteSql("SELECT TOP 1 * FROM " & table)
            If dsData Is Nothing = False AndAlso dsData.Tables.Count > 0 Then
                With dsData.Tables(0)
                    For Each lcolumn As DataColumn In .Columns
                        LCol.Add(lcolumn)
                    Next
                End With
            End If
            Return LCol
        End Function

        Public Overrides Sub ListeDesVues()
            Dim LCommand
            Dim LAdapter
            Dim Connex
            Dim myDsViews As New DataSet

            Connex = Common.DbProviderFactories.GetFactory("System.Data.SqlClient")
            Dim cnn = Connex.CreateConnection
            cnn.ConnectionString = GetConnectionString()
            Try

                LCommand = cnn.CreateCommand
                LCommand.CommandTimeout = 120
                LCommand.CommandText = "Select * from INFORMATION_SCHEMA.views"


                LAdapter = Connex.CreateDataAdapter
                LAdapter.SelectCommand = LCommand


                LAdapter.Fill(myDsViews)
            Catch ex As Exception
                IsRSActivated = False

                Exit Sub
            Finally
                cnn.Close()
            End Try

            IsRSActivated = False
        End Sub

        ''' <summary>
        ''' Returns the first TABLE_NAME found, or Nothing when the query fails or yields no rows.
        ''' </summary>
        Public Overrides Function GetFirstSheetName() As String
            If IsRSActivated = False Then ListeDesTables()
            If dsTables IsNot Nothing AndAlso dsTables.Tables.Count > 0 Then
                If dsTables.Tables(0).Rows.Count > 0 Then
                    Return dsTables.Tables(0).Rows(0)("TABLE_NAME").ToString
                End If
            End If
        End Function

        ''' <summary>
        ''' Converts the last query result into Table rows. An empty result raises
        ''' InvalidCastException for the caller. Other errors, such as dsData having no tables, are
        ''' only logged.
        ''' </summary>
        Public Overrides Sub StockRequeteDansTable()
            Try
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
                ' Rethrows with the message alone, so the caller gets a fresh exception without
                ' the original stack trace.
                Throw New InvalidCastException(ex.Message)
            Catch ex2 As Exception
                onInfolog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the longest string form of column i across all rows, ignoring DBNull, with a
        ''' minimum of 1. For example, values "ab", null and "abcd" give 4, and an all-null column
        ''' gives 1.
        ''' </summary>
        Private Function GetMaxLengthVar(dt As DataTable, i As Integer) As Integer
            Dim a As Integer = 1
            For n2 As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow
                dr = dt.Rows(n2)
                If TypeOf dr.Item(i) Is DBNull = False Then
                    Dim l As Integer = dr.Item(i).ToString.Length
                    If l > a Then
                        a = l
                    End If
                End If
            Next
            Return a
        End Function

        ''' <summary>
        ''' Defines variables from dsData's columns, passes them to Table.InitTab, then writes each
        ''' row with RempliTab and finishes with RempliFin. That order must be kept, because the
        ''' rows reuse the same MyVariable objects defined first.
        ''' </summary>
        Public Overrides Sub StockDansTable()
            If Me.Table Is Nothing Then
                onInfolog("ERREUR:" & vbTab & "Aucune table n'est ouverte")
                Exit Sub
            End If
            Dim Lvars As New MyVariables
            Dim dt As DataTable


            dt = dsData.Tables(0)
            For i As Short = 0 To dt.Columns.Count - 1
                Dim cols As DataColumn = dt.Columns(i)
                Dim lVarType As MyVariable.TypeDeVariable = GetTypeVar(cols.DataType)
                If MyVariable.IsTypeNumeric(lVarType) Then
                    ' Column names are upper-cased and stripped of spaces before validation; for
                    ' example, "Order Date" becomes "ORDERDATE".
                    Lvars.Add(Lvars.GetValideVarName(cols.ColumnName.ToUpper.Replace(" ", "")), lVarType, "", "")
                Else
                    ' Non-numeric variables get a width equal to the longest value in the column,
                    ' which needs a full pass over the rows for each such column.
                    Dim i2 As Integer = GetMaxLengthVar(dt, i)
                    Lvars.Add(Lvars.GetValideVarName(cols.ColumnName.ToUpper.Replace(" ", "")), lVarType, "", "", i2)

                End If
            Next
            Table.InitTab(Lvars)

            For j As Integer = 0 To dt.Rows.Count - 1
                Dim dr As DataRow
                dr = dt.Rows(j)

                For i As Integer = 0 To dt.Columns.Count - 1
                    ' Lvars is indexed by column position, which relies on the variables having
                    ' been added above in the same order as dt.Columns.
                    Dim myVar As MyVariable = Lvars(i)
                    If MyVariable.IsTypeNumeric(myVar.mType) Then
                        If TypeOf dr.Item(i) Is DBNull Then
                            ' A null numeric value is written as a lone comma rather than left
                            ' empty.
                            myVar.Valeur = ","
                        Else
                            Select Case myVar.mType
                                Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Datetime
                                    ' Dates are stored as their OLE Automation double, so the time
                                    ' of day becomes the fraction; noon, for example, contributes
                                    ' 0.5.
                                    myVar.Valeur = Date.Parse(dr.Item(i).ToString).ToOADate.ToString
                                Case MyVariable.TypeDeVariable.Time
                                    myVar.Valeur = Date.Parse(dr.Item(i).ToString).ToOADate.ToString
                                Case Else
                                    myVar.Valeur = dr.Item(i).ToString
                            End Select
                        End If
                    ElseIf myVar.mType = MyVariable.TypeDeVariable.C Then

                        If TypeOf dr.Item(i) Is DBNull Then
                            myVar.Valeur = ""
                        Else
                            myVar.Valeur = dr.Item(i).ToString
                        End If
                    End If
                Next
                Me.Table.RempliTab(Lvars, True)
                ' Position counts rows written, starting at 1, and drives the "Obs n" progress
                ' message.
                Position = j + 1
                onAffichePanel(0, "Obs " & Position.ToString)
            Next
            Me.Table.RempliFin()
        End Sub


    End Class

End Namespace
