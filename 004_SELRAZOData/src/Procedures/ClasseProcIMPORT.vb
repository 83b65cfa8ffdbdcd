' Runs the IMPORT procedure, turning a delimited text, DBF or Excel file into a .selrazo table.
' SetProcOptions resolves both paths, picks a reader from the source extension, lets it write the
' table, then reopens the result to log its observation and variable counts. Log lines from the
' readers are forwarded through InfoLog, and code that CreationTable asks to compile leaves
' through Compile via onCompile.
Imports Selrazo.Config

Namespace Procedures
''' <summary>
''' Procedure IMPORT: reads a text, DBF or Excel file into a .selrazo table.
''' </summary>
Public Class ClasseProcIMPORT
    Public Event InfoLog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

    ''' <summary>
    ''' Procedure Import : the FICHIER file becomes the TABLE table. A .dbf file is read by
    ''' MyDataAccessDBase, an .xls/.xlsx sheet by MyDataAccessExcel, any other file as text by
    ''' CreationTable.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim t1 As Date = Now()
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc IMPORT, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        onInfoLog("")

        Dim F As MyOption = P.Item("FICHIER")
        ' The FICHIER option must carry a NOM argument; a missing TABLE or NOM only logs an error
        ' further down.
        If P.Item("TABLE").IsInit And F.Args.Item("NOM").IsInit Then
            ' The source name is resolved with ".csv" as the extension argument, and a missing
            ' file stops the procedure with the FICHIER option named.
            Dim Source As String = Config.Fonctions.RenvoiFichier(F.Args.Item("NOM").GetString(""), ".csv", False)
            If Not System.IO.File.Exists(Source) Then Throw New MyErreurException("Le fichier " & Source & " n'existe pas.", F)
            Dim Sortie As String = Config.Fonctions.RenvoiFichier(P.Item("TABLE").GetString(""), ".selrazo", False)
            ' The branch depends on the upper-cased extension of the resolved path, e.g.
            ' "data.Dbf" gives ".DBF".
            Dim Ext As String = System.IO.Path.GetExtension(Source).ToUpper
            onInfoLog("NOTE:" & vbTab & "IMPORTATION DU FICHIER :" & Source)
            If Ext = ".DBF" Or Ext = ".XLS" Or Ext = ".XLSX" Then
                ' The Excel reader is held in the MyDataAccessDBase variable, so both readers go
                ' through the same Base, Table, RequeteSql and StockRequeteDansTable calls.
                Dim Bdd As Access.MyDataAccessDBase
                If Ext = ".DBF" Then
                    Bdd = New Access.MyDataAccessDBase
                Else
                    Bdd = New Access.MyDataAccessExcel
                    ' Only the Excel reader gets HeaderForExcel, set when NOMSDANSPREMIERELIGNE is
                    ' present.
                    Bdd.HeaderForExcel = F.Args.Item("NOMSDANSPREMIERELIGNE").IsInit
                End If
                AddHandler Bdd.InfoLog, AddressOf onInfoLog
                Bdd.Base = Source
                Bdd.Table = New MyTable
                Bdd.Table.NouveauFichier = Sortie
                ' The DBF reader reads the whole file; the Excel one the sheet in brackets (the first one when empty).
                Bdd.RequeteSql("select * from [" & F.Args.Item("FEUILLE").GetString("") & "]")
                ' Nothing is stored in the table when the query did not open a result; the
                ' procedure stops instead.
                If Not Bdd.IsRSActivated Then Throw New MyErreurException("La lecture du fichier " & Source & " a échoué.", F)
                Bdd.StockRequeteDansTable()
            Else
                Dim CT As New CreationTable
                AddHandler CT.InfoLog, AddressOf onInfoLog
                AddHandler CT.Compile, AddressOf onCompile
                CT.FichierSource = Source
                CT.FichierSortie = Sortie
                ' The separator and the scan length fall back to CreationTable's own defaults when
                ' their options are absent.
                CT.SepVar = F.Args.Item("SEPARATEURVAR").GetString(CT.SepVar)
                CT.IsNameInFic = F.Args.Item("NOMSDANSFICHIER").IsInit
                CT.ListeVars = F.Args.Item("LISTEVARS").GetString("")
                CT.ListeTypes = F.Args.Item("LISTETYPES").GetString("")
                CT.LongueurScan = F.Args.Item("LONGUEURSCAN").GetInteger(CT.LongueurScan)
                CT.Execute()
            End If
            ' The table is reopened from Sortie whichever branch wrote it; Format "# ##0" groups
            ' thousands with a space, e.g. 1234 observations print as "1 234".
            Dim Ta As New MyTable
            Ta.Fichier = Sortie
            onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & P.Item("TABLE").GetString(""))
            onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Ta.N, "# ##0") & "   ; NB VAR : " & CStr(Ta.P))
            Ta.CloseTable()
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc IMPORT")
        End If

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc IMPORT, le traitement a pris : " & FormatIntervalTemps(Date.Now.Subtract(t1)))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Informations Log
    ''' </summary>
    ''' <param name="Info"></param>
    ''' <remarks></remarks>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    ''' <summary>
    ''' Silent and Forced arrive as text and CBool turns them back, e.g. "True" → True, before
    ''' Compile is raised again.
    ''' </summary>
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As String, ByVal Forced As String)
        RaiseEvent Compile(Code, CBool(Silent), CBool(Forced))
    End Sub
    ''' <summary>
    ''' Exception whose option overload prefixes an ERREUR tag and the option name; it is thrown for
    ''' a missing source file or a failed read.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)

        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    ''' <summary>
    ''' Same shape with an ATTENTION tag, announcing that processing continues.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)

        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)

        End Sub

    End Class
End Class
End Namespace
