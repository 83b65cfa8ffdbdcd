' Shared helpers for validating and fixing names, turning "LIBRARY.name" references into full
' paths and back through the libraries registered in CONFIG.GENERAL, and setting up and clearing
' the Journal and numbered TEMP work folders. They also copy and delete folder trees, find unused
' file names, sort by index without touching the input, format durations and build text listings
' of procedures and functions. Path resolution depends on which library names are registered, and
' RenvoiFichier's no-dot branch needs a WORK library.
Imports System.IO

Public Module Fonctions
    ''' <summary>
    ''' Needs a backslash after the first character, or a leading "\\". Only .MSH/.SELRAZO is stripped,
    ''' so any other extension leaves a dot and fails.
    ''' </summary>
    Public Function IsValidePathMSHorSELRAZO(ByVal Path As String) As Boolean
        ' VB's string "=" treats Nothing as "", so a Nothing path is also rejected here.
        If Path = "" Then Return False
        ' A UNC path such as "\\srv\zone.msh" passes through the second test, while "zone.msh" or
        ' "\zone.msh" fails.
        If (Not (Path.IndexOf("\") > 0 Or Path.IndexOf("\\") = 0)) Then Return False
        ' A trailing backslash leaves an empty name, which is rejected on the next line.
        Dim FileName As String = Path.Substring(Path.LastIndexOf("\") + 1)
        If FileName = "" Then Return False
        FileName = FileName.ToUpper
        If FileName.EndsWith(".MSH") Or FileName.EndsWith(".SELRAZO") Then
            ' Cuts at the last dot, so "ZONE.MSH" becomes "ZONE", but "A.B.MSH" becomes "A.B" and
            ' then fails on its inner dot.
            FileName = FileName.Remove(FileName.LastIndexOf("."))
        End If
        Return IsValidNomFichier(FileName)
    End Function
    ''' <summary>
    ''' The first character must be an ASCII letter or an underscore, and later characters may also
    ''' be digits. For example, "_2A" passes and "2A" fails. An empty name returns True because the
    ''' loop never runs.
    ''' </summary>
    Public Function IsValidNomFichier(ByVal Name As String) As Boolean
        Name = Name.ToUpper
        Dim i As Integer
        For i = 0 To Name.Length - 1
            Dim t As String = Name.Substring(i, 1)
            Dim a As Integer = Asc(t)
            If (a < 65 Or a > 90) And (a <> 95) Then
                If i = 0 Then Return False
                If a < 48 Or a > 57 Then Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' Applies the same rule as IsValidNomFichier but replaces each offending character with "_"
    ''' instead of rejecting the name. The output has the same length as the input, for example
    ''' "2ab-c" becomes "_ab_c".
    ''' </summary>
    Public Function GetValideNomFichier(ByVal Name As String) As String
        Dim S As String = Name
        Name = Name.ToUpper
        Dim r As String = ""
        Dim i As Integer
        For i = 0 To Name.Length - 1
            Dim t1 As String = Name.Substring(i, 1)
            ' The check uses the uppercased copy, but the character that is kept comes from S, so
            ' allowed letters keep their original case.
            Dim t2 As String = S.Substring(i, 1)
            Dim a As Integer = Asc(t1)
            If (a < 65 Or a > 90) And (a <> 95) Then
                If i = 0 Then
                    r = r & "_"
                    ' Jumps to label x at the end of the loop body, so the original character is
                    ' not appended as well.
                    GoTo x
                End If
                If a < 48 Or a > 57 Then
                    r = r & "_"
                    GoTo x
                End If
            End If
            r = r & t2
x:
        Next
        Return r
    End Function
    ''' <summary>
    ''' Creates and registers the Journal folder, offers to clear old TEMP subfolders, then
    ''' registers a new numbered TEMP subfolder for this run.
    ''' </summary>
    Public Sub InitialisationRepertoires()
        MakeLibrary(AppRacine & "\Journal")
        CONFIG.GENERAL.Libs.Add("JOURNAL", AppRacine & "\Journal")
        ' The AppRacine\TEMP folder must already exist, because GetDirectories throws otherwise
        ' and nothing here catches it.
        Dim DI As New DirectoryInfo(AppRacine & "\TEMP")
        Dim t() As DirectoryInfo = DI.GetDirectories
        If t.Length > 5 Then
            Dim msg As MsgBoxResult = MsgBox("La librairie TEMP contient plus de 5 répertoire temporaires, voulez-vous les effacer ?", MsgBoxStyle.YesNo, "Nettoyage du disque")
            ' Deletion happens before FreeRepertoireTEMP, so after a cleanup the numbering can
            ' start again from _TEMP1.
            If msg = MsgBoxResult.Yes Then EffaceRepertoires(t)
        End If
        RepTemp = FreeRepertoireTEMP(AppRacine & "\TEMP")
        ' If either call throws, TEMP is registered as the TEMP root folder itself.
        Try
            MakeLibrary(RepTemp)
            CONFIG.GENERAL.Libs.Add("TEMP", RepTemp)
        Catch ex As Exception
            CONFIG.GENERAL.Libs.Add("TEMP", AppRacine & "\TEMP")
        End Try
    End Sub
    ''' <summary>
    ''' Each folder is deleted with all its contents. A failure is reported for that folder and the
    ''' loop moves on to the next one.
    ''' </summary>
    Private Sub EffaceRepertoires(ByVal Dir() As DirectoryInfo)
        For i = 0 To Dir.Length - 1
            Try
                Dir(i).Delete(True)
            Catch ex As Exception
                MsgBox("Le répertoire " & Dir(i).FullName & " n'a pas pu être supprimé.", MsgBoxStyle.Information, "AVERTISSEMENT")
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Returns True only when this call created the folder. It returns False both when the folder
    ''' already exists and when creation fails.
    ''' </summary>
    Public Function MakeLibrary(ByVal Path As String) As Boolean
        Try
            If Not (IO.Directory.Exists(Path)) Then
                IO.Directory.CreateDirectory(Path)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Mirrors PRacine\NomRep into PathInstall\NomRep. Files already present in the target are
    ''' kept, because the existence check runs before File.Copy despite its overwrite flag. Copy
    ''' errors are silently skipped.
    ''' </summary>
    Public Sub CopieRepertoire(ByVal PathInstall As String, ByVal PRacine As String, ByVal NomRep As String, ByVal Recursive As Boolean)
        Console.WriteLine("")
        MakeLibrary(PathInstall & "\" & NomRep)
        Console.WriteLine("Création du répertoire : " & PathInstall & "\" & NomRep)
        Console.WriteLine("")
        Console.WriteLine("Copies du dossier " & NomRep & " :")
        ' The source folder must exist, because GetFiles throws here without being caught.
        Dim Di As New DirectoryInfo(PRacine & "\" & NomRep)
        Dim t As FileInfo() = Di.GetFiles

        For i As Integer = 0 To t.Length - 1
            Try
                If Not (File.Exists(PathInstall & "\" & NomRep & "\" & t(i).Name)) Then
                    File.Copy(t(i).FullName, PathInstall & "\" & NomRep & "\" & t(i).Name, True)
                    Console.WriteLine("        Copie du fichier : " & t(i).Name)
                End If
            Catch ex As Exception
                'Pas de Console.WriteLine
            End Try
        Next
        If Recursive Then
            For Each d As DirectoryInfo In Di.GetDirectories
                ' NomRep is appended to both roots. For example, ("D:\inst","C:\src","DATA") with
                ' subfolder X recurses as ("D:\inst\DATA","C:\src\DATA","X").
                CopieRepertoire(PathInstall & "\" & NomRep, PRacine & "\" & NomRep, d.Name, Recursive)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes the files first, then the subfolders depth-first, and finally the folder itself. Any
    ''' item that cannot be removed is left in place without a message.
    ''' </summary>
    Public Sub DeleteRepertoire(ByVal PRacine As String, ByVal NomRep As String)
        Dim Di As New DirectoryInfo(PRacine & "\" & NomRep)
        Dim t As FileInfo() = Di.GetFiles

        For i As Integer = 0 To t.Length - 1
            Try
                File.Delete(t(i).FullName)
            Catch ex As Exception
                'Pas de Console.WriteLine
            End Try
        Next
        For Each d As DirectoryInfo In Di.GetDirectories
            DeleteRepertoire(PRacine & "\" & NomRep, d.Name)
        Next
        Try
            ' The non-recursive Delete only succeeds once the folder is empty, so one leftover
            ' file keeps this folder and all its parents.
            Directory.Delete(PRacine & "\" & NomRep)
        Catch ex As Exception
            'Pas de Console.WriteLine
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only when the folder existed and was deleted with all its contents.
    ''' </summary>
    Public Function RemoveLibrary(ByVal Path As String) As Boolean
        Try
            If IO.Directory.Exists(Path) Then
                IO.Directory.Delete(Path, True)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns the folder part without requiring the file to exist, for example "C:\w\zone.selrazo"
    ''' gives "C:\w".
    ''' </summary>
    Public Function GetPathFromFilename(ByVal F As String) As String
        Dim FI As New FileInfo(F)
        Return FI.Directory.FullName
    End Function
    ''' <summary>
    ''' The character rule applies only when GetNbOctetEncoding returns 1 for the configured
    ''' encoding. Otherwise any non-empty name is accepted.
    ''' </summary>
    Public Function IsValidNomVariableMMT(ByVal Name As String) As Boolean
        If Name = Nothing Then Return False
        Dim EncodingUsed As Text.Encoding = Text.Encoding.GetEncoding(CONFIG.GENERAL.EncodageSELRAZO)
        If (MyEncoding.GetNbOctetEncoding(EncodingUsed)) = 1 Then
            Name = Name.ToUpper
            Dim i As Integer
            For i = 0 To Name.Length - 1
                Dim t As String = Name.Substring(i, 1)
                Dim a As Integer = Asc(t)
                If (a < 65 Or a > 90) And (a <> 95) Then
                    If i = 0 Then Return False
                    If a < 48 Or a > 57 Then Return False
                End If
            Next
        End If
        Return True
    End Function
    ''' <summary>
    ''' A map base needs .msh, .selrazo and .msx sharing one prefix. An existing file's extension is
    ''' removed first, e.g. "C:\m\zone.selrazo" -&gt; "C:\m\zone".
    ''' </summary>
    Public Function FondCarteExist(ByVal Prefix As String) As Boolean
        If IO.File.Exists(Prefix) Then
            Prefix = Prefix.Remove(Prefix.LastIndexOf("."))
        End If
        ' All three files must exist, and the first one missing returns False.
        If Not IO.File.Exists(Prefix & ".msh") Then Return False
        If Not IO.File.Exists(Prefix & ".selrazo") Then Return False
        If Not IO.File.Exists(Prefix & ".msx") Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Applies ".selrazo" when the name carries no extension of its own.
    ''' </summary>
    Public Function RenvoiFichier(ByVal Fich As String) As String
        If Fich = Nothing Then Return Nothing
        Dim DefaultExt As String = ".selrazo"
        Return RenvoiFichier(Fich, DefaultExt)
    End Function
    ''' <summary>
    ''' With an empty default extension, no extension is added and any dotted part of the file name
    ''' is kept as it is, for example "WORK.data.txt" gives "C:\w\data.txt".
    ''' </summary>
    Public Function RenvoiPath(ByVal Chemin As String) As String
        Return RenvoiFichier(Chemin, "")
    End Function
    ''' <summary>
    ''' Resolves a name to a full path. Text before the first dot is a library name when registered,
    ''' e.g. WORK = C:\w gives "WORK.zone" -&gt; "C:\w\zone.selrazo". A name with no dot and no
    ''' backslash goes to the WORK library. A plain path is split at its last backslash.
    ''' </summary>
    Public Function RenvoiFichier(ByVal Fich As String, ByVal DefaultExt As String) As String
        If Fich = Nothing Then Return Nothing
        ' Normalises "msh" to ".msh", so both forms behave the same.
        If DefaultExt <> "" AndAlso DefaultExt.Substring(0, 1) <> "." Then DefaultExt = "." & DefaultExt
        Dim [Lib] As String
        Dim FileName As String
        Dim Ext As String
        ' A backslash only at index 0, such as "\zone", is handled by the no-backslash branch.
        If Fich.LastIndexOf("\") > 0 Then
            ' A dot before the last backslash may be a library prefix. "C:\my.dir\zone" has an
            ' unregistered prefix, so it is split as "C:\my.dir\" and "zone".
            If (Fich.IndexOf(".") > 0) And Fich.IndexOf(".") < Fich.LastIndexOf("\") Then
                [Lib] = Fich.Substring(0, Fich.IndexOf("."))
                If CONFIG.GENERAL.Libs.NomExist([Lib]) Then
                    [Lib] = CONFIG.GENERAL.Libs([Lib]) & "\"
                    FileName = Fich.Substring(Fich.IndexOf(".") + 1)
                Else
                    [Lib] = Fich.Substring(0, Fich.LastIndexOf("\") + 1)
                    FileName = Fich.Substring(Fich.LastIndexOf("\") + 1)
                End If
            Else
                [Lib] = Fich.Substring(0, Fich.LastIndexOf("\") + 1)
                FileName = Fich.Substring(Fich.LastIndexOf("\") + 1)
            End If
        Else
            If Fich.IndexOf(".") > 0 Then
                [Lib] = Fich.Substring(0, Fich.IndexOf("."))
                If CONFIG.GENERAL.Libs.NomExist([Lib]) Then
                    [Lib] = CONFIG.GENERAL.Libs([Lib]) & "\"
                End If
                FileName = Fich.Substring(Fich.IndexOf(".") + 1)
            Else
                ' With no dot and no backslash, the WORK library must be registered for this
                ' lookup.
                [Lib] = CONFIG.GENERAL.Libs("WORK") & "\"
                FileName = Fich
            End If
        End If
        ' An extension is split off only when a default exists, and it is lowercased. For example,
        ' "WORK.zone.MSH" gives the extension "msh" and the name "zone". A leading dot (IndexOf =
        ' 0) is not treated as an extension.
        If FileName.IndexOf(".") > 0 And (DefaultExt <> "") Then
            Ext = FileName.Substring(FileName.LastIndexOf(".") + 1).ToLower
            FileName = FileName.Substring(0, FileName.LastIndexOf("."))
        Else
            Ext = DefaultExt
        End If

        'Caractères interdits par Windows
        Dim chInvalides As Char() = System.IO.Path.GetInvalidFileNameChars()
        ' Only the file-name part is cleaned, not Lib. Backslash counts as an invalid name
        ' character, so "WORK.sub\zone" becomes "C:\w\sub_zone.selrazo".
        For i = 0 To chInvalides.Length - 1
            FileName = FileName.Replace(chInvalides(i), "_")
        Next
        If Ext = "" Then Return [Lib] & FileName
        If Ext.Substring(0, 1) = "." Then
            Return [Lib] & FileName & Ext
        Else
            Return [Lib] & FileName & "." & Ext
        End If
    End Function
    ''' <summary>
    ''' Reverse of RenvoiFichier. With WORK = C:\w, "C:\w\zone.selrazo" gives "WORK.zone.selrazo". A folder
    ''' that is not a registered library returns F unchanged.
    ''' </summary>
    Public Function Get_Librairie_Dot_Nom_FromFile(ByVal F As String) As String
        If F = "" Then Return ""
        ' Only the direct parent folder is looked up. "C:\w\sub\zone" is returned unchanged unless
        ' "C:\w\sub" itself is registered.
        If F.LastIndexOf("\") > 0 Then
            Dim [Lib] As String = F.Substring(0, F.LastIndexOf("\"))
            If CONFIG.GENERAL.mLibs.PathExist([Lib]) Then
                Dim LibraryName As String = CONFIG.GENERAL.mLibs.Nom([Lib])
                Dim FileName As String = F.Substring(F.LastIndexOf("\") + 1)
                Return LibraryName & "." & FileName
            Else
                Return F
            End If
        Else
            Return F
        End If
    End Function
    ''' <summary>
    ''' Probes _TEMP1, _TEMP2 and so on, and returns the first path for which Dir finds nothing. The
    ''' folder is not created here. Dir with FileAttribute.Directory also matches ordinary files, so
    ''' a file named _TEMP1 marks that number as taken too.
    ''' </summary>
    Public Function FreeRepertoireTEMP(ByVal Path As String) As String
        Dim S As String = Path & "\_TEMP"
        Dim i As Short = 1
        Dim NewPath As String = S & i
        Dim r As String = Dir(NewPath, FileAttribute.Directory)
        Do While r <> ""
            i += 1
            NewPath = S & i
            r = Dir(NewPath, FileAttribute.Directory)
        Loop
        Return NewPath
    End Function
    Public Function GetFreeFile(ByVal Path As String, ByVal Prefixe As String, ByVal Ext As String) As String
        If Ext.StartsWith(".") Then Ext = Ext.Substring(1)
        If Path.EndsWith("\") Then
            Path = Path.Substring(0, Path.Length - 1)
        End If
        ' Path may be a library name, checked after any trailing backslash is removed. A folder
        ' that does not exist gives Nothing.
        If CONFIG.GENERAL.mLibs.NomExist(Path) Then Path = CONFIG.GENERAL.mLibs(Path)
        If Not IO.Directory.Exists(Path) Then Return Nothing
        ' The pattern matches any name that starts with the prefix, such as ZONEX.selrazo. This
        ' only affects whether the unnumbered name is chosen, since the loop below compares exact
        ' names.
        Dim T() As String = IO.Directory.GetFiles(Path, Prefixe & "*." & Ext)
        ' With no match, the unnumbered name is returned. Otherwise numbering starts at 1 and the
        ' unnumbered name is never rechecked, e.g. ZONE.selrazo and ZONE1.selrazo present gives ZONE2.selrazo.
        ' The folder part is uppercased.
        If T.Length = 0 Then Return Path.ToUpper & "\" & Prefixe & "." & Ext
        Dim i As Integer = 1
        Dim Ok As Boolean
        Dim j As Integer
        Do
            Ok = True
            For j = 0 To T.Length - 1
                Dim UpFich As String = T(j).ToUpper
                ' Both sides are uppercased, so the comparison ignores case. The loop ends at the
                ' first number not found among the finite set of files.
                If UpFich = (Path.ToUpper & "\" & Prefixe.ToUpper & i.ToString & "." & Ext.ToUpper) Then
                    Ok = False
                    Exit For
                End If
            Next
            If Ok Then
                Return Path.ToUpper & "\" & Prefixe & i.ToString & "." & Ext
            End If
            i = i + 1
        Loop
    End Function
    ''' <summary>
    ''' Fills T2 with the original indices ordered by descending length, sorting a copy so Nom2 is
    ''' unchanged. Equal lengths keep their order because only a strict "&lt;" swaps. For example,
    ''' {"ab","abcd","a"} gives {1,0,2}. An empty array gives an empty T2.
    ''' </summary>
    Public Sub TriBulles2(ByVal Nom2() As String, ByRef T2() As Integer)
        Dim i2 As Integer = UBound(Nom2)
        Dim Ok2 As Boolean
        Dim Temp2(i2) As String
        ReDim T2(i2)
        Dim i As Integer
        Dim j As Integer
        Dim TT As String
        Dim TT2 As Integer
        For i = 0 To i2
            Temp2(i) = Nom2(i)
            T2(i) = i
        Next
        For i = 0 To i2
            Ok2 = True
            For j = 1 To i2
                If Len(Temp2(j - 1)) < Len(Temp2(j)) Then
                    TT = Temp2(j - 1)
                    TT2 = T2(j - 1)
                    Temp2(j - 1) = Temp2(j)
                    T2(j - 1) = T2(j)
                    Temp2(j) = TT
                    T2(j) = TT2
                    Ok2 = False
                End If
            Next
            ' Setting i to i2 ends the outer loop after a pass with no swaps.
            If Ok2 Then i = i2
        Next
    End Sub
    ''' <summary>
    ''' Same scheme in ascending order, using VB's string "&gt;" so the order follows the Option
    ''' Compare setting (binary by default). For example, {"b","a","c"} gives {1,0,2}.
    ''' </summary>
    Public Sub TriBullesAlphabetique(ByVal Nom2() As String, ByRef T2() As Integer)
        Dim i2 As Integer = UBound(Nom2)
        Dim Ok2 As Boolean
        Dim Temp2(i2) As String
        ReDim T2(i2)
        Dim i As Integer
        Dim j As Integer
        Dim TT As String
        Dim TT2 As Integer
        For i = 0 To i2
            Temp2(i) = Nom2(i)
            T2(i) = i
        Next
        For i = 0 To i2
            Ok2 = True
            For j = 1 To i2
                If Temp2(j - 1) > Temp2(j) Then
                    TT = Temp2(j - 1)
                    TT2 = T2(j - 1)
                    Temp2(j - 1) = Temp2(j)
                    T2(j - 1) = T2(j)
                    Temp2(j) = TT
                    T2(j) = TT2
                    Ok2 = False
                End If
            Next
            If Ok2 Then i = i2
        Next
    End Sub
    ''' <summary>
    ''' Deletes only the top-level files of the TEMP library. Any subfolder makes the final
    ''' non-recursive Delete fail silently. The folder must exist, because GetFiles throws
    ''' otherwise.
    ''' </summary>
    Public Sub DestructionFichiersTemporaires()
        For Each Fich As String In IO.Directory.GetFiles(CONFIG.GENERAL.mLibs("TEMP"))
            Try
                IO.File.Delete(Fich)
            Catch ex As Exception
                'Pas de console.writeline
            End Try
        Next
        Try
            IO.Directory.Delete(CONFIG.GENERAL.mLibs("TEMP"))
        Catch ex As Exception
            'Pas de console.writeline
        End Try
    End Sub
    ''' <summary>
    ''' Produces "HH:MM:SS,mmm" with hours not capped at 24. For example, 1 h 2 min 3.045 s gives
    ''' H=1, M=62-60=2, S=3723-3600-120=3 and MS=45, shown as "01:02:03,045".
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim S, M, H, MS As Int16
        Dim St, Mt, Ht, MSt As String
        H = Math.Floor(TSpan.TotalHours)
        M = Math.Floor(TSpan.TotalMinutes) - 60 * H
        S = Math.Floor(TSpan.TotalSeconds) - 3600 * H - 60 * M
        ' The L suffix makes the hour term a Long, so large hour counts do not overflow Integer
        ' arithmetic.
        MS = Math.Floor(TSpan.TotalMilliseconds) - 3600000L * H - 60000 * M - 1000 * S
        Ht = H.ToString
        Mt = M.ToString
        St = S.ToString
        MSt = MS.ToString
        If Ht.Length = 1 Then Ht = "0" & Ht
        If Mt.Length = 1 Then Mt = "0" & Mt
        If St.Length = 1 Then St = "0" & St
        If MSt.Length = 1 Then MSt = "00" & MSt
        If MSt.Length = 2 Then MSt = "0" & MSt
        Return Ht & ":" & Mt & ":" & St & "," & MSt
    End Function
    ''' <summary>
    ''' Looks the procedure up in mProcs by name and lists the Nom of each of its options, one per
    ''' tab-indented line.
    ''' </summary>
    Public Function ListeDesOptions(ByVal Procedure As String) As String
        Dim Res As String = ""
        Dim P As MyProc
        P = CONFIG.GENERAL.mProcs(Procedure)
        Dim i As Integer
        For i = 0 To P.Count - 1
            Res = Res & vbTab & P(i).Nom & vbCrLf
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Makes four passes over TabFonctions, one per category, so entries are grouped by type in the
    ''' order TabFonctions enumerates them. Entries of any other type are left out.
    ''' </summary>
    Public Function ListeFoncTab() As String
        Dim Res As String = "Fonctions Numériques" & vbCrLf
        For Each item As DictionaryEntry In TabFonctions
            Dim current As MyTabFonc = item.Value
            If current.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Numerique Then
                Res &= Space(20) & current.NomDeLaFonctionUpper & "(" & current.ParametresDeLaFonction & ") as " & current.ReturnTypeDeLaFonction & vbTab & " : " & current.DefinitionDeLaFonction & vbCrLf
            End If
        Next
        Res = Res & vbCrLf
        Res = Res & "Fonctions Statistiques" & vbCrLf
        For Each item As DictionaryEntry In TabFonctions
            Dim current As MyTabFonc = item.Value
            If current.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Statistique Then
                Res &= Space(20) & current.NomDeLaFonctionUpper & "(" & current.ParametresDeLaFonction & ") as " & current.ReturnTypeDeLaFonction & vbTab & " : " & current.DefinitionDeLaFonction & vbCrLf
            End If
        Next
        Res = Res & vbCrLf
        Res = Res & "Fonctions Dates" & vbCrLf
        For Each item As DictionaryEntry In TabFonctions
            Dim current As MyTabFonc = item.Value
            If current.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then
                Res &= Space(20) & current.NomDeLaFonctionUpper & "(" & current.ParametresDeLaFonction & ") as " & current.ReturnTypeDeLaFonction & vbTab & " : " & current.DefinitionDeLaFonction & vbCrLf
            End If
        Next
        Res = Res & vbCrLf
        Res = Res & "Fonctions Chaînes de caractères" & vbCrLf
        For Each item As DictionaryEntry In TabFonctions
            Dim current As MyTabFonc = item.Value
            If current.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then
                Res &= Space(20) & current.NomDeLaFonctionUpper & "(" & current.ParametresDeLaFonction & ") as " & current.ReturnTypeDeLaFonction & vbTab & " : " & current.DefinitionDeLaFonction & vbCrLf
            End If
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Lists one line per matrix function, with the name uppercased here rather than taken from
    ''' NomDeLaFonctionUpper.
    ''' </summary>
    Public Function ListeFoncMat() As String
        Dim Res As String = "Fonctions Matricielles" & vbCrLf
        For Each f As ClasseCONFIG.EditeurCONFIG.ClasseDefFONC In CONFIG.EDITEUR.FonctionsMatrix
            Res &= vbTab & f.NomDeLaFonction.ToUpper & "(" & f.ParametresDeLaFonction & ") as " & f.TypeDeLaFonction & vbTab & " : " & f.DefinitionDeLaFonction & vbCrLf
        Next
        Return Res
    End Function
    ''' <summary>
    ''' Lists each procedure name by index on its own tab-indented line, using an Int16 counter.
    ''' </summary>
    Public Function ListeDesProc() As String
        Dim Res As String = ""
        For i As Int16 = 0 To CONFIG.GENERAL.mProcs.Count - 1
            Res = Res & vbTab & CONFIG.GENERAL.mProcs(i).NomProc & vbCrLf
        Next
        Return Res
    End Function

End Module
