Imports System.IO

Public Module Fonctions

#Region "Fonctions et procedures de fichiers"

    ''' <summary>
    ''' Accepts only a full (rooted) path. Only the file name part is checked, after .MSH or .SELRAZO
    ''' is removed. Any other extension leaves a dot in the name, and IsValidNomFichier rejects it.
    ''' </summary>
    Function IsValidePathMSHorSELRAZO(ByVal Path As String) As Boolean


        If Path = "" Then Return False
        If Not System.IO.Path.IsPathRooted(Path) Then Return False

        ' On vide le chemin

        Dim Nom As String = System.IO.Path.GetFileName(Path)

        If Nom = "" Then Return False

        Nom = Nom.ToUpper

        If Nom.EndsWith(".MSH") Or Nom.EndsWith(".SELRAZO") Then Nom = System.IO.Path.GetFileNameWithoutExtension(Nom)

        Return IsValidNomFichier(Nom)

    End Function

    ''' <summary>
    ''' Allowed: A to Z in either case, "_", and digits anywhere but the first position. Asc gives
    ''' the ANSI code, so accented letters, spaces and dots fail. An empty name passes because the
    ''' loop never runs.
    ''' </summary>
    Function IsValidNomFichier(ByVal Name As String) As Boolean

        Name = Name.ToUpper

        Dim i As Integer
        Dim Car As String

        Dim AGE As Integer

        For i = 0 To Name.Length - 1 Step 1

            Car = Name.Substring(i, 1)

            AGE = Asc(Car)

            If (AGE < 65 Or AGE > 90) And Not AGE = 95 Then
                ' ce n'est pas une lettre de A à Z
                ' ou le caractère de soulignement

                ' est-ce que c'est le car 0

                If i = 0 Then
                    ' le premier caractère ne peut être un chiffre
                    Return False
                Else
                    ' on peut accepter tout chiffre en 2eme caractère
                    If AGE < 48 Or AGE > 57 Then

                        Return False

                    End If

                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Same rule as IsValidNomFichier, but repairs instead of rejecting. Characters are tested in
    ''' upper case, but the original-case character is kept, so "3d-x" gives "_3d_x".
    ''' </summary>
    Function GetValideNomFichier(ByVal Name As String) As String

        Dim pName As String = Name

        Name = Name.ToUpper

        Dim i As Integer
        Dim Car As String
        Dim CarSource As String

        Dim AGE As Integer

        GetValideNomFichier = ""

        For i = 0 To Name.Length - 1 Step 1

            Car = Name.Substring(i, 1)
            CarSource = pName.Substring(i, 1)

            AGE = Asc(Car)

            If (AGE < 65 Or AGE > 90) And Not AGE = 95 Then
                ' ce n'est pas une lettre de A à Z
                ' ou le caractère de soulignement

                ' est-ce que c'est le car 0

                If i = 0 Then
                    ' le premier caractère ne peut être un chiffre
                    GetValideNomFichier += "_"
                    ' A leading digit is kept behind the added "_". Any other leading invalid
                    ' character becomes a single "_".
                    If Not (AGE < 48 Or AGE > 57) Then GetValideNomFichier += CarSource
                Else
                    ' on peut accepter tout chiffre en 2eme caractère
                    If AGE < 48 Or AGE > 57 Then

                        GetValideNomFichier += "_"

                    Else
                        GetValideNomFichier += CarSource
                    End If
                End If
            Else
                GetValideNomFichier += CarSource
            End If


        Next

    End Function

    ''' <summary>
    ''' Old TEMP subfolders are cleared before the free _TEMPn name is chosen, so numbering can
    ''' start again at _TEMP1.
    ''' </summary>
    Public Sub InitialisationRepertoires()

        ' Teste que le repertoire Temp n'en contient pas plus de 5
        ' sinon on les efface tous
        '--------------------------
        MakeLibrary(System.IO.Path.Combine(AppRacine, "Journal"))
        CONFIG.GENERAL.Libs.Add("JOURNAL", System.IO.Path.Combine(AppRacine, "Journal"))

        Dim RepTemp As DirectoryInfo = New DirectoryInfo(System.IO.Path.Combine(AppRacine, "Temp"))

        Dim TabDir() As DirectoryInfo
        TabDir = RepTemp.GetDirectories

        If TabDir.Length > 5 Then
            If LANGMESSAGES.GetOuiNon("Config.18") = DialogResult.Yes Then
                EffaceRepertoires(TabDir)
            End If

        End If

        Déclarations.RepTemp = FreeRepertoireTEMP(System.IO.Path.Combine(AppRacine, "Temp"))
        Try
            MakeLibrary(Déclarations.RepTemp)
            CONFIG.GENERAL.Libs.Add("TEMP", Déclarations.RepTemp)
        Catch ex As Exception
            ' If creating or registering the session folder fails, the TEMP library points at the
            ' root TEMP folder instead.
            CONFIG.GENERAL.Libs.Add("TEMP", System.IO.Path.Combine(AppRacine, "Temp"))
        End Try


    End Sub


    ''' <summary>
    ''' One folder that cannot be deleted only raises a warning, and the remaining folders are still
    ''' tried.
    ''' </summary>
    Private Sub EffaceRepertoires(ByVal Dir() As DirectoryInfo)

        Dim I As Integer
        For I = 0 To Dir.Length - 1 Step 1
            Try
                Dir(I).Delete(True)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Config.19", "DOSSIER", Dir(I).FullName)
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the folder was created by this call. An existing folder and a failure
    ''' both return False.
    ''' </summary>
    Public Function MakeLibrary(ByVal Path As String) As Boolean
        Try
            If Not Directory.Exists(Path) Then
                Directory.CreateDirectory(Path)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Existing target files are never overwritten, even though File.Copy is given True. Errors on
    ''' single files are ignored without a message. With Recursive set, the subfolder tree is copied
    ''' under PathInstall\NomRep.
    ''' </summary>
    Public Sub CopieRepertoire(ByVal PathInstall As String, ByVal PRacine As String, ByVal NomRep As String, ByVal Recursive As Boolean)
        Dim TabFich() As System.IO.FileInfo
        Dim fichier As Integer
        Dim DInfo As System.IO.DirectoryInfo

        Console.WriteLine("")
        MakeLibrary(PathInstall & "\" & NomRep)
        Console.WriteLine("Création du répertoire : " & PathInstall & "\" & NomRep)

        Console.WriteLine("")
        Console.WriteLine("Copies du dossier " & NomRep & " :")

        Dim fichiers As New DirectoryInfo(PRacine & "\" & NomRep)
        TabFich = fichiers.GetFiles
        For fichier = 0 To TabFich.Length - 1
            Try
                ' On teste que le fichier n'existe pas s'il existe 
                If Not File.Exists(PathInstall & "\" & NomRep & "\" & TabFich(fichier).Name) Then
                    File.Copy(TabFich(fichier).FullName, PathInstall & "\" & NomRep & "\" & TabFich(fichier).Name, True)
                    Console.WriteLine("        Copie du fichier : " & TabFich(fichier).Name)
                End If
            Catch ex As Exception
            End Try
        Next

        If Recursive Then
            For Each DInfo In fichiers.GetDirectories
                CopieRepertoire(PathInstall & "\" & NomRep, PRacine & "\" & NomRep, DInfo.Name, Recursive)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Files are deleted first, then subfolders, then the folder itself. The last Directory.Delete
    ''' is not recursive, so the folder stays if anything inside could not be deleted, and no error
    ''' is reported.
    ''' </summary>
    Public Sub DeleteRepertoire(ByVal PRacine As String, ByVal NomRep As String)
        Dim TabFich() As System.IO.FileInfo
        Dim fichiers As New DirectoryInfo(PRacine & "\" & NomRep)
        Dim fichier As Integer
        Dim DInfo As System.IO.DirectoryInfo
        TabFich = fichiers.GetFiles
        For fichier = 0 To TabFich.Length - 1
            Try
                File.Delete(TabFich(fichier).FullName)
            Catch ex As Exception
            End Try
        Next
        For Each DInfo In fichiers.GetDirectories
            DeleteRepertoire(PRacine & "\" & NomRep, DInfo.Name)
        Next

        Try
            Directory.Delete(PRacine & "\" & NomRep)
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Returns True only if the folder existed and its whole tree was deleted.
    ''' </summary>
    Public Function RemoveLibrary(ByVal Path As String) As Boolean
        Try
            If Directory.Exists(Path) Then
                Directory.Delete(Path, True)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try

    End Function

    Function IsValidNomVariableMMT(ByVal Name As String) As Boolean

        ' For strings, "= Nothing" is also true for "", so an empty name returns False.
        If Name = Nothing Then Return False

        Dim Encodage As Text.Encoding = Text.Encoding.GetEncoding(CONFIG.GENERAL.EncodageSELRAZO)

        ' The character check runs only for single-byte encodings. With a multi-byte encoding, any
        ' non-empty name is accepted.
        If MyEncoding.GetNbOctetEncoding(Encodage) = 1 Then

            Name = Name.ToUpper

            Dim i As Integer
            Dim Car As String

            Dim AGE As Integer

            For i = 0 To Name.Length - 1 Step 1

                Car = Name.Substring(i, 1)

                AGE = Asc(Car)


                If (AGE < 65 Or AGE > 90) And Not AGE = 95 Then
                    ' ce n'est pas une lettre de A à Z
                    ' ou le caractère de soulignement

                    ' est-ce que c'est le car 0

                    If i = 0 Then
                        ' le premier caractère ne peut être un chiffre
                        Return False
                    Else
                        ' on peut accepter tout chiffre en 2eme caractère
                        If AGE < 48 Or AGE > 57 Then

                            Return False

                        End If

                    End If

                End If

            Next

        End If

        Return True

    End Function


    ''' <summary>
    ''' Takes a prefix or an existing file. "C:\x\carte.selrazo" is cut to "C:\x\carte", and all three
    ''' of carte.msh, carte.selrazo and carte.msx must exist.
    ''' </summary>
    Public Function FondCarteExist(ByVal Prefix As String) As Boolean

        If File.Exists(Prefix) Then
            Prefix = Prefix.Remove(Prefix.LastIndexOf("."))
        End If
        If Not File.Exists(Prefix & ".msh") Then Return False
        If Not File.Exists(Prefix & ".selrazo") Then Return False
        If Not File.Exists(Prefix & ".msx") Then Return False

        Return True
    End Function


    Public Function RenvoiPath(ByVal CheminOrName As String) As String

        If CONFIG.GENERAL.Libs.NomExist(CheminOrName) Then
            Return CONFIG.GENERAL.Libs.Item(CheminOrName)
        Else
            Return RenvoiFichier(CheminOrName, "", False)
        End If

    End Function

    Public Function RenvoiFichierValide(ByVal Fich As String, Optional ByVal DefaultExt As String = ".selrazo") As String

        If Fich = vbNullString Then Return vbNullString

        Return RenvoiFichier(Fich, DefaultExt, True)

    End Function


    ''' <summary>
    ''' Turns "LIB.name", "LIB.sub\name", "C:\dir\name.ext" or a bare "name" into a full path. A
    ''' bare name goes to the WORK library. Example: "WORK.table" gives the WORK folder +
    ''' "\table.selrazo".
    ''' </summary>
    Public Function RenvoiFichier(ByVal Fich As String, Optional ByVal DefaultExt As String = ".selrazo", Optional ByVal IsTableSelrazo As Boolean = False) As String

        ' Si le fichier est vide : on renvoie un vbnullstring
        '----------------------------------------------------

        If Fich = Nothing Then Return vbNullString

        ' Si le DefaultExt n'est pas une chaine vide et qu'il ne commence pas par un point : on rajoute le point.
        '--------------------------------------------------------------------------------------------------------

        If DefaultExt <> "" AndAlso DefaultExt.Substring(0, 1) <> "." Then
            DefaultExt = "." & DefaultExt
        End If

        Dim Car() As Char

        ' Cherche si un chemin a été donnée
        ' Si le lastindexof = 0 alors le seul "\" "present est le :\ du disque
        '-------------------------------------------------------------------------------------------------------
        Dim i As Integer
        Dim Path As String = vbNullString
        Dim NomFich As String
        Dim Ext As String


        ' An index above 0 is required, so a separator at position 0 alone does not count as a
        ' path.
        If Fich.LastIndexOf(System.IO.Path.DirectorySeparatorChar) > 0 Then 'The directory Separator Char depends on the platform : VB NET If windows \ if Unix /

            ' Y'a un chemin et un nomfichier

            ' On cherche si c'est un nom de librairie
            If Fich.IndexOf(".") > 0 And Fich.IndexOf(".") < Fich.LastIndexOf(System.IO.Path.DirectorySeparatorChar) Then

                Path = Fich.Substring(0, Fich.IndexOf("."))

                ' An unknown prefix is no library: the dot belongs to a folder name, and the path
                ' is split at its last separator as a plain path is.
                If CONFIG.GENERAL.Libs.NomExist(Path) Then
                    Path = CONFIG.GENERAL.Libs.Item(Path) & System.IO.Path.DirectorySeparatorChar
                    NomFich = Fich.Substring(Fich.IndexOf(".") + 1)
                Else
                    Path = System.IO.Path.GetDirectoryName(Fich) & System.IO.Path.DirectorySeparatorChar
                    NomFich = System.IO.Path.GetFileName(Fich)
                End If

            Else

                Path = System.IO.Path.GetDirectoryName(Fich) & System.IO.Path.DirectorySeparatorChar
                NomFich = System.IO.Path.GetFileName(Fich)

            End If

        ElseIf Fich.IndexOf(".") > 0 Then

            ' Y'a un nom de librairie et un nom de fichier
            '---------------------------------------------

            Path = Fich.Substring(0, Fich.IndexOf("."))

            If CONFIG.GENERAL.Libs.NomExist(Path) Then
                Path = CONFIG.GENERAL.Libs.Item(Path) & System.IO.Path.DirectorySeparatorChar
            End If

            NomFich = Fich.Substring(Fich.IndexOf(".") + 1)

        Else

            ' C'est seulement un nomfichier
            '------------------------------

            Path = CONFIG.GENERAL.Libs("WORK") & System.IO.Path.DirectorySeparatorChar
            NomFich = Fich

        End If

        ' on capte l'extension
        '----------------------

        If NomFich.IndexOf(".") > 0 And DefaultExt <> "" Then

            Ext = NomFich.Substring(NomFich.LastIndexOf(".") + 1).ToLower
            NomFich = NomFich.Substring(0, NomFich.LastIndexOf("."))
        Else
            Ext = DefaultExt
        End If


        ' on passe tous les caractères non autorisés dans les noms de fichiers
        '----------------------------------------------------------------------

        Car = System.IO.Path.GetInvalidFileNameChars

        For i = 0 To Car.Length - 1
            ' Separators are invalid file name characters, so "LIB.sub\x" ends up as the file
            ' "sub_x" directly in the library folder.
            NomFich = NomFich.Replace(Car(i), "_")
        Next

        If Ext = "" Then
            Return System.IO.Path.Combine(Path, NomFich)
        ElseIf Ext.Substring(0, 1) = "." Then
            If IsTableSelrazo Then
                ' Only the name part is made table-safe. The folder and the extension are not
                ' changed.
                Return System.IO.Path.Combine(Path, GetValideNomFichier(NomFich) & Ext)
            Else
                Return System.IO.Path.Combine(Path, NomFich & Ext)
            End If
        Else
            If IsTableSelrazo Then
                Return System.IO.Path.Combine(Path, GetValideNomFichier(NomFich) & "." & Ext)
            Else
                Return System.IO.Path.Combine(Path, NomFich & "." & Ext)
            End If

        End If

    End Function


    ' Transforme un chemin de fichier en "libraire.nomfich.ext"

    Public Function Get_Librairie_Dot_Nom_FromFile(ByVal F As String) As String

        If F = "" Then Return ""

        Dim Path As String
        Dim Nom As String

        ' Si on ne trouve pas base alors on renvoie F
        '----------------------------------------------

        Dim Base As String

        If F.LastIndexOf(IO.Path.DirectorySeparatorChar) > 0 Then

            Path = IO.Path.GetDirectoryName(F)

            If CONFIG.GENERAL.mLibs.PathExist(Path) Then
                Base = CONFIG.GENERAL.mLibs.Nom(Path)
                Nom = IO.Path.GetFileName(F)
                'on concat
                Return Base & "." & Nom
            Else
                Return F
            End If

        Else
            Return F
        End If

    End Function

    'public function qui renvoi le path complet mais sans l'extension
    Public Function GetFullPathWithOutExtension(ByVal F As String) As String

        Dim Path As String
        'déclaration d'une variable nom qui correspondra à un chemin complet de fichier sans extension
        Dim nom_sanext As String

        Path = IO.Path.GetDirectoryName(F)
        'Recupere le nom de fichier dans le chemin F
        nom_sanext = IO.Path.GetFileNameWithoutExtension(F)
        'on concat
        Return System.IO.Path.Combine(Path, nom_sanext)

    End Function

    ''' <summary>
    ''' Only .SELRAZO and .MSH are removed, in any case. Other extensions are kept.
    ''' </summary>
    Public Function Get_Librairie_Dot_Nom_FromFileWithOutExtension(ByVal F As String) As String
        If F = "" Then Return ""

        Dim Path As String

        Dim Nom As String

        ' Si on ne trouve pas base alors on renvoie F
        '----------------------------------------------

        Dim Base As String

        If F.LastIndexOf(IO.Path.DirectorySeparatorChar) > 0 Then

            Path = IO.Path.GetDirectoryName(F)

            If CONFIG.GENERAL.mLibs.PathExist(Path) Then
                Base = CONFIG.GENERAL.mLibs.Nom(Path)
                Nom = IO.Path.GetFileName(F)
                If F.ToUpper.EndsWith(".SELRAZO") Or F.ToUpper.EndsWith(".MSH") Then Nom = IO.Path.GetFileNameWithoutExtension(F)
                'on concat
                Return Base & "." & Nom
            Else
                If F.ToUpper.EndsWith(".SELRAZO") Or F.ToUpper.EndsWith(".MSH") Then F = F.Substring(0, F.LastIndexOf("."))
                Return F
            End If

        Else
            If F.ToUpper.EndsWith(".SELRAZO") Or F.ToUpper.EndsWith(".MSH") Then F = F.Substring(0, F.LastIndexOf("."))
            Return F
        End If

    End Function
    ''' <summary>
    ''' Returns the first missing _TEMP1, _TEMP2, ... under Path but does not create it.
    ''' </summary>
    Public Function FreeRepertoireTEMP(ByVal Path As String) As String

        Dim StrBt As String
        Dim Nom As String
        Dim i As Short = 1

        StrBt = System.IO.Path.Combine(Path, "_TEMP")

        Nom = StrBt & i

        While Directory.Exists(Nom)
            i += 1
            Nom = StrBt & i
        End While

        Return Nom

    End Function

    ''' <summary>
    ''' Path may be a library name, and a trailing separator is removed before the lookup. Returns
    ''' Nothing if the folder is missing. Example: with RES.txt and RES1.txt present, Prefixe "RES"
    ''' and Ext "txt" give "&lt;PATH&gt;\RES2.txt". The folder part is kept as given (Linux paths are case-sensitive).
    ''' </summary>
    Public Function GetFreeFile(ByVal Path As String, ByVal Prefixe As String, ByVal Ext As String) As String


        If Ext.StartsWith(".") Then
            Ext = Ext.Substring(1)
        End If
        If Path.EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            Path = Path.Substring(0, Path.Length - 1)
        End If

        If CONFIG.GENERAL.mLibs.NomExist(Path) Then
            Path = CONFIG.GENERAL.mLibs(Path)
        End If

        If Not Directory.Exists(Path) Then Return Nothing

        Dim SC() As String
        SC = Directory.GetFiles(Path, Prefixe & "*." & Ext)

        ' The unnumbered Prefixe.Ext is returned only when no file matches Prefixe*.Ext. Otherwise
        ' numbering starts at 1.
        If SC.Length = 0 Then Return System.IO.Path.Combine(Path, Prefixe & "." & Ext)

        Dim I As Integer = 1
        Dim Vrai As Boolean

        While True

            Vrai = True
            Dim j As Integer
            For j = 0 To SC.Length - 1
                ' Both sides are uppercased, so the comparison ignores case.
                If SC(j).ToUpper = System.IO.Path.Combine(Path.ToUpper, Prefixe.ToUpper & I.ToString & "." & Ext.ToUpper) Then
                    Vrai = False
                    Exit For
                End If
            Next

            If Vrai Then Return System.IO.Path.Combine(Path, Prefixe & I.ToString & "." & Ext)
            I += 1
        End While


    End Function

    ''' <summary>
    ''' Nom2 is not changed. T2 receives the original indices ordered by decreasing length. Example:
    ''' {"a","ccc","bb"} gives T2 = {1,2,0}. Equal lengths keep their order because the test is
    ''' strict.
    ''' </summary>
    Public Sub TriBulles2(ByVal Nom2() As String, ByRef T2() As Integer)

        Dim i, j As Integer

        Dim Max As Integer = UBound(Nom2)
        Dim TempNom As String
        Dim Temp2 As Integer
        Dim Trouve As Boolean
        Dim Tna() As String = New String(Max) {}

        ReDim T2(Max)

        For i = 0 To Max
            Tna(i) = Nom2(i)
            T2(i) = i
        Next

        For i = 0 To Max
            Trouve = True
            For j = 1 To Max
                If Len(Tna(j - 1)) < Len(Tna(j)) Then
                    TempNom = Tna(j - 1)
                    Temp2 = T2(j - 1)
                    Tna(j - 1) = Tna(j)
                    Tna(j) = TempNom
                    T2(j - 1) = T2(j)
                    T2(j) = Temp2
                    Trouve = False
                End If
            Next
            If Trouve Then
                ' A pass with no swap means the list is sorted. Setting i to Max ends the outer
                ' loop.
                i = Max
            End If
        Next
    End Sub


    ''' <summary>
    ''' Ascending version of TriBulles2. The "&gt;" comparison follows the module's Option Compare
    ''' setting.
    ''' </summary>
    Public Sub TriBullesAlphabetique(ByVal Nom2() As String, ByRef T2() As Integer)

        Dim i, j As Integer

        Dim Max As Integer = UBound(Nom2)
        Dim TempNom As String
        Dim Temp2 As Integer
        Dim Trouve As Boolean
        Dim Tna() As String = New String(Max) {}

        ReDim T2(Max)

        For i = 0 To Max
            Tna(i) = Nom2(i)
            T2(i) = i
        Next

        For i = 0 To Max
            Trouve = True
            For j = 1 To Max
                If Tna(j - 1) > Tna(j) Then

                    TempNom = Tna(j - 1)
                    Temp2 = T2(j - 1)
                    Tna(j - 1) = Tna(j)
                    Tna(j) = TempNom
                    T2(j - 1) = T2(j)
                    T2(j) = Temp2
                    Trouve = False
                End If
            Next
            If Trouve Then
                i = Max
            End If
        Next
    End Sub

#End Region

#Region "Divers"
    ' INFO : 28/07/2002 : Routine de destruction des fichiers et dossier temporaires
    '----------------------------------------------------------------------------------------

    Public Sub DestructionFichiersTemporaires()

        ' Only files directly in TEMP are deleted. The non-recursive Directory.Delete leaves the
        ' folder in place, without an error, if subfolders remain.
        Dim FT As String

        For Each FT In Directory.GetFiles(CONFIG.GENERAL.mLibs("TEMP"))
            Try
                File.Delete(FT)
            Catch ex As Exception
            End Try
        Next
        Try
            Directory.Delete(CONFIG.GENERAL.mLibs("TEMP"))
        Catch ex As Exception
        End Try

    End Sub

    ' RETOURNE LA VALEUR FORMATE DE TEMPSECOULE
    ' COMME DANS MSTIME
    '---------------------------------------------

    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String

        Dim TEMP_HH As Short
        Dim TEMP_MN As Short
        Dim TEMP_SS As Short
        Dim TEMP_MS As Short

        ' Each unit is the floored total minus the larger units. Example: 1 h 2 min 3.045 s gives
        ' "01:02:03,045". Hours take more than two digits when needed.
        TEMP_HH = Math.Floor(TSpan.TotalHours)
        TEMP_MN = Math.Floor(TSpan.TotalMinutes) - 60 * TEMP_HH
        TEMP_SS = Math.Floor(TSpan.TotalSeconds) - 3600 * TEMP_HH - 60 * TEMP_MN
        TEMP_MS = Math.Floor(TSpan.TotalMilliseconds) - 3600000L * TEMP_HH - 60000 * TEMP_MN - 1000 * TEMP_SS

        Dim ST_HH As String = TEMP_HH.ToString
        Dim ST_MN As String = TEMP_MN.ToString
        Dim ST_SS As String = TEMP_SS.ToString
        Dim ST_MS As String = TEMP_MS.ToString

        If ST_HH.Length = 1 Then ST_HH = "0" & ST_HH
        If ST_MN.Length = 1 Then ST_MN = "0" & ST_MN
        If ST_SS.Length = 1 Then ST_SS = "0" & ST_SS
        If ST_MS.Length = 1 Then ST_MS = "00" & ST_MS
        If ST_MS.Length = 2 Then ST_MS = "0" & ST_MS

        Return ST_HH & ":" & ST_MN & ":" & ST_SS & "," & ST_MS

    End Function

    ' Renvoi la liste des options d'une procédure passée en argument
    '---------------------------------------------------------------

    Public Function ListeDesOptions(ByVal Procedure As String) As String
        Dim Options As String = ""

        Dim P As MyProc

        P = CONFIG.GENERAL.mProcs(Procedure)

        Dim i As Integer

        For i = 0 To P.Count - 1
            Options = Options & vbTab & P(i).Nom & vbCrLf
        Next

        Return Options

    End Function

    ''' <summary>
    ''' Makes four passes over TabFonctions, one per category. Functions of any other type are not
    ''' listed. The order within a group follows the table's enumeration order.
    ''' </summary>
    Public Function ListeFoncTab() As String

        Dim Options As String = "Fonctions Numériques" & vbCrLf

        Dim LdE As DictionaryEntry
        Dim MTF As MyTabFonc

        For Each LdE In TabFonctions
            MTF = CType(LdE.Value, MyTabFonc)
            If MTF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Numerique Then
                Options = Options & Space(20) & MTF.NomDeLaFonctionUpper & "(" & MTF.ParametresDeLaFonction & ") as " & MTF.ReturnTypeDeLaFonction & vbTab & " : " & MTF.DefinitionDeLaFonction & vbCrLf
            End If
        Next

        Options += vbCrLf

        Options += "Fonctions Statistiques" & vbCrLf

        For Each LdE In TabFonctions
            MTF = CType(LdE.Value, MyTabFonc)
            If MTF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Statistique Then
                Options = Options & Space(20) & MTF.NomDeLaFonctionUpper & "(" & MTF.ParametresDeLaFonction & ") as " & MTF.ReturnTypeDeLaFonction & vbTab & " : " & MTF.DefinitionDeLaFonction & vbCrLf
            End If
        Next

        Options += vbCrLf

        Options += "Fonctions Dates" & vbCrLf

        For Each LdE In TabFonctions
            MTF = CType(LdE.Value, MyTabFonc)
            If MTF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then
                Options = Options & Space(20) & MTF.NomDeLaFonctionUpper & "(" & MTF.ParametresDeLaFonction & ") as " & MTF.ReturnTypeDeLaFonction & vbTab & " : " & MTF.DefinitionDeLaFonction & vbCrLf
            End If
        Next

        Options += vbCrLf

        Options += "Fonctions Chaînes de caractères" & vbCrLf

        For Each LdE In TabFonctions
            MTF = CType(LdE.Value, MyTabFonc)
            If MTF.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then
                Options = Options & Space(20) & MTF.NomDeLaFonctionUpper & "(" & MTF.ParametresDeLaFonction & ") as " & MTF.ReturnTypeDeLaFonction & vbTab & " : " & MTF.DefinitionDeLaFonction & vbCrLf
            End If
        Next

        Return Options

    End Function


    Public Function ListeFoncMat() As String

        Dim Options As String = "Fonctions Matricielles" & vbCrLf

        Dim FONC As Configuration.MyDefFONC
        For Each FONC In CONFIG.EDITEUR.FonctionsMatrix
            Options = Options & vbTab & FONC.NomDeLaFonction.ToUpper & "(" & FONC.ParametresDeLaFonction & ") as " & FONC.TypeDeLaFonction & vbTab & " : " & FONC.DefinitionDeLaFonction & vbCrLf
        Next

        Return Options

    End Function

    Public Function ListeDesProc() As String

        ' Renvoie tous les noms de procédures possibles
        '------------------------------------------------

        Dim Options As String = ""
        Dim i As Short

        For i = 0 To CONFIG.GENERAL.mProcs.Count - 1
            Options = Options & vbTab & CONFIG.GENERAL.mProcs.Item(i).NomProc & vbCrLf
        Next

        Return Options

    End Function

#End Region

End Module
