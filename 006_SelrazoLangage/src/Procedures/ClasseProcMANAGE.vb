' Carries out a MANAGE procedure from its parsed options. SetProcOptions handles up to three
' independent sections in turn: a map background made of three sibling files, a single file, and a
' whole source directory. Each section can copy to a destination and delete the source. Every
' message goes out through onInfoLog, which raises InfoLog, and most I/O failures are caught and
' logged so the run carries on. CopiedFiles is cleared at the start of each run and filled by
' CopieRepertoire; when a destination was given, the later delete pass consults it so that only
' files actually copied are removed.
Imports Selrazo.Config

Namespace Procedures
    Public Class ClasseProcMANAGE

        ''' <summary>
        ''' Exception type for blocking errors. The constructor that takes an option builds a
        ''' two-line message, each line prefixed with "ERREUR:" and a tab, naming the option and
        ''' saying processing will stop.
        ''' </summary>
        Private Class MyErreurException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ERREUR:" + vbTab + "Option " + Op.Nom + ". Le traitement va être interrompu." + vbCrLf + "ERREUR:" + vbTab + message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class
        ''' <summary>
        ''' Counterpart for warnings: with an option, both message lines start with "ATTENTION:" and
        ''' a tab and say processing continues.
        ''' </summary>
        Private Class MyAttentionException : Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" + vbTab + "Option " + Op.Nom + ". Le traitement continue." + vbCrLf + "ATTENTION:" + vbTab + message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Raised once per log line, including the blank lines used as spacing. Messages start with
        ''' NOTE:, ATTENTION: or ERREUR: and a tab, or with tabs or spaces for listing lines.
        ''' </summary>
        Public Event InfoLog(ByVal Info As String)

        ' Source paths copied by CopieRepertoire during the current run.
        Private CopiedFiles As New System.Collections.Generic.List(Of String)

#Region "PARTIE MANAGE"

        ''' <summary>
        ''' Reads the procedure P and runs each initialised section in the order FONDDECARTE,
        ''' FICHIER, SOURCE. The sections do not depend on one another, so one procedure can combine
        ''' them. Options are tested with IsInit and their values read with GetString.
        ''' </summary>
        Sub SetProcOptions(ByVal P As MyProc)
            Dim DObj As Date = Now
            Dim L As Boolean
            Dim NVar As Integer
            Dim Span As TimeSpan
            onInfoLog("") : onInfoLog("")
            onInfoLog("NOTE:" + vbTab + "Début de la Proc MANAGE, " + DObj.ToLongDateString + " " + DObj.ToLongTimeString)
            onInfoLog("")

            ' L turns True as soon as any of the three sections is present; if it stays False, the
            ' procedure is reported as malformed at the end.
            L = False
            ' Emptied first so the delete pass never matches paths recorded by an earlier call on
            ' the same instance.
            CopiedFiles.Clear()

            If P.Item("FONDDECARTE").IsInit Then
                L = True
                Dim FondDeCarte As String
                Dim FondDeCarteReplace As Boolean
                Dim FondDeCarteDelete As Boolean

                ' A map background is three sibling files sharing one base name: .msh, .selrazo
                ' and .msx. The other two are derived by swapping the extension, e.g.
                ' "c:\f\plan.msh" gives "c:\f\plan.selrazo" and "c:\f\plan.msx".
                FondDeCarte = RenvoiFichier(P.Item("FONDDECARTE").Args("SOURCE").GetString, ".msh", False)
                If FondCarteExist(FondDeCarte) Then
                    Dim FromMifMidFic As String = FondDeCarte.Remove(FondDeCarte.LastIndexOf(".")) + ".selrazo"
                    Dim FromMshFic As String = FondDeCarte
                    Dim FromMsxFic As String = FondDeCarte.Remove(FondDeCarte.LastIndexOf(".")) + ".msx"

                    ' DELETE is read outside the DESTINATION test, so a background can be deleted
                    ' without being copied anywhere.
                    FondDeCarteDelete = P.Item("FONDDECARTE").Args("DELETE").IsInit

                    If P.Item("FONDDECARTE").Args("DESTINATION").IsInit Then
                        FondDeCarteReplace = P.Item("FONDDECARTE").Args("REPLACE").IsInit

                        Dim ToMshFic As String = RenvoiFichierValide(P.Item("FONDDECARTE").Args("DESTINATION").GetString, ".msh")
                        Dim ToMifMidFic As String = ToMshFic.Remove(ToMshFic.LastIndexOf(".")) + ".selrazo"
                        Dim ToMsxFic As String = ToMshFic.Remove(ToMshFic.LastIndexOf(".")) + ".msx"

                        Try
                            ' Only the .selrazo target is checked here. An existing .msh or .msx
                            ' target without REPLACE makes File.Copy throw, and the Catch reports
                            ' it as a failed copy.
                            If System.IO.File.Exists(ToMifMidFic) And Not FondDeCarteReplace Then
                                onInfoLog("ATTENTION:" + vbTab + "Utilisez l'option REPLACE pour copier " + P.Item("FONDDECARTE").Args("SOURCE").GetString)
                                ' Exit Try skips the copies but not the delete block below, which
                                ' runs on the DELETE flag alone.
                                Exit Try
                            End If
                            ' The three files are copied in the order .selrazo, .msh, .msx. A
                            ' failure part-way leaves the earlier ones copied, and the Catch
                            ' reports the whole copy as failed.
                            System.IO.File.Copy(FromMifMidFic, ToMifMidFic, FondDeCarteReplace)
                            System.IO.File.Copy(FromMshFic, ToMshFic, FondDeCarteReplace)
                            System.IO.File.Copy(FromMsxFic, ToMsxFic, FondDeCarteReplace)
                            onInfoLog("NOTE:" + vbTab + "Copie du fond de carte " + P.Item("FONDDECARTE").Args("SOURCE").GetString + " vers " + P.Item("FONDDECARTE").Args("DESTINATION").GetString + " réussie")
                        Catch ex As Exception
                            onInfoLog("ERREUR:" + vbTab + "La copie du fond de carte " + P.Item("FONDDECARTE").Args("SOURCE").GetString + " vers " + P.Item("FONDDECARTE").Args("DESTINATION").GetString + " a échouée")
                        Finally
                        End Try
                    End If

                    ' Deletes the three source files in the same order as the copy. A failure on
                    ' one leaves the later ones in place, and the whole deletion is logged as
                    ' failed.
                    Try
                        If FondDeCarteDelete Then
                            System.IO.File.Delete(FromMifMidFic)
                            System.IO.File.Delete(FromMshFic)
                            System.IO.File.Delete(FromMsxFic)
                            onInfoLog("NOTE:" + vbTab + "Suppression du fond de carte " + P.Item("FONDDECARTE").Args("SOURCE").GetString + " réussie")
                        End If
                    Catch ex As Exception
                        onInfoLog("ERREUR:" + vbTab + "La suppression du fond de carte " + P.Item("FONDDECARTE").Args("SOURCE").GetString + " a échouée")
                    Finally

                    End Try
                Else
                    ' Reached when FondCarteExist rejects the resolved path; nothing is copied or
                    ' deleted.
                    onInfoLog("ERREUR:" + vbTab + "Le fond de carte " + P.Item("FONDDECARTE").Args("SOURCE").GetString + " n'existe pas")
                End If
            End If

            If P.Item("FICHIER").IsInit Then

                L = True

                ' Resolved with an empty extension argument, where the background passes ".msh";
                ' existence is then checked with File.Exists directly.
                Dim FromFic As String = RenvoiFichier(P.Item("FICHIER").Args("SOURCE").GetString, "", False)

                If System.IO.File.Exists(FromFic) Then

                    Dim FichierDelete As Boolean
                    Dim FichierReplace As Boolean
                    Dim ToFic As String

                    FichierDelete = P.Item("FICHIER").Args("DELETE").IsInit

                    If P.Item("FICHIER").Args("DESTINATION").IsInit Then

                        FichierReplace = P.Item("FICHIER").Args("REPLACE").IsInit
                        ToFic = RenvoiFichier(P.Item("FICHIER").Args("DESTINATION").GetString, "", False)

                        Try
                            ' Here the whole target is checked, so without REPLACE an existing
                            ' destination gives a warning rather than a failed copy. Exit Try
                            ' skips the copy, yet the delete block below still runs if DELETE is
                            ' set.
                            If System.IO.File.Exists(ToFic) And Not FichierReplace Then
                                onInfoLog("ATTENTION:" + vbTab + "Utilisez l'option REPLACE pour copier " + P.Item("FICHIER").Args("SOURCE").GetString)
                                Exit Try
                            End If
                            System.IO.File.Copy(FromFic, ToFic, FichierReplace)
                            onInfoLog("NOTE:" + vbTab + "Copie du fichier " + P.Item("FICHIER").Args("SOURCE").GetString + " vers " + P.Item("FICHIER").Args("DESTINATION").GetString + " réussie")
                        Catch ex As Exception
                            onInfoLog("ERREUR:" + vbTab + "La copie du fichier " + P.Item("FICHIER").Args("SOURCE").GetString + " vers " + P.Item("FICHIER").Args("DESTINATION").GetString + " a échouée")
                        End Try
                    End If

                    ' Independent of the copy outcome: with DELETE, the source is removed whether
                    ' or not a copy was made or succeeded.
                    Try
                        If FichierDelete Then

                            System.IO.File.Delete(FromFic)
                            onInfoLog("NOTE:" + vbTab + "Suppression du fichier " + P.Item("FICHIER").Args("SOURCE").GetString + " réussie")
                        End If
                    Catch ex As Exception
                        onInfoLog("ERREUR:" + vbTab + "La suppression du fichier " + P.Item("FICHIER").Args("SOURCE").GetString + " a échouée")
                    End Try

                Else
                    onInfoLog("ERREUR:" + vbTab + "Le fichier " + P.Item("FICHIER").Args("SOURCE").GetString + " n'existe pas")
                End If

            End If

            ' Directory section. SOURCE names the directory, DESTINATION optionally gives a
            ' target, and SELECT optionally narrows the files to a list of names or an extension.
            If P.Item("SOURCE").IsInit Then

                L = True

                Dim SourceDirectory As String = P.Item("SOURCE").Args("PATH").GetString
                Dim DestDirectory As String
                Dim Replace As Boolean = False
                Dim Recursive As Boolean = False
                Dim DirectoryDelete As Boolean

                DirectoryDelete = P.Item("SOURCE").Args("DELETE").IsInit

                ' When PATH is not an existing directory, the LIBRAIRIE argument is used as a key
                ' into the configured library table, and the mapped path is tried instead.
                If Not System.IO.Directory.Exists(SourceDirectory) Then
                    SourceDirectory = P.Item("SOURCE").Args("LIBRAIRIE").GetString
                    SourceDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Item(SourceDirectory)
                    If Not System.IO.Directory.Exists(SourceDirectory) Then
                        onInfoLog("ERREUR:" + vbTab + "Le répertoire " + SourceDirectory + " n'existe pas !")
                        GoTo Fin
                    End If
                End If

                Dim CopyDirectory As Boolean = False
                ' Stays empty when there is no DESTINATION; CopyDirectory then stays False, and
                ' the file branches only list or delete.
                DestDirectory = ""

                If P.Item("DESTINATION").IsInit Then
                    DestDirectory = P.Item("DESTINATION").Args("PATH").GetString
                    Replace = P.Item("DESTINATION").Args("REPLACE").IsInit
                    Recursive = P.Item("DESTINATION").Args("RECURSIVE").IsInit
                    ' The destination is resolved in three tries: PATH if it exists, then the
                    ' library mapped from LIBRAIRIE, then PATH again, created on the spot. For
                    ' example, a PATH of "d:\out\new" that does not exist and is not a library key
                    ' is created by MakeLibrary.
                    If Not System.IO.Directory.Exists(DestDirectory) Then
                        DestDirectory = P.Item("DESTINATION").Args("LIBRAIRIE").GetString
                        DestDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Item(DestDirectory)
                        If Not System.IO.Directory.Exists(DestDirectory) Then
                            DestDirectory = P.Item("DESTINATION").Args("PATH").GetString
                            If DestDirectory <> "" Then
                                MakeLibrary(DestDirectory)
                            End If
                            ' MakeLibrary's result is not used. Existence is checked again, so an
                            ' empty PATH or a failed creation ends the section here.
                            If Not System.IO.Directory.Exists(DestDirectory) Then
                                onInfoLog("ERREUR:" + vbTab + "Le répertoire " + DestDirectory + " n'existe pas !")
                                GoTo Fin
                            End If
                        End If
                    End If
                    onInfoLog("NOTE:" + vbTab + "COPIE DU REPERTOIRE : " + SourceDirectory)
                    onInfoLog("NOTE:" + vbTab + "VERS LE REPERTOIRE : " + DestDirectory)
                    CopyDirectory = True
                End If

                If P.Item("SELECT").IsInit Then

                    If P.Item("SELECT").Args("FICHIERS").IsInit Then
                        ' FICHIERS is a space-separated list of names. Each is resolved inside the
                        ' source directory with ".selrazo" as the extension argument, and the same
                        ' name is used under the destination.
                        Dim ListeFicSelect() As String = Split(P.Item("SELECT").Args("FICHIERS").GetString, " ")
                        Dim FromFic, ToFic As String
                        Dim Copie As Boolean

                        If Not CopyDirectory Then onInfoLog(vbTab + vbTab + "Fichiers du répertoire " + SourceDirectory)

                        For NVar = 0 To ListeFicSelect.Length - 1
                            FromFic = RenvoiFichier(SourceDirectory + "\" + ListeFicSelect(NVar), ".selrazo", False)
                            ToFic = RenvoiFichier(DestDirectory + "\" + ListeFicSelect(NVar), ".selrazo", False)
                            If System.IO.File.Exists(FromFic) Then
                                ' Copie tells the delete step whether removing the source is
                                ' allowed. It is True from the start when there is no destination;
                                ' otherwise it becomes True only once File.Copy returns.
                                Copie = Not CopyDirectory
                                If CopyDirectory Then
                                    Try
                                        If System.IO.File.Exists(ToFic) And Not Replace Then
                                            onInfoLog("ATTENTION:" + vbTab + "Utilisez l'option REPLACE pour copier " + FromFic)
                                            Exit Try
                                        End If
                                        System.IO.File.Copy(FromFic, ToFic, Replace)
                                        Copie = True
                                        onInfoLog("NOTE:" + vbTab + "Copie de " + FromFic + " vers " + ToFic + " réussie")
                                    Catch ex As Exception
                                        onInfoLog("ERREUR:" + vbTab + "La copie de " + FromFic + " vers " + ToFic + " a échouée")
                                    Finally
                                    End Try
                                ElseIf Not DirectoryDelete Then
                                    onInfoLog("NOTE:" + vbTab + Space(40) + ListeFicSelect(NVar))
                                End If
                                ' The delete runs after the copy attempt, only when that copy
                                ' succeeded or no destination was given. It has no Try, so an
                                ' I/O error propagates to the caller.
                                If DirectoryDelete And Copie Then
                                    System.IO.File.Delete(FromFic)
                                    onInfoLog("NOTE:" + vbTab + "Suppression du fichier " + ListeFicSelect(NVar) + " réussie")
                                End If
                            Else
                                onInfoLog("ERREUR:" + vbTab + "Le fichier " + ListeFicSelect(NVar) + " n'existe pas")
                            End If

                        Next

                    Else
                        ' The file pattern is "*." followed by the EXTENSION value, with "*"
                        ' passed to GetString; an EXTENSION of selrazo gives "*.selrazo".
                        Dim Extension As String = P.Item("SELECT").Args("EXTENSION").GetString("*")
                        Dim Rep As New System.IO.DirectoryInfo(SourceDirectory)
                        Dim LstFic() As System.IO.FileInfo
                        LstFic = Rep.GetFiles("*." + Extension)

                        If CopyDirectory Then
                            ' An empty NomRep makes CopieRepertoire copy straight into
                            ' DestDirectory, recursing into subdirectories only with RECURSIVE.
                            CopieRepertoire(DestDirectory, SourceDirectory, "", "*." + Extension, Replace, Recursive)
                        End If

                        ' This pass lists files when there is no destination, or deletes the
                        ' copied ones after the copy when DELETE is set. Only top-level files are deleted,
                        ' even after a recursive copy.
                        If Not CopyDirectory Or DirectoryDelete Then

                            onInfoLog(vbTab + vbTab + "Fichiers *." + Extension + " du répertoire " + SourceDirectory)

                            Dim MyDir As New System.IO.DirectoryInfo(SourceDirectory)
                            Dim i As Integer
                            Dim MyFiles() As System.IO.FileInfo = Rep.GetFiles("*." + Extension)

                            For i = 0 To MyFiles.Length - 1
                                ' With a destination, a file is deleted only if its full path is
                                ' in CopiedFiles, so one skipped for lack of REPLACE, or whose
                                ' copy threw, stays in the source. Without a destination, DELETE
                                ' removes every matching top-level file. File.Delete has no Try
                                ' here, so a failure propagates.
                                If DirectoryDelete And (Not CopyDirectory Or CopiedFiles.Contains(MyFiles(i).FullName)) Then
                                    System.IO.File.Delete(MyFiles(i).FullName)
                                    onInfoLog("NOTE:" + vbTab + "Suppression du fichier " + MyFiles(i).Name + " réussie")
                                ElseIf Not DirectoryDelete Then
                                    onInfoLog("NOTE:" + vbTab + Space(40) + MyFiles(i).Name)
                                End If
                            Next

                        End If

                    End If

                Else

                    ' Without SELECT, the same list, copy and delete steps as the extension branch
                    ' run on all files, using the "*.*" pattern for the copy.
                    Dim MyDir As New System.IO.DirectoryInfo(SourceDirectory)
                    Dim i As Integer

                    Dim LstFic() As System.IO.FileInfo
                    LstFic = MyDir.GetFiles("*.*")

                    If CopyDirectory Then
                        CopieRepertoire(DestDirectory, SourceDirectory, "", "*.*", Replace, Recursive)
                    End If

                    If Not CopyDirectory Or DirectoryDelete Then

                        onInfoLog(vbTab + vbTab + "Fichiers du répertoire " + SourceDirectory)

                        Dim MyDir2 As New System.IO.DirectoryInfo(SourceDirectory)
                        Dim MyFiles() As System.IO.FileInfo = MyDir.GetFiles()

                        For i = 0 To MyFiles.Length - 1
                            ' Same rule as the extension branch: after a copy, only files recorded
                            ' in CopiedFiles are deleted.
                            If DirectoryDelete And (Not CopyDirectory Or CopiedFiles.Contains(MyFiles(i).FullName)) Then
                                System.IO.File.Delete(MyFiles(i).FullName)
                                onInfoLog("NOTE:" + vbTab + "Suppression du fichier " + MyFiles(i).Name + " réussie")
                            ElseIf Not DirectoryDelete Then
                                onInfoLog("NOTE:" + vbTab + Space(40) + MyFiles(i).Name)
                            End If
                        Next

                    End If

                End If

            End If



            ' Logged when none of the three sections was present.
            If Not L Then onInfoLog("ERREUR:" + vbTab + "Vérifiez la synthaxe de la Proc MANAGE")

' Fin is also the target of the GoTo jumps, so every run that does not throw ends with its elapsed
' time, formatted by FormatIntervalTemps.
Fin:        Span = Now.Subtract(DObj)
            onInfoLog("")
            onInfoLog("NOTE:" + vbTab + "Fin de la Proc MANAGE, le traitement a pris : " + FormatIntervalTemps(Span))
            onInfoLog("")

        End Sub

        ''' <summary>
        ''' Copies files matching Pattern from PSource\NomRep to PDest\NomRep and records each
        ''' copied source path in CopiedFiles. With Recursive, it calls itself for each
        ''' subdirectory, passing the current paths as the new bases. For example, "c:\a" to "d:\b"
        ''' with a subdirectory "x" continues with "c:\a\x" to "d:\b\x".
        ''' </summary>
        Sub CopieRepertoire(ByVal PDest As String, ByVal PSource As String, ByVal NomRep As String, ByVal Pattern As String, ByVal Replace As Boolean, ByVal Recursive As Boolean)
            Dim SourceDirectory As String = PSource
            Dim DestDirectory As String = PDest

            If NomRep <> "" Then
                SourceDirectory += "\" + NomRep
                DestDirectory += "\" + NomRep
            End If
            ' The destination folder is created at every level, even where no file matches
            ' Pattern. The following note is logged whether or not the folder already existed.
            MakeLibrary(DestDirectory)
            onInfoLog("NOTE:" + vbTab + "Création du répertoire : " + DestDirectory)
            onInfoLog("NOTE:" + vbTab + "Copies du dossier " + SourceDirectory + " :")

            Dim Rep As New System.IO.DirectoryInfo(SourceDirectory)
            Dim LstFic() As System.IO.FileInfo
            ' Pattern filters files only; subdirectories are walked whatever their contents.
            LstFic = Rep.GetFiles(Pattern)

            For i As Integer = 0 To LstFic.Length - 1
                Try
                    ' Overwrite is passed as True because the check already enforces REPLACE. The
                    ' Catch logs a failing file and carries on with the rest.
                    If Not System.IO.File.Exists(DestDirectory + "\" + LstFic(i).Name) Or Replace Then
                        System.IO.File.Copy(LstFic(i).FullName, DestDirectory + "\" + LstFic(i).Name, True)
                        ' The source FullName is recorded, since that is what the delete pass in
                        ' SetProcOptions compares against.
                        CopiedFiles.Add(LstFic(i).FullName)
                        onInfoLog("        Copie du fichier : " + LstFic(i).Name)
                    Else
                        onInfoLog("ATTENTION:" + vbTab + "Utilisez l'option REPLACE pour copier " + LstFic(i).Name)
                    End If
                Catch ex As Exception
                    onInfoLog("ERREUR:" + vbTab + "La copie de " + LstFic(i).FullName + " vers " + DestDirectory + " a échouée")
                Finally
                End Try
            Next

            If Recursive Then
                Dim SurRep As System.IO.DirectoryInfo
                ' GetDirectories is outside any Try, so an unreadable folder raises out of the
                ' whole copy.
                For Each SurRep In Rep.GetDirectories
                    CopieRepertoire(DestDirectory, SourceDirectory, SurRep.Name, Pattern, Replace, Recursive)
                Next
            End If

        End Sub

#End Region

#Region "BIBLIOTHEQUES"

        ''' <summary>
        ''' Makes sure a directory exists. It returns True if the directory already existed or was
        ''' created, and False if CreateDirectory threw. The callers in this class ignore the result
        ''' and test Directory.Exists again.
        ''' </summary>
        Function MakeLibrary(ByVal Path As String) As Boolean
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

#End Region


        ''' <summary>
        ''' Single route from this class's code to the InfoLog event; with no subscriber, RaiseEvent
        ''' does nothing.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub


    End Class
End Namespace
