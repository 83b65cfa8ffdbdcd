' Reads and writes a paged table file whose text goes through Parseur.Cryptage.Crypt_old and
' DeCrypt_old. The first line is a header holding the variable definitions, a creation date, a
' user field and the records-per-page count. Each later line is one page of records joined by
' mSepLigne, with fields joined by the encoded mSepVar. Writing runs InitTab, then a Rempli*
' method per record, then RempliFin. Reading starts by setting Fichier, which counts records and
' loads the header into mVariables; records are then fetched through PlaceLigne, which holds one
' page in memory and only reads forward.
Imports System.Text
Imports System.IO

Public Class ClasseTable_old
    Private Fs As FileStream
    Private FRead As StreamReader
    Private FWrite As TextWriter

    Private mFic As String


    ''' <summary>
    ''' Column definitions, filled from the header by InitRecupElem or replaced by a clone in
    ''' InitTab and VarAttributs.
    ''' </summary>
    Public mVariables As New Selrazo.Parseur.MyVariables_old
    ''' <summary>
    ''' Record count, set by CalculN when reading and by RempliFin when writing.
    ''' </summary>
    Private mNbLignes As Integer
    Public NbPages As Integer
    Private mTableau() As Integer
    ''' <summary>
    ''' mLMin and mLMax are the 1-based numbers of the first and last records held in mLignesLues;
    ''' both at 0 means no page is loaded, and the next PlaceLigne then reopens the file.
    ''' </summary>
    Private mLMin As Integer
    Private mLMax As Integer
    Private mPage As Integer
    Private mLPos As Integer
    '--------- Variables de lecture de ligne
    Private mLignesLues() As String
    '--------- Variables de lecture de Page
    Private mLDecrypt() As String
    '--------- Variables de creation de fichier
    Private mChaineStock As StringBuilder
    ''' <summary>
    ''' Cursor on the last record returned; the parameterless RecupLigne and RecupLigneBrute return
    ''' the record after it.
    ''' </summary>
    Private mNbRecup As Integer
    Private mNbRempli As Integer
    '--------- Variable de nombre d'enregistrement max par page
    Private mNb_Obs_Par_Pages As Integer
    '-------- Variable de date de fichier
    Private mDateFic As Double
    Private mUser As String
    '-------- Variables de separateur de variable dans l'enregistrement
    Private mSepVar As String = "§"
    ''' <summary>
    ''' Computed once from the default "§". The three-argument constructor changes mSepVar but
    ''' leaves this field as it is; Cell, CellSansClose and RempliTab use this field, while CellCol
    ''' encodes mSepVar afresh.
    ''' </summary>
    Private mSepVarCrypt As String = Parseur.Cryptage.Crypt_old(mSepVar)
    '-------- Variable de separateur de ligne dans l'enregistrement
    Private mSepLigne As String = Chr(252)
    '-------- Variables de separateur d'attributs des variables dans l'enregistrement
    Private mSepAttr As String = "!"
    Private mSepAttrCrypt As String = Parseur.Cryptage.Crypt_old("!")
    '-------- Constante de longueur de ligne maxi
    Private Const mMaxLonL As Integer = 10000
    ''' <summary>
    ''' Number of records held in mChaineStock for the page being built; reaching one more than
    ''' mNb_Obs_Par_Pages flushes the page.
    ''' </summary>
    Private mNb_Lignes_Stockées As Integer


    ''' <summary>
    ''' InfoLog carries error and warning text; AffichePanel carries progress text, and every call
    ''' here uses panel 0.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)

    '******************************************************************
    '******************************************************************
    '
    ' INSTRUCTIONS D INTERCONNEXION :
    '
    '******************************************************************
    '******************************************************************


    Public Sub New(ByVal SepVar As String, ByVal SepAttr As String, ByVal SepLigne As String)
        ' A page size of -1 means not yet known; RecupPremiereLigne, InitTab(Vars) or NbObsParPage
        ' set the real value.
        mSepVar = SepVar
        mSepAttr = SepAttr
        mSepLigne = SepLigne
        mNbRecup = 0
        mNb_Obs_Par_Pages = -1
    End Sub

    Public Sub New()
        mNbRecup = 0
        mNb_Obs_Par_Pages = -1
    End Sub

    '******************************************************************
    '******************************************************************
    '
    ' PROPRIETES :
    '
    '******************************************************************
    '******************************************************************
    Public Property Fichier() As String
        Get
            Return mFic
        End Get
        Set(ByVal Value As String)
            ' Only an existing file is scanned. An InvalidCastException, such as a failed
            ' conversion of a header field in RecupPremiereLigne, is logged with its own message;
            ' any other failure is reported as a table without observations.
            mFic = Value
            If IO.File.Exists(Value) Then
                CalculN()
                Try
                    InitRecupElem()
                Catch ex2 As InvalidCastException
                    RaiseEvent InfoLog(ex2.Message)
                Catch ex As Exception
                    RaiseEvent InfoLog("ATTENTION: La table " & Value & " ne contient pas d'observations")
                End Try
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stores the path without counting records or reading the header, for files about to be
    ''' created.
    ''' </summary>
    Public WriteOnly Property FichierSansCalcul() As String
        Set(ByVal Value As String)
            mFic = Value
        End Set
    End Property

    Public Property NbObsParPage() As Integer
        Get
            Return mNb_Obs_Par_Pages
        End Get
        Set(ByVal Value As Integer)
            mNb_Obs_Par_Pages = Value
        End Set
    End Property
    Public Property N() As Integer
        Get
            Return mNbLignes
        End Get
        Set(ByVal Value As Integer)
            mNbLignes = Value
        End Set
    End Property
    Public ReadOnly Property P() As Integer
        Get
            Return mVariables.Count
        End Get
    End Property
    ''' <summary>
    ''' j is 1-based; an out-of-range index is swallowed and yields Nothing.
    ''' </summary>
    Default Public ReadOnly Property NomVar(ByVal j As Integer) As String
        Get
            Try
                NomVar = mVariables(j - 1).Nom
            Catch ex As Exception
            End Try

        End Get
    End Property
    Public ReadOnly Property TypeVar(ByVal j As Integer) As String
        Get
            Try
                TypeVar = mVariables(j - 1).mType.ToString
            Catch ex As Exception
            End Try

        End Get
    End Property

    Public ReadOnly Property FormatVar(ByVal Nom As String) As String
        Get
            ' Unknown names fall through and return Nothing, as in LabelVar.
            If mVariables.VariableExiste(Nom) Then
                Return mVariables.Variable(Nom).mFormat
            End If
        End Get
    End Property

    Public ReadOnly Property LabelVar(ByVal Nom As String) As String
        Get
            If mVariables.VariableExiste(Nom) Then
                Return mVariables.Variable(Nom).Label
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the 1-based position of V, compared in upper case against the stored names, or 0
    ''' when V is absent or Nothing.
    ''' </summary>
    Public ReadOnly Property IndiceVar(ByVal V As String) As Integer
        Get
            Try
                Dim i As Integer
                For i = 0 To mVariables.Count - 1
                    If mVariables.Item(i).Nom = V.ToUpper Then
                        Return i + 1
                    End If
                Next i
                Return 0

            Catch ex As Exception
                Return 0

            End Try

        End Get

    End Property

    Public Function CellCol(ByVal NomCol As String, ByVal NumLigne As Integer) As String
        Dim NumCol As Integer
        Dim Var As Selrazo.Parseur.MyVariable_old
        Dim Ligne() As String

        ' Returns the text "Erreur" rather than throwing when the column is unknown.
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return "Erreur"
        End If

        NumCol = mVariables.IndiceVariable(NomCol)

        Call PlaceLigne(NumLigne)

        ' The raw record is split on the encoded separator and only the chosen field is decoded.
        ' Character fields lose their quotes before decoding, and types other than N and C return
        ' Nothing; the reader is left open.
        Ligne = mLignesLues(NumLigne - mLMin).Split(CChar(Parseur.Cryptage.Crypt_old(mSepVar)))
        Var = mVariables.Variable(NomCol)

        If (Var.mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.N) Then
            CellCol = Parseur.Cryptage.DeCrypt_old(Ligne(NumCol))

        ElseIf Var.mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.C Then
            CellCol = Parseur.Cryptage.DeCrypt_old(Ligne(NumCol).Replace("'", ""))

        End If

    End Function

    Public Function MinVar(ByVal NomCol As String) As String

        Dim NumCol As Integer
        Dim Var As Selrazo.Parseur.MyVariable_old
        Dim L As Integer
        Dim Ligne() As String
        Dim Min As String
        Dim Val As String

        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return Nothing
        End If

        NumCol = mVariables.IndiceVariable(NomCol)
        Var = mVariables.Variable(NomCol)

        ' Scans every record through RecupLigne, so the reader is left on the last page. Fields
        ' equal to "," are the missing-value marker that RempliTab writes for non-numeric entries,
        ' and they are skipped.
        For L = 1 To mNbLignes

            Ligne = Split(RecupLigne(L), mSepVar)
            Val = Ligne(NumCol)

            If Val <> "," Then
                If Min Is Nothing Then
                    Min = Val

                Else
                    ' Character columns compare as strings and all others as Double: for "10" and
                    ' "9", a C column gives "10" and a numeric column gives "9". Nothing is
                    ' returned when every value is missing or the table is empty.
                    If Var.mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.C Then
                        If Val < Min Then
                            Min = Val
                        End If

                    Else
                        If CType(Val, Double) < CType(Min, Double) Then
                            Min = Val
                        End If

                    End If

                End If

            End If

        Next

        Return Min

    End Function

    Public Function MaxVar(ByVal NomCol As String) As String

        Dim NumCol As Integer
        Dim Var As Selrazo.Parseur.MyVariable_old
        Dim L As Integer
        Dim Ligne() As String
        Dim Max As String
        Dim Val As String

        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return Nothing
        End If

        NumCol = mVariables.IndiceVariable(NomCol)
        Var = mVariables.Variable(NomCol)

        ' Same scan as MinVar, with the comparisons reversed.
        For L = 1 To mNbLignes
            Ligne = Split(RecupLigne(L), mSepVar)
            Val = Ligne(NumCol)
            If Val <> "," Then
                If Max Is Nothing Then
                    Max = Format(Val)

                Else
                    If Var.mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.C Then
                        If Val > Max Then
                            Max = Val
                        End If

                    Else
                        If CType(Val, Double) > CDbl(Max) Then
                            Max = Val
                        End If

                    End If

                End If

            End If

        Next
        Return Max

    End Function


    Public Function Cell(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String

        Dim Ligne() As String

        ' NumCol is 1-based; only the upper bound is checked.
        If NumCol - 1 >= mVariables.Count Then
            RaiseEvent InfoLog("La table ne contient que " & mVariables.Count.ToString & " colonnes")
            Return "Erreur"
        End If

        Call PlaceLigne(NumLigne)

        Ligne = mLignesLues(NumLigne - mLMin).Split(CChar(mSepVarCrypt))

        ' An empty numeric field comes back as "0"; character fields have their quotes removed
        ' after decoding; any other type gives "".
        If Selrazo.Parseur.MyVariable.IsTypeNumeric(mVariables(NumCol - 1).mType) Then
            If Ligne(NumCol - 1) = "" Then
                Cell = "0"
            Else
                Cell = Parseur.Cryptage.DeCrypt_old(Ligne(NumCol - 1))
            End If

        ElseIf mVariables(NumCol - 1).mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.C Then
            Cell = Parseur.Cryptage.DeCrypt_old(Ligne(NumCol - 1)).Replace("'", "")

        Else
            Cell = ""

        End If

        ' Closing after each call means the next Cell reopens the file and reads forward from the
        ' first page. CellSansClose keeps the page loaded, so successive reads on the same page
        ' need no file access.
        Call CloseTable()

    End Function
    Public Function CellSansClose(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String

        Dim Ligne() As String

        If NumCol - 1 >= mVariables.Count Then
            RaiseEvent InfoLog("La table ne contient que " & mVariables.Count.ToString & " colonnes")
            Return "Erreur"
        End If

        Call PlaceLigne(NumLigne)
        Ligne = mLignesLues(NumLigne - mLMin).Split(CChar(mSepVarCrypt))

        ' Unlike Cell, an empty numeric field is passed to DeCrypt_old instead of being turned
        ' into "0".
        If Selrazo.Parseur.MyVariable.IsTypeNumeric(mVariables(NumCol - 1).mType) Then
            Return Parseur.Cryptage.DeCrypt_old(Ligne(NumCol - 1))

        ElseIf mVariables(NumCol - 1).mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.C Then
            Return Parseur.Cryptage.DeCrypt_old(Ligne(NumCol - 1)).Replace("'", "")

        Else
            Return ""

        End If

    End Function
    '******************************************************************
    '******************************************************************
    '
    ' FUNCTIONS ET SUBS :
    '
    '******************************************************************
    '******************************************************************

    Public Function CellF(ByVal i As Integer) As String
        ' Both overloads delegate to RecupLigne; the parameterless one asks for record 0.
        Return Me.RecupLigne(i)
    End Function

    Public Function CellF() As String
        Return RecupLigne(0)
    End Function

    ''' <summary>
    ''' Builds the "§"-joined list of column formats, with a single space for an empty format, then
    ''' drops the final separator and all quotes: formats '8.2' and empty give "8.2§ ".
    ''' </summary>
    Public Function RecupFormatStr() As String

        Dim St As New StringBuilder
        Dim i As Integer
        Dim V As Parseur.MyVariable_old
        For i = 0 To mVariables.Count - 1
            V = mVariables(i)
            If V.mFormat = "" Then
                St.Append(" §")
            Else
                St.Append(V.mFormat)
                St.Append("§")
            End If

        Next

        Return St.Remove(St.Length - 1, 1).ToString.Replace("'", "")
    End Function

    Public Function RecupLigne(ByVal i As Integer) As String
        Try
            ' Setting the cursor here makes the next parameterless RecupLigne return record i + 1.
            mNbRecup = i
            If mNbRecup <= mNbLignes Then
                ' PlaceLigne is only needed when i lies outside the loaded page.
                If mNbRecup < mLMin Or mNbRecup > mLMax Then
                    Call PlaceLigne(mNbRecup)
                End If
                ' The whole stored record, separators included, goes through DeCrypt_old and loses
                ' its quotes, so callers split the result on "§". A record past N, or any
                ' exception, gives Nothing.
                RecupLigne = Replace(Parseur.Cryptage.DeCrypt_old(mLignesLues(mNbRecup - mLMin)), "'", "")
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Function RecupLigne() As String
        Try
            ' Advances the cursor, so repeated calls walk the table in order from 1 after Fichier,
            ' or from the record set by PositionneCurseur.
            mNbRecup += 1
            If mNbRecup <= mNbLignes Then
                If mNbRecup < mLMin Or mNbRecup > mLMax Then
                    Call PlaceLigne(mNbRecup)
                End If
                RecupLigne = Replace(Parseur.Cryptage.DeCrypt_old(mLignesLues(mNbRecup - mLMin)), "'", "")
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the record exactly as stored, without DeCrypt_old, so it can be copied into another
    ''' table with RempliBrutCryptee.
    ''' </summary>
    Public Function RecupLigneBrute(ByVal i As Integer) As String
        Try
            mNbRecup = i
            If mNbRecup <= mNbLignes Then
                If mNbRecup < mLMin Or mNbRecup > mLMax Then
                    Call PlaceLigne(mNbRecup)
                End If
                RecupLigneBrute = mLignesLues(mNbRecup - mLMin)
            End If
        Catch ex As Exception
        End Try
    End Function
    Public Function RecupLigneBrute() As String
        Try
            mNbRecup += 1
            If mNbRecup <= mNbLignes Then
                If mNbRecup < mLMin Or mNbRecup > mLMax Then
                    Call PlaceLigne(mNbRecup)
                End If
                RecupLigneBrute = mLignesLues(mNbRecup - mLMin)
            End If
        Catch ex As Exception
        End Try
    End Function


    Public Sub RecupTableauDonnees(ByRef T(,) As String, ByVal iDeb As Integer, ByVal Taille As Integer)

        Dim j As Integer
        Dim Ligne() As String
        Dim i As Integer

        ' T is left untouched when the start is negative or past N, the size is not positive, or
        ' no columns are defined.
        If iDeb < 0 Then
            Exit Sub
        End If
        If iDeb > mNbLignes Then
            Exit Sub
        End If
        If Taille <= 0 Then
            Exit Sub
        End If
        If mVariables.Count = 0 Then
            Exit Sub
        End If
        ' The block is clipped to the records left: with N = 100, iDeb = 95 and Taille = 10, only
        ' 6 rows are read.
        If mNbLignes - iDeb + 1 < Taille Then
            Taille = mNbLignes - iDeb + 1
        End If

        ' Forces a read from the start of the file before the block is fetched.
        Call PositionneCurseurThreadSafe(iDeb)

        ' Column 0 holds the record number and columns 1 to Count hold the fields; fields beyond
        ' Count are dropped.
        ReDim T(Taille - 1, mVariables.Count)

        For i = 0 To Taille - 1
            T(i, 0) = CStr(iDeb + i)
            Ligne = RecupLigne(iDeb + i).Split("§"c)
            For j = 0 To Ligne.Length - 1
                If j < mVariables.Count Then
                    T(i, j + 1) = Ligne(j)
                End If
            Next
        Next

        Call CloseTable()

    End Sub
    Public Function VarAttributs(ByVal Vars As Parseur.MyVariables) As Object

        ' Replaces the definitions with a clone of Vars; nothing is returned.
        mVariables = CType(Vars.Clone, Parseur.MyVariables_old)

    End Function

    ''' <summary>
    ''' LVar is a whitespace-separated list. NotInVar receives the names that VariableExiste does
    ''' not find, upper-cased and space-separated; with no columns defined, LVar is returned
    ''' unchanged.
    ''' </summary>
    Public Sub IsVarInTab(ByVal LVar As String, ByRef NotInVar As String)
        If mVariables.Count = 0 Then
            NotInVar = LVar
        Else
            NotInVar = ""
            Dim Var() As String = LVar.Trim.Split()
            Dim b As Boolean
            Dim i As Integer
            Dim j As Integer

            For i = 0 To UBound(Var)
                b = False
                For j = 0 To mVariables.Count - 1
                    If mVariables.VariableExiste(Var(i)) Then
                        b = True
                        Exit For
                    End If
                Next
                If Not b Then
                    NotInVar = NotInVar & Var(i).ToUpper & " "
                End If

            Next

            NotInVar = Trim(NotInVar)
        End If


    End Sub

    '*****                     RENAME DES VARIABLES                    *****

    Public Sub RenameVars(ByVal OldVars As ArrayList, ByVal NewVars As ArrayList)
        Dim Tmp As ClasseTable_old
        Dim i As Integer
        Dim L As Integer

        ' Nothing is renamed unless both lists have the same length; names missing from the table
        ' are skipped.
        If OldVars.Count <> NewVars.Count Then
            Exit Sub
        Else

            For i = 0 To OldVars.Count - 1
                If mVariables.VariableExiste(CStr(OldVars(i))) Then
                    mVariables.Variable(CStr(OldVars(i))).Nom = CStr(NewVars(i)).ToUpper
                End If

            Next

            ' The file is rewritten through a temporary table: a new header is built from the
            ' renamed definitions, then each record is copied as stored, since only the header
            ' holds names.
            Tmp = New ClasseTable_old
            Tmp.Fichier = Config.Fonctions.RenvoiFichier("TEMP._Rename", ".selrazo", False)
            Tmp.InitTab(mVariables)

            For L = 1 To Me.N
                Tmp.RempliBrutCryptee(Me.RecupLigneBrute(L))
            Next

            Tmp.RempliFin()
            Me.CloseTable()

            ' A failed copy is dropped silently, leaving the old header on disk while mVariables
            ' already holds the new names.
            Try
                IO.File.Copy(Tmp.Fichier, Me.Fichier, True)
                IO.File.Delete(Tmp.Fichier)
            Catch ex2 As Exception

            End Try

        End If

    End Sub

    Public Sub PositionneCurseur(ByVal NumLigne As Integer)
        ' Sets the cursor one before NumLigne so that the next parameterless RecupLigne returns
        ' NumLigne.
        mNbRecup = NumLigne - 1
        Call PlaceLigne(NumLigne)
    End Sub

    Public Sub CloseTable()
        ' Errors are ignored, so closing a reader that was never opened raises nothing. Resetting
        ' the window forces the next PlaceLigne to reopen the file.
        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        mLMin = 0
        mLMax = 0
    End Sub

    Public Sub CalculN()

        Dim L As String
        Dim L1() As String

        ' Skips the header, then adds up the number of mSepLigne-separated records on each page
        ' line: two pages of 200 and 37 records give N = 237 and raise NbPages by 2.
        FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))

        L = FRead.ReadLine
        mNbLignes = 0
        Try

            ' The loop ends when ReadLine returns Nothing at end of file and the Split call on it
            ' throws; the empty Catch absorbs that. A header with no pages leaves N at 0.
            Do While Not IsNothing(L)
                L = FRead.ReadLine
                L1 = L.Split(CChar(mSepLigne))
                mNbLignes = mNbLignes + L1.Length()
                NbPages += 1
                RaiseEvent AffichePanel(0, "Calcul du nombre de lignes " & mNbLignes)
            Loop
        Catch ex As Exception

        Finally
            FRead.Close()
            mLMin = 0
            mLMax = 0
            mNbRecup = 0
        End Try

    End Sub

    Public Sub InitRecupElem()

        Dim L As String

        Dim L1() As String
        Dim i As Integer
        Dim L2() As String
        Dim Var As Parseur.MyVariable_old

        mVariables.Clear()

        ' RecupPremiereLigne also loads the date, user and page size from the header.
        L = RecupPremiereLigne()
        L1 = Split(L, mSepVar)

        ' Each definition is split on mSepAttr into the attributes InitTab writes (name, type,
        ' length, position, quoted format, quoted label) and handed to SetParams.
        For i = 1 To UBound(L1) + 1
            'Appel du with pour remplir la classe de definition des variables

            L2 = L1(i - 1).Split(CChar(mSepAttr))
            Var = New Parseur.MyVariable_old()
            Var.SetParams(L2)

            mVariables.Add(Var)

        Next
        mNbRecup = 0

    End Sub

    Public Function RecupAttribut() As Parseur.MyVariables_old

        Try
            ' Loads the definitions lazily and turns any failure into an InvalidCastException
            ' naming the file; the caller receives a clone.
            If mVariables.Count = 0 Then
                InitRecupElem()
            End If

            Return CType(mVariables.Clone, Parseur.MyVariables_old)

        Catch ex As Exception
            Throw New InvalidCastException("ERREUR :" & vbTab & mFic & " n'est pas une table Cynorel valide")

        End Try

    End Function

    Public Sub InitTab(ByVal Vars As Parseur.MyVariables_old)

        Dim S As String
        Dim N As Integer

        Dim i As Integer
        Dim V As Parseur.MyVariable_old

        mVariables = CType(Vars.Clone, Parseur.MyVariables_old)
        ' The page size comes from the column count: 10 columns give Int(199.9) + 1 = 200 records
        ' per page. Vars must hold at least one variable, because a zero count makes CInt
        ' overflow.
        mNb_Obs_Par_Pages = CInt(Int(CDbl(1999) / mVariables.Count) + 1)

        Call CloseTable()

        ' An existing file is deleted first because CreateNew fails when the path exists. If
        ' creation still fails, the error is logged and no writer is created.
        Try
            System.IO.File.Delete(mFic)
        Catch ex2 As Exception
            onInfolog("ERREUR:" & vbTab & ex2.Message)
        End Try

        Try
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try
        FWrite = New StreamWriter(Fs, Encoding.GetEncoding("iso-8859-1"))

        N = 1

        'introduction dans la variable S de l'ensemble des élements des variables :
        For i = 0 To mVariables.Count - 1

            V = mVariables(i)

            ' Only kept, not dropped, variables go into the header, with format and label wrapped
            ' in quotes that readers later strip.
            If V.IsKeep And Not V.IsDrop Then
                If N = 1 Then
                    S = V.Nom & mSepAttr & V.mType.ToString & mSepAttr & V.Longueur.ToString & mSepAttr & V.Position.ToString & mSepAttr & "'" & V.mFormat & "'" & mSepAttr & "'" & V.Label & "'"
                End If
                If N > 1 Then
                    S = S & mSepVar & V.Nom & mSepAttr & V.mType.ToString & mSepAttr & V.Longueur.ToString & mSepAttr & V.Position.ToString & mSepAttr & "'" & V.mFormat & "'" & mSepAttr & "'" & V.Label & "'"
                End If
                N = N + 1
            End If

        Next

        ' The header fields, joined by mSepLigne, are the encoded definitions, the encoded
        ' creation time as an OLE Automation date, a single space in the user slot, and the
        ' encoded page size. RecupPremiereLigne reads them back in that order.
        FWrite.WriteLine(Parseur.Cryptage.Crypt_old(S) & mSepLigne & Parseur.Cryptage.Crypt_old(CStr(Now.ToOADate)) & mSepLigne & " " & mSepLigne & Parseur.Cryptage.Crypt_old(CStr(mNb_Obs_Par_Pages)))
        mChaineStock = New StringBuilder

        mNbRempli = 0

    End Sub

    ''' <summary>
    ''' Writes the given string unchanged as the header and leaves the page size as it is, so it
    ''' must be set first, for example through NbObsParPage. With the constructor's -1, the flush
    ''' test never matches, and all records stay buffered until RempliFin writes them as one page
    ''' line.
    ''' </summary>
    Public Sub InitTab(ByVal PremiereLigneBrute As String)

        Try
            IO.File.Delete(mFic)
        Catch ex2 As Exception
            onInfolog("ERREUR:" & vbTab & ex2.Message)
        End Try

        Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        FWrite = New StreamWriter(Fs, Encoding.GetEncoding("iso-8859-1"))

        FWrite.WriteLine(PremiereLigneBrute)

        mChaineStock = New StringBuilder
        mNbRempli = 0

    End Sub


    ' Remplir 1 par 1
    Public Sub RempliTab(ByVal Vars As Parseur.MyVariables_old)

        Dim ST As String
        Dim ST2 As New StringBuilder
        Dim i As Integer
        Dim V As Parseur.MyVariable_old

        ' Copies the supplied values into the table's definitions before each kept field is
        ' encoded.
        mVariables.SetValues(Vars)

        For i = 0 To mVariables.Count - 1

            V = mVariables(i)

            If V.IsKeep And Not V.IsDrop Then
                ' An empty character value is stored as the encoded "''". A numeric value that is
                ' not numeric is stored as the encoded ",", the marker that MinVar and MaxVar
                ' skip.
                If V.mType = Parseur.MyVariable_old.TypeDeVariable.C Then
                    If V.ValeurCryptee <> "" Then
                        ST = V.ValeurCryptee
                    Else
                        ST = Parseur.Cryptage.Crypt_old("''")
                    End If
                ElseIf Selrazo.Parseur.MyVariable.IsTypeNumeric(V.mType) Then

                    If V.IsDecryptee Then
                        If IsNumeric(V.Valeur) Then
                            ST = V.ValeurCryptee
                        Else
                            ST = Parseur.Cryptage.Crypt_old(",")
                        End If

                    Else
                        ' An already-encoded value is decoded only to test that it is numeric; the
                        ' stored form is the original encoded value.
                        If IsNumeric(Parseur.Cryptage.DeCrypt_old(V.ValeurCryptee)) Then
                            ST = V.ValeurCryptee
                        Else
                            ST = Parseur.Cryptage.Crypt_old(",")
                        End If

                    End If

                End If

                ' Fields are joined with the encoded separator.
                If i < mVariables.Count - 1 Then
                    ST2.Append(ST)
                    ST2.Append(mSepVarCrypt)
                End If
                If i = mVariables.Count - 1 Then
                    ST2.Append(ST)
                End If

            End If

        Next


        mNbRempli += 1
        mNb_Lignes_Stockées += 1
        ' With a page size of 200, records 1 to 200 are buffered. The 201st writes those 200 as
        ' one line without the trailing mSepLigne and starts the new buffer with itself, at a
        ' count of 1.
        If mNb_Lignes_Stockées = mNb_Obs_Par_Pages + 1 And mChaineStock.Length > 0 Then
            FWrite.WriteLine(mChaineStock.Remove(mChaineStock.Length - 1, 1))
            mChaineStock = New StringBuilder
            mChaineStock.Append(ST2.ToString)
            mChaineStock.Append(mSepLigne)
            mNb_Lignes_Stockées = 1
            RaiseEvent AffichePanel(0, "Ecriture de la ligne " & Format(mNbRempli))
        Else
            mChaineStock.Append(ST2.ToString)
            mChaineStock.Append(mSepLigne)

        End If

    End Sub


    Public Sub RempliTabF(ByVal St As String)

        ' St is a "§"-joined list of plain values. Each value is encoded into a cleared clone of
        ' the definitions, in column order, then stored through RempliTab.
        Dim Tab() As String = St.Split("§"c)
        Dim V As Parseur.MyVariables_old
        Dim i As Integer

        V = CType(mVariables.Clone, Parseur.MyVariables_old)

        V.ClearValeurs()

        For i = 0 To UBound(Tab)
            V(i).ValeurCryptee = Parseur.Cryptage.Crypt_old(Tab(i))
        Next
        Call RempliTab(V)

    End Sub

    Public Sub RempliBrutCryptee(ByVal St As String)

        ' Same paging as RempliTab, for a record that is already encoded, such as one from
        ' RecupLigneBrute.
        mNbRempli += 1
        mNb_Lignes_Stockées += 1
        If mNb_Lignes_Stockées = mNb_Obs_Par_Pages + 1 Then
            FWrite.WriteLine(mChaineStock.Remove(mChaineStock.Length - 1, 1))
            mChaineStock = New StringBuilder
            mChaineStock.Append(St)
            mChaineStock.Append(mSepLigne)
            mNb_Lignes_Stockées = 1
            RaiseEvent AffichePanel(0, "Ecriture de la ligne " & Format(mNbRempli))
        Else
            mChaineStock.Append(St)
            mChaineStock.Append(mSepLigne)
        End If

    End Sub


    Public Sub RempliBrutNonCryptee(ByVal St As String)

        ' Same paging, but the whole plain record is encoded in a single Crypt_old call.
        mNbRempli += 1
        mNb_Lignes_Stockées += 1
        If mNb_Lignes_Stockées = mNb_Obs_Par_Pages + 1 Then
            FWrite.WriteLine(mChaineStock.Remove(mChaineStock.Length - 1, 1))
            mChaineStock = New StringBuilder
            mChaineStock.Append(Parseur.Cryptage.Crypt_old(St))
            mChaineStock.Append(mSepLigne)
            mNb_Lignes_Stockées = 1
            RaiseEvent AffichePanel(0, "Ecriture de la ligne " & mNbRempli)
        Else
            mChaineStock.Append(Parseur.Cryptage.Crypt_old(St))
            mChaineStock.Append(mSepLigne)
        End If

    End Sub


    Public Sub RempliFin()

        ' Must be called to write the last partial page and close the writer. N then equals the
        ' number of records added since InitTab.
        If mChaineStock.Length > 0 Then
            FWrite.WriteLine(mChaineStock.Remove(mChaineStock.Length - 1, 1))
            mChaineStock = New StringBuilder
            RaiseEvent AffichePanel(0, "Ecriture de la ligne " & mNbRempli)
        End If

        FWrite.Close()
        mNbLignes = mNbRempli
        mNbRempli = 0
        RaiseEvent AffichePanel(0, "")

    End Sub

    Public Function RecupPremiereLigne() As String

        Dim S() As String

        Try
            ' Any open reader is closed first; errors, such as there being no reader yet, are
            ' ignored.
            FRead.Close()
        Catch ex As Exception
            'rien
        End Try

        FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))

        ' The definitions field is decoded and returned; creation date, user and page size are
        ' stored for the Recup* accessors, and CDbl or CType throw on malformed fields. CloseTable
        ' at the end makes the next record read reopen the file.
        S = Split(FRead.ReadLine, mSepLigne)
        RecupPremiereLigne = Parseur.Cryptage.DeCrypt_old(S(0))

        mDateFic = CDbl(Parseur.Cryptage.DeCrypt_old(S(1)))
        mUser = Parseur.Cryptage.DeCrypt_old(S(2))
        mNb_Obs_Par_Pages = CType(Parseur.Cryptage.DeCrypt_old(S(3)), Integer)

        Call CloseTable()

    End Function
    Public Function RecupPremiereLigneBrute() As String
        Dim S() As String

        Try
            FRead.Close()
        Catch ex As Exception
            'rien
        End Try

        FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))

        ' Returns the first header field as stored, without decoding.
        S = FRead.ReadLine.Split(CChar(mSepLigne))

        RecupPremiereLigneBrute = S(0)

        Call CloseTable()

    End Function


    ''' <summary>
    ''' Returns the value cached by the last RecupPremiereLigne, or the default before any call.
    ''' </summary>
    Public Function RecupDateCreationTab() As Double
        Return mDateFic
    End Function

    Public Function RecupmUserCreationTab() As String
        Return mUser
    End Function

    Public Function RecupmNb_Obs_Par_Pages() As Integer
        Return mNb_Obs_Par_Pages
    End Function

    Public Sub EffaceFichier()
        ' Any deletion error is ignored.
        Try
            System.IO.File.Delete(mFic)
        Catch ex As Exception
        End Try
    End Sub


    Private Overloads Function PlaceLigne(ByVal i As Integer) As Object
        ' Pages are assumed to hold exactly mNb_Obs_Par_Pages records. Going forward, whole lines
        ' are skipped until the one whose range holds i is split into mLignesLues; mLMax is then
        ' set from its real count, so a shorter last page is handled.
        Dim ptl As Boolean = False
        Do
            If i > mLMax Then
                Do While i > mLMax
                    On Error GoTo e2
                    ' With no page loaded, the first pass jumps to e2 to open the file and skip
                    ' the header; On Error sends any read failure to the same reopen.
                    If mLMax = 0 And Not ptl Then GoTo e2
                    ' With a page size of 200 and i = 450, ranges 1–200 and 201–400 are skipped
                    ' and 401–600 is loaded; callers then read mLignesLues(450 - 401), index 49.
                    mLMin = mLMax + 1
                    mLMax = mLMin + mNb_Obs_Par_Pages - 1
                    If i > mLMax Then
                        FRead.ReadLine()
                    Else
                        mLignesLues = Split(FRead.ReadLine, mSepLigne)
                        mLMax = mLMin + UBound(mLignesLues)
                        Exit Function
                    End If
                Loop
                Exit Function

            ElseIf i < mLMin Then
                ' An earlier record needs a fresh pass from the top, because the reader only moves
                ' forward.
                FRead.Close()
                mLMin = 0
                mLMax = 0

            Else
                ' i already lies in the loaded page.
                Exit Function

            End If
e2:
            FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))
            FRead.ReadLine()
            ptl = True
        Loop
    End Function

    '******************************************************************
    '******************************************************************
    '
    ' PARTIE LECTURE DE PAGE :
    '
    '******************************************************************
    '******************************************************************

    Public Function GetPage(ByVal i As Integer) As String
        ' Clearing the record window makes the next PlaceLigne reopen the file. Page i counts page
        ' lines after the header, starting at 1; mPage only moves forward, so asking for a page
        ' not above the last one returned gives "".
        mLMin = 0
        mLMax = 0
        Dim PremierPassage As Boolean = False

        Do
            If i > mPage Then
                Do While i > mPage
                    On Error GoTo e6
                    ' The first call opens the file at e6 and skips the header; lines are then
                    ' skipped until page i, which is returned raw.
                    If mPage = 0 And PremierPassage = False Then GoTo e6
                    mPage += 1
                    If i > mPage Then
                        FRead.ReadLine()
                    Else
                        Return FRead.ReadLine()
                    End If
                Loop
                Exit Function

            ElseIf i < mLMin Then
                FRead.Close()
                mLMin = 0
                mLMax = 0
                mPage = 0

            Else
                Return ""

            End If
e6:
            FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))
            FRead.ReadLine()
            PremierPassage = True
        Loop
    End Function


    ''' <summary>
    ''' Unlike PositionneCurseur, this always reopens the file and reads forward from the first
    ''' page, whatever page was loaded before.
    ''' </summary>
    Public Sub PositionneCurseurThreadSafe(ByVal NumLigne As Integer)
        mNbRecup = NumLigne - 1
        Call PlaceLigneThreadSafe(NumLigne)
    End Sub

    Private Overloads Function PlaceLigneThreadSafe(ByVal i As Integer) As Object
        Dim ptl As Boolean = False
        ' Zeroing mLMax forces the jump to e2 on the first pass, so the file is always reopened;
        ' otherwise the logic matches PlaceLigne.
        mLMax = 0
        Do
            If i > mLMax Then
                Do While i > mLMax
                    On Error GoTo e2
                    If mLMax = 0 And Not ptl Then GoTo e2
                    mLMin = mLMax + 1
                    mLMax = mLMin + mNb_Obs_Par_Pages - 1
                    If i > mLMax Then
                        FRead.ReadLine()
                    Else
                        mLignesLues = Split(FRead.ReadLine, mSepLigne)
                        mLMax = mLMin + UBound(mLignesLues)
                        Exit Function
                    End If
                Loop
                Exit Function

            ElseIf i < mLMin Then
                FRead.Close()
                mLMin = 0
                mLMax = 0

            Else
                Exit Function

            End If
e2:
            FRead = New StreamReader(mFic, Encoding.GetEncoding("iso-8859-1"))
            FRead.ReadLine()
            ptl = True
        Loop
    End Function

    ''' <summary>
    ''' Lets this class and derived classes raise InfoLog.
    ''' </summary>
    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
End Class
