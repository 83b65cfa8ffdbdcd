' Runs the EXPORT procedure, writing a .selrazo table to an Excel, DBF or delimited text file, and
' also offers a recursive folder copy. SetProcOptions first copies the table to a temporary file,
' optionally sorts that copy by raising Compile with a TRI procedure, then hands the copy to the
' access provider chosen from the extension. The fields Ta, mBdd and tmpFile are shared with
' Close, which is called before each error thrown after the copy and at the normal end, deleting
' the temporary file and releasing the provider. CopieRepertoire and MakeLibrary work apart from
' the export path.
Imports Selrazo.Config
Imports Selrazo.Data.Access

Namespace Procedures
Public Class ClasseProcEXPORT
    ''' <summary>
    ''' Points first at the source table to check the BY variable, then at the temporary copy before
    ''' the export.
    ''' </summary>
    Dim Ta As New MyTable
    Dim mBdd As Data.Access.IDataAccess
    ''' <summary>
    ''' Path of the temporary copy that Close deletes.
    ''' </summary>
    Dim tmpFile As String = ""

    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Exception whose option overload prefixes an ERREUR tag and the option name; SetProcOptions
    ''' throws it for a missing table, an unknown or failed sort, and export failures.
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

    ''' <summary>
    ''' Releases what an export acquired: deletes the temporary copy, ignoring a failed delete, then
    ''' closes the provider connection and detaches the log handler.
    ''' </summary>
    Private Sub Close()
        If System.IO.File.Exists(tmpFile) Then
            Try
                System.IO.File.Delete(tmpFile)
            Catch ex As Exception

            End Try
        End If

        If mBdd IsNot Nothing Then
            mBdd.CloseConnexion()
            RemoveHandler mBdd.Infolog, AddressOf onInfoLog
        End If
    End Sub

    ''' <summary>
    ''' Procedure Export de Table MMT vers fichier texte CSV
    ''' </summary>
    ''' <param name="P"></param>
    ''' <remarks></remarks>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim by As String
        Dim t1 As Date = Now()

        onInfoLog("")

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc EXPORT, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        onInfoLog("")


        If P.Item("TABLE").IsInit And P.Item("FICHIER").IsInit Then
            'Test de présence de la table
            Dim FichierTable As String = Config.Fonctions.RenvoiFichier(P.Item("TABLE").GetString(""), _
                                ".selrazo", False)
            'Si Trié
            tmpFile = Config.Fonctions.GetFreeFile("TEMP", "_tempexport", ".selrazo")
            ' The copy happens only when the table exists, so no copy exists yet when the
            ' missing-table error is thrown.
            Dim aTrier As Boolean = P.Item("BY").IsInit
            If System.IO.File.Exists(FichierTable) Then
                System.IO.File.Copy(FichierTable, tmpFile)

                Ta.Fichier = FichierTable

                If aTrier Then
                    by = P.Item("BY").GetString("")
                    If Ta.VariablesAttributs.VariableExiste(by) Then
                        ' The sort runs on the copy, not the source, so the original table keeps
                        ' its order; Silent and Forced are both True.
                        Dim Ta_Dot_Nom As String = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(tmpFile)

                        Dim CodeTrier As String = "Proc TRI; Table " & Ta_Dot_Nom & "; By " & by & "; Finproc;"

                        RaiseEvent Compile(CodeTrier, True, True)

                        ' The copy must still exist after the sort; if it does not, the export
                        ' stops after cleaning up.
                        If System.IO.File.Exists(tmpFile) = False Then
                            Close()

                            Throw New MyErreurException("La tri de la table " & P.Item("TABLE").GetString("") & " a échoué.", P.Item("BY"))
                        End If

                    Else
                        Close()

                        Throw New MyErreurException("La variable " & by & " n'existe pas dans la table " & P.Item("TABLE").GetString(""), P.Item("BY"))
                    End If

                End If
            Else
                Throw New MyErreurException("La table " & P.Item("TABLE").GetString("") & " n'existe pas.", P.Item("TABLE"))
            End If

            Dim KeepVars As String = P.Item("KEEP").GetString("")

            Dim NOM_FICHIER, ext, Libraire_Fichier As String
            NOM_FICHIER = P.Item("FICHIER").Args.Item("NOM").GetString("")
            Libraire_Fichier = P.Item("FICHIER").Args.Item("LIBRAIRIE").GetString("WORK")
            ' A dotted name with no LIBRAIRIE is resolved as given, e.g. "WORK.clients", while an
            ' undotted "clients" with no LIBRAIRIE becomes "WORK.clients"; a dot at index 0 does
            ' not count.
            If NOM_FICHIER.IndexOf(".") > 0 And P.Item("FICHIER").Args.Item("LIBRAIRIE").GetString("") = "" Then
                Libraire_Fichier = ""
            End If

            ' Defaults are extension TXT, separator ";" and a header line unless NOHEADER is set;
            ' the output file is resolved with the extension in lower case.
            ext = P.Item("FICHIER").Args.Item("EXTENSION").GetString("TXT")

            Dim separateur As String = P.Item("FICHIER").Args.Item("SEPARATEUR").GetString(";")

            Dim AvecEntete As Boolean = Not (P.Item("FICHIER").Args.Item("NOHEADER").IsInit)

            'Fichier de sortie
            Dim fic As String = ""

            If Libraire_Fichier = "" Then
                fic = Config.Fonctions.RenvoiFichier(NOM_FICHIER, ext.ToLower, False)
            Else
                fic = Config.Fonctions.RenvoiFichier(Libraire_Fichier & "." & NOM_FICHIER, ext.ToLower, False)
            End If

            onInfoLog("NOTE:" & vbTab & "EXPORTATION VERS LE FICHIER :" & fic)

            ' From here Ta and every writer read the temporary copy, which is the sorted one when
            ' BY was given.
            Ta.Fichier = tmpFile
            Try
                ' The provider follows the upper-cased ending: "xls" matches the first test, "dbf"
                ' the second, and anything else, "xlsx" included, takes the text branch.
                If ext.ToUpper.EndsWith("XLS") Then

                    mBdd = Data.Access.MyDataAccessFactory.GetIDataAccess(Declarations.ProviderEnum.EXCEL)
                    AddHandler mBdd.Infolog, AddressOf onInfoLog
                    DirectCast(mBdd, MyDataAccessExcel).CreateExcelFileFromMMTTable(tmpFile, fic)
                ElseIf ext.ToUpper.EndsWith("DBF") Then

                    mBdd = Data.Access.MyDataAccessFactory.GetIDataAccess(Declarations.ProviderEnum.DBASES)
                    AddHandler mBdd.Infolog, AddressOf onInfoLog
                    DirectCast(mBdd, MyDataAccessDBase).CreateDBF(fic, Ta)

                Else

                    ' Keywords are mapped after upper-casing, e.g. "tab" → "TAB" → a tab
                    ' character; a literal separator such as ";" passes through unchanged.
                    separateur = separateur.ToUpper.Replace("COMMA", ",")
                    separateur = separateur.ToUpper.Replace("TAB", vbTab)
                    separateur = separateur.ToUpper.Replace("SPACE", " ")

                    mBdd = Data.Access.MyDataAccessFactory.GetIDataAccess(Declarations.ProviderEnum.TEXT)
                    AddHandler mBdd.Infolog, AddressOf onInfoLog

                    ' With BY, the text writer gets the library, name, extension and BY variable
                    ' separately instead of the resolved path fic.
                    If aTrier = True Then

                        DirectCast(mBdd, MyDataAccessText).CreateTextFileFromMMTTable(tmpFile, Libraire_Fichier & "." & NOM_FICHIER, ext, by, KeepVars, separateur, AvecEntete)
                    Else
                        DirectCast(mBdd, MyDataAccessText).CreateTextFileFromMMTTable(tmpFile, fic, KeepVars, separateur, AvecEntete)
                    End If

                End If
            Catch ex As InvalidCastException
                Close()
                Throw New MyErreurException(ex.Message, P.Item("KEEP"))

            Catch ex As Exception
                Close()
                Throw New MyErreurException(ex.Message, P.Item("KEEP"))
            End Try

            ' The normal path also calls Close, so the temporary copy is removed after a
            ' successful export too.
            Close()
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc EXPORT")
        End If

        Dim Interval As TimeSpan = Date.Now.Subtract(t1)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc EXPORT, le traitement a pris : " & FormatIntervalTemps(Interval))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Copie du CONTENU du répertoire sans décompresser les fichiers
    ''' </summary>
    ''' <param name="PDest"></param>
    ''' <param name="PSource"></param>
    ''' <param name="NomRep"></param>
    ''' <remarks></remarks>
    Public Sub CopieRepertoire(ByVal PDest As String, ByVal PSource As String, ByVal NomRep As String, ByVal Pattern As String, ByVal Replace As Boolean, ByVal Recursive As Boolean)
        'Fonction de copie d'un répertoire
        Dim Source As String = PSource
        Dim Destination As String = PDest
        ' When NomRep is set it is appended to both roots, so one level of the source tree maps to
        ' the same level under the destination.
        If NomRep <> "" Then
            Source = Source & "\" & NomRep
            Destination = Destination & "\" & NomRep
        End If
        MakeLibrary(Destination)
        onInfoLog("NOTE:" & vbTab & "Création du répertoire : " & Destination)

        'Copie des Fichiers ICI
        onInfoLog("NOTE:" & vbTab & "Copies du dossier " & Source & " :")
        Dim d As New System.IO.DirectoryInfo(Source)
        Dim files() As System.IO.FileInfo
        files = d.GetFiles(Pattern)
        Dim a As Integer
        For a = 0 To files.Length - 1
            Try
                ' A file is copied when it is absent at the destination or Replace is set; an
                ' existing file without Replace gets only a warning. A failed copy is logged and
                ' the loop goes on.
                If Not System.IO.File.Exists(Destination & "\" & files(a).Name) Or Replace Then
                    System.IO.File.Copy(files(a).FullName, Destination & "\" & files(a).Name, True)
                    onInfoLog("        " & "Copie du fichier : " & files(a).Name)
                Else
                    onInfoLog("ATTENTION:" & vbTab & "Utilisez l'option REPLACE pour copier " & files(a).Name)
                End If
            Catch ex As Exception
                onInfoLog("ERREUR:" & vbTab & "Impossible de copier le fichier " & files(a).Name & " : " & ex.Message)
            End Try
        Next a

        'Copie Recursive
        If Recursive Then
            Dim di As System.IO.DirectoryInfo
            ' Each subfolder recurses with the current folders as roots, so the whole tree is
            ' mirrored with the same Pattern and Replace; folders are created even when no file
            ' matches.
            For Each di In d.GetDirectories
                CopieRepertoire(Destination, Source, di.Name, Pattern, Replace, Recursive)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the folder exists afterwards, whether it was created or already there, and
    ''' False when creation throws.
    ''' </summary>
    Public Function MakeLibrary(ByVal Path As String) As Boolean

        Try
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
                Return True
            Else
                Return True
            End If

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Informations Log
    ''' </summary>
    ''' <param name="Info"></param>
    ''' <remarks></remarks>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

End Class
End Namespace
