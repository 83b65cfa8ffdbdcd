Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Imports System.IO

''' <summary>
''' MyMat : MatriceDocument
''' </summary>
''' <remarks>MyMat  et ExederImport</remarks>
Public Class MyMat
    Implements IDisposable

    Dim Fs As FileStream
    Dim IsRTF As Boolean = False
    Dim FRead As StreamReader
    Dim FWrite As StreamWriter
    Private mFicSource As String
    Private mFicTemp As String
    Private mNbLignes As Integer
    Private mNbRempli As Integer
    Private mTableau() As Integer
    Private mLMin As Integer
    Private mLMax As Integer
    Private mLPos As Integer
    Private mNbRecup As Integer
    Private mNbObsPage As Integer
    Private mLignesLues As New MyStringArray
    Public HasChange As Boolean = False
    Public EncodeIN As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    ''' <summary>
    ''' PerReloaded : remplace "Reload" dans EditeurControl : Le parent connaitra le PerReloaded.FullText  et le comparera à son FullText
    ''' (par exemple dans le cas où Sruil1 veut contrôler les modifications  de Str1)
    ''' </summary>
    Public FullText As String
    Sub New(ByVal Parent As EditeurControl)
        MyBase.New()
        mLignes = New MyMatLignes
        ED = Parent
        AddHandler ED.RT.TextChanged, AddressOf mText_TextChanged
        'Creation du fichier TempPGM
        'Devrait toujours etre vide
        mNbRecup = 0
        mNbObsPage = 500
        mFicTemp = GetFreeFile("TEMP", "_TempPGM", "mat")

        ' Opening for append and closing at once leaves the temp file on disk, created empty
        ' if absent, so later FileMode.Open streams find it.
        OpenWriterToAppend()
        Me.Close()

        'open, creer initLignes
        mLignes.InitLignes("")
    End Sub

    Sub New(ByVal Parent As EditeurControl, ByVal Fichier As String)
        MyBase.New()
        mLignes = New MyMatLignes
        ED = Parent
        If Not ED Is Nothing Then
            AddHandler ED.RT.TextChanged, AddressOf mText_TextChanged
        End If
        mFicSource = Fichier
        mFicTemp = GetFreeFile("TEMP", "_TempPGM", "mat")
        System.IO.File.Copy(mFicSource, mFicTemp, True)
        mNbRecup = 0
        mNbObsPage = 500
        CalculN()
        If Not ED Is Nothing Then
            mLignes.InitLignes(FullText)
        End If


    End Sub
    ''' <summary>
    ''' Définit le nom du fichier du dataset Temporaire
    ''' </summary>
    ''' <value>fichier format dataset temporaire</value>
    ''' <returns>Nom du fichier format dataset Temporaire</returns>
    Public Property FichierTemp() As String
        Get
            Return mFicTemp
        End Get
        Set(ByVal Value As String)
            ' Changes the path only; nothing is copied or recounted.
            mFicTemp = Value
        End Set
    End Property


    ''' <summary>
    ''' Définit le nom du fichier du dataset source
    ''' </summary>
    ''' <value>fichier format dataset source</value>
    ''' <returns>Nom du fichier format dataset source</returns>
    Public Property FichierSource() As String
        Get
            Return mFicSource
        End Get
        Set(ByVal Value As String)
            mFicSource = Value
            'ouvrir mfic et le copier dans tempPgm
            mFicTemp = GetFreeFile("TEMP", "_TempPGM", "mat")
            System.IO.File.Copy(mFicSource, mFicTemp, True)
            CalculN()
            If IsRTF = True Then
                Dim rt As New RichTextBox
                Dim texte As String
                ' The RichTextBox gives the plain text of the RTF. If it cannot load the file,
                ' the raw content is used as it stands. A source that no longer exists leaves
                ' the property without initialising mLignes.
                Try
                    rt.LoadFile(mFicSource)
                Catch ex As Exception
                    If System.IO.File.Exists(mFicSource) Then
                        Dim st As New StreamReader(mFicSource)
                        Dim ligne As String
                        ligne = st.ReadToEnd
                        st.Close()
                        rt.SelectAll()
                        rt.SelectedText = ligne
                    Else
                        Exit Property
                    End If
                End Try
                texte = rt.Text
                FullText = MyMatLigne.FormatLigneShared(texte)
                ' The temp file is overwritten with the plain text, so paged reads return text
                ' lines rather than RTF markup. N is not recounted here.
                Dim Fs As New FileStream(mFicTemp, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
                Dim FW As New StreamWriter(Fs)
                FW.Write(texte)
                FW.Close()
                Fs.Close()
            End If
            mLignes.InitLignes(FullText)
        End Set

    End Property


    ''' <summary>
    ''' Définit le nombre de lignes du fichier Source
    ''' </summary>
    ''' <value>Contient le nombre de lignes du fichier Source</value>
    ''' <returns>Le nombre de lignes du fichier Source</returns>
    Public Property N() As Integer
        Get
            Return mNbLignes
        End Get
        Set(ByVal Value As Integer)
            mNbLignes = Value
        End Set
    End Property

    ''' <summary>
    ''' Nombre d'observations par page
    ''' </summary>
    Public ReadOnly Property NbObsPage() As Integer
        Get
            Return mNbObsPage
        End Get

    End Property


    Public Sub CalculN()
        ' Récupère tte les lignes du fichier de travail original ,
        ' calcul et met le curseur à 0 => Utile pour l'Editeur "complet" TEXT


        SetStream()
        SetStreamReader(EncodeIN)
        mNbLignes = 0

        FullText = FRead.ReadToEnd()
        Me.Close()
        ' Content starting with "{" is treated as RTF. FichierSource then rewrites the temp
        ' file as plain text.
        If FullText.StartsWith("{") Then
            IsRTF = True
        Else
            IsRTF = False
        End If
        ' Only LF followed by CR is merged. The count is the number of LF-separated pieces, so
        ' a trailing line break adds an empty last line and an empty file gives N = 1.
        ' Example: "a", CRLF, "b", CRLF gives 3.
        FullText = FullText.Replace(vbLf & vbCr, vbLf)
        Dim lignes() As String = FullText.Split(vbLf)
        mNbLignes = lignes.Length

        mLMin = 0
        mLMax = 0
        mNbRecup = 0
    End Sub


    Private Sub SetStream()
        Fs = New FileStream(mFicTemp, FileMode.Open, FileAccess.Read)
    End Sub
    Private Sub SetStream(ByVal FMode As FileMode)
        Fs = New FileStream(mFicTemp, FMode)
    End Sub
    Private Sub SetStream(ByVal FAccess As FileAccess, ByVal FShare As FileShare)
        Fs = New FileStream(mFicTemp, FileMode.Open, FAccess, FShare)
    End Sub
    Private Sub SetStreamReader(ByVal Enc As System.Text.Encoding)
        FRead = New StreamReader(Fs)
    End Sub
    Public Sub EffaceFichier()
        System.IO.File.Delete(mFicTemp)
    End Sub


    ''' <summary>
    ''' Text Editeur (EditeurControl)
    ''' </summary>
    Friend ED As EditeurControl

    Friend mLignes As MyMatLignes


    Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub


    ''' <summary>
    ''' Renvoi tous les caractères avant la ligne Row
    ''' </summary>
    ''' <param name="Row"></param>
    Public Function GetStringBeforeRow(ByVal Row As Integer) As String
        Dim r As String = ""
        ' The text is split on CR and each piece is followed by CRLF in the result. Row counts
        ' from 1, so a Row of 1 or less gives "" and a Row past the end gives every piece.
        Dim lignes() As String = FullText.Split(vbCr)

        For iu As Integer = 1 To Math.Min(lignes.Length, Row - 1)
            r &= lignes(iu - 1) & vbCrLf
        Next
        Return r
    End Function


    ''' <summary>
    ''' Renvoi tous la longueur avant la ligne Row
    ''' </summary>
    ''' <param name="Row"></param>
    Public Function GetLengthBeforeRow(ByVal Row As Integer) As String
        Dim s As String = GetStringBeforeRow(Row)
        ' The function is declared As String, so the length comes back as its decimal text.
        Return s.Length
    End Function

    ''' <summary>
    ''' Retourne le texte contenu dans l'objet
    ''' </summary>
    Public Function GetFullText() As String
        Return FullText
    End Function


    ''' <summary>
    ''' Line numbers start at 1. Each line goes through MyMatLigne.FormatLigneShared before
    ''' being returned. Past N, or on any error, the result is "".
    ''' </summary>
    Public Function RecupLigne(ByVal i As Integer) As String
        Try
            mNbRecup = i
            If mNbRecup > mNbLignes Then
                Return ""
            End If
            If mNbRecup < mLMin Or mNbRecup > mLMax Then PlaceLigne(mNbRecup)
            Return (MyMatLigne.FormatLigneShared(mLignesLues(mNbRecup - mLMin)))

        Catch ex As Exception
            Return ""
        End Try
    End Function


    Public Function RecupLigne() As String
        mNbRecup = mNbRecup + 1
        Return (RecupLigne(mNbRecup))
    End Function

    Public Function GetCurseurPosition() As Integer
        Return (mNbRecup)
    End Function

    Sub RecupTableauDonnees(ByRef T As MyStringArray, ByVal iDeb As Integer, ByVal Taille As Integer)
        If iDeb < 0 Then Exit Sub
        If iDeb > mNbLignes Then Exit Sub
        If Taille <= 0 Then Exit Sub
        PositionneCurseurThreadSafe(iDeb)

        For i As Integer = 0 To System.Math.Min(Taille - 1, mNbLignes - iDeb)
            T.Add(RecupLigne(iDeb + i))

        Next i
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pour ajout en fin de dataset
    ''' </summary>
    Private Sub OpenWriterToAppend()
        ' Closes any stream already held so only one handle stays on the temp file. A missing
        ' file is created. If opening fails, FWrite is left unchanged.
        Try
            If Not Fs Is Nothing Then
                Fs.Close()
                Fs = Nothing
            End If
            If System.IO.File.Exists(mFicTemp) Then
                Fs = New FileStream(mFicTemp, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)

            Else
                Fs = New FileStream(mFicTemp, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)

            End If
        Catch ex As Exception
            Exit Sub
        End Try

        FWrite = New StreamWriter(Fs)
    End Sub

    ''' <summary>
    ''' Chaine de caractère contenant une ligne du document RTF à insérer.
    ''' </summary>
    ''' <param name="St"></param>
    Sub AddRows(ByVal St As String)
        OpenWriterToAppend()
        FWrite.WriteLine(St)
        CloseWriter()
        ' N grows by the number of CR-separated pieces of St, so two lines joined by CRLF add
        ' 2. FullText is not updated.
        Dim ligs() As String = St.Split(vbCr)
        mNbLignes = mNbLignes + ligs.Length
        ' Drops any count pending from RempliBrut, so a later RempliFin only counts rows
        ' filled after this call.
        mNbRempli = 0
    End Sub

    Sub InsertRows(ByVal St As String)

    End Sub


    Sub DeleteRows()

    End Sub

    ''' <summary>
    ''' Méthode de remplissage brut , utilisée dans RexecuteTri
    ''' </summary>
    ''' <param name="St"></param>
    Public Sub RempliBrut(ByVal St As String)

        Dim l As String() = St.Split(vbLf)

        ' St is written as it is, with no line break added. The count only reaches N through
        ' RempliFin. "a", LF, "b" counts 2.
        mNbRempli = mNbRempli + l.Length
        FWrite.Write(St)
    End Sub

    ''' <summary>
    ''' Terminaison du remplissage
    ''' </summary>
    Public Sub RempliFin()

        If Not FWrite Is Nothing Then
            FWrite.Close()
        End If
        ' N is replaced by the number of lines filled since the last reset.
        mNbLignes = mNbRempli
        mNbRempli = 0

    End Sub


    Public Sub CloseWriter()
        FWrite.Close()
        Fs.Close()
    End Sub


    Public Sub Close()

        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        mLMin = 0
        mLMax = 0
        If Not Fs Is Nothing Then Fs.Close()
    End Sub


    ''' <summary>
    ''' Place le curseur à la ligne voulue (première ligne =1)
    ''' </summary>
    ''' <param name="NumLigne"></param>
    Public Sub PositionneCurseur(ByVal NumLigne As Integer)
        ' Setting the cursor one line back makes the next parameterless RecupLigne return
        ' NumLigne.
        mNbRecup = NumLigne - 1
        PlaceLigne(NumLigne)
    End Sub
    Private Sub PlaceLigne(ByVal i As Integer)
        Dim Recommence As Boolean = False
lig:
        If i > mLMax Then
            While (i > mLMax)
                'Ici il faut vérifier si le flux n'a pas encore commencé à etre lu , et dans ce cas
                'Ouvrir le flux
                On Error GoTo fin
                ' mLMax = 0 means no reader is open yet. Recommence keeps the jump to fin from
                ' reopening the reader on the next pass.
                If mLMax = 0 And Recommence = False Then GoTo fin
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                If i > mLMax Then
                    For j As Integer = 1 To mNbObsPage
                        'Lecture pure , sans stockage
                        If FRead.Peek <= -1 Then Exit For
                        FRead.ReadLine()
                    Next j
                Else
                    mLignesLues.Clear()
                    For j As Integer = 1 To mNbObsPage
                        If FRead.Peek <= -1 Then Exit For
                        mLignesLues.Add(FRead.ReadLine)
                    Next j
                    mLMax = mLMin + mLignesLues.Count - 1
                    If mLignesLues.Count = 0 Then
                        'Fin du fichier
                        FRead.Close()
                        mLMin = 0
                        mLMax = 0
                        Exit Sub
                    End If
                End If


            End While
            Exit Sub
        ElseIf i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
        Else
            Exit Sub
        End If

fin:
        SetStream(FileAccess.Read, FileShare.ReadWrite)
        SetStreamReader(EncodeIN)
        Recommence = True
        GoTo lig
    End Sub


    Public Sub PositionneCurseurThreadSafe(ByVal NumLigne As Integer)
        mNbRecup = NumLigne - 1
        PlaceLigneThreadSafe(NumLigne)
    End Sub


    Private Sub PlaceLigneThreadSafe(ByVal i As Integer)
        If Not FRead Is Nothing Then FRead.Close()
        mLMax = 0
        Dim Recommence As Boolean = False
lig:
        If i > mLMax Then
            While (i > mLMax)
                'Ici il faut vérifier si le flux n'a pas encore commencé à etre lu , et dans ce cas
                'Ouvrir le flux
                On Error GoTo fin
                If mLMax = 0 And Recommence = False Then GoTo fin
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                If i > mLMax Then
                    For j As Integer = 1 To mNbObsPage
                        'Lecture pure , sans stockage
                        If FRead.Peek <= -1 Then Exit For
                        FRead.ReadLine()
                    Next j
                Else

                    mLignesLues.Clear()
                    For j As Integer = 1 To mNbObsPage
                        If FRead.Peek <= -1 Then Exit For
                        mLignesLues.Add(FRead.ReadLine)
                    Next j
                    mLMax = mLMin + mLignesLues.Count - 1
                    If mLignesLues.Count = 0 Then
                        'Fin du fichier
                        FRead.Close()
                        mLMin = 0
                        mLMax = 0
                        Exit Sub
                    End If
                End If


            End While
            Exit Sub
        ElseIf i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
        Else
            Exit Sub
        End If

fin:
        SetStream(FileAccess.Read, FileShare.ReadWrite)
        SetStreamReader(EncodeIN)
        Recommence = True
        GoTo lig
    End Sub


    Public Shared Function Open() As MyMat

        Dim x As New Librairies.OpenFile
        x.Filter = LANGMESSAGES.GetStringByNumber("Filtre.10")
        Dim d As DialogResult = x.ShowDialog

        If d = DialogResult.OK Then
            Return MyMat.Open(x.FileName)
        End If
        Return Nothing
    End Function

    Public Shared Function Open(ByVal Fichier As String) As MyMat

        ' Built without a parent editor.
        Dim x As New MyMat(Nothing, Fichier)
        If x.N > 0 Then
            Return x
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Sauvegarde du text dans le fichier temporaire
    ''' </summary>
    Public Sub SaveTemp()
        ' The temp file is rewritten from FullText, so rows appended with AddRows since
        ' FullText was last loaded are replaced.
        Dim Fs As New FileStream(mFicTemp, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
        Dim FW As New StreamWriter(Fs)
        FW.Write(FullText)
        FW.Close()
        Fs.Close()
        'Mettre à jour lignes 
        mNbRecup = 0
        mLMin = 0
        mLMax = 0

        ' Line breaks are normalised after the write, so the file keeps its own line breaks.
        ' The count follows the same LF rule as CalculN.
        FullText = FullText.Replace(vbLf & vbCr, vbLf)
        Dim lignes() As String = FullText.Split(vbLf)
        mNbLignes = lignes.Length

    End Sub

    ''' <summary>
    ''' Si le flux a été modifié, demande si l'on veut sauvegarder la matrice
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Releases any reader still open on the temp file before SaveTemp rewrites it and it
        ' is copied.
        Me.Close()
        If Me.HasChange Then
            ' Nothing is saved unless HasChange is set and the user answers Yes. The temp file
            ' is not deleted here; EffaceFichier does that.
            If LANGMESSAGES.GetOuiNon("Editeur.1") = DialogResult.Yes Then
                Me.SaveTemp()
                ' An existing source is overwritten without another question. Otherwise a name
                ' is asked for, and cancelling leaves the changes only in the temp file.
                If System.IO.File.Exists(mFicSource) Then
                    System.IO.File.Copy(mFicTemp, mFicSource, True)
                Else
                    Dim x As New Librairies.SaveFile()
                    x.Filter = LANGMESSAGES.GetStringByNumber("Filtre.10")


                    Dim d As DialogResult = x.ShowDialog

                    If d = DialogResult.OK Then
                        mFicSource = x.FileName
                        System.IO.File.Copy(mFicTemp, mFicSource, True)
                    End If

                End If

            End If
        End If

    End Sub
End Class
