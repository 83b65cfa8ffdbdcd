' Describes one foreign key: a named link from columns of an owning table, listed as 1-based
' column IDs, to a referenced table. A trigger hands it whole records, from which it picks the key
' columns in list order. It either asks the referenced table's primary key whether that
' combination of values exists, or formats the values for messages. IsSameKey and ModifyKey
' compare and replace the referenced table and the column list, and the IDatabaseObject members
' build the ALTER TABLE text that drops or adds the key.
Imports Selrazo.Config
Imports Selrazo.Parseur

Namespace Database
Public Class MyForeignKey
    Implements IDatabaseObject

    Dim oDB As MyDatabase


    Dim mID As Integer
    Dim mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
    Dim mKeyName As String
    Dim mTableID As Integer

    Dim mTableID_REF As Integer
    ''' <summary>
    ''' Column positions are 1-based. The list given to the constructor or to ModifyKey is stored by
    ''' reference, so later changes the caller makes to that list show here.
    ''' </summary>
    Dim mColumnIDs As ArrayList

    Public Checked As Boolean = False

    Public Sub New(Parent As MyDatabase, KEY_ID As Integer, KeyName As String, Table_ID As Integer, ColumnIDs As ArrayList, Table_ID_REF As Integer)
        oDB = Parent
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.ForeignKey
        mID = KEY_ID
        mTableID = Table_ID
        mKeyName = KeyName
        mTableID = Table_ID

        mTableID_REF = Table_ID_REF
        mColumnIDs = ColumnIDs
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

    Public ReadOnly Property ColumnIDs As ArrayList
        Get
            Return mColumnIDs
        End Get
    End Property

    Public ReadOnly Property TableID_REF As Integer
        Get
            Return mTableID_REF
        End Get
    End Property

    Public ReadOnly Property DataBase As MyDatabase
        Get
            Return oDB
        End Get
    End Property

    ''' <summary>
    ''' Looks up the referenced table in the parent database by TableID_REF.
    ''' </summary>
    Public ReadOnly Property ReferenceTable As MyDatabaseTable
        Get
            Return oDB.Item(TableID_REF)
        End Get
    End Property

    ''' <summary>
    ''' Joins the owning table's column names in list order, for example CLIENT_ID, SITE_ID; the
    ''' unset String C acts as empty in VB concatenation.
    ''' </summary>
    Public Overloads Function ToString() As String
        Dim C As String
        For i As Integer = 0 To mColumnIDs.Count - 1
            Dim ColumnID As Integer = CInt(mColumnIDs.Item(i))
            Dim col As MyDatabaseColumn = oDB.Columns(TableID, -1, ColumnID)
            C &= col.ColumnName
            If i < mColumnIDs.Count - 1 Then
                C &= ", "
            End If
        Next
        Return C
    End Function

    Public Function ForeignKeyExiste(TableRow As String()) As Boolean
        '
        ' Le trigger passe ici un ligne d'enregistrement et il doit trouver la foreign key 
        '
        Dim PK As MyPrimaryKey = oDB.PrimaryKeys.Item(TableID_REF)
        If PK IsNot Nothing Then
            ' Values are gathered in key order: ColumnIDs [2, 5] on row {a, b, c, d, e} give [b,
            ' e], which the primary key checks as one combination.
            Dim ColValues As New ArrayList
            For i As Integer = 0 To mColumnIDs.Count - 1
                ColValues.Add(TableRow(CInt(mColumnIDs.Item(i) - 1)))
            Next
            If PK.ForeignKeyExiste(ColValues) Then
                Return True
            End If
        End If

        Return False
    End Function

    Public Function ForeignKeyValues(TableRow As String()) As String
        '
        ' Le trigger passe ici un ligne d'enregistrement et il doit trouver la foreign key 
        '
        Dim ColValues As String, Table As MyDatabaseTable = oDB.Item(TableID)
        For i As Integer = 0 To mColumnIDs.Count - 1
            ' Each part reads NAME = value, taking the owning table's variable and the row cell at
            ' the same 1-based position, for example CLIENT_ID = 12, SITE_ID = 3.
            ColValues &= Table.Table.mVariables.Item(CInt(mColumnIDs.Item(i) - 1)).Nom & " = " & TableRow(CInt(mColumnIDs.Item(i) - 1))
            If i < mColumnIDs.Count - 1 Then ColValues &= ", "
        Next

        Return ColValues
    End Function

    ''' <summary>
    ''' Compares the referenced table and the set of columns, ignoring their order, so [2, 5] and
    ''' [5, 2] match; the owning table ID is not compared. Equal counts plus containment also make
    ''' [2, 2] match [2, 5].
    ''' </summary>
    Public Function IsSameKey(ColumnIDs As ArrayList, Table_REF_ID As Integer) As Boolean
        If TableID_REF <> Table_REF_ID Then Return False
        If ColumnIDs.Count <> mColumnIDs.Count Then
            Return False
        Else
            For i As Integer = 0 To ColumnIDs.Count - 1
                If Not mColumnIDs.Contains(ColumnIDs.Item(i)) Then
                    Return False
                End If
            Next
        End If

        Return True
    End Function

    Public Sub ModifyKey(ColumnIDs As ArrayList, Table_REF_ID As Integer)
        ' Nothing changes when the key already matches, so an equal list given in another order
        ' leaves the old list in place.
        If Not IsSameKey(ColumnIDs, Table_REF_ID) Then
            mTableID_REF = Table_REF_ID
            mColumnIDs = ColumnIDs
        End If
    End Sub

#Region "IDatabaseObjetProprietes"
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
    ''' Gives, for example, Alter Table ORDERS Drop ForeignKey FK_ORDERS_1; or an empty string when
    ''' the owning table is unknown.
    ''' </summary>
    Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
        Dim Str As String = ""
        Dim Table = oDB.Item(mTableID)
        If Table IsNot Nothing Then
            Str = "Alter Table " & Table.TableName & " Drop ForeignKey " & Me.KeyName & ";"
        End If

        Return Str
    End Function


    Public Function GetCreateSyntaxe(WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
        Dim Str As String = ""
        Dim Table = oDB.Item(mTableID)
        Dim TableREF = oDB.Item(mTableID_REF)
        ' Both the owning table and the referenced table must be found, or the result is empty.
        If Table IsNot Nothing And TableREF IsNot Nothing Then
            If WithDrop Then
                Str &= Me.GetDropSyntaxe() & vbCrLf
            End If

            Str &= "Alter Table " & Table.TableName & " Add ForeignKey " & Me.KeyName & " ("
            ' Column names and their order come from the owning table's GetForeignKeyVariables,
            ' giving for example Alter Table ORDERS Add ForeignKey FK_ORDERS_1 (CLIENT_ID,SITE_ID)
            ' REFERENCE CLIENTS;
            Dim V As MyVariables = Table.GetForeignKeyVariables(Me)

            For i As Integer = 0 To V.Count - 1
                Dim Var As Parseur.MyVariable = CType(V.Item(i), MyVariable)

                Str &= Var.Nom
                If i < V.Count - 1 Then
                    Str &= ","
                End If
            Next

            Str &= ") REFERENCE " & TableREF.TableName & ";"
        End If

        Return Str
    End Function
#End Region


End Class
End Namespace
