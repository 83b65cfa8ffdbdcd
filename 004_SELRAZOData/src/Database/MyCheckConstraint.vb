' Holds a named check rule for one table and evaluates it with a ClasseParseur, and it also writes
' the SQL that adds or drops that rule on the table. The constructor looks the table up through
' the parent database by its ID. When the table is found, the constructor passes the table's
' variables to the parser and then loads the rule text. The Checked overloads then feed row values
' or a variable set into that prepared parser and read its result. The comparer orders constraints
' by key name, ignoring case.
Imports Selrazo.Parseur

Namespace Database

    ''' <summary>
    ''' Contrainte de vérification qui spécialise une table
    ''' </summary>
    Public Class MyCheckConstraint
        Implements IDatabaseObject

        Private oDB As MyDatabase
        Private mID As Integer
        Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
        Private mKeyName As String
        Private mTableID As Integer
        Private mCheckConstraint As String
        ''' <summary>
        ''' Parser shared by every Checked call, so its variables, phrase and last result persist
        ''' between evaluations.
        ''' </summary>
        Private Calc As New Parseur.ClasseParseur

        Public Sub New(ByVal Parent As MyDatabase, ByVal KEY_ID As Integer, ByVal KeyName As String, ByVal Table_ID As Integer, ByVal CheckConstraint As String)
            oDB = Parent
            mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.CheckConstraint

            mID = KEY_ID
            mTableID = Table_ID
            mKeyName = KeyName
            mTableID = Table_ID
            mCheckConstraint = CheckConstraint
            Dim oTable As MyDatabaseTable = oDB(mTableID)
            ' When the table ID resolves to nothing, the parser gets neither variables nor a
            ' phrase.
            If oTable IsNot Nothing Then
                Calc.PasseVariables(oTable.Table.mVariables, oTable.Table.EncodeIN)
                Calc.Phrase = Me.CheckConstraint
            End If
        End Sub

        Public ReadOnly Property TableID() As Integer
            Get
                Return mTableID
            End Get
        End Property

        Public Property KeyName() As String
            Get
                Return mKeyName
            End Get
            Set(ByVal Value As String)
                mKeyName = Value
            End Set
        End Property

        Public Property CheckConstraint() As String
            Get
                Return mCheckConstraint
            End Get
            Set(ByVal Value As String)
                mCheckConstraint = Value
                ' The parser takes the new rule at once, as in the constructor.
                If oDB(mTableID) IsNot Nothing Then Calc.Phrase = mCheckConstraint
            End Set
        End Property

        Public ReadOnly Property DataBase() As MyDatabase
            Get
                Return oDB
            End Get
        End Property

        ''' <summary>
        ''' Passes the row's text values to the parser and recomputes. When the rule uses no
        ''' variable, nothing is recomputed and the parser's current Resultat is returned.
        ''' </summary>
        Public Overloads Function Checked(ByVal TableRow() As String) As Boolean
            If Calc.IsUseVariable Then
                Calc.PasseValues(TableRow)
                Calc.Calcule()
            End If
            If Calc.Resultat Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Same as the row overload, but values come from a variable set; the encoding argument is
        ''' not read here.
        ''' </summary>
        Public Overloads Function Checked(ByVal Vars As MyVariables, ByVal Text As System.Text.Encoding) As Boolean
            If Calc.IsUseVariable Then
                Calc.PasseVariablesValues(Vars)
                Calc.Calcule()
            End If
            If Calc.Resultat Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Plain case-insensitive substring test on the rule text, so Var "AGE" also matches a rule
        ''' containing "PAGE".
        ''' </summary>
        Public Function IsVariableUsed(ByVal Var As String) As Boolean
            If mCheckConstraint.ToUpper.IndexOf(Var.ToUpper) > -1 Then Return True
            Return False
        End Function

        Public Overloads Function ToString() As String
            Return KeyName & " : " & mCheckConstraint
        End Function

        ''' <summary>
        ''' True only when this constraint belongs to the given table ID.
        ''' </summary>
        Public Function IsSameKey(ByVal Table_ID As Integer) As Boolean
            If TableID <> Table_ID Then Return False
            Return True
        End Function

#Region "Interface"
        Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
            Get
                Return mID
            End Get
            Set(ByVal Value As Integer)
                mID = Value
            End Set
        End Property

        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
        End Sub 'SetProprietes


        Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
            Get
                Return mTypeDBObjet
            End Get
        End Property

        ''' <summary>
        ''' Returns an empty string when the table is not found. For example, table CLIENT and key
        ''' CK1 give "Alter Table CLIENT Drop Constraint Check CK1;".
        ''' </summary>
        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            Dim Syntaxe As String = ""
            Dim oTable As MyDatabaseTable = oDB(mTableID)
            If oTable IsNot Nothing Then
                Syntaxe = "Alter Table " & oTable.TableName & " Drop Constraint Check " & KeyName & ";"
            End If
            Return Syntaxe
        End Function

        ''' <summary>
        ''' With WithDrop, the drop statement comes first, then a CRLF, then "Alter Table CLIENT Add
        ''' Constraint  CK1 Check (rule);". When the table is missing, the result is empty even if a
        ''' drop was requested.
        ''' </summary>
        Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Dim Syntaxe As String = ""
            Dim oTable As MyDatabaseTable = oDB(mTableID)
            If oTable IsNot Nothing Then
                If WithDrop Then
                    Syntaxe &= GetDropSyntaxe() & vbCrLf
                End If
                Syntaxe &= "Alter Table " & oTable.TableName & " Add Constraint  " & KeyName & " Check ("
                Syntaxe &= mCheckConstraint
                Syntaxe &= ")"
                Syntaxe &= ";"
            End If
            Return Syntaxe
        End Function
#End Region

    End Class

    Public Class MyDatabaseCheckConstraintComparer
        Implements IComparer

        Private ObjectCompare As New CaseInsensitiveComparer()

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim Value As Integer = 0
            Dim Cont1 As MyCheckConstraint = CType(x, MyCheckConstraint)
            Dim Cont2 As MyCheckConstraint = CType(y, MyCheckConstraint)
            ' CaseInsensitiveComparer makes "ck_a" and "CK_A" equal, so their relative order in a
            ' sort is not fixed.
            Value = ObjectCompare.Compare(Cont1.KeyName, Cont2.KeyName)
            Return Value
        End Function

    End Class

End Namespace
