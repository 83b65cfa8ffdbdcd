' Reads Excel workbooks through ExcelDataReader and writes a table back as an Excel 2.1 sheet.
' ListeDesTables walks the reader's result sets, one per sheet, to fill LTables, and Connexion
' succeeds only if that listing works. RequeteSql reads one sheet's raw rows and hands them to
' CreeTable, which types the columns and fills dt; ListeColonnes and GetTableCynorel both call
' RequeteSql and then read dt. CreeTable is shared and is also used by the text file access. The
' export opens a MyTable and writes the header and rows cell by cell through EcritCellule.
Imports System.IO
Imports ExcelDataReader
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Access
    ''' <summary>
    ''' Accès aux classeurs Excel (.xls, .xlsx) : chaque feuille est une table, lue avec
    ''' ExcelDataReader. Une table MyTable s'exporte en feuille .xls (BIFF2).
    ''' </summary>
    Public Class MyDataAccessExcel
        Inherits MyDataAccessDBase

        Public Feuille As String = ""

        Public Overrides Function Connexion() As Boolean
            Try
                ' The sheet listing opens and reads the file, so a missing or unreadable workbook
                ' ends in the Catch and Connected is left as it was.
                ListeDesTables()
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
                onInfolog("ERREUR:" & vbTab & ex.Message)
                Return False
            End Try
            Connected = True
            onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Base)
            Return True
        End Function

        ''' <summary>
        ''' Lit la feuille nommée entre crochets ("select * from [Feuil1]"), ou la première.
        ''' </summary>
        Public Overrides Sub RequeteSql(ByVal StrSQL As String)
            Dim Nom As String = ""
            Dim i As Integer = StrSQL.IndexOf("[")
            ' The name runs from the first "[" to the last "]", so "select * from [Feuil1]" gives
            ' Feuil1. Without both brackets, Nom stays "" and the first sheet is read.
            If i >= 0 And StrSQL.LastIndexOf("]") > i Then Nom = StrSQL.Substring(i + 1, StrSQL.LastIndexOf("]") - i - 1)
            Try
                ' Cleared first so that a failure, or a name that matches no sheet, leaves dt as
                ' Nothing and IsRSActivated False.
                dt = Nothing
                Using fs As New FileStream(Base, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), R As IExcelDataReader = ExcelReaderFactory.CreateReader(fs)
                    Do
                        ' Names are compared case-insensitively, and only the first matching sheet
                        ' is read.
                        If Nom = "" OrElse R.Name.ToUpper = Nom.ToUpper Then
                            Dim Lignes As New List(Of Object())
                            While R.Read()
                                Dim L(R.FieldCount - 1) As Object
                                For c As Integer = 0 To R.FieldCount - 1 : L(c) = R.GetValue(c) : Next
                                Lignes.Add(L)
                            End While
                            dt = CreeTable(R.Name, Lignes, HeaderForExcel)
                            Exit Do
                        End If
                    Loop While R.NextResult()
                End Using
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & ex.Message)
            End Try
            IsRSActivated = dt IsNot Nothing
        End Sub

        ''' <summary>
        ''' Une colonne dont toutes les valeurs sont des nombres (ou des dates, des booléens) prend ce
        ''' type ; sinon elle est texte. Sans en-tête, les colonnes s'appellent F1, F2...
        ''' </summary>
        Friend Shared Function CreeTable(ByVal Nom As String, ByVal Lignes As List(Of Object()), ByVal Entete As Boolean) As DataTable
            Dim T As New DataTable(Nom)
            Dim NbCol As Integer = 0
            For Each L As Object() In Lignes
                NbCol = Math.Max(NbCol, L.Length)
            Next
            ' Row 0 is a header only when one is asked for and there is at least one row. The type
            ' scan and the data rows both start after it.
            Dim Deb As Integer = If(Entete And Lignes.Count > 0, 1, 0)
            For c As Integer = 0 To NbCol - 1
                Dim Tp As Type = Nothing
                For r As Integer = Deb To Lignes.Count - 1
                    Dim v As Object = If(c < Lignes(r).Length, Lignes(r)(c), Nothing)
                    If v Is Nothing OrElse TypeOf v Is DBNull Then Continue For
                    ' The first non-empty value sets the type, and a value of any other type turns
                    ' the column to String. For example, 3.0 then 4.5 stays Double, 3.0 then "abc"
                    ' becomes String, and an all-empty column is String.
                    If Tp Is Nothing Then
                        Tp = v.GetType
                    ElseIf Tp IsNot v.GetType Then
                        Tp = GetType(String)
                    End If
                Next
                Dim ColNom As String = "F" & (c + 1).ToString
                If Deb = 1 AndAlso c < Lignes(0).Length AndAlso Lignes(0)(c) IsNot Nothing AndAlso Lignes(0)(c).ToString <> "" Then ColNom = Lignes(0)(c).ToString
                ' A duplicate name gets underscores appended until it is unique, so two headers
                ' Age give Age and Age_.
                While T.Columns.Contains(ColNom)
                    ColNom &= "_"
                End While
                T.Columns.Add(ColNom, If(Tp, GetType(String)))
            Next
            For r As Integer = Deb To Lignes.Count - 1
                Dim Row As DataRow = T.NewRow
                For c As Integer = 0 To Lignes(r).Length - 1
                    Dim v As Object = Lignes(r)(c)
                    ' Empty cells stay DBNull, and values in a String column are stored as their
                    ' ToString text.
                    If v IsNot Nothing AndAlso Not TypeOf v Is DBNull Then Row(c) = If(T.Columns(c).DataType Is GetType(String), v.ToString, v)
                Next
                T.Rows.Add(Row)
            Next
            Return T
        End Function

        Public Overrides Sub ListeDesTables()
            LTables = New List(Of String)
            Using fs As New FileStream(Base, FileMode.Open, FileAccess.Read, FileShare.ReadWrite), R As IExcelDataReader = ExcelReaderFactory.CreateReader(fs)
                Do
                    LTables.Add(R.Name)
                Loop While R.NextResult()
            End Using
            IsRSActivated = False
        End Sub

        Public Overrides Function GetFirstSheetName() As String
            If LTables Is Nothing Then ListeDesTables()
            If LTables.Count > 0 Then Return LTables(0)
            Return ""
        End Function

        Public Overrides Property Provider() As Declarations.ProviderEnum
            Get
                Return Declarations.ProviderEnum.EXCEL
            End Get
            Set(ByVal value As Declarations.ProviderEnum)
            End Set
        End Property

        Public Overrides Function GetProvider() As String
            Return "ExcelDataReader"
        End Function

        Public Overrides Function GetConnectionString() As String
            Return Base
        End Function

        ''' <summary>
        ''' Variables de la feuille : nom, type et, pour le texte, la plus grande longueur lue.
        ''' </summary>
        Public Function ListeColonnes(ByVal Table As String) As List(Of MyVariable)
            Dim Res As New List(Of MyVariable)
            RequeteSql("select * from [" & Table & "]")
            ' dt is Nothing when the sheet cannot be read, which gives an empty list.
            If dt Is Nothing Then Return Res
            Dim Vars As New MyVariables
            For Each col As DataColumn In dt.Columns
                Dim V As New MyVariable
                ' Names are upper-cased with their spaces removed. Vars.Add comes after naming, so
                ' each column is named while Vars holds only the columns before it.
                V.Nom = Vars.GetValideVarName(col.ColumnName.ToUpper.Replace(" ", ""))
                V.mType = GetTypeVar(col.DataType)
                ' Longueur is the longest ToString text over all rows, whatever the type, starting
                ' at 1. For example, "ab" and "abcde" give 5, and an all-empty column keeps 1.
                V.Longueur = 1
                For Each dr As DataRow In dt.Rows
                    V.Longueur = Math.Max(V.Longueur, dr(col).ToString.Length)
                Next
                Vars.Add(V)
                Res.Add(V)
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Ouvre le classeur et range sa première feuille dans une table temporaire ; Nothing
        ''' quand le fichier ne se lit pas.
        ''' </summary>
        Public Shared Function AssistantImportExcel(ByVal Path As String) As MyDataAccessExcel
            Dim xl As New MyDataAccessExcel
            xl.Base = Path
            Try
                xl.ListeDesTables()
            Catch ex As Exception
                Return Nothing
            End Try
            If xl.LTables.Count = 0 Then Return Nothing
            ' When storing the first sheet fails, Table is cleared but the object is still
            ' returned.
            If xl.GetTableCynorel(xl.LTables(0)) = "" Then xl.Table = Nothing
            Return xl
        End Function

        ''' <summary>
        ''' Range la feuille dans une nouvelle table temporaire et en renvoie le fichier, ou "".
        ''' </summary>
        Public Function GetTableCynorel(ByVal NomFeuille As String) As String
            CloseRecordset()
            Table = New MyTable
            Dim str As String = Config.Fonctions.GetFreeFile("TEMP", "ImportExcel", ".selrazo")
            Table.NouveauFichier = str
            RequeteSql("select * from [" & NomFeuille & "]")
            ' An exception while storing is swallowed and gives "", and Feuille keeps its old
            ' value.
            Try
                StockRequeteDansTable()
                Feuille = NomFeuille
                Return str
            Catch ex As Exception
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Écrit la table en feuille Excel 2.1 : en-tête des noms de variables, puis une ligne par
        ''' observation ; nombres en NUMBER, le reste en LABEL (255 caractères au plus).
        ''' </summary>
        Public Sub CreateExcelFileFromMMTTable(ByVal FichierTable As String, ByVal FichierXLS As String)
            Dim Ta As New MyTable
            Ta.Fichier = FichierTable
            Dim Vars As MyVariables = Ta.VariablesAttributs
            Dim Enc As Text.Encoding = Text.Encoding.GetEncoding(1252)
            Using W As New BinaryWriter(File.Create(FichierXLS))
                W.Write(New Byte() {9, 0, 4, 0, 2, 0, &H10, 0})          ' BOF, feuille
                W.Write(New Byte() {&H42, 0, 2, 0, &HE4, 4})            ' CODEPAGE 1252
                For c As Integer = 0 To Vars.Count - 1
                    EcritCellule(W, Enc, 0, c, Vars(c).Nom, False)
                Next
                ' Sheet row 0 holds the names, so observation r goes to sheet row r. Only as many
                ' cells are written as both the line and the variable list have.
                For r As Integer = 1 To Ta.N
                    Dim L() As String = Ta.RecupLigneTexte(r)
                    For c As Integer = 0 To Math.Min(L.Length, Vars.Count) - 1
                        EcritCellule(W, Enc, r, c, L(c), MyVariable.IsTypeNumeric(Vars(c).mType))
                    Next
                Next
                W.Write(New Byte() {&HA, 0, 0, 0})                       ' EOF
            End Using
            Ta.CloseTable()
            onInfolog("NOTE:" & vbTab & Ta.N.ToString & " observations écrites dans " & FichierXLS)
        End Sub

        Private Shared Sub EcritCellule(ByVal W As BinaryWriter, ByVal Enc As Text.Encoding, ByVal Ligne As Integer, ByVal Col As Integer, ByVal Valeur As String, ByVal Numerique As Boolean)
            Dim d As Double
            ' A numeric variable whose text does not parse as a Double under the current culture
            ' is written as a label instead.
            If Numerique AndAlso Double.TryParse(Valeur, d) Then
                ' The record length of 15 is 2 for the row, 2 for the column, the 3 bytes that
                ' follow, and the 8-byte Double. A row or column above 65535 makes CUShort throw.
                W.Write(CUShort(3)) : W.Write(CUShort(15)) : W.Write(CUShort(Ligne)) : W.Write(CUShort(Col))
                W.Write(New Byte() {0, 0, 0}) : W.Write(d)
            ElseIf Valeur <> "" AndAlso Valeur <> "," Then
                ' Text is cut to 255 characters because its byte count is stored in one byte, and
                ' code page 1252 gives one byte per character. For example, "ABC" gives a record
                ' length of 8 + 3 = 11.
                Dim B() As Byte = Enc.GetBytes(If(Valeur.Length > 255, Valeur.Substring(0, 255), Valeur))
                W.Write(CUShort(4)) : W.Write(CUShort(8 + B.Length)) : W.Write(CUShort(Ligne)) : W.Write(CUShort(Col))
                W.Write(New Byte() {0, 0, 0, CByte(B.Length)}) : W.Write(B)
            End If
        End Sub
    End Class
End Namespace
