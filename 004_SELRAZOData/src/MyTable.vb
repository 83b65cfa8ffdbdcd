' Stores a table as a binary file, or reads one from an embedded assembly resource: a header
' describing each column (name, length, format, label, type) is followed by fixed-length rows
' whose width comes from those columns. Setting Fichier runs CalculN, which parses the header and
' derives the row count from the file length; reads then go through PlaceLigne, which loads a
' block of up to NbObsPage rows into mLignesLues bounded by mLMin and mLMax, and RecupLigne copies
' single rows out of that block. Writing follows InitTab, which writes the header, then RempliTab
' or RempliBrut for each row, then RempliFin, which closes the writer and sets N. Row and column
' edits build a temporary table, copy it over this file, and several of them then reload it
' through Fichier. When the file sits in a database directory, DataBaseTable is set, and Where and
' the two-argument RempliTab can hand their work to it. The reading and writing methods share one
' reader, stream and row cursor, which CloseTable resets.
Imports Selrazo.Parseur.MyVariable
Imports System.IO
Imports System.Text
Imports Selrazo.Config.Déclarations
Imports System.Reflection
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.ClasseTable_old
Imports Selrazo.Config
Imports Selrazo.Config.MyEncoding
Imports Selrazo.Config.Fonctions


''' <summary>
''' Serialization keeps the path, counts, layout and variables; the streams, reader, writer and
''' assembly are marked NonSerialized, so after deserialization they are Nothing until SetStream or
''' InitTab opens them again.
''' </summary>
<Serializable()> _
Public Class MyTable


#Region "Attributs"

    ''' <summary>
    ''' File stream used both for reading (opened by SetStream) and for writing (opened by InitTab
    ''' or OpenWriterToAppend). SetStream replaces it without closing the previous one, so the
    ''' previous handle has to be closed first, as CloseTable and the reader's Close do.
    ''' </summary>
    <NonSerialized()> Private Fs As FileStream
    ''' <summary>
    ''' Resource stream used instead of Fs in resource mode; SetStream asks the assembly for a fresh
    ''' one each time, since closing the reader also closes this stream.
    ''' </summary>
    <NonSerialized()> Private mS As Stream
    <NonSerialized()> Private mAss As Assembly
    Private mFicAss As String
    <NonSerialized()> Private FRead As BinaryReader
    <NonSerialized()> Private FWrite As BinaryWriter
    ''' <summary>
    ''' Set only by FichierAssembly and never cleared here, so once a resource is attached every
    ''' SetStream call reads from the resource rather than from mFic.
    ''' </summary>
    Private IsStream As Boolean = False
    Private mFic As String
    ''' <summary>
    ''' Row count returned by N; set from the file size in CalculN and from mNbRempli in RempliFin.
    ''' </summary>
    Private mNbLignes As Int32
    Private mTableau() As Int32
    ''' <summary>
    ''' First and last 1-based row numbers held in mLignesLues. Both at 0 means no block is loaded,
    ''' and PlaceLigne then reopens the file before reading.
    ''' </summary>
    Private mLMin As Int32
    Private mLMax As Int32
    ''' <summary>
    ''' Number of pages of NbObsPage rows, computed by CalculN: 4500 rows at 2000 per page give 3.
    ''' </summary>
    Public NbPages As Int32
    ''' <summary>
    ''' Last page read by GetPage; CloseTable does not reset it.
    ''' </summary>
    Private mPage As Int32
    Private mLPos As Int32
    Private mLDecrypt() As String
    ''' <summary>
    ''' Row cursor: the last row number passed to RecupLigne. RecupLigne() without argument reads
    ''' mNbRecup + 1, and CloseTable sets it back to 0 so the next such call reads row 1.
    ''' </summary>
    Private mNbRecup As Int32 = 0
    ''' <summary>
    ''' Rows written since InitTab or the last RempliFin; RempliFin turns it into N, and
    ''' onInfologWarningType reports it plus one as the row being written.
    ''' </summary>
    Private mNbRempli As Int32
    ''' <summary>
    ''' Conversion warnings raised while writing; reset by InitTab and RempliFin.
    ''' </summary>
    Private mNbWarning As Int32
    ''' <summary>
    ''' Creation date read from the header as an OLE Automation date and returned by
    ''' RecupDateCreationTab.
    ''' </summary>
    Private mDateFic As Double
    Private mUser As String
    ''' <summary>
    ''' Rows per read block. The LongueurLigne setter lowers it until a block fits in mTaillePage
    ''' bytes; only the NbObsPage setter raises it again.
    ''' </summary>
    Private mNbObsPage As Int32 = 2000
    ''' <summary>
    ''' Consecutive rows mLMin..mLMax as raw bytes, row k starting at (k - mLMin) * LongueurLigne.
    ''' </summary>
    Private mLignesLues() As Byte
    ''' <summary>
    ''' Byte cap for one read block, used by the LongueurLigne setter.
    ''' </summary>
    Private mTaillePage As Integer = 102400
    ''' <summary>
    ''' Bytes before the first row; PlaceLigne, PlaceLigneThreadSafe and GetPage skip this many
    ''' bytes after reopening the file, and CalculN subtracts it from the file length.
    ''' </summary>
    Public LongueurHeader As Int32
    ''' <summary>
    ''' Bytes per row, the sum of the column widths computed by GetVariablesFromHeader or
    ''' SetVariablesHeader.
    ''' </summary>
    Public mLongueurLigne As Int32
    Public mVariables As New MyVariables
    ''' <summary>
    ''' Encoding of the rows being read. It starts from the configured default and is replaced by
    ''' the code page found in a header by CalculN, GetVariablesFromHeader or InitTab(Header).
    ''' </summary>
    Public EncodeIN As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    ''' <summary>
    ''' Encoding whose code page goes into new headers and which is used when writing values. The
    ''' copy and edit methods set a temporary table's EncodeOUT to this table's EncodeIN so that
    ''' rows can move across as raw bytes.
    ''' </summary>
    Public EncodeOUT As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    ''' <summary>
    ''' Set by Fichier when the file belongs to a database directory; IsDataBaseTable tests it, and
    ''' Where and RempliTab then query or write through it.
    ''' </summary>
    Public DataBaseTable As Database.MyDatabaseTable
#End Region

#Region "Interface"

    ''' <summary>
    ''' InfoLog carries errors, notes and warnings as French text with tab-separated prefixes;
    ''' AffichePanel is raised by RempliFin with panel 0 and empty text.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal NumPanel As Int16, ByVal Texte As String)

#End Region

    Sub New()
    End Sub

    ''' <summary>
    ''' Points the table at a path without reading it: the columns and the write counter are
    ''' cleared, so the next RempliTab writes a fresh header. N, the encodings and DataBaseTable
    ''' stay as they were.
    ''' </summary>
    Public WriteOnly Property NouveauFichier() As String
        Set(ByVal value As String)
            mFic = value
            mVariables.Clear()
            mNbRempli = 0
        End Set
    End Property

    ''' <summary>
    ''' Default indexed property: the index is a manifest resource name and the value the assembly
    ''' holding it. It switches the table to resource mode and reads header and row count; errors
    ''' from CalculN are ignored, and a missing resource leaves the table unread.
    ''' </summary>
    Default Public WriteOnly Property FichierAssembly(ByVal FicAss As String) As Assembly
        Set(ByVal value As Assembly)
            mAss = value
            mFicAss = FicAss
            IsStream = True
            mS = mAss.GetManifestResourceStream(mFicAss)
            If mS IsNot Nothing Then
                Try
                    CalculN()
                Catch ex As Exception
                End Try
            End If
        End Set
    End Property


    ''' <summary>
    ''' Setting a path reads it; assigning the current path again (Fichier = Fichier) is how other
    ''' members reload header and row count after replacing the file.
    ''' </summary>
    Public Property Fichier() As String
        Get
            Fichier = mFic
        End Get
        Set(ByVal value As String)
            mFic = value
            ' Only an existing file is read; a new path resets the table as NouveauFichier does,
            ' so writing can start with InitTab or RempliTab.
            If File.Exists(value) Then
                Try
                    CalculN()
                    Dim FileToFInd As New FileInfo(value)
                    If IsDatabasePath(FileToFInd.DirectoryName) Then
                        Dim BDD As Database.MyDatabase
                        ' Example: CLIENTS.selrazo gives table CLIENTS.
                        Dim nom As String = FileToFInd.Name.Substring(0, FileToFInd.Name.LastIndexOf("."))
                        ' DataBaseTable is assigned only when the table name is known to that
                        ' database; a database directory without the table leaves the previous
                        ' DataBaseTable in place.
                        BDD = DataBases.GetDatabase(FileToFInd.DirectoryName)
                        If BDD.TableExiste(nom) Then
                            DataBaseTable = BDD(nom)
                        End If
                    Else
                        DataBaseTable = Nothing
                    End If

                Catch ex As Exception
                    ' Any failure reading the header, the row count or the database falls back to
                    ' NouveauFichier, which clears the columns and the write counter.
                    NouveauFichier = value
                End Try
            Else
                NouveauFichier = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Returns False when no database registry exists, the function then ending with its default
    ''' value.
    ''' </summary>
    Private Function IsDatabasePath(ByVal Path As String) As Boolean
        If DataBases IsNot Nothing Then
            Return DataBases.IsDatabasePath(Path)
        End If
    End Function

    ''' <summary>
    ''' Setting N changes only the in-memory count; the file is untouched, and RecupLigne returns
    ''' Nothing for rows beyond it.
    ''' </summary>
    Public Property N() As Int32
        Get
            Return mNbLignes
        End Get
        Set(ByVal value As Int32)
            mNbLignes = value
        End Set
    End Property

    Public Property NbObsPage() As Int32
        Get
            Return mNbObsPage
        End Get
        Set(ByVal Value As Int32)
            mNbObsPage = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter keeps a read block under mTaillePage bytes: with 100-byte rows, 2000 rows (200000
    ''' bytes) is lowered one step at a time to 1024 rows, exactly 102400 bytes. A row wider than
    ''' the cap leaves one row per block.
    ''' </summary>
    Public Property LongueurLigne() As Int32
        Get
            Return mLongueurLigne
        End Get
        Set(ByVal Value As Int32)
            mLongueurLigne = Value
            While mNbObsPage > 1 And (mLongueurLigne * mNbObsPage) > mTaillePage
                mNbObsPage -= 1
            End While
        End Set
    End Property

    Public ReadOnly Property P() As Int32
        Get
            Return mVariables.Count
        End Get
    End Property
    ''' <summary>
    ''' j is 1-based; an index out of range is swallowed and the property returns Nothing.
    ''' </summary>
    ReadOnly Property NomVar(ByVal j As Int32) As String
        Get
            Try
                NomVar = mVariables.Item(j - 1).Nom
            Catch ex As Exception
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing for a name that is not a column; LabelVar below does the same.
    ''' </summary>
    ReadOnly Property FormatVar(ByVal Nom As String) As String
        Get
            If mVariables.VariableExiste(Nom) Then
                FormatVar = mVariables.Variable(Nom).mFormat
            End If
        End Get
    End Property


    ReadOnly Property LabelVar(ByVal Nom As String) As String
        Get
            If mVariables.VariableExiste(Nom) Then
                LabelVar = mVariables.Variable(Nom).Label
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the 1-based position of the column whose name equals V in upper case, or 0 when none
    ''' matches or V is Nothing; names are compared exactly, so only upper-case stored names can
    ''' match.
    ''' </summary>
    ReadOnly Property IndiceVar(ByVal V As String) As Int32
        Get
            Try
                For j As Int32 = 0 To mVariables.Count - 1
                    If mVariables.Item(j).Nom = V.ToUpper Then
                        Return j + 1
                    End If
                Next
                Return 0

            Catch ex As Exception
                IndiceVar = 0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Scans every row as text and skips cells equal to ",". String columns compare as text, others
    ''' as Double. The first value that is not missing seeds the result. Returns Nothing when the
    ''' column does not exist.
    ''' </summary>
    Public Function MinVar(ByVal NomCol As String) As String
        ' The index from IndiceVariable is 0-based, matching the array from RecupLigneTexte. Each
        ' of the N rows is decoded in full, and the reader is left open on the last block read.
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
        Else
            Dim mIndice As Int32 = mVariables.IndiceVariable(NomCol)
            Dim V As MyVariable = mVariables.Variable(NomCol)
            Dim St() As String
            Dim S As String
            For j As Int32 = 1 To Me.mNbLignes
                St = RecupLigneTexte(j)
                S = St(mIndice)
                If S <> "," Then
                    If MinVar Is Nothing Then
                        MinVar = S
                    Else
                        If V.mType = MyVariable.TypeDeVariable.C Then
                            If S < MinVar Then
                                MinVar = S
                            End If
                        Else
                            ' Non-string columns go through CDbl, so a cell holding text that is
                            ' not a number, an empty cell included, throws here.
                            If CDbl(S) < CDbl(MinVar) Then
                                MinVar = S
                            End If
                        End If
                    End If
                End If
            Next
            Return MinVar
        End If
        Return Nothing
    End Function


    ''' <summary>
    ''' Mirrors MinVar with the comparisons reversed: cells equal to "," are skipped, the first
    ''' other value seeds the result, string columns compare as text and others as Double. Returns
    ''' Nothing for an unknown column after logging it.
    ''' </summary>
    Public Function MaxVar(ByVal NomCol As String) As String
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
        Else
            Dim mIndice As Int32 = mVariables.IndiceVariable(NomCol)
            Dim V As MyVariable = mVariables.Variable(NomCol)
            Dim St() As String
            Dim S As String
            For i As Int32 = 1 To Me.mNbLignes
                St = RecupLigneTexte(i)
                S = St(mIndice)
                If S <> "," Then
                    If MaxVar Is Nothing Then
                        MaxVar = Format(S, "")
                    Else
                        If V.mType = MyVariable.TypeDeVariable.C Then
                            If S > MaxVar Then
                                MaxVar = S
                            End If
                        Else
                            If CDbl(S) > CDbl(MaxVar) Then
                                MaxVar = S
                            End If
                        End If
                    End If
                End If
            Next

            Return MaxVar
        End If

        Return Nothing
    End Function


    ''' <summary>
    ''' Returns "" for a row past N and "Erreur" for an unknown column, which is also reported
    ''' through InfoLog. PlaceLigne runs first, so RecupLigneByte then finds the row inside
    ''' mLMin..mLMax and reuses the loaded block.
    ''' </summary>
    Public Function CellCol(ByVal NomCol As String, ByVal NumLigne As Integer) As String

        If NumLigne > N Then Return ""

        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return "Erreur"
        End If

        Dim mIndice As Int32
        Dim V As MyVariable
        PlaceLigne(NumLigne)
        Dim MyBytesArray As MyVariablesBytesArray = RecupLigneByte(NumLigne)

        V = mVariables.Variable(NomCol)
        If V IsNot Nothing Then
            mIndice = mVariables.IndiceVariable(NomCol)
            Return MyBytesArray.GetValue(mIndice, mVariables, EncodeIN)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' NumLigne and NumCol are 1-based; only the upper column bound is checked, and the value is
    ''' decoded from the row bytes with EncodeIN.
    ''' </summary>
    Public Function Cell(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String
        If (NumCol - 1) >= mVariables.Count Then
            RaiseEvent InfoLog("La table ne contient que " & mVariables.Count.ToString & " colonnes")
            Return "Erreur"
        End If
        Dim BAr As MyVariablesBytesArray = RecupLigneByte(NumLigne)
        Return BAr.GetValue(NumCol - 1, mVariables, EncodeIN)
    End Function


    Public Function CellSansClose(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String
        Return Cell(NumLigne, NumCol)
    End Function


    ''' <summary>
    ''' Decodes row i into one string per column, in column order, through a clone so that
    ''' mVariables keeps its own values. Trailing spaces are trimmed and an empty or Nothing value
    ''' becomes "".
    ''' </summary>
    Public Function RecupLigneTexte(ByVal i As Integer) As String()
        Dim OutVar As MyVariables
        OutVar = mVariables.Clone
        OutVar.SetValues(RecupLigne(i), EncodeIN)
        Dim v As MyVariable
        Dim St(OutVar.Count - 1) As String
        For j As Integer = 0 To OutVar.Count - 1
            v = OutVar.Item(j)
            If v.Valeur <> Nothing Then
                St(j) = v.Valeur.TrimEnd
            Else
                St(j) = ""
            End If
        Next
        Return St
    End Function

    ''' <summary>
    ''' Same as the indexed version, for the row after the cursor (see RecupLigne()).
    ''' </summary>
    Public Function RecupLigneTexte() As String()
        Dim OutVar As MyVariables
        OutVar = mVariables.Clone
        OutVar.SetValues(RecupLigne, EncodeIN)
        Dim v As MyVariable
        Dim St(OutVar.Count - 1) As String
        For j As Integer = 0 To OutVar.Count - 1
            v = OutVar.Item(j)
            If v.Valeur <> Nothing Then
                St(j) = v.Valeur.TrimEnd
            Else
                St(j) = ""
            End If
        Next
        Return St
    End Function

    ''' <summary>
    ''' The array has one slot more than there are columns, holding the row number as text: row 7 of
    ''' a 3-column table gives {c1, c2, c3, "7"}.
    ''' </summary>
    Public Function RecupLigneTextePlusRowID(ByVal i As Integer) As String()
        Dim OutVar As MyVariables
        OutVar = mVariables.Clone
        OutVar.SetValues(RecupLigne(i), EncodeIN)
        Dim v As MyVariable
        Dim St(OutVar.Count) As String
        St(St.Length - 1) = i
        For j As Integer = 0 To OutVar.Count - 1
            v = OutVar.Item(j)
            If v.Valeur <> Nothing Then
                St(j) = v.Valeur.TrimEnd
            Else
                St(j) = ""
            End If
        Next
        Return St
    End Function

    ''' <summary>
    ''' Joins the column formats with "§", writes a space for a column without format, drops the
    ''' final "§" and removes apostrophes: formats "A", "" and "'X'" give "A§ §X". The table needs
    ''' at least one column, since the last character is removed.
    ''' </summary>
    Public Function RecupFormatStr() As String
        Dim V As MyVariable
        Dim St As New StringBuilder
        For i As Int32 = 0 To mVariables.Count - 1
            V = mVariables.Item(i)
            If V.mFormat = "" Then
                St.Append(" §")
            Else
                St.Append(V.mFormat)
                St.Append("§")
            End If
        Next
        Return St.Remove(St.Length - 1, 1).ToString.Replace("'", "")
    End Function

    ''' <summary>
    ''' Returns only the KeepVars columns of row i, in KeepVars order, as raw bytes built by
    ''' ExtraitTableauByte.
    ''' </summary>
    Public Function RecupLigne(ByVal i As Integer, ByVal KeepVars As MyVariables) As Byte()
        Dim bLigne() As Byte = RecupLigne(i)
        Return Me.ExtraitTableauByte(bLigne, KeepVars)
    End Function

    ''' <summary>
    ''' Moves the cursor to i and returns a copy of row i, loading a new block only when i lies
    ''' outside mLMin..mLMax. Returns Nothing for i &gt; N or on any error. Example: block
    ''' 2001..4000 with 50-byte rows and i = 2005 copies from offset (2005 - 2001) * 50 = 200.
    ''' </summary>
    Public Function RecupLigne(ByVal i As Integer) As Byte()
        Try
            mNbRecup = i
            If mNbRecup > mNbLignes Then Exit Function
            If mNbRecup < mLMin Or mNbRecup > mLMax Then
                PlaceLigne(mNbRecup)
            End If
            Dim bLigne(LongueurLigne - 1) As Byte
            Buffer.BlockCopy(mLignesLues, (mNbRecup - mLMin) * LongueurLigne, bLigne, 0, LongueurLigne)
            Return bLigne
        Catch ex As Exception
        End Try

    End Function


    ''' <summary>
    ''' Advances the cursor and reads that row, so successive calls walk the table from the row set
    ''' by PositionneCurseur, or from row 1 after CloseTable.
    ''' </summary>
    Public Function RecupLigne() As Byte()
        Try
            mNbRecup += 1
            Return RecupLigne(mNbRecup)
        Catch ex As Exception
        End Try
    End Function

    Public Function RecupLigneByte() As MyVariablesBytesArray
        Dim bLigne As Byte() = RecupLigne()
        Return New MyVariablesBytesArray(mVariables, bLigne, EncodeIN, False)
    End Function

    Public Function RecupLigneByte(ByVal i As Integer) As MyVariablesBytesArray
        Dim bLigne As Byte() = RecupLigne(i)
        Return New MyVariablesBytesArray(mVariables, bLigne, EncodeIN, False)
    End Function

    ''' <summary>
    ''' Appends the row number as an extra five-byte item: a 0 byte followed by the four bytes of
    ''' BitConverter.GetBytes(i), so row 7 adds {0, 7, 0, 0, 0} on a little-endian machine.
    ''' </summary>
    Public Function RecupLigneBytePlusRowID(ByVal i As Integer) As MyVariablesBytesArray
        Dim bLigne As Byte() = RecupLigne(i)
        Dim MyBytes As MyVariablesBytesArray = New MyVariablesBytesArray(mVariables, bLigne, EncodeIN, False)
        Dim rbts() As Byte = BitConverter.GetBytes(i)
        Dim NewBytes(rbts.Length) As Byte
        NewBytes(0) = 0
        Buffer.BlockCopy(rbts, 0, NewBytes, 1, rbts.Length)
        MyBytes.Add(NewBytes)
        Return MyBytes
    End Function

    Public Function GetCurseurPosition() As Int32
        Return mNbRecup
    End Function

    ''' <summary>
    ''' Fills T with rows iDeb..iDeb+Taille-1: column 0 holds the row number and columns 1..P the
    ''' text values. Taille is cut at the last row, so iDeb 95 with Taille 10 on 100 rows gives 6
    ''' rows. A negative start, a start past N, a non-positive size or a table without columns
    ''' leaves T untouched; the table is closed at the end.
    ''' </summary>
    Public Sub RecupTableauDonnees(ByRef T(,) As String, ByVal iDeb As Int32, ByVal Taille As Int32)
        If iDeb < 0 Then Exit Sub
        If iDeb > mNbLignes Then Exit Sub
        If Taille <= 0 Then Exit Sub
        If mVariables.Count = 0 Then Exit Sub
        If iDeb + Taille - 1 > mNbLignes Then Taille = mNbLignes - iDeb + 1
        PositionneCurseurThreadSafe(iDeb)
        ' Redimensions T to Taille rows and P + 1 columns, discarding what the caller passed in.
        ReDim T(Taille - 1, mVariables.Count)
        Dim St() As String
        For i As Int32 = 0 To Taille - 1
            T(i, 0) = (iDeb + i).ToString
            St = RecupLigneTexte(iDeb + i)
            For j As Int32 = 0 To St.Length - 1
                If j < mVariables.Count Then
                    T(i, j + 1) = St(j)
                End If
            Next
        Next
        CloseTable()
    End Sub

    ''' <summary>
    ''' Builds a row holding only the KeepVars columns, in KeepVars order. Each column's bytes are
    ''' copied from its Position in this table's layout. Every KeepVars name must exist here. Each
    ''' copy is the size plus one byte, with one byte more when the size exceeds 127, and a boolean
    ''' copy is its size alone.
    ''' </summary>
    Private Function ExtraitTableauByte(ByVal St() As Byte, ByVal KeepVars As MyVariables) As Byte()
        Dim i, j As Integer
        Dim mDebIndex As Integer
        j = 0 : i = 0
        Dim mLengths As New Database.Index.MyRowIDArray
        Dim mDebs As New Database.Index.MyRowIDArray

        For d As Int32 = 0 To KeepVars.Count - 1
            Dim VLocal As MyVariable = KeepVars(d)
            Dim VInLigne As MyVariable = mVariables.Variable(VLocal.Nom)
            mDebIndex = 0
            If VInLigne.mType = MyVariable.TypeDeVariable.C Then
                'Si c'est une chaine alors on prend la longueur
                Dim OctetsPerCar As Int16 = MyEncoding.GetNbOctetEncoding(EncodeIN)
                If OctetsPerCar * VInLigne.Longueur > 127 Then
                    mDebIndex = (OctetsPerCar * VInLigne.Longueur) + 1
                Else
                    mDebIndex = OctetsPerCar * VInLigne.Longueur
                End If
            ElseIf VInLigne.mType = MyVariable.TypeDeVariable.Boolean Then
                ' A boolean takes its size alone in the row, with no extra byte.
                mDebIndex = VInLigne.Longueur - 1
            Else
                'Si ce n'est pas une chaine alors on prend la longueur de la variable
                If VInLigne.Longueur > 127 Then
                    mDebIndex = VInLigne.Longueur + 1
                Else
                    mDebIndex = VInLigne.Longueur
                End If
            End If
            ' j totals the output size, each column adding mDebIndex + 1 bytes: a 10-character
            ' string at one byte per character copies 11 bytes and an Int32 of length 4 copies 5,
            ' 16 in all.
            j += mDebIndex + 1
            mLengths.Add(mDebIndex)
            mDebs.Add(VInLigne.Position)
        Next
        Dim mArrayBytes As Byte() = {}
        Array.Resize(mArrayBytes, j)
        For Cle As Integer = 0 To KeepVars.Count - 1
            ' Copies from the column's Position in the source row to the running offset i in the
            ' result.
            Buffer.BlockCopy(St, mDebs(Cle), mArrayBytes, i, mLengths(Cle) + 1)
            i += (mLengths(Cle) + 1)
        Next
        Return mArrayBytes
    End Function

    ''' <summary>
    ''' Replaces the column list with a clone of Vars without touching the file, the header or
    ''' LongueurLigne.
    ''' </summary>
    Public Function SetVarAttributs(ByVal Vars As MyVariables)
        mVariables = Vars.Clone
    End Function

    ''' <summary>
    ''' Reads the header from the reader's current position, which has to be the start of the file.
    ''' When IsEncodedFile accepts the first four bytes, a four-byte code page and the header length
    ''' follow; otherwise those first four bytes are the length and the encoding comes from code
    ''' page 0. The bytes after these fields are parsed by the overload below.
    ''' </summary>
    Public Function GetVariablesFromHeader() As MyVariables
        Dim bCodePage() As Byte = FRead.ReadBytes(4)
        Dim bHeader() As Byte
        If MyEncoding.IsEncodedFile(bCodePage) Then
            bCodePage = FRead.ReadBytes(4)
            EncodeIN = MyEncoding.GetEncodingFromBytes(bCodePage)
            bCodePage = FRead.ReadBytes(4)
            LongueurHeader = BitConverter.ToInt32(bCodePage, 0)
            bHeader = FRead.ReadBytes(LongueurHeader - 11)
        Else
            EncodeIN = MyEncoding.GetEncodingFromCodePage(0)
            LongueurHeader = BitConverter.ToInt32(bCodePage, 0)
            bHeader = FRead.ReadBytes(LongueurHeader - 3)
        End If

        Return GetVariablesFromHeader(bHeader)
    End Function

    ''' <summary>
    ''' Parses the header body after code page and length: creation date (Double), column count
    ''' (Int16), one Int32 per column kept in mPos, then each column's attributes. It rebuilds
    ''' mVariables, sets each Position to the column's offset within a row, and sets LongueurLigne
    ''' to the total width.
    ''' </summary>
    Public Function GetVariablesFromHeader(ByVal B As Byte()) As MyVariables

        Dim i As Integer = 0
        Dim EncodeHeader As System.Text.Encoding = EncodeIN
        mDateFic = BitConverter.ToDouble(B, 0) : i += 8
        Dim L As Int16 = BitConverter.ToInt16(B, i) : i += 2

        'Récupération de l'attribut de chaque variable
        mVariables.Clear()
        Dim mPos(L - 1) As Int32
        Dim ic As Short
        For ic = 0 To L - 1
            mPos(ic) = BitConverter.ToInt32(B, i)
            i += 4
        Next
        Dim iL As Integer = 0
        For iV As Integer = 0 To mPos.Length - 1
            ' mL receives the four Int16 lengths (name, the constant 2, format, label) and then
            ' the single byte that SetVariablesHeader writes as 1.
            Dim mL(4) As Short, j As Short
            For j = 0 To mL.Length - 2
                mL(j) = BitConverter.ToInt16(B, i)
                i += 2
            Next
            mL(4) = B(i) : i += 1
            Dim MonAttribut As New MyVariable
            ' Skips the length prefix BinaryWriter puts before the name; the prefix is one byte
            ' only for strings under 128 bytes, which this parsing relies on.
            i += 1
            MonAttribut.Nom = EncodeHeader.GetString(B, i, mL(0)) : i += mL(0)
            ' The Int16 length takes two bytes and the third skipped byte is the format's length
            ' prefix; mL(2) + 1 below likewise skips the label's prefix.
            MonAttribut.Longueur = BitConverter.ToInt16(B, i) : i += 3
            MonAttribut.mFormat = EncodeHeader.GetString(B, i, mL(2)) : i += mL(2) + 1
            MonAttribut.Label = EncodeHeader.GetString(B, i, mL(3)) : i += mL(3)
            MonAttribut.mType = B(i) : i += 1
            ' Position here is the byte offset of the column within a row, not the value stored in
            ' mPos.
            MonAttribut.Position = iL
            mVariables.Add(MonAttribut)

            Dim nb As Short
            ' Row width per column: a string takes nb bytes per character plus 1, plus one more
            ' when nb * Longueur exceeds 127; a Boolean takes its length; other types their length
            ' plus 1. At one byte per character, NOM C(10), AGE Int32(4) and OK Boolean(1) sit at
            ' 0, 11 and 16 in a 17-byte row.
            If MonAttribut.mType = MyVariable.TypeDeVariable.C Then
                nb = MyEncoding.GetNbOctetEncoding(EncodeIN)
                iL += (nb * MonAttribut.Longueur) + 1
                If nb * MonAttribut.Longueur > 127 Then
                    iL += 1
                End If
            ElseIf MonAttribut.mType = MyVariable.TypeDeVariable.[Boolean] Then
                iL += MonAttribut.Longueur
            Else
                iL += MonAttribut.Longueur + 1
            End If
        Next
        ' Going through the property may also lower NbObsPage.
        LongueurLigne = iL
        Return mVariables
    End Function

    ''' <summary>
    ''' Renames columns pair by pair (old names not found are skipped, new names are upper-cased),
    ''' then rewrites the file: a temporary table gets the renamed header and the rows, raw when the
    ''' encodings match, and is copied over this file, which is reloaded. Lists of different lengths
    ''' change nothing; errors while copying are ignored.
    ''' </summary>
    Sub RenameVars(ByVal OldVars As ArrayList, ByVal NewVars As ArrayList)
        If OldVars.Count <> NewVars.Count Then Exit Sub
        For i As Int32 = 0 To OldVars.Count - 1
            If mVariables.VariableExiste(CStr(OldVars(i))) Then
                mVariables.Variable(CStr(OldVars(i))).Nom = CStr(NewVars(i)).ToUpper
            End If
        Next
        ' Only the names change, so the row width is the same and raw rows keep their layout in
        ' the new file.
        Dim NewTable As New MyTable
        NewTable.Fichier = RenvoiFichier("TEMP._Rename", ".selrazo", False)
        NewTable.InitTab(mVariables)
        NewTable.RempliBrutFromTable(Me, False)
        NewTable.RempliFin()
        Me.CloseTable()
        Try
            File.Copy(NewTable.Fichier, Me.Fichier, True)
            File.Delete(NewTable.Fichier)
            Me.Fichier = Me.Fichier
        Catch ex As Exception
        End Try
    End Sub

#Region "Manipulation de variable au sein d'une Table"

    ''' <summary>
    ''' Returns a clone, so callers can change the columns without affecting this table.
    ''' </summary>
    Public Function VariablesAttributs() As MyVariables
        Return mVariables.Clone
    End Function

    ''' <summary>
    ''' Builds clones of the named columns in ListeNoms order, skipping names not found.
    ''' </summary>
    Public Function VariablesAttributs(ByVal ListeNoms() As String) As MyVariables
        Dim NewVar As New MyVariables
        For i As Int32 = 0 To ListeNoms.Length - 1
            If mVariables.VariableExiste(ListeNoms(i)) Then
                NewVar.Add(mVariables.Variable(ListeNoms(i)).Clone)
            End If
        Next
        Return NewVar
    End Function

    ''' <summary>
    ''' Returns in NotInVar the words of LVar that are not columns, upper-cased and space-separated:
    ''' "age foo bar" with only AGE gives "FOO BAR". With no columns at all, LVar is returned
    ''' unchanged.
    ''' </summary>
    Public Sub IsVarInTab(ByVal LVar As String, ByRef NotInVar As String)
        If mVariables.Count = 0 Then
            NotInVar = LVar
            Exit Sub
        End If
        NotInVar = ""
        Dim found As Boolean
        Dim six() As String = LVar.Trim.Split()
        For i As Integer = 0 To UBound(six)
            found = False
            For j As Int32 = 0 To mVariables.Count - 1
                If mVariables.VariableExiste(six(i)) Then
                    found = True
                    Exit For
                End If
            Next
            If Not found Then
                NotInVar = NotInVar & six(i).ToUpper & " "
            End If
        Next
        NotInVar = Trim(NotInVar)
        Return

    End Sub


#End Region

#Region "Recherches dans la table"

    ''' <summary>
    ''' Returns the row numbers, shifted by delta, whose column matches Valeur; an unknown column
    ''' gives an empty list. A database table is queried with a Variable=Valeur clause when the
    ''' column is numeric or the match is exact and case-sensitive, and a string value holds no
    ''' apostrophe; otherwise every row is read as text.
    ''' </summary>
    Public Function Where(ByVal Variable As String, ByVal Valeur As String, _
                          ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean, _
                          ByVal delta As Integer) As Config.Index.MyRowIDArray

        Const EstEgalTo As Boolean = True
        Dim mReturnArray As New Config.Index.MyRowIDArray

        If VariablesAttributs.VariableExiste(Variable) Then
            Dim V As MyVariable = VariablesAttributs.Variable(Variable)
            If IsDataBaseTable() And (MyVariable.IsTypeNumeric(V.mType) Or ((Partielle = False) And (CaseSensitive = True))) _
               And (V.mType <> MyVariable.TypeDeVariable.C OrElse InStr(Valeur, "'") = 0) Then
                Dim wStr As String = V.Nom.ToUpper & "="
                If V.mType = MyVariable.TypeDeVariable.C Then
                    ' String values are wrapped in apostrophes, which is why a value containing
                    ' one is sent to the row scan instead.
                    wStr &= "'" & Valeur & "'"
                Else
                    wStr &= Valeur
                End If
                Dim wTmpArray As New Config.Index.MyRowIDArray
                wTmpArray = DataBaseTable.GetRowIDsFromWhereClause(wStr).ToConfigIndex
                For i As Int32 = 0 To wTmpArray.Count - 1
                    ' Database row IDs are turned into 1-based row numbers before delta is added:
                    ' ID 0 with delta 10 gives 11.
                    mReturnArray.Add(wTmpArray(i) + 1 + delta)
                Next
            Else
                ' Row scan: case-sensitive tests use = or IndexOf on the text as stored, the
                ' others compare upper-cased text, so "dup" with Partielle matches "Dupont"; the
                ' table is closed afterwards.
                Dim mIndice = VariablesAttributs.IndiceVariable(Variable)
                For i As Int32 = 1 To N
                    Dim St() As String = RecupLigneTexte(i)
                    If CaseSensitive = EstEgalTo Then
                        If Partielle = False Then
                            If St(mIndice) = Valeur Then
                                mReturnArray.Add(i + delta)
                            End If
                            Continue For
                        ElseIf Partielle = EstEgalTo Then
                            If St(mIndice).IndexOf(Valeur) > -1 Then
                                mReturnArray.Add(i + delta)
                            End If
                            Continue For
                        Else
                            Continue For
                        End If
                    End If

                    If Partielle = False Then
                        If St(mIndice).ToUpper = Valeur.ToUpper Then
                            mReturnArray.Add(i + delta)
                        End If
                        Continue For
                    ElseIf Partielle = EstEgalTo Then
                        If St(mIndice).ToUpper.IndexOf(Valeur.ToUpper) > -1 Then
                            mReturnArray.Add(i + delta)
                        End If
                        Continue For
                    End If

                Next
                Me.CloseTable()
            End If

        End If
        Return mReturnArray

    End Function

    ''' <summary>
    ''' Evaluates the condition Phrase on every row. A database table receives Phrase as its where
    ''' clause; otherwise each row's text values go to the parser and rows whose result is 1 are
    ''' kept. Row numbers are 1-based and shifted by delta.
    ''' </summary>
    Public Function Where(ByVal Phrase As String, ByVal delta As Integer) As Config.Index.MyRowIDArray
        Dim V As MyVariables = VariablesAttributs()
        Dim P As New Parseur.ClasseParseur
        P.PasseVariables(V, EncodeIN)
        P.Phrase = Phrase
        Dim NewArrayList As New Config.Index.MyRowIDArray
        Dim wTmpArray As New Config.Index.MyRowIDArray
        If IsDataBaseTable() Then
            wTmpArray = DataBaseTable.GetRowIDsFromWhereClause(Phrase).ToConfigIndex
            For i As Int32 = 0 To wTmpArray.Count - 1
                NewArrayList.Add(wTmpArray(i) + 1 + delta)
            Next
        Else
            For i As Integer = 1 To Me.N
                Dim St() As String = RecupLigneTexte(i)
                P.PasseValues(St)
                P.Calcule()
                If P.Resultat = 1 Then
                    NewArrayList.Add(i + delta)
                End If
            Next
            Me.CloseTable()
        End If
        Return NewArrayList
    End Function


#End Region

#Region "Méthodes pour construire une table"
    ''' <summary>
    ''' Starts a new file at mFic with the columns GetKeepVars returns: any reader is closed, the
    ''' file deleted and created anew, and the header written. If creation fails the error is logged
    ''' and FWrite is left as it was.
    ''' </summary>
    Public Sub InitTab(ByVal Vars As MyVariables)
        'Initialise les variables d'une table
        mVariables = Vars.GetKeepVars
        ' Releases any read handle on mFic so that the delete and the FileShare.None creation can
        ' succeed.
        CloseTable()
        System.IO.File.Delete(mFic)
        Try
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try
        
        FWrite = New BinaryWriter(Fs, EncodeOUT)
        SetVariablesHeader()
        mNbRempli = 0
        mNbWarning = 0
    End Sub

    Public Sub InitTab(ByVal Vars As MyVariablesArray)
        'Initialise les variables d'une table
        mVariables = New MyVariables
        ' Same as the overload above, keeping clones of the variables that are kept and not
        ' dropped.
        For i As Int32 = 0 To Vars.Count - 1
            Dim V As MyVariable = Vars(i)
            If V.IsKeep And Not V.IsDrop Then
                mVariables.Add(V.Clone)
            End If
        Next
        CloseTable()
        System.IO.File.Delete(mFic)
        Try
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try

        FWrite = New BinaryWriter(Fs, EncodeOUT)
        SetVariablesHeader()
        mNbRempli = 0
        mNbWarning = 0
    End Sub

    ''' <summary>
    ''' Writes a header copied from another table. If its code page differs from EncodeOUT the
    ''' header is parsed and rewritten in EncodeOUT; otherwise it is written as given, with marker,
    ''' code page and length added when it has none. mVariables and LongueurLigne are set only in
    ''' the rewriting branches, and unlike the other overloads CloseTable is not called first.
    ''' </summary>
    Public Sub InitTab(ByVal Header() As Byte)
        Try
            System.IO.File.Delete(mFic)
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try
        FWrite = New BinaryWriter(Fs, EncodeOUT)

        If MyEncoding.IsEncodedFile(Header) Then
            Dim Code(3) As Byte
            For i As Integer = 0 To 3
                Code(i) = Header(i + 4)
            Next
            EncodeIN = MyEncoding.GetEncodingFromBytes(Code)
            If Not EncodeIN.Equals(EncodeOUT) Then
                LongueurHeader = BitConverter.ToInt32(Header, 8)
                ' Keeps the header body that follows the 12 bytes of marker, code page and length.
                Dim NewHeader(Header.Length - 13) As Byte
                For i As Integer = 0 To NewHeader.Length - 1
                    NewHeader(i) = Header(i + 12)
                Next
                GetVariablesFromHeader(NewHeader)
                SetVariablesHeader()
            Else
                FWrite.Write(Header)
            End If
        Else
            EncodeIN = MyEncoding.GetEncodingFromCodePage(0)
            If Not EncodeIN.Equals(EncodeOUT) Then
                LongueurHeader = BitConverter.ToInt32(Header, 0)
                Dim NewHeader(Header.Length - 5) As Byte
                For i As Integer = 0 To NewHeader.Length - 1
                    NewHeader(i) = Header(i + 4)
                Next
                GetVariablesFromHeader(NewHeader)
                SetVariablesHeader()
            Else
                ' Builds the encoded form: four 255 bytes, EncodeOUT's code page, the length plus
                ' 8, then the old header without its 4-byte length. A 150-byte header whose length
                ' field holds 150 becomes 158 bytes with 158 in that field.
                Dim NewHeader(Header.Length + 7) As Byte
                NewHeader(0) = 255 : NewHeader(1) = 255
                NewHeader(2) = 255 : NewHeader(3) = 255
                Dim Code() As Byte = MyEncoding.GetBytesFromCodePage(EncodeOUT)
                For i As Integer = 0 To 3
                    NewHeader(i + 4) = Code(i)
                Next
                LongueurHeader = BitConverter.ToInt32(Header, 0)
                LongueurHeader += 8
                Code = BitConverter.GetBytes(LongueurHeader)
                For i As Integer = 0 To 3
                    NewHeader(i + 8) = Code(i)
                Next
                For i As Integer = 12 To NewHeader.Length - 1
                    NewHeader(i) = Header(i - 8)
                Next

                FWrite.Write(NewHeader)
            End If

        End If
        mNbRempli = 0
        mNbWarning = 0
    End Sub
    ''' <summary>
    ''' Reopens mFic for appending with a new writer and shared read/write access; the header and
    ''' mNbRempli are left as they are, and RempliFin later sets N from mNbRempli alone.
    ''' </summary>
    Public Sub OpenWriterToAppend()

        Try
            If Fs IsNot Nothing Then
                Fs.Close()
                Fs = Nothing
            End If
            Fs = New FileStream(mFic, FileMode.Append, FileAccess.Write, FileShare.ReadWrite)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try
        FWrite = New BinaryWriter(Fs, EncodeOUT)

    End Sub

    ''' <summary>
    ''' Sets the values into mVariables by position and appends them as one row.
    ''' </summary>
    Public Sub AddRow(ByVal St() As String)
        mVariables.SetValues(St)
        AddRow(mVariables)
    End Sub

    ''' <summary>
    ''' Appends a row by rewriting the file: all rows are copied into a temporary table, the new row
    ''' is added there, and the result replaces this file. mNbRempli is primed with the old count
    ''' before RempliFin, which would otherwise set N to 0, and N is then raised by one.
    ''' </summary>
    Public Sub AddRow(ByVal Vars As MyVariables)
        Dim wTempTable As MyTable = GetCopieTableToAdd()
        ' Forced True writes to the temporary file directly, without the DataBaseTable routing of
        ' the two-argument overload.
        wTempTable.RempliTab(Vars, False, True)
        CloseTable()
        wTempTable.RempliFin()
        wTempTable.CloseTable()
        File.Copy(wTempTable.Fichier, Me.Fichier, True)
        File.Delete(wTempTable.Fichier)
        mNbRempli = mNbLignes
        RempliFin()
        CloseTable()
        mNbLignes += 1
    End Sub

    ''' <summary>
    ''' Takes over Ta's file: Ta is finished and closed, its file copied over this one and deleted,
    ''' and its row count adopted. The columns held in memory are not reloaded.
    ''' </summary>
    Public Function SetCopieTable(ByVal Ta As MyTable)
        Me.CloseTable()
        Ta.RempliFin()
        Ta.CloseTable()
        System.IO.File.Copy(Ta.Fichier, Me.Fichier, True)
        System.IO.File.Delete(Ta.Fichier)
        mNbRempli = Ta.mNbLignes
        mNbLignes = Ta.mNbLignes
        Me.CloseTable()
    End Function

    ''' <summary>
    ''' Creates a temporary table in the TEMP library with the same columns and this table's
    ''' encoding and copies every row into it, as raw bytes when the encodings are equal. Its writer
    ''' stays open so the caller can add rows before RempliFin.
    ''' </summary>
    Public Function GetCopieTableToAdd() As MyTable
        Dim TempFile As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_temp", "selrazo")
        Dim TempTable As New MyTable
        TempTable.NouveauFichier = TempFile
        TempTable.EncodeOUT = EncodeIN
        TempTable.InitTab(mVariables)
        If EncodeIN.Equals(TempTable.EncodeOUT) Then
            For i As Integer = 1 To N
                TempTable.RempliBrut(RecupLigne(i))
            Next
        Else
            For i As Integer = 1 To N
                TempTable.InsertRow(RecupLigneTexte(i))
            Next
        End If
        Return TempTable
    End Function

    ''' <summary>
    ''' Same copy as GetCopieTableToAdd, after which the copy is closed and reloaded through Fichier
    ''' so it can be read at once.
    ''' </summary>
    Public Function GetCopieTable() As MyTable
        Dim TempFile As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_temp", "selrazo")
        Dim TempTable As New MyTable
        TempTable.NouveauFichier = TempFile
        TempTable.EncodeOUT = EncodeIN
        TempTable.InitTab(mVariables)
        If EncodeIN.Equals(TempTable.EncodeOUT) Then
            For i As Integer = 1 To N
                TempTable.RempliBrut(RecupLigne(i))
            Next
        Else
            For i As Integer = 1 To N
                TempTable.InsertRow(RecupLigneTexte(i))
            Next
        End If
        TempTable.CloseTable()
        TempTable.Fichier = TempTable.Fichier
        Return TempTable
    End Function

    ''' <summary>
    ''' Rewrites the file with row i (1-based) replaced by St; other rows go across raw when
    ''' encodings match, otherwise through text. N is unchanged and the columns are not reloaded; an
    ''' i outside 1..N copies every row unchanged.
    ''' </summary>
    Public Sub UpdateRow(ByVal i As Integer, ByVal St() As String)
        Dim TempFile As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_temp", "selrazo")
        Dim NewTable As New MyTable
        NewTable.NouveauFichier = TempFile
        NewTable.EncodeOUT = EncodeIN
        NewTable.InitTab(mVariables)
        If EncodeIN.Equals(NewTable.EncodeOUT) Then
            For x As Integer = 1 To N
                If x <> i Then
                    NewTable.RempliBrut(RecupLigne(x))
                Else
                    NewTable.InsertRow(St)
                End If
            Next
        Else
            Dim NewSt() As String
            For x As Integer = 1 To N
                NewSt = RecupLigneTexte(x)
                If x <> i Then
                    NewTable.InsertRow(NewSt)
                Else
                    NewTable.InsertRow(St)
                End If
            Next
        End If
        CloseTable()
        NewTable.RempliFin()
        NewTable.CloseTable()
        System.IO.File.Copy(TempFile, Me.Fichier, True)
        System.IO.File.Delete(TempFile)
    End Sub

    ''' <summary>
    ''' Rewrites the file without row i and lowers N by one.
    ''' </summary>
    Public Sub DeleteRow(ByVal i As Integer)
        Dim TempFile As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_temp", "selrazo")
        Dim NewTable As New MyTable
        NewTable.NouveauFichier = TempFile
        NewTable.EncodeOUT = EncodeIN
        NewTable.InitTab(mVariables)
        If EncodeIN.Equals(NewTable.EncodeOUT) Then
            For x As Integer = 1 To N
                If x <> i Then
                    NewTable.RempliBrut(RecupLigne(x))
                End If
            Next
        Else
            Dim NewSt() As String
            For x As Integer = 1 To N
                NewSt = RecupLigneTexte(x)
                If x <> i Then
                    NewTable.InsertRow(NewSt)
                End If
            Next
        End If
        CloseTable()
        NewTable.RempliFin()
        NewTable.CloseTable()
        System.IO.File.Copy(TempFile, Me.Fichier, True)
        System.IO.File.Delete(TempFile)
        mNbLignes -= 1
    End Sub

    ''' <summary>
    ''' Rewrites the file without the rows whose numbers are in Index, then reloads it. Contains
    ''' uses Equals on boxed values, so entries must be boxed Integers: a Long or String with the
    ''' same number does not match.
    ''' </summary>
    Public Sub DeleteRows(ByVal Index As ArrayList)
        Dim TempFile As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_SupprimeLigne", "selrazo")
        Dim NewTable As New MyTable
        NewTable.NouveauFichier = TempFile
        NewTable.EncodeOUT = EncodeIN
        NewTable.InitTab(VariablesAttributs)
        ' Here the new table's EncodeIN is compared with this table's EncodeOUT; the fallback
        ' rewrites each row from its text through RempliTab with Brute set.
        If NewTable.EncodeIN.Equals(EncodeOUT) Then
            For x As Integer = 1 To N
                If Not Index.Contains(x) Then
                    NewTable.RempliBrut(RecupLigne(x))
                End If
            Next
        Else
            Dim V As MyVariables = VariablesAttributs()
            Dim NewSt() As String
            For x As Integer = 1 To N
                If Not Index.Contains(x) Then
                    NewSt = RecupLigneTexte(x)
                    V.SetValues(NewSt)
                    NewTable.RempliTab(V, True)
                End If
            Next
        End If
        CloseTable()
        NewTable.RempliFin()
        NewTable.CloseTable()
        File.Copy(TempFile, Fichier, True)
        File.Delete(TempFile)
        Fichier = Fichier

    End Sub

    ''' <summary>
    ''' Writes one row from Vars. With no columns and nothing written yet, the header is first
    ''' created from Vars, and an empty Vars does nothing. With Forced False the call goes through
    ''' the two-argument overload, which can route to DataBaseTable. Values are copied into
    ''' mVariables raw or converted, then each kept column writes itself with EncodeOUT.
    ''' </summary>
    Public Sub RempliTab(ByVal Vars As MyVariables, ByVal Brute As Boolean, ByVal Forced As Boolean)
        If mVariables.Count = 0 And mNbRempli = 0 Then
            If Vars.Count > 0 Then
                InitTab(Vars)
            Else
                Exit Sub
            End If
        End If
        If Forced = False Then
            RempliTab(Vars, Brute)
            Exit Sub
        End If
        If Brute Then
            mVariables.SetValuesBrute(Vars)
        Else
            mVariables.SetValues(Vars)
        End If

        Dim V As MyVariable
        For i As Int32 = 0 To mVariables.Count - 1
            V = mVariables.Item(i)
            If V.IsKeep And Not V.IsDrop Then
                ' Attached only for this write, so a conversion warning is counted and reported
                ' with the current row; removing it afterwards keeps handlers from piling up on
                ' the shared variable.
                AddHandler V.InfoLog, AddressOf onInfologWarningType
                V.WriteValue(FWrite, EncodeOUT)
                RemoveHandler V.InfoLog, AddressOf onInfologWarningType
            End If
        Next
        mNbRempli += 1
    End Sub

    Public Function IsDataBaseTable() As Boolean
        If DataBaseTable IsNot Nothing Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Writes through DataBaseTable when there is one, otherwise appends to the file.
    ''' </summary>
    Public Sub RempliTab(ByVal Vars As MyVariables, ByVal Brute As Boolean)
        If IsDataBaseTable() Then
            DataBaseTable.AddRow(Vars)
        Else
            RempliTab(Vars, Brute, True)
        End If
    End Sub

    ''' <summary>
    ''' Writes already encoded column bytes, item i of ABytes for column i, skipping columns not
    ''' kept or dropped.
    ''' </summary>
    Public Sub RempliTab(ByVal Vars As MyVariables, ByVal ABytes As MyVariablesBytesArray)
        If mVariables.Count = 0 And mNbRempli = 0 Then
            If Vars.Count > 0 Then
                InitTab(Vars)
            Else
                Exit Sub
            End If
        End If


        Dim bValue() As Byte
        Dim V As MyVariable
        For i As Int32 = 0 To mVariables.Count - 1
            V = mVariables.Item(i)
            bValue = ABytes.Item(i)
            If V.IsKeep And Not V.IsDrop Then
                FWrite.Write(bValue)
            End If
        Next
        mNbRempli += 1
    End Sub

    ''' <summary>
    ''' Clears values left from the previous row, sets the new ones by position and appends the row
    ''' to the file, bypassing DataBaseTable.
    ''' </summary>
    Public Sub InsertRow(ByVal St() As String)
        mVariables.ClearValeurs()
        mVariables.SetValues(St)
        RempliTab(mVariables, False, True)
    End Sub

    ''' <summary>
    ''' Appends bytes as they are. B has to be exactly LongueurLigne bytes: N is later derived from
    ''' the file length divided by the row width, and reads step by that width.
    ''' </summary>
    Public Sub RempliBrut(ByVal B() As Byte)
        mNbRempli += 1
        FWrite.Write(B)
    End Sub

    ''' <summary>
    ''' Adds column V by rewriting the file, giving every row a zero-filled value of
    ''' GetBytesCount(V) bytes. With First False and After empty it goes last, with First it goes
    ''' first, otherwise right after the column named After: A, B, C with After "B" give A, B, V, C.
    ''' Rows move as raw bytes, the file is reloaded, and True is returned.
    ''' </summary>
    Public Function AddVariable(ByVal V As MyVariable, ByVal First As Boolean, ByVal After As String) As Boolean
        Dim NewTable As New MyTable
        Dim NewTableCmd As String = GetFreeFile("TEMP", "_DBAddColumn", "selrazo")
        NewTable.NouveauFichier = NewTableCmd
        NewTable.EncodeOUT = EncodeIN

        Dim nb As Integer = Selrazo.Parseur.MyVariables.GetBytesCount(V, EncodeIN)
        Dim mBytes(nb - 1) As Byte
        If (First = False) And (After = "") Then
            Dim Vars As MyVariables = mVariables.Clone
            Vars.Add(V)
            NewTable.InitTab(Vars)
            For i As Integer = 1 To N
                Dim Bar As MyVariablesBytesArray = RecupLigneByte(i)
                Bar.Add(V, mBytes, EncodeOUT, True)
                NewTable.RempliBrut(Bar.GetBytes)
            Next
        ElseIf First Then
            Dim Vars As New MyVariables
            Vars.Add(V)
            For i As Int32 = 0 To mVariables.Count - 1
                Vars.Add(mVariables.Item(i).Clone)
            Next
            NewTable.InitTab(Vars)
            For i As Integer = 1 To N
                Dim Bar As MyVariablesBytesArray = RecupLigneByte(i)
                Bar.Insert(0, mBytes)
                NewTable.RempliBrut(Bar.GetBytes)
            Next

        Else
            Dim i As Int32 = mVariables.IndiceVariable(After)
            Dim Vars As New MyVariables
            For j As Int32 = 0 To mVariables.Count - 1
                Vars.Add(mVariables.Item(j).Clone)
                If j = i Then
                    Vars.Add(V)
                End If
            Next

            NewTable.InitTab(Vars)
            For j As Integer = 1 To N
                Dim Bar As MyVariablesBytesArray = RecupLigneByte(j)
                Bar.Insert(i + 1, mBytes)
                NewTable.RempliBrut(Bar.GetBytes)
            Next
        End If
        NewTable.RempliFin()
        NewTable.CloseTable()
        CloseTable()
        System.IO.File.Copy(NewTableCmd, Me.Fichier, True)
        System.IO.File.Delete(NewTableCmd)
        Me.Fichier = Me.Fichier
        Return True
    End Function

    ''' <summary>
    ''' Replaces column VOld by VNew and rewrites every row from its text, so type or length changes
    ''' go through conversion. With IsFirst or VAfter the column also moves, first or right after
    ''' VAfter, the others keeping their order; otherwise VOld's attributes are overwritten in
    ''' place. The file is reloaded and True returned.
    ''' </summary>
    Public Function AlterVariable(ByVal VOld As MyVariable, ByVal VNew As MyVariable, ByVal VAfter As MyVariable, ByVal IsFirst As Boolean) As Boolean
        Dim TypesDifferent As Boolean = True
        Dim Vars As MyVariables = mVariables.Clone
        Dim NewTable As New MyTable
        NewTable.NouveauFichier = GetFreeFile("TEMP", "_TempModif", "selrazo")
        NewTable.EncodeOUT = EncodeIN
        If (VAfter IsNot Nothing) Or IsFirst Then
            Dim NewVar As New MyVariables
            Dim iBefore As Int32 = -1
            If Not VAfter Is Nothing Then
                iBefore = Vars.IndiceVariable(VAfter.Nom)
            End If
            Dim iIn As Int32 = Vars.IndiceVariable(VOld.Nom)
            Dim IndexBytes As New Database.Index.MyRowIDArray
            If IsFirst Then
                IndexBytes.Add(iIn)
                NewVar.Add(VNew)
                For i As Int32 = 0 To Vars.Count - 1
                    Dim v As MyVariable = Vars(i).Clone
                    If i < iIn Then
                        IndexBytes.Add(i + 1) : NewVar.Add(v)
                    ElseIf i > iIn Then
                        IndexBytes.Add(i) : NewVar.Add(v)
                    End If
                Next
            Else
                ' Walks the old columns, skipping VOld and adding VNew right after VAfter: A, B,
                ' C, D with VOld B and VAfter D give A, C, D, VNew.
                For i As Int32 = 0 To Vars.Count - 1
                    Dim v As MyVariable = Vars(i).Clone
                    If i < iBefore And i < iIn Then
                        IndexBytes.Add(i) : NewVar.Add(v)
                    ElseIf i > iBefore And i > iIn Then
                        IndexBytes.Add(i) : NewVar.Add(v)
                    ElseIf i < iBefore And i > iIn Then
                        IndexBytes.Add(i - 1) : NewVar.Add(v)
                    ElseIf i > iBefore And i < iIn Then
                        IndexBytes.Add(i + 1) : NewVar.Add(v)
                    ElseIf i = iBefore And i < iIn Then
                        IndexBytes.Add(i) : IndexBytes.Add(iIn)
                        NewVar.Add(v) : NewVar.Add(VNew)
                    ElseIf i = iBefore And i > iIn Then
                        IndexBytes.Add(i - 1) : IndexBytes.Add(iIn)
                        NewVar.Add(v) : NewVar.Add(VNew)
                    End If
                Next
            End If
            ' Vars keeps the old column order with VOld renamed to VNew's name; each row is read
            ' as text into Vars and then handed to NewVar through SetValues.
            Vars.Variable(VOld.Nom).Nom = VNew.Nom
            NewTable.InitTab(NewVar)
            For i As Integer = 1 To N
                Dim OldSt() As String = RecupLigneTexte(i)
                Vars.SetValues(OldSt)
                NewVar.SetValues(Vars)
                NewTable.RempliTab(NewVar, False)
            Next
        Else
            If Vars.VariableExiste(VOld.Nom) Then
                Dim TempV As MyVariable = Vars.Variable(VOld.Nom)
                TempV.Nom = VNew.Nom
                TempV.mType = VNew.mType
                TempV.Label = VNew.Label
                TempV.mFormat = VNew.mFormat
                TempV.Longueur = VNew.Longueur
            End If
            NewTable.InitTab(Vars)
            For i As Integer = 1 To N
                Dim OldSt() As String = RecupLigneTexte(i)
                Vars.SetValues(OldSt)
                NewTable.RempliTab(Vars, False)
            Next

        End If
        NewTable.RempliFin()
        NewTable.CloseTable()
        CloseTable()
        System.IO.File.Copy(NewTable.Fichier, Me.Fichier, True)
        System.IO.File.Delete(NewTable.Fichier)
        Me.Fichier = Me.Fichier

        Return True
    End Function

    ''' <summary>
    ''' Removes column Nom by rewriting each row as raw bytes without that item, then reloads the
    ''' file and returns True. Returns False, changing nothing, unless removing Nom leaves fewer
    ''' columns but at least one.
    ''' </summary>
    Public Function DropVariable(ByVal Nom As String) As Boolean
        Dim NewTable As New MyTable
        Dim NewTableCmd As String = GetFreeFile("TEMP", "_DBDropColumn", "selrazo")
        NewTable.NouveauFichier = NewTableCmd
        NewTable.EncodeOUT = EncodeIN

        Dim Vars As MyVariables = mVariables.Clone
        Vars.Remove(Nom)
        If Vars.Count < mVariables.Count And Vars.Count > 0 Then

            NewTable.InitTab(Vars)
            Dim Index As Int32 = mVariables.IndiceVariable(Nom)

            For i As Integer = 1 To N

                Dim Bar As MyVariablesBytesArray = RecupLigneByte(i)
                ' The index is 0-based, matching the item order of the row bytes.
                Bar.RemoveAt(Index)
                NewTable.RempliBrut(Bar.GetBytes)
            Next

            NewTable.RempliFin()
            NewTable.CloseTable()
            CloseTable()
            System.IO.File.Copy(NewTableCmd, Me.Fichier, True)
            System.IO.File.Delete(NewTableCmd)
            Me.Fichier = Me.Fichier
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Appends all rows of Ta to this table, whose writer has to be open already, then calls
    ''' RempliFin and closes Ta. Without KeepVars rows are copied whole; with KeepVars only this
    ''' table's columns are taken from Ta by name, in this table's order. Equal encodings copy
    ''' bytes; otherwise values go through text or SetValues.
    ''' </summary>
    Public Sub RempliBrutFromTable(ByVal Ta As MyTable, ByVal KeepVars As Boolean)
        If Not KeepVars Then

            If Ta.EncodeIN.Equals(EncodeOUT) Then
                For i As Int32 = 1 To Ta.N
                    Dim b() As Byte = Ta.RecupLigne(i)
                    ' A shorter source row is padded with zero bytes to this table's width, as
                    ' when this layout has extra trailing columns; a longer one is written as is.
                    If b.Length < Me.LongueurLigne Then
                        ReDim Preserve b(Me.LongueurLigne - 1)
                    End If
                    RempliBrut(b)
                Next
            Else
                Dim V As MyVariables = VariablesAttributs()
                For i As Integer = 1 To Ta.N
                    Dim Row() As String = Ta.RecupLigneTexte(i)
                    V.SetValues(Row)
                    RempliTab(V, False)
                Next
            End If

        Else
            Dim V As MyVariables = VariablesAttributs()
            If Ta.EncodeIN.Equals(EncodeOUT) Then
                For i As Int32 = 1 To Ta.N
                    Dim b() As Byte = Ta.RecupLigne(i, V)
                    RempliBrut(b)
                Next
            Else
                For i As Integer = 1 To Ta.N
                    Dim bo() As Byte = Ta.RecupLigne(i, V)
                    V.SetValues(bo, Ta.EncodeIN)
                    RempliTab(V, False)
                Next
            End If
        End If
        RempliFin()
        Ta.CloseTable()
    End Sub

    ''' <summary>
    ''' Same as the overload above, except that a padded row receives BAdd in its last bytes: a
    ''' 20-byte source row in a 25-byte layout with 5 bytes of BAdd gets them at offsets 20 to 24.
    ''' </summary>
    Public Sub RempliBrutFromTable(ByVal Ta As MyTable, ByVal KeepVars As Boolean, ByVal BAdd() As Byte)
        If Not KeepVars Then

            If Ta.EncodeIN.Equals(EncodeOUT) Then
                For i As Int32 = 1 To Ta.N
                    Dim b() As Byte = Ta.RecupLigne(i)
                    If b.Length < Me.LongueurLigne Then
                        ReDim Preserve b(Me.LongueurLigne - 1)
                        Buffer.BlockCopy(BAdd, 0, b, b.Length - BAdd.Length, BAdd.Length)
                    End If
                    RempliBrut(b)
                Next
            Else
                Dim V As MyVariables = VariablesAttributs()
                For i As Integer = 1 To Ta.N
                    Dim Row() As String = Ta.RecupLigneTexte(i)
                    V.SetValues(Row)
                    RempliTab(V, False)
                Next
            End If

        Else
            Dim V As MyVariables = VariablesAttributs()
            If Ta.EncodeIN.Equals(EncodeOUT) Then
                For i As Int32 = 1 To Ta.N
                    Dim b() As Byte = Ta.RecupLigne(i, V)
                    RempliBrut(b)
                Next
            Else
                For i As Integer = 1 To Ta.N
                    Dim bo() As Byte = Ta.RecupLigne(i, V)
                    V.SetValues(bo, Ta.EncodeIN)
                    RempliTab(V, False)
                Next
            End If
        End If
        RempliFin()
        Ta.CloseTable()
    End Sub
    ''' <summary>
    ''' Ends a write: closing the writer also closes the file, and N becomes the rows written since
    ''' InitTab. Called when nothing was written, it sets N to 0, which is why AddRow sets mNbRempli
    ''' first.
    ''' </summary>
    Public Sub RempliFin()
        If FWrite IsNot Nothing Then
            FWrite.Close()
        End If
        mNbLignes = mNbRempli
        mNbRempli = 0
        mNbWarning = 0
        RaiseEvent AffichePanel(0, "")
    End Sub

    ''' <summary>
    ''' Closes reader and stream and forgets the loaded block and the cursor, so the next row read
    ''' reopens the file and skips the header. The writer is closed by RempliFin, not here.
    ''' </summary>
    Public Sub CloseTable()
        If FRead IsNot Nothing Then FRead.Close()
        mNbRecup = 0
        mLMin = 0
        mLMax = 0
        If Fs IsNot Nothing Then
            Fs.Close()
        End If
    End Sub

    ''' <summary>
    ''' Checks by copying the file to TEMP, deleting it and copying it back. Returns True if any
    ''' step fails. The TEMP copy is deleted unless the table file is missing.
    ''' </summary>
    Public Function IsLockFichier() As Boolean

        ' The probe copy is named in TEMP; the real test is whether the table file can be deleted
        ' and restored.
        Dim FBack As String = GetFreeFile("TEMP", "_templock", ".selrazo")
        IsLockFichier = True
        Try
            File.Copy(Fichier, FBack)
            ' File.Delete fails while the file is open elsewhere without delete sharing, which
            ' leaves the result True.
            File.Delete(Fichier)
            File.Copy(FBack, Fichier, True)
            IsLockFichier = False
        Catch ex As System.Exception
        Finally
            If File.Exists(FBack) AndAlso File.Exists(Fichier) Then File.Delete(FBack)
        End Try
        Return IsLockFichier
    End Function

    ''' <summary>
    ''' Reads the header and derives the row count, opening the source three times: once with
    ''' iso-8859-1 to find the encoding, once to parse the header in that encoding, and once for the
    ''' length. N is (length - header) / row width, e.g. (1200 - 200) / 50 = 20 rows; NbPages, block
    ''' bounds and cursor are reset from it.
    ''' </summary>
    Public Sub CalculN()
        Dim Bytes() As Byte = {}
        Array.Resize(Bytes, 1)
        SetStream()
        SetStreamReader(System.Text.Encoding.GetEncoding("iso-8859-1"))

        Dim CodePage As Byte() = FRead.ReadBytes(4)
        If MyEncoding.IsEncodedFile(CodePage) Then
            CodePage = FRead.ReadBytes(4)
            EncodeIN = MyEncoding.GetEncodingFromBytes(CodePage)
        Else
            ' A file without the encoded mark is read as iso-8859-1.
            EncodeIN = Text.Encoding.GetEncoding("iso-8859-1")
        End If
        FRead.Close()
        If Not IsStream Then Fs.Close()

        SetStream()
        SetStreamReader(EncodeIN)
        Try
            ' Finally closes the source even when parsing throws, so the Fichier setter's fallback
            ' does not leave the file open.
            GetVariablesFromHeader()
        Finally
            FRead.Close()
            If Not IsStream Then
                Fs.Close()
            End If
        End Try

        SetStream()
        If Not IsStream Then
            ' The Double quotient is rounded when stored in the Int32 count.
            mNbLignes = (Fs.Length - CDbl(LongueurHeader)) / CDbl(LongueurLigne)
        Else
            mNbLignes = (mS.Length - CDbl(LongueurHeader)) / CDbl(LongueurLigne)
        End If
        NbPages = Math.Ceiling(mNbLignes / mNbObsPage)
        If Not IsStream Then Fs.Close() Else mS.Close()
        mLMin = 0 : mLMax = 0
        mNbRecup = 0

    End Sub

    ''' <summary>
    ''' Opens mFic for reading, or a fresh resource stream in resource mode; the previous stream is
    ''' not closed here.
    ''' </summary>
    Private Sub SetStream()
        If Not IsStream Then
            Fs = New FileStream(mFic, FileMode.Open, System.IO.FileAccess.Read)
        Else
            mS = mAss.GetManifestResourceStream(mFicAss)
        End If
    End Sub

    ''' <summary>
    ''' FileStream(path, mode) opens with read and write access; GetHeader and
    ''' RecupPremiereLigneBrute use it.
    ''' </summary>
    Private Sub SetStream(ByVal FMode As FileMode)
        If Not IsStream Then
            Fs = New FileStream(mFic, FMode)
        Else
            mS = mAss.GetManifestResourceStream(mFicAss)
        End If
    End Sub

    ''' <summary>
    ''' Explicit access and sharing; the row readers pass Read with ReadWrite sharing, so a writer
    ''' can hold the file at the same time.
    ''' </summary>
    Private Sub SetStream(ByVal FAccess As System.IO.FileAccess, ByVal FShare As System.IO.FileShare)
        If Not IsStream Then
            Fs = New FileStream(mFic, FileMode.Open, FAccess, FShare)
        Else
            mS = mAss.GetManifestResourceStream(mFicAss)
        End If
    End Sub
    ''' <summary>
    ''' Wraps whichever stream is active; closing this reader also closes that stream.
    ''' </summary>
    Private Sub SetStreamReader(ByVal Enc As System.Text.Encoding)
        If Not IsStream Then
            FRead = New BinaryReader(Fs, Enc)
        Else
            FRead = New BinaryReader(mS, Enc)
        End If
    End Sub

    ''' <summary>
    ''' Header size: 22 fixed bytes (marker 4, code page 4, length 4, date 8, count 2), 4 per column
    ''' for its stored position and 9 for its four Int16 lengths and flag byte, then per column the
    ''' name, format and label bytes each with a one-byte prefix, 2 for the length and 1 for the
    ''' type. One column AGE with empty format and label at one byte per character: 22 + 4 + 9 + 4 +
    ''' 2 + 1 + 1 + 1 = 44. Each Position gets the running total before its strings.
    ''' </summary>
    Public Function GetVariablesHeaderLength() As Int32
        'Position de la la position de la première variable
        Dim K As Int32 = 22 + (mVariables.Count * 4) + (mVariables.Count * 9)
        For i As Int32 = 0 To mVariables.Count - 1
            Dim MyVar As MyVariable = mVariables.Item(i)
            MyVar.Position = K
            K += EncodeOUT.GetByteCount(MyVar.Nom) + 1
            K += 2
            K += EncodeOUT.GetByteCount(MyVar.mFormat) + 1
            K += EncodeOUT.GetByteCount(MyVar.Label) + 1
            K += 1
        Next
        Return K
    End Function

    ''' <summary>
    ''' Writes the header for mVariables at the writer's position, in the order
    ''' GetVariablesHeaderLength counts, fixing each column's stored length from its type and
    ''' turning each Position into a row offset; LongueurLigne is set last by the same width rules
    ''' as GetVariablesFromHeader.
    ''' </summary>
    Public Sub SetVariablesHeader()
        'Initialise le Header d'une table

        Dim Mv As MyVariable

        ' Computed before anything is written because the length is stored inside the header; it
        ' also fills the Position values written just below.
        LongueurHeader = GetVariablesHeaderLength()

        'Header 4 byte identique pour tous les fichiers.
        FWrite.Write(CByte(255))
        ' Four 255 bytes open every header written here; InitTab(Header) builds the same mark when
        ' adding a code page.
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(MyEncoding.GetCodePageFromEncoding(EncodeOUT))
        'Longueur header
        FWrite.Write(LongueurHeader)
        'Date de création
        FWrite.Write(Now.ToOADate)
        'Nombre de variables
        FWrite.Write(CShort(mVariables.Count))
        'Position de la la position de la première variable
        For i As Int32 = 0 To mVariables.Count - 1
            ' These are the header-side Position values from GetVariablesHeaderLength; the loop
            ' below then overwrites Position with row offsets.
            FWrite.Write(mVariables.Item(i).Position)
        Next
        Dim LObs As Integer = 0
        For i As Int32 = 0 To mVariables.Count - 1
            'Ecriture de l'attribut de chaque variable !
            Mv = mVariables.Item(i)
            ' From here on Position is the column's offset within a row.
            Mv.Position = LObs
            FWrite.Write(CShort(EncodeOUT.GetByteCount(Mv.Nom)))
            ' Read back into mL(1), and the byte 1 below into mL(4), by GetVariablesFromHeader.
            FWrite.Write(CShort(2)) ' pour gérer le code du type
            FWrite.Write(CShort(EncodeOUT.GetByteCount(Mv.mFormat)))
            FWrite.Write(CShort(EncodeOUT.GetByteCount(Mv.Label)))
            FWrite.Write(CByte(1))
            FWrite.Write(Mv.Nom)
            Dim nb As Int16 = MyEncoding.GetNbOctetEncoding(EncodeOUT) ' Recupère le nombre d'octet par caractére de l'encodage
            If Mv.mType = TypeDeVariable.C Then
                ' A string column without length takes the length of its current value, or 0 when
                ' there is none.
                If Mv.Longueur = 0 Then
                    If Mv.Valeur <> Nothing Then
                        Mv.Longueur = Mv.Valeur.Length
                    Else
                        Mv.Longueur = 0
                    End If
                End If

                ' The extra byte for wide strings: C(100) at two bytes per character needs 200 + 1
                ' + 1 = 202 bytes.
                If (nb * Mv.Longueur) > 127 Then LObs += 1
            Else
                ' Non-string columns get a fixed length from their type, overriding any length
                ' passed in.
                Select Case Mv.mType
                    Case MyVariable.TypeDeVariable.[Decimal] : Mv.Longueur = 16
                    Case MyVariable.TypeDeVariable.SmallDatetime, _
                         MyVariable.TypeDeVariable.Datetime, _
                         MyVariable.TypeDeVariable.Time, _
                         MyVariable.TypeDeVariable.Numeric, _
                         MyVariable.TypeDeVariable.[Double] : Mv.Longueur = 8
                    Case MyVariable.TypeDeVariable.[Single] : Mv.Longueur = 4
                    Case MyVariable.TypeDeVariable.[Boolean] : Mv.Longueur = 1
                    Case MyVariable.TypeDeVariable.Int16 : Mv.Longueur = 2
                    Case MyVariable.TypeDeVariable.UInt16 : Mv.Longueur = 4
                    Case MyVariable.TypeDeVariable.Int32 : Mv.Longueur = 4
                    Case MyVariable.TypeDeVariable.UInt32 : Mv.Longueur = 8
                    Case MyVariable.TypeDeVariable.Int64 : Mv.Longueur = 8
                    Case MyVariable.TypeDeVariable.UInt64 : Mv.Longueur = 8
                    Case MyVariable.TypeDeVariable.[Byte] : Mv.Longueur = 1
                    Case MyVariable.TypeDeVariable.[SByte] : Mv.Longueur = 2
                End Select
            End If

            If Mv.mType = TypeDeVariable.C Then
                LObs += (nb * Mv.Longueur) + 1
            ElseIf Mv.mType = TypeDeVariable.[Boolean] Then
                LObs += Mv.Longueur
            Else
                LObs += Mv.Longueur + 1
            End If

            ' Written after the adjustments above, so the header holds the length the row widths
            ' were computed from.
            FWrite.Write(CShort(Mv.Longueur))
            FWrite.Write(Mv.mFormat)
            FWrite.Write(Mv.Label)
            FWrite.Write(CByte(Mv.mType))
        Next

        LongueurLigne = LObs
    End Sub

    ''' <summary>
    ''' Returns the first LongueurHeader bytes of the file, closing any reader before and after; a
    ''' failure closing a reader that does not exist is ignored.
    ''' </summary>
    Public Function GetHeader() As Byte()
        Try
            FRead.Close()
        Catch ex As System.Exception
        End Try
        SetStream(FileMode.Open)
        SetStreamReader(EncodeIN)
        Dim header() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseTable()
        Return header
    End Function

    ''' <summary>
    ''' Same steps as GetHeader, so it returns the header bytes.
    ''' </summary>
    Public Function RecupPremiereLigneBrute() As Byte()
        Try
            FRead.Close()
        Catch ex As System.Exception
        End Try
        SetStream(FileMode.Open)
        SetStreamReader(EncodeIN)
        Dim header() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseTable()
        Return header
    End Function
    Public Function RecupDateCreationTab() As Double
        Return mDateFic
    End Function

    ''' <summary>
    ''' Closes, finishes any pending write, which sets N to the rows written since InitTab, then
    ''' deletes the file.
    ''' </summary>
    Public Sub EffaceFichier()
        CloseTable()
        RempliFin()
        System.IO.File.Delete(mFic)
    End Sub

    ''' <summary>
    ''' Shows the table modally in the Donnees form.
    ''' </summary>
    Public Sub ViewData(ByVal Titre As String)
        Dim MyDonnee As New Formes.Donnees(Me, Titre)
        MyDonnee.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        MyDonnee.ShowDialog()
    End Sub

    ''' <summary>
    ''' Returns page i (1-based) of NbObsPage rows by reading forward. When no page has been read
    ''' yet, or after a read error (On Error GoTo L1), the file is reopened and the header skipped;
    ''' whole pages are then skipped: with 1000 rows of 50 bytes per page, page 3 from a fresh start
    ''' skips two 50000-byte pages and returns the third, shorter at the end of the file. When i is
    ''' not past the current page it returns Nothing without reading.
    ''' </summary>
    Public Function GetPage(ByVal i As Int32) As Byte()
        ' Zeroing the block bounds makes the next RecupLigne reopen the file, since GetPage moves
        ' the shared reader.
        mLMin = 0 : mLMax = 0
        Dim f As Boolean = False
L0:
        While i > mPage
            On Error GoTo L1

            If mPage = 0 And Not f Then GoTo L1
            mPage += 1
            If i > mPage Then
                FRead.ReadBytes(mNbObsPage * LongueurLigne)
            Else
                Return FRead.ReadBytes(mNbObsPage * LongueurLigne)
            End If
        End While
        If i < mLMin Then
            FRead.Close()
            mLMin = 0 : mLMax = 0 : mPage = 0
        Else
            Exit Function
        End If
L1:
        mPage = 0
        SetStream(FileAccess.Read, FileShare.ReadWrite)
        SetStreamReader(EncodeIN)
        FRead.ReadBytes(LongueurHeader)
        f = True
        GoTo L0
    End Function

    ''' <summary>
    ''' Sets the cursor so that RecupLigne() next returns NumLigne, and loads the block starting
    ''' there.
    ''' </summary>
    Public Sub PositionneCurseur(ByVal NumLigne As Int32)
        mNbRecup = NumLigne - 1
        PlaceLigne(NumLigne)
    End Sub
    ''' <summary>
    ''' Loads a block starting at row i when i is past the loaded block, reopening first when no
    ''' block is loaded or i lies before it; a row inside the block needs nothing. The reader sits
    ''' just after row mLMax, so it seeks forward i - mLMax - 1 rows: with 5000 rows of 50 bytes and
    ''' 2000 per block, after block 2001..4000, i = 4500 seeks 499 rows (24950 bytes), asks for 1000
    ''' and gets rows 4500..5000.
    ''' </summary>
    Private Sub PlaceLigne(ByVal i As Int32)
        'Place le curseur de l'enregistrement qui sera lu suivant
        Dim F As Boolean = False
L0:
        If i > mLMax Then
            On Error GoTo L1
            ' On the first pass with no block loaded, jump to L1 to reopen and skip the header; F
            ' keeps this from repeating.
            If mLMax = 0 And Not F Then GoTo L1
            Dim NbLBuffer As Int32 = 0
            If mLMax > 0 Then
                FRead.BaseStream.Seek(((i - mLMax - 1) * mLongueurLigne), SeekOrigin.Current)
                NbLBuffer = Math.Min((Me.N - mLMax), mNbObsPage)
            Else
                FRead.BaseStream.Seek(((i - 1) * mLongueurLigne), SeekOrigin.Current)
                NbLBuffer = Math.Min(Me.N, mNbObsPage)
            End If

            mLignesLues = FRead.ReadBytes(NbLBuffer * LongueurLigne)
            mLMin = i
            mLMax = mLMin + (mLignesLues.Length / LongueurLigne) - 1
            ' Nothing read: the file is closed and the block forgotten, so RecupLigne's copy fails
            ' and it returns Nothing.
            If mLignesLues.Length = 0 Then
                FRead.Close()
                mLMin = 0 : mLMax = 0
                Exit Sub
            End If
        ElseIf i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
            GoTo L1
        End If
        Exit Sub
' Reopens with shared read and write access and skips the header, leaving the reader on row 1.
L1:
        SetStream(FileAccess.Read, FileShare.ReadWrite)
        SetStreamReader(EncodeIN)
        FRead.ReadBytes(LongueurHeader)
        F = True
        GoTo L0
    End Sub

    ''' <summary>
    ''' Sets the cursor like PositionneCurseur but loads the block through PlaceLigneThreadSafe.
    ''' </summary>
    Public Sub PositionneCurseurThreadSafe(ByVal NumLigne As Int32)
        mNbRecup = NumLigne - 1
        PlaceLigneThreadSafe(NumLigne)
    End Sub
    ''' <summary>
    ''' For a positive i, closes the reader, reopens the file and reads forward from the header in
    ''' blocks aligned on NbObsPage, without seeking: with 2000 rows per block, i = 4500 skips rows
    ''' 1..2000 and 2001..4000 and loads 4001..6000, or up to the last row. Only mLMax is cleared
    ''' beforehand; mLMin keeps its value until a block is counted. Returns Nothing.
    ''' </summary>
    Private Function PlaceLigneThreadSafe(ByVal i As Int32)
        'Place le curseur de l'enregistrement qui sera lu suivant
        If FRead IsNot Nothing Then FRead.Close()
        mLMax = 0
        Dim F As Boolean = False
L0:
        If i > mLMax Then
            While i > mLMax
                On Error GoTo L1
                If mLMax = 0 And Not F Then GoTo L1
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                If i > mLMax Then
                    FRead.ReadBytes(mNbObsPage * LongueurLigne)
                Else
                    mLignesLues = FRead.ReadBytes(mNbObsPage * LongueurLigne)
                    ' mLMax is cut to the rows actually read, so the last block ends at N.
                    mLMax = mLMin + (mLignesLues.Length / LongueurLigne) - 1
                    If mLignesLues.Length = 0 Then
                        FRead.Close()
                        mLMin = 0 : mLMax = 0
                        Return Nothing
                    End If
                End If
            End While
            Return Nothing
        ElseIf i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
        Else
            Return Nothing
        End If
L1:
        SetStream(FileAccess.Read, FileShare.ReadWrite)
        SetStreamReader(EncodeIN)
        FRead.ReadBytes(LongueurHeader)
        F = True
        GoTo L0
    End Function

#End Region

#Region "Cynoreln d'une table"

    ''' <summary>
    ''' Adds ".mmt" when missing and migrates to the same path without that extension: "CLIENTS"
    ''' becomes source "CLIENTS.mmt" and destination "CLIENTS".
    ''' </summary>
    Public Sub MigrerTable(ByVal FichierMMT As String)
        If Not FichierMMT.ToUpper.EndsWith(".MMT") Then
            FichierMMT &= ".mmt"
        End If
        Dim FichierSELRAZO As String = FichierMMT.Substring(0, FichierMMT.LastIndexOf("."))
        MigrerTable(FichierMMT, FichierSELRAZO)
    End Sub

    ''' <summary>
    ''' Converts an old table into this format: it is opened with the old reader, string columns are
    ''' widened to their longest value, then every row is written and the file finished. Failures
    ''' opening the source or reading its attributes are logged and end the migration; a source
    ''' without rows writes nothing.
    ''' </summary>
    Public Sub MigrerTable(ByVal FichierMMT As String, ByVal FichierSELRAZO As String)
        'Convertie une table .mmt en Table.selrazo et mets à jour tous les attributs
        If Not (FichierMMT.ToUpper.EndsWith(".MMT") Or FichierMMT.ToUpper.EndsWith(".MIGCOULEUR")) Then FichierMMT &= ".mmt"
        FichierMMT = RenvoiFichier(FichierMMT, ".selrazo", False)
        FichierSELRAZO = RenvoiFichier(FichierSELRAZO, ".selrazo", False)
        Dim MyTableTemp As New ClasseTable_old
        Try
            MyTableTemp.Fichier = FichierMMT
        Catch ex As Exception
            onInfolog(ex.Message)
            Exit Sub
        End Try

        If MyTableTemp.N <= 0 Then Exit Sub
        Dim OldAttr As MyVariables_old
        Try
            OldAttr = MyTableTemp.RecupAttribut
        Catch ex As Exception
            onInfolog(ex.Message)
            Exit Sub
        End Try
        Me.NouveauFichier = FichierSELRAZO
        Dim Vars As MyVariables
        Vars = OldAttr.GetMyVariables
        ' The widening pass has to come first, because the header written with the first row fixes
        ' each string column's width. Rows arrive as "§"-separated text, and fields past the last
        ' column are ignored.
        Dim i As Int32
        'Mettre a jour la taille des variables de type chaine
        For i = 1 To MyTableTemp.N
            Dim TextLigne As String
            Dim StSplit() As String
            TextLigne = MyTableTemp.CellF(i)
            StSplit = TextLigne.Split(New Char() {"§"c})
            Dim j As Int32
            For j = 0 To StSplit.Length - 1
                If j < Vars.Count Then
                    Dim v As MyVariable = Vars.Item(j)
                    If v.mType = MyVariable.TypeDeVariable.C Then
                        If v.Longueur < StSplit(j).Length Then
                            v.Longueur = (StSplit(j).Length)
                        End If
                    End If
                End If
            Next
        Next

        'Copier les données de l'ancienne table
        For i = 1 To MyTableTemp.N
            Dim St() As String
            Dim TextLigne As String
            TextLigne = MyTableTemp.CellF(i)
            St = TextLigne.Split(New Char() {"§"c})
            For j As Integer = 0 To St.Length - 1
                If j < Vars.Count Then
                    Dim V As MyVariable = Vars.Item(j)
                    If Not V Is Nothing Then
                        V.Valeur = St(j)
                    End If
                End If
            Next
            ' Goes through the two-argument RempliTab; since NouveauFichier cleared the columns,
            ' the first row written to the file also writes its header from Vars.
            Me.RempliTab(Vars, False)
        Next
        RempliFin()

        CloseTable()
        onInfolog("NOTE:" & vbTab & "Le fichier ci-dessous a été migré avec succès")
        onInfolog(vbTab & vbTab & "Source:" & vbTab & FichierMMT)
        onInfolog(vbTab & vbTab & "Destination:" & vbTab & FichierSELRAZO)
        onInfolog("")
    End Sub

    Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
        'Convertie tous les 2 repertoires les tables .mmt en Table.selrazo et mets à jour tous les attributs
        Dim i As Int32
        ' Either argument may be a library name from the configuration, replaced here by its
        ' directory.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(Rep1)
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(Rep2)
        If System.IO.Directory.Exists(Rep1) Then
            If System.IO.Directory.Exists(Rep2) Then
                ' Every .mmt file and then every .migcouleur file of Rep1 becomes a .selrazo file
                ' of the same base name in Rep2; a missing directory is only logged.
                Dim Fichiers() As String = System.IO.Directory.GetFiles(Rep1, "*.mmt")
                For i = 0 To Fichiers.Length - 1
                    Dim FichInfo As New System.IO.FileInfo(Fichiers(i))
                    MigrerTable(Fichiers(i), Rep2 & System.IO.Path.DirectorySeparatorChar & FichInfo.Name.Substring(0, FichInfo.Name.LastIndexOf(".")) & ".selrazo")
                Next
                Fichiers = System.IO.Directory.GetFiles(Rep1, "*.migcouleur")
                For i = 0 To Fichiers.Length - 1
                    Dim FichInfo As New System.IO.FileInfo(Fichiers(i))
                    MigrerTable(Fichiers(i), Rep2 & System.IO.Path.DirectorySeparatorChar & FichInfo.Name.Substring(0, FichInfo.Name.LastIndexOf(".")) & ".selrazo")
                Next
            Else
                onInfolog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
            End If
        Else
            onInfolog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Migrates a directory in place.
    ''' </summary>
    Public Sub MigrerRepertoire(ByVal Rep As String)
        MigrerRepertoire(Rep, Rep)
    End Sub

    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    ''' <summary>
    ''' Counts conversion warnings and logs the first 49, prefixed with the row being written: a
    ''' warning while writing the 10th row (mNbRempli 9) reads "Ligne 10".
    ''' </summary>
    Protected Sub onInfologWarningType(ByVal Info As String)
        mNbWarning += 1
        If mNbWarning < 50 Then
            Info = "ATTENTION:" & vbTab & "Ligne " & (mNbRempli + 1).ToString & vbCrLf & Info
            RaiseEvent InfoLog(Info)
        End If
    End Sub

#End Region

#Region "Méthodes statiques"
    ''' <summary>
    ''' Asks for a .selrazo file through a dialog and opens it, or returns Nothing on cancel.
    ''' </summary>
    Public Shared Function Open() As MyTable
        Dim OpenF As New Windows.Forms.Librairies.OpenFile
        OpenF.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        If OpenF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Return Open(OpenF.FileName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the loaded table, or Nothing when it has no rows, which includes a missing file.
    ''' </summary>
    Public Shared Function Open(ByVal Fichier As String) As MyTable
        Dim Ta As New MyTable
        Ta.Fichier = Fichier
        If Ta.N > 0 Then
            Return Ta
        Else
            Return Nothing
        End If
    End Function
#End Region

End Class
