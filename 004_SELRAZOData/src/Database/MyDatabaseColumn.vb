' Holds the catalogue entry for one column that belongs either to a table or to a view of the
' parent database, and supplies a sort order for such entries. A column is built from a parser
' variable or from raw values read from the system file. After that, its name, type, length,
' format and label are plain values that callers can change. Ownership is encoded in the IDs: a
' table column carries a real TableID and VueID -1, and a view column carries TableID -1 and a
' real VueID. The table name and table object are not stored; they are looked up through the
' parent database on each access.
Imports Selrazo.Parseur

Namespace Database
Public Class MyDatabaseColumn : Implements IDatabaseObject
    ''' <summary>
    ''' Parent database used for every table name and table lookup made by this column.
    ''' </summary>
    Public oDB As MyDatabase
    Public ID As Integer
    ''' <summary>
    ''' Both constructors set this to Colonne, and it is exposed read-only through TypeDBObjet.
    ''' </summary>
    Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
    Private mTableID As Integer, mVueID As Integer, mOrdinalPosition As Integer
    Private mVarName As String
    Private mVarType As String
    Private mVarLength As Integer
    Private mVarFormat As String
    Private mVarLabel As String

    Public Sub New(ByVal Parent As MyDatabase, ByVal ID As Integer,
                   ByVal TableID As Integer,
                   ByVal VueID As Integer,
                   ByVal OrdinalPosition As Integer,
                   ByVal Var As MyVariable)
        Me.oDB = Parent
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Colonne
        Me.ID = ID
        mTableID = TableID
        mVueID = VueID
        mOrdinalPosition = OrdinalPosition
        mVarName = Var.Nom
        ' The variable's type enum is stored as its member name, so ColumnType holds text rather
        ' than the enum value.
        mVarType = Var.mType.ToString
        mVarLength = Var.Longueur
        mVarFormat = Var.mFormat
        mVarLabel = Var.Label
    End Sub

    ''' <summary>
    ''' Used when loading rows from the COLUMNS system file, where the type is already text and each
    ''' argument comes from one field of the row.
    ''' </summary>
    Public Sub New(ByVal Parent As MyDatabase, ByVal ID As Integer,
                   ByVal TableID As Integer,
                   ByVal VueID As Integer,
                   ByVal OrdinalPosition As Integer,
                   ByVal COLUMN_NAME As String,
                   ByVal COLUMN_TYPE As String,
                   ByVal COLUMN_LENGTH As Integer,
                   ByVal COLUMN_FORMAT As String,
                   ByVal COLUMN_LABEL As String)
        Me.oDB = Parent
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Colonne
        Me.ID = ID
        mTableID = TableID
        mVueID = VueID
        mOrdinalPosition = OrdinalPosition
        mVarName = COLUMN_NAME
        mVarType = COLUMN_TYPE
        mVarLength = COLUMN_LENGTH
        mVarFormat = COLUMN_FORMAT
        mVarLabel = COLUMN_LABEL
    End Sub

    Public Property OrdinalPosition As Integer
        Get
            Return mOrdinalPosition
        End Get
        Set(ByVal value As Integer)
            mOrdinalPosition = value
        End Set
    End Property

    Public Property TableID As Integer
        Get
            Return mTableID
        End Get
        Set(ByVal value As Integer)
            mTableID = value
        End Set
    End Property

    Public Property VueID As Integer
        Get
            Return mVueID
        End Get
        Set(ByVal value As Integer)
            mVueID = value
        End Set
    End Property

    Public ReadOnly Property TableName As String
        Get
            ' Resolved through the parent on every read, so the result reflects the parent's
            ' current name for that table ID.
            Return oDB.GetTableNameByID(mTableID)
        End Get
    End Property

    Public Property ColumnName As String
        Get
            Return mVarName
        End Get
        Set(ByVal value As String)
            mVarName = value
        End Set
    End Property

    Public Property ColumnType As String
        Get
            Return mVarType
        End Get
        Set(ByVal value As String)
            mVarType = value
        End Set
    End Property

    Public Property ColumnLength As Integer
        Get
            Return mVarLength
        End Get
        Set(ByVal value As Integer)
            mVarLength = value
        End Set
    End Property

    Public Property ColumnFormat As String
        Get
            Return mVarFormat
        End Get
        Set(ByVal value As String)
            mVarFormat = value
        End Set
    End Property

    Public Property ColumnLabel As String
        Get
            Return mVarLabel
        End Get
        Set(ByVal value As String)
            mVarLabel = value
        End Set
    End Property

    Public ReadOnly Property IsTableColumn As Boolean
        Get
            ' Any TableID of 0 or above counts as a table column; view columns are built with
            ' TableID -1, so they return False.
            If mTableID > -1 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property DatabaseTable As MyDatabaseTable
        Get
            If Me.IsTableColumn Then
                ' Looks the table up in the parent database by ID; view columns get Nothing
                ' without any lookup.
                Return oDB.Item(mTableID)
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' ID_OBJECT reads and writes the public ID field, which is also the key used when the column
    ''' is added to the columns dictionary.
    ''' </summary>
    Public Property ID_OBJECT() As Integer Implements Database.IDatabaseObject.ID_OBJECT
        Get
            Return ID
        End Get
        Set(ByVal Value As Integer)
            ID = Value
        End Set
    End Property

    Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes

    End Sub

    Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
        Get
            Return mTypeDBObjet
        End Get
    End Property

    Public Function GetDropSyntaxe() As String Implements Database.IDatabaseObject.GetDropSyntaxe
        Return ""
    End Function

    Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements Database.IDatabaseObject.GetCreateSyntaxe
        Return ""
    End Function

End Class

''' <summary>
''' Sorts columns by TableID, then by VueID only when both are view columns, then by ordinal
''' position. For example, (TableID 3, position 2) and (TableID 3, position 1) sort position 1
''' first, and every view column (TableID -1) sorts before table columns with a higher TableID.
''' </summary>
Public Class MyDatabaseColumnsComparer : Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer()
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
 Implements IComparer.Compare

        Dim CompareResult As Integer

        Dim a As MyDatabaseColumn
        Dim b As MyDatabaseColumn
        ' Both arguments must be MyDatabaseColumn instances, or CType throws InvalidCastException.
        a = CType(x, MyDatabaseColumn)
        b = CType(y, MyDatabaseColumn)

        CompareResult = ObjectCompare.Compare(a.TableID, b.TableID)
        ' VueID is compared only for view columns; table columns with equal TableID go straight to
        ' ordinal position.
        If (CompareResult = 0) And (a.TableID = -1) Then
            CompareResult = ObjectCompare.Compare(a.VueID, b.VueID)
        End If
        If CompareResult = 0 Then
            CompareResult = ObjectCompare.Compare(a.OrdinalPosition, b.OrdinalPosition)
        End If

        Return CompareResult

    End Function
End Class
End Namespace
