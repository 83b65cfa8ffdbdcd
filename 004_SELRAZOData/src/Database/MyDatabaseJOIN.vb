' Joins two database tables on an ON clause and writes every combined row to a new output table
' file. Assigning Table1, Table2 and ClauseON (in any order) builds a merged variable list that
' prefixes each column with its table alias, and builds two phrase solvers that can find the rows
' of one table matching a row of the other. Execute checks the clause with the parser, prepares
' the output table and the candidate row lists, then runs one join routine chosen by TypeJointure.
' Each routine either loops over every pair of rows and evaluates the clause, or drives from one
' table and asks a solver for the matching rows of the other. Every row goes through RempliTabOut,
' and the table is finished and closed at the end.
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Database.Solver
Imports Selrazo.Parseur

Namespace Database
    Public Class MyDatabaseJOIN
        ''' <summary>
        ''' Join kinds dispatched by Execute. The JOIN kinds write every matching pair. The MERGE
        ''' kinds write at most one matched row for each driving row (the first in sorted row-number
        ''' order), plus a blank-filled row when nothing matches on the kept side.
        ''' </summary>
        Enum TypeDeJointure
            FULLJOIN = 1
            LEFTJOIN = 2
            RIGHTJOIN = 3
            INNERJOIN = 4
            LEFTMERGE = 6
            RIGHTMERGE = 7
            INNERMERGE = 8
        End Enum

        ''' <summary>
        ''' Output table built by Execute and exposed through TabOut. It is finished and closed
        ''' before Execute returns.
        ''' </summary>
        Dim TableSortie As MyTable
        Dim FS As IO.FileStream
        Dim FRead As IO.BinaryReader
        Dim FWrite As IO.BinaryWriter
        ''' <summary>
        ''' Output file path. TableDeSortie sets it, and Execute falls back to a free temporary file
        ''' when it is empty. Execute clears it at the end, so a later run gets a new temporary file
        ''' unless TableDeSortie is assigned again.
        ''' </summary>
        Dim FicOut As String


        ''' <summary>
        ''' Combined variable list and column layout of the output table. It holds table1's columns,
        ''' then table2's columns, then the table1 row-number column, then the table2 row-number
        ''' column.
        ''' </summary>
        Private mVars As New Selrazo.Parseur.MyVariables
        ''' <summary>
        ''' Per-table clones of the source variables with alias-prefixed names, each ending with its
        ''' own row-number column. A join loop loads one row of its table here before copying it
        ''' into mVars.
        ''' </summary>
        Private mVars1 As Selrazo.Parseur.MyVariables
        Private mVars2 As Selrazo.Parseur.MyVariables

        Private mTable1 As Data.Database.MyDatabaseTable
        Private mTable2 As Data.Database.MyDatabaseTable

        ''' <summary>
        ''' IPS1 is built with table1 first and answers "which table1 rows match this table2 row"
        ''' through Solve(table2 bytes, mVars2). IPS2 is the mirror. IsValide on each one decides
        ''' whether the indexed paths or the pairwise parser loops are used.
        ''' </summary>
        Private IPS1 As MyPhraseSolver
        Private IPS2 As MyPhraseSolver
        ''' <summary>
        ''' Maps each position of mVars1 (or mVars2) to the position of the same column in mVars.
        ''' SetValues and SetBytesArray use it to drop one table's row into the combined record
        ''' without touching the other table's slots.
        ''' </summary>
        Private AIndiceVar1 As MyRowIDArray
        Private AIndiceVar2 As MyRowIDArray
        ''' <summary>
        ''' Candidate row numbers for each table after the first-level filter, sorted. They may be
        ''' narrowed further by intersection in PrepareJointure.
        ''' </summary>
        Private RIDs1 As MyRowIDArray
        Private RIDs2 As MyRowIDArray

        ''' <summary>
        ''' Combined byte record reused for every output row. Only the slots of the table being
        ''' loaded are overwritten, so the other table's slots keep the previous row's bytes. That
        ''' is why unmatched rows explicitly load a zero-filled record for the missing side.
        ''' </summary>
        Private ABytes As Selrazo.Parseur.MyVariablesBytesArray

        ''' <summary>
        ''' Holds the ON clause exactly as assigned until ConstruitClauseON rewrites "ALIAS."
        ''' prefixes into the "__ALIAS_" form used by the variable names.
        ''' </summary>
        Private mClauseON As String = ""
        ''' <summary>
        ''' Count of rows written to the output. TableDeSortie resets it, and every RempliTabOut
        ''' overload increments it.
        ''' </summary>
        Private Nbrempli As Integer
        Private NbObsPages As Integer
        Private mColonneIndex As New Hashtable

        ''' <summary>
        ''' Join kind used by Execute, INNERJOIN unless set.
        ''' </summary>
        Public mTypeJoint As TypeDeJointure = TypeDeJointure.INNERJOIN

        Public Event AffichePanel(NumPanel As Int16, Texte As String)

        Public Property TypeJointure() As TypeDeJointure
            Get
                Return mTypeJoint
            End Get
            Set(ByVal value As TypeDeJointure)
                mTypeJoint = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning the clause rebuilds the solvers at once when both tables are already set.
        ''' Otherwise SetVars rebuilds them when the second table arrives, so clause and tables can
        ''' be set in any order.
        ''' </summary>
        Public Property ClauseON() As String
            Get
                Return mClauseON
            End Get
            Set(ByVal Value As String)
                mClauseON = Value
                Call ConstruitClauseON()
            End Set
        End Property

        ''' <summary>
        ''' SetVars runs only once both tables are present. Reassigning either table later rebuilds
        ''' the variables and the solvers against the new pair.
        ''' </summary>
        Public Property Table1() As MyDatabaseTable
            Get
                Return mTable1
            End Get
            Set(ByVal Value As MyDatabaseTable)
                mTable1 = Value
                If mTable2 IsNot Nothing Then
                    Call SetVars()
                End If
            End Set
        End Property

        Public Property Table2() As MyDatabaseTable
            Get
                Return mTable2
            End Get
            Set(ByVal Value As MyDatabaseTable)
                mTable2 = Value
                If mTable1 IsNot Nothing Then
                    Call SetVars()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Rebuilds the clause solvers first, then the three variable lists. Names are prefixed on
        ''' the cloned lists: with alias A, column ID becomes __A_ID, while a name already starting
        ''' with "__" is kept as is. The same variable objects are added to mVars, so the output
        ''' columns carry the prefixed names.
        ''' </summary>
        Private Sub SetVars()
            If Not (mTable1 Is Nothing) And Not (mTable2 Is Nothing) Then
                Call ConstruitClauseON()
                mVars1 = mTable1.Table.mVariables.Clone()
                mVars2 = mTable2.Table.mVariables.Clone()
                mVars.Clear()
                For i As Integer = 0 To mVars1.Count - 1
                    Dim VarTemp As Selrazo.Parseur.MyVariable = mVars1(i)
                    If Not VarTemp.Nom.StartsWith("__") Then
                        VarTemp.Nom = "__" & mTable1.Alias & "_" & VarTemp.Nom
                    End If

                    mVars.Add(VarTemp)
                Next
                For i As Integer = 0 To mVars2.Count - 1
                    Dim VarTemp As Selrazo.Parseur.MyVariable = mVars2(i)
                    If Not VarTemp.Nom.StartsWith("__") Then
                        VarTemp.Nom = "__" & mTable2.Alias & "_" & VarTemp.Nom
                    End If

                    mVars.Add(VarTemp)
                Next

                ' Extra Int32 row-number column per table, named like __A__N_ for alias A. It is
                ' added to both mVars and the table's own list, so the index maps treat it like
                ' any other column.
                Dim Var1 As New Selrazo.Parseur.MyVariable
                Var1.Nom = "__" & mTable1.Alias.ToUpper & "__N_"
                Var1.mType = Selrazo.Parseur.MyVariable.TypeDeVariable.Int32
                Var1.mFormat = "0"
                Var1.Label = "N°Ligne " & mTable1.Alias
                mVars.Add(Var1)
                mVars1.Add(Var1)

                Dim Var2 = New Selrazo.Parseur.MyVariable
                Var2.Nom = "__" & mTable2.Alias.ToUpper & "__N_"
                Var2.mType = Selrazo.Parseur.MyVariable.TypeDeVariable.Int32
                Var2.mFormat = "0"
                Var2.Label = "N°Ligne " & mTable2.Alias
                mVars.Add(Var2)
                mVars2.Add(Var2)
            End If
        End Sub

        ''' <summary>
        ''' Rewrites aliases into variable-name form, so that with aliases A and B, "A.ID = B.ID"
        ''' becomes "__A_ID = __B_ID". It then builds IPS1 from the whole clause and IPS2 from
        ''' IPS1's first-level phrase when IPS1 isolated one, or from the whole clause otherwise.
        ''' IPS1 is then rebuilt from IPS2's first-level phrase when IPS2 has one and either IPS1 is
        ''' invalid or IPS2 carries a second-side row filter. Does nothing while the clause is empty
        ''' or a table is missing.
        ''' </summary>
        Private Sub ConstruitClauseON()
            If ClauseON <> "" Then
                If Not (mTable1 Is Nothing) And Not (mTable2 Is Nothing) Then
                    mClauseON = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(mClauseON, Table1.Alias.ToUpper & ".", "__" & Table1.Alias.ToUpper & "_")
                    mClauseON = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(mClauseON, Table2.Alias.ToUpper & ".", "__" & Table2.Alias.ToUpper & "_")

                    IPS1 = New MyPhraseSolver(mTable1, mTable2, ClauseON)
                    If IPS1.HasFirstLevel Then
                        IPS2 = New MyPhraseSolver(mTable2, mTable1, IPS1.GetPhraseFirstLevel)
                    Else
                        IPS2 = New MyPhraseSolver(mTable2, mTable1, ClauseON)
                    End If

                    If IPS2.HasFirstLevel And (Not IPS1.IsValide Or Not IPS2.RIDsNotSwitch2 Is Nothing) Then
                        IPS1 = New MyPhraseSolver(mTable1, mTable2, IPS2.GetPhraseFirstLevel)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves the given name to a path with the .selrazo extension and restarts the
        ''' written-row count for the next Execute.
        ''' </summary>
        Public WriteOnly Property TableDeSortie() As String
            Set(ByVal value As String)
                FicOut = Selrazo.Config.Fonctions.RenvoiFichier(value, ".selrazo", False)
                Nbrempli = 0
            End Set
        End Property

        Public ReadOnly Property TabOut() As MyTable
            Get
                Return TableSortie
            End Get
        End Property

        ''' <summary>
        ''' Preconditions: both tables and a non-empty ClauseON. An empty clause throws before
        ''' anything is created, and a clause the parser cannot evaluate against the combined
        ''' variables is rethrown as a syntax error carrying the clause text. The output table takes
        ''' table1's input encoding. The order is fixed: PrepareJointure needs TableSortie to exist,
        ''' the join routines need PrepareJointure's maps and row lists, and RempliFinOut must come
        ''' last to finish and close the file.
        ''' </summary>
        Public Sub Execute()
            Dim ParseurLocal As Selrazo.Parseur.ClasseParseur

            If FicOut = "" Then
                FicOut = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "TempJoin", ".selrazo")
            End If

            If ClauseON = "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La jointure " & mTypeJoint & " requiert une clause ON valide.")
            Else
                Try
                    ' Trial evaluation only, to reject a malformed clause early; its result is not
                    ' used.
                    ParseurLocal = New Selrazo.Parseur.ClasseParseur
                    Call ParseurLocal.PasseVariables(mVars, mTable1.Table.EncodeIN)
                    ParseurLocal.Phrase = mClauseON
                    ParseurLocal.Calcule()
                Catch ex As Exception
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de syntaxe. " & ClauseON)
                End Try
            End If

            TableSortie = New MyTable
            TableSortie.NouveauFichier = FicOut
            TableSortie.EncodeOUT = mTable1.Table.EncodeIN

            '----------------------------------------------
            'Préparation au DEL et à l'enrgt des variables
            Call PrepareJointure()

            '------------------------------------------------------------------------------
            'Boucle sur les fichiers de base
            '------------------------------------------------------------------------------
            Select Case mTypeJoint
                Case TypeDeJointure.FULLJOIN
                    FullJoin()
                Case TypeDeJointure.LEFTJOIN
                    LeftJoin()
                Case TypeDeJointure.RIGHTJOIN
                    RightJoin()
                Case TypeDeJointure.INNERJOIN
                    InnerJoin()
                Case TypeDeJointure.LEFTMERGE
                    LeftMerge()
                Case TypeDeJointure.RIGHTMERGE
                    RightMerge()
                Case TypeDeJointure.INNERMERGE
                    InnerMerge()
            End Select

            ' The solvers are disposed after the join. New ones are created only when
            ' ConstruitClauseON runs again.
            IPS1.Dispose()
            IPS2.Dispose()
            Call RempliFinOut()

            FicOut = ""
        End Sub

        ''' <summary>
        ''' Declares the output columns from mVars and builds the index maps. For example, with
        ''' table1 columns ID, NOM and table2 column ID, mVars is __A_ID, __A_NOM, __B_ID, __A__N_,
        ''' __B__N_. AIndiceVar1 then lists the 1st, 2nd and 4th positions, and AIndiceVar2 the 3rd
        ''' and 5th.
        ''' </summary>
        Private Sub PrepareJointure()

            TableSortie.InitTab(mVars)

            AIndiceVar1 = New MyRowIDArray
            For i As Integer = 0 To mVars1.Count - 1
                AIndiceVar1.Add(mVars.IndiceVariable(mVars1.Item(i).Nom))
            Next
            AIndiceVar2 = New MyRowIDArray
            For i As Integer = 0 To mVars2.Count - 1
                AIndiceVar2.Add(mVars.IndiceVariable(mVars2.Item(i).Nom))
            Next

            RIDs1 = IPS1.GetFirstLevelRIDs
            RIDs1.Sort()
            RIDs2 = IPS2.GetFirstLevelRIDs
            RIDs2.Sort()

            ' When a solver carries a filter on the other table's rows, that table's candidate
            ' list is cut to the rows present in both lists.
            If IPS1.IsValide And IPS1.RIDsNotSwitch2 IsNot Nothing Then
                RIDs2 = MyRowIDArray.Intersect(RIDs2, IPS1.RIDsNotSwitch2)
            End If
            If IPS2.IsValide And IPS2.RIDsNotSwitch2 IsNot Nothing Then
                RIDs1 = MyRowIDArray.Intersect(RIDs1, IPS2.RIDsNotSwitch2)
            End If

            ' One slot per combined column, shared by every byte-based routine below.
            ABytes = New Selrazo.Parseur.MyVariablesBytesArray(mVars.Count)
        End Sub

        ''' <summary>
        ''' Writes every pair of candidate rows satisfying the clause. Without a valid solver it
        ''' evaluates the clause for every pair of RIDs1 × RIDs2. Otherwise it drives from the
        ''' smaller candidate list and asks the other table's solver. For example, 1000 table1
        ''' candidates and 10 table2 candidates give 10 Solve calls on IPS1.
        ''' </summary>
        Public Sub InnerJoin()
            Dim Temp1() As String
            Dim Temp2() As String
            If Not IPS1.IsValide And Not IPS2.IsValide Then
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, mTable1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                ' The side list and the combined list are both loaded: the side list keeps the row
                ' for that table alone, while mVars holds the pair the parser evaluates.
                For i As Integer = 0 To RIDs1.Count - 1
                    Temp1 = mTable1.Table.RecupLigneTextePlusRowID(RIDs1(i))

                    mVars1.SetValues(Temp1)
                    mVars.SetValues(Temp1, AIndiceVar1)
                    For j As Integer = 0 To RIDs2.Count - 1
                        Temp2 = mTable2.Table.RecupLigneTextePlusRowID(RIDs2(j))
                        mVars2.SetValues(Temp2)
                        mVars.SetValues(Temp2, AIndiceVar2)

                        ' The clause is re-evaluated only when it refers to variables; otherwise
                        ' the result from setup stands for every pair.
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                        End If
                    Next
                Next
            ElseIf (IPS1.IsValide And RIDs2.Count <= RIDs1.Count) Or Not IPS2.IsValide Then
                Dim ABytes2 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs2.Count - 1
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RIDs2(i))
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                    RowIDs = IPS1.Solve(ABytes2, mVars2)
                    ' Sorting makes each table2 row's matches come out in ascending table1 row
                    ' order.
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)
                        Call RempliTabOut(mVars, ABytes)
                    Next
                Next
            ElseIf (IPS2.IsValide And RIDs1.Count < RIDs2.Count) Or Not IPS1.IsValide Then
                Dim ABytes1 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes2 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs1.Count - 1
                    ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RIDs1(i))
                    ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                    RowIDs = IPS2.Solve(ABytes1, mVars1)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                        Call RempliTabOut(mVars, ABytes)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Every table1 row 1..N appears at least once. Matched rows are paired with each matching
        ''' table2 row, and unmatched rows are paired with an empty table2 side. The text path uses
        ''' empty strings for that side, and the byte paths use a zero-filled record of table2's
        ''' line length.
        ''' </summary>
        Public Sub LeftJoin()
            If Not IPS1.IsValide And Not IPS2.IsValide Then
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, mTable1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                For i As Integer = 1 To mTable1.Table.N
                    Dim Tstring As String() = mTable1.Table.RecupLigneTextePlusRowID(i)
                    mVars1.SetValues(Tstring)
                    mVars.SetValues(mVars1)
                    Dim Result As Boolean = False
                    For j As Integer = 1 To mTable2.Table.N
                        Tstring = mTable2.Table.RecupLigneTextePlusRowID(j)
                        mVars2.SetValues(Tstring)
                        mVars.SetValues(mVars2)
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            Result = True
                        End If
                    Next
                    ' No table2 row matched, so the table2 side is cleared before writing;
                    ' otherwise the last compared table2 row would be written with it.
                    If Not Result Then
                        Dim Temp(mVars2.Count - 1) As String
                        mVars2.SetValues(Temp)
                        mVars.SetValues(mVars2)
                        RempliTabOut(mVars)
                    End If
                Next
            ElseIf (IPS2.IsValide And mTable1.Table.N < RIDs2.Count) Or Not IPS1.IsValide Then
                Dim ABytes2 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 1 To mTable1.Table.N
                    ABytes2 = mTable1.Table.RecupLigneBytePlusRowID(i)
                    ABytes.SetBytesArray(ABytes2, AIndiceVar1)

                    RowIDs = IPS2.Solve(ABytes2, mVars1)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes1 = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar2)

                        Call RempliTabOut(mVars, ABytes)
                    Next

                    ' Left row with no match: a zero-filled table2 record is built with table2's
                    ' output encoding so the table2 slots don't keep the previous match.
                    If RowIDs.Count = 0 Then
                        Dim BTemp(mTable2.Table.LongueurLigne - 1) As Byte
                        ABytes1 = New MyVariablesBytesArray(mVars2, BTemp, mTable2.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes1, AIndiceVar2)

                        Call RempliTabOut(mVars, ABytes)
                    End If
                Next
            Else
                ' Drives from table2 candidates through IPS1, starting from the full list of
                ' table1 row numbers and striking out each one that matched. For example, with 5
                ' table1 rows of which 2 and 4 match, rows 1, 3 and 5 remain. They are written
                ' after all matched pairs, so unmatched rows come last in the output.
                Dim RowIDs As New MyRowIDArray
                For i As Integer = 1 To mTable1.Table.N
                    RowIDs.Add(i)
                Next
                Dim SRowIDs As MyRowIDArray
                Dim ABytes2 As MyVariablesBytesArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs2.Count - 1
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RIDs2(i))
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                    SRowIDs = IPS1.Solve(ABytes2, mVars2)
                    SRowIDs.Sort()
                    For j As Integer = 0 To SRowIDs.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(SRowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)
                        Call RempliTabOut(mVars, ABytes)
                    Next
                    For j As Integer = 0 To SRowIDs.Count - 1
                        RowIDs.Remove(SRowIDs(j))
                    Next
                Next

                ' The blank table2 side is loaded once, because the loop below only overwrites
                ' table1 slots.
                Dim BTemp(mTable2.Table.LongueurLigne - 1) As Byte
                ABytes1 = New MyVariablesBytesArray(mVars2, BTemp, mTable2.Table.EncodeOUT, True)
                ABytes.SetBytesArray(ABytes1, AIndiceVar2)

                For j As Integer = 0 To RowIDs.Count - 1
                    Dim ABytes2T = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                    ABytes.SetBytesArray(ABytes2T, AIndiceVar1)
                    Call RempliTabOut(mVars, ABytes)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Mirror of LeftJoin: every table2 row 1..N appears at least once, with an empty table1
        ''' side when no table1 row matches. The same three strategies apply with the roles of the
        ''' tables and solvers swapped.
        ''' </summary>
        Public Sub RightJoin()
            If Not IPS1.IsValide And Not IPS2.IsValide Then
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, mTable1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                Dim Temp1() As String

                For i As Integer = 1 To mTable2.Table.N
                    Temp1 = mTable2.Table.RecupLigneTextePlusRowID(i)
                    mVars2.SetValues(Temp1)
                    mVars.SetValues(mVars2)
                    Dim Result As Boolean = False
                    For j As Integer = 1 To mTable1.Table.N
                        Temp1 = mTable1.Table.RecupLigneTextePlusRowID(j)
                        mVars1.SetValues(Temp1)
                        mVars.SetValues(mVars1)
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            Result = True
                        End If
                    Next
                    ' No table1 row matched, so the table1 side is cleared before writing this
                    ' table2 row.
                    If Not Result Then
                        Dim Temp(mVars1.Count - 1) As String
                        mVars1.SetValues(Temp)
                        mVars.SetValues(mVars1)
                        RempliTabOut(mVars)
                    End If
                Next
            ElseIf (IPS1.IsValide And mTable2.Table.N < RIDs1.Count) Or Not IPS2.IsValide Then
                Dim ABytes2 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 1 To mTable2.Table.N
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(i)
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                    RowIDs = IPS1.Solve(ABytes2, mVars2)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                        Call RempliTabOut(mVars, ABytes)
                    Next

                    ' Right row with no match gets a zero-filled table1 record in table1's output
                    ' encoding.
                    If RowIDs.Count = 0 Then
                        Dim BTemp(mTable1.Table.LongueurLigne - 1) As Byte
                        ABytes1 = New MyVariablesBytesArray(mVars1, BTemp, mTable1.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                        Call RempliTabOut(mVars, ABytes)
                    End If
                Next
            Else
                ' Drives from table1 candidates through IPS2 and strikes matched table2 row
                ' numbers from the full list. The rest are written at the end with a blank table1
                ' side.
                Dim RowIDs As New MyRowIDArray
                For i As Integer = 1 To mTable2.Table.N
                    RowIDs.Add(i)
                Next

                Dim SRowIDs As MyRowIDArray
                Dim ABytes2 As MyVariablesBytesArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs1.Count - 1
                    ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RIDs1(i))
                    ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                    SRowIDs = IPS2.Solve(ABytes1, mVars1)
                    SRowIDs.Sort()
                    For j As Integer = 0 To SRowIDs.Count - 1
                        ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(SRowIDs(j))
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                        Call RempliTabOut(mVars, ABytes)
                    Next
                    For j As Integer = 0 To SRowIDs.Count - 1
                        RowIDs.Remove(SRowIDs(j))
                    Next
                Next

                ' Loaded once, since the loop below only rewrites table2 slots.
                Dim BTemp(mTable1.Table.LongueurLigne - 1) As Byte
                ABytes1 = New MyVariablesBytesArray(mVars1, BTemp, mTable1.Table.EncodeOUT, True)
                ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                For j As Integer = 0 To RowIDs.Count - 1
                    Dim ABytes2T = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                    ABytes.SetBytesArray(ABytes2T, AIndiceVar2)
                    Call RempliTabOut(mVars, ABytes)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Pairs matching rows of both tables and also writes rows from either side that found no
        ''' partner, with the missing side blank. RowIDs tracks table2 row numbers, and matched ones
        ''' are struck from it.
        ''' </summary>
        Public Sub FullJoin()
            Dim RowIDs As New MyRowIDArray
            For i As Integer = 1 To mTable2.Table.N
                RowIDs.Add(i)
            Next
            ' Pairwise path, used when neither solver is valid; the clause is evaluated for every
            ' pair of rows.
            If Not IPS1.IsValide And Not IPS2.IsValide Then
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, mTable1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                TableSortie.InitTab(mVars)

                Dim Temp() As String
                For i As Integer = 1 To mTable1.Table.N
                    Temp = mTable1.Table.RecupLigneTextePlusRowID(i)
                    mVars1.SetValues(Temp)
                    mVars.SetValues(mVars1)
                    For j As Integer = 1 To mTable2.Table.N
                        RowIDs.Add(j)
                    Next
                    Dim Result As Boolean = False
                    For j As Integer = 1 To mTable2.Table.N
                        Temp = mTable2.Table.RecupLigneTextePlusRowID(j)
                        mVars2.SetValues(Temp)
                        mVars.SetValues(mVars2)
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If

                        ' A matched table2 row is struck from the pending list so it isn't written
                        ' again as a leftover.
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            Result = True
                            If RowIDs.Contains(j) Then
                                Call RowIDs.Remove(j)
                            End If
                        End If
                    Next

                    If Not Result Then
                        Dim Temp2(mVars2.Count - 1) As String
                        mVars2.SetValues(Temp)
                        mVars.SetValues(mVars2)
                        RempliTabOut(mVars)
                    End If

                    If RowIDs.Count > 0 Then
                        Dim Temp2(mVars1.Count - 1) As String
                        mVars1.SetValues(Temp)
                        mVars.SetValues(mVars1)
                        For l As Integer = 0 To RowIDs.Count - 1
                            Temp = mTable2.Table.RecupLigneTextePlusRowID(RowIDs(l))
                            mVars2.SetValues(Temp)
                            mVars.SetValues(mVars2)
                            RempliTabOut(mVars)
                        Next
                    End If
                Next
            ElseIf (IPS1.IsValide And (Not IPS2.IsValide Or mTable2.Table.N < mTable1.Table.N)) Then
                Dim ABytes2 As MyVariablesBytesArray
                For i As Integer = 1 To mTable2.Table.N
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(i)
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                    For j As Integer = 1 To mTable2.Table.N
                        RowIDs.Add(j)
                    Next
                    Dim RowIDsP As MyRowIDArray
                    RowIDsP = IPS1.Solve(ABytes2, mVars2)
                    RowIDsP.Sort()

                    Dim ABytes1 As MyVariablesBytesArray
                    For j As Integer = 0 To RowIDsP.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RowIDsP(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)
                        Call RempliTabOut(mVars, ABytes)
                        If RowIDs.Contains(j) Then
                            Call RowIDs.Remove(j)
                        End If
                    Next

                    ' Table2 row with no table1 partner is written with a zero-filled table1 side.
                    If RowIDsP.Count = 0 Then
                        Dim BTemp(mTable1.Table.LongueurLigne - 1) As Byte
                        ABytes1 = New MyVariablesBytesArray(mVars1, BTemp, mTable1.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                        Call RempliTabOut(mVars, ABytes)
                    End If

                    ' Leftover rows are written with a zero-filled table2 side, loaded once before
                    ' the loop.
                    If RowIDs.Count > 0 Then
                        Dim BTemp(mTable2.Table.LongueurLigne - 1) As Byte
                        ABytes2 = New MyVariablesBytesArray(mVars2, BTemp, mTable2.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                        For j As Integer = 0 To RowIDs.Count - 1
                            Dim ABytes1T = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                            ABytes.SetBytesArray(ABytes1T, AIndiceVar1)
                            Call RempliTabOut(mVars, ABytes)
                        Next
                    End If

                Next
            Else
                ' Driven from every table1 row through IPS2, the mirror of the branch above.
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 1 To mTable1.Table.N
                    ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(i)
                    ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                    For j As Integer = 1 To mTable2.Table.N
                        RowIDs.Add(j)
                    Next
                    Dim RowIDsP As MyRowIDArray
                    RowIDsP = IPS2.Solve(ABytes1, mVars1)
                    RowIDsP.Sort()

                    Dim ABytes2 As MyVariablesBytesArray
                    For j As Integer = 0 To RowIDsP.Count - 1
                        ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RowIDsP(j))
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                        Call RempliTabOut(mVars, ABytes)
                        If RowIDs.Contains(j) Then
                            Call RowIDs.Remove(j)
                        End If
                    Next

                    ' Table1 row with no table2 partner is written with a zero-filled table2 side.
                    If RowIDsP.Count = 0 Then
                        Dim BTemp(mTable2.Table.LongueurLigne - 1) As Byte
                        ABytes2 = New MyVariablesBytesArray(mVars2, BTemp, mTable2.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                        Call RempliTabOut(mVars, ABytes)
                    End If

                    If RowIDs.Count > 0 Then
                        Dim BTemp(mTable1.Table.LongueurLigne - 1) As Byte
                        ABytes1 = New MyVariablesBytesArray(mVars1, BTemp, mTable1.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                        For j As Integer = 0 To RowIDs.Count - 1
                            Dim ABytes2T = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                            ABytes.SetBytesArray(ABytes2T, AIndiceVar2)
                            Call RempliTabOut(mVars, ABytes)
                        Next
                    End If

                Next
            End If
        End Sub

        ''' <summary>
        ''' Same strategies and driving-side choice as InnerJoin, but each driving row writes only
        ''' its first match and rows without a match are dropped. In the solver paths the matches
        ''' are sorted first, so a table2 row matched by table1 rows 7 and 3 writes only the pair
        ''' with row 3.
        ''' </summary>
        Public Sub InnerMerge()
            Dim Temp1() As String
            Dim Temp2() As String
            If Not IPS1.IsValide And Not IPS2.IsValide Then
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, Table1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                For i As Integer = 0 To RIDs1.Count - 1
                    Temp1 = mTable1.Table.RecupLigneTextePlusRowID(RIDs1(i))
                    mVars1.SetValues(Temp1)
                    mVars.SetValues(Temp1, AIndiceVar1)
                    For j As Integer = 0 To RIDs2.Count - 1
                        Temp2 = mTable2.Table.RecupLigneTextePlusRowID(RIDs2(j))
                        mVars2.SetValues(Temp2)
                        mVars.SetValues(Temp2, AIndiceVar2)

                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            ' Stops at the first table2 candidate, in sorted RIDs2 order, that
                            ' satisfies the clause for this table1 row.
                            Exit For
                        End If
                    Next
                Next
            ElseIf (IPS1.IsValide And RIDs2.Count <= RIDs1.Count) Or Not IPS2.IsValide Then
                Dim ABytes2 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes1 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs2.Count - 1
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RIDs2(i))
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                    RowIDs = IPS1.Solve(ABytes2, mVars2)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)
                        Call RempliTabOut(mVars, ABytes)
                        Exit For
                    Next
                Next
            ElseIf (IPS2.IsValide And RIDs1.Count < RIDs2.Count) Or Not IPS1.IsValide Then
                Dim ABytes1 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes2 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs1.Count - 1
                    ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RIDs1(i))
                    ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                    RowIDs = IPS2.Solve(ABytes1, mVars1)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                        Call RempliTabOut(mVars, ABytes)
                        Exit For
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Keeps each table1 row once, with its first match or with a blank table2 side. Because
        ''' And binds tighter than Or, the indexed branch runs when IPS2 can solve and table1 has
        ''' fewer candidates than table2, or whenever IPS1 cannot solve. The indexed branch walks
        ''' only RIDs1; the parser branch walks every table1 row.
        ''' </summary>
        Public Sub LeftMerge()
            If IPS2.IsValide And RIDs1.Count < RIDs2.Count Or Not IPS1.IsValide Then
                Dim ABytes1 As MyVariablesBytesArray
                Dim RowIDs As MyRowIDArray
                Dim ABytes2 As MyVariablesBytesArray
                For i As Integer = 0 To RIDs1.Count - 1
                    ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RIDs1(i))
                    ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                    RowIDs = IPS2.Solve(ABytes1, mVars1)
                    RowIDs.Sort()
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                        Call RempliTabOut(mVars, ABytes)
                        ' Only the lowest-numbered matching table2 row is written for this table1
                        ' row.
                        Exit For
                    Next
                    ' No match: a zero-filled table2 record keeps the previous row's table2 values
                    ' out of this output row.
                    If RowIDs.Count = 0 Then
                        Dim BTemp(mTable2.Table.LongueurLigne - 1) As Byte
                        ABytes2 = New MyVariablesBytesArray(mVars2, BTemp, mTable2.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes2, AIndiceVar2)

                        Call RempliTabOut(mVars, ABytes)
                    End If
                Next
            Else
                ' Parser path: compares each table1 row with table2 rows in row order and stops at
                ' the first one that satisfies the clause.
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, Table1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                For i As Integer = 1 To mTable1.Table.N
                    Dim Tstring As String() = mTable1.Table.RecupLigneTextePlusRowID(i)
                    mVars1.SetValues(Tstring)
                    mVars.SetValues(mVars1)
                    Dim Result As Boolean = False
                    For j As Integer = 1 To mTable2.Table.N
                        Tstring = mTable2.Table.RecupLigneTextePlusRowID(j)
                        mVars2.SetValues(Tstring)
                        mVars.SetValues(mVars2)
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            Result = True
                            Exit For
                        End If
                    Next
                    If Not Result Then
                        Dim Temp(mVars2.Count - 1) As String
                        mVars2.SetValues(Temp)
                        mVars.SetValues(mVars2)
                        RempliTabOut(mVars)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Keeps each table2 row once, with its first matching table1 row or a blank table1 side.
        ''' The indexed path runs when IPS1 can solve and either IPS2 cannot or table2 has fewer
        ''' rows than table1. Otherwise every table2 row is compared with table1 rows through the
        ''' parser.
        ''' </summary>
        Public Sub RightMerge()

            If IPS1.IsValide And (Not IPS2.IsValide Or mTable2.Table.N < mTable1.Table.N) Then
                Dim ABytes2 As MyVariablesBytesArray
                For i As Integer = 1 To mTable2.Table.N
                    ABytes2 = mTable2.Table.RecupLigneBytePlusRowID(i)
                    ABytes.SetBytesArray(ABytes2, AIndiceVar2)
                    Dim RowIDs As MyRowIDArray
                    RowIDs = IPS1.Solve(ABytes2, mVars2)
                    RowIDs.Sort()

                    Dim ABytes1 As MyVariablesBytesArray
                    For j As Integer = 0 To RowIDs.Count - 1
                        ABytes1 = mTable1.Table.RecupLigneBytePlusRowID(RowIDs(j))
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)
                        Call RempliTabOut(mVars, ABytes)
                        ' Only the lowest-numbered matching table1 row is written.
                        Exit For
                    Next

                    ' No table1 row matched, so a zero-filled table1 record in table1's output
                    ' encoding fills that side.
                    If RowIDs.Count = 0 Then
                        Dim BTemp(mTable1.Table.LongueurLigne - 1) As Byte
                        ABytes1 = New MyVariablesBytesArray(mVars1, BTemp, mTable1.Table.EncodeOUT, True)
                        ABytes.SetBytesArray(ABytes1, AIndiceVar1)

                        Call RempliTabOut(mVars, ABytes)
                    End If
                Next
            Else

                ' Parser path: for each table2 row, table1 rows are tried in order until one
                ' satisfies the clause.
                Dim ParseurLocal As New Selrazo.Parseur.ClasseParseur()
                Call ParseurLocal.PasseVariables(mVars, Table1.Table.EncodeIN)
                ParseurLocal.Phrase = mClauseON

                For i As Integer = 1 To mTable2.Table.N
                    Dim Tstring As String() = mTable2.Table.RecupLigneTextePlusRowID(i)
                    mVars2.SetValues(Tstring)
                    mVars.SetValues(mVars2)
                    Dim Result As Boolean = False
                    For j As Integer = 1 To mTable1.Table.N
                        Tstring = mTable1.Table.RecupLigneTextePlusRowID(j)
                        mVars1.SetValues(Tstring)
                        mVars.SetValues(mVars1)
                        If ParseurLocal.IsUseVariable Then
                            ParseurLocal.PasseVariablesValues(mVars)
                            ParseurLocal.Calcule()
                        End If
                        If ParseurLocal.Resultat Then
                            RempliTabOut(mVars)
                            Result = True
                            Exit For
                        End If
                    Next
                    ' No match, so the table1 side is cleared to empty strings before the table2
                    ' row is written.
                    If Not Result Then
                        Dim Temp(mVars1.Count - 1) As String
                        mVars1.SetValues(Temp)
                        mVars.SetValues(mVars1)
                        RempliTabOut(mVars)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Loads a full row of text values into mVars by position, then writes it.
        ''' </summary>
        Private Function RempliTabOut(ByVal Temp() As String)
            mVars.SetValues(Temp)
            TableSortie.RempliTab(mVars, True)
            Nbrempli += 1
        End Function

        ''' <summary>
        ''' Writes the values currently held in the given list, which the text-based join loops have
        ''' just loaded.
        ''' </summary>
        Private Function RempliTabOut(ByVal Vars As Selrazo.Parseur.MyVariables)
            TableSortie.RempliTab(Vars, True)
            Nbrempli += 1
        End Function

        ''' <summary>
        ''' Writes the combined byte record, with the list giving the column layout.
        ''' </summary>
        Private Function RempliTabOut(ByVal Vars As Selrazo.Parseur.MyVariables, ByVal ABytes As Selrazo.Parseur.MyVariablesBytesArray)
            TableSortie.RempliTab(Vars, ABytes)
            Nbrempli += 1
        End Function

        ''' <summary>
        ''' Finishes the output table, then closes it. Execute calls it after the join and solver
        ''' disposal, and after it TabOut refers to a closed table.
        ''' </summary>
        Public Function RempliFinOut()
            TableSortie.RempliFin()
            TableSortie.CloseTable()
        End Function
    End Class
End Namespace
