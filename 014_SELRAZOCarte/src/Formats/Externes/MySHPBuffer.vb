' Reads a shapefile set and writes its geometry through MyMIGtoMSH and its attributes to a
' .selrazo table. Init records the folder and base name, then loads the .shx index into two
' parallel lists of record offsets and lengths. ChargeDonnees loads the .dbf into a temporary
' MyTable held in TabShapeSELRAZO. Filtre fills FiltreIndex with zero-based record numbers that
' select both .shx entries and table rows, and DistinctValues shares its cached field index.
' SaveAs opens the .shp reader, streams each selected record to the writer by shape type, then
' writes the matching attribute rows, and Clear, run by Init and Dispose, resets this state and
' deletes the temporary table file.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base
Imports System.IO
Imports Selrazo.Data.Access
Imports Selrazo.Data.Declarations
Imports Selrazo.Data.Database.Index

Namespace Formats.Externes
    ''' <summary>
    ''' Converts a shapefile and its .shx index and .dbf table into a map file plus a .selrazo
    ''' attribute file. Only the records in FiltreIndex are converted when a filter is set.
    ''' </summary>
    Public Class MySHPBuffer
        Implements IDisposable
        ''' <summary>
        ''' Open only between OpenReader and CloseReader inside SaveAs; GetByteArraySHP reads the
        ''' .shp through them.
        ''' </summary>
        Public mFR As FileStream
        Public mSR As BinaryReader

        ''' <summary>
        ''' Handed unchanged to the map writer's OpenWriter; nothing in this class assigns it.
        ''' </summary>
        Public mProjection As IProjection

        Public mPathMSH As String
        Public mPathSHP As String
        Public MSH As Selrazo.Carte.Formats.MSH.MyMIGtoMSH
        ''' <summary>
        ''' Values match the shapefile shape type codes; the header may also carry 23 or 25, which
        ''' SaveSHPtoMSH handles by casting.
        ''' </summary>
        Enum ShapesEnum
            Point = 1
            PolyLine = 3
            Polygon = 5
            MultiPoint = 8
        End Enum
        Public Shape As ShapesEnum = ShapesEnum.Polygon
        Public mName As String
        Public mRep As String
        ''' <summary>
        ''' Name of the field for which mIX was last built; DistinctValues and Filtre rebuild the
        ''' index only when the requested field differs, and Clear empties both.
        ''' </summary>
        Private mLastIndex As String
        Private mIX As MyDatabaseIndex
        Public IsDBF As Boolean
        ''' <summary>
        ''' Column position of the first field that MyFichier.IsIDVar accepts, or -1. GetDBF
        ''' searches only while it is -1, and Clear does not reset it, so a value found for one file
        ''' stays for the next.
        ''' </summary>
        Public IDIndex As Integer = -1
        Public IsSHX As Boolean
        Public TabByteIndex() As Byte
        ''' <summary>
        ''' One entry per .shx record, in 16-bit words as the format stores them: offset of the
        ''' record header in the .shp and length of its content. Position k in both lists is record
        ''' k, zero-based.
        ''' </summary>
        Public mOffsetIndex As New List(Of Integer)
        Public mLengthIndex As New List(Of Integer)
        Public TabShapeType() As Integer
        Public TabShapeSELRAZO As MyTable

        ''' <summary>
        ''' Zero-based record numbers chosen by Filtre; empty means every record is converted and
        ''' the whole table is copied.
        ''' </summary>
        Public FiltreIndex As New List(Of Integer)

        Public mPathDBF As String
        ''' <summary>
        ''' Scratch buffer: first the 100-byte .shp header, then the content of each record in turn.
        ''' </summary>
        Public B() As Byte
        ''' <summary>
        ''' Byte offset within the current record buffer where coordinates start, set by the Save
        ''' methods; the local Index in SavePolygone and SavePolyLine is a separate part counter.
        ''' </summary>
        Public Index As Integer = 100

        Public NbCartes As Integer = 0
        Public NbReseaux As Integer = 0
        Public NbPolys As Integer = 0
        Public NbVilles As Integer = 0

        ''' <summary>
        ''' Bounding box read from the .shp header by GetBounds and passed to the writer.
        ''' </summary>
        Public Bounds As MyRectangleF
        Public CBounds As MyRectangleF

        Public IsNewCarte As Boolean = False
        ''' <summary>
        ''' Resets everything, then, when the file exists, derives the folder and base name and
        ''' reads the index. The .dbf is not read here; ChargeDonnees or SaveAs does that.
        ''' </summary>
        Sub Init(ByVal Path As String)
            Clear()
            If IO.File.Exists(Path) Then
                mPathSHP = Path
                ChargeIndexSHP(Path)
            End If
        End Sub
        Sub Clear()
            mIX = Nothing
            mOffsetIndex.Clear()
            mLengthIndex.Clear()
            FiltreIndex.Clear()
            mLastIndex = ""
            mPathSHP = ""
            mPathMSH = ""
            IsDBF = False
            ' The table keeps its rows in a temporary file created by GetDBF; deleting it is best
            ' effort and any error is ignored.
            If TabShapeSELRAZO IsNot Nothing Then
                Try
                    TabShapeSELRAZO.EffaceFichier()
                Catch ex As Exception

                End Try
                TabShapeSELRAZO = Nothing

            End If
        End Sub
        Private Sub GetDBF()
            Dim IsREadOnly As Boolean = False
            ' Reads the .dbf through the DBASE provider into a new MyTable backed by a free
            ' temporary file, then searches for an ID column. When the attributes equal ReadOnly
            ' alone, the flag is lifted for the read and put back on every exit path.
            Dim FD As New IO.FileInfo(mRep & mName & ".dbf")
            If FD.Attributes = FileAttributes.ReadOnly Then
                IsREadOnly = True
                IO.File.SetAttributes(mRep & mName & ".dbf", FileAttributes.Normal)
            End If
            FD = New IO.FileInfo(mRep & mName & ".dbf")
            Dim DBA As MyDataAccessDBase = MyDataAccessFactory.GetIDataAccess(ProviderEnum.DBASES)
            DBA.Base = (mRep & mName & ".dbf")

            DBA.RequeteSql(mRep & mName & ".dbf")

            DBA.Table = New MyTable()
            Dim mFile As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_DBFFILE", "SELRAZO")
            DBA.Table.NouveauFichier = mFile
            ' On failure TabShapeSELRAZO is not assigned, so on a first load ChargeDonnees leaves
            ' IsDBF False.
            Try
                DBA.StockRequeteDansTable()
            Catch ex As InvalidCastException
                DBA.CloseRecordset()
                DBA.CloseConnexion()
                If IsREadOnly Then IO.File.SetAttributes(mRep & mName & ".dbf", FileAttributes.ReadOnly)
                Exit Sub
            Catch ex As Exception
                DBA.CloseRecordset()
                DBA.CloseConnexion()
                If IsREadOnly Then IO.File.SetAttributes(mRep & mName & ".dbf", FileAttributes.ReadOnly)
                Exit Sub
            End Try

            DBA.CloseRecordset()
            DBA.CloseConnexion()
            ' The table is assigned to TabShapeSELRAZO only after the read succeeded and RempliFin
            ' has completed it.
            DBA.Table.RempliFin()
            TabShapeSELRAZO = DBA.Table
            TabShapeSELRAZO.Fichier = mFile
            If TabShapeSELRAZO.N > 0 Then
                Dim i As Integer = 0
                ' Tests columns 0 to P-1 in order and keeps the first match; with no match IDIndex
                ' stays -1. Skipped when the table has no rows.
                Do While IDIndex = -1
                    If Selrazo.Carte.Base.MyFichier.IsIDVar(TabShapeSELRAZO.Fichier, i) Then
                        IDIndex = i
                        Exit Do
                    End If
                    i += 1
                    If i >= TabShapeSELRAZO.P Then Exit Do
                Loop
            End If
            If IsREadOnly Then
                IO.File.SetAttributes(mRep & mName & ".dbf", FileAttributes.ReadOnly)
            End If
        End Sub
        Private Sub GetSHX()
            Try

                Dim IsREadOnly As Boolean = False
                Dim FD As New IO.FileInfo(mRep & mName & ".shx")
                If FD.Attributes = FileAttributes.ReadOnly Then
                    IsREadOnly = True
                    IO.File.SetAttributes(mRep & mName & ".shx", FileAttributes.Normal)
                End If
                FD = New IO.FileInfo(mRep & mName & ".shx")
                ' Any failure while reading the index empties the offset lists and marks the index
                ' as missing.
                TabByteIndex = GetByteArray(mRep & mName & ".shx")
                ' GetTabIndex needs TabByteIndex filled first.
                GetTabIndex()
                If IsREadOnly Then
                    IO.File.SetAttributes(mRep & mName & ".shx", FileAttributes.ReadOnly)
                End If
            Catch ex As Exception
                mOffsetIndex.Clear()
                mLengthIndex.Clear()
                IsSHX = False
            End Try
        End Sub

        ''' <summary>
        ''' After a 100-byte header the .shx holds 8-byte entries, each a big-endian offset then
        ''' content length. A 124-byte file gives entries at 100, 108 and 116, so three records; an
        ''' offset of 50 means byte 100 of the .shp.
        ''' </summary>
        Private Sub GetTabIndex()
            Dim Index() As Byte
            Dim Lenght() As Byte
            mOffsetIndex.Clear()
            mLengthIndex.Clear()
            For i As Integer = 100 To TabByteIndex.Length - 1 Step 8
                Index = GetByteBigEndian(TabByteIndex, i, 4)
                Lenght = GetByteBigEndian(TabByteIndex, i + 4, 4)
                mOffsetIndex.Add(BitConverter.ToInt32(Index, 0))
                mLengthIndex.Add(BitConverter.ToInt32(Lenght, 0))
            Next
        End Sub
        ''' <summary>
        ''' Copies Length bytes from B starting at Index in reverse order so BitConverter on a
        ''' little-endian machine decodes a big-endian field. Bytes 00 00 00 32 become 32 00 00 00,
        ''' read as 50.
        ''' </summary>
        Private Function GetByteBigEndian(ByVal B() As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim RetB(Length - 1) As Byte
            For i As Integer = 0 To Length - 1
                RetB(i) = B(Index + Length - 1 - i)
            Next
            Return RetB
        End Function
        ''' <summary>
        ''' Reads the whole file into memory and closes it; used for the .shx.
        ''' </summary>
        Private Function GetByteArray(ByVal Path As String) As Byte()
            Dim fs As FileStream
            fs = New FileStream(Path, FileMode.Open, FileAccess.Read)
            fs.Seek(0, SeekOrigin.Begin)
            Dim R As New BinaryReader(fs)
            R.BaseStream.Seek(0, SeekOrigin.Begin)
            Dim RetB(CInt(R.BaseStream.Length)) As Byte
            RetB = R.ReadBytes(CInt(R.BaseStream.Length))
            R.Close()
            fs.Close()
            Return RetB
        End Function

        ''' <summary>
        ''' Reads length bytes starting at Index; ReadBytes returns fewer when the file ends first.
        ''' </summary>
        Private Function GetByteArray(ByVal Path As String, ByVal Index As Integer, ByVal length As Integer) As Byte()
            Dim fs As FileStream
            fs = New FileStream(Path, FileMode.Open, FileAccess.Read)
            fs.Seek(0, SeekOrigin.Begin)
            Dim R As New BinaryReader(fs)
            R.BaseStream.Seek(Index, SeekOrigin.Begin)
            Dim RetB(length - 1) As Byte
            RetB = R.ReadBytes(length)
            R.Close()
            fs.Close()
            Return RetB
        End Function

        ''' <summary>
        ''' Reads from the .shp reader opened by OpenReader, so it works only while SaveAs holds it
        ''' open; the position is set absolutely on each call, so calls can come in any order.
        ''' </summary>
        Private Function GetByteArraySHP(ByVal Index As Integer, ByVal length As Integer) As Byte()
            mFR.Seek(0, SeekOrigin.Begin)
            mSR.BaseStream.Seek(Index, SeekOrigin.Begin)
            Dim RetB(length - 1) As Byte
            RetB = mSR.ReadBytes(length)
            Return RetB
        End Function

        Private Sub OpenReader(ByVal Path As String)
            mFR = New FileStream(Path, FileMode.Open, FileAccess.Read)
            mSR = New BinaryReader(mFR)
        End Sub

        Private Sub CloseReader()
            mFR.Close()
            mSR.Close()
        End Sub

        ''' <summary>
        ''' With a filter, a new table with the same variables receives the selected rows in
        ''' FiltreIndex order; the +1 turns the zero-based record number into the table's one-based
        ''' row. Without one, the temporary table file is copied over any existing target.
        ''' </summary>
        Public Sub SetFiltreTable(ByVal PathMSH As String)
            ' The attribute file is written next to the map file with the extension .selrazo.
            ' PathMSH must contain a dot.
            Dim PathSELRAZO As String = PathMSH.Substring(0, PathMSH.LastIndexOf(".")) & ".selrazo"
            If FiltreIndex.Count > 0 Then
                Dim TaFIL As MyTable
                Dim VV As MyVariables = TabShapeSELRAZO.VariablesAttributs
                TaFIL = New MyTable()
                TaFIL.NouveauFichier = PathSELRAZO
                TaFIL.InitTab(VV)
                For i As Integer = 0 To FiltreIndex.Count - 1
                    TaFIL.RempliBrut(TabShapeSELRAZO.RecupLigne(FiltreIndex(i) + 1))
                Next
                TaFIL.RempliFin()
            Else
                System.IO.File.Copy(TabShapeSELRAZO.Fichier, PathSELRAZO, True)
            End If
        End Sub
        ''' <summary>
        ''' Builds a non-unique ascending index on one column and returns its distinct values; the
        ''' column ID passed is the variable position plus one. Returns Nothing when the field does
        ''' not exist, and needs the table loaded first.
        ''' </summary>
        Public Function DistinctValues(ByVal Champs As String) As MyIndexValueArray
            Dim VV As MyVariables = TabShapeSELRAZO.VariablesAttributs
            If VV.VariableExiste(Champs) Then
                If mLastIndex <> Champs Then

                    mIX = New MyDatabaseIndex()
                    mIX.mTa = TabShapeSELRAZO
                    mIX.IsUnique = False
                    Dim A As New ArrayList
                    A.Add((TabShapeSELRAZO.VariablesAttributs.IndiceVariable(Champs) + 1))
                    mIX.ColumnIDs = A
                    Dim O As New MyOrderValueArray
                    O.Add(MyIndexValue.SortOrder.ASC)
                    mIX.Orders = O
                    mIX.ConstruitIndex(True)
                    mLastIndex = Champs
                End If
                Return mIX.DistinctValues
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' FiltreIndex is emptied first, so an unknown field or a search with no match leaves no
        ''' filter, and SaveAs then converts every record.
        ''' </summary>
        Public Sub Filtre(ByVal Champs As String, ByVal Value As String, ByVal IsIndex As Boolean)
            FiltreIndex.Clear()
            Dim VV As MyVariables = TabShapeSELRAZO.VariablesAttributs
            If VV.VariableExiste(Champs) Then
                If IsIndex Then
                    If mLastIndex <> Champs Then
                        mIX = New MyDatabaseIndex()
                        mIX.mTa = TabShapeSELRAZO
                        mIX.IsUnique = False
                        Dim A As New ArrayList
                        A.Add((TabShapeSELRAZO.VariablesAttributs.IndiceVariable(Champs) + 1))
                        mIX.ColumnIDs = A
                        Dim O As New MyOrderValueArray
                        O.Add(MyIndexValue.SortOrder.ASC)
                        mIX.Orders = O
                        mIX.ConstruitIndex(True)
                        mLastIndex = Champs
                    End If

                    ' Search key with only the filtered column filled; the other positions stay
                    ' Nothing.
                    Dim oo(TabShapeSELRAZO.VariablesAttributs.Count - 1) As String
                    oo(TabShapeSELRAZO.VariablesAttributs.IndiceVariable(Champs)) = Value
                    Dim ar As MyRowIDArray = mIX.SearchEgal(oo, False)
                    For i As Integer = 0 To ar.Count - 1
                        ' Row IDs from the index are one-based; subtracting 1 gives the record
                        ' number used by the .shx lists.
                        FiltreIndex.Add(ar(i) - 1)
                    Next
                Else
                    Dim v As MyVariable = TabShapeSELRAZO.VariablesAttributs.Variable(Champs)
                    Dim ClPar As New ClasseParseur
                    ClPar.PasseVariables(VV, TabShapeSELRAZO.EncodeIN)
                    ' Numeric fields compare unquoted and others quoted: field CODE with value 12
                    ' gives CODE=12, a text field NOM with value A gives NOM='A'. A quote inside
                    ' Value is passed as is.
                    If MyVariable.IsTypeNumeric(v.mType) Then
                        ClPar.Phrase = Champs & "=" & Value
                    Else
                        ClPar.Phrase = Champs & "='" & Value & "'"
                    End If
                    Dim tstr() As String
                    ' Evaluates the expression against every row; a result of 1 marks a match,
                    ' stored as i-1.
                    For i As Integer = 1 To TabShapeSELRAZO.N
                        tstr = TabShapeSELRAZO.RecupLigneTexte(i)
                        ClPar.PasseValues(tstr)
                        ClPar.Calcule()
                        If ClPar.Resultat = 1 Then
                            FiltreIndex.Add(i - 1)
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Splits the path into the base name without its last extension and the folder ending with
        ''' a separator, from which the sibling .shx and .dbf are found. With no .shx the offset
        ''' lists stay empty.
        ''' </summary>
        Private Sub ChargeIndexSHP(ByVal Path As String)
            Dim FD As New IO.FileInfo(Path)
            mName = FD.Name.Substring(0, FD.Name.LastIndexOf("."))
            mRep = FD.DirectoryName & IO.Path.DirectorySeparatorChar
            If IO.File.Exists(mRep & mName & ".shx") Then
                IsSHX = True
                GetSHX()
            End If
        End Sub

        ''' <summary>
        ''' IsDBF is set only when GetDBF produced a table; a missing .dbf leaves TabShapeSELRAZO
        ''' Nothing.
        ''' </summary>
        Public Sub ChargeDonnees()
            If IO.File.Exists(mRep & mName & ".dbf") Then
                GetDBF()
                If TabShapeSELRAZO IsNot Nothing Then
                    IsDBF = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Loads attributes only when none are held, so a table already loaded and filtered by the
        ''' caller is reused with its filter.
        ''' </summary>
        Public Sub SaveAs(ByVal PathMSH As String)
            mPathMSH = PathMSH
            If TabShapeSELRAZO Is Nothing Then ChargeDonnees()
            Dim IsREadOnly As Boolean = False
            Dim FD As New IO.FileInfo(mRep & mName & ".shp")
            If FD.Attributes = FileAttributes.ReadOnly Then
                IsREadOnly = True
                IO.File.SetAttributes(mRep & mName & ".shp", FileAttributes.Normal)
            End If
            FD = New IO.FileInfo(mRep & mName & ".shp")

            OpenReader(mRep & mName & ".shp")
            ' Conversion errors are passed to the caller and the reader is always closed. The
            ' attribute table is written afterwards when one was loaded.
            Try
                SaveSHPtoMSH()
            Catch ex As Exception
                If IsREadOnly Then IO.File.SetAttributes(mRep & mName & ".shp", FileAttributes.ReadOnly)
                Throw
            Finally
                CloseReader()
            End Try
            If TabShapeSELRAZO IsNot Nothing Then SetFiltreTable(mPathMSH)
            If IsREadOnly Then
                IO.File.SetAttributes(mRep & mName & ".shp", FileAttributes.ReadOnly)
            End If

        End Sub
        ''' <summary>
        ''' Header fields at 0, 24 and 28 are read big-endian; the shape type at 32 is
        ''' little-endian, as in the shapefile layout. GetBounds has to run while B still holds the
        ''' header.
        ''' </summary>
        Public Sub SaveSHPtoMSH()
            B = GetByteArraySHP(0, 100)
            Dim Fc As Integer
            Dim ByteT() As Byte
            ByteT = GetByteBigEndian(B, 0, 4)
            Fc = BitConverter.ToInt32(ByteT, 0)
            ByteT = GetByteBigEndian(B, 24, 4)
            Dim longueur As Integer = BitConverter.ToInt32(ByteT, 0)
            ByteT = GetByteBigEndian(B, 28, 4)
            Dim Version As Integer = BitConverter.ToInt32(ByteT, 0)
            GetBounds()
            Shape = CType(BitConverter.ToInt32(B, 32), ShapesEnum)
            MSH = New Selrazo.Carte.Formats.MSH.MyMIGtoMSH
            Try
                ' CloseWriter in Finally runs even when OpenWriter or a record fails.
                MSH.OpenWriter(mPathMSH, mProjection, Bounds, New MyBackground("Defaut"), CType(Shape, Selrazo.Carte.Formats.MSH.MyMIGtoMSH.ShapesEnum))
                If IsDBF Then
                    TabShapeSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                End If

                ' The loop count comes from the attribute table when one was loaded, else from the
                ' index. With a table, the index must hold at least N entries, one for each
                ' attribute row in the same order.
                Dim Nombre As Integer = If(TabShapeSELRAZO IsNot Nothing, TabShapeSELRAZO.N, mOffsetIndex.Count)
                If FiltreIndex.Count > 0 Then
                    Nombre = FiltreIndex.Count
                End If
                ' Each record starts at offset*2 bytes; its 8-byte record header is skipped and
                ' length*2 bytes of content are read. For offset 50 and length 10 that is bytes
                ' 108 to 127.
                For j As Integer = 0 To Nombre - 1
                    Dim TPos As Integer
                    If FiltreIndex.Count > 0 Then
                        TPos = mOffsetIndex(FiltreIndex(j)) * 2
                        B = GetByteArraySHP(TPos + 8, mLengthIndex(FiltreIndex(j)) * 2)
                    Else
                        TPos = mOffsetIndex(j) * 2
                        B = GetByteArraySHP(TPos + 8, mLengthIndex(j) * 2)
                    End If


                    ' Records whose own type differs from the header type, such as null shapes of
                    ' type 0, are skipped. MultiPoint records match but write nothing.
                    Dim type As Integer = BitConverter.ToInt32(B, 0)
                    If Shape = type Then
                        Select Case Shape
                            Case ShapesEnum.Point
                                SavePoint(B)
                            Case ShapesEnum.PolyLine
                                SavePolyLine(B)
                            Case ShapesEnum.Polygon, CType(25, ShapesEnum) 'PolygonM
                                SavePolygone(B)
                            Case ShapesEnum.MultiPoint
                            Case CType(23, ShapesEnum) 'PolyLineM
                                SavePolyLine(B)
                        End Select
                    End If

                Next

            Catch ex As Exception
                Throw
            Finally
                MSH.CloseWriter()
            End Try
        End Sub
        ''' <summary>
        ''' Header bytes 36 to 67 hold Xmin, Ymin, Xmax and Ymax as little-endian doubles; the
        ''' rectangle is stored as origin plus width and height.
        ''' </summary>
        Private Sub GetBounds()
            Dim XMin As Double = BitConverter.ToDouble(B, 36)
            Dim YMin As Double = BitConverter.ToDouble(B, 44)
            Dim XMax As Double = BitConverter.ToDouble(B, 52)
            Dim YMax As Double = BitConverter.ToDouble(B, 60)
            Bounds = New MyRectangleF(XMin, YMin, XMax - XMin, YMax - YMin)
        End Sub
        ''' <summary>
        ''' Content layout: type at 0, record box at 4, part count at 36, point count at 40, part
        ''' start indices from 44, then 16-byte X,Y pairs. Records outside the count limits or
        ''' shorter than 44 + 4*parts + 16*points bytes are dropped without error; 2 parts and 9
        ''' points need 196 bytes.
        ''' </summary>
        Public Sub SavePolygone(ByVal B() As Byte)
            Dim Numparts As Integer = BitConverter.ToInt32(B, 36)
            Dim NumPoints As Integer = BitConverter.ToInt32(B, 40)
            If Numparts > 1000 Or Numparts < 0 Then Exit Sub
            If NumPoints > 100000 Or NumPoints < 0 Then Exit Sub
            If 44 + Numparts * 4 + NumPoints * 16 > B.Length Then Exit Sub
            Dim TabParts() As Integer = New Integer(Numparts - 1) {}
            For i As Integer = 0 To Numparts - 1
                TabParts(i) = BitConverter.ToInt32(B, 44 + 4 * i)
            Next
            Dim lePoly As Base.MyPoints = New Base.MyPoints()
            Dim Numid As Integer = 0
            Dim Index As Integer = 0
            Me.Index = 44 + Numparts * 4
            ' The part counter advances when i reaches the next part start, so keys are one-based:
            ' with starts {0,4}, points 0 to 3 go under "1" and 4 to 8 under "2". Point i is read
            ' at Me.Index + 16*i.
            For i As Integer = 0 To NumPoints - 1
                If Index < TabParts.Length Then
                    If i >= TabParts(Index) Then
                        Index += 1
                    End If
                End If
                Dim X As Double = BitConverter.ToDouble(B, Me.Index + i * 16)
                Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8 + i * 16)
                lePoly(Index.ToString()).AddPoint(X, Y, False)
            Next
            ' Each part's centre is computed before the whole set is written as one shape.
            For Each pt As Base.MyPoint In lePoly
                pt.CalculCentre()
            Next
            Me.Index = Me.Index + NumPoints * 16
            MSH.WritePts(lePoly)
        End Sub

        ''' <summary>
        ''' Same layout and part grouping as SavePolygone, with both count limits at 10000; Me.Index
        ''' is not advanced past the points here.
        ''' </summary>
        Public Sub SavePolyLine(ByVal B() As Byte)
            Dim Numparts As Integer = BitConverter.ToInt32(B, 36)
            Dim NumPoints As Integer = BitConverter.ToInt32(B, 40)
            If Numparts > 10000 Or Numparts < 0 Then Exit Sub
            If NumPoints > 10000 Or NumPoints < 0 Then Exit Sub
            If 44 + Numparts * 4 + NumPoints * 16 > B.Length Then Exit Sub
            Dim TabParts() As Integer = New Integer(Numparts - 1) {}
            For i As Integer = 0 To Numparts - 1
                TabParts(i) = BitConverter.ToInt32(B, 44 + 4 * i)
            Next
            Dim Numid As Integer = 0
            Dim lePoly As Base.MyPoints = New Base.MyPoints()
            Dim Index As Integer = 0
            Me.Index = 44 + Numparts * 4
            For i As Integer = 0 To NumPoints - 1
                If Index < TabParts.Length Then
                    If i >= TabParts(Index) Then
                        Index += 1
                    End If
                End If
                Dim X As Double = BitConverter.ToDouble(B, Me.Index + i * 16)
                Dim Y As Double = BitConverter.ToDouble(B, Me.Index + 8 + i * 16)
                lePoly(Index.ToString()).AddPoint(X, Y, False)
            Next
            For Each pt As Base.MyPoint In lePoly
                pt.CalculCentre()
            Next
            MSH.WritePts(lePoly)
        End Sub
        ''' <summary>
        ''' Point content is the type, then X at byte 4 and Y at byte 12.
        ''' </summary>
        Public Sub SavePoint(ByVal B() As Byte)
            Index = 4

            Dim X As Double = BitConverter.ToDouble(B, Index)
            Dim Y As Double = BitConverter.ToDouble(B, Index + 8)
            Me.MSH.WritePoint(New MyTriPoint(X, Y))
            Index = Index + 16
        End Sub
        Private disposedValue As Boolean ' Pour détecter les appels redondants
        ' IDisposable
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                Clear()
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Ce code est ajouté par Visual Basic pour correctement implémenter IDisposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ne changez pas ce code. Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Namespace
