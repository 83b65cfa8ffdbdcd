' Reads from and writes to several database kinds through ODBC and sends the results into the
' program's MyTable structures. The public fields (Provider, Server, Base, User, PassWord,
' ConnexionStr) feed GetConnectionString, which Connexion uses to open mCT. RequeteSql then opens
' the reader mRS on that connection, and StockRequeteDansTable copies its rows into Table before
' closing both. The Excel export writes the header and the first row through Excel automation,
' then reconnects through the Excel ODBC driver to insert the remaining rows. For the SELRAZO
' provider, the nested ConvertMMTToMySQL class first loads a MyTable file into a MySQL table named
' temp through ADODB.
Imports System.IO
Imports System.Data.Odbc
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Parseur.MyVariable

''' <summary>
''' Tracks connection and reader state in private flags so that each public operation can open the
''' connection on demand and refuse to read from a reader that is closed.
''' </summary>
Public Class ODBC

    Public Provider As ProviderEnum
    ''' <summary>
    ''' ConnexionStr, when not empty, replaces the whole string that GetConnectionString would
    ''' otherwise build from the other fields.
    ''' </summary>
    Public Server, Base, User, PassWord, ConnexionStr As String

    ''' <summary>
    ''' Table receives the rows in StockDansTable and must be set before StockRequeteDansTable is
    ''' called.
    ''' </summary>
    Public Table As MyTable

    Public HeaderForExcel As Boolean = True

    Private mConnStr As String
    Private mIsConnected As Boolean
    Private mIsRSActivated As Boolean
    ''' <summary>
    ''' Row counter advanced by MoveNext and shown through AffichePanel; no method of this class
    ''' resets it, so numbering continues across queries.
    ''' </summary>
    Private mPos As Integer

    Private mRS As OdbcDataReader
    Private mCT As OdbcConnection
    Private mCmd As OdbcCommand


    ''' <summary>
    ''' Messages start with "ERREUR:" or "NOTE:" followed by a tab, so listeners can sort them by
    ''' prefix.
    ''' </summary>
    Event InfoLog(ByVal Info As String)
    Event AffichePanel(ByVal Index As Short, ByVal Info As String)

    ''' <summary>
    ''' Connexion overwrites mConnStr with GetConnectionString's result, so a value set here does
    ''' not survive the next connection.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return mConnStr
        End Get
        Set(ByVal Value As String)
            mConnStr = Value
        End Set
    End Property

    Public ReadOnly Property Connected() As Boolean
        Get
            Return mIsConnected
        End Get
    End Property

    Public ReadOnly Property IsRSActivated() As Boolean
        Get
            Return mIsRSActivated
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing unless RequeteSql succeeded and CloseRecordset has not been called since, so
    ''' callers cannot get a closed reader.
    ''' </summary>
    Public ReadOnly Property RecordSet() As OdbcDataReader
        Get
            If mIsRSActivated Then
                Return mRS
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns False and logs the driver's message when the connection string is rejected or Open
    ''' fails; on success it sets mIsConnected, which the query methods check before reconnecting.
    ''' </summary>
    Public Function Connexion() As Boolean

        mCT = New OdbcConnection

        If Provider = ProviderEnum.SELRAZO Then
            If Not MySQL.IsMySQLInstalled Then
                MsgBox(MySQL.GetMessage())
                Return False
            End If
            ' The object is not kept, because its constructor does all the work: it loads the
            ' MyTable file named by Base into the MySQL table temp before the ODBC connection
            ' opens.
            Dim M As ConvertMMTToMySQL = New ConvertMMTToMySQL(Base)
        ElseIf Provider = ProviderEnum.SAS Then
        End If

        ' For SELRAZO, GetConnectionString ignores Base and points at the local test database,
        ' where the constructor above has just built temp.
        mConnStr = GetConnectionString()

        Try
            mCT.ConnectionString = mConnStr
        Catch e As Exception
            mIsConnected = False
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
            RaiseEvent InfoLog("ERREUR:" & vbTab & e.Message)
            Return False
        End Try

        Try
            mCT.Open()
        Catch e As Exception
            mIsConnected = False
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
            RaiseEvent InfoLog("ERREUR:" & vbTab & e.Message)
            Return False
        End Try

        mIsConnected = True
        RaiseEvent InfoLog("NOTE:" & vbTab & "Connexion établie sur: " & Base)

        Return True
    End Function

    Public Function ListeDesTables()

        If Not mIsConnected Then
            Connexion()
        End If

        If Not mIsConnected Then Exit Function

    End Function

    Public Function GetFirstSheetName() As String

        ' GetFirstSheetName reads the column named TABLE_NAME from the current reader and returns
        ' its value for the current row; when no reader is active, or no column has that name, it
        ' returns Nothing.
        If Not mIsRSActivated Then ListeDesTables()

        If Not mIsRSActivated Then Exit Function

        'Parcours des colonnes
        For i As Int16 = 0 To mRS.FieldCount - 1
            If mRS.GetName(i) = "TABLE_NAME" Then
                Return mRS(i)
            End If
        Next
        'On n'a pas trouvé 

    End Function

    Public Function ListeDesVues()

        If Not mIsConnected Then
            Connexion()
        End If

        If Not mIsConnected Then Exit Function

    End Function

    ''' <summary>
    ''' Opens the connection if needed, then leaves an open reader in mRS; the caller must read it
    ''' and call CloseRecordset before running another query on the same connection.
    ''' </summary>
    Public Sub RequeteSql(ByVal StrSQL As String)

        If Not mIsConnected Then
            Connexion()
        End If

        If Not mIsConnected Then Exit Sub

        Try
            'TESTE DU PROVIDER
            If Provider = ProviderEnum.SELRAZO Or Provider = ProviderEnum.MYSQL Then
                ' A statement terminator is added only for the two MySQL-driver providers.
                StrSQL += " ;"
            End If
            If Provider = ProviderEnum.SAS Then
                mCmd = New OdbcCommand(StrSQL, mCT)
                mRS = mCmd.ExecuteReader()
            Else
                mCmd = New OdbcCommand(StrSQL, mCT)
                mRS = mCmd.ExecuteReader()
            End If
        Catch e As Exception
            ' Any execution error is logged as a syntax problem together with the statement text;
            ' mIsRSActivated goes False, so RecordSet returns Nothing.
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Problème de synthaxe dans: " & vbCrLf & vbTab & vbTab & StrSQL)
            mIsRSActivated = False
            Exit Sub
        End Try

        mIsRSActivated = True
    End Sub

    ''' <summary>
    ''' Closes the reader and then the connection even when copying fails, so the next RequeteSql
    ''' starts by reconnecting.
    ''' </summary>
    Public Function StockRequeteDansTable()
        Try
            StockDansTable()
        Catch e As Exception
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
        End Try
        CloseRecordset()
        CloseConnexion()
    End Function

    ''' <summary>
    ''' Builds one MyVariable per result column, then for every row refills the same objects and
    ''' hands them to Table.RempliTab, so the table receives the current row's values each time.
    ''' </summary>
    Private Function StockDansTable()
        Dim i As Short
        Dim j As Integer
        Dim MyVars As MyVariables
        Dim V As MyVariable
        Dim VObs As MyVariable
        If Table Is Nothing Then
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Aucune table n'est ouverte")
            Exit Function
        End If

        MyVars = New MyVariables()

        'CONSTRUCTION DES VARIABLES
        Dim HasRow As Boolean = mRS.Read()
        For i = 0 To mRS.FieldCount - 1
            V = New MyVariable
            ' Column names are uppercased and stripped of spaces, so "Date Naiss" becomes
            ' "DATENAISS".
            V.Nom = mRS.GetName(i).ToUpper().Replace(" ", "")
            ' Each column's type is taken from the first row only. With an empty result, DBNull is
            ' passed and GetTypeVar returns Numeric for every column.
            V.mType = GetTypeVar(If(HasRow, mRS.GetValue(i), CObj(DBNull.Value)))
            MyVars.Add(V)
        Next

        'Lecture des enregistrements
        With mRS
            Do While HasRow

                For j = 0 To MyVars.Count - 1
                    VObs = MyVars(j)
                    If IsTypeNumeric(VObs.mType) Then
                        If .IsDBNull(j) Then
                            ' A missing numeric value is stored as ",", the same marker that
                            ' AjouteValeursTableMMT turns back into DBNull.
                            VObs.Valeur = ","
                        ElseIf TypeOf .GetValue(j) Is Date Then
                            ' These branches matter only for columns whose type counts as numeric.
                            ' A date is stored as its OLE Automation number, whose whole part
                            ' counts days and whose fraction is the time of day, so midday gives
                            ' .5.
                            Dim myDate As Date = DateTime.Parse(CStr(.GetValue(j)))
                            Dim myOADate As Double = myDate.ToOADate()
                            VObs.Valeur = myOADate.ToString
                        ElseIf TypeOf .GetValue(j) Is DateTime Then
                            Dim myDate As Date = DateTime.Parse(CStr(.GetValue(j)))
                            Dim myOADate As Double = myDate.ToOADate()
                            VObs.Valeur = myOADate.ToString
                        Else
                            VObs.Valeur = CStr(.GetValue(j))
                        End If
                    ElseIf VObs.mType = TypeDeVariable.C Then
                        If .IsDBNull(j) Then
                            VObs.Valeur = ""
                        Else
                            VObs.Valeur = CStr(.GetValue(j))
                        End If
                    End If
                Next
                Table.RempliTab(MyVars, True)
                MoveNext()
                RaiseEvent AffichePanel(0, "Obs " & mPos.ToString)
                HasRow = .Read
            Loop
        End With
        'FERMETURE DE LA TABLE
        Table.RempliFin()

    End Function

    Public Function MoveNext()
        ' Counts only while a reader is active.
        If Not mIsRSActivated Then Exit Function
        mPos = mPos + 1

    End Function

    Public Sub CloseConnexion()
        If mIsConnected Then
            mCT.Close()
            mIsConnected = False
        End If
    End Sub

    Public Sub CloseRecordset()

        If mIsRSActivated Then
            mRS.Close()
            mIsRSActivated = False
        End If
    End Sub


    ''' <summary>
    ''' Writes the variable names into row 1 and the first data row into row 2 of a new workbook. It
    ''' uses a late-bound COM instance created from the class ID and driven through the Excel object
    ''' model, then saves to FicXLS and quits.
    ''' </summary>
    Public Sub InitFicEXCELFromMMT(ByVal FicXLS As String, ByVal Ta As MyTable)

        Dim myexcel As Object
        Dim myworkbook As Object
        Dim MySheet As Object
        Dim C As Int16
        Dim i As Int16

        Dim v As MyVariable
        Dim Line As String()

        Dim t As Type
        Dim g As Guid = New Guid("00024500-0000-0000-C000-000000000046")
        t = t.GetTypeFromCLSID(g)

        myexcel = Activator.CreateInstance(t)

        myworkbook = myexcel.Workbooks.Add
        MySheet = myworkbook.Worksheets(1)

        'ECRITURE DES VARIABLES
        For C = 1 To Ta.P
            ' Names are 1-based here (NomVar(1) goes to column 1), while the values below come
            ' from a 0-based array and go to column C + 1.
            MySheet.Cells(1, C) = Ta.NomVar(C)
        Next


        'ECRITURE DE LA 1ERE LIGNE
        Line = Ta.RecupLigneTexte

        For C = 0 To Ta.mVariables.Count - 1
            v = Ta.mVariables.Item(C)
            If IsTypeNumeric(v.mType) Then
                MySheet.Cells(2, C + 1) = Line(C)
            Else
                ' Text cells have backquotes turned back into apostrophes; numeric cells are
                ' written as the text of the line.
                MySheet.Cells(2, C + 1) = Replace(Line(C), "`", "'", , , CompareMethod.Binary)
            End If
        Next

        ' The MyTable is closed here, before the workbook is saved.
        Ta.CloseTable()

        ' With alerts off, SaveAs overwrites an existing file without prompting.
        myexcel.DisplayAlerts = False
        myworkbook.SaveAs(FicXLS)
        myworkbook.Close()
        myexcel.Quit()

    End Sub


    ''' <summary>
    ''' Exports a MyTable file to a fixed temporary workbook. Automation writes the header and row
    ''' 1, then the ODBC Excel driver inserts rows 2 to N. Provider and Base are switched
    ''' temporarily and restored afterwards.
    ''' </summary>
    Public Sub CreateExcelFileFromMMTTable(ByVal MMTPath As String)

        Dim Ta As MyTable = New MyTable
        Ta.Fichier = MMTPath
        Dim WaitingFilePath As String
        ' The target is Temp.xls inside the folder registered under the TEMP key of the general
        ' library configuration.
        WaitingFilePath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Item("TEMP") & "\Temp.xls"

        Try
            InitFicEXCELFromMMT(WaitingFilePath, Ta)
        Catch e As Exception
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Probleme de creation du fichier: " & WaitingFilePath)
            RaiseEvent InfoLog("ERREUR:" & vbTab & e.Message)
            Exit Sub
        End Try
        ' Row 1 is already in the workbook, so the ODBC step runs only when there are at least two
        ' rows; with N = 1 the export ends here.
        If Ta.N > 1 Then
            Dim Stmp, ConnStr As String
            Dim SaveProvider As ProviderEnum

            Stmp = Base
            SaveProvider = Provider

            Provider = ProviderEnum.EXCEL
            Base = WaitingFilePath
            mIsRSActivated = False
            ' The sheet name is wrapped in brackets to form the table name used in the INSERT
            ' statements.
            ConnStr = "[" & GetFirstSheetName() & "]"
            If Connexion() Then
                Dim rq, colvar, colval As String

                colvar = ListeVarTableMMT(Ta)

                ' Each row gets its own command and parameters, so a failing row does not affect
                ' the next one; the failed statement is shown and the loop continues.
                For i As Integer = 2 To Ta.N
                    Try
                        Dim cmd As OdbcCommand = New OdbcCommand()
                        colval = AjouteValeursTableMMT(cmd, Ta, i)
                        rq = "Insert into " + ConnStr + " (" + colvar + ") values (" + colval + ")"
                        cmd.CommandText = rq
                        cmd.Connection = mCT
                        cmd.ExecuteNonQuery()
                    Catch e As Exception
                        MsgBox(rq)
                    End Try
                Next

                CloseConnexion()
            End If
            Provider = SaveProvider
            Base = Stmp
        End If
    End Sub

    'Avec le fichier XLS choisi par l'utilsateur
    Public Sub CreateExcelFileFromMMTTable(ByVal MMTPath As String, ByVal FicXL As String)

        Dim Ta As MyTable = New MyTable
        Ta.Fichier = MMTPath

        Try
            InitFicEXCELFromMMT(FicXL, Ta)
        Catch e As Exception
            Me.CloseConnexion()
            Exit Sub
        End Try
        If Ta.N > 1 Then
            Dim ConnStr, Stmp As String
            Dim SaveProvider As ProviderEnum

            Stmp = Base
            SaveProvider = Provider

            Provider = ProviderEnum.EXCEL
            Base = FicXL
            ConnStr = "[" & GetFirstSheetName() & "]"
            If Connexion() Then
                Dim rq, colvar, colval As String

                colvar = ListeVarTableMMT(Ta)

                For i As Integer = 2 To Ta.N
                    Try
                        Dim cmd As OdbcCommand = New OdbcCommand()
                        colval = AjouteValeursTableMMT(cmd, Ta, i)
                        rq = "Insert into " + ConnStr + " (" + colvar + ") values (" + colval + ")"
                        cmd.CommandText = rq
                        cmd.Connection = mCT
                        cmd.ExecuteNonQuery()
                    Catch e As Exception
                        MsgBox(rq)
                    End Try
                Next

                CloseConnexion()
            End If
            Provider = SaveProvider
            Base = Stmp
        End If

    End Sub

    ''' <summary>
    ''' Joins the variable names with commas and drops the final comma, so names A and B give "A,B";
    ''' Ta.P must be at least 1, or Substring runs on Nothing.
    ''' </summary>
    Private Function ListeVarTableMMT(ByVal Ta As MyTable) As String
        Dim colvar As String
        Dim i As Integer
        For i = 1 To Ta.P
            colvar = colvar & Ta.NomVar(i) & ","
        Next

        Return colvar.Substring(0, colvar.Length - 1)
    End Function

    Private Function AjouteValeursTableMMT(ByVal Cmd As OdbcCommand, ByVal Ta As MyTable, ByVal Index As Integer) As String
        Dim line As String() = Ta.RecupLigneTexte(Index)
        Dim colval As String = ""
        Dim V As MyVariable

        For i As Integer = 0 To line.Length - 1
            V = Ta.mVariables.Item(i)
            If V.IsTypeNumeric(V.mType) Then
                ' Double.Parse follows the current culture. An empty cell or the "," of a missing
                ' value is sent as DBNull.
                Cmd.Parameters.Add("@p" & i.ToString(), OdbcType.Double).Value = If(String.IsNullOrEmpty(line(i)) OrElse line(i) = ",", CObj(DBNull.Value), CObj(Double.Parse(line(i))))
            Else
                ' Text is passed unchanged; only Nothing becomes DBNull.
                Cmd.Parameters.Add("@p" & i.ToString(), OdbcType.VarChar).Value = If(line(i) Is Nothing, CObj(DBNull.Value), CObj(line(i)))
            End If
            colval &= "?,"
        Next

        Return colval.Substring(0, colval.Length - 1)
    End Function

    ''' <summary>
    ''' Builds a literal value list. Numbers are parsed and then printed with a dot as the decimal
    ''' separator, so "3,5" under a comma culture becomes "3.5". Text values are appended without
    ''' quotes.
    ''' </summary>
    Private Function ListeValueTableMMT(ByVal Ta As MyTable, ByVal Index As Integer) As String
        Dim line As String()
        Dim colval As String
        Dim i As Integer
        Dim V As MyVariable

        line = Ta.RecupLigneTexte(Index)

        For i = 0 To line.Length - 1
            V = Ta.mVariables.Item(i)
            If V.IsTypeNumeric(V.mType) Then
                colval &= Double.Parse(line(i)).ToString().Replace(",", ".") & ","
            Else
                colval &= line(i) & ","
            End If
        Next

        Return colval.Substring(0, colval.Length - 1)
    End Function

    ''' <summary>
    ''' Matching ignores case. Nothing or an empty string gives SQLSERVER, and an unknown name
    ''' returns the enum's default value.
    ''' </summary>
    Public Overloads Function ProviderFromString(ByVal P As String) As ProviderEnum
        If P = vbNullString Then
            Return ProviderEnum.SQLSERVER
        End If

        Dim S As String = P.ToUpper()

        If S = "ACCESS" Then
            Return ProviderEnum.ACCESS
        ElseIf S = "ORACLE" Then
            Return ProviderEnum.ORACLE
        ElseIf S = "EXCEL" Then
            Return ProviderEnum.EXCEL
        ElseIf S = "SAS" Then
            Return ProviderEnum.SAS
        ElseIf S = "SQLSERVER" Then
            Return ProviderEnum.SQLSERVER
        ElseIf S = "MYSQL" Then
            Return ProviderEnum.MYSQL
        ElseIf S = "SELRAZO" Then
            Return ProviderEnum.SELRAZO
        ElseIf S = "TEXT" Then
            Return ProviderEnum.TEXT
        End If
    End Function

    ''' <summary>
    ''' Returns the driver name in braces, as the Driver= keyword expects; a provider not listed
    ''' returns Nothing.
    ''' </summary>
    Public Function GetProvider(ByVal P As ProviderEnum) As String

        Select Case P
            Case ProviderEnum.ACCESS
                Return "{Microsoft Access Driver (*.mdb)}"
            Case ProviderEnum.ORACLE
                Return "{Oracle ODBC Driver}"
            Case ProviderEnum.EXCEL
                Return "{Microsoft Excel Driver (*.xls)}"
            Case ProviderEnum.SAS
                Return "{SAS}"
            Case ProviderEnum.SQLSERVER
                Return "{SQL Server}"
            ' MySQL and SELRAZO share the same driver.
            Case ProviderEnum.MYSQL, ProviderEnum.SELRAZO
                Return "{MySQL ODBC 3.51 Driver}"
            Case ProviderEnum.TEXT
                Return "{Microsoft Text Driver (*.txt; *.csv)}"
        End Select

    End Function

    ''' <summary>
    ''' Checks run in order, and the first match wins. In Visual Basic, Date and DateTime are the
    ''' same type, as are Short and Int16 and Integer and Int32. DBNull and any type not listed fall
    ''' through to Numeric.
    ''' </summary>
    Public Function GetTypeVar(DBValue As Object) As MyVariable.TypeDeVariable
        If TypeOf DBValue Is Boolean Then Return TypeDeVariable.[Boolean]
        If TypeOf DBValue Is Byte Then Return TypeDeVariable.[Byte]
        If TypeOf DBValue Is Date Then Return TypeDeVariable.Datetime
        If TypeOf DBValue Is DateTime Then Return TypeDeVariable.Datetime
        If TypeOf DBValue Is TimeSpan Then Return TypeDeVariable.Time

        If TypeOf DBValue Is Double Or TypeOf DBValue Is [Decimal] Then Return TypeDeVariable.Numeric
        If TypeOf DBValue Is Short Or TypeOf DBValue Is Int16 Then Return TypeDeVariable.Int16
        If TypeOf DBValue Is Integer Or TypeOf DBValue Is Int32 Then Return TypeDeVariable.Int32
        If TypeOf DBValue Is Int64 Then Return TypeDeVariable.Int64
        If TypeOf DBValue Is [Single] Then Return TypeDeVariable.[Single]

        If TypeOf DBValue Is Char Then Return TypeDeVariable.C
        If TypeOf DBValue Is String Then Return TypeDeVariable.C

        Return TypeDeVariable.Numeric
    End Function

    ''' <summary>
    ''' Builds a keyword=value string for the current Provider and also stores it in mConnStr.
    ''' </summary>
    Private Function GetConnectionString() As String

        If ConnexionStr <> "" Then
            Return ConnexionStr
        End If

        'Constitution de la chaine de connexion
        Select Case Provider
            Case ProviderEnum.ACCESS

                mConnStr = "Driver=" + GetProvider(Provider) + ";Dbq=" + Base
                If User <> "" Then mConnStr &= ";UID=" + User
                If PassWord <> "" Then mConnStr &= ";PWD=" + PassWord

            Case ProviderEnum.ORACLE

                mConnStr = "Driver=" + GetProvider(Provider) + ";Dbq=" + Base
                If User <> "" Then mConnStr &= ";UID=" + User
                If PassWord <> "" Then mConnStr &= ";PWD=" + PassWord

            Case ProviderEnum.EXCEL

                If HeaderForExcel Then
                    ' DefaultDir is Base cut at its last directory separator, so "dir\f.xls" gives
                    ' "dir". Base must contain a separator, or Substring receives -1 and throws.
                    mConnStr = "Driver=" & GetProvider(Provider) & ";DriverId=790;Dbq=" + Base + ";DefaultDir=" + Base.Substring(0, Base.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
                Else
                    mConnStr = "Driver=" & GetProvider(Provider) & ";DriverId=790;Dbq=" & Base & ";DefaultDir=" & Base.Substring(0, Base.LastIndexOf(System.IO.Path.DirectorySeparatorChar))
                End If
            Case ProviderEnum.SAS
                mConnStr = "Driver=" + GetProvider(Provider) + ";DSN=" + Base

            Case ProviderEnum.SQLSERVER
                    mConnStr = "Driver=" & GetProvider(Provider) & ";Server=" & Server & ";Database=" & Base
                    If User <> "" Then mConnStr &= ";UID=" & User
                    If PassWord <> "" Then mConnStr &= ";PWD=" & PassWord

            Case ProviderEnum.SELRAZO
                    ' SELRAZO ignores Server, Base, User and PassWord.
                    mConnStr = "Driver=" + GetProvider(Provider) + ";Server=localhost;Database=test"

            Case ProviderEnum.MYSQL
                    mConnStr = "Driver=" + GetProvider(Provider)
                    ' An empty Server falls back to localhost; User and PassWord are always
                    ' appended, even when empty.
                    If Server <> "" Then mConnStr &= ";Server=" & Server Else mConnStr &= ";Server=localhost"
                    mConnStr &= ";Database=" & Base
                    mConnStr &= ";USER=" & User
                    mConnStr &= ";PASSWORD=" & PassWord

            Case ProviderEnum.TEXT
                    ' The text driver takes a folder as Dbq, so only the directory part of Base is
                    ' used, and files with the listed extensions act as tables.
                    mConnStr = "Driver=" + GetProvider(Provider) + ";Dbq=" + Base.Substring(0, Base.LastIndexOf(System.IO.Path.DirectorySeparatorChar)) + ";Extensions=asc,csv,tab,txt"
        End Select

        Return mConnStr
    End Function

    ''' <summary>
    ''' Copies a MyTable file into the MySQL table temp through ADODB. The constructor connects,
    ''' drops any existing temp, creates it from the variable types, inserts the rows in batches,
    ''' and closes both the connection and the table.
    ''' </summary>
    Public Class ConvertMMTToMySQL

        Public Const mConnStr As String = "Provider=MySQLProv;Server=localhost;Data Source=Test"

        Private Ta As MyTable = New MyTable
        Private mRS As ADODB.Recordset
        Private mCT As ADODB.Connection

        Public Sub New(ByVal MMTTablePath As String)

            Ta.Fichier = MMTTablePath
            ConnectToMySQL()
            CreateTable()

        End Sub

        Private Sub ConnectToMySQL()
            mCT = New ADODB.Connection

            Try
                ' Errors while setting the string or opening are caught and not reported here.
                mCT.ConnectionString = mConnStr
                mCT.Open()
            Catch ex As Exception

            End Try
        End Sub

        Private Sub CreateTable()
            Dim rq As String

            Try
                ' The DROP is allowed to fail, for example when temp does not exist yet.
                mCT.Execute("DROP TABLE temp")
            Catch ex As Exception
            End Try


            Try
                rq = GetSyntaxeCreateTable()
                mCT.Execute(rq)

                RempliMySQL()
            Finally
                ' Runs even when CREATE or an insert throws, so the connection and the MyTable
                ' file are both released.
                If mCT.State = ADODB.ObjectStateEnum.adStateOpen Then mCT.Close()

                Ta.CloseTable()
            End Try
        End Sub

        ''' <summary>
        ''' Groups rows into multi-row INSERT statements of 1000 rows each. With N = 2500, the first
        ''' flush happens at row 1001 (rows 1 to 1000), the second at row 2001 (rows 1001 to 2000),
        ''' and the last one after the loop (rows 2001 to 2500).
        ''' </summary>
        Private Function RempliMySQL()
            Dim rq As String
            Dim colval As String
            Dim testBuffer As Integer
            Dim i As Integer

            rq = ListeVarTableMMT()
            Dim querybegin As String = "Insert into Temp values "
            Dim query As String = querybegin
            testBuffer = 0

            For i = 1 To Ta.N
                If testBuffer < 1000 Then
                    colval = ListeValueTableMMT(i)
                    query &= vbCr & vbLf & "(" & colval & ")" & ","
                    testBuffer += 1
                ElseIf testBuffer = 1000 Then
                    ' The trailing comma of the last row is swapped for a terminator before
                    ' execution. A failed batch shows its statement, and filling goes on with the
                    ' next batch.
                    query = query.Substring(0, query.Length - 1) & ";"
                    Try
                        mCT.Execute(query)
                    Catch e As Exception
                        MsgBox(query)
                    End Try
                    testBuffer = 0
                    query = querybegin
                    colval = ListeValueTableMMT(i)
                    query &= "(" & colval & ")" & ","
                    testBuffer += 1
                End If
            Next
            ' When the query still equals its prefix, there are no rows, and nothing is executed.
            If query = querybegin Then
                'Table vide (mais a-t-elle des variables ?)
            Else
                query = query.Substring(0, query.Length - 1) & ";"
                Try
                    mCT.Execute(query)
                Catch e As Exception
                    MsgBox(query)
                End Try

            End If



        End Function

        ''' <summary>
        ''' Numeric variables become DOUBLE and all others VARCHAR(256), so AGE (numeric) and NOM
        ''' (text) give "Create Table temp (AGE DOUBLE,NOM VARCHAR(256))".
        ''' </summary>
        Public Function GetSyntaxeCreateTable() As String
            Dim Str As String
            Dim V As MyVariable
            Dim i%

            Str = "Create Table temp ("

            For i = 0 To Ta.mVariables.Count - 1
                V = Ta.mVariables.Item(i)
                Str &= ConvertToValidMySQLName(V.Nom) & " "
                If IsTypeNumeric(V.mType) Then
                    Str &= "DOUBLE"
                Else
                    Str &= "VARCHAR(256)"
                End If
                Str &= ","
            Next

            Str = Str.Substring(0, Str.Length - 1)
            Str &= ")"

            Return Str
        End Function

        ''' <summary>
        ''' Removes slashes and backslashes, then keeps at most 16 characters; two names that agree
        ''' in their first 16 characters end up with the same column name.
        ''' </summary>
        Private Function ConvertToValidMySQLName(Name As String) As String
            Dim RetVal As String = Name
            RetVal = RetVal.Replace("/", "").Replace("\", "")

            If RetVal.Length > 16 Then
                Return RetVal.Substring(0, 16)
            End If

            Return RetVal
        End Function

        Private Function ListeVarTableMMT() As String
            Dim colvar As String
            Dim i As Integer
            For i = 1 To Ta.P
                colvar = colvar & ConvertToValidMySQLName(Ta.NomVar(i)) & ","
            Next

            Return colvar.Substring(0, colvar.Length - 1)
        End Function

        ''' <summary>
        ''' Empty values become NULL. Numbers are printed with a dot as the decimal separator. Text
        ''' is quoted, with backslashes doubled for MySQL and apostrophes doubled, so O'Brien
        ''' becomes 'O''Brien'.
        ''' </summary>
        Private Function ListeValueTableMMT(ByVal Index As Integer) As String
            Dim line As String()
            Dim colval, val As String
            Dim i As Integer
            Dim V As MyVariable

            line = Ta.RecupLigneTexte(Index)

            For i = 0 To line.Length - 1
                V = Ta.mVariables.Item(i)
                If V.IsTypeNumeric(V.mType) Then
                    If line(i) = vbNullString Then
                        val = "NULL"
                    Else
                        val = Double.Parse(line(i)).ToString().Replace(",", ".")
                    End If
                Else
                    If line(i) = vbNullString Then
                        val = "NULL"
                    Else
                        val = "'" & line(i).Replace("\", "\\").Replace("'", "''") & "'"
                    End If
                End If
                colval &= val & ","
            Next

            Return colval.Substring(0, colval.Length - 1)
        End Function
    End Class

End Class
