' Wraps a line-based text file for 1-based random reading by pages, and for appending to it.
' Opening or setting the file counts its lines through CalculN. RecupLigne serves lines from an
' in-memory page held in mLignesLues and bounded by mLMin..mLMax. When the requested line lies
' outside that window, PlaceLigne reads the file forward page by page, keeps only the page that
' holds the line, and reopens the file from the start to go backward. Bulk filling goes through
' RempliBrut on a shared writer and ends with RempliFin, which sets the line count; AddRow instead
' opens and closes the file on each call.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
''' <summary>
''' Formats du log
''' </summary>
Public Class MyLog
    Dim Fs As FileStream
    Dim FRead As StreamReader
    Dim FWrite As StreamWriter
    Private mFic As String
    Private mNbLignes As Integer
    ''' <summary>
    ''' Lines written by RempliBrut since the last RempliFin or AddRow; it becomes N only when
    ''' RempliFin runs.
    ''' </summary>
    Private mNbRempli As Integer
    Private mTableau() As Integer
    ''' <summary>
    ''' First and last 1-based line numbers held in mLignesLues; mLMax = 0 means no page is loaded,
    ''' which PlaceLigne takes as the cue to open the file.
    ''' </summary>
    Private mLMin As Integer
    Private mLMax As Integer
    Private mLPos As Integer
    ''' <summary>
    ''' Number of the last line requested; the parameterless RecupLigne reads the line after it.
    ''' </summary>
    Private mNbRecup As Integer
    ''' <summary>
    ''' Page size in lines: how many lines are skipped or cached per step when moving through the
    ''' file.
    ''' </summary>
    Private mNbObsPage As Integer
    Private mLignesLues As New MyStringArray
    Public EncodeIN As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    Sub New()
        mNbRecup = 0
        mNbObsPage = 500
    End Sub

    Sub New(ByVal Fichier As String)
        mFic = Fichier
        mNbRecup = 0
        mNbObsPage = 500
        ' Counts lines at once so N is valid right after construction; the file must exist,
        ' because CalculN opens it with FileMode.Open.
        CalculN()


    End Sub
    ''' <summary>
    ''' Définit le nom du fichier du dataset
    ''' </summary>
    ''' <value>Fichier format Log</value>
    ''' <returns>Nom du fichier format log</returns>
    Public Property Fichier() As String
        Get
            Return mFic
        End Get
        Set(ByVal Value As String)
            mFic = Value
            ' Changing the file recounts its lines and resets the window, so old page bounds never
            ' apply to the new file.
            CalculN()
        End Set
    End Property


    ''' <summary>
    ''' Définit le nombre de lignes du fichier Log
    ''' </summary>
    ''' <value>Contient le nombre de lignes du fichier Log </value>
    ''' <returns>Le nombre de lignes du fichier Log</returns>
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


    Public Function RecupLigne(ByVal i As Integer) As String
        Try
            mNbRecup = i
            ' Past the last line the result is the empty string; any exception while positioning
            ' or indexing also ends in the empty string returned below.
            If mNbRecup > mNbLignes Then
                Return ""
            End If
            ' Only a line outside the cached page causes the file to be read; for i = 1203 with
            ' page 1001..1500 loaded, the value comes straight from index 202.
            If mNbRecup < mLMin Or mNbRecup > mLMax Then PlaceLigne(mNbRecup)
            Return (mLignesLues(mNbRecup - mLMin))

        Catch ex As Exception

        End Try
        Return ""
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
        ' Restarts reading from the top of the file, whatever page was loaded before.
        PositionneCurseurThreadSafe(iDeb)
        For i As Integer = 0 To System.Math.Min(Taille - 1, mNbLignes - iDeb)
            T.Add(RecupLigne(iDeb + i))
        Next i
        ' Closing releases the reader and resets the window, so the next read reopens the file.
        Me.Close()
    End Sub


    Private Sub OpenWriterToAppend()
        Try
            If Not Fs Is Nothing Then
                Fs.Close()
                Fs = Nothing
            End If

            ' Append mode with ReadWrite sharing lets readers keep the same file open while it
            ' grows; if opening fails, no new writer is created.
            Fs = New FileStream(mFic, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)


        Catch ex As Exception
            Exit Sub
        End Try

        FWrite = New StreamWriter(Fs)
    End Sub

    ''' <summary>
    ''' Chaine de caractère contenant le document RTF à insérer
    ''' </summary>
    ''' <param name="St"></param>
    Sub AddRow(ByVal St As String)


        Dim F As System.IO.FileStream

        ' Appends when the file exists and creates it otherwise; both the writer and the stream
        ' are closed before returning.
        If System.IO.File.Exists(mFic) Then
            F = New FileStream(mFic, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
        Else
            F = New FileStream(mFic, FileMode.Create, FileAccess.ReadWrite, FileShare.ReadWrite)
        End If
        Dim FW As New StreamWriter(F)
        FW.WriteLine(St)

        FW.Close()
        F.Close()
        ' The count grows by the number of pieces of St, one for a single-line string, so N
        ' follows the appended text without a recount.
        Dim ligs() As String = St.Split(vbCrLf)
        mNbLignes = mNbLignes + ligs.Length
        mNbRempli = 0
    End Sub


    ''' <summary>
    ''' Renvoie une copie de ce log, renommée
    ''' </summary>
    Public Function GetCopieLogToAdd() As MyLog
        Dim FicTemp As String
        Dim myl As MyLog

        FicTemp = Selrazo.Config.GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "_temp", "log")
        myl = New MyLog(FicTemp)

        ' Each line is written raw and then followed by a line break; the copy's writer stays open
        ' after the loop, and its line count is set only when RempliFin is called on it.
        For iu As Integer = 1 To Me.N
            myl.RempliBrut(Me.RecupLigne(iu))
            myl.FWrite.WriteLine()
        Next
        Return myl
    End Function

    ''' <summary>
    ''' Méthode de remplissage brut , utilisée dans RexecuteTri
    ''' </summary>
    ''' <param name="St"></param>
    Public Sub RempliBrut(ByVal St As String)
        ' A string with k line feeds counts as k + 1 lines, so "a" & vbLf & "b" adds 2.
        Dim l As String() = St.Split(vbLf)
        mNbRempli = mNbRempli + l.Length
        ' The writer is opened on the first call and shared by later calls until RempliFin closes
        ' it.
        If FWrite Is Nothing Then OpenWriterToAppend()
        FWrite.Write(St)
    End Sub
    ''' <summary>
    ''' Terminaison du remplissage
    ''' </summary>
    Public Sub RempliFin()
        If Not FWrite Is Nothing Then
            FWrite.Close()
        End If
        ' N is replaced, not increased, by the lines filled since the last reset.
        mNbLignes = mNbRempli
        mNbRempli = 0
    End Sub


    Sub Close()

        ' Errors are ignored so that Close can run when no reader was ever opened.
        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        mLMin = 0
        mLMax = 0
        If Not Fs Is Nothing Then Fs.Close()
    End Sub

    Public Sub CalculN()

        SetStream()
        SetStreamReader(EncodeIN)
        mNbLignes = 0
        ' Reads the whole file once to count its lines; Peek returning -1 marks the end.
        While FRead.Peek > -1
            FRead.ReadLine()

            mNbLignes += 1
        End While
        Fs.Close()
        mLMin = 0
        mLMax = 0

        mNbRecup = 0
    End Sub
    Private Sub SetStream()
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read)
    End Sub
    Private Sub SetStream(ByVal FMode As FileMode)
        Fs = New FileStream(mFic, FMode)
    End Sub
    Private Sub SetStream(ByVal FAccess As FileAccess, ByVal FShare As FileShare)
        Fs = New FileStream(mFic, FileMode.Open, FAccess, FShare)
    End Sub
    Private Sub SetStreamReader(ByVal Enc As System.Text.Encoding)
        FRead = New StreamReader(Fs)
    End Sub
    Public Sub EffaceFichier()
        System.IO.File.Delete(mFic)
    End Sub

    ''' <summary>
    ''' Place le curseur à la ligne voulue (première ligne =1)
    ''' </summary>
    ''' <param name="NumLigne"></param>
    Public Sub PositionneCurseur(ByVal NumLigne As Integer)
        ' The cursor is set one before the target so that the next parameterless RecupLigne
        ' returns line NumLigne.
        mNbRecup = NumLigne - 1
        PlaceLigne(NumLigne)
    End Sub
    Private Sub PlaceLigne(ByVal i As Integer)
        Dim Recommence As Boolean = False
lig:
        ' Forward target: walk page by page. With 500 lines per page, nothing loaded and i = 1203,
        ' mLMax = 0 sends control to fin to open the file; pages 1..500 and 501..1000 are then
        ' skipped, and 1001..1500 is read into mLignesLues.
        If i > mLMax Then
            While (i > mLMax)
                'Ici il faut vérifier si le flux n'a pas encore commencé à etre lu , et dans ce cas
                'Ouvrir le flux
                On Error GoTo fin
                If mLMax = 0 And Recommence = False Then GoTo fin
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                ' Pages before the one holding i are read and discarded, so only one page is kept
                ' in memory.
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
                    ' A short last page shrinks mLMax to the last line actually read.
                    mLMax = mLMin + mLignesLues.Count - 1
                    ' An empty page means i lies past the end of the file, so the reader is closed
                    ' and the window emptied.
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

' Any error during the walk also lands here; the file is reopened and the walk restarts from the
' first page.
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

    Public Shared Function Open() As MyLog


        Dim x As New Librairies.OpenFile
        ' Returns Nothing when the dialog is cancelled.
        x.Filter = LANGMESSAGES.GetStringByNumber("Filtre.13")
        Dim d As DialogResult = x.ShowDialog

        If d = DialogResult.OK Then
            Return MyLog.Open(x.FileName)
        End If
        Return Nothing
    End Function

    Public Shared Function Open(ByVal Fichier As String) As MyLog
        Dim x As New MyLog(Fichier)
        ' An empty file yields Nothing rather than a log with no lines.
        If x.N > 0 Then
            Return x
        Else
            Return Nothing
        End If

    End Function

End Class
