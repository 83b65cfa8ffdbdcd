' Converts a MIF text file, with its optional MID attribute file, into MSH output. The constructor
' finds both files, reads the MIF header up to DATA for the delimiter and columns, and loads every
' MID row into a table written beside the output. Ouvre then drives TraiteBytes, which scans all
' coordinates for the bounds, reopens the MIF and walks it line by line. Each object header is
' classified by GetShape and handed to a reader that consumes its lines and returns the shape of
' the line where it stopped, filling polygon, network or point layers in one shared MyCartes. The
' layer matching the last object read is saved through MyMIGtoMSH.
Imports System.Drawing
Imports System.IO
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections

Namespace Formats.Externes

Partial Public Class MyMIFtoMSH

#Region "Propriétés"

  ''' <summary>
  ''' Kind of the object the main loop in TraiteBytes is about to read; it starts as Region and is
  ''' overwritten by the first GetShape call.
  ''' </summary>
  Public Shape As ShapesEnum = ShapesEnum.Region ' utilisé pour avoir des infos sur le fichier...
  Public mName As String
  Public mRep As String
  Public FSMif As FileStream
  Public FSMid As FileStream
  Public FReadMif As StreamReader
  Public FReadMid As StreamReader
  ''' <summary>
  ''' Separator of MID fields: a tab unless a DELIMITER line in the MIF header replaces it through
  ''' SetDelimiter.
  ''' </summary>
  Public Delimiter As String = Chr(9)
  ''' <summary>
  ''' Set only when a MID file exists and a COLUMNS section produced a table; every layer builder
  ''' checks it before attaching an attribute table.
  ''' </summary>
  Public IsMID As Boolean
  ''' <summary>
  ''' Table of MID rows; each layer created later points its own table at this table's Fichier.
  ''' </summary>
  Public TabShapeSELRAZO As MyTable

#Region "Index"

  Public IDIndex As Integer = -1
  Public Index As Integer = 100
  Public NbCartes As Integer = 0
  ''' <summary>
  ''' Counts of objects read so far; NbReseaux, NbPolys and NbVilles also give each object its
  ''' 1-based position in the file.
  ''' </summary>
  Public NbReseaux As Integer = 0
  Public NbPolys As Integer = 0
  Public NbVilles As Integer = 0

#End Region

#Region "Bounds"

  ''' <summary>
  ''' Extent of every coordinate after DATA, filled by GetBounds and used for the "Cadre" frame map;
  ''' it keeps its default when no coordinate parses.
  ''' </summary>
  Public Bounds As RectangleF
  Public CBounds As RectangleF
  Public Rapport As PointF
  Public Translate As PointF

#End Region

#Region "Ecriture"

  ''' <summary>
  ''' Layer keys for points, networks and polygons, derived from the file name in TraiteBytes.
  ''' </summary>
  Public GRPoints As String
  Public GRReseaux As String
  Public GRPolys As String
  Public IsNewCarte As Boolean = False
  ''' <summary>
  ''' Shared collection into which every reader adds its objects; created in TraiteBytes and
  ''' disposed at its end.
  ''' </summary>
  Public Cs As MyCartes

  ''' <summary>
  ''' Output path without its extension; the .selrazo table and the MSH files are named from it.
  ''' </summary>
  Public RacineMSH As String

#End Region

#End Region

  Public Sub New(ByVal PathMIF As String, ByVal PathMSH As String)
    ' Example: "out/roads.msh" gives "out/roads"; a path without a dot makes LastIndexOf return -1
    ' and Substring throw.
    Me.RacineMSH = PathMSH.Substring(0, PathMSH.LastIndexOf("."))
    If File.Exists(PathMIF) Then
      ' Order matters: GetFileInfo opens the MIF reader and, when a MID exists, consumes the
      ' header through DATA before Ouvre processes the geometry.
      GetFileInfo(PathMIF)
      Ouvre()
    Else
      Throw New Exception("ERREUR:" & vbTab & "Le fichier " & PathMIF & " n'existe pas.")
    End If
  End Sub

#Region "Methodes"

  ''' <summary>
  ''' Reads MIF header lines until DATA, picking up DELIMITER and COLUMNS; it returns Nothing when
  ''' no COLUMNS section yields a column, so IsMID stays False.
  ''' </summary>
  Private Function GetMID() As MyTable

    Dim St As String
    Dim SplitSt() As String
    Dim Nb As Integer
    Dim T As MyTable

    St = FReadMif.ReadLine
    ' In VB a string compared with Nothing is compared with the empty string, so the scan also
    ' stops on a blank line, not only at end of file.
    Do While St <> Nothing
      If St.ToUpper.StartsWith("DELIMITER") Then
        SetDelimiter(St)
      End If
      ' "Columns 3" splits into "Columns" and "3"; the count is converted implicitly from the
      ' second token and that many following lines are read as column definitions.
      If St.ToUpper.StartsWith("COLUMNS") Then
        SplitSt = St.Split(" ")
        If SplitSt.Length > 0 Then
          Nb = SplitSt(1)
          T = GetColumns(T, Nb)
        End If
      End If
      ' DATA ends the header and leaves the reader on the line after it.
      If St.ToUpper.Trim = "DATA" Then Exit Do
      Try
        St = FReadMif.ReadLine
      Catch ex As Exception
        Exit Do
      End Try
    Loop

    Return T

  End Function

  ''' <summary>
  ''' Reads Nb column definitions from the MIF, then every MID row into a new table; if no
  ''' definition parses, the given table is returned unchanged.
  ''' </summary>
  Public Function GetColumns(ByVal Table As MyTable, ByVal Nb As Integer) As MyTable

    Dim Vars As New MyVariables
    For i As Integer = 0 To Nb - 1
      Dim St As String = FReadMif.ReadLine
      Dim V As MyVariable = GetVar(Vars, St)
      ' A definition with a single token gives Nothing and is skipped, so Vars can hold fewer than
      ' Nb entries.
      If V IsNot Nothing Then
        Vars.Add(V)
      End If
    Next

    If Vars.Count > 0 Then

      Table = New MyTable
      ' The attribute table is written next to the output as <root>.selrazo.
      Table.NouveauFichier = Me.RacineMSH & ".selrazo"

      Dim St As String = FReadMid.ReadLine
      ' Same Nothing-as-empty rule: an empty MID line ends the reading of rows.
      Do While St <> Nothing
        ' Quotes around text fields are removed before splitting; a line made only of quotes
        ' becomes empty and adds no row.
        St = St.Replace("""", "")
        If St <> Nothing Then
          Dim SplitSt() As String = St.Split(Delimiter)

          ' The same MyVariable objects are reused for every row and fields are assigned by
          ' position, so a row with fewer fields than columns leaves the remaining variables with
          ' the previous row's values.
          For i As Integer = 0 To Vars.Count - 1
            If i < SplitSt.Length Then
              ' Both branches store the raw text; the type set by GetVar stays on the variable.
              If Vars(i).mType = MyVariable.TypeDeVariable.Numeric Then
                Vars(i).Valeur = SplitSt(i)
              Else
                Vars(i).Valeur = SplitSt(i)
              End If
            End If
          Next
          Table.RempliTab(Vars, False)
        Else
          St = St
        End If

        Try
          St = FReadMid.ReadLine()
        Catch ex As Exception : Exit Do
        End Try

      Loop

      Table.RempliFin()
      Table.CloseTable()

      Table.Fichier = Table.Fichier
    End If

    Return Table

  End Function

  ''' <summary>
  ''' Turns one column definition into a variable. Example: "Name Char (30)" becomes "Name
  ''' Char(30)", splits into "Name" and "Char(30)", and gives a character variable named from NAME
  ''' with length 30; "Pop Integer" gives a numeric one.
  ''' </summary>
  Public Function GetVar(ByVal Vs As MyVariables, ByVal St As String) As MyVariable

    ' Removing the space before "(" keeps the type and its size in one token, so the split yields
    ' the name and then the type.
    While St.IndexOf(" (") > 0
      St = St.Replace(" (", "(")
    End While

    St = St.Trim

    Dim SplitSt() As String = St.Split(" ")

    If SplitSt.Length > 1 Then
      Dim Nm As String = SplitSt(0).ToUpper
      Dim St1 As String = GetTypeVar(SplitSt(1))
      Dim V As New MyVariable
      If St1 = "C" Then
        'Lecture de la longueurmax...
        Try
          ' The length is the text between the first "(" and the next ")"; a bare "Char" makes
          ' Substring(0, -1) throw and the Catch falls back to 64.
          Dim St2 As String = SplitSt(1).Substring(SplitSt(1).IndexOf("(") + 1)
          St2 = St2.Substring(0, St2.IndexOf(")"))
          V.SetParams(Vs.GetValideVarName(Nm), "C", Nm, CInt(St2))
        Catch ex As Exception
          V.SetParams(Vs.GetValideVarName(Nm), "C", Nm, 64)
        End Try
      Else
        V.SetParams(Vs.GetValideVarName(Nm), St1, "0", Nm)
      End If
      Return V
    Else
      Return Nothing
    End If

  End Function

  ''' <summary>
  ''' Maps a MIF type name to "N" or "C" by substring search, first match winning: "Decimal(10,2)"
  ''' gives "N", "Char(20)" gives "C", and an unlisted type such as "Date" falls to "C". LOGICAL is
  ''' treated as numeric.
  ''' </summary>
  Public Function GetTypeVar(ByVal St As String) As String
    'SMALLINT, INT, INTEGER, DECIMAL, FLOAT, DOUBLE, SINGLE 
    'CHAR
    'LOGICAL (!)
    '"Fichier d'import - Mapinfo 6.5.doc"
    If St.ToUpper.IndexOf("SMALLINT") >= 0 Then Return "N"
    ' Matching "INT" as a substring already covers SMALLINT and INTEGER, so the later INTEGER test
    ' never decides.
    If St.ToUpper.IndexOf("INT") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("INTEGER") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("DECIMAL") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("FLOAT") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("DOUBLE") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("SINGLE") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("LOGICAL") >= 0 Then Return "N"
    If St.ToUpper.IndexOf("CHAR") >= 0 Then Return "C"
    If St.ToUpper.IndexOf("TEXT") >= 0 Then Return "C"
    Return "C"
  End Function

  ''' <summary>
  ''' Example: 'Delimiter ","' loses the keyword and the quotes and leaves ",". The whole line is
  ''' upper-cased first, so a letter delimiter is stored upper-cased.
  ''' </summary>
  Public Sub SetDelimiter(ByVal St As String)
    St = St.ToUpper.Replace("DELIMITER", "")
    St = St.Replace("""", "")
    Me.Delimiter = St.Trim
  End Sub

#End Region

#Region "Private"

  ''' <summary>
  ''' Opens the MIF with ISO-8859-1 decoding and, when a MID with the same base name sits beside it,
  ''' reads the header and all attributes at once and closes the MID; the MIF reader stays open.
  ''' </summary>
  Private Sub GetFileInfo(ByVal Path As String)
    Dim FI As New FileInfo(Path)
    ' The base name runs up to the last dot, so "a.b.mif" gives "a.b".
    mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
    mRep = FI.DirectoryName & IO.Path.DirectorySeparatorChar
    FSMif = New FileStream(mRep & mName & ".mif", FileMode.Open, FileAccess.Read)

    FReadMif = New StreamReader(FSMif, System.Text.Encoding.GetEncoding("iso-8859-1"))

    If IO.File.Exists(mRep & mName & ".mid") Then
      FSMid = New FileStream(mRep & mName & ".mid", FileMode.Open, FileAccess.Read)
      FReadMid = New StreamReader(FSMid, System.Text.Encoding.GetEncoding("iso-8859-1"))
      TabShapeSELRAZO = GetMID()
      ' IsMID follows the table, not the file: a MID whose MIF has no COLUMNS section leaves it
      ' False.
      If TabShapeSELRAZO IsNot Nothing Then IsMID = True
      FReadMid.Close()
      FSMid.Close()
    End If

  End Sub

  ''' <summary>
  ''' Clears a read-only flag on the MIF for the time of the conversion, restores it afterwards,
  ''' then closes the reader that TraiteBytes opened.
  ''' </summary>
  Public Sub Ouvre()
    Dim FI As FileInfo
    Dim IsRO As Boolean = False
    FI = New FileInfo(mRep & mName & ".mif")
    ' This is an equality test, so only attributes exactly equal to ReadOnly are detected;
    ' ReadOnly combined with another flag such as Archive is not.
    If FI.Attributes = FileAttributes.ReadOnly Then
      IsRO = True
      IO.File.SetAttributes(mRep & mName & ".mif", FileAttributes.Normal)
    End If

    FI = New FileInfo(mRep & mName & ".mif")
    TraiteBytes()

    If IsRO Then
      IO.File.SetAttributes(mRep & mName & ".mif", FileAttributes.ReadOnly)
    End If

    ' These are the second reader and stream, opened by TraiteBytes after GetBounds closed the
    ' first.
    FReadMif.Close()
    FSMif.Close()

  End Sub

  ''' <summary>
  ''' Bounds of every coordinate after the DATA line: the "X Y" lines of regions and polylines and
  ''' the coordinates on Point and Line lines. The file is read from its start (the MID reading has
  ''' already taken the header up to DATA); the MIF reader is closed at the end.
  ''' </summary>
  Private Sub GetBounds()
    Dim MinX, MinY As Double, MaxX, MaxY As Double
    MinX = Double.MaxValue : MinY = Double.MaxValue : MaxX = Double.MinValue : MaxY = Double.MinValue
    Dim IsData As Boolean = False
    For Each St As String In File.ReadLines(mRep & mName & ".mif", System.Text.Encoding.GetEncoding("iso-8859-1"))
      ' Tokens are split on spaces and tabs with empties dropped, so leading blanks add no empty
      ' token.
      Dim Str() As String = St.Trim.Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
      If Not IsData Then
        IsData = St.Trim.ToUpper = "DATA"
      ElseIf Str.Length > 0 Then
        ' Point and Line lines carry coordinates after the keyword, so pairs start at index 1;
        ' other lines count only with exactly two tokens, the form of a vertex line.
        Dim Deb As Integer = If(Str(0).ToUpper = "POINT" Or Str(0).ToUpper = "LINE", 1, 0)
        If Deb = 1 Or Str.Length = 2 Then
          For k As Integer = Deb To Str.Length - 2 Step 2
            Dim X, Y As Double
            ' Parsing uses the invariant culture, so a dot is the decimal separator here, unlike
            ' the CDbl calls of the readers below.
            If Double.TryParse(Str(k), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, X) And Double.TryParse(Str(k + 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Y) Then
              MinX = Math.Min(MinX, X) : MaxX = Math.Max(MaxX, X)
              MinY = Math.Min(MinY, Y) : MaxY = Math.Max(MaxY, Y)
            End If
          Next
        End If
      End If
    Next
    ' Closes the reader opened by GetFileInfo; TraiteBytes opens a fresh one right after, so
    ' parsing restarts from the first line.
    FReadMif.Close()
    FSMif.Close()
    ' MinX <= MaxX holds only if at least one pair parsed; otherwise Bounds keeps its previous
    ' value.
    If MinX <= MaxX Then Bounds = New RectangleF(CSng(MinX), CSng(MinY), CSng(MaxX - MinX), CSng(MaxY - MinY))
  End Sub

  ''' <summary>
  ''' Computes the bounds, reopens the MIF, names the layers, adds a frame map, dispatches each
  ''' object to its reader, then saves the layer matching the last object and disposes the
  ''' collection.
  ''' </summary>
  Public Sub TraiteBytes()


    GetBounds()

    FSMif = New FileStream(mRep & mName & ".mif", FileMode.Open, FileAccess.Read)
    FReadMif = New StreamReader(FSMif, System.Text.Encoding.GetEncoding("iso-8859-1"))
    Me.Cs = New MyCartes

    '********************************************
    '********      Copie du mif dans le msh  *****
    '********************************************

    ' Création des couches...
    IsNewCarte = True
    Me.Cs = New MyCartes
    GRReseaux = mName
    Dim GRBase As String = GRReseaux
    Dim i As Integer = 0
    ' Each name starts as the file name and, while that key exists, becomes the name plus " 0", "
    ' 1" and so on, e.g. "roads" taken gives "roads 0". The three loops check the same list
    ' independently, before any layer is added.
    While Cs.mListeCouches.CleExiste(GRReseaux)
      GRReseaux = GRBase & " " & i.ToString
      i += 1
    End While

    GRPolys = mName
    GRBase = GRPolys
    i = 0
    While Cs.mListeCouches.CleExiste(GRPolys)
      GRPolys = GRBase & " " & i.ToString
      i += 1
    End While

    GRPoints = mName
    GRBase = GRPoints
    i = 0
    While Cs.mListeCouches.CleExiste(GRPoints)
      GRPoints = GRBase & " " & i.ToString
      i += 1
    End While

    IsNewCarte = False

    ' The "Cadre" map traces the Bounds rectangle corner by corner and returns to its first
    ' corner; it is in the collection before SetOrigineBounds runs.
    Dim TmpC As New MyCarte
    TmpC.Identifiant = "Cadre"
    TmpC.mPts("0").AddPoint(Bounds.Left, Bounds.Top, False)
    TmpC.mPts("0").AddPoint(Bounds.Right, Bounds.Top, False)
    TmpC.mPts("0").AddPoint(Bounds.Right, Bounds.Bottom, False)
    TmpC.mPts("0").AddPoint(Bounds.Left, Bounds.Bottom, False)
    TmpC.mPts("0").AddPoint(Bounds.Left, Bounds.Top, True)
    TmpC.SetReelBounds()
    Cs.Add(TmpC, False)

    Cs.SetOrigineBounds()

    If IsMID Then

      TabShapeSELRAZO.Fichier = TabShapeSELRAZO.Fichier

    End If

    Dim PrevShape As ShapesEnum = ShapesEnum.Region
    ' The first line read is the file's first header line; when it classifies as Aucun the loop
    ' starts by reading forward.
    Dim St As String = FReadMif.ReadLine

    Shape = GetShape(St)

    ' Each pass lets the reader for the current shape consume its lines and return the shape of
    ' the line where it stopped; on Aucun the next line is read and classified. The loop ends only
    ' when ReadLine returns Nothing at end of file and Trim inside GetShape throws, which the
    ' Catch turns into Exit While.
    While 1

      Select Case Shape
        Case ShapesEnum.Point : PrevShape = Shape : Shape = GetPoint(St)
        Case ShapesEnum.Region : PrevShape = Shape : Shape = GetPolygone(St)
        Case ShapesEnum.PLine : PrevShape = Shape : Shape = GetPolyLine(St)
        Case ShapesEnum.PLineMultiple : PrevShape = Shape : Shape = GetPolyLineMultiple(St)
        Case ShapesEnum.Line : PrevShape = Shape : Shape = GetLine(St)
      End Select

      Select Case Shape
        Case ShapesEnum.Aucun
          Try
            St = FReadMif.ReadLine
            Shape = GetShape(St)
            If Shape = ShapesEnum.Aucun Then
            Else

            End If
          Catch ex As Exception : Exit While
          End Try
      End Select

    End While

    ' Only the layer matching PrevShape, the kind of the last object read, is saved.
    Dim MyMSH As New MyMIGtoMSH
    If (PrevShape = ShapesEnum.PLine Or PrevShape = ShapesEnum.Line Or PrevShape = ShapesEnum.PLineMultiple) AndAlso Cs.mListeCouches.CleExiste(GRReseaux) Then
      Cs.mListeCouches.SetParentCarte(Cs)
      MyMSH.Save(Me.RacineMSH, Cs.Reseaux(GRReseaux), Cs.Projection, Cs.OrigineBounds, False, False)
    End If

    If PrevShape = ShapesEnum.Region AndAlso Cs.mListeCouches.CleExiste(GRPolys) Then
      Cs.mListeCouches.SetParentCarte(Cs)
      MyMSH.Save(Me.RacineMSH, Cs.Polygones(GRPolys), Cs.Projection, Cs.OrigineBounds, False, False)
    End If

    If PrevShape = ShapesEnum.Point AndAlso Cs.mListeCouches.CleExiste(GRPoints) Then
      Cs.mListeCouches.SetParentCarte(Cs)
      ' The point layer is cast to MyVilles, the type GetPoint creates, for the Save overload that
      ' takes one flag less.
      MyMSH.Save(Me.RacineMSH, CType(Cs.Points(GRPoints), MyVilles), Cs.Projection, Cs.OrigineBounds, False)
    End If

    Cs.Dispose()

  End Sub

  ''' <summary>
  ''' Classification ignores case and surrounding spaces; "PLINE MULTIPLE" is tested before "PLINE"
  ''' because StartsWith("PLINE") would also match it. Any other line, including coordinates, Pen or
  ''' Brush lines, gives Aucun.
  ''' </summary>
  Private Function GetShape(ByVal St As String) As ShapesEnum

    St = St.Trim.ToUpper

    If St.StartsWith("REGION") Then
      Return ShapesEnum.Region
    ElseIf St.StartsWith("PLINE MULTIPLE") Then
      Return ShapesEnum.PLineMultiple
    ElseIf St.StartsWith("PLINE") Then
      Return ShapesEnum.PLine
    ElseIf St.StartsWith("LINE") Then
      Return ShapesEnum.Line
    ElseIf St.StartsWith("POINT") Then
      Return ShapesEnum.Point
    Else
      Return ShapesEnum.Aucun
    End If

  End Function

  ''' <summary>
  ''' Reads a "Region n" object: n parts, each a count line then that many "X Y" lines, into one
  ''' MyPolygone with parts keyed "0", "1", ... Example: "Region 2", "4", four pairs, "3", three
  ''' pairs, "Pen (1,2,0)" gives two parts and returns Aucun from the Pen line.
  ''' </summary>
  Public Function GetPolygone(ByVal St As String) As ShapesEnum

    Dim NbPType As Integer = CInt(St.ToUpper.Replace("REGION", "").Trim())
    ' The polygon layer is created on the first region; with a MID it gets its own table pointing
    ' at the shared attribute file.
    If Not (Cs.mListeCouches.CleExiste(GRPolys)) Then
      Dim TmpPolys As MyPolygones = New Couches.MyPolygones
      If Me.IsMID Then
        TmpPolys.TableSELRAZO = New MyTable
        TmpPolys.TableSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
        TmpPolys.Variables.AddImport(TmpPolys.TableSELRAZO.VariablesAttributs)

      End If
      Cs.mListeCouches.Add(GRPolys, TmpPolys)
    End If

    Dim TmpP As New MyPolygone()
    ' Identifiant is 0-based and the file position 1-based, so the third region gets "2" and 3.
    TmpP.Identifiant = NbPolys.ToString
    TmpP.IndexPostionDansFichier = NbPolys + 1

    Dim J As Integer = 0

    St = FReadMif.ReadLine

    ' A non-numeric count returns Nothing, which converts to ShapesEnum.Aucun (0), so the main
    ' loop resumes with the next line.
    If Not IsNumeric(St.Trim) Then
      Return Nothing
    End If

    Dim Ns As Integer = CInt(St.Trim)

    TmpP.mPts(J.ToString).mOp = New MyTriPointArray

    While J < NbPType

      For i As Integer = 0 To Ns - 1
        St = FReadMif.ReadLine
        ' Runs of spaces collapse to one so that Split(" ") gives X then Y.
        While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
        Dim Str() As String = St.Split(" ")
        ' The dot becomes a comma and CDbl parses with the current culture, so values read
        ' correctly where the comma is the decimal separator.
        Dim XC As Double = CDbl(Str(0).Replace(".", ","))
        Dim YC As Double = CDbl(Str(1).Replace(".", ","))
        TmpP.mPts(J.ToString).AddPointSansRedim(XC, YC, i, False)
      Next

      TmpP.mPts(J.ToString).CalculCentre()

      J += 1
      ' At the end of the file (a last region without Pen or Brush lines) an empty line stands in.
      St = If(FReadMif.ReadLine, "")
      ' After the last part the following line (Pen, Brush or the next header) is not numeric,
      ' ends the loop and is classified by GetShape on return.
      If Not IsNumeric(St.Trim) Then Exit While
      Ns = CInt(St.Trim)
      TmpP.mPts(J.ToString).mOp = New MyTriPointArray

    End While

    Cs.mListeCouches(GRPolys).AddMSH(TmpP, False, False)
    NbPolys += 1
    Return GetShape(St)

  End Function

  ''' <summary>
  ''' "Pline" alone has its point count on the next line, "Pline 5" on the same line; that many "X
  ''' Y" lines then form a single-part MyReseau.
  ''' </summary>
  Public Function GetPolyLine(ByVal St As String) As ShapesEnum

    Dim NbCoordd As Integer
    If St.ToUpper.Trim = "PLINE" Then
      St = FReadMif.ReadLine
      NbCoordd = CInt(St.Trim)
    Else
      NbCoordd = CInt(St.ToUpper.Replace("PLINE", "").Trim)
    End If

    If Not (Cs.mListeCouches.CleExiste(GRReseaux)) Then
      Dim TmpReseaux As MyReseaux = New Couches.MyReseaux
      If Me.IsMID Then
        TmpReseaux.TableSELRAZO = New MyTable
        TmpReseaux.TableSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
        TmpReseaux.Variables.AddImport(TmpReseaux.TableSELRAZO.VariablesAttributs)
      End If
      Cs.mListeCouches.Add(GRReseaux, TmpReseaux)
    End If

    Dim TmpR As New MyReseau
    TmpR.Identifiant = NbReseaux.ToString
    TmpR.IndexPostionDansFichier = NbReseaux + 1
    TmpR.mPts("0").mOp = New MyTriPointArray
    For i As Integer = 0 To NbCoordd - 1
      St = FReadMif.ReadLine()
      While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
      Dim Str() As String = St.Split(" ")
      Dim XC As Double = CDbl(Str(0).Replace(".", ","))
      Dim YC As Double = CDbl(Str(1).Replace(".", ","))
      TmpR.mPts("0").AddPointSansRedim(XC, YC, i, False)
    Next

    TmpR.mPts("0").CalculCentre()

    Cs.mListeCouches(GRReseaux).AddMSH(TmpR, False, False)
    NbReseaux += 1
    ' St now holds the last coordinate line, which classifies as Aucun, so the main loop reads on
    ' from the next line.
    Return GetShape(St)

  End Function

  ''' <summary>
  ''' Same layout as a region: "Pline Multiple 3" announces three sections, each a count line and
  ''' its pairs, stored as parts "0", "1", "2" of one MyReseau in the network layer shared with
  ''' polylines and lines.
  ''' </summary>
  Public Function GetPolyLineMultiple(ByVal St As String) As ShapesEnum

    Dim NbPType As Integer = CInt(St.ToUpper.Replace("PLINE MULTIPLE", "").Trim())
    If Not (Cs.mListeCouches.CleExiste(GRReseaux)) Then
      Dim TmpReseaux As MyReseaux = New Couches.MyReseaux
      If Me.IsMID Then
        TmpReseaux.TableSELRAZO = New MyTable
        TmpReseaux.TableSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
        TmpReseaux.Variables.AddImport(TmpReseaux.TableSELRAZO.VariablesAttributs)
      End If
      Cs.mListeCouches.Add(GRReseaux, TmpReseaux)
    End If

    Dim TmpR As New MyReseau
    TmpR.Identifiant = NbReseaux.ToString
    TmpR.IndexPostionDansFichier = NbReseaux + 1

    Dim J As Integer = 0

    St = FReadMif.ReadLine

    If Not IsNumeric(St.Trim) Then
      Return Nothing
    End If

    Dim Ns As Integer = CInt(St.Trim)

    TmpR.mPts(J.ToString).mOp = New MyTriPointArray

    While J < NbPType

      For i As Integer = 0 To Ns - 1
        St = FReadMif.ReadLine
        While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
        Dim Str() As String = St.Split(" ")
        Dim XC As Double = CDbl(Str(0).Replace(".", ","))
        Dim YC As Double = CDbl(Str(1).Replace(".", ","))
        TmpR.mPts(J.ToString).AddPointSansRedim(XC, YC, i, False)
      Next

      TmpR.mPts(J.ToString).CalculCentre()
      J += 1

      ' At the end of the file (a last multiple polyline without Pen lines) an empty line stands in.
      St = If(FReadMif.ReadLine, "")
      If Not IsNumeric(St.Trim) Then Exit While
      Ns = CInt(St.Trim)
      TmpR.mPts(J.ToString).mOp = New MyTriPointArray

    End While

    Cs.mListeCouches(GRReseaux).AddMSH(TmpR, False, False)
    NbReseaux += 1
    Return GetShape(St)

  End Function

  ''' <summary>
  ''' "Line x1 y1 x2 y2" holds both ends on one line; they become a two-point MyReseau and nothing
  ''' more is read, hence Aucun.
  ''' </summary>
  Public Function GetLine(ByVal St As String) As ShapesEnum

    St = St.ToUpper.Replace("LINE", "").Trim

    If Not (Cs.mListeCouches.CleExiste(GRReseaux)) Then
      Dim TmpReseaux As MyReseaux = New Couches.MyReseaux
      If Me.IsMID Then
        TmpReseaux.TableSELRAZO = New MyTable
        TmpReseaux.TableSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
        TmpReseaux.Variables.AddImport(TmpReseaux.TableSELRAZO.VariablesAttributs)
      End If
      Cs.mListeCouches.Add(GRReseaux, TmpReseaux)
    End If

    Dim TmpR As New MyReseau
    TmpR.Identifiant = NbReseaux.ToString
    TmpR.IndexPostionDansFichier = NbReseaux + 1

    TmpR.mPts("0").mOp = New MyTriPointArray

    While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
    Dim Str() As String = St.Split(" ")
    Dim XC As Double = CDbl(Str(0).Replace(".", ","))
    Dim YC As Double = CDbl(Str(1).Replace(".", ","))
    TmpR.mPts("0").AddPointSansRedim(XC, YC, 0, False)

    XC = CDbl(Str(2).Replace(".", ","))
    YC = CDbl(Str(3).Replace(".", ","))
    TmpR.mPts("0").AddPointSansRedim(XC, YC, 1, False)

    TmpR.mPts("0").CalculCentre()

    Cs.mListeCouches(GRReseaux).AddMSH(TmpR, False, False)
    NbReseaux += 1
    Return ShapesEnum.Aucun

  End Function

  ''' <summary>
  ''' "Point x y" becomes a MyVille in the point layer. Identifiant is the layer's count before
  ''' adding and the file position is NbVilles + 1, so the first point gets "0" and 1.
  ''' </summary>
  Public Function GetPoint(ByVal St As String) As ShapesEnum

    If Not (Cs.mListeCouches.CleExiste(GRPoints)) Then
      Dim TmpPoints As MyVilles = New Couches.MyVilles
      If Me.IsMID Then
        TmpPoints.TableSELRAZO = New MyTable
        TmpPoints.TableSELRAZO.Fichier = Me.TabShapeSELRAZO.Fichier
        TmpPoints.Variables.AddImport(TmpPoints.TableSELRAZO.VariablesAttributs)
      End If
      Cs.mListeCouches.Add(GRPoints, TmpPoints)
    End If

    St = St.ToUpper.Replace("POINT", "").Trim

    While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
    Dim Str() As String = St.Split(" ")
    Dim TmpP As New MyVille
    TmpP.Identifiant = Cs.mListeCouches(GRPoints).Count.ToString
    TmpP.IndexPostionDansFichier = NbVilles + 1
    Dim XC As Double = CDbl(Str(0).Replace(".", ","))
    Dim YC As Double = CDbl(Str(1).Replace(".", ","))
    TmpP.Coord = New MyTriPoint(XC, YC)
    Cs.mListeCouches(GRPoints).AddMSH(TmpP, False, False)
    NbVilles += 1
    Return ShapesEnum.Aucun

  End Function


  ''' <summary>
  ''' Extent-only counterpart of GetPolygone: reads the same lines, feeds each pair to a MyMINMAX
  ''' and records in CurrentShape the shape of the line where it stopped, building no object.
  ''' </summary>
  Private Function GetPolygoneMINMAX(ByVal St As String) As MyMINMAX

    Dim NbPType As Integer = CInt(St.ToUpper.Replace("REGION", "").Trim())
    St = FReadMif.ReadLine

    If Not IsNumeric(St.Trim) Then
      Return Nothing
    End If

    Dim M As New MyMINMAX()
    Dim Ns As Integer = CInt(St.Trim)

    Dim J As Integer = 0

    While J < NbPType

      For i As Integer = 0 To Ns - 1
        St = FReadMif.ReadLine
        While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
        Dim Str() As String = St.Split(" ")
        Dim XC As Double = CDbl(Str(0).Replace(".", ","))
        Dim YC As Double = CDbl(Str(1).Replace(".", ","))
        M.SetMinMax(XC, YC)
      Next

      J += 1
      St = FReadMif.ReadLine
      If Not IsNumeric(St.Trim) Then Exit While
      Ns = CInt(St.Trim)

    End While
    M.CurrentShape = GetShape(St)
    Return M
  End Function


  ''' <summary>
  ''' Same extent scan for "Pline Multiple n" sections.
  ''' </summary>
  Private Function GetPolyLineMultipleMINMAX(ByVal St As String) As MyMINMAX

    Dim NbPType As Integer = CInt(St.ToUpper.Replace("PLINE MULTIPLE", "").Trim())
    St = FReadMif.ReadLine

    If Not IsNumeric(St.Trim) Then
      Return Nothing
    End If

    Dim M As New MyMINMAX()
    Dim Ns As Integer = CInt(St.Trim)

    Dim J As Integer = 0

    While J < NbPType

      For i As Integer = 0 To Ns - 1
        St = FReadMif.ReadLine
        While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
        Dim Str() As String = St.Split(" ")
        Dim XC As Double = CDbl(Str(0).Replace(".", ","))
        Dim YC As Double = CDbl(Str(1).Replace(".", ","))
        M.SetMinMax(XC, YC)
      Next

      J += 1
      St = FReadMif.ReadLine
      If Not IsNumeric(St.Trim) Then Exit While
      Ns = CInt(St.Trim)

    End While
    M.CurrentShape = GetShape(St)
    Return M
  End Function


  ''' <summary>
  ''' Extent scan of a polyline; CurrentShape comes from the last coordinate line and so is Aucun.
  ''' </summary>
  Private Function GetPolyLineMINMAX(ByVal St As String) As MyMINMAX

    Dim NbCoordd As Integer
    If St.ToUpper.Trim = "PLINE" Then
      St = FReadMif.ReadLine
      NbCoordd = CInt(St.Trim)
    Else
      NbCoordd = CInt(St.ToUpper.Replace("PLINE", "").Trim)
    End If
    Dim M As New MyMINMAX()
    For i As Integer = 0 To NbCoordd - 1
      St = FReadMif.ReadLine()
      While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
      Dim Str() As String = St.Split(" ")
      Dim XC As Double = CDbl(Str(0).Replace(".", ","))
      Dim YC As Double = CDbl(Str(1).Replace(".", ","))
      M.SetMinMax(XC, YC)
    Next

    M.CurrentShape = GetShape(St)
    Return M
  End Function

  ''' <summary>
  ''' Extent of both ends of a "Line" record; GetShape receives the coordinate text, so CurrentShape
  ''' is Aucun.
  ''' </summary>
  Private Function GetLineMINMAX(ByVal St As String) As MyMINMAX

    St = St.ToUpper.Replace("LINE", "").Trim
    Dim M As New MyMINMAX()
    While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
    Dim Str() As String = St.Split(" ")
    Dim XC As Double = CDbl(Str(0).Replace(".", ","))
    Dim YC As Double = CDbl(Str(1).Replace(".", ","))
    M.SetMinMax(XC, YC)

    XC = CDbl(Str(2).Replace(".", ","))
    YC = CDbl(Str(3).Replace(".", ","))
    M.SetMinMax(XC, YC)

    M.CurrentShape = GetShape(St)
    Return M
  End Function

  ''' <summary>
  ''' Extent of a single "Point" record; as with lines, CurrentShape comes from the coordinate text
  ''' and is Aucun.
  ''' </summary>
  Private Function GetPointMINMAX(ByVal St As String) As MyMINMAX

    St = St.ToUpper.Replace("POINT", "").Trim


    While St.IndexOf("  ") > -1 : St = St.Replace("  ", " ") : End While
    Dim Str() As String = St.Split(" ")
    Dim M As New MyMINMAX()
    Dim XC As Double = CDbl(Str(0).Replace(".", ","))
    Dim YC As Double = CDbl(Str(1).Replace(".", ","))
    M.SetMinMax(XC, YC)
    M.CurrentShape = GetShape(St)
    Return M
  End Function


  ''' <summary>
  ''' Running bounding box: the first pair sets all four limits and later pairs only widen them; X
  ''' and Y give the minimum corner.
  ''' </summary>
  Private Class MyMINMAX
    Friend MinX, MaxX, MinY, MaxY As Double
    Friend IsInit As Boolean = False
    Friend CurrentShape As ShapesEnum = ShapesEnum.Aucun
    Friend ReadOnly Property X() As Double
      Get
        Return MinX
      End Get
    End Property

    Friend ReadOnly Property Y() As Double
      Get
        Return MinY
      End Get
    End Property
    Friend ReadOnly Property Width() As Double
      Get
        Return (MaxX - MinX)
      End Get
    End Property
    Friend ReadOnly Property Height() As Double
      Get
        Return (MaxY - MinY)
      End Get
    End Property

    Friend Sub SetMinMax(ByVal x As Double, ByVal y As Double)
      If Not (IsInit) Then
        MinX = x : MaxX = x
        MinY = y : MaxY = y
        IsInit = True
      Else
        If x < MinX Then MinX = x
        If x > MaxX Then MaxX = x
        If y < MinY Then MinY = y
        If y > MaxY Then MaxY = y
      End If
    End Sub

    ''' <summary>
    ''' Merges another box: Nothing or an uninitialised box changes nothing; otherwise the limits
    ''' widen and CurrentShape is taken from the merged box.
    ''' </summary>
    Friend Sub SetMinMax(ByVal M As MyMINMAX)

      If M Is Nothing = True Then Exit Sub
      If M.IsInit = False Then Exit Sub

      If Not (IsInit) Then
        MinX = M.MinX : MaxX = M.MaxX
        MinY = M.MinY : MaxY = M.MaxY
        IsInit = True
      Else
        If M.MinX < MinX Then MinX = M.MinX
        If M.MaxX > MaxX Then MaxX = M.MaxX
        If M.MinY < MinY Then MinY = M.MinY
        If M.MaxY > MaxY Then MaxY = M.MaxY
      End If

      CurrentShape = M.CurrentShape

    End Sub
  End Class

  ''' <summary>
  ''' Aucun is 0, the value a function returning Nothing yields, which the main loop treats as "read
  ''' the next line".
  ''' </summary>
  Public Enum ShapesEnum As Integer
    Aucun = 0
    Point = 1
    PLine = 2
    PLineMultiple = 3
    Line = 4
    Region = 5
  End Enum


#End Region


End Class
End Namespace
