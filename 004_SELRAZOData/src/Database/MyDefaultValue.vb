' Holds one column default of a database table: a named constraint tied to a table ID and a
' 1-based column ID, with the default kept as expression text. The constructor and the
' DefaultValue setter pass that text to a parser that received the table's variables at
' construction. SetDefault then fills an empty cell of a row with the parsed result, recomputed
' from the row when the expression uses variables. The same object also gives display text and the
' ALTER TABLE statements that drop or add the constraint, which come out empty when the table ID
' is not in the database.
Imports Selrazo.Config
Imports Selrazo.Parseur


Namespace Database
Public Class MyDefaultValue
    Implements IDatabaseObject

    Dim oDB As MyDatabase

    Dim mID As Integer
    Dim mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
    Dim mKeyName As String
    Dim mTableID As Integer
    Dim mDefaultValue As String
    Dim mColumnID As Integer

    Public Checked As Boolean = False

    ''' <summary>
    ''' Each default has its own parser, which keeps its phrase and last values between calls.
    ''' </summary>
    Private Calc As New Selrazo.Parseur.ClasseParseur

    Public Sub New(Parent As MyDatabase, KEY_ID As Integer, KeyName As String, Table_ID As Integer, ColumnID As Integer, DefaultValue As String)
        oDB = Parent
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.DefaultValue
        mID = KEY_ID
        mTableID = Table_ID
        mKeyName = KeyName
        mTableID = Table_ID
        mDefaultValue = DefaultValue
        mColumnID = ColumnID

        ' When the table ID is unknown, the parser is left with neither the table's variables nor
        ' the default text.
        Dim Table = oDB.Item(mTableID)
        If Table IsNot Nothing Then
            Calc.PasseVariables(Table.Table.mVariables, Table.Table.EncodeIN)
            Calc.Phrase = mDefaultValue
        End If
    End Sub

    Public ReadOnly Property TableID As Integer
        Get
            Return mTableID
        End Get
    End Property


    Public Property KeyName As String
        Get
            Return mKeyName
        End Get
        Set(value As String)
            mKeyName = value
        End Set
    End Property
    Public Property ColumnID As Integer
        Get
            Return mColumnID
        End Get
        Set(value As Integer)
            mColumnID = value
        End Set
    End Property

    Public Property DefaultValue As String
        Get
            Return mDefaultValue
        End Get
        Set(value As String)
            mDefaultValue = value
            ' The parser takes the new text at once, as in the constructor (the database window's
            ' form sets it after building the default).
            If oDB.Item(mTableID) IsNot Nothing Then Calc.Phrase = mDefaultValue
        End Set
    End Property

    Public ReadOnly Property DataBase As MyDatabase
        Get
            Return oDB
        End Get
    End Property
    Public Overloads Function ToString() As String
        Dim C As String = ""
        ' Shows, for example, AGE = 0, or an empty string when the column is not found.
        Dim col = oDB.Columns(TableID, -1, ColumnID)
        If col IsNot Nothing Then
            C &= col.ColumnName & " = " & mDefaultValue
        End If

        Return C
    End Function

    ''' <summary>
    ''' Matches on table and column only, not on name or value: a default on table 4, column 2
    ''' matches IsSameKey(4, 2) whatever its KeyName.
    ''' </summary>
    Public Function IsSameKey(Table_ID As Integer, ColumnID As Integer) As Boolean
        If TableID <> Table_ID Then Return False
        If Me.ColumnID <> ColumnID Then Return False
        Return True
    End Function

    Public Function SetDefault(Vars As MyVariables, TableRow As String(), Text As System.Text.Encoding) As String()
        ' ColumnID is 1-based: with ColumnID 3 and a row of five cells, cell index 2 is tested.
        ' AndAlso stops the cell from being read when ColumnID exceeds the row length, and only an
        ' empty cell is filled, so an existing value is kept.
        If Me.ColumnID <= TableRow.Length AndAlso TableRow(Me.ColumnID - 1) = "" Then


            ' Expressions that use variables are recomputed from this row's values; otherwise the
            ' Resultat from the earlier parse is written as is.
            If Calc.IsUseVariable Then
                Calc.PasseValues(TableRow)
                Calc.Calcule()
            End If
            TableRow(Me.ColumnID - 1) = Calc.Resultat

        End If

        ' The array passed in is changed in place and returned.
        Return TableRow
    End Function

#Region "Implemente IDatabaseObject"
    Public Property ID_OBJECT As Integer Implements IDatabaseObject.ID_OBJECT
        Get
            Return mID
        End Get
        Set(value As Integer)
            mID = value
        End Set
    End Property

    Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes

    End Sub

    Public ReadOnly Property TypeDBObjet As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
        Get
            Return Me.mTypeDBObjet
        End Get
    End Property

    ''' <summary>
    ''' Gives, for example, Alter Table CLIENTS Drop Constraint DF_AGE; or an empty string when the
    ''' table ID is unknown.
    ''' </summary>
    Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
        Dim Str As String = ""
        Dim Table = oDB.Item(mTableID)
        If Table IsNot Nothing Then
            Str = "Alter Table " & Table.TableName & " Drop Constraint " & KeyName & ";"
        End If

        Return Str
    End Function


    Public Function GetCreateSyntaxe(WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
        Dim Str As String = ""
        Dim Table = oDB.Item(mTableID)
        If Table IsNot Nothing Then
            If WithDrop Then
                Str &= Me.GetDropSyntaxe() & vbCrLf
            End If
            ' The column name comes from the table's variable at ColumnID - 1 and is uppercased,
            ' giving for example Alter Table CLIENTS Add Constraint  DF_AGE Default (0) For AGE;
            Dim V As Parseur.MyVariable = Table.Table.mVariables.Item(ColumnID - 1)

            Str &= "Alter Table " & Table.TableName & " Add Constraint  " & Me.KeyName & " Default ("

            ' The value is kept as the expression that ALTER TABLE and the database window read,
            ' quotes included, e.g. Default (12) or Default ('abc').
            Str &= mDefaultValue
            Str &= ") For " & V.Nom.ToUpper

            Str &= ";"
        End If

        Return Str
    End Function
#End Region

End Class
End Namespace
