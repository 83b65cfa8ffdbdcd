' Runs the COPIE procedure. SetProcOptions reads the parsed procedure P and picks one of three
' forms, testing them in a fixed order: FONDDECARTE copies a map set of .selrazo, .msh and .msx
' files, TABIN with TABOUT copies one .selrazo table, and SOURCE with DESTINATION copies a
' directory. The directory form either copies the names listed in SELECT FICHIERS, or passes a
' wildcard pattern to CopieRepertoire. CopieRepertoire creates the target with MakeLibrary, copies
' the matching files and, when RECURSIVE is set, calls itself for each subfolder. REPLACE decides
' whether existing destination files are overwritten, and file copy failures are logged through
' the InfoLog event rather than thrown.
Namespace Procedures

    Public Class ClasseProcCOPIE

        ''' <summary>
        ''' Error exception. Its Op overload builds a two-line message, both lines prefixed with
        ''' ERREUR and a tab, naming the option and stating that processing stops.
        ''' </summary>
        Private Class MyErreurException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf & "ERREUR:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Warning counterpart of MyErreurException. Its Op overload builds the same two-line
        ''' layout, but with ATTENTION prefixes and a note that processing continues.
        ''' </summary>
        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub
            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub
            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf & "ATTENTION:" & vbTab & message)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        ''' <summary>
        ''' Each log line is raised as plain text, and prefixes such as NOTE, ATTENTION or ERREUR
        ''' followed by a tab are part of that text.
        ''' </summary>
        Public Event InfoLog(ByVal Info As String)

        Public Sub SetProcOptions(ByVal P As Config.MyProc)
            ' Start is taken before any work so the footer at lab_Exit can report the elapsed
            ' time, including after the GoTo exits.
            Dim Start As Date
            Start = Now
            Me.onInfoLog("")
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Début de la Proc COPIE, " & Start.ToLongDateString() & " " & Start.ToLongTimeString())
            Me.onInfoLog("")

            Dim Replace As Boolean
            ' These switches depend only on whether the option is present (IsInit), not on any
            ' value. REPLACE is also passed to File.Copy as the overwrite flag.
            Replace = P("REPLACE").IsInit
            Dim Recursive As Boolean
            Recursive = P("RECURSIVE").IsInit

            ' The branches are tried in order, so FONDDECARTE wins over TABIN/TABOUT, which wins
            ' over SOURCE/DESTINATION. If none matches, a syntax error is logged.
            If P("FONDDECARTE").IsInit Then
                Dim SourceSelrazo As String
                Dim DestSelrazo As String

                Dim SourceMsh As String
                Dim DestMsh As String

                Dim SourceMsx As String
                Dim DestMsx As String

                ' Sources are resolved with RenvoiFichier and destinations with
                ' RenvoiFichierValide. On each side the three paths come from the same SOURCE or
                ' DESTINATION argument, each with a different extension.
                SourceSelrazo = Config.Fonctions.RenvoiFichier(P("FONDDECARTE").Args("SOURCE").GetString(""), ".selrazo", False)
                DestSelrazo = Config.Fonctions.RenvoiFichierValide(P("FONDDECARTE").Args("DESTINATION").GetString(""), ".selrazo")

                SourceMsh = Config.Fonctions.RenvoiFichier(P("FONDDECARTE").Args("SOURCE").GetString(""), ".msh", False)
                DestMsh = Config.Fonctions.RenvoiFichierValide(P("FONDDECARTE").Args("DESTINATION").GetString(""), ".msh")

                SourceMsx = Config.Fonctions.RenvoiFichier(P("FONDDECARTE").Args("SOURCE").GetString(""), ".msx", False)
                DestMsx = Config.Fonctions.RenvoiFichierValide(P("FONDDECARTE").Args("DESTINATION").GetString(""), ".msx")
                ' All three files (.selrazo, .msh, .msx) must exist at the source. If any one is
                ' missing, nothing is copied and nothing is logged.
                If System.IO.File.Exists(SourceSelrazo) And System.IO.File.Exists(SourceMsh) And System.IO.File.Exists(SourceMsx) Then
                    Try
                        ' Only the .selrazo destination is tested here. Copies are not rolled
                        ' back: if the .msh or .msx copy throws, the files already copied stay in
                        ' place and only the failure message is logged.
                        If System.IO.File.Exists(DestSelrazo) And Not Replace Then
                            ' Exit Try leaves the block without copying. Control resumes after End
                            ' Try, so the elapsed-time footer is still logged.
                            Me.onInfoLog("ATTENTION:" & vbTab & "Utilisez l'option REPLACE pour copier " & P("FONDDECARTE").Args("SOURCE").GetString(""))
                            Exit Try
                        End If
                        ' With Replace False, File.Copy throws if the target exists, so an
                        ' existing .msh or .msx destination lands in the Catch below.
                        System.IO.File.Copy(SourceSelrazo, DestSelrazo, Replace)
                        System.IO.File.Copy(SourceMsh, DestMsh, Replace)
                        System.IO.File.Copy(SourceMsx, DestMsx, Replace)
                        Me.onInfoLog("NOTE:" & vbTab & "Copie du fond de carte " & P("FONDDECARTE").Args("SOURCE").GetString("") & " vers " & P("FONDDECARTE").Args("DESTINATION").GetString("") & " réussie")
                    Catch MyEx As Exception
                        ' The exception text is not included in this line; only the source and
                        ' destination arguments are logged.
                        Me.onInfoLog("ERREUR:" & vbTab & "La copie du fond de carte " & P("FONDDECARTE").Args("SOURCE").GetString("") & " vers " & P("FONDDECARTE").Args("DESTINATION").GetString("") & " a échouée")
                    End Try
                End If
            ElseIf P("TABIN").IsInit And P("TABOUT").IsInit Then
                Dim SourceSelrazo As String
                Dim DestSelrazo As String

                ' This form reads the value of the TABIN and TABOUT options themselves, not a
                ' named argument as FONDDECARTE does.
                SourceSelrazo = Config.Fonctions.RenvoiFichier(P("TABIN").GetString(""), ".selrazo", False)
                DestSelrazo = Config.Fonctions.RenvoiFichierValide(P("TABOUT").GetString(""), ".selrazo")
                If System.IO.File.Exists(SourceSelrazo) Then
                    Try
                        If System.IO.File.Exists(DestSelrazo) And Not Replace Then
                            Me.onInfoLog("ATTENTION:" & vbTab & "Utilisez l'option REPLACE pour copier " & SourceSelrazo)
                            Exit Try
                        End If
                        System.IO.File.Copy(SourceSelrazo, DestSelrazo, Replace)
                        Me.onInfoLog("NOTE:" & vbTab & "Copie de " & P("TABIN").GetString("") & " vers " & P("TABOUT").GetString("") & " réussie")
                    Catch MyEx As Exception
                        Me.onInfoLog("ERREUR:" & vbTab & "La copie de " & P("TABIN").GetString("") & " vers " & P("TABOUT").GetString("") & " a échouée")
                    End Try
                End If
            ElseIf P("SOURCE").IsInit And P("DESTINATION").IsInit Then
                Dim SourceRep As String
                Dim DestRep As String

                ' PATH is tried first as a literal directory. Only when it is not found is the
                ' LIBRAIRIE name looked up in the configured Libs table.
                SourceRep = P("SOURCE").Args("PATH").GetString("")
                DestRep = P("DESTINATION").Args("PATH").GetString("")
                If Not IO.Directory.Exists(SourceRep) Then
                    ' Vérification de l'existence du répertoire dans /Config/General/Libs
                    SourceRep = P("SOURCE").Args("LIBRAIRIE").GetString("")
                    SourceRep = Config.Déclarations.CONFIG.GENERAL.Libs(SourceRep)
                    ' If the LIBRAIRIE lookup does not give an existing directory either, an error
                    ' is logged and GoTo jumps straight to the timing footer.
                    If Not IO.Directory.Exists(SourceRep) Then
                        Me.onInfoLog("ERREUR:" & vbTab & "Le répertoire " & SourceRep & " n'existe pas !")
                        GoTo lab_Exit
                    End If
                End If

                ' A missing source stops the procedure, but a missing destination is created. If
                ' both PATH and the LIBRAIRIE lookup fail, PATH is read again and passed to
                ' MakeLibrary, and the procedure stops only if the directory still does not exist.
                If Not IO.Directory.Exists(DestRep) Then
                    ' Vérification de l'existence du répertoire dans /config/Libs
                    DestRep = P("DESTINATION").Args("LIBRAIRIE").GetString("")
                    DestRep = Config.Déclarations.CONFIG.GENERAL.Libs(DestRep)

                    ' search to create !!!
                    If Not IO.Directory.Exists(DestRep) Then
                        DestRep = P("DESTINATION").Args("PATH").GetString("")
                        ' An empty PATH is never passed to MakeLibrary, so the existence test
                        ' below fails and the error is logged.
                        If DestRep <> "" Then
                            MakeLibrary(DestRep)
                        End If

                        If Not IO.Directory.Exists(DestRep) Then
                            Me.onInfoLog("ERREUR:" & vbTab & "Le répertoire " & DestRep & " n'existe pas !")
                            GoTo lab_Exit
                        End If
                    End If
                End If
                Me.onInfoLog("NOTE:" & vbTab & "COPIE DU REPERTOIRE : " & SourceRep)
                Me.onInfoLog("NOTE:" & vbTab & "VERS LE REPERTOIRE : " & DestRep)

                If P("SELECT").Args("FICHIERS").IsInit Then
                    ' FICHIERS is a space-separated list of names. Each name is resolved with the
                    ' .selrazo extension, and names that don't exist in the source are skipped
                    ' without a log line.
                    Dim fichiers As String() = Split(P("SELECT").Args("FICHIERS").GetString(""), " ")
                    For i As Integer = 0 To fichiers.Length - 1
                        Dim SourceTab As String
                        Dim DestTab As String

                        SourceTab = Config.Fonctions.RenvoiFichier(SourceRep & "\" & fichiers(i), ".selrazo", False)
                        DestTab = Config.Fonctions.RenvoiFichier(DestRep & "\" & fichiers(i), ".selrazo", False)
                        If System.IO.File.Exists(SourceTab) Then
                            Try
                                If System.IO.File.Exists(DestTab) And Not Replace Then
                                    Me.onInfoLog("ATTENTION:" & vbTab & "Utilisez l'option REPLACE pour copier " & SourceTab)
                                    ' Continue For inside the Try moves on to the next name.
                                    ' Skipped or failed names do not stop the remaining ones.
                                    Continue For
                                End If
                                System.IO.File.Copy(SourceTab, DestTab, Replace)
                                Me.onInfoLog("NOTE:" & vbTab & "Copie de " & SourceTab & " vers " & DestTab & " réussie")
                            Catch MyEx As Exception
                                Me.onInfoLog("ERREUR:" & vbTab & "La copie de " & SourceTab & " vers " & DestTab & " a échouée")
                            End Try
                        End If
                    Next
                Else
                    ' EXTENSION defaults to "*", giving the pattern "*.*"; EXTENSION "selrazo"
                    ' gives "*.selrazo".
                    Dim Extension As String = P("SELECT").Args("EXTENSION").GetString("*")
                    Dim Dir As New System.IO.DirectoryInfo(SourceRep)
                    Dim Files() As System.IO.FileInfo = Dir.GetFiles("*." & Extension)
                    ' An empty NomRep makes the top level copy directly from SourceRep into
                    ' DestRep, and Recursive decides whether subfolders follow.
                    Me.CopieRepertoire(DestRep, SourceRep, "", "*." & Extension, Replace, Recursive)
                End If
            Else
                Me.onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc COPIE")
            End If
' Every branch falls through to lab_Exit, and both directory errors jump here too, so the footer
' closes those runs as well.
lab_Exit:
            Dim Span As TimeSpan
            Span = DateTime.Now.Subtract(Start)
            Me.onInfoLog("")
            Me.onInfoLog("NOTE:" & vbTab & "Fin de la Proc COPIE, le traitement a pris : " & m_FonctionsDivers.FormatIntervalTemps(Span))
            Me.onInfoLog("")
        End Sub

        ''' <summary>
        ''' Copies files matching Pattern from PSource\NomRep to PDest\NomRep. Each recursive call
        ''' passes the current folders as the new roots and the child's name as NomRep, so the tree
        ''' is mirrored one level at a time. For example, with PSource C:\A, an empty NomRep and a
        ''' subfolder B, the next call copies C:\A\B into PDest\B.
        ''' </summary>
        Public Sub CopieRepertoire(ByVal PDest As String, ByVal PSource As String,
                                   ByVal NomRep As String, ByVal Pattern As String, ByVal Replace As Boolean, ByVal Recursive As Boolean)
            Dim SourceRep As String
            Dim DestRep As String
            SourceRep = PSource
            DestRep = PDest

            ' An empty NomRep means the top level, where no separator or folder name is appended.
            If Not NomRep = "" Then
                SourceRep = SourceRep & "\" & NomRep
                DestRep = DestRep & "\" & NomRep
            End If

            ' The creation NOTE is logged whatever MakeLibrary returns, including when the folder
            ' already existed.
            Me.MakeLibrary(DestRep)
            Me.onInfoLog("NOTE:" & vbTab & "Création du répertoire : " & DestRep)
            Me.onInfoLog("NOTE:" & vbTab & "Copies du dossier " & SourceRep & " :")

            Dim Dir As New System.IO.DirectoryInfo(SourceRep)
            ' GetFiles lists only the top level of SourceRep; deeper levels are handled by the
            ' recursive step.
            Dim Files() As System.IO.FileInfo = Dir.GetFiles(Pattern)
            For i As Integer = 0 To Files.Length - 1
                Try
                    ' A file is copied when the target is absent or Replace is set, so the True
                    ' overwrite flag below only matters in the Replace case.
                    If Not System.IO.File.Exists(DestRep & "\" & Files(i).Name) Or Replace Then
                        System.IO.File.Copy(Files(i).FullName, DestRep & "\" & Files(i).Name, True)
                        Me.onInfoLog("        Copie du fichier : " & Files(i).Name)
                    Else
                        Me.onInfoLog("ATTENTION:" & vbTab & "Utilisez l'option REPLACE pour copier " & Files(i).Name)
                    End If
                Catch MyEx As Exception
                    ' A failure on one file is logged and the loop goes on with the next file.
                    Me.onInfoLog("ERREUR:" & vbTab & "La copie de " & Files(i).FullName & " vers " & DestRep & "\" & Files(i).Name & " a échouée")
                End Try
            Next

            If Recursive Then
                ' Subfolders are listed without Pattern, so every folder is visited and created at
                ' the destination, even when it holds no matching files.
                For Each Rep As System.IO.DirectoryInfo In Dir.GetDirectories()
                    CopieRepertoire(DestRep, SourceRep, Rep.Name, Pattern, Replace, Recursive)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns True when the directory already exists or was created, and False if
        ''' CreateDirectory throws. CreateDirectory also creates any missing parent folders.
        ''' </summary>
        Public Function MakeLibrary(ByVal Path As String) As Boolean
            ' Crée un répertoire
            Try
                If Not IO.Directory.Exists(Path) Then
                    IO.Directory.CreateDirectory(Path)
                    Return True
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

    End Class

End Namespace
