' Sorts a table file by one or more variables and writes its rows to a new table file. Execute
' groups consecutive rows that share the same key values into classes, formats the classes, and
' sorts them when they are not already ascending. It then splits the input into temporary files of
' up to four pages each and copies every class's rows from them into the output, in ascending or
' descending class order. Table, VarsBy and TableDeSortie must be set before Execute. Execute
' deletes the temporary files and the input file, and clears the variable list.
Option Strict Off

Namespace Procedures
    Public Class ClasseTRI
        Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)
        Public Enum TypeDeTri
            Ascendant
            Descendant
        End Enum
        Public Class GereClasses
            Public Fcl As New MyFSs
            Public MyCl As New MyClasses
            ''' <summary>
            ''' Equal neighbours count as sorted, and an empty or one-class list returns True.
            ''' Execute only checks ascending order, because descending output comes from walking
            ''' the classes backwards.
            ''' </summary>
            Public Function IsTableTriee(ByVal Ordre As TypeDeTri) As Boolean
                Select Case Ordre
                    Case TypeDeTri.Ascendant
                        For i As Integer = 1 To (Fcl.Count - 1)
                            If Fcl.Item(i).InferieurStrict(Fcl.Item(i - 1)) Then
                                Return False
                            End If
                        Next
                        Return True
                    Case TypeDeTri.Descendant
                        For i As Integer = (Fcl.Count - 1) To 1 Step -1
                            If Fcl.Item(i).SuperieurStrict(Fcl.Item(i - 1)) Then
                                Return False
                            End If
                        Next
                        Return True
                End Select
            End Function

        End Class
        Private Gcl As New GereClasses
        Private TableSortie As MyTable
        Private Vars As New Parseur.MyVariables
        Private FS() As System.IO.FileStream
        Private Fil() As System.IO.BinaryWriter
        Private mTPages() As MyTable
        Private Const NBPagesParFichier As Integer = 4
        Property Table() As String
            Get
                Return mTa.Fichier
            End Get
            Set(ByVal Value As String)
                ' Resolves the path with the .selrazo extension and caches the table's page size.
                ' mCls_Typ is sized 0..P and filled from index 1, so slot 0 stays unused.
                mTa.Fichier = Config.Fonctions.RenvoiFichier(Value, ".selrazo", False)
                mNbObsPages = mTa.NbObsPage
                ReDim mCls_Typ(mTa.P)
                For i As Short = 0 To mTa.mVariables.Count - 1
                    mCls_Typ(i + 1) = mTa.mVariables.Item(i).mType
                Next
            End Set
        End Property
        Property TableDeSortie() As String
            Get
                Return mFicOut
            End Get
            Set(ByVal Value As String)
                mFicOut = Config.Fonctions.RenvoiFichier(Value, ".selrazo", False)
                ' Resets the count of rows written, so a new output starts from zero.
                mNbrempli = 0
            End Set
        End Property
        Private mFicOut As String
        Property VarsBy() As String
            Get
                Return Nothing
            End Get
            Set(ByVal Value As String)
                ' The names are split on single spaces after being uppercased and trimmed. The
                ' getter always returns Nothing, so the list can only be set.
                mLVar = Value.ToUpper.Trim.Split(" "c)
            End Set
        End Property
        Private mLVar() As String
        Private mTIndVa() As Integer
        Private mTa As New MyTable

        Private mTabCl() As String
        Private mTabCorr() As Integer
        Private mCls_Typ() As Parseur.MyVariable.TypeDeVariable
        Private Const mMaxLonL As Integer = 10000
        Private mNbrempli As Integer

        Private mNbObsPages As Integer
        ''' <summary>
        ''' Picks which way StockGCL walks the classes. Descending is the ascending order reversed.
        ''' </summary>
        Public OrdreDuTri As TypeDeTri = ClasseTRI.TypeDeTri.Ascendant

        Sub Execute()
            Dim Cl As Integer, Cl0 As Integer, L1 As String, Idx As Integer
            Dim LClasse As String
            Dim Cls(0 To mLVar.Length - 1) As String
            Dim L() As String
            Dim L1Values As System.Text.StringBuilder = New System.Text.StringBuilder
            Gcl = New GereClasses
            ReDim mTIndVa(0 To mLVar.Length - 1)
            Dim i, j, k As Integer
            For i = 0 To UBound(mLVar)
                ' IndiceVar is treated as one-based, so subtracting 1 gives the zero-based column
                ' in the row text arrays.
                mTIndVa(i) = mTa.IndiceVar(mLVar(i)) - 1
            Next i
            For j = 1 To mTa.N
                L = mTa.RecupLigneTexte(j)
                LClasse = ""
                For k = 0 To UBound(mLVar)
                    ' The key joins the sort values with "§". For example, the values A and 3
                    ' become "A§3", and the trailing separator is removed just below.
                    LClasse = LClasse & L(mTIndVa(k)) & "§"
                Next k
                LClasse = LClasse.Remove(LClasse.Length - 1, 1)
                ' Only a key that differs from the previous row's key opens a new class. For keys
                ' A, A, B, rows 1 and 2 share one class and row 3 opens another. The Count = 0
                ' test forces a class for the first row, because VB treats an empty key as equal
                ' to the initial Nothing in L1.
                If (LClasse <> L1) Or (Gcl.Fcl.Count = 0) Then
                    Idx = Gcl.MyCl.Add(LClasse)
                    Cl = Idx
                    Gcl.Fcl.Add(Idx, LClasse)
                    Cl0 = Cl
                    L1 = LClasse
                Else
                    Cl = Cl0
                End If
                Gcl.Fcl.Item(Cl).AddLigne(j)
            Next j
            Gcl.Fcl.FormatClasses(mTIndVa, mTa)

            If Not Gcl.IsTableTriee(TypeDeTri.Ascendant) Then Gcl.Fcl.TriClasses()

            ' Any existing output file is deleted, and the new table takes the input's encoding
            ' and variable attributes.
            IO.File.Delete(mFicOut)
            TableSortie = New MyTable
            TableSortie.NouveauFichier = mFicOut
            TableSortie.EncodeOUT = mTa.EncodeOUT
            TableSortie.InitTab(mTa.VariablesAttributs)
            ' The input must be split into temporary files before StockGCL runs, because StockGCL
            ' reads every row through mTPages.
            ExploseFichier()
            Select Case OrdreDuTri
                Case TypeDeTri.Ascendant
                    For i = 0 To Gcl.Fcl.Count - 1
                        StockGCL(i)
                    Next
                Case TypeDeTri.Descendant
                    For i = Gcl.Fcl.Count - 1 To 0 Step -1
                        StockGCL(i)
                    Next
            End Select
            CloseAndDeletePages()
            TableSortie.RempliFin()
            TableSortie.CloseTable()
            mTa.CloseTable()
            ' The input table file itself is deleted here. mLVar is erased, so VarsBy must be set
            ' again before the next Execute.
            IO.File.Delete(mTa.Fichier)
            Erase mLVar
        End Sub

        Private Sub ExploseFichier()
            ' Décomposition de la table initiale en fichiers (E().bin), chacun contenant "NBPagesParFichier" pages
            Dim NumFs As Integer, NumPage As Integer
            Dim PremiereLigne As Byte()
            Dim I As Integer
            NumPage = 0
            ' Every temporary file starts with the input's raw first line, so each one can be
            ' reopened as a table.
            PremiereLigne = mTa.RecupPremiereLigneBrute()

            NumFs = 0
            I = 1

            InitFS(0, PremiereLigne)

            For NumPage = 1 To mTa.NbPages
                Fil(NumFs).Write(mTa.GetPage(NumPage))
                I = I + 1
                If (I > NBPagesParFichier And NumPage < mTa.NbPages) Then
                    I = 1
                    NumFs += 1
                    Fil(Fil.Length - 1).Close()
                    FS(FS.Length - 1).Close()
                    InitFS(NumFs, PremiereLigne)
                End If
            Next
            Fil(Fil.Length - 1).Close()
            FS(FS.Length - 1).Close()

            InitPages()
        End Sub

        Private Sub InitFS(ByVal k As Integer, ByVal PremiereLigne As Byte())
            ' The arrays grow to k+1 entries while keeping the earlier writers, so FS(UBound(FS))
            ' is FS(k).
            ReDim Preserve FS(k)
            ReDim Preserve Fil(k)
            Dim Temp As String = Config.Fonctions.RenvoiFichier("TEMP._TRI" & k.ToString, ".selrazo", False)
            ' Any leftover file is deleted first, because FileMode.CreateNew throws if the file
            ' exists.
            If IO.File.Exists(Temp) Then IO.File.Delete(Temp)
            FS(k) = New System.IO.FileStream(Temp, System.IO.FileMode.CreateNew, IO.FileAccess.Write, IO.FileShare.None)
            Fil(k) = New IO.BinaryWriter(FS(UBound(FS)), System.Text.Encoding.GetEncoding("iso-8859-1"))
            Fil(k).Write(PremiereLigne)
        End Sub

        Sub InitPages()
            ReDim mTPages(FS.Length - 1)
            For i As Integer = 0 To FS.Length - 1
                mTPages(i) = New MyTable
                ' The file name is rebuilt the same way as in InitFS, so temporary file i is
                ' opened as page table i.
                mTPages(i).Fichier = Config.Fonctions.RenvoiFichier("TEMP._TRI" & i.ToString, ".selrazo", False)
            Next
        End Sub


        Private Sub CloseAndDeletePages()
            For i As Integer = mTPages.Length - 1 To 0 Step -1
                mTPages(i).CloseTable()
                mTPages(i).EffaceFichier()
            Next
            Erase mTPages
            Erase FS
            Erase Fil
        End Sub
        Private Sub GetTableLigne(ByVal i As Integer, ByRef ITable As Integer, ByRef ILigne As Integer)
            ' recup l'index de la table et de la ligne associée
            Dim mNbLPages As Integer = 4 * mTa.NbObsPage
            ' The literal 4 must match NBPagesParFichier. The mapping is correct only if every
            ' page before the last holds exactly NbObsPage rows. VB's / gives a Double, so with
            ' 100 rows per page (400 per file), row 400 gives IT 0 and IL 400, and row 401 gives
            ' IT 1 and IL 1. IL stays one-based within its file.
            Dim q As Double = ((i - 1) / mNbLPages)
            Dim IT As Integer = CInt(Math.Floor(q))
            Dim IL As Integer = i - (IT * mNbLPages)
            ITable = IT
            ILigne = IL
        End Sub
        Sub StockGCL(ByVal Index As Integer)
            ' Stocke dans la table de sortie les observations de la classe Index
            '  dans l'ordre de la table initiale
            Dim Cl As MyFS = Gcl.Fcl.Item(Index)
            Dim PointeurCl As Integer
            Dim i As Integer, Ligne As Integer, PosL As Integer, PosC As Integer, val() As String
            Dim Vs As Parseur.MyVariables
            Dim j As Integer, IT As Integer, IL As Integer
            ' When the encodings match, the raw line bytes are copied unchanged. Otherwise each
            ' row is decoded to text, set into the shared output variables, and re-encoded by
            ' RempliTab. Either way, rows are written in the order they were added to the class.
            If TableSortie.EncodeOUT.Equals(mTPages(0).EncodeIN) Then
                For i = 0 To (Cl.Lignes.Count - 1)
                    PointeurCl = Cl.Lignes.Item(i)
                    GetTableLigne(PointeurCl, IT, IL)
                    TableSortie.RempliBrut(mTPages(IT).RecupLigne(IL))
                    mNbrempli += 1
                Next
            Else
                Vs = TableSortie.VariablesAttributs
                For i = 0 To (Cl.Lignes.Count - 1)
                    j = Cl.Lignes.Item(i)
                    GetTableLigne(j, IT, IL)
                    val = mTPages(IT).RecupLigneTexte(IL)
                    Vs.SetValues(val)
                    TableSortie.RempliTab(Vs, True)
                    mNbrempli += 1
                Next


            End If
        End Sub
    End Class
End Namespace
