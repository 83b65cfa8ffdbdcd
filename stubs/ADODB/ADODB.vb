' Stand-in for the ADODB COM library (Recordset, Connection), which no package registry serves.
' Only the members the program calls. A Connection whose provider is MySQLProv hands its commands
' to MySql.Data; a Recordset holds the rows of a DataTable and walks them with MoveNext/EOF.
Namespace ADODB
    Public Class Field
        Friend Tbl As DataTable, Col As Integer, Rs As Recordset
        Public ReadOnly Property Name As String
            Get
                Return Tbl.Columns(Col).ColumnName
            End Get
        End Property
        Public ReadOnly Property Value As Object
            Get
                Return Tbl.Rows(Rs.Pos)(Col)
            End Get
        End Property
    End Class

    Public Class Fields
        Friend Rs As Recordset
        Public ReadOnly Property Count As Integer
            Get
                Return Rs.Tbl.Columns.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal Index As Object) As Field
            Get
                ' In this stub an unknown column name becomes index -1, so the lookup itself
                ' succeeds and the error comes only when Name or Value is read, whereas ADODB
                ' raises it at the lookup.
                Return New Field With {.Tbl = Rs.Tbl, .Col = If(TypeOf Index Is String, Rs.Tbl.Columns.IndexOf(CStr(Index)), CInt(Index)), .Rs = Rs}
            End Get
        End Property
    End Class

    Public Class Recordset
        Friend Tbl As DataTable, Pos As Integer
        Public Sub New()
            Me.New(New DataTable)
        End Sub
        Public Sub New(ByVal Rows As DataTable)
            Tbl = Rows
        End Sub
        Public ReadOnly Property Fields As Fields
            Get
                Return New Fields With {.Rs = Me}
            End Get
        End Property
        Public ReadOnly Property EOF As Boolean
            Get
                Return Pos >= Tbl.Rows.Count
            End Get
        End Property
        Public Sub MoveNext()
            Pos += 1
        End Sub
        Public Sub Close()
            Tbl = New DataTable
            Pos = 0
        End Sub
    End Class

    Public Class Connection
        Public ConnectionString As String
        Private Cn As MySql.Data.MySqlClient.MySqlConnection

        ''' The OLE DB keys Data Source and Provider become the MySQL keys Database and nothing.
        Public Sub Open()
            Dim B As New Data.Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            ' Only a provider whose name starts with MySQL is accepted in this stub, and any other
            ' provider throws NotSupportedException, unlike ADODB, which opens through any OLE DB
            ' provider.
            If Not CStr(If(B.ContainsKey("Provider"), B("Provider"), "")).ToUpper.StartsWith("MYSQL") Then Throw New NotSupportedException("Provider " & ConnectionString)
            B.Remove("Provider")
            If B.ContainsKey("Data Source") Then B("Database") = B("Data Source") : B.Remove("Data Source")
            Cn = New MySql.Data.MySqlClient.MySqlConnection(B.ConnectionString)
            Cn.Open()
        End Sub

        Public Function Execute(ByVal CommandText As String) As Recordset
            Dim T As New DataTable
            Using Cmd As New MySql.Data.MySqlClient.MySqlCommand(CommandText, Cn), R = Cmd.ExecuteReader()
                T.Load(R)
            End Using
            Return New Recordset(T)
        End Function

        Public Sub Close()
            If Cn IsNot Nothing Then Cn.Close()
        End Sub

        Public ReadOnly Property State As ObjectStateEnum
            Get
                Return If(Cn IsNot Nothing AndAlso Cn.State = ConnectionState.Open, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
            End Get
        End Property
    End Class

    Public Enum ObjectStateEnum
        adStateClosed = 0
        adStateOpen = 1
    End Enum
End Namespace
