' Reads dBASE files directly with a binary parser, turns them into MyTable data, and writes a
' MyTable back out as a DBF file. Connexion checks a file by reading only its header into dt,
' RequeteSql reads every record of the file into dt, and StockRequeteDansTable or StockDansTable
' then copies dt into Table, so the calls must come in that order. The OLE DB connection string
' and the SQL builders only produce text, while Connexion and RequeteSql read through the nested
' ParseDBF class. The shared Assistant functions chain listing, reading and storing into a
' temporary .selrazo file. The Connected and IsRSActivated flags are shared state that the move
' and close methods check.
Imports Selrazo.Parseur
Imports System.Data.OleDb
Imports Selrazo.Config
Imports System.Runtime.InteropServices
Imports System.IO

Namespace Access
    ''' <summary>
    ''' Accès aux bases de données DBF via ACE.
    ''' Permet aussi de créer une base DBF et d'importer dedans
    '''  à partir d'une table {MyTable}
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyDataAccessDBase
        Inherits MyDataAccessFactory

        ''' <summary>
        ''' Holds the parsed file: only column definitions after Connexion, columns and rows after
        ''' RequeteSql. StockDansTable and StockRequeteDansTable read it, so it must be filled
        ''' first.
        ''' </summary>
        Public dt As DataTable

        ''' <summary>
        ''' Opens nothing: it parses the header and field descriptors of the file at mBase. A
        ''' missing file gives a table with no columns, as does a file with no descriptors, and both
        ''' are reported as an invalid format. A read error is logged and also returns False;
        ''' Connected becomes True only on success.
        ''' </summary>
        Public Overrides Function Connexion() As Boolean
            Try
                dt = ParseDBF.ReadHeaderDBF(mBase)
                If dt.Columns.Count = 0 Then
                    onInfolog("ERREUR:" & vbTab & "Le format du fichier n'est pas valide")
                    Return False
                End If
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Me.Base)
                onInfolog("ERREUR:" & vbTab & ex.Message)
                Return False
            End Try
            Connected = True
            onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Me.Base)
            Return True
        End Function

        ''' <summary>
        ''' StrSQL is not used: the whole file at mBase is parsed again into dt, replacing the
        ''' header-only table from Connexion. On a parse error the exception is dropped,
        ''' IsRSActivated becomes False and dt keeps its previous value, so a header-only dt then
        ''' fails the row check in StockRequeteDansTable.
        ''' </summary>
        Public Overrides Sub RequeteSql(ByVal StrSQL As String)
            Try
                dt = ParseDBF.ReadDBF(mBase)
            Catch ex As Exception
                IsRSActivated = False
                Exit Sub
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
        ''' Positions are one-based: the first row is 1, and StockDansTable sets Position to r + 1
        ''' for row index r.
        ''' </summary>
        Public Overrides Sub MoveFirst()
            If IsRSActivated Then
                Position = 1
            End If
        End Sub
        ''' <summary>
        ''' Sets an absolute position n, not an offset; nothing checks it against the row count.
        ''' </summary>
        Public Overrides Sub Move(n As Integer)
            If IsRSActivated Then
                Position = n
            End If
        End Sub
        Public Overrides Sub MoveLast()
            If IsRSActivated Then
            End If
        End Sub
        ''' <summary>
        ''' Advances one row, and only while a result set is active.
        ''' </summary>
        Public Overrides Sub MoveNext()
            If IsRSActivated Then
                Me.Position += 1
            End If
        End Sub
        Public Overrides Function GetProvider() As String
            Return "Microsoft.ACE.OLEDB.12.0"
        End Function
        ''' <summary>
        ''' A non-empty ConnexionStr is returned as is, so the string is built once and later
        ''' changes to Base do not rebuild it. Otherwise the folder of Base, up to and including the
        ''' last separator, becomes the Data Source, since the dBASE driver works on a folder whose
        ''' files are the tables.
        ''' </summary>
        Public Overrides Function GetConnectionString() As String
            If Me.ConnexionStr <> "" Then
                Return Me.ConnexionStr
            End If
            ' In Visual Basic a String compared with Nothing equals it when empty, so an empty
            ' Base also skips this block and the possibly empty ConnexionStr is returned.
            If Me.Base <> Nothing Then
                ' For a Base of D:\data\clients.dbf this gives D:\data\. A Base with no separator
                ' gives LastIndexOf -1, so dbpath is empty, the folder check fails and the
                ' exception below is thrown.
                Dim dbpath As String = Me.Base.Substring(0, Me.Base.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
                If System.IO.Directory.Exists(dbpath) Then
                    Me.ConnexionStr = "Provider=" & Me.GetProvider() & ";Data Source=" & dbpath & ";Extended Properties=dBASE IV;User ID=Admin;Password="
                Else
                    Throw New InvalidCastException("Le répertoire " & dbpath & " n'existe pas")
                End If
            End If
            Return (ConnexionStr)
        End Function
        ''' <summary>
        ''' DBType must be a System.Type, such as DataColumn.DataType; the cast fails on anything
        ''' else. The match is on the full type name, so Decimal, Double and Single all become
        ''' Double, and any type not listed becomes NonDefini.
        ''' </summary>
        Public Overrides Function GetTypeVar(ByVal DBType As Object) As Parseur.MyVariable.TypeDeVariable
            Dim TypeCreated As Type = DBType
            Select Case TypeCreated.ToString
                Case "System.Boolean"
                    Return MyVariable.TypeDeVariable.[Boolean]
                Case "System.String"
                    Return MyVariable.TypeDeVariable.C
                Case "System.Decimal", "System.Double", "System.Single"
                    Return MyVariable.TypeDeVariable.[Double]
                Case "System.DateTime"
                    Return MyVariable.TypeDeVariable.Datetime
                Case "System.Time"
                    Return MyVariable.TypeDeVariable.Time
                Case "System.[SByte]"
                    Return MyVariable.TypeDeVariable.[SByte]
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
        ''' Retourne la liste des tables
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ListeDesTables()
            ' Same folder rule as GetConnectionString: everything up to and including the last
            ' separator of Base, or an empty string when there is none.
            Dim dbpath As String = Me.Base.Substring(0, Me.Base.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
            Me.LTables = New List(Of String)
            If IO.Directory.Exists(dbpath) Then
                Dim di As New DirectoryInfo(dbpath)
                ' Only file names with their extension are kept, in the order GetFiles returns
                ' them, which the framework does not guarantee to be sorted. A missing folder
                ' leaves LTables empty rather than Nothing.
                Dim fiArr As FileInfo() = di.GetFiles("*.dbf")
                Dim fri As FileInfo
                For Each fri In fiArr
                    Me.LTables.Add(fri.Name)
                Next
            End If
            ' Clearing the flag here makes GetFirstSheetName list the folder again on its next
            ' call.
            Me.IsRSActivated = False
        End Sub
        ''' <summary>
        ''' Retourne la liste des vues
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub ListeDesVues()
            ' Fills nothing: it only raises the flag, so a following GetFirstSheetName reuses
            ' whatever LTables already holds instead of listing the folder.
            Me.IsRSActivated = True
        End Sub

        ''' <summary>
        ''' Returns the first DBF file name of the folder, or an empty string when the list is
        ''' missing or empty.
        ''' </summary>
        Public Overrides Function GetFirstSheetName() As String
            If Not IsRSActivated Then
                ListeDesTables()
            End If
            If Me.LTables Is Nothing Then Return ""
            If Me.LTables.Count > 0 Then
                Return Me.LTables(0)
            End If
            Return ""
        End Function
        Public Overrides Property Provider() As Declarations.ProviderEnum
            Get
                Return Declarations.ProviderEnum.DBASES
            End Get
            Set(ByVal value As Declarations.ProviderEnum)
                'Laissons faire
            End Set
        End Property
        ''' <summary>
        ''' Récupère le résultat d'une requete DBase dans une table du DataBase
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub StockRequeteDansTable()
            ' dt must come from RequeteSql: a header-only dt from Connexion has columns but no
            ' rows and is refused here.
            Try
                If dt IsNot Nothing Then
                    If dt.Columns.Count > 0 And dt.Rows.Count > 0 Then
                        Me.StockDansTable()
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Aucune ligne retournée.")
                    End If
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de lecture des données.")
                End If
            Catch ee As InvalidCastException
                ' Only InvalidCastException reaches the caller. Any other failure is logged, then
                ' reported to the caller as an InvalidCastException.
                Throw New InvalidCastException(ee.Message)
            Catch ex As Exception
                ' Logs the message held by the Visual Basic Err object for this failure before
                ' rethrowing.
                onInfolog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
                Throw New InvalidCastException(ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Width of column i as the longest ToString of its non-null values, at least 1. For the
        ''' values ab, DBNull and abcd the result is 4; an all-null or empty column gives 1. C
        ''' columns from ReadDBF keep their pad spaces, so for them this is the declared field
        ''' length whenever there is a row.
        ''' </summary>
        Private Function GetMaxLengthVar(ByVal dt As DataTable, ByVal i As Integer) As Integer
            Dim l As Integer = 1
            Dim oldl As Integer
            Dim dr As DataRow
            For r As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(r)
                If Not TypeOf (dr(i)) Is DBNull Then
                    oldl = dr(i).ToString.Length
                    If oldl > l Then
                        l = oldl
                    End If
                End If
            Next
            Return l
        End Function
        ''' <summary>
        ''' Initialise la table MyTable
        ''' Définition des varaiables dans la structure MyTable, créée
        ''' par le DataSet récupéré par la requete SQL (Cf. {StockRequeteDansTable})
        ''' </summary>
        ''' <remarks></remarks>
        Public Overrides Sub StockDansTable()
            Dim pos As Integer
            If Me.Table Is Nothing Then
                onInfolog("ERREUR:" & vbTab & "Aucune table n'est ouverte")
                Exit Sub
            End If
            ' Builds one MyVariable per column, in column order, because the fill loop below finds
            ' each column's variable by the same index through Vars.Item(icol).
            Dim Vars As New MyVariables
            Dim crtTypeDeVariable As MyVariable.TypeDeVariable
            For icol As Int16 = 0 To dt.Columns.Count - 1
                Dim col As DataColumn = dt.Columns(icol)
                crtTypeDeVariable = GetTypeVar(col.DataType)
                If MyVariable.IsTypeNumeric(crtTypeDeVariable) Then
                    ' Names are upper-cased with spaces removed before GetValideVarName, and the
                    ' original column name is passed as well. Numeric types get no length; every
                    ' other type gets the width from GetMaxLengthVar.
                    Vars.Add(Vars.GetValideVarName(col.ColumnName.ToUpper.Replace(" ", "")), crtTypeDeVariable, "", col.ColumnName)
                Else
                    Dim l As Integer = GetMaxLengthVar(dt, icol)
                    Vars.Add(Vars.GetValideVarName(col.ColumnName.ToUpper.Replace(" ", "")), crtTypeDeVariable, "", col.ColumnName, l)
                End If
            Next
            ' The table structure is set once from Vars, before any row is written with RempliTab.
            Table.InitTab(Vars)
            Dim dr As DataRow
            Dim newVariable As MyVariable
            For r As Integer = 0 To dt.Rows.Count - 1
                dr = dt.Rows(r)
                For icol As Integer = 0 To dt.Columns.Count - 1
                    ' The same Vars objects are reused for every row; the branches below overwrite
                    ' Valeur before RempliTab takes the row.
                    newVariable = Vars.Item(icol)
                    If Parseur.MyVariable.IsTypeNumeric(newVariable.mType) Then
                        If TypeOf dr(icol) Is DBNull Then
                            ' A null numeric value is stored as a single comma.
                            newVariable.Valeur = ","
                        Else
                            Select Case newVariable.mType
                                ' Dates are stored as OLE Automation day numbers through ToOADate,
                                ' turned into text with the current culture.
                                Case MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.SmallDatetime
                                    newVariable.Valeur = DateTime.Parse(dr(icol).ToString).ToOADate.ToString
                                Case MyVariable.TypeDeVariable.Time
                                    newVariable.Valeur = DateTime.Parse(dr(icol).ToString).ToOADate.ToString
                                Case Else
                                    newVariable.Valeur = dr(icol).ToString
                            End Select
                        End If
                    ElseIf newVariable.mType = MyVariable.TypeDeVariable.C Then
                        ' Null text becomes an empty string.
                        If TypeOf dr(icol) Is DBNull Then
                            newVariable.Valeur = ""
                        Else
                            newVariable.Valeur = dr(icol).ToString
                        End If
                    End If

                Next
                ' Each row is written as soon as it is filled, then Position and the panel counter
                ' show its one-based number; RempliFin ends the fill after the last row.
                Me.Table.RempliTab(Vars, True)
                pos = r + 1
                Me.Position = pos
                Me.onAffichePanel(0, "Obs " & pos.ToString)
            Next
            Me.Table.RempliFin()
        End Sub

#Region "Création d'un fichier DBF"
        'importer une table DBase dans Migwin
        'exporter une table Migwin en format DBase

        Public Sub CreateDBF(ByVal DBFPath As String, ByVal Ta As MyTable)
            ' Base now names the new file, so later calls on this instance use it.
            Me.Base = DBFPath
            ' A dBASE III file as ParseDBF reads it: every numeric variable becomes an N(20,8)
            ' field, every other one a C field of its Longueur (at most 254), names cut to 10.
            Dim Vars As Parseur.MyVariables = Ta.VariablesAttributs
            Dim Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
            ' Lg holds each field's byte width: 20 for numeric variables, otherwise Longueur
            ' clamped to 1..254, so a Longueur of 0 gives 1 and one of 300 gives 254.
            Dim Lg(Vars.Count - 1) As Integer
            ' Record length starts at 1 for the deletion flag byte. Two numeric variables and a
            ' text of width 12 give 1 + 20 + 20 + 12 = 53.
            Dim LgLigne As Integer = 1
            For i As Integer = 0 To Vars.Count - 1
                Lg(i) = If(Parseur.MyVariable.IsTypeNumeric(Vars(i).mType), 20, Math.Max(1, Math.Min(254, Vars(i).Longueur)))
                LgLigne += Lg(i)
            Next
            Using W As New BinaryWriter(File.Create(DBFPath))
                ' Version byte 3, then the current year modulo 100, the month and the day as the
                ' last update.
                W.Write(New Byte() {3, CByte(Now.Year Mod 100), CByte(Now.Month), CByte(Now.Day)})
                ' 33 + 32 × Count is the header length ParseDBF uses to find the first record: 32
                ' bytes per field descriptor, plus 33 for the fixed header and the terminator
                ' byte. With 3 variables that is 129.
                W.Write(Ta.N) : W.Write(CShort(33 + 32 * Vars.Count)) : W.Write(CShort(LgLigne)) : W.Write(New Byte(19) {})
                For i As Integer = 0 To Vars.Count - 1
                    ' An upper bound of 10 gives 11 zero bytes; at most 10 are filled, so the name
                    ' always keeps a trailing zero, which ends fieldName when ParseDBF reads it
                    ' back.
                    Dim Nom(10) As Byte
                    ' Names longer than 10 characters are cut to 10; code page 1252 gives one byte
                    ' per character, so the byte count matches the character count.
                    Enc.GetBytes(Left(Vars(i).Nom, 10), 0, Math.Min(10, Vars(i).Nom.Length), Nom, 0)
                    Dim Num As Boolean = Parseur.MyVariable.IsTypeNumeric(Vars(i).mType)
                    ' Each descriptor is 32 bytes in the order of FieldDescriptor: 11 name bytes,
                    ' the type byte, a four-byte zero address, the width, the decimal count (8 for
                    ' numeric, matching the F8 format below) and 14 zero bytes.
                    W.Write(Nom) : W.Write(CByte(If(Num, 78, 67))) : W.Write(0) : W.Write(CByte(Lg(i))) : W.Write(CByte(If(Num, 8, 0))) : W.Write(New Byte(13) {})
                Next
                ' Terminator byte after the descriptors; ParseDBF stops reading descriptors when
                ' it sees this byte.
                W.Write(CByte(&HD))
                ' Rows are numbered from 1 for RecupLigneTexte, which must return one string per
                ' variable in Vars order.
                For r As Integer = 1 To Ta.N
                    Dim L() As String = Ta.RecupLigneTexte(r)
                    ' A space as the flag byte marks the record as not deleted; ParseDBF skips
                    ' only records whose flag is an asterisk.
                    W.Write(CByte(32))
                    For i As Integer = 0 To Vars.Count - 1
                        Dim V As String = L(i)
                        Dim d As Double
                        If Parseur.MyVariable.IsTypeNumeric(Vars(i).mType) Then
                            ' Numeric text is parsed with the current culture and written with the
                            ' invariant culture and 8 decimals, right-aligned. For 12.5 that is
                            ' 12.50000000, 11 characters, padded on the left to 20. Text that does
                            ' not parse becomes 20 spaces.
                            V = If(Double.TryParse(V, d), d.ToString("F8", Globalization.CultureInfo.InvariantCulture), "").PadLeft(Lg(i))
                        End If
                        ' Every value is padded and then cut to exactly Lg(i) characters, keeping
                        ' its left part, so each record is exactly LgLigne bytes long. A numeric
                        ' value over 20 characters, such as 1000000000000000.00000000, loses its
                        ' right end.
                        W.Write(Enc.GetBytes(V.PadRight(Lg(i)).Substring(0, Lg(i))))
                    Next
                Next
                ' Closing byte written after the last record.
                W.Write(CByte(&H1A))
            End Using
            ' The source table is closed once every row has been written.
            Ta.CloseTable()
            onInfolog("NOTE:" & vbTab & Ta.N.ToString & " observations écrites dans " & DBFPath)
        End Sub
        ''' <summary>
        ''' Builds an INSERT statement for row Index of Ta. Column names come from Nom, values from
        ''' the row text loaded into Vars with SetValues, which changes the Valeur of each variable
        ''' in Vars.
        ''' </summary>
        Private Function GetDBFLigne(ByVal Ta As MyTable, ByVal DBFName As String, ByVal Vars As Parseur.MyVariables, ByVal Index As Integer) As String
            Dim str As String = "INSERT INTO " & DBFName & " ("
            For i As Integer = 0 To Vars.Count - 1
                Dim crtVar As Parseur.MyVariable = Vars.Item(i)
                str &= crtVar.Nom & ","
            Next
            ' Drops the trailing comma; with no variables it drops the opening parenthesis
            ' instead.
            str = str.Remove(str.Length - 1, 1)
            str &= ") VALUES ("
            Dim CoupeTab() As String = Ta.RecupLigneTexte(Index)
            Vars.SetValues(CoupeTab)
            For i As Integer = 0 To Vars.Count - 1
                Dim crtVar As Parseur.MyVariable = Vars.Item(i)
                If Parseur.MyVariable.IsTypeNumeric(crtVar.mType) Then
                    ' Commas become dots, so a value of 3,5 gives 3.5, and a lone comma or dot
                    ' becomes NULL.
                    crtVar.Valeur = crtVar.Valeur.Replace(",", ".")
                    If crtVar.Valeur = "." Then
                        str &= "NULL,"
                    Else
                        str &= crtVar.Valeur & ","
                    End If
                Else
                    ' Quotes are doubled and then every quote becomes a backtick, so l'a ends as
                    ' l``a inside single quotes.
                    crtVar.Valeur = crtVar.Valeur.Replace("'", "''")
                    crtVar.Valeur = crtVar.Valeur.Replace("'", "`")
                    str &= "'" & crtVar.Valeur & "',"
                End If
            Next
            str = str.Remove(str.Length - 1, 1)
            str &= ")"
            Return (str)
        End Function
        ''' <summary>
        ''' Builds a CREATE TABLE statement: numeric variables become float columns and every other
        ''' variable a varchar of its Longueur.
        ''' </summary>
        Private Function GetDBFDefinitionTable(ByVal Ta As MyTable, ByVal DBFName As String, ByVal Vars As Parseur.MyVariables) As String
            Dim str As String = "CREATE TABLE " & DBFName & " ("
            For i As Integer = 0 To Vars.Count - 1
                Dim crtVar As Parseur.MyVariable = Vars.Item(i)
                str &= crtVar.Nom & " "
                If Parseur.MyVariable.IsTypeNumeric(crtVar.mType) Then
                    str &= "float,"
                Else
                    str &= "varchar(" & crtVar.Longueur.ToString & "),"
                End If
            Next
            str = str.Remove(str.Length - 1, 1)
            str &= ")"
            Return str
        End Function
        ''' <summary>
        ''' Imports the first DBF file found in the folder of Path into a new temporary .selrazo file.
        ''' It returns that file name, or "" when there is no DBF file or the read fails.
        ''' </summary>
        Public Shared Function AssistantImportDBFDirect(ByVal Path As String) As String
            'Récupérer le fichier 1er fichier dans le répertoire donné 
            Dim dbfc As New MyDataAccessDBase
            dbfc.Base = Path
            ' Path may name a file or end with a separator; only its folder is listed.
            dbfc.ListeDesTables()
            If dbfc.LTables.Count > 0 Then
                ''Et faire un select * dessus
                Dim str As String = "Select * From " & dbfc.LTables(0)
                ' Base is rebuilt as the folder plus the first listed file, so the file read is
                ' the first DBF of the folder, not necessarily the one Path names. The query text
                ' is ignored by RequeteSql.
                dbfc.Base = Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1) & dbfc.LTables(0)
                dbfc.Table = New MyTable
                ' The table writes to a free temporary file name, which is returned on success.
                Dim NewFilename As String = GetFreeFile("TEMP", "ImportDBF", ".selrazo")
                dbfc.Table.NouveauFichier = NewFilename
                dbfc.RequeteSql(str)
                ' If RequeteSql failed, dt is still Nothing and StockRequeteDansTable throws, so
                ' every failure ends in the empty return below.
                Try
                    dbfc.StockRequeteDansTable()
                    Return NewFilename
                Catch ee As InvalidCastException
                    Exit Try
                Catch ex As Exception
                    ''On aura eut nos données dans la table ouverte
                    Exit Try
                End Try
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Unlike AssistantImportDBFDirect, Base stays as Path, so the file read is the one Path
        ''' names; the folder listing only requires that at least one DBF exists there. Returns the
        ''' instance, whose Table and dt hold the data, or Nothing on any failure.
        ''' </summary>
        Public Shared Function AssistantImportDBF(ByVal Path As String) As MyDataAccessDBase
            'Récupérer le fichier 1er fichier dans le répertoire donné 
            Dim dbfc As New MyDataAccessDBase
            dbfc.Base = Path
            dbfc.ListeDesTables()
            If dbfc.LTables.Count > 0 Then
                ''Et faire un select * dessus
                Dim str As String = ""
                dbfc.Table = New MyTable
                Dim NewFilename As String = GetFreeFile("TEMP", "ImportDBF", ".selrazo")
                dbfc.Table.NouveauFichier = NewFilename
                dbfc.RequeteSql(str)
                Try
                    dbfc.StockRequeteDansTable()
                    ' Only the flags are cleared; Table and dt keep the imported data for the
                    ' caller.
                    dbfc.CloseRecordset()
                    dbfc.CloseConnexion()
                    Return dbfc
                Catch ee As InvalidCastException
                    Exit Try
                Catch ex As Exception
                    ''On aura eut nos données dans la table ouverte
                    Exit Try
                End Try
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Rereads the file at Base into a fresh table on a new temporary file and returns that
        ''' file name, or an empty string when reading or storing fails.
        ''' </summary>
        Public Function GetTableCynorel() As String
            ' Both flags are cleared before the fresh read; RequeteSql raises IsRSActivated again
            ' when the file parses.
            Me.CloseRecordset()
            Me.CloseConnexion()
            Table = New MyTable
            Dim str As String = Config.Fonctions.GetFreeFile("TEMP", "ImportDBF", ".selrazo")
            Table.NouveauFichier = str
            Me.RequeteSql("")
            Try
                Me.StockRequeteDansTable()
                Return (str)
            Catch ee As InvalidCastException

            Catch ex As Exception

            End Try
            Return ""
        End Function

#End Region

#Region "Parseur"
        ''' <summary>
        ''' Reads a DBF file straight from its bytes: the fixed header, the 32-byte field
        ''' descriptors up to the terminator byte, then fixed-length records that each start with a
        ''' deletion flag.
        ''' </summary>
        Public Class ParseDBF

            ''' <summary>
            ''' Pack 1 removes padding, so the fields add up to 32 bytes and map byte for byte onto
            ''' the start of the file. Only numRecords, headerLen and recordLen are used.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential, Pack:=1)> _
            Private Structure DBFHeader
                Public version As Byte
                Public updateYear As Byte
                Public updateMonth As Byte
                Public updateDay As Byte
                Public numRecords As Int32
                Public headerLen As Int16
                Public recordLen As Int16
                Public reserved1 As Int16
                Public incompleteTrans As Byte
                Public encryptionFlag As Byte
                Public reserved2 As Int32
                Public reserved3 As Long
                Public MDX As Byte
                Public language As Byte
                Public reserved4 As Int16
            End Structure

            ''' <summary>
            ''' Also 32 bytes with Pack 1 and the default ANSI marshalling of Char and strings: 11
            ''' name bytes, one type byte, the address, then fieldLen at offset 16 and count, the
            ''' decimal count, at offset 17.
            ''' </summary>
            <StructLayout(LayoutKind.Sequential, Pack:=1)> _
            Private Structure FieldDescriptor
                ''' <summary>
                ''' The name is read as a fixed 11-byte ANSI string that ends at its first zero
                ''' byte.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=11)> _
                Public fieldName As String
                Public fieldType As Char
                Public address As Int32
                Public fieldLen As Byte
                Public count As Byte
                Public reserved1 As Int16
                Public workArea As Byte
                Public reserved2 As Int16
                Public flag As Byte
                <MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)> _
                Public reserved3() As Byte
                Public indexFlag As Byte
            End Structure
            ''' <summary>
            ''' Returns an empty DataTable without columns when the file does not exist. Column
            ''' types come from the descriptors and, for N fields, from the first record; each
            ''' record not flagged as deleted then becomes one row.
            ''' </summary>
            Public Shared Function ReadDBF(ByVal dbfFile As String) As DataTable
                Dim startTicks As Long = DateTime.Now.Ticks
                Dim endTicks As Long
                Dim dbfTable As New DataTable
                If Not IO.File.Exists(dbfFile) Then
                    Return dbfTable
                End If
                Dim binReader As System.IO.BinaryReader = Nothing
                Try
                    binReader = New System.IO.BinaryReader(System.IO.File.OpenRead(dbfFile))
                    ' The buffer is pinned so PtrToStructure can copy from a fixed address, then
                    ' released at once.
                    Dim buf As Byte() = binReader.ReadBytes(Marshal.SizeOf(GetType(DBFHeader)))
                    Dim bufHandle As GCHandle = GCHandle.Alloc(buf, GCHandleType.Pinned)
                    Dim header As DBFHeader = DirectCast(Marshal.PtrToStructure(bufHandle.AddrOfPinnedObject(), GetType(DBFHeader)), DBFHeader)
                    bufHandle.Free()

                    Dim al As New ArrayList
                    ' Descriptors are read one block at a time until the next byte is the
                    ' terminator, so their count is not taken from headerLen.
                    While binReader.PeekChar() <> &HD
                        buf = binReader.ReadBytes(Marshal.SizeOf(GetType(FieldDescriptor)))
                        bufHandle = GCHandle.Alloc(buf, GCHandleType.Pinned)
                        al.Add(DirectCast(Marshal.PtrToStructure(bufHandle.AddrOfPinnedObject(), GetType(FieldDescriptor)), FieldDescriptor))
                        bufHandle.Free()
                    End While

                    ' headerLen + 1 skips the first record's flag byte, so buf samples its field
                    ' data, which is used only to choose N column types.
                    binReader.BaseStream.Seek(header.headerLen + 1, IO.SeekOrigin.Begin)
                    buf = binReader.ReadBytes(header.recordLen)
                    Dim recReader As New System.IO.BinaryReader(New System.IO.MemoryStream(buf))

                    Dim Colonne As DataColumn = Nothing
                    For Each Var As FieldDescriptor In al
                        Dim str As String = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(Var.fieldLen))
                        Select Case Var.fieldType
                            Case "N"c
                                ' A numeric column is Decimal when its descriptor declares
                                ' decimals, when it is too wide for Int32, or when the first
                                ' record holds a dot. Otherwise it is Int32.
                                If Var.count > 0 OrElse Var.fieldLen > 9 OrElse str.IndexOf(".") > -1 Then
                                    Colonne = New DataColumn(Var.fieldName, GetType(Decimal))
                                Else
                                    Colonne = New DataColumn(Var.fieldName, GetType(Int32))
                                End If
                            Case "C"c
                                Colonne = New DataColumn(Var.fieldName, GetType(String))
                            Case "T"c
                                Colonne = New DataColumn(Var.fieldName, GetType(DateTime))
                            Case "D"c
                                Colonne = New DataColumn(Var.fieldName, GetType(DateTime))
                            Case "L"c
                                Colonne = New DataColumn(Var.fieldName, GetType(Boolean))
                            Case "F"c
                                Colonne = New DataColumn(Var.fieldName, GetType(Double))
                            Case Else
                                Colonne = New DataColumn(Var.fieldName, GetType(String))
                        End Select
                        dbfTable.Columns.Add(Colonne)
                    Next

                    ' Back to the first record, this time including its flag byte.
                    binReader.BaseStream.Seek(header.headerLen, IO.SeekOrigin.Begin)

                    Dim recordData As String
                    Dim year, month, day As String
                    Dim julianDays, julianTicks As Long
                    Dim dateData As DateTime
                    Dim isDeleted As Boolean
                    ' numRecords drives the loop; deleted records are skipped, so the table can
                    ' have fewer rows than numRecords.
                    For indexRecord As Integer = 0 To header.numRecords - 1
                        buf = binReader.ReadBytes(header.recordLen)
                        recReader = New System.IO.BinaryReader(New System.IO.MemoryStream(buf))

                        ' An asterisk marks a deleted record; its bytes are already consumed into
                        ' buf, so skipping it keeps the file position on the next record.
                        isDeleted = (recReader.ReadChar() = "*"c)

                        If isDeleted Then
                            Continue For
                        End If

                        ' columnIndex follows descriptor order, which is the column order built
                        ' above.
                        Dim columnIndex As Integer = 0
                        Dim row As DataRow = dbfTable.NewRow()

                        For Each Var As FieldDescriptor In al
                            Select Case Var.fieldType
                                Case "N"c
                                    recordData = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(Var.fieldLen))
                                    ' A number with a dot has the dot replaced by a comma before
                                    ' Decimal.Parse, which uses the current culture; one without a
                                    ' dot is parsed as is. Blank or invalid text, such as spaces
                                    ' only, stores 0.
                                    If IsNumber(recordData) Then
                                        If recordData.IndexOf(".") > -1 Then
                                            row(columnIndex) = Decimal.Parse(recordData.Trim().Replace(".", ","))
                                        Else
                                            row(columnIndex) = Decimal.Parse(recordData.Trim())
                                        End If
                                    Else
                                        row(columnIndex) = 0
                                    End If
                                Case "C"c
                                    ' Text is decoded with code page 1252 and kept with its pad
                                    ' spaces, so every value has the full field length.
                                    row(columnIndex) = System.Text.Encoding.GetEncoding(1252).GetString(recReader.ReadBytes(Var.fieldLen))
                                Case "D"c
                                    ' D fields are 8 characters: year, month and day. The value
                                    ' stays DBNull unless all three are numeric and the year is
                                    ' above 1900, and an impossible date is caught and also stays
                                    ' DBNull; an all-zero field gives year 0 and so DBNull.
                                    year = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(4))
                                    month = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(2))
                                    day = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(2))
                                    row(columnIndex) = DBNull.Value
                                    Try
                                        If (IsNumber(year) AndAlso IsNumber(month) AndAlso IsNumber(day)) AndAlso Int32.Parse(year) > 1900 Then
                                            dateData = New DateTime(Int32.Parse(year), Int32.Parse(month), Int32.Parse(day))
                                            row(columnIndex) = dateData
                                        End If
                                    Catch
                                    End Try
                                Case "T"c
                                    ' T fields hold two Int32 values: a Julian day number and a
                                    ' millisecond count, turned into ticks by the factor 10000 and
                                    ' added to the date. A day number of 0 means no value.
                                    julianDays = recReader.ReadInt32()
                                    julianTicks = recReader.ReadInt32() * 10000L
                                    If julianDays = 0 Then
                                        row(columnIndex) = DBNull.Value
                                    Else
                                        dateData = JulianToDateTime(julianDays)
                                        row(columnIndex) = dateData.AddTicks(julianTicks)
                                    End If
                                Case "L"c
                                    ' A "Y", "y", "T" or "t" byte gives True. Every other byte,
                                    ' including a blank, gives False.
                                    If "YyTt".IndexOf(Convert.ToChar(recReader.ReadByte())) > -1 Then
                                        row(columnIndex) = True
                                    Else
                                        row(columnIndex) = False
                                    End If
                                Case "F"c
                                    recordData = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(Var.fieldLen))
                                    If IsNumber(recordData) Then
                                        ' F fields are parsed with the invariant culture, unlike N
                                        ' fields; invalid text stores 0.
                                        row(columnIndex) = Double.Parse(recordData, System.Globalization.CultureInfo.InvariantCulture)
                                    Else
                                        row(columnIndex) = 0.0F
                                    End If
                                Case Else
                                    ' Other field types are skipped so later fields keep their offsets.
                                    recReader.ReadBytes(Var.fieldLen)
                            End Select
                            columnIndex += 1
                        Next
                        recReader.Close()

                        dbfTable.Rows.Add(row)
                    Next
                Catch
                    Throw
                Finally
                    If binReader IsNot Nothing Then
                        binReader.Close()
                    End If
                End Try
                endTicks = DateTime.Now.Ticks - startTicks
                Return dbfTable
            End Function
            ''' <summary>
            ''' Same header and descriptor pass as ReadDBF, stopping before the records, so the
            ''' table has typed columns and no rows. Connexion uses its column count to accept the
            ''' file.
            ''' </summary>
            Public Shared Function ReadHeaderDBF(ByVal dbfFile As String) As DataTable
                Dim startTicks As Long = DateTime.Now.Ticks
                Dim endTicks As Long
                Dim dbfTable As New DataTable
                If Not IO.File.Exists(dbfFile) Then
                    Return dbfTable
                End If
                Dim binReader As System.IO.BinaryReader = Nothing
                Try
                    binReader = New System.IO.BinaryReader(System.IO.File.OpenRead(dbfFile))
                    Dim buf As Byte() = binReader.ReadBytes(Marshal.SizeOf(GetType(DBFHeader)))
                    Dim bufHandle As GCHandle = GCHandle.Alloc(buf, GCHandleType.Pinned)
                    Dim header As DBFHeader = DirectCast(Marshal.PtrToStructure(bufHandle.AddrOfPinnedObject(), GetType(DBFHeader)), DBFHeader)
                    bufHandle.Free()

                    Dim al As New ArrayList
                    While binReader.PeekChar() <> &HD
                        buf = binReader.ReadBytes(Marshal.SizeOf(GetType(FieldDescriptor)))
                        bufHandle = GCHandle.Alloc(buf, GCHandleType.Pinned)
                        al.Add(DirectCast(Marshal.PtrToStructure(bufHandle.AddrOfPinnedObject(), GetType(FieldDescriptor)), FieldDescriptor))
                        bufHandle.Free()
                    End While

                    binReader.BaseStream.Seek(header.headerLen + 1, IO.SeekOrigin.Begin)
                    buf = binReader.ReadBytes(header.recordLen)
                    Dim recReader As New System.IO.BinaryReader(New System.IO.MemoryStream(buf))

                    Dim Colonne As DataColumn = Nothing
                    For Each Var As FieldDescriptor In al
                        Dim str As String = System.Text.Encoding.ASCII.GetString(recReader.ReadBytes(Var.fieldLen))
                        Select Case Var.fieldType
                            Case "N"c
                                ' Same N typing rule as ReadDBF, so both methods give the same
                                ' column types for a file.
                                If Var.count > 0 OrElse Var.fieldLen > 9 OrElse str.IndexOf(".") > -1 Then
                                    Colonne = New DataColumn(Var.fieldName, GetType(Decimal))
                                Else
                                    Colonne = New DataColumn(Var.fieldName, GetType(Int32))
                                End If
                            Case "C"c
                                Colonne = New DataColumn(Var.fieldName, GetType(String))
                            Case "T"c
                                Colonne = New DataColumn(Var.fieldName, GetType(DateTime))
                            Case "D"c
                                Colonne = New DataColumn(Var.fieldName, GetType(DateTime))
                            Case "L"c
                                Colonne = New DataColumn(Var.fieldName, GetType(Boolean))
                            Case "F"c
                                Colonne = New DataColumn(Var.fieldName, GetType(Double))
                            Case Else
                                Colonne = New DataColumn(Var.fieldName, GetType(String))
                        End Select
                        dbfTable.Columns.Add(Colonne)
                    Next

                    binReader.BaseStream.Seek(header.headerLen, IO.SeekOrigin.Begin)


                Catch
                    Throw
                Finally
                    If binReader IsNot Nothing Then
                        binReader.Close()
                    End If
                End Try
                endTicks = DateTime.Now.Ticks - startTicks

                Return dbfTable
            End Function
            ''' <summary>
            ''' True only for strings made of digits, dots, spaces and minus signs that hold at least
            ''' one digit, at most one dot and at most one minus sign. For example "  12.50" and "-3"
            ''' pass, while "1.2.3" and "   " fail, so those values are stored as 0.
            ''' </summary>
            Public Shared Function IsNumber(ByVal numberString As String) As Boolean
                Dim Chars() As Char = numberString.ToCharArray()
                Dim numberCount As Integer = 0
                Dim dotCount As Integer = 0
                Dim spaceCount As Integer = 0
                Dim minusCount As Integer = 0
                For Each currChar As Char In Chars
                    If Convert.ToByte(currChar) >= Convert.ToByte("0"c) AndAlso Convert.ToByte(currChar) <= Convert.ToByte("9"c) Then
                        numberCount += 1
                    ElseIf Convert.ToByte(currChar) = Convert.ToByte("."c) Then
                        dotCount += 1
                    ElseIf Convert.ToByte(currChar) = Convert.ToByte(" "c) Then
                        spaceCount += 1
                    ElseIf currChar = "-"c Then
                        minusCount += 1
                    Else
                        Return False
                    End If
                Next
                ' Spaces are not limited and digits may sit anywhere, so 1 2 and 5- also pass; the
                ' only other checks are on the counts of dots and minus signs.
                If numberCount <= 0 OrElse dotCount >= 2 OrElse minusCount >= 2 Then
                    Return False
                Else
                    Return True
                End If
            End Function

            ''' <summary>
            ''' Turns a Julian day number into a calendar date with floor arithmetic on Doubles:
            ''' 146097 days make 400 Gregorian years, 1461 days make four years, and 2447/80
            ''' approximates month lengths in a year counted from March. The step with m / 11 moves
            ''' the last two months of that count into the next calendar year. The caller adds the
            ''' time part.
            ''' </summary>
            Private Shared Function JulianToDateTime(ByVal lJDN As Long) As DateTime
                Dim tJDN As Double = Convert.ToDouble(lJDN)
                Dim j, m, d, y, g As Double
                j = tJDN + 68569
                g = [Math].Floor((4 * j) / 146097)
                j = j - [Math].Floor(((146097 * g) + 3) / 4)
                y = [Math].Floor((4000 * (j + 1)) / 1461001)
                j = j - [Math].Floor((1461 * y) / 4) + 31
                m = [Math].Floor((80 * j) / 2447)
                d = j - [Math].Floor((2447 * m) / 80)
                j = [Math].Floor(m / 11)
                m = m + 2 - (12 * j)
                y = 100 * (g - 49) + y + j
                ' Convert.ToInt32 rounds, but all three values are already whole after Math.Floor.
                Dim result As New DateTime(Convert.ToInt32(y), Convert.ToInt32(m), Convert.ToInt32(d))
                Return result
            End Function

        End Class
#End Region
    End Class
End Namespace
