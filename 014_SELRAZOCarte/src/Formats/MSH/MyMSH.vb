' Reads .msh shape files into the map model, either the whole file at once or one record at a
' time. In the full path, Lance calls GetFileInfo to find the sibling .selrazo attribute table and
' .msx index. Ouvre then loads every byte into B, and TraiteBytes parses the 100-byte header,
' decides whether the shapes become zones of a new MyCartes or a layer of an existing one, and
' scans the records, handing each to a Get* reader that returns the offset just after it. The
' on-the-fly path starts with GetFileInfoAlaVolee, which keeps only the header and the index;
' GetPoints, GetPoint, GetCercle and GetPointsCarte then fetch one record by its number and decode
' it with the *2 readers. Both paths share the Index cursor, the Version and Bounds taken from the
' header, and the projection fields, while ExportXY separately writes a layer's vertices to a
' table.
Imports Selrazo
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Data
Imports Selrazo.Data.Database
Namespace Formats.MSH
Partial Public Class MyMSH
    Implements IDisposable

    ''' <summary>
    ''' Shape codes as stored at header offset 32 and in the first four bytes of each record.
    ''' TraiteBytes compares record words against the header value to find records, so these numbers
    ''' must match the file.
    ''' </summary>
    Enum ShapesEnum
        Point = 1
        PolyLine = 3
        Polygon = 5
        Cercle = 6
        Flux = 7
        PolyLine3D = 9
        Point3D = 10
    End Enum

    ''' <summary>
    ''' Shape of the whole file, overwritten from the header in TraiteBytes; the Polygon default
    ''' only holds before that.
    ''' </summary>
    Public Shape As ShapesEnum = ShapesEnum.Polygon
    ''' <summary>
    ''' mName is the file name without its extension and mRep its folder. Every sibling path (.msh,
    ''' .msx, .selrazo) is rebuilt from these two, so GetFileInfo or GetFileInfoAlaVolee must set
    ''' them before any read.
    ''' </summary>
    Public mName As String
    Public mNomCouche As String
    Public mRep As String

    ''' <summary>
    ''' Projection of the file's coordinates. TraiteBytes first copies the map's projection here,
    ''' then replaces it when the header carries a projection number above zero.
    ''' </summary>
    Public mProjection As IProjection

    ''' <summary>
    ''' Set by the caller. Only GetPolygone2 reads these two, passing each vertex through
    ''' mProjectionTransform when HasTransforme is True.
    ''' </summary>
    Public HasTransforme As Boolean = False
    Public mProjectionTransform As MyProjectionTransform
    ''' <summary>
    ''' Format version from header offset 0; below 91, the readers flip Y within Bounds.
    ''' </summary>
    Public Version As Integer

    ''' <summary>
    ''' Reader kept open between OpenReader and CloseReader for on-the-fly reads. mSRLength is the
    ''' .msh length and serves as the end of the last indexed record.
    ''' </summary>
    Public mFR As IO.FileStream
    Public mSR As IO.BinaryReader
    Public mSRLength As Integer = 0

    ''' <summary>
    ''' IsMSX means a .msx index was loaded into TabByteIndex; IsSELRAZO means a .selrazo attribute
    ''' table sits beside the file.
    ''' </summary>
    Public IsMSX As Boolean
    Public IsSELRAZO As Boolean
    Public IsDB As Boolean = False

    ''' <summary>
    ''' Zero-based column of the identifier in the attribute table. At -1 the readers keep their
    ''' running count as the identifier.
    ''' </summary>
    Public IDIndex As Integer = -1

    ''' <summary>
    ''' When True, rings that are not clockwise are reversed after reading.
    ''' </summary>
    Public IsChangeOrientationPoints As Boolean = False
    ''' <summary>
    ''' Raw .msx index. GetByteArray(NumItem) reads entries 8 bytes apart, taking a 32-bit record
    ''' start at 4 bytes into each entry.
    ''' </summary>
    Public TabByteIndex() As Byte
    Public TabIndex() As Integer

    ''' <summary>
    ''' Attribute table beside the file. TraiteBytes closes it after parsing, and each new layer
    ''' gets its own MyTable on the same file.
    ''' </summary>
    Public TabShapeSELRAZO As New MyTable
    Public mDT As Selrazo.Data.Database.MyDatabaseTable

    ''' <summary>
    ''' B holds the whole file, or only the 100-byte header in on-the-fly mode. Index is the shared
    ''' read cursor, which each record reader leaves just past the bytes it consumed.
    ''' </summary>
    Public B() As Byte
    Public Index As Integer = 100
    ''' <summary>
    ''' Running counts per shape kind. Each gives the identifier fallback and the one-based position
    ''' of the next item, which is also its row in the attribute table.
    ''' </summary>
    Public NbCartes As Integer = 0
    Public NbReseaux As Integer = 0
    Public NbPolys As Integer = 0
    Public NbVilles As Integer = 0
    Public NbFlux As Integer = 0
    Public NbCercles As Integer = 0
    ''' <summary>
    ''' Bounds is the file extent from the header. CBounds is the target map's extent, and a
    ''' positive width and height there is what makes TraiteBytes add a layer instead of creating a
    ''' map.
    ''' </summary>
    Public Bounds As Selrazo.Parseur.GeoProjections.MyRectangleF
    Public CBounds As Selrazo.Parseur.GeoProjections.MyRectangleF
    Public Rapport As System.Drawing.PointF
    Public Translate As System.Drawing.PointF
    Public GRCouche As String

    ''' <summary>
    ''' When IsNewCarte is True, polygons become zones of a new MyCartes rather than items of a
    ''' layer. Cs is the map that receives everything, and IA ends as the layer or map that was
    ''' built.
    ''' </summary>
    Public IsNewCarte As Boolean = False
    Public Cs As MyCartes
    Public IA As MyCoucheFactory


    ''' <summary>
    ''' Loads a file into a new map; ChangeOrientation enforces clockwise rings. Nothing happens
    ''' when the file is missing.
    ''' </summary>
    Public Sub Lance(ByVal Path As String, ByVal NomCouche As String, ByVal ChangeOrientation As Boolean)
        IsChangeOrientationPoints = ChangeOrientation
        If IO.File.Exists(Path) Then
            mNomCouche = NomCouche.ToUpper
            Dim TS As New MyTable
            TS.Fichier = Path.ToLower.Replace(".msh", ".selrazo")
            GetFileInfo(Path)
            Ouvre()
        End If
    End Sub

    ''' <summary>
    ''' Loads a file against the map Cs. When Cs has positive bounds the shapes become a layer of
    ''' it; otherwise TraiteBytes replaces Cs with a new map.
    ''' </summary>
    Public Sub Lance(ByVal Cs As Base.MyCartes, ByVal Path As String, ByVal NomCouche As String)

        If IO.File.Exists(Path) Then
            mNomCouche = NomCouche.ToUpper

            Me.Cs = Cs

            GetFileInfo(Path)

            Ouvre()
        End If

    End Sub

    Private Property Projection() As IProjection
        Get
            Return mProjection
        End Get
        Set(ByVal value As IProjection)
            mProjection = value
        End Set
    End Property

    ''' <summary>
    ''' Returns True once the .msx file exists and has been loaded; otherwise it returns the default
    ''' False.
    ''' </summary>
    Private Function GetMSX() As Boolean


        If IO.File.Exists(IO.Path.Combine(mRep, mName & ".msx")) Then
            TabByteIndex = GetByteArray(Path:=IO.Path.Combine(mRep, mName & ".msx"))

            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads a whole file into memory, opened for shared reading. Returns Nothing when WaitForFile
    ''' reports the file unavailable, and closes the reader and stream before returning.
    ''' </summary>
    Friend Function GetByteArray(ByVal Path As String) As Byte()
        Dim mFS As IO.FileStream
        Dim mSR As IO.BinaryReader
        Dim TabByte() As Byte

        If Base.MyFichier.WaitForFile(Path) Then

            mFS = New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            mFS.Seek(0, IO.SeekOrigin.Begin)
            mSR = New IO.BinaryReader(mFS)
            mSR.BaseStream.Seek(0, IO.SeekOrigin.Begin)

            ReDim TabByte(mSR.BaseStream.Length)
            TabByte = mSR.ReadBytes(mSR.BaseStream.Length)

            mSR.Close()
            mFS.Close()

            Return TabByte
        End If
        Return Nothing
    End Function

    Friend Function GetFileInfo(ByVal Path As String)

        Dim F As New IO.FileInfo(Path)
        ' Only the last dot is cut, so roads.v2.msh gives mName roads.v2.
        mName = F.Name.Substring(0, F.Name.LastIndexOf("."))
        mRep = F.DirectoryName
        If IO.File.Exists(IO.Path.Combine(mRep, mName & ".selrazo")) Then
            TabShapeSELRAZO.Fichier = IO.Path.Combine(mRep, mName & ".selrazo")
            If TabShapeSELRAZO IsNot Nothing Then
                ' The identifier column comes from GetIDVar. A database table with exactly one
                ' primary-key variable overrides it with that variable's column.
                IDIndex = Base.MyFichier.GetIDVar(TabShapeSELRAZO.Fichier)
                IsSELRAZO = True

                If TabShapeSELRAZO.IsDataBaseTable Then
                    mDT = TabShapeSELRAZO.DataBaseTable

                    Dim Vars As MyVariables = mDT.GetPrimaryKeyVariables

                    If Vars.Count = 1 Then
                        IDIndex = TabShapeSELRAZO.mVariables.IndiceVariable(Vars(0).Nom)
                    End If
                End If

            End If
        End If

        ' IsMSX is raised only when GetMSX succeeds, and record-by-number reads depend on it.
        If IO.File.Exists(IO.Path.Combine(mRep, mName & ".msx")) Then
            If GetMSX() Then
                IsMSX = True
            End If
        End If

    End Function
    ''' <summary>
    ''' Loads the whole .msh into B and parses it. A file that cannot be read leaves B Nothing, and
    ''' nothing is parsed.
    ''' </summary>
    Public Sub Ouvre()

        B = GetByteArray(Path:=IO.Path.Combine(mRep, mName & ".msh"))
        If B Is Nothing Then Return

        TraiteBytes()

    End Sub
    ''' <summary>
    ''' Parses the header, chooses the target map, scans every record and finalises the resulting
    ''' layer or map. The header is read first because Shape, Version, Bounds and the projection
    ''' steer every record reader.
    ''' </summary>
    Public Sub TraiteBytes()

        GetBounds()

        ' Version must be known before the scan, since each reader tests it for the old-version Y
        ' flip.
        Version = BitConverter.ToInt32(B, 0)

        Shape = BitConverter.ToInt32(B, 32)

        ' A caller that sets IsNewCarte beforehand gets non-polygon files refused here, before any
        ' map is touched.
        If IsNewCarte And Shape <> ShapesEnum.Polygon Then
            Throw New InvalidCastException("Le fichier " & IO.Path.Combine(mRep, mName) & ".msh" & " n'est pas une fichier de polygones")
        End If

        ' CBounds starts empty, so when no map is passed in, the test below creates a new map.
        CBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF
        If Cs IsNot Nothing Then
            CBounds = Cs.Bounds
            If Cs.Projection IsNot Nothing Then
                Projection = Cs.Projection.Clone
            End If
        End If

        ' Header offset 24 holds a projection number. Zero keeps the map's cloned projection, and
        ' the unit bytes at 26 to 28 are read only for a known projection.
        Dim ProjID As Int16 = BitConverter.ToInt16(B, 24)

        If ProjID > 0 Then
            mProjection = GeoProjections.Declarations.Projections.ProjByID(ProjID).Clone

            mProjection.AngleUnite = B(26)
            mProjection.Unite = B(27)
            mProjection.TypeCoord = B(28)

            If Cs IsNot Nothing Then
                ' An empty map with no projection adopts the file's projection. The point readers
                ' then reproject between two references to the same object.
                If Cs.Count = 0 And Cs.Projection Is Nothing Then
                    Cs.Projection = mProjection
                End If
            End If
        End If

        ' Adding to an existing map: the layer key is the upper-cased layer name, or the file name
        ' when that is empty, suffixed until unique. With ROADS and ROADS_0 already present, the
        ' loop yields ROADS_1.
        If Cs IsNot Nothing And CBounds.Width > 0 And CBounds.Height > 0 Then
            If mNomCouche = "" Then mNomCouche = mName
            GRCouche = mNomCouche.ToUpper
            Dim Str As String = GRCouche
            Dim I As Integer = 0
            While Cs.mListeCouches.CleExiste(GRCouche)
                GRCouche = Str & "_" & I.ToString
                I += 1
            End While
            IsNewCarte = False
        Else

            ' With no usable map, a fresh MyCartes is built, carrying the attribute table,
            ' identifier column, file projection, default background and source path.
            Cs = New Base.MyCartes

            If IsSELRAZO Then
                Cs.TableSELRAZO = New Selrazo.Data.MyTable
                Cs.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Cs.Variables.AddImport(Cs.TableSELRAZO.VariablesAttributs)

                Cs.IDIndex = IDIndex
                Cs.PathTableSELRAZO = TabShapeSELRAZO.Fichier
            End If

            Cs.Projection = mProjection
            Cs.Back = New Selrazo.Utilities.Dessin.MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautZone)
            Cs.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            Cs.OpenPTS() ' on ouvre le ptsmig avant le posage des points sinon dans certain cas la carte est périmée

            IsNewCarte = True
        End If

        ' A new map needs polygons. For other shapes the user may accept a single rectangular
        ' zone, Cadre, built from the header bounds, and the shapes then go to a layer on that
        ' map; refusing throws. Missing bounds throw first, since the frame would be empty.
        If Me.IsNewCarte And Shape <> ShapesEnum.Polygon Then

            If Bounds.Width <= 0 Or Bounds.Height <= 0 Then Throw New Exception("Le fichier .msh ne comporte pas de dimensions, le format n'est pas correct!")

            If MsgBox("Le fichier importé est un fichier de " & Shape.ToString & " et non de polygônes." & vbCrLf & "Voulez-vous créer un fond de carte fictif à la dimension de la zone encadrant les formes ?", MsgBoxStyle.OkCancel, LANGMESSAGES.GetStringByNumber("Avertissement")) = MsgBoxResult.Ok Then
                Cs = New Base.MyCartes
                GRCouche = mName.ToUpper
                Dim Str As String = GRCouche
                Dim I As Integer = 0
                While Cs.mListeCouches.CleExiste(GRCouche)
                    GRCouche = Str & "_" & I.ToString
                    I += 1
                End While
                IsNewCarte = False

                ' The frame ring runs through the four corners and back to the first, and only
                ' that last point is added with True.
                Dim C As New Selrazo.Carte.Base.MyCarte
                C.Identifiant = "Cadre"
                C.mPts("0").AddPoint(Bounds.Left, Bounds.Top, False)
                C.mPts("0").AddPoint(Bounds.Right, Bounds.Top, False)
                C.mPts("0").AddPoint(Bounds.Right, Bounds.Bottom, False)
                C.mPts("0").AddPoint(Bounds.Left, Bounds.Bottom, False)
                C.mPts("0").AddPoint(Bounds.Left, Bounds.Top, True)
                Cs.Add(C)

                ' The frame becomes the origin extent and is then reflected vertically within the
                ' file bounds, without a redraw.
                Cs.SetOrigineBounds()
                Cs.RotateSansRedraw(Selrazo.Carte.Fonctions.TypeRotation.ReflectionVerticale, Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height)
            Else
                Throw New InvalidCastException("Le fichier " & IO.Path.Combine(mRep, mName) & ".msh" & " n'est pas une fichier de polygones" & vbCrLf & "c'est un fichier de " & Shape.ToString)
            End If

        End If
        ' Records start after the 100-byte header, and Fin stops 8 bytes before the end. The scan
        ' steps 4 bytes at a time and treats any word equal to the file's shape code as a record
        ' start. A reader returns the offset just past its record, and the -4 cancels the loop's
        ' Step 4. For example, a polygon at 100 with 1 part and 4 points returns 100 + 44 + 4 + 64
        ' = 212, so the next word tried is 212.
        Dim Fin As Integer
        Dim StDeb As Integer = 100

        Fin = B.Length - 8
        For Pos As Integer = StDeb To Fin Step 4
            Dim ID As Integer = BitConverter.ToInt32(B, Pos)

            ' A record refused by a reader returns Pos + 4, which after the -4 and the step moves
            ' the scan on by one word.
            If CInt(Shape) = ID Then
                Select Case Shape
                    Case ShapesEnum.Point
                        Pos = GetPoint(Pos, Cs.OrigineBounds) - 4
                    Case ShapesEnum.Point3D
                        Pos = GetPoint3D(Pos, Cs.OrigineBounds) - 4
                    Case ShapesEnum.Polygon
                        If IsNewCarte Then
                            Pos = GetCarte(Pos) - 4
                        Else
                            Pos = GetPolygone(Pos) - 4
                        End If
                    Case ShapesEnum.PolyLine
                        Pos = GetPolyLine(Pos) - 4
                    Case ShapesEnum.PolyLine3D
                        Pos = GetPolyLine3D(Pos) - 4
                    Case ShapesEnum.Flux
                        Pos = GetPolyLineFlu(Pos) - 4
                    Case ShapesEnum.Cercle
                        Pos = GetCercle(Pos, Cs.OrigineBounds) - 4
                End Select
            End If

        Next

        ' The parsing table is closed once all identifiers have been read.
        If TabShapeSELRAZO IsNot Nothing Then
            TabShapeSELRAZO.CloseTable()
        End If


        ' For a layer, default styles are set from configuration by shape kind, and the 3D flags
        ' follow the shape code. The layer then gets the identifier column and its parent map, and
        ' IA points at it. The layer only exists if at least one record was accepted.
        If Not IsNewCarte Then
            If Cs.mListeCouches.CleExiste(GRCouche) Then

                ' Reseaux
                If Shape = ShapesEnum.PolyLine Or Shape = ShapesEnum.PolyLine3D Then
                    Cs.mListeCouches(GRCouche).Bord = New MyBord(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautBord)
                    Cs.mListeCouches(GRCouche).ToReseaux.mIs3D = (Shape = ShapesEnum.PolyLine3D)
                End If

                ' Flux
                If Shape = ShapesEnum.Flux Then
                    Cs.mListeCouches(GRCouche).ToFlux.TypeDeFluORI = TypeDeParent.Aucun
                    Cs.mListeCouches(GRCouche).ToFlux.TypeDeFluDest = TypeDeParent.Aucun
                End If

                ' Villes
                If Shape = ShapesEnum.Point Or Shape = ShapesEnum.Point3D Then
                    Cs.mListeCouches(GRCouche).Puce.mPuce = New Selrazo.Utilities.Dessin.MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPuce)
                    Cs.mListeCouches(GRCouche).ToVilles.mIs3D = (Shape = ShapesEnum.Point3D)
                End If

                ' Polygones
                If Shape = ShapesEnum.Polygon Or Shape = ShapesEnum.Cercle Then
                    Cs.mListeCouches(GRCouche).Back = New MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautPolygone)
                End If

                ' Item properties are refreshed after the styles are replaced, so the items follow
                ' the new defaults.
                Cs.mListeCouches(GRCouche).ChangeProprietesItems()

                Cs.mListeCouches(GRCouche).IDIndex = IDIndex

                Cs.mListeCouches.SetParentCarte(Cs)

                IA = Cs.mListeCouches(GRCouche)
            End If
        Else
            ' For a new map, the zones are refreshed, the identifier index is built, and the map
            ' itself becomes the result.
            If IsNewCarte Then
                Cs.ChangeProprietesItems()
                Cs.ConstruitIDIndex()
                IA = Cs
            End If

        End If

        ' A layer file with no record of its shape makes no layer, and leaves nothing to close.
        If IA Is Nothing Then Exit Sub
        ' The result's own attribute table is closed before the spatial index is started.
        If IA.TableSELRAZO IsNot Nothing Then
            IA.TableSELRAZO.CloseTable()
        End If

        IA.LoadAsyncSpatialIndex()

    End Sub

    ''' <summary>
    ''' Header offsets 36 to 60 hold the minimum and maximum X and Y as doubles. X1 10, Y1 20, X2 50
    ''' and Y2 80 give a rectangle at (10, 20) with width 40 and height 60. The old-version flips in
    ''' the readers use this rectangle.
    ''' </summary>
    Private Sub GetBounds()
        Dim X1 As Double = BitConverter.ToDouble(B, 36)
        Dim Y1 As Double = BitConverter.ToDouble(B, 44)
        Dim X2 As Double = BitConverter.ToDouble(B, 52)
        Dim Y2 As Double = BitConverter.ToDouble(B, 60)


        Bounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(X1, Y1, X2 - X1, Y2 - Y1)


    End Sub

    ''' <summary>
    ''' Symbol width comes from header offset 20 as a 16-bit integer; a value of zero becomes 6.
    ''' </summary>
    Private Function GetLargeurPuce() As Int16
        Dim P As Int16 = BitConverter.ToInt16(B, 20)
        If P = 0 Then P = 6
        Return P
    End Function

    ''' <summary>
    ''' Symbol height comes from header offset 18, with the same default of 6 for zero.
    ''' </summary>
    Private Function GetHauteurPuce() As Int16
        Dim P As Int16 = BitConverter.ToInt16(B, 18)
        If P = 0 Then P = 6
        Return P
    End Function

    ''' <summary>
    ''' Symbol kind is the byte at header offset 22.
    ''' </summary>
    Private Function GetTypePuce() As Byte
        Return B(22)
    End Function

    ''' <summary>
    ''' Builds a fill from header bytes 69 to 77 when the first flag of byte 29 is set; otherwise
    ''' the fill keeps its defaults. The other flags switch the fill on, make either colour
    ''' transparent, and pick hatching or a gradient. The name comes from the shared MyInterieurs
    ''' list.
    ''' </summary>
    Private Function GetBack() As Utilities.Dessin.MyInterieur
        Dim X As New Utilities.Dessin.MyInterieur
        Dim TabBool() As Boolean = Config.Formats.MSH.MyConvert.GetBool(B(29))

        If TabBool(0) Then
            X.IsBack = TabBool(1) ' Padding (TabBool(0)) sert a avoir le changement sur le padding

            X.Col1 = Drawing.Color.FromArgb(B(69), B(70), B(71))
            X.Col2 = Drawing.Color.FromArgb(B(72), B(73), B(74))
            If TabBool(2) Then X.Col1 = Drawing.Color.Transparent
            If TabBool(3) Then X.Col2 = Drawing.Color.Transparent
            X.IsHachure = TabBool(4)
            X.IsDegrade = TabBool(5)
            X.BackDegrade = CType(B(75), IInterieur.TypeDegrade)
            X.TypeHachure = CType(B(76), System.Drawing.Drawing2D.HatchStyle)
            X.Opacite = B(77)
        End If

        X.Nom = Utilities.Dessin.MyInterieurs.Instance.GetName(X)
        Return X
    End Function

    ''' <summary>
    ''' Builds a border from header bytes 80 to 99 under the flags of byte 30, in the same way as
    ''' GetBack. The bytes give two RGB colours, then widths, spacings and dot sizes as 16-bit
    ''' integers, then the dash cap and the border type.
    ''' </summary>
    Private Function GetBord() As Utilities.Dessin.MyBord
        Dim X As New Utilities.Dessin.MyBord
        Dim TabBool() As Boolean

        TabBool = Config.Formats.MSH.MyConvert.GetBool(B(30))

        If TabBool(0) Then
            X.IsBord = TabBool(1) ' Padding (TabBool(0)) sert a avoir le changement sur le padding

            X.Color1 = Drawing.Color.FromArgb(B(80), B(81), B(82))
            X.Color2 = Drawing.Color.FromArgb(B(83), B(84), B(85))
            X.DWidth1 = CType(BitConverter.ToInt16(B, 86), Single)
            X.DWidth2 = CType(BitConverter.ToInt16(B, 88), Single)
            X.Espace1 = CType(BitConverter.ToInt16(B, 90), Single)
            X.Espace2 = CType(BitConverter.ToInt16(B, 92), Single)
            X.EspaceDot = CType(BitConverter.ToInt16(B, 94), Single)
            X.LongueurDot = CType(BitConverter.ToInt16(B, 96), Single)
            X.Pointille = CType(B(98), Drawing.Drawing2D.DashCap)
            X.mType = CType(B(99), IBord.TypeBordure)
        End If

        X.Nom = Utilities.Dessin.MyBords.Instance.GetName(X)
        Return X
    End Function
    ''' <summary>
    ''' Reads one polygon record at Pos into a new map zone and returns the offset after it. After
    ''' the 4-byte shape code come one exclusion byte per part from Pos + 4, the part count at Pos +
    ''' 36, the point count at Pos + 40, the part starts from Pos + 44, then 16 bytes of X and Y per
    ''' point. Counts out of range, or a record running past the end, return Pos + 4.
    ''' </summary>
    Public Function GetCarte(ByVal Pos As Integer) As Integer
        Dim C As MyCarte
        Dim I As Integer, VI As Integer
        Dim NOV1 As Integer ' On utilise NOV1 pour le nombre de pts dans le trou ;)
        Dim V As Double, V2 As Double
        Dim Pt As Base.MyPoint
        Dim Nb As Integer
        Dim VT1 As Integer = BitConverter.ToInt32(B, Pos + 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, Pos + 40) '20
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Pos + 4
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Pos + 4
        End If

        ' Example: Pos 100 with 2 parts and 10 points needs 100 + 44 + 8 + 160 = 312 bytes.
        If Pos + 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Pos + 4
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, Pos + 44 + 4 * I)
        Next

        Nb = 0
        C = New MyCarte
        ' The identifier is the running number, replaced by the attribute-table cell at row
        ' NbCartes + 1 and column IDIndex + 1 when that row exists. The third zone (NbCartes 2)
        ' takes row 3.
        C.Identifiant = NbCartes.ToString
        C.IndexPostionDansFichier = NbCartes + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbCartes + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbCartes + 1, IDIndex + 1)
                End If
            End If
        End If
        ' Vertices are split into rings by the part starts. With starts {0, 5} and 8 points,
        ' points 0 to 4 go to ring 1 and points 5 to 7 to ring 2, whose exclusion flag is the byte
        ' at Pos + 5. Cmpt restarts at zero for each ring, as the slot within it.
        VI = 0
        Index = Pos + 44 + VT1 * 4
        Dim Cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NOV1 = NbPts(VI - 1, DebPart, VT2)
                    C.mPts(VI.ToString).mOp = New MyTriPointArray
                    C.mPts(VI.ToString).IsExclude = False
                    If B(Pos + 4 + VI - 1) = 1 Then
                        C.mPts(VI.ToString).IsExclude = True
                    End If
                    Cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 16)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 16)
            ' Old versions store Y flipped within the bounds. With Y 20, Bottom 80 and a stored
            ' 30, the result is 80 - (30 - 20) = 70.
            If Version < 91 Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    V2 = Bounds.Bottom - (V2 - Bounds.Y)
                End If
            End If
            C.mPts(VI.ToString).AddPointSansRedim(V, V2, Cmpt, False)
            C.IsOpenPTS = True
            Cmpt += 1
        Next
        ' Each ring gets its centre. With orientation enforced, a counter-clockwise ring is
        ' reversed and its centroid and area are recomputed.
        For Each Pt In C.mPts
            Pt.CalculCentre()
            If IsChangeOrientationPoints And Not Pt.mOp.IsOrientedClockwise Then
                Pt.mOp.Reverse()
                Pt.mOp.CalculCentroidArea()
            End If
        Next
        C.SetReelBounds() 'OBLIGATOIRE POUR LES CARTES DES TRIPRECISIONPOINTS
        C.IsOpenPTS = True

        ' Index moves past the coordinates, giving the offset the scan continues from.
        Index = Index + VT2 * 16

        Cs.Add(C)
        NbCartes += 1
        Return Index

    End Function
    ''' <summary>
    ''' Returns the number of points in part Partition: the gap to the next start, or, for the last
    ''' part, the total minus the earlier parts. Starts {0, 5, 9} with 12 points give 5, 4 and 12 -
    ''' 9 = 3. A single part gets every point, and a Partition beyond the last returns 0.
    ''' </summary>
    Private Function NbPts(ByVal Partition As Integer, ByVal DebPart() As Integer, ByVal NbPoints As Integer) As Integer
        If DebPart.Length = 1 Then Return NbPoints
        If Partition < DebPart.Length - 1 Then
            Return DebPart(Partition + 1) - DebPart(Partition)
        ElseIf Partition = DebPart.Length - 1 Then
            Dim N As Integer = NbPoints
            For I As Integer = 0 To Partition - 1
                N -= (DebPart(I + 1) - DebPart(I))
            Next
            Return N
        End If
    End Function
    ''' <summary>
    ''' Reads one polygon record for a layer. Only the counts are read and checked; the coordinates
    ''' are skipped, and the item keeps only its identifier and its one-based position in the file.
    ''' </summary>
    Public Function GetPolygone(ByVal Pos As Integer) As Integer
        Dim C As Couches.MyPolygone

        Dim I As Integer, VI As Integer
        Dim Nb As Integer
        Dim VT1 As Integer = BitConverter.ToInt32(B, Pos + 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, Pos + 40) '20
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Pos + 4
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Pos + 4
        End If

        If Pos + 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Pos + 4
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, Pos + 44 + 4 * I)
        Next

        Nb = 0

        ' The first accepted record creates the layer, carrying the projection, the source path
        ' and a fresh attribute table on the .selrazo file.
        If Not Cs.mListeCouches.CleExiste(GRCouche) Then
            Dim Pol As New Couches.MyPolygones
            If Projection IsNot Nothing Then
                Pol.Projection = Projection
            End If
            Pol.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Pol.TableSELRAZO = New MyTable
                Pol.TableSELRAZO.Fichier = IO.Path.Combine(mRep, String.Concat(mName, ".selrazo"))
                Pol.Variables.AddImport(Pol.TableSELRAZO.VariablesAttributs)
            End If
            Cs.mListeCouches.Add(GRCouche, Pol)
        End If

        C = New Couches.MyPolygone
        C.Identifiant = NbPolys.ToString
        C.IndexPostionDansFichier = NbPolys + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbPolys + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbPolys + 1, IDIndex + 1)
                End If
            End If
        End If

        VI = 0
        ' The skip covers the part starts and then 16 bytes per point, landing just past the
        ' record.
        Index = Pos + 44 + VT1 * 4

        Index = Index + VT2 * 16

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)
        NbPolys += 1
        Return Index

    End Function
    ''' <summary>
    ''' Works like GetPolygone for lines: a new map refuses them, and only the counts are checked
    ''' before the coordinates are skipped. The first record creates a MyReseaux layer.
    ''' </summary>
    Public Function GetPolyLine(ByVal Pos As Integer) As Integer

        If IsNewCarte Then
            Return Pos + 4
        End If
        Dim C As Couches.MyReseau

        Dim I As Integer, VI As Integer
        Dim Nb As Integer
        Dim VT1 As Integer = BitConverter.ToInt32(B, Pos + 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, Pos + 40) '20
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Pos + 4
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Pos + 4
        End If

        If Pos + 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Pos + 4
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, Pos + 44 + 4 * I)
        Next

        Nb = 0

        If Not Cs.mListeCouches.CleExiste(GRCouche) Then
            Dim Pol As New Couches.MyReseaux
            If Projection IsNot Nothing Then
                Pol.Projection = Projection
            End If
            Pol.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Pol.TableSELRAZO = New MyTable
                Pol.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Pol.Variables.AddImport(Pol.TableSELRAZO.VariablesAttributs)
            End If
            Cs.mListeCouches.Add(GRCouche, Pol)
        End If

        C = New Couches.MyReseau
        C.Identifiant = NbReseaux.ToString
        C.IndexPostionDansFichier = NbReseaux + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbReseaux + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbReseaux + 1, IDIndex + 1)
                End If
            End If
        End If

        VI = 0
        Index = Pos + 44 + VT1 * 4

        Index = Index + VT2 * 16

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)
        NbReseaux += 1
        Return Index
    End Function

    ''' <summary>
    ''' Differs from GetPolyLine only in point size: 24 bytes (X, Y, Z), so the length check and the
    ''' skip use VT2 * 24.
    ''' </summary>
    Public Function GetPolyLine3D(ByVal Pos As Integer) As Integer

        If IsNewCarte Then
            Return Pos + 4
        End If

        Dim C As Couches.MyReseau

        Dim I As Integer, VI As Integer
        Dim Nb As Integer
        Dim VT1 As Integer = BitConverter.ToInt32(B, Pos + 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, Pos + 40) '20
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Pos + 4
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Pos + 4
        End If

        If Pos + 44 + VT1 * 4 + VT2 * 24 > B.Length Then
            Return Pos + 4
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, Pos + 44 + 4 * I)
        Next
        Nb = 0


        If Not Cs.mListeCouches.CleExiste(GRCouche) Then
            Dim Pol As New Couches.MyReseaux
            If Projection IsNot Nothing Then
                Pol.Projection = Projection
            End If
            Pol.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Pol.TableSELRAZO = New MyTable
                Pol.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Pol.Variables.AddImport(Pol.TableSELRAZO.VariablesAttributs)
            End If
            Cs.mListeCouches.Add(GRCouche, Pol)
        End If

        C = New Couches.MyReseau
        C.Identifiant = NbReseaux.ToString
        C.IndexPostionDansFichier = NbReseaux + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbReseaux + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbReseaux + 1, IDIndex + 1)
                End If
            End If
        End If
        VI = 0
        Index = Pos + 44 + VT1 * 4

        Index = Index + VT2 * 24

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)
        NbReseaux += 1

        Return Index

    End Function

    ''' <summary>
    ''' Reads a flow record and keeps its points. Only the first part's start creates PtsChemin, so
    ''' later parts are appended to the same path. Coordinates are used as stored, with no flip and
    ''' no reprojection.
    ''' </summary>
    Public Function GetPolyLineFlu(ByVal Pos As Integer) As Integer

        If IsNewCarte Then
            Return Pos + 4
        End If

        Dim C As Couches.MyFlu


        Dim I As Integer, VI As Integer
        Dim NOV1 As Integer ' On utilise NOV1 pour le nombre de pts dans le trou ;)
        Dim V As Double, V2 As Double
        Dim Nb As Integer
        Dim VT1 As Integer = BitConverter.ToInt32(B, Pos + 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, Pos + 40) '20
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Pos + 4
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Pos + 4
        End If

        If Pos + 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Pos + 4
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, Pos + 44 + 4 * I)
        Next

        Nb = 0

        If Not Cs.mListeCouches.CleExiste(GRCouche) Then
            Dim Pol As New Couches.MyFlux

            If Projection IsNot Nothing Then
                Pol.Projection = Projection
            End If
            Pol.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Pol.TableSELRAZO = New MyTable

                Pol.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Pol.Variables.AddImport(Pol.TableSELRAZO.VariablesAttributs)

            End If
            Cs.mListeCouches.Add(GRCouche, Pol)
        End If


        C = New Couches.MyFlu
        C.Identifiant = NbFlux.ToString
        C.IndexPostionDansFichier = NbFlux + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbFlux + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbFlux + 1, IDIndex + 1)
                End If
            End If
        End If
        VI = 0
        Index = Pos + 44 + VT1 * 4

        Dim cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NOV1 = NbPts(VI - 1, DebPart, VT2)
                    If VI = 1 Then C.PtsChemin = New MyTriPointArray
                    cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 16)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 16)


            C.PtsChemin.Add(New MyTriPoint(V, V2))

            cmpt += 1
        Next

        Index = Index + VT2 * 16

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)
        NbFlux += 1
        Return Index
    End Function

    ''' <summary>
    ''' Reads a point record: X and Y doubles right after the shape code, 20 bytes in all. The
    ''' identifier fallback is the layer's current item count, while the file position uses
    ''' NbVilles.
    ''' </summary>
    Public Function GetPoint(ByVal Pos As Integer, ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF) As Integer

        If IsNewCarte Then
            Return Pos + 4
        End If

        Dim C As Couches.MyVille
        Dim I As Integer
        Dim V As Double
        Dim V2 As Double
        Dim IsChanged As Boolean

        If Not Cs.mListeCouches.CleExiste(GRCouche) Then

            Dim Str As New Couches.MyVilles

            If Projection IsNot Nothing Then
                Str.Projection = Projection
            End If
            Str.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Str.TableSELRAZO = New MyTable
                Str.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Str.Variables.AddImport(Str.TableSELRAZO.VariablesAttributs)

                Str.IDIndex = IDIndex
            End If
            Cs.mListeCouches.Add(GRCouche, Str)
        End If

        I = -1

        Index = Pos + 4
        C = New Couches.MyVille

        C.Identifiant = Cs.mListeCouches(GRCouche).Count.ToString
        C.IndexPostionDansFichier = NbVilles + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbVilles + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbVilles + 1, IDIndex + 1)
                End If
            End If
        End If

        V = BitConverter.ToDouble(B, Index)
        V2 = BitConverter.ToDouble(B, Index + 8)

        ' The old-version flip here is Y + (Bottom - V2). Y 20, Bottom 80 and a stored 30 give 70,
        ' the same as in GetCarte.
        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                V2 = Bounds.Y + (Bounds.Bottom - V2)
            End If
        End If

        ' When both the map and the file have projections, the point moves from the file's
        ' projection to the map's. IsChanged records whether the transform applied.
        IsChanged = False
        If Cs.Projection IsNot Nothing Then
            If Projection IsNot Nothing Then
                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = mProjection
                PT.ProjectionDestination = Cs.Projection
                Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                V = TP.X
                V2 = TP.Y
                IsChanged = PT.HasTransformed

            End If
        End If

        C.Coord = New MyTriPoint(V, V2)

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)

        Index = Index + 16
        NbVilles += 1
        Return Index

    End Function
    ''' <summary>
    ''' Works like GetPoint, with a Z double after X and Y, 28 bytes in all. Only X and Y are
    ''' reprojected; Z is kept as read.
    ''' </summary>
    Public Function GetPoint3D(ByVal Pos As Integer, ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF) As Integer
        If IsNewCarte Then
            Return Pos + 4
        End If
        Dim C As Couches.MyVille

        Dim I As Integer
        Dim V As Double
        Dim V2 As Double, V3 As Double
        Dim IsChanged As Boolean

        If Not Cs.mListeCouches.CleExiste(GRCouche) Then

            Dim Str As New Couches.MyVilles
            If Projection IsNot Nothing Then
                Str.Projection = Projection
            End If
            Str.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Str.TableSELRAZO = New MyTable
                Str.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Str.Variables.AddImport(Str.TableSELRAZO.VariablesAttributs)

                Str.IDIndex = IDIndex
            End If
            Cs.mListeCouches.Add(GRCouche, Str)
        End If


        I = -1

        Index = Pos + 4
        C = New Couches.MyVille

        C.Identifiant = Cs.mListeCouches(GRCouche).Count.ToString
        C.IndexPostionDansFichier = NbVilles + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbVilles + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbVilles + 1, IDIndex + 1)
                End If
            End If
        End If
        V = BitConverter.ToDouble(B, Index)

        V2 = BitConverter.ToDouble(B, Index + 8)
        V3 = BitConverter.ToDouble(B, Index + 16)

        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                V2 = Bounds.Y + (Bounds.Bottom - V2)
            End If
        End If

        IsChanged = False
        If Cs.Projection IsNot Nothing Then
            If Projection IsNot Nothing Then
                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = mProjection
                PT.ProjectionDestination = Cs.Projection
                Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                V = TP.X
                V2 = TP.Y

                IsChanged = PT.HasTransformed

            End If
        End If

        C.Coord = New MyTriPoint(V, V2, V3)

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)

        Index = Index + 24
        NbVilles += 1
        Return Index

    End Function
    ''' <summary>
    ''' Reads a circle record: two corners (X, Y) and (X2, Y2) as four doubles, 36 bytes in all. The
    ''' radius is half the horizontal distance between the corners, measured at the first Y, and the
    ''' centre is their midpoint. Corners (0, 0) and (10, 6) give radius 5 and centre (5, 3). The
    ''' radius is stored both as Z of Coord and in Rayon.
    ''' </summary>
    Public Function GetCercle(ByVal Pos As Integer, ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF) As Integer
        If IsNewCarte Then
            Return Pos + 4
        End If
        Dim C As Couches.MyCercle

        Dim I As Integer
        Dim IsChanged As Boolean

        If Not Cs.mListeCouches.CleExiste(GRCouche) Then

            Dim Str As New Couches.MyCercles

            If Projection IsNot Nothing Then
                Str.Projection = Projection
            End If
            Str.FichierSourceMSH = IO.Path.Combine(mRep, String.Concat(mName, ".msh"))
            If IsSELRAZO Then
                Str.TableSELRAZO = New MyTable
                Str.TableSELRAZO.Fichier = TabShapeSELRAZO.Fichier
                Str.Variables.AddImport(Str.TableSELRAZO.VariablesAttributs)

                Str.IDIndex = IDIndex
            End If
            Cs.mListeCouches.Add(GRCouche, Str)
        End If


        I = -1
        Dim X, Y, X2, Y2 As Double

        Index = Pos + 4
        C = New Couches.MyCercle

        C.Identifiant = Cs.mListeCouches(GRCouche).Count.ToString
        C.IndexPostionDansFichier = NbCercles + 1
        If IsSELRAZO Then
            If IDIndex > -1 Then
                If NbCercles + 1 <= TabShapeSELRAZO.N Then
                    C.Identifiant = TabShapeSELRAZO.Cell(NbCercles + 1, IDIndex + 1)
                End If
            End If
        End If
        X = BitConverter.ToDouble(B, Index)
        Y = BitConverter.ToDouble(B, Index + 8)
        X2 = BitConverter.ToDouble(B, Index + 16)
        Y2 = BitConverter.ToDouble(B, Index + 24)

        ' As for points, the old-version flip is made in the file's own coordinates, before
        ' reprojection.
        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                Y = (Bounds.Y + (Bounds.Bottom - Y))
                Y2 = (Bounds.Y + (Bounds.Bottom - Y2))
            End If
        End If

        IsChanged = False
        If Cs.Projection IsNot Nothing Then
            If Projection IsNot Nothing Then
                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = mProjection
                PT.ProjectionDestination = Cs.Projection
                Dim TP1 As MyTriPoint = PT.Transform(New System.Drawing.PointF(X, Y))
                Dim TP2 As MyTriPoint = PT.Transform(New System.Drawing.PointF(X2, Y2))
                X = TP1.X
                Y = TP1.Y
                X2 = TP2.X
                Y2 = TP2.Y
                IsChanged = PT.HasTransformed

            End If
        End If

        Dim R As Double = MyTriPoint.Distance(New MyTriPoint(X, Y), New MyTriPoint(X2, Y)) / 2
        C.Coord = New MyTriPoint((X + X2) / 2, (Y + Y2) / 2, R)
        C.Rayon = R

        Cs.mListeCouches(GRCouche).AddMSH(C, False, False)

        Index = Index + 32
        NbCercles += 1
        Return Index

    End Function

    ''' <summary>
    ''' Decodes a polygon record fetched by number; offsets in B start at the shape code, with
    ''' counts at 36 and 40 and part starts from 44. Returns Nothing when the counts are out of
    ''' range or the record is too short. Reprojection uses HasTransforme and mProjectionTransform,
    ''' and a ReflectFactor of -1 then mirrors Y against OrigineBounds.Bottom.
    ''' </summary>
    Public Overloads Function GetPolygone2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As Base.MyPoints

        Dim I As Integer, VI As Integer
        Dim V As Double, V2 As Double
        Dim VT1 As Integer = BitConverter.ToInt32(B, 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, 40) '20
        Dim Points As New Base.MyPoints
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Nothing
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Nothing
        End If

        If 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Nothing
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, 44 + 4 * I)
        Next

        Dim NbEnum As Integer = 0
        VI = 0
        Index = 44 + VT1 * 4
        Dim Cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NbEnum = NbPts(VI - 1, DebPart, VT2)
                    Points(VI.ToString).mOp = New MyTriPointArray
                    Points(VI.ToString).IsExclude = False
                    ' The exclusion flag of ring VI is byte 4 + VI - 1, right after the shape
                    ' code.
                    If B(4 + VI - 1) = 1 Then
                        Points(VI.ToString).IsExclude = True
                    End If
                    Cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 16)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 16)

            If Version < 91 Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    V2 = Bounds.Y + (Bounds.Bottom - V2)
                End If
            End If

            ' Order matters: the old-version flip happens in file coordinates, then reprojection,
            ' then the reflection into map coordinates. With Bottom 100 and Y 30, the reflection
            ' gives 70.
            If HasTransforme Then
                Dim Trans As MyTriPoint = mProjectionTransform.Transform(New MyTriPoint(V, V2))
                V = Trans.X : V2 = Trans.Y
            End If
            If ReflectFactor = -1 Then
                V2 = OrigineBounds.Bottom - V2
            End If

            Points(VI.ToString).AddPointSansRedim(V, V2, Cmpt, False)

            Cmpt += 1
        Next

        Dim Pt1 As Base.MyPoint

        For Each Pt1 In Points

            ' Orientation is fixed before the centre is computed, so the centre uses the final
            ' order.
            If IsChangeOrientationPoints And Not Pt1.mOp.IsOrientedClockwise Then
                Pt1.mOp.Reverse()
            End If

            Pt1.CalculCentre()
        Next

        Return Points

    End Function

    ''' <summary>
    ''' Works like GetPolygone2 for lines, without exclusion flags. Reprojection runs only when the
    ''' file's projection and ProjectionCarte are different objects.
    ''' </summary>
    Public Overloads Function GetPolyLine2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As Base.MyPoints

        Dim I As Integer, VI As Integer
        Dim V As Double, V2 As Double
        Dim VT1 As Integer = BitConverter.ToInt32(B, 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, 40) '20
        Dim Points As New Base.MyPoints
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Nothing
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Nothing
        End If

        If 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Nothing
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, 44 + 4 * I)
        Next

        Dim NbEnum As Integer = 0
        VI = 0
        Index = 44 + VT1 * 4
        Dim Cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NbEnum = NbPts(VI - 1, DebPart, VT2)
                    Points(VI.ToString).mOp = New MyTriPointArray
                    Cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 16)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 16)

            If Version < 91 Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    V2 = Bounds.Y + (Bounds.Bottom - V2)
                End If
            End If

            Dim IsChanged As Boolean = False
            If ProjectionCarte IsNot Nothing Then
                If Projection IsNot Nothing Then
                    ' Compared by reference after casting both to MyProjectionFactory, so the same
                    ' instance skips the transform.
                    If (DirectCast(Projection, MyProjectionFactory) IsNot DirectCast(ProjectionCarte, MyProjectionFactory)) Then
                        Dim PT As New MyProjectionTransform
                        PT.ProjectionSource = mProjection
                        PT.ProjectionDestination = ProjectionCarte
                        Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                        V = TP.X
                        V2 = TP.Y
                        IsChanged = PT.HasTransformed

                    End If
                End If
            End If
            If ReflectFactor = -1 Then
                V2 = OrigineBounds.Bottom - V2
            End If

            Points(VI.ToString).AddPointSansRedim(V, V2, Cmpt, False)

            Cmpt += 1
        Next

        Dim Pt1 As Base.MyPoint

        For Each Pt1 In Points

            If IsChangeOrientationPoints And Not Pt1.mOp.IsOrientedClockwise Then
                Pt1.mOp.Reverse()
            End If

            Pt1.CalculCentre()
        Next
        Return Points

    End Function

    ''' <summary>
    ''' 3D line variant: 24 bytes per point, with Z read at +16 and kept unchanged while X and Y are
    ''' reprojected and reflected.
    ''' </summary>
    Public Overloads Function GetPolyLine3D2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As Base.MyPoints

        Dim I As Integer, VI As Integer
        Dim V As Double, V2 As Double, V3 As Double
        Dim VT1 As Integer = BitConverter.ToInt32(B, 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, 40) '20
        Dim Points As New Base.MyPoints
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Nothing
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Nothing
        End If

        If 44 + VT1 * 4 + VT2 * 24 > B.Length Then
            Return Nothing
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, 44 + 4 * I)
        Next

        Dim NbEnum As Integer = 0
        VI = 0
        Index = 44 + VT1 * 4
        Dim Cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NbEnum = NbPts(VI - 1, DebPart, VT2)
                    Points(VI.ToString).mOp = New MyTriPointArray
                    Cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 24)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 24)
            V3 = BitConverter.ToDouble(B, Index + 16 + VT * 24)

            If Version < 91 Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    V2 = Bounds.Y + (Bounds.Bottom - V2)
                End If
            End If

            Dim IsChanged As Boolean = False

            If ProjectionCarte IsNot Nothing Then
                If Projection IsNot Nothing Then
                    If (DirectCast(Projection, MyProjectionFactory) IsNot DirectCast(ProjectionCarte, MyProjectionFactory)) Then
                        Dim PT As New MyProjectionTransform
                        PT.ProjectionSource = mProjection
                        PT.ProjectionDestination = ProjectionCarte
                        Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                        V = TP.X
                        V2 = TP.Y
                        IsChanged = PT.HasTransformed

                    End If
                End If
            End If
            If ReflectFactor = -1 Then
                V2 = OrigineBounds.Bottom - V2
            End If

            Points(VI.ToString).AddPointSansRedim(New MyTriPoint(V, V2, V3), Cmpt, False)

            Cmpt += 1
        Next

        Dim Pt1 As Base.MyPoint

        For Each Pt1 In Points

            If IsChangeOrientationPoints And Not Pt1.mOp.IsOrientedClockwise Then
                Pt1.mOp.Reverse()
            End If

            Pt1.CalculCentre()
        Next
        Return Points

    End Function
    ''' <summary>
    ''' Decodes a point record fetched by number: X at offset 4 and Y at 12, after the shape code.
    ''' It uses the same order as the polygons: flip, reprojection when the projections differ, then
    ''' reflection. It also sets Index to 4.
    ''' </summary>
    Public Function GetPoint2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As MyTriPoint
        Index = 4

        Dim V As Double
        Dim V2 As Double
        Dim IsChanged As Boolean

        V = BitConverter.ToDouble(B, Index)
        V2 = BitConverter.ToDouble(B, Index + 8)
        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                V2 = Bounds.Y + (Bounds.Bottom - V2)
            End If
        End If
        IsChanged = False
        If ProjectionCarte IsNot Nothing Then
            If Projection IsNot Nothing Then
                If (DirectCast(Projection, MyProjectionFactory) IsNot DirectCast(ProjectionCarte, MyProjectionFactory)) Then
                    Dim PT As New MyProjectionTransform
                    PT.ProjectionSource = mProjection
                    PT.ProjectionDestination = ProjectionCarte
                    Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                    V = TP.X
                    V2 = TP.Y
                    IsChanged = PT.HasTransformed

                End If
            End If
        End If

        If ReflectFactor = -1 Then
            V2 = OrigineBounds.Bottom - V2
        End If
        Return New MyTriPoint(V, V2)

    End Function

    ''' <summary>
    ''' 3D point variant, keeping the Z at offset 20. It reprojects whenever both projections exist,
    ''' without the reference test.
    ''' </summary>
    Public Function GetPoint3D2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As MyTriPoint

        Index = 4

        Dim V As Double, V2 As Double, V3 As Double
        Dim IsChanged As Boolean

        V = BitConverter.ToDouble(B, Index)
        V2 = BitConverter.ToDouble(B, Index + 8)
        V3 = BitConverter.ToDouble(B, Index + 16)

        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                V2 = Bounds.Y + (Bounds.Bottom - V2)
            End If
        End If

        IsChanged = False

        If ProjectionCarte IsNot Nothing Then
            If Projection IsNot Nothing Then
                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = mProjection
                PT.ProjectionDestination = ProjectionCarte
                Dim TP As MyTriPoint = PT.Transform(New System.Drawing.PointF(V, V2))
                V = TP.X
                V2 = TP.Y
                IsChanged = PT.HasTransformed

            End If
        End If
        If ReflectFactor = -1 Then
            V2 = OrigineBounds.Bottom - V2
        End If
        Return New MyTriPoint(V, V2, V3)
    End Function
    ''' <summary>
    ''' Decodes a circle record fetched by number. Both corners are flipped, reprojected and
    ''' reflected as a pair; it then returns the centre, with half the horizontal span at the first
    ''' Y as Z.
    ''' </summary>
    Public Function GetCercle2(ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, ByVal ReflectFactor As Integer, ByVal B() As Byte) As MyTriPoint

        Dim VRay As Double 'uniquement pour le cercle

        Index = 4

        Dim X, Y, X2, Y2 As Double
        Dim IsChanged As Boolean

        X = BitConverter.ToDouble(B, Index)
        Y = BitConverter.ToDouble(B, Index + 8)

        X2 = BitConverter.ToDouble(B, Index + 16)
        Y2 = BitConverter.ToDouble(B, Index + 24)

        If Version < 91 Then
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                Y = (Bounds.Y + (Bounds.Bottom - Y))
                Y2 = (Bounds.Y + (Bounds.Bottom - Y2))
            End If
        End If

        IsChanged = False
        If ProjectionCarte IsNot Nothing Then
            If Projection IsNot Nothing Then

                Dim PT As New MyProjectionTransform
                PT.ProjectionSource = mProjection
                PT.ProjectionDestination = ProjectionCarte
                Dim TP1 As MyTriPoint = PT.Transform(New System.Drawing.PointF(X, Y))
                Dim TP2 As MyTriPoint = PT.Transform(New System.Drawing.PointF(X2, Y2))
                X = TP1.X : Y = TP1.Y
                X2 = TP2.X : Y2 = TP2.Y

                IsChanged = PT.HasTransformed

            End If
        End If

        If ReflectFactor = -1 Then
            Y = OrigineBounds.Bottom - Y : Y2 = OrigineBounds.Bottom - Y2
        End If

        VRay = MyTriPoint.Distance(New MyTriPoint(X, Y), New MyTriPoint(X2, Y)) / 2
        X = (X + X2) / 2
        Y = (Y + Y2) / 2
        Return New MyTriPoint(X, Y, VRay)

    End Function

    ''' <summary>
    ''' Decodes a map-zone record fetched by number, in file coordinates. It uses the same layout
    ''' and ring split as GetCarte, with the old-version flip but no reprojection or reflection.
    ''' Returns Nothing on bad counts or a short record.
    ''' </summary>
    Private Function GetCarteAlaVolee2(ByVal B() As Byte) As Base.MyPoints

        Dim I As Integer, VI As Integer
        Dim V As Double, V2 As Double
        Dim VT1 As Integer = BitConverter.ToInt32(B, 36) '4
        Dim VT2 As Integer = BitConverter.ToInt32(B, 40) '20
        Dim Points As New Base.MyPoints
        Dim DebPart() As Integer

        If VT1 > 10000 Or VT1 < 0 Then
            Return Nothing
        End If

        If VT2 > 100000 Or VT2 < 0 Then
            Return Nothing
        End If

        If 44 + VT1 * 4 + VT2 * 16 > B.Length Then
            Return Nothing
        End If

        ReDim DebPart(VT1 - 1)
        For I = 0 To VT1 - 1
            DebPart(I) = BitConverter.ToInt32(B, 44 + 4 * I)
        Next

        Dim NbEnum As Integer = 0
        VI = 0
        Index = 44 + VT1 * 4
        Dim Cmpt As Integer = 0
        For VT = 0 To VT2 - 1
            If VI < DebPart.Length Then
                If VT >= DebPart(VI) Then
                    VI += 1
                    NbEnum = NbPts(VI - 1, DebPart, VT2)
                    Points(VI.ToString).mOp = New MyTriPointArray
                    Points(VI.ToString).IsExclude = False
                    If B(4 + VI - 1) = 1 Then
                        Points(VI.ToString).IsExclude = True
                    End If
                    Cmpt = 0
                End If
            End If
            V = BitConverter.ToDouble(B, Index + VT * 16)
            V2 = BitConverter.ToDouble(B, Index + 8 + VT * 16)

            If Version < 91 Then
                If Bounds.Width > 0 And Bounds.Height > 0 Then
                    V2 = Bounds.Bottom - (V2 - Bounds.Y)
                End If
            End If

            Points(VI.ToString).AddPointSansRedim(V, V2, Cmpt, False)

            Cmpt += 1
        Next

        Dim Pt1 As Base.MyPoint

        For Each Pt1 In Points

            If IsChangeOrientationPoints And Not Pt1.mOp.IsOrientedClockwise Then
                Pt1.mOp.Reverse()
            End If

            Pt1.CalculCentre()
        Next
        Return Points

    End Function

    ''' <summary>
    ''' Fetches record NumItem through the index and decodes it as a polygon, line or 3D line. Any
    ''' other shape type, or a record that cannot be read, returns Nothing.
    ''' </summary>
    Public Function GetPoints(ByVal Fichier As String, _
                              ByVal NumItem As Integer, _
                              ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, _
                              ByVal ShapeType As ShapesEnum, _
                              ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, _
                              ByVal ReflectFactor As Integer) As Base.MyPoints

        Dim TabByte() As Byte = GetByteArray(NumItem)
        If TabByte IsNot Nothing Then

            Select Case ShapeType
                Case ShapesEnum.Polygon
                    Return GetPolygone2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)
                Case ShapesEnum.PolyLine
                    Return GetPolyLine2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)
                Case ShapesEnum.PolyLine3D
                    Return GetPolyLine3D2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)
            End Select

        End If

    End Function
    ''' <summary>
    ''' Point and 3D point records by number; other shape types return Nothing.
    ''' </summary>
    Public Function GetPoint(ByVal Fichier As String, _
                                     ByVal NumItem As Integer, _
                                     ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, _
                                     ByVal ShapeType As ShapesEnum, _
                                     ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, _
                                     ByVal ReflectFactor As Integer) As MyTriPoint

        Dim TabByte() As Byte = GetByteArray(NumItem)
        If TabByte IsNot Nothing Then
            Select Case ShapeType
                Case ShapesEnum.Point3D
                    Return GetPoint3D2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)
                Case ShapesEnum.Point
                    Return GetPoint2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)

            End Select
        End If
    End Function
    ''' <summary>
    ''' Decodes any fetched record as a circle, whatever ShapeType holds.
    ''' </summary>
    Public Function GetCercle(ByVal Fichier As String, _
                                    ByVal NumItem As Integer, _
                                    ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, _
                                    ByVal ShapeType As ShapesEnum, _
                                    ByVal ProjectionCarte As Selrazo.Parseur.GeoProjections.IProjection, _
                                    ByVal ReflectFactor As Integer) As MyTriPoint
        Dim TabByte() As Byte = GetByteArray(NumItem)
        If TabByte IsNot Nothing Then
            Return GetCercle2(OrigineBounds, ProjectionCarte, ReflectFactor, TabByte)
        End If

    End Function

    ''' <summary>
    ''' Fetches record NumItem and decodes it as a map zone in file coordinates.
    ''' </summary>
    Public Function GetPointsCarte(ByVal Fichier As String, _
                              ByVal NumItem As Integer, _
                              ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, _
                              ByVal NewBounds As System.Drawing.Rectangle) As Base.MyPoints

        Dim TabByte() As Byte = GetByteArray(NumItem)
        If TabByte IsNot Nothing Then
            Return GetCarteAlaVolee2(TabByte)
        End If

    End Function

    ''' <summary>
    ''' Same as the overload above, taking the record number alone.
    ''' </summary>
    Public Function GetPointsCarte(ByVal NumItem As Integer) As Base.MyPoints

        Dim TabByte() As Byte = GetByteArray(NumItem)
        If TabByte IsNot Nothing Then
            Return GetCarteAlaVolee2(TabByte)
        End If

    End Function

    ''' <summary>
    ''' Reads record NumItem (one-based) from the .msh using the index. Its start is the 32-bit
    ''' value at 8 * (NumItem - 1) + 4 in TabByteIndex, and its end is the same field of the next
    ''' entry, or mSRLength for the last record. NumItem 3 reads its start at 20 and its end at 28,
    ''' and starts 1000 and 1160 give 160 bytes. Without an index, TabByte stays Nothing.
    ''' </summary>
    Private Function GetByteArray(ByVal NumItem As Integer) As Byte()

        Dim TabByte() As Byte
        Dim Debut As Integer
        Dim Longueur As Integer
        If IsMSX Then
            Dim PosDebut As Long = 8L * (NumItem - 1) + 4
            If NumItem < 1 OrElse TabByteIndex Is Nothing OrElse PosDebut + 4 > TabByteIndex.Length Then
                Return Nothing
            End If
            Debut = BitConverter.ToInt32(TabByteIndex, CInt(PosDebut))
            Longueur = mSRLength
            If (8L * NumItem) + 8 <= TabByteIndex.Length Then
                Longueur = BitConverter.ToInt32(TabByteIndex, (8 * NumItem) + 4)
            End If
            ' An end before the start is refused, as happens when mSRLength is still zero for the
            ' last record.
            If Debut < 0 OrElse Longueur < Debut Then
                Return Nothing
            End If
            Longueur -= Debut
            ' The reader is opened and closed around each record, so no file handle stays open
            ' between calls.
            OpenReader()
            If mSR Is Nothing Then Return Nothing
            If CLng(Debut) + Longueur > mSR.BaseStream.Length Then
                CloseReader()
                Return Nothing
            End If
            TabByte = GetByteArrayAlaVolee(Debut, Longueur)
            CloseReader()
        End If
        Return TabByte
    End Function

    ''' <summary>
    ''' Prepares on-the-fly reads. It sets the projection and names, records the .msh length, keeps
    ''' only the 100-byte header in B for Version and Bounds, and loads the .msx index. If the file
    ''' cannot be opened, it stops before reading any of these.
    ''' </summary>
    Friend Function GetFileInfoAlaVolee(ByVal Path As String, _
                                        ByVal P As Selrazo.Parseur.GeoProjections.IProjection)
        Projection = P
        Dim F As New IO.FileInfo(Path)
        mName = F.Name.Substring(0, F.Name.LastIndexOf("."))
        mRep = F.DirectoryName

        OpenReader()
        If mSR Is Nothing Then Exit Function
        mSRLength = mSR.BaseStream.Length
        B = GetByteArrayAlaVolee(0, 100)
        CloseReader()

        Version = BitConverter.ToInt32(B, 0)

        GetBounds()

        If IO.File.Exists(IO.Path.Combine(mRep, mName & ".msx")) Then
            If GetMSX() Then
                IsMSX = True
            End If
        End If

    End Function
    ''' <summary>
    ''' Seeks to Index and reads length bytes; ReadBytes returns fewer bytes when the stream ends
    ''' first. An open reader is required.
    ''' </summary>
    Private Function GetByteArrayAlaVolee(ByVal Index As Integer, _
                                          ByVal length As Integer) As Byte()
        mSR.BaseStream.Seek(Index, IO.SeekOrigin.Begin)
        Dim TabByte(length - 1) As Byte
        TabByte = mSR.ReadBytes(length)
        Return TabByte
    End Function
    ''' <summary>
    ''' Replaces any open reader with a shared read-only one on the .msh. mSR stays Nothing when
    ''' WaitForFile fails, and callers check for that.
    ''' </summary>
    Private Sub OpenReader()
        If mFR IsNot Nothing Then CloseReader()
        If Selrazo.Carte.Base.MyFichier.WaitForFile(IO.Path.Combine(mRep, mName & ".msh")) Then
            mFR = New IO.FileStream(IO.Path.Combine(mRep, mName & ".msh"), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            mSR = New IO.BinaryReader(mFR)
        End If
    End Sub
    ''' <summary>
    ''' Both are set to Nothing so that OpenReader and the Nothing checks see the closed state.
    ''' </summary>
    Private Sub CloseReader()
        If mFR IsNot Nothing Then mFR.Close()
        If mSR IsNot Nothing Then mSR.Close()
        mFR = Nothing
        mSR = Nothing
    End Sub

    ''' <summary>
    ''' Shrinks the byte buffers to one element and closes the reader.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        If Not IsNothing(B) Then
            ReDim B(0)
        End If
        If Not IsNothing(TabByteIndex) Then
            ReDim TabByteIndex(0)
        End If
        CloseReader()

    End Sub

    ''' <summary>
    ''' Writes each vertex of a map or polygon layer as one row of ID, X, Y and IDZONE in a new
    ''' table at SavePath. Each vertex repeats its zone's identifier and its ring's zone, so a zone
    ''' with rings of 5 and 4 points gives 9 rows. The point and line branches add no rows.
    ''' </summary>
    Shared Sub ExportXY(ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory, ByVal SavePath As String, _
                            ByVal OrigineBounds As Selrazo.Parseur.GeoProjections.MyRectangleF, ByVal CBOunds As Selrazo.Parseur.GeoProjections.MyRectangleF)
        Dim M As New MyTable
        M.NouveauFichier = SavePath
        Dim V As New MyVariables
        V.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant", 64)
        V.Add("X", MyVariable.TypeDeVariable.Numeric, "0.00", "X")
        V.Add("Y", MyVariable.TypeDeVariable.Numeric, "0.00", "Y")
        V.Add("IDZONE", MyVariable.TypeDeVariable.Numeric, "0.00", "IDZONE", 64)

        M.InitTab(V)

        Select Case IA.TypeParent
            Case TypeDeParent.Carte
                Dim C As Selrazo.Carte.Base.MyCartes = IA
                Dim CE As MyCarte
                Dim PE As Base.MyPoint

                Dim V0 As Integer
                Dim Pt As MyTriPoint

                For Each CE In C
                    ' V is reused for every row: its values are overwritten before each RempliTab
                    ' call, and RempliFin ends the filling.
                    V(0).Valeur = CE.Identifiant
                    For Each PE In CE.mPts
                        V(3).Valeur = PE.mZone
                        For V0 = 0 To PE.mOp.Count - 1
                            Pt = PE.mOp(V0)
                            V(1).Valeur = Pt.X.ToString
                            V(2).Valeur = Pt.Y.ToString
                            M.RempliTab(V, True)

                        Next
                    Next
                Next
                M.RempliFin()
            Case TypeDeParent.Point

                Dim C As Selrazo.Carte.Couches.MyVilles = IA

            Case TypeDeParent.Polygone
                Dim C As Selrazo.Carte.Couches.MyPolygones = IA
                Dim CE As Selrazo.Carte.Couches.MyPolygone
                Dim PE As Base.MyPoint

                Dim Pt As MyTriPoint

                For Each CE In C
                    V(0).Valeur = CE.Identifiant
                    For Each PE In CE.mPts
                        V(3).Valeur = PE.mZone
                        Dim I As Integer
                        For I = 0 To PE.mOp.Count - 1
                            Pt = PE.mOp(I)
                            V(1).Valeur = Pt.X.ToString
                            V(2).Valeur = Pt.Y.ToString
                            M.RempliTab(V, True)

                        Next
                    Next
                Next
                M.RempliFin()
            Case TypeDeParent.Reseau
                Dim C As Selrazo.Carte.Couches.MyReseaux = IA
        End Select
        M.CloseTable()
        If IA.TableSELRAZO IsNot Nothing Then
            Try
                ' The attribute table is copied beside the export, with the last 4 characters of
                ' SavePath replaced by "_Data.selrazo": "zones.txt" gives "zones_Data.selrazo". A
                ' failed copy is ignored.
                IO.File.Copy(IA.TableSELRAZO.Fichier, String.Concat(SavePath.Substring(0, SavePath.Length - 4), "_Data.selrazo"), True)
            Catch ex As Exception

            End Try

        End If
    End Sub

End Class
End Namespace
