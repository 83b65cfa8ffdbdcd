Imports System.IO
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config
Imports Selrazo.Parseur

Namespace Formats.MSH
    Partial Public Class MyMIGtoMSH
        ''' <summary>
        ''' Shape codes written as a 4-byte Integer at header byte 32 and at the start of every
        ''' record. Point3D and PolyLine3D share the value 9, so every test against PolyLine3D in
        ''' this class is also true for Point3D, and a Select Case branch that lists PolyLine3D also
        ''' takes Point3D.
        ''' </summary>
        Public Enum ShapesEnum As Integer
            Point = 1
            Point3D = 9
            PolyLine = 3
            Polygon = 5
            Cercle = 6
            Flux = 7
            PolyLine3D = 9
        End Enum
        ''' <summary>
        ''' Shape of the export under way. The header writers copy it into byte 32, and the record
        ''' writers use it both for the code they write and to choose between the 2D and 3D point
        ''' layouts, so it must be set before SetHEADERS runs.
        ''' </summary>
        Public Shape As ShapesEnum = ShapesEnum.Polygon

        ''' <summary>
        ''' Base name without extension and folder with a trailing separator, both filled by
        ''' SetNameEtPath. The one-argument SetHEADERS and the notes raised by CloseFiles build file
        ''' names from them.
        ''' </summary>
        Public mName As String
        Public mRep As String
        ''' <summary>
        ''' Stream and writer pairs for .msh (header and shape records) and .msx (number and offset
        ''' of each record). A SetHEADERS overload opens them, and only CloseFiles releases them.
        ''' </summary>
        Public FSMSH As FileStream
        Public FWMSH As BinaryWriter
        Public FSMSX As FileStream
        Public FWMSX As BinaryWriter
        ''' <summary>
        ''' Attribute table that receives one row per written shape through RempliTab. Setting
        ''' NouveauFichier starts it, and CloseFiles finishes it when its IsSELRAZO argument is
        ''' True.
        ''' </summary>
        Public TableSELRAZO As New Selrazo.Data.MyTable

        ''' <summary>
        ''' Variables of the attribute table. The record writers put the shape's identifier into
        ''' item 0 before each row, so item 0 must exist whenever a row is written.
        ''' </summary>
        Public Vars As New Selrazo.Parseur.MyVariables
        Public mPathMSH As String
        Public mPathMNX As String
        Public Index As Integer = 100
        ''' <summary>
        ''' NumItem is the 1-based number of the next record, and PosItem is the byte offset in .msh
        ''' where that record will begin. Both go into .msx before the record's size is added.
        ''' PosItem starts at 100, the header length, so the first record sits at offset 100.
        ''' </summary>
        Public NumItem As Integer = 1
        Public PosItem As Integer = 100
        ''' <summary>
        ''' Bounds that ImportDonneesSELRAZO passes to the point and network conversions, which copy
        ''' them into the header. The polygon conversion computes its own bounds instead.
        ''' </summary>
        Public OBounds As MyRectangleF

        Public IsFlux As Boolean = False

        ''' <summary>
        ''' Set from the bounds of a town layer's bullet before a point export. CShort rounds a
        ''' fractional width or height to the nearest whole number.
        ''' </summary>
        Public LargeurPoints As Short
        Public HauteurPoints As Short
        Public TypePoint As Byte

        ''' <summary>
        ''' Leaves every file closed. The Save, SaveSansSELRAZO or OpenWriter call made afterwards
        ''' opens them.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Attention convertion d'un polygone MMT (Selrazo) en polygone (MSH)
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Sub New(ByVal Path As String, ByVal ShapeType As ShapesEnum)
            ' When the source file is missing nothing is converted, no file is created and Shape
            ' keeps its default.
            If (File.Exists(Path)) Then
                Me.Shape = ShapeType
                ' The table actually read is Rep\Name.selrazo, which ImportDonneesSELRAZO rebuilds
                ' from mRep and mName, whatever extension Path itself carries.
                SetNameEtPath(Path)
                Me.ImportDonneesSELRAZO()
            End If
        End Sub

        'Marche avec des objets de carte : polygones , points divers , fonds de carte !!!!!
        Sub ImportDonneesSELRAZO()
            ' Only Point, Polygon and PolyLine are converted. PolyLine3D, Point3D, Cercle and Flux
            ' match no case, so no files are produced for them.
            Select Case Shape
                ' The point and network conversions take Me.OBounds for their header, while the
                ' polygon conversion derives bounds from its own data.
                Case ShapesEnum.Point : ConvertPointMMT(Path.Combine(mRep, mName + ".selrazo"), Me.OBounds)
                Case ShapesEnum.Polygon : ConvertPolygoneMMT(Path.Combine(mRep, mName + ".selrazo"))
                Case ShapesEnum.PolyLine : ConvertReseauMMT(Path.Combine(mRep, mName + ".selrazo"), Me.OBounds)
            End Select
        End Sub

        ''' <summary>
        ''' Conversion d'un fichier de polygones (MMT) en fichiers MSH 
        ''' </summary>
        ''' <param name="Path">Chemin vers un fichier de type .selrazo</param>
        ''' <remarks></remarks>
        Public Sub ConvertPolygoneMMT(ByVal Path As String)
            ' Reads every row into memory before writing anything, because the bounds used for the
            ' reflection and for the header are known only once all rows are in.
            Dim MyTest As New Selrazo.Data.MyTable
            Dim NomFichier As String
            Dim IndexVarID As Short
            Dim IndexVarIDZONE As Short
            Dim IndexVarX As Short
            Dim IndexVarY As Short
            Dim T() As String
            Dim IDZONE As String
            Dim X As Double
            Dim Y As Double
            Dim Pol As Carte.Base.MyCarte
            Dim IDPol As String

            Dim TaPolygones As Carte.Base.MyCartes
            Dim OBounds As MyRectangleF

            ' The table must pass the map-background check. Otherwise the warning Carte.149 is
            ' requested and nothing is written.
            If (Selrazo.Carte.Base.MyFichier.IsFichierFondDeCarte(Path) = False) Then
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.149")
                Exit Sub
            End If

            MyTest.Fichier = Path
            ' The column positions come back 1-based, which is why the row arrays below are
            ' indexed with -1.
            IndexVarID = MyTest.IndiceVar("ID")
            IndexVarIDZONE = MyTest.IndiceVar("IDZONE")
            IndexVarX = MyTest.IndiceVar("X")
            IndexVarY = MyTest.IndiceVar("Y")
            TaPolygones = New Carte.Base.MyCartes
            IDPol = ""

            ' Rows are taken in file order. Consecutive rows with the same ID build one item, and
            ' IDZONE names the part each vertex goes to. For example, rows (A,0), (A,0), (A,1),
            ' (B,0) give item A with parts 0 and 1 and item B with part 0. An ID that reappears
            ' after a different ID starts a second item with the same identifier.
            For I As Integer = 1 To MyTest.N
                T = MyTest.RecupLigneTexte(I)

                NomFichier = T(IndexVarID - 1)
                IDZONE = T(IndexVarIDZONE - 1)
                ' Visual Basic's implicit String-to-Double conversion follows the current culture
                ' and throws an InvalidCastException on text that is not a number.
                X = T(IndexVarX - 1)
                Y = T(IndexVarY - 1)

                If (IDPol = NomFichier) Then
                    Pol.mPts(IDZONE).AddPoint(X, Y, True)
                Else
                    IDPol = NomFichier
                    Pol = New Carte.Base.MyCarte
                    Pol.Identifiant = NomFichier
                    Pol.mPts(IDZONE).AddPoint(X, Y, True)
                    TaPolygones.Add(Pol, False)
                End If
            Next

            ' Bounds are computed over all items before the reflection. The same rectangle then
            ' serves as the reflection frame and as the header bounds.
            OBounds = TaPolygones.SetOrigineBounds

            ' Applies the ReflectionVerticale rotation with the bounds as its frame before
            ' writing. The network conversion negates Y on read instead of calling this.
            TaPolygones.RotateSansRedraw(Fonctions.TypeRotation.ReflectionVerticale, OBounds.X, OBounds.Y, OBounds.Width, OBounds.Height)
            TaPolygones.ConstruitIDIndex()
            ' The header is written only after the data is read and transformed, because it needs
            ' the final bounds. This overload also adds the version suffix to the file names.
            SetHEADERS(OBounds)

            ' Records follow the collection's order. Each call appends its record, its .msx entry
            ' and its attribute row, so record n and attribute row n describe the same item.
            For Each Pol In TaPolygones
                SetPolygoneToMSH(Pol)
            Next

            ' The items are released and the source table closed before CloseFiles(True, True)
            ' finishes the attribute table and raises the success notes.
            TaPolygones.Dispose()
            MyTest.CloseTable()

            Me.CloseFiles(True, True)
        End Sub

        ''' <summary>
        ''' Conversion d'un fichier de réseaux (MMT) en fichiers MSH 
        ''' </summary>
        ''' <param name="Path">Chemin vers un fichier de type .selrazo</param>
        ''' <remarks></remarks>
        Public Sub ConvertReseauMMT(ByVal Path As String, ByVal OrigineBounds As MyRectangleF)
            ' Unlike the polygon conversion, each network is written as soon as its ID changes, so
            ' only one network is held at a time. The header is therefore written first, using the
            ' bounds the caller passes.
            Dim MyTest As New Selrazo.Data.MyTable
            Dim NomFichier As String
            Dim IndexVarID As Short
            Dim IndexVarIDZONE As Short
            Dim IndexVarX As Short
            Dim IndexVarY As Short
            Dim T() As String
            Dim IDZONE As String
            Dim X As Double
            Dim Y As Double
            Dim Res As Carte.Couches.MyReseau = Nothing
            Dim IDRes As String

            If (Selrazo.Carte.Base.MyFichier.IsFichierFondDeCarte(Path) = False) Then
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.149")
                Exit Sub
            End If

            SetHEADERS(OrigineBounds)
            MyTest.Fichier = Path

            IndexVarID = MyTest.IndiceVar("ID")
            IndexVarIDZONE = MyTest.IndiceVar("IDZONE")
            IndexVarX = MyTest.IndiceVar("X")
            IndexVarY = MyTest.IndiceVar("Y")

            IDRes = ""

            For I As Integer = 1 To MyTest.N
                T = MyTest.RecupLigneTexte(I)

                NomFichier = T(IndexVarID - 1)
                IDZONE = T(IndexVarIDZONE - 1)
                X = T(IndexVarX - 1)
                Y = T(IndexVarY - 1)

                If (IDRes = NomFichier) Then
                    ' Y is negated on read. For example, a row with Y = 12.5 stores -12.5.
                    Res.mPts(IDZONE).AddPoint(X, -Y, True)
                Else
                    ' A new ID means the previous network is complete, so it is written before the
                    ' next one is started. Res is Nothing only before the first row.
                    If Not (Res Is Nothing) Then SetReseauToMSH(Res)

                    IDRes = NomFichier
                    Res = New Carte.Couches.MyReseau
                    Res.Identifiant = NomFichier
                    Res.mPts(IDZONE).AddPoint(X, -Y, True)
                End If
            Next

            ' The last network has no following ID to trigger its write, so it is written here.
            ' With an empty table, only the header is written.
            If Not (Res Is Nothing) Then SetReseauToMSH(Res)

            MyTest.CloseTable()

            Me.CloseFiles(True, True)
        End Sub

        ''' <summary>
        ''' Conversion d'un fichier de points (MMT) en fichiers MSH 
        ''' </summary>
        ''' <param name="Path">Chemin vers un fichier de type .selrazo</param>
        ''' <remarks></remarks>
        Public Sub ConvertPointMMT(ByVal Path As String, ByVal OrigineBounds As MyRectangleF)
            ' Writes one point record per row, with no grouping by ID and no change to Y. A
            ' repeated ID gives several points that share the same identifier.
            Dim MyTest As New Selrazo.Data.MyTable
            Dim NomFichier As String
            Dim IndexVarID As Short
            Dim IndexVarX As Short
            Dim IndexVarY As Short
            Dim T() As String
            Dim X As Double
            Dim Y As Double
            Dim T1 As Carte.Couches.MyVille
            Dim IDPol As String

            ' Point tables use their own check and show a message box instead of the language
            ' warning. When the check fails, no files are created.
            If (Selrazo.Carte.Base.MyFichier.IsFichierDePoint(Path) = False) Then
                MsgBox("La table Cynorel doit contenir les variables ID, X, Y." & vbCrLf & "Modifiez la table avec la fenêtre PGM et réessayez.", MsgBoxStyle.Exclamation, "Mauvais format")
                Exit Sub
            End If

            SetHEADERS(OrigineBounds)
            MyTest.Fichier = Path

            IndexVarID = MyTest.IndiceVar("ID")
            IndexVarX = MyTest.IndiceVar("X")
            IndexVarY = MyTest.IndiceVar("Y")

            IDPol = ""

            For I As Integer = 1 To MyTest.N
                T = MyTest.RecupLigneTexte(I)

                NomFichier = T(IndexVarID - 1)
                X = T(IndexVarX - 1)
                Y = T(IndexVarY - 1)

                T1 = New Carte.Couches.MyVille
                T1.Identifiant = NomFichier
                ' Only X and Y come from the row. SetPointToMSH also writes Z when Shape has the
                ' value of PolyLine3D.
                T1.Coord = New MyTriPoint(X, Y)
                SetPointToMSH(T1)
            Next

            MyTest.CloseTable()

            Me.CloseFiles(True, True)
        End Sub

#Region "-- Les méthodes --"

        ''' <summary>
        ''' Header for the conversion paths. It opens .msh, .msx and the attribute table, then fills
        ''' only the version at byte 0, the shape code at byte 32 and the bounds from byte 36. Every
        ''' other byte of the 100-byte array stays zero.
        ''' </summary>
        Private Sub SetHEADERS(ByVal OrigineBounds As MyRectangleF)
            Dim B() As Byte
            Dim ByteHeader(99) As Byte

            ' Output names carry the configured version. For example, mName "carte" and version 3
            ' give carte_3.msh, carte_3.msx and carte_3.selrazo in mRep.
            Me.FSMSH = New IO.FileStream(IO.Path.Combine(mRep, Me.mName) & "_" & Config.Déclarations.CONFIG.GENERAL.Version.ToString & ".msh", FileMode.Create, FileAccess.Write)
            Me.FSMSX = New IO.FileStream(IO.Path.Combine(mRep, Me.mName) & "_" & Config.Déclarations.CONFIG.GENERAL.Version.ToString & ".msx", FileMode.Create, FileAccess.Write)
            Me.TableSELRAZO.NouveauFichier = IO.Path.Combine(mRep, Me.mName) & "_" & Config.Déclarations.CONFIG.GENERAL.Version.ToString & ".selrazo"
            ' ID is appended to Vars on each call, giving the attribute table a type C column with
            ' 64 as its size argument. The record writers fill that column with each item's
            ' identifier.
            Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)

            Me.FWMSH = New BinaryWriter(Me.FSMSH)
            Me.FWMSX = New BinaryWriter(Me.FSMSX)

            ' BitConverter writes in the machine's byte order, which is little-endian on the usual
            ' .NET platforms. This holds for every number written in this class.
            B = BitConverter.GetBytes(Config.Déclarations.CONFIG.GENERAL.Version)
            For I As Integer = 0 To B.Length - 1
                ByteHeader(0 + I) = B(I)
            Next

            B = BitConverter.GetBytes(CInt(Me.Shape))
            For I As Integer = 0 To B.Length - 1
                ByteHeader(32 + I) = B(I)
            Next

            SetBoundsHeader(ByteHeader, OrigineBounds)

            FWMSH.Write(ByteHeader)
            ' The first record starts right after the 100-byte header.
            Me.PosItem = 100
        End Sub

        ''' <summary>
        ''' The header MyMSH reads back: version (0), point height, width and type (18, 20, 22),
        ''' projection code, angle unit, unit and coordinate type (24, 26-28), fill and border flags
        ''' (29, 30), shape (32), bounds (36-67), fill (69-77) and border (80-99). The files are
        ''' Rep\Name.msh and .msx; with IsSelrazo the attribute table Rep\Name.selrazo is started
        ''' from Vars.
        ''' </summary>
        Private Sub SetHEADERS(ByVal Rep As String, ByVal Name As String, ByVal Interieur As MyInterieur, ByVal Bord As MyBord, ByVal OrigineBounds As MyRectangleF, ByVal Projection As IProjection, ByVal Vars As MyVariables, ByVal IsSelrazo As Boolean)
            ' All 100 bytes start at zero, so a missing projection, fill, border or bounds leaves
            ' its fields at zero.
            Dim H(99) As Byte
            ' FileMode.Create replaces an existing file of the same name. A file held open
            ' elsewhere makes the FileStream constructor throw.
            Me.FSMSH = New IO.FileStream(IO.Path.Combine(Rep, Name) & ".msh", FileMode.Create, FileAccess.Write)
            Me.FSMSX = New IO.FileStream(IO.Path.Combine(Rep, Name) & ".msx", FileMode.Create, FileAccess.Write)
            ' When Vars is Nothing, the instance keeps its current variables; OpenWriter passes
            ' Nothing.
            If Vars IsNot Nothing Then Me.Vars = Vars
            If IsSelrazo Then Me.TableSELRAZO.NouveauFichier = IO.Path.Combine(Rep, Name) & ".selrazo"
            Me.FWMSH = New BinaryWriter(Me.FSMSH)
            Me.FWMSX = New BinaryWriter(Me.FSMSX)

            SetByte(H, 0, BitConverter.GetBytes(Config.Déclarations.CONFIG.GENERAL.Version))
            SetByte(H, 18, BitConverter.GetBytes(Me.HauteurPoints))
            SetByte(H, 20, BitConverter.GetBytes(Me.LargeurPoints))
            H(22) = Me.TypePoint
            If Projection IsNot Nothing Then
                SetByte(H, 24, BitConverter.GetBytes(Projection.ProjID))
                H(26) = CByte(Projection.AngleUnite)
                H(27) = CByte(Projection.Unite)
                H(28) = CByte(Projection.TypeCoord)
            End If
            If Interieur IsNot Nothing Then
                ' BoolToByte packs the flag array into one byte. The first element is the constant
                ' True, followed by background, transparent first colour, transparent second
                ' colour, hatching and gradient.
                H(29) = Config.Formats.MSH.MyConvert.BoolToByte(New Boolean() {True, Interieur.IsBack, Interieur.Col1 = Color.Transparent, Interieur.Col2 = Color.Transparent, Interieur.IsHachure, Interieur.IsDegrade})
                ' Nine bytes starting at 69: both fill colours as R, G, B, then the gradient
                ' background, the hatch type and the opacity. CByte throws an OverflowException
                ' for any value outside 0 to 255.
                SetByte(H, 69, New Byte() {Interieur.Col1.R, Interieur.Col1.G, Interieur.Col1.B, Interieur.Col2.R, Interieur.Col2.G, Interieur.Col2.B, CByte(Interieur.BackDegrade), CByte(Interieur.TypeHachure), CByte(Interieur.Opacite)})
            End If
            If Bord IsNot Nothing Then
                H(30) = Config.Formats.MSH.MyConvert.BoolToByte(New Boolean() {True, Bord.IsBord})
                SetByte(H, 80, New Byte() {Bord.Color1.R, Bord.Color1.G, Bord.Color1.B, Bord.Color2.R, Bord.Color2.G, Bord.Color2.B})
                ' Widths and spacings are stored as 2-byte Short values from byte 86 to byte 97.
                ' CShort rounds fractions to the nearest integer, halves to even, and throws above
                ' 32767.
                SetByte(H, 86, BitConverter.GetBytes(CShort(Bord.DWidth1)))
                SetByte(H, 88, BitConverter.GetBytes(CShort(Bord.DWidth2)))
                SetByte(H, 90, BitConverter.GetBytes(CShort(Bord.Espace1)))
                SetByte(H, 92, BitConverter.GetBytes(CShort(Bord.Espace2)))
                SetByte(H, 94, BitConverter.GetBytes(CShort(Bord.EspaceDot)))
                SetByte(H, 96, BitConverter.GetBytes(CShort(Bord.LongueurDot)))
                H(98) = CByte(Bord.Pointille)
                H(99) = CByte(Bord.mType)
            End If
            ' The shape code occupies bytes 32 to 35, which no style block overlaps, so writing it
            ' after the style blocks changes nothing else.
            SetByte(H, 32, BitConverter.GetBytes(CInt(Me.Shape)))
            If OrigineBounds IsNot Nothing Then SetBoundsHeader(H, OrigineBounds)

            FWMSH.Write(H)
            Me.PosItem = 100
        End Sub

        ''' <summary>
        ''' Record layout shared by the polygon, network and flow writers. It holds the shape code
        ''' (4 bytes), 32 part-flag bytes, the part count (4), the total point count (4), one 4-byte
        ''' start index per part, and then X and Y as doubles for every point.
        ''' </summary>
        Private Sub SetPolygoneToMSH(ByVal C As Carte.Base.MyCarte)
            Dim Ef(31) As Byte
            Dim S As Integer

            ' Item 0 of Vars takes the identifier, and RempliTab appends it as one row, keeping
            ' attribute row n aligned with record n.
            Me.Vars.Item(0).Valeur = C.Identifiant
            Me.TableSELRAZO.RempliTab(Vars, False)

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            ' Only the first 32 parts get a flag: 1 for a part whose IsExclude is True, 0
            ' otherwise. Parts past the 32nd get no flag. With no parts the loop does not run and
            ' all 32 bytes stay zero.
            For I As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
                If (C.mPts(I).IsExclude) Then
                    Ef(I) = 1
                Else
                    Ef(I) = 0
                End If
            Next
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            ' Total number of points over all parts. It is written once here, and its final value
            ' is reused below for the record size.
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            ' Each part's start index is the number of points in the parts before it. For parts of
            ' 4 and 3 points, the indices are 0 and 4.
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    ' Coordinates are converted with CDbl, so each point takes 16 bytes whatever
                    ' the type of X and Y.
                    FWMSH.Write(BitConverter.GetBytes(CDbl(C.mPts(PtsContours).mOp(PtsDsContour).X)))
                    FWMSH.Write(BitConverter.GetBytes(CDbl(C.mPts(PtsContours).mOp(PtsDsContour).Y)))
                Next
            Next

            ' The .msx entry holds the record number and then its offset, both 4-byte Integers. It
            ' is written before PosItem moves on, so the offset points at the start of this
            ' record.
            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            ' Record size is 44 fixed bytes (shape 4, flags 32, part count 4, point count 4), plus
            ' 4 per part and 16 per point. For parts of 4 and 3 points, that gives 44 + 8 + 112 =
            ' 164 bytes.
            Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
        End Sub

        ''' <summary>
        ''' Same layout as the polygon record, but the 32 flag bytes are all zero. When Shape is
        ''' PolyLine3D, a Z double follows X and Y, raising the per-point size from 16 to 24 bytes.
        ''' </summary>
        Private Sub SetReseauToMSH(ByVal C As Carte.Couches.MyReseau)
            Dim Ef(31) As Byte
            Dim S As Integer

            Me.Vars.Item(0).Valeur = C.Identifiant
            Me.TableSELRAZO.RempliTab(Vars, False)

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            ' Ef is never filled here, so network records always carry 32 zero flag bytes.
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    FWMSH.Write(BitConverter.GetBytes(CDbl(C.mPts(PtsContours).mOp(PtsDsContour).X)))
                    FWMSH.Write(BitConverter.GetBytes(CDbl(C.mPts(PtsContours).mOp(PtsDsContour).Y)))
                    If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(CDbl(C.mPts(PtsContours).mOp(PtsDsContour).Z)))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            If (Me.Shape = ShapesEnum.PolyLine3D) Then
                ' In 3D, parts of 4 and 3 points take 44 + 8 + 168 = 220 bytes.
                Me.PosItem += (44 + 4 * C.mPts.Count + 24 * S)
            Else
                Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
            End If
        End Sub

        ''' <summary>
        ''' Point record: the shape code and then X and Y as doubles, 4 + 8 + 8 = 20 bytes. It takes
        ''' 28 bytes when Z is added for the value of PolyLine3D.
        ''' </summary>
        Private Sub SetPointToMSH(ByVal C As Carte.Couches.MyVille)
            Me.Vars.Item(0).Valeur = C.Identifiant
            Me.TableSELRAZO.RempliTab(Vars, False)

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(BitConverter.GetBytes(CDbl(C.Coord.X)))
            FWMSH.Write(BitConverter.GetBytes(CDbl(C.Coord.Y)))

            If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(CDbl(C.Coord.Z)))

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            If (Me.Shape = ShapesEnum.PolyLine3D) Then
                Me.PosItem += (28)
            Else
                Me.PosItem += (20)
            End If
        End Sub

        ''' <summary>
        ''' Writes Left, Top, Right and Bottom, in that order, as doubles at bytes 36, 44, 52 and
        ''' 60. B must hold at least 68 bytes.
        ''' </summary>
        Private Sub SetBoundsHeader(ByRef B() As Byte, ByVal OrigineBounds As MyRectangleF)
            Dim T() As Byte

            T = BitConverter.GetBytes(CDbl(OrigineBounds.Left))
            For I As Integer = 0 To T.Length - 1
                B(36 + I) = T(I)
            Next

            T = BitConverter.GetBytes(CDbl(OrigineBounds.Top))
            For I As Integer = 0 To T.Length - 1
                B(44 + I) = T(I)
            Next

            T = BitConverter.GetBytes(CDbl(OrigineBounds.Right))
            For I As Integer = 0 To T.Length - 1
                B(52 + I) = T(I)
            Next

            T = BitConverter.GetBytes(CDbl(OrigineBounds.Bottom))
            For I As Integer = 0 To T.Length - 1
                B(60 + I) = T(I)
            Next
        End Sub

        ''' <summary>
        ''' Copies T into B starting at Index. If T does not fit, an IndexOutOfRangeException is
        ''' thrown after part of it has been copied.
        ''' </summary>
        Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
            For I As Integer = Index To Index + T.Length - 1
                B(I) = T(I - Index)
            Next
        End Sub

        ''' <summary>
        ''' Header variant taking the caller's folder, name, variables and shape. The file names are
        ''' joined by plain concatenation, so Rep must end with a separator. Only the version and
        ''' the shape code are written; bounds and style bytes stay zero.
        ''' </summary>
        Friend Sub SetHEADERSFromSHP(ByVal Rep As String, ByVal Name As String, ByVal Vars As MyVariables, ByVal Shape As ShapesEnum)
            Dim B() As Byte
            Dim ByteHeader(99) As Byte

            ' Shape is set first because header byte 32 and every later record read it.
            Me.Shape = Shape
            Me.FSMSH = New IO.FileStream(Rep & Name & ".msh", FileMode.Create, FileAccess.Write)
            Me.FSMSX = New IO.FileStream(Rep & Name & ".msx", FileMode.Create, FileAccess.Write)
            Me.TableSELRAZO.NouveauFichier = Rep & Name & ".selrazo"
            Me.Vars = Vars

            Me.FWMSH = New BinaryWriter(Me.FSMSH)
            Me.FWMSX = New BinaryWriter(Me.FSMSX)

            B = BitConverter.GetBytes(Config.Déclarations.CONFIG.GENERAL.Version)
            For I As Integer = 0 To B.Length - 1
                ByteHeader(0 + I) = B(I)
            Next

            B = BitConverter.GetBytes(CInt(Me.Shape))
            For I As Integer = 0 To B.Length - 1
                ByteHeader(32 + I) = B(I)
            Next

            FWMSH.Write(ByteHeader)
            Me.PosItem = 100
        End Sub

        ''' <summary>
        ''' Same record as SetPolygoneToMSH, but the attribute row comes from the caller's Vars as
        ''' given, with no identifier copied in, and rings keep their stored order.
        ''' </summary>
        Private Sub SetPolygoneToMSHFromSHP(ByVal C As Carte.Base.MyCarte, ByVal Vars As MyVariables)
            Dim Ef(31) As Byte
            Dim S As Integer
            Dim X As Double
            Dim Y As Double

            Me.TableSELRAZO.RempliTab(Vars, False)

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            For I As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
                If (C.mPts(I).IsExclude) Then
                    Ef(I) = 1
                Else
                    Ef(I) = 0
                End If
            Next
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    X = C.mPts(PtsContours).mOp(PtsDsContour).X
                    Y = C.mPts(PtsContours).mOp(PtsDsContour).Y
                    FWMSH.Write(BitConverter.GetBytes(X))
                    FWMSH.Write(BitConverter.GetBytes(Y))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
        End Sub

        ''' <summary>
        ''' Network record that takes its attribute row from the caller's variables. Z is read for
        ''' every point but written only in 3D, and the size step follows that choice.
        ''' </summary>
        Private Sub SetReseauToMSHFromSHP(ByVal C As Carte.Couches.MyReseau, ByVal Vars As MyVariables)
            Dim Ef(31) As Byte
            Dim S As Integer
            Dim X As Double
            Dim Y As Double
            Dim Z As Double

            Me.TableSELRAZO.RempliTab(Vars, False)

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    X = C.mPts(PtsContours).mOp(PtsDsContour).X
                    Y = C.mPts(PtsContours).mOp(PtsDsContour).Y
                    Z = C.mPts(PtsContours).mOp(PtsDsContour).Z
                    FWMSH.Write(BitConverter.GetBytes(X))
                    FWMSH.Write(BitConverter.GetBytes(Y))
                    If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(Z))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            If (Me.Shape = ShapesEnum.PolyLine3D) Then
                Me.PosItem += (44 + 4 * C.mPts.Count + 24 * S)
            Else
                Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
            End If
        End Sub

        ''' <summary>
        ''' Point record that takes its attribute row from the caller's variables. Z stays 0 unless
        ''' Shape has the 3D value, and only then is it written, making the record 28 bytes instead
        ''' of 20.
        ''' </summary>
        Private Sub SetPointToMSHFromSHP(ByVal C As Carte.Couches.MyVille, ByVal Vars As MyVariables)
            Dim X As Double
            Dim Y As Double
            Dim Z As Double

            Me.TableSELRAZO.RempliTab(Vars, False)
            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))

            X = C.Coord.X
            Y = C.Coord.Y
            Z = 0.0
            If (Shape = ShapesEnum.PolyLine3D) Then Z = C.Coord.Z

            FWMSH.Write(BitConverter.GetBytes(X))
            FWMSH.Write(BitConverter.GetBytes(Y))
            If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(Z))

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            If (Me.Shape = ShapesEnum.PolyLine3D) Then
                Me.PosItem += (28)
            Else
                Me.PosItem += (20)
            End If
        End Sub

        ''' <summary>
        ''' With IsSELRAZO False no attribute row is added, so the .selrazo must come from elsewhere; Save
        ''' with a map table copies it.
        ''' </summary>
        Private Sub SetPolygoneToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
            Dim Ef(31) As Byte
            Dim S As Integer

            ' With IsSELRAZO False, Vars is not touched, so a collection that has no variables can
            ' still be written.
            If (IsSELRAZO = True) Then
                Me.Vars.Item(0).Valeur = C.Identifiant
                Me.TableSELRAZO.RempliTab(Vars, False)
            End If

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            For I As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
                If (C.mPts(I).IsExclude) Then
                    Ef(I) = 1
                Else
                    Ef(I) = 0
                End If
            Next
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                ' A ring whose IsOrientedClockwise is False has Reverse() called on it before its
                ' points are written. The start indices above depend only on ring lengths, which
                ' reversal does not change.
                If (C.mPts(PtsContours).mOp.IsOrientedClockwise = False) Then C.mPts(PtsContours).mOp.Reverse()
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(PtsContours).mOp(PtsDsContour).X))
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(PtsContours).mOp(PtsDsContour).Y))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
        End Sub

        ''' <summary>
        ''' Network record for a generic map item, chosen by the central Save for PolyLine and
        ''' PolyLine3D. The layout matches the MyReseau overload, and a row is added only when
        ''' IsSELRAZO is True.
        ''' </summary>
        Private Sub SetReseauToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
            Dim Ef(31) As Byte
            Dim S As Integer

            If (IsSELRAZO = True) Then
                Me.Vars.Item(0).Valeur = C.Identifiant
                Me.TableSELRAZO.RempliTab(Vars, False)
            End If

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(PtsContours).mOp(PtsDsContour).X))
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(PtsContours).mOp(PtsDsContour).Y))
                    If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(C.mPts(PtsContours).mOp(PtsDsContour).Z))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            If (Me.Shape = ShapesEnum.PolyLine3D) Then
                Me.PosItem += (44 + 4 * C.mPts.Count + 24 * S)
            Else
                Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
            End If
        End Sub

        ''' <summary>
        ''' Ce code n'est pas optimum, il faudrait code le cas d'un point associé à une couche
        ''' </summary>
        ''' <param name="C"></param>
        ''' <param name="IsSELRAZO"></param>
        ''' <remarks></remarks>
        Private Sub SetPointToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
            ' Every vertex of every part becomes its own 20-byte point record with its own .msx
            ' entry and, as for the other shapes, its attribute row.
            For I As Integer = 0 To C.mPts.Count - 1
                For J As Integer = 0 To C.mPts(I).mOp.Length - 1
                    ' The same identifier is added as a row for each vertex, so an item with three
                    ' vertices yields three rows and three records.
                    If (IsSELRAZO = True) Then
                        Me.Vars.Item(0).Valeur = C.Identifiant
                        Me.TableSELRAZO.RempliTab(Vars, False)
                    End If
                    FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(I).mOp(J).X))
                    FWMSH.Write(BitConverter.GetBytes(C.mPts(I).mOp(J).Y))

                    Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
                    Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

                    Me.NumItem += 1
                    Me.PosItem += (20)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Circle record: the shape code followed by the first two vertices of part 0 as doubles, 4
        ''' + 32 = 36 bytes. The circle export fills those two vertices with the centre minus the
        ''' radius and the centre plus the radius. Part 0 must have at least two vertices.
        ''' </summary>
        Private Sub SetCercleToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
            If (IsSELRAZO = True) Then
                Me.Vars.Item(0).Valeur = C.Identifiant
                Me.TableSELRAZO.RempliTab(Vars, False)
            End If

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(BitConverter.GetBytes(C.mPts((0)).mOp(0).X))
            FWMSH.Write(BitConverter.GetBytes(C.mPts((0)).mOp(0).Y))
            FWMSH.Write(BitConverter.GetBytes(C.mPts((0)).mOp(1).X))
            FWMSH.Write(BitConverter.GetBytes(C.mPts((0)).mOp(1).Y))

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            Me.PosItem += (36)
        End Sub

        ''' <summary>
        ''' Le réseau ne comporte pas de divisions
        ''' </summary>
        ''' <param name="C"></param>
        ''' <param name="IsSELRAZO"></param>
        ''' <remarks></remarks>
        Private Sub SetFluToMSH(ByVal C As Carte.Base.MyCarte, ByVal OrigineBounds As MyRectangleF, ByVal IsSELRAZO As Boolean)
            Dim Ef(31) As Byte
            Dim S As Integer
            Dim X As Double
            Dim Y As Double

            If (IsSELRAZO = True) Then
                Me.Vars.Item(0).Valeur = C.Identifiant
                Me.TableSELRAZO.RempliTab(Vars, False)
            End If

            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(Ef)

            FWMSH.Write(BitConverter.GetBytes(C.mPts.Count))
            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                S = S + C.mPts(I).mOp.Length
            Next
            FWMSH.Write(BitConverter.GetBytes(S))

            S = 0
            For I As Integer = 0 To C.mPts.Count - 1
                FWMSH.Write(BitConverter.GetBytes(S))
                S = S + C.mPts(I).mOp.Length
            Next

            For PtsContours As Integer = 0 To C.mPts.Count - 1
                For PtsDsContour As Integer = 0 To C.mPts(PtsContours).mOp.Length - 1
                    X = C.mPts(PtsContours).mOp(PtsDsContour).X
                    Y = C.mPts(PtsContours).mOp(PtsDsContour).Y
                    FWMSH.Write(BitConverter.GetBytes(X))
                    FWMSH.Write(BitConverter.GetBytes(Y))
                Next
            Next

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            Me.PosItem += (44 + 4 * C.mPts.Count + 16 * S)
        End Sub

        ''' <summary>
        ''' Fermeture des fichiers
        ''' </summary>
        ''' <param name="Msg"></param>
        ''' <remarks></remarks>
        Friend Sub CloseFiles(ByVal Msg As Boolean, ByVal IsSELRAZO As Boolean)
            ' The attribute table is finalized only when this instance built it (IsSELRAZO True).
            ' BinaryWriter.Close also closes its FileStream, so closing the stream again has no
            ' effect. Msg only controls the notes raised through Infolog.
            If (IsSELRAZO = True) Then
                Me.TableSELRAZO.RempliFin()
                Me.TableSELRAZO.CloseTable()
            End If

            If Not (Me.FWMSH Is Nothing) Then Me.FWMSH.Close()
            If Not (Me.FSMSH Is Nothing) Then Me.FSMSH.Close()
            If Not (Me.FWMSX Is Nothing) Then Me.FWMSX.Close()
            If Not (Me.FSMSX Is Nothing) Then Me.FSMSX.Close()

            If Not (Msg) Then Exit Sub
            onInfolog("NOTE:" & vbTab & "La cynoreln du fichiers " & IO.Path.Combine(mRep, mName & ".selrazo") & " s'est déroulée avec succès.")
            onInfolog("NOTE:" & vbTab & "Création des fichiers:")
            onInfolog("NOTE:" & vbTab & vbTab & IO.Path.Combine(mRep, mName) & "_" & Config.Déclarations.CONFIG.GENERAL.Version.ToString & ".msh, .msx et .selrazo")
            onInfolog("NOTE:" & vbTab & "Création des fichiers:")
            onInfolog("")
            onInfolog("Le fichier à ouvrir est désormais celui comportant l'extension .msh")
        End Sub

#End Region

#Region "-- Write --"

        ''' <summary>
        ''' Exports every layer whose TypeParent equals TP into its own set of files, making one
        ''' typed Save call per layer with IsSelrazo True and the caller's projection and bounds.
        ''' Nothing happens when the folder of Path does not exist.
        ''' </summary>
        Public Sub Save(ByVal Path As String, ByVal Couches As Carte.Couches.MyListeCouches, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal TP As Fonctions.TypeDeParent)
            SetNameEtPath(Path)

            If (System.IO.Directory.Exists(mRep)) Then
                For Each C As KeyValuePair(Of String, Carte.Couches.MyCoucheFactory) In Couches
                    If (C.Value.TypeParent = TP) Then
                        ' mRep and mName are set here from Path, keeping its extension, only to
                        ' build PathFinal. The typed Save then calls SetNameEtPath again on
                        ' PathFinal.
                        mRep = IO.Path.GetDirectoryName(Path)
                        mName = IO.Path.GetFileName(Path)
                        Dim PathFinal As String = IO.Path.Combine(mRep, mName)
                        ' The layer key is appended unless the name already ends with it, compared
                        ' case-insensitively. Path out\carte with key Routes gives
                        ' out\carteRoutes, while out\carteRoutes stays unchanged.
                        If (Not PathFinal.ToLower.EndsWith(C.Key.ToLower)) Then PathFinal += C.Key
                        Select Case C.Value.TypeParent
                            Case Fonctions.TypeDeParent.Polygone : Save(PathFinal, CType(C.Value, Carte.Couches.MyPolygones), ProjCarte, OrigineBounds, True, False)
                            ' The point overload has no IsOpenPTS argument. The others are told
                            ' the points are not open, so they open and close them themselves.
                            Case Fonctions.TypeDeParent.Point : Save(PathFinal, CType(C.Value, Carte.Couches.MyVilles), ProjCarte, OrigineBounds, True)
                            Case Fonctions.TypeDeParent.Cercle : Save(PathFinal, CType(C.Value, Carte.Couches.MyCercles), ProjCarte, OrigineBounds, True, False)
                            Case Fonctions.TypeDeParent.Reseau : Save(PathFinal, CType(C.Value, Carte.Couches.MyReseaux), ProjCarte, OrigineBounds, True, False)
                            Case Fonctions.TypeDeParent.Flux : Save(PathFinal, CType(C.Value, Carte.Couches.MyFlux), ProjCarte, OrigineBounds, True, False)
                        End Select
                        onInfolog("NOTE:" & vbTab & "Export du groupe de polygônes " & C.Key)
                        onInfolog("NOTE:" & vbTab & "dans les fichiers " & PathFinal & " .msh, .msx et .selrazo")
                        onInfolog("")
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Export MSH polygones = type 5 fichiers(msh/msx) sans Selrazo. ATTENTION deux synchronisations Selrazo et Export Msh d'un seul coup
        ''' </summary>
        ''' <param name="Path">Rep ou se trouve effectuer l'Export (msx,msh)</param>
        ''' <param name="Cs">Type de la carte (couches , Indexation necessaire , ICoordonneesTransform, figures graphiques )</param>
        ''' <remarks></remarks>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cs As Carte.Base.MyCartes, ByVal IsOpenPTS As Boolean)
            Dim B As Carte.Base.MyCarte
            Me.Shape = ShapesEnum.Polygon
            Me.NumItem = 1
            Me.PosItem = 100
            Dim IsSelrazo As Boolean = False
            SetNameEtPath(Path)
            SetHEADERS(Me.mRep, Me.mName, Cs.Back.Interieur, Cs.Back.Bord, Cs.OrigineBounds, Cs.Projection, Me.Vars, IsSelrazo)
            For Each B In Cs
                ' With IsOpenPTS False, each item's points are opened just before its record is
                ' written and closed right after.
                If (IsOpenPTS = False) Then B.OpenPTS()
                If Not (IsNothing(B.mPts)) Then Me.SetPolygoneToMSH(B, IsSelrazo)
                If (IsOpenPTS = False) Then B.ClosePTS()
            Next
            Me.CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Si TaNewOrder 
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <param name="Cs"></param>
        ''' <param name="TaNewOrder"></param>
        ''' <remarks></remarks>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cs As Carte.Base.MyCartes, ByVal TaNewOrder As Selrazo.Data.MyTable)
            Dim B As Carte.Base.MyCarte
            Dim IndexVarOrder As Integer
            Dim T() As String
            Dim Pos As Integer
            Dim Pol As Selrazo.Carte.Base.MyCarte
            Me.Shape = ShapesEnum.Polygon
            Me.NumItem = 1
            Me.PosItem = 100
            Dim IsSelrazo As Boolean = False
            SetNameEtPath(Path)
            SetHEADERS(Me.mRep, Me.mName, Cs.Back.Interieur, Cs.Back.Bord, Cs.OrigineBounds, Cs.Projection, Me.Vars, IsSelrazo)
            Cs.OpenPTS()

            If Not (TaNewOrder Is Nothing) Then
                IndexVarOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
                For I As Integer = 1 To TaNewOrder.N
                    T = TaNewOrder.RecupLigneTexte(I)
                    Pos = I
                    ' Integer.TryParse sets Pos to 0 when the text is not a number, so that row is
                    ' skipped. A row holding 7 writes the item at file position 7. Two rows naming
                    ' the same position write that item twice.
                    If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                    If (Pos > 0) Then
                        Pol = Cs.ItemByPositionDansFichier(Pos)
                        Pol.OpenPTS()
                        SetPolygoneToMSH(Pol, IsSelrazo)
                    End If
                Next
                ' The order table is closed here, so the caller cannot read it afterwards.
                TaNewOrder.CloseTable()
            Else
                For Each B In Cs
                    B.OpenPTS()
                    Me.SetPolygoneToMSH(B, IsSelrazo)
                Next
            End If
            Me.CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Copies the ordered networks into plain map items with cloned points, then writes them
        ''' through Save as 2D PolyLine records without attribute rows. TaNewOrder must not be
        ''' Nothing here.
        ''' </summary>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Rs As Carte.Couches.MyReseaux, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As Selrazo.Data.MyTable)
            Dim TaCartes As Carte.Base.MyCartes
            Dim TaCarte As Carte.Base.MyCarte
            Dim IndexVarOrder As Integer
            Dim T() As String
            Dim Pos As Integer
            Dim Res As Selrazo.Carte.Couches.MyReseau
            Dim PolBounds As MyRectangleF

            TaCartes = New Carte.Base.MyCartes
            PolBounds = OrigineBounds
            ' Only Bord is taken from the layer's line style. The fill is whatever a new MyCartes
            ' holds.
            TaCartes.Back.Bord = Rs.Trait

            Rs.OpenPTS()
            IndexVarOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
            For I As Integer = 1 To TaNewOrder.N
                T = TaNewOrder.RecupLigneTexte(I)
                Pos = I
                If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                If (Pos > 0) Then
                    Res = Rs.ItemByPositionDansFichier(Pos)
                    TaCarte = New Carte.Base.MyCarte
                    TaCarte.Identifiant = Res.Identifiant
                    Res.OpenPTS()
                    TaCarte.mPts = Res.mPts.Clone
                    TaCartes.Add(TaCarte, False)
                End If
            Next

            TaNewOrder.CloseTable()

            ' The header bounds are recomputed from the copied items.
            TaCartes.SetOrigineBounds()
            Save(Path, TaCartes, ShapesEnum.PolyLine, False)
            TaCartes.Dispose()
            CloseFiles(False, False)
        End Sub

        ''' <summary>
        ''' The towns in the order of TaNewOrder (its _ORDER_ column gives each row's place in the
        ''' layer's file, else the row number), one point record each, without a data table.
        ''' </summary>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Vs As Carte.Couches.MyVilles, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As Selrazo.Data.MyTable)
            Dim TaCartes As New Carte.Base.MyCartes
            TaCartes.Back = Vs.Puce.mPuce.Back
            Me.LargeurPoints = CShort(Vs.Puce.mPuce.Bounds.Width)
            Me.HauteurPoints = CShort(Vs.Puce.mPuce.Bounds.Height)
            Dim IndexVarOrder As Integer = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
            For I As Integer = 1 To TaNewOrder.N
                Dim T() As String = TaNewOrder.RecupLigneTexte(I)
                Dim Pos As Integer = I
                If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                If (Pos > 0) Then
                    ' A position that yields no town is skipped, so the record count can be lower
                    ' than the number of order rows.
                    Dim V As Carte.Couches.MyVille = Vs.ItemByPositionDansFichier(Pos)
                    If V IsNot Nothing Then
                        Dim Pol As New Carte.Base.MyCarte
                        Pol.Identifiant = V.Identifiant
                        ' Each town becomes an item with one vertex at GetPosition in part 0, so
                        ' the point writer emits exactly one record for it.
                        Pol.mPts("0").AddPoint(V.GetPosition, False)
                        TaCartes.Add(Pol, False)
                    End If
                End If
            Next
            TaNewOrder.CloseTable()
            TaCartes.SetOrigineBounds()
            Save(Path, TaCartes, ShapesEnum.Point, False)
            TaCartes.Dispose()
            CloseFiles(False, False)
        End Sub

        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Fs As Carte.Couches.MyFlux, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As Selrazo.Data.MyTable)
            ' Each ordered flow keeps its stored path or, when it has none, the straight pair of
            ' origin and destination points, provided both exist. Flows with neither are left out,
            ' so record numbers can then differ from the order rows.
            Dim TaCartes As Carte.Base.MyCartes
            Dim IndexVarOrder As Integer
            Dim T() As String
            Dim Pos As Integer
            Dim Fl As Selrazo.Carte.Couches.MyFlu
            Dim FlCarte As Selrazo.Carte.Base.MyCarte
            Dim FlPoint As Selrazo.Carte.Base.MyPoint
            Dim PolBounds As MyRectangleF
            Dim Chem As Selrazo.Parseur.GeoProjections.MyTriPointArray

            TaCartes = New Carte.Base.MyCartes
            PolBounds = OrigineBounds
            TaCartes.Back = Fs.Back

            IndexVarOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
            For I As Integer = 1 To TaNewOrder.N
                T = TaNewOrder.RecupLigneTexte(I)
                Pos = I
                If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                If (Pos > 0) Then
                    Fl = Fs.ItemByPositionDansFichier(Pos)
                    Chem = Nothing
                    If Not (Fl.PtsChemin Is Nothing) Then
                        Chem = Fl.PtsChemin
                    ElseIf (Fl.IDOriExiste() And Fl.IDDestExiste()) Then
                        Chem = New Parseur.GeoProjections.MyTriPointArray
                        Chem.Add(Fl.GetPtOri)
                        Chem.Add(Fl.GetPtDest)
                    End If

                    If Not (Chem Is Nothing) Then
                        FlCarte = New Carte.Base.MyCarte
                        FlCarte.Identifiant = Fl.Identifiant
                        ' The path becomes the item's only part, which the flow writer emits as a
                        ' one-part record.
                        FlPoint = New Carte.Base.MyPoint : FlPoint.mOp = Chem : FlCarte.mPts.Add(FlPoint)
                        TaCartes.Add(FlCarte, False)
                    End If
                End If
            Next

            TaNewOrder.CloseTable()

            TaCartes.SetOrigineBounds()
            Save(Path, TaCartes, ShapesEnum.Flux, False)
            TaCartes.Dispose()
            CloseFiles(False, False)
        End Sub

        ''' <summary>
        ''' Ordered polygon export. Each item's points are opened and cloned into a plain map item,
        ''' and Save writes them as Polygon records without rows, so rings failing the clockwise
        ''' test are reversed.
        ''' </summary>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Ps As Carte.Couches.MyPolygones, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As Selrazo.Data.MyTable)
            Dim TaCartes As Carte.Base.MyCartes
            Dim TaCarte As Carte.Base.MyCarte
            Dim IndexVarOrder As Integer
            Dim T() As String
            Dim Pos As Integer
            Dim Pol As Selrazo.Carte.Couches.MyPolygone
            Dim PolBounds As MyRectangleF

            TaCartes = New Carte.Base.MyCartes
            PolBounds = OrigineBounds
            TaCartes.Back = Ps.Back
            Ps.OpenPTS()

            IndexVarOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
            For I As Integer = 1 To TaNewOrder.N
                T = TaNewOrder.RecupLigneTexte(I)
                Pos = I
                If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                If (Pos > 0) Then
                    Pol = Ps.ItemByPositionDansFichier(Pos)
                    TaCarte = New Carte.Base.MyCarte
                    TaCarte.Identifiant = Pol.Identifiant
                    Pol.OpenPTS()
                    TaCarte.mPts = Pol.mPts.Clone
                    TaCartes.Add(TaCarte, False)
                End If
            Next

            TaNewOrder.CloseTable()

            TaCartes.SetOrigineBounds()
            ' The header bounds come from SetOrigineBounds on the copies.
            Save(Path, TaCartes, ShapesEnum.Polygon, False)
            TaCartes.Dispose()
            CloseFiles(False, False)
        End Sub

        ''' <summary>
        ''' Each ordered circle becomes a two-vertex item built from its centre and radius.
        ''' </summary>
        Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cers As Selrazo.Carte.Couches.MyCercles, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As Selrazo.Data.MyTable)
            Dim TaCartes As Carte.Base.MyCartes
            Dim IndexVarOrder As Integer
            Dim T() As String
            Dim Pos As Integer
            Dim Cer As Selrazo.Carte.Couches.MyCercle
            Dim PolBounds As MyRectangleF

            TaCartes = New Carte.Base.MyCartes
            PolBounds = OrigineBounds
            TaCartes.Back = Cers.Back

            IndexVarOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")
            For I As Integer = 1 To TaNewOrder.N
                T = TaNewOrder.RecupLigneTexte(I)
                Pos = I
                If (IndexVarOrder > 0) Then Integer.TryParse(T(IndexVarOrder), Pos)
                If (Pos > 0) Then
                    Dim Chem As Parseur.GeoProjections.MyTriPointArray
                    Dim CerCarte As Selrazo.Carte.Base.MyCarte
                    Dim CerPoint As Selrazo.Carte.Base.MyPoint
                    Cer = Cers.ItemByPositionDansFichier(Pos)
                    Chem = New Parseur.GeoProjections.MyTriPointArray
                    Dim Pt As Parseur.GeoProjections.MyTriPoint = Cer.Coord
                    Dim R As Double = Cer.Rayon

                    ' For a centre of (10, 20) and a radius of 5, the vertices are (5, 15) and
                    ' (15, 25).
                    Chem.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(Pt.X - R, Pt.Y - R))
                    Chem.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(Pt.X + R, Pt.Y + R))

                    CerCarte = New Carte.Base.MyCarte
                    CerCarte.Identifiant = Cer.Identifiant
                    CerPoint = New Carte.Base.MyPoint : CerPoint.mOp = Chem : CerCarte.mPts.Add(CerPoint)
                    TaCartes.Add(CerCarte, False)

                End If
            Next

            TaNewOrder.CloseTable()

            TaCartes.SetOrigineBounds()
            ' These items are written with ShapesEnum.Polygon, so each becomes a one-part,
            ' two-point polygon record (44 + 4 + 32 = 80 bytes) rather than a 36-byte circle
            ' record.
            Save(Path, TaCartes, ShapesEnum.Polygon, False)
            TaCartes.Dispose()
            CloseFiles(False, False)
        End Sub

        ''' <summary>
        ''' Export MSH polygones = type 5 fichiers(msh/msx) SANS SYNCHRO SELRAZO Cartes = Fonds de Cartes + Points ( pas d'autres couches )
        ''' </summary>
        ''' <param name="Path">Nom de la carte sans extension</param>
        ''' <param name="Cs">Contient les polygones type 5 et leur points</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal Path As String, ByVal Cs As Carte.Base.MyCartes, ByVal IsOpenPTS As Boolean)
            Dim B As Carte.Base.MyCarte

            Me.Shape = ShapesEnum.Polygon
            Me.NumItem = 1
            Me.PosItem = 100

            SetNameEtPath(Path)
            Dim IsSelrazo As Boolean = True
            ' Without a table of its own, Vars is reset to a single ID column and a row is written
            ' for each item. Otherwise the existing table is copied to Rep\Name.selrazo, with
            ' overwrite, unless it already is that file (compared case-insensitively), and no rows
            ' are added.
            If (Cs.TableSELRAZO Is Nothing) Then
                Me.Vars.Clear()
                Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
                IsSelrazo = True
            Else
                If (Cs.TableSELRAZO.Fichier.ToLower <> IO.Path.Combine(Me.mRep, Me.mName).ToLower & ".selrazo") Then
                    IO.File.Copy(Cs.TableSELRAZO.Fichier, IO.Path.Combine(Me.mRep, Me.mName & ".selrazo"), True)
                End If
                ' IsSelrazo False also keeps CloseFiles from finishing a table this instance never
                ' started. The copied file must therefore already hold one row per written item,
                ' in the same order.
                IsSelrazo = False
            End If

            SetHEADERS(Me.mRep, Me.mName, Cs.Back.Interieur, Cs.Back.Bord, Cs.OrigineBounds, Cs.Projection, Me.Vars, IsSelrazo)

            For Each B In Cs
                If (IsOpenPTS = False) Then B.OpenPTS()
                If Not (IsNothing(B.mPts)) Then Me.SetPolygoneToMSH(B, IsSelrazo)
                If (IsOpenPTS = False) Then B.ClosePTS()
            Next

            Me.CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Export MSH d'un groupe de polygones ( Ne concerne pas tout type de groupe. Il reste les flux et les réseaux ) +
        ''' Synchronisation Selrazo + 
        ''' </summary>
        ''' <param name="Path">Path de la carte exportée vers le format msh/msx/selrazo</param>
        ''' <param name="Cs">Carte comportant des couches de type polygones</param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal Path As String, ByVal Cs As Carte.Base.MyCartes, ByVal Forme As ShapesEnum, ByVal IsSelrazo As Boolean)
            Dim B As Carte.Base.MyCarte

            Me.Shape = Forme
            Me.NumItem = 1
            Me.PosItem = 100

            If (IsSelrazo) Then
                Me.Vars.Clear()
                Select Case Me.Shape
                    Case ShapesEnum.Polygon : Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
                    Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D : Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des réseaux", 64)
                    Case ShapesEnum.Point : Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des points", 64)
                    Case ShapesEnum.Flux : Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des Flux", 64)
                    Case ShapesEnum.Cercle : Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des cercles", 64)
                End Select
            End If

            SetNameEtPath(Path)

            SetHEADERS(Me.mRep, Me.mName, Cs.Back.Interieur, Cs.Back.Bord, Cs.OrigineBounds, Cs.Projection, Me.Vars, IsSelrazo)

            For Each B In Cs
                Select Case Me.Shape
                    Case ShapesEnum.Polygon : Me.SetPolygoneToMSH(B, IsSelrazo)
                    Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D : Me.SetReseauToMSH(B, IsSelrazo)
                    ' Point items expand to one record per vertex, so NumItem can end higher than
                    ' the number of items.
                    Case ShapesEnum.Point : Me.SetPointToMSH(B, IsSelrazo)
                    Case ShapesEnum.Flux : Me.SetFluToMSH(B, Cs.OrigineBounds, IsSelrazo)
                    Case ShapesEnum.Cercle : Me.SetCercleToMSH(B, IsSelrazo)
                End Select
            Next

            Me.CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Export MSH polygones = type 5 fichiers(msh/msx/selrazo) Synchro SELRAZO Cartes = Fonds de Cartes + Points ( pas d'autres couches )
        ''' Provenance Carte.Couches.MyPolygones
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <param name="Ps"></param>
        ''' <param name="ProjCarte"></param>
        ''' <param name="IsSelrazo"></param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal Path As String, ByVal Ps As Carte.Couches.MyPolygones, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            ' When IsOpenPTS is False, the layer and each polygon are opened here and closed again
            ' once copied. Items whose points stay Nothing are left out.
            If (IsOpenPTS = False) Then Ps.OpenPTS()
            Dim TaPolygones As New Carte.Base.MyCartes
            TaPolygones.Projection = ProjCarte
            TaPolygones.Back = Ps.Back
            Dim PolBounds As MyRectangleF = OrigineBounds
            For Each P As Carte.Couches.MyPolygone In Ps
                If (IsOpenPTS = False) Then P.OpenPTS()
                If Not (IsNothing(P.mPts)) Then
                    Dim Pol As New Carte.Base.MyCarte
                    Pol.Identifiant = P.Identifiant
                    Pol.mPts = P.mPts.Clone
                    TaPolygones.Add(Pol, False)
                End If
                If (IsOpenPTS = False) Then P.ClosePTS()
            Next
            If (IsOpenPTS = False) Then Ps.ClosePTS()
            ' The header holds the bounds the caller gives (its items have none of their own).
            TaPolygones.OrigineBounds = PolBounds
            Save(Path, TaPolygones, ShapesEnum.Polygon, IsSelrazo)
            TaPolygones.Dispose()
            CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Duplicates are dropped by AddIfNotExist. Records go through the one-argument
        ''' SetPolygoneToMSH, which always adds an attribute row and does not reorient rings. Vars
        ''' must therefore hold a first variable even when IsSelrazo is False.
        ''' </summary>
        Public Sub SaveWithRealCoord(ByVal Path As String, ByVal Ps As Carte.Couches.MyPolygones, ByVal ProjCarte As IProjection, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            Me.Shape = ShapesEnum.Polygon
            Me.NumItem = 1
            Me.PosItem = 100

            If (IsSelrazo) Then
                Me.Vars.Clear()
                Me.Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
            End If
            SetNameEtPath(Path)
            Dim TaPolygones As New Carte.Base.MyCartes
            For Each P As Carte.Couches.MyPolygone In Ps
                If (IsOpenPTS = False) Then P.OpenPTS()
                If Not (IsNothing(P.mPts)) Then
                    Dim Pol As New Carte.Base.MyCarte
                    Pol.Identifiant = P.Identifiant
                    Pol.mPts = P.mPts.Clone
                    TaPolygones.AddIfNotExist(Pol)
                End If
                If (IsOpenPTS = False) Then P.ClosePTS()
            Next


            ' Bounds come from the deduplicated items themselves. The header takes the layer's
            ' style and the given projection directly.
            TaPolygones.SetOrigineBounds()
            Dim PolBounds As MyRectangleF = TaPolygones.OrigineBounds
            SetHEADERS(Me.mRep, Me.mName, Ps.Back.Interieur, Ps.Back.Bord, PolBounds, ProjCarte, Me.Vars, IsSelrazo)


            For Each Pol As Carte.Base.MyCarte In TaPolygones
                Me.SetPolygoneToMSH(Pol)
            Next

            TaPolygones.Dispose()

            Me.CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Export MSH polygones à partir de cercles = type 5 fichiers(msh/msx/selrazo) SANS SYNCHRO SELRAZO Cartes = Fonds de Cartes + Points ( pas d'autres couches )
        ''' Provenance de Carte.Couches.MyCercles
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <param name="Cers"></param>
        ''' <param name="ProjCarte"></param>
        ''' <param name="OrigineBounds"></param>
        ''' <param name="IsSelrazo"></param>
        ''' <param name="IsOpenPTS"></param>
        ''' <remarks></remarks>
        Public Sub Save(ByVal Path As String, ByVal Cers As Carte.Couches.MyCercles, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            If (IsOpenPTS = False) Then Cers.OpenPTS()
            Dim TaPolygones As New Carte.Base.MyCartes
            TaPolygones.Projection = ProjCarte
            TaPolygones.Back = Cers.Back
            Dim PolBounds As MyRectangleF = OrigineBounds
            For Each Cer As Carte.Couches.MyCercle In Cers
                Dim PtsCercle As Selrazo.Parseur.GeoProjections.MyTriPointArray = Nothing

                If (Cer.Parent IsNot Nothing AndAlso Cer.ParentCarte IsNot Nothing) Then
                    Dim Pt As Parseur.GeoProjections.MyTriPoint = Cer.Coord
                    Dim R As Double = Cer.Rayon

                    PtsCercle = New Parseur.GeoProjections.MyTriPointArray
                    PtsCercle.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(Pt.X - R, Pt.Y - R))
                    PtsCercle.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(Pt.X + R, Pt.Y + R))
                End If

                If Not (PtsCercle Is Nothing) Then
                    Dim Pol As New Carte.Base.MyCarte
                    Pol.Identifiant = Cer.Identifiant
                    Dim PtsCarte As New Carte.Base.MyPoint
                    PtsCarte.mOp = PtsCercle
                    Pol.mPts.Add(PtsCarte)
                    TaPolygones.Add(Pol, False)
                End If
            Next
            If (IsOpenPTS = False) Then Cers.ClosePTS()
            ' The header bounds are recomputed from these corner pairs rather than taken from
            ' OrigineBounds.
            TaPolygones.SetOrigineBounds()
            Save(Path, TaPolygones, ShapesEnum.Cercle, IsSelrazo)
            TaPolygones.Dispose()
            CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' One 20-byte point record per town, at its map position, with the layer's bullet size.
        ''' </summary>
        Public Sub Save(ByVal Path As String, ByVal Vs As Carte.Couches.MyVilles, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean)
            Dim TaPolygones As New Carte.Base.MyCartes
            TaPolygones.Projection = ProjCarte
            TaPolygones.Back = Vs.Puce.mPuce.Back
            Me.LargeurPoints = CShort(Vs.Puce.mPuce.Bounds.Width)
            Me.HauteurPoints = CShort(Vs.Puce.mPuce.Bounds.Height)
            For Each V As Carte.Couches.MyVille In Vs
                Dim Pol As New Carte.Base.MyCarte
                Pol.Identifiant = V.Identifiant
                ' One vertex in part "0" means the point writer emits exactly one record per town.
                ' Every town in Vs is included.
                Pol.mPts("0").AddPoint(V.GetPosition, False)
                TaPolygones.Add(Pol, False)
            Next
            ' The header bounds are the caller's and are not computed from the towns.
            TaPolygones.OrigineBounds = OrigineBounds
            Save(Path, TaPolygones, ShapesEnum.Point, IsSelrazo)
            TaPolygones.Dispose()
            CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Copies each network's cloned points into plain map items, taking the border from the
        ''' layer's line style. The items are then written as PolyLine records, or as PolyLine3D
        ''' when the layer is 3D, so that Z is kept.
        ''' </summary>
        Public Sub Save(ByVal Path As String, ByVal Rs As Carte.Couches.MyReseaux, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            If (IsOpenPTS = False) Then Rs.OpenPTS()
            Dim TaPolygones As New Carte.Base.MyCartes
            TaPolygones.Projection = ProjCarte
            Dim PolBounds As MyRectangleF = OrigineBounds
            TaPolygones.Back.Bord = Rs.Trait
            ' This local Shape hides the field of the same name. The central Save copies it into
            ' Me.Shape.
            Dim Shape As ShapesEnum
            For Each R As Carte.Couches.MyReseau In Rs
                If (IsOpenPTS = False) Then R.OpenPTS()
                If Not (IsNothing(R.mPts)) Then
                    Dim Pol As New Carte.Base.MyCarte
                    Pol.Identifiant = R.Identifiant
                    Pol.mPts = R.mPts.Clone
                    TaPolygones.Add(Pol, False)
                End If
                If (IsOpenPTS = False) Then R.ClosePTS()
            Next
            If (IsOpenPTS = False) Then Rs.ClosePTS()
            TaPolygones.OrigineBounds = PolBounds
            Shape = ShapesEnum.PolyLine
            If (Rs.mIs3D = True) Then Shape = ShapesEnum.PolyLine3D
            Save(Path, TaPolygones, Shape, IsSelrazo)
            TaPolygones.Dispose()
            CloseFiles(False, IsSelrazo)
        End Sub

        ''' <summary>
        ''' Builds one single-part item per flow from its stored path or from its origin and
        ''' destination points, skipping flows that have neither. The items are written as Flux
        ''' records, with bounds recomputed from those paths.
        ''' </summary>
        Public Sub Save(ByVal Path As String, ByVal Fs As Carte.Couches.MyFlux, ByVal ProjCarte As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
            Dim TaPolygones As New Carte.Base.MyCartes
            TaPolygones.Projection = ProjCarte
            Dim PolBounds As MyRectangleF = OrigineBounds
            TaPolygones.Back = Fs.Back
            For Each Fl As Carte.Couches.MyFlu In Fs
                Dim Chem As Selrazo.Parseur.GeoProjections.MyTriPointArray = Nothing
                If Not (Fl.PtsChemin Is Nothing) Then
                    Chem = Fl.PtsChemin
                ElseIf (Fl.IDOriExiste() And Fl.IDDestExiste()) Then
                    Chem = New Parseur.GeoProjections.MyTriPointArray
                    Chem.Add(Fl.GetPtOri)
                    Chem.Add(Fl.GetPtDest)
                End If

                If Not (Chem Is Nothing) Then
                    Dim FlCarte As New Carte.Base.MyCarte
                    FlCarte.Identifiant = Fl.Identifiant
                    Dim FlPoint As New Carte.Base.MyPoint : FlPoint.mOp = Chem : FlCarte.mPts.Add(FlPoint)
                    TaPolygones.Add(FlCarte, False)
                End If
            Next
            TaPolygones.SetOrigineBounds()
            Save(Path, TaPolygones, ShapesEnum.Flux, IsSelrazo)
            TaPolygones.Dispose()
            CloseFiles(False, IsSelrazo)
        End Sub

#End Region

#Region "-- Les propriétés --"

        Private Sub SetNameEtPath(ByVal Path As String)
            ' mRep keeps a trailing separator so that plain concatenation and Path.Combine both
            ' work. For example, "out\carte.selrazo" gives mRep "out\" and mName "carte".
            mRep = IO.Path.GetDirectoryName(Path) & IO.Path.DirectorySeparatorChar
            mName = IO.Path.GetFileNameWithoutExtension(Path)
        End Sub

#End Region

#Region "-- Write une forme par une forme --"

        ''' <summary>
        ''' Starts a streamed export. It sets Shape, resets the counters and writes the header from
        ''' the given style, bounds and projection, without an attribute table. WritePoint or
        ''' WritePts can then be called any number of times, and CloseWriter must follow to close
        ''' the files. Back must not be Nothing.
        ''' </summary>
        Public Sub OpenWriter(ByVal Path As String, ByVal Proj As IProjection, ByVal OrigineBounds As MyRectangleF, ByVal Back As MyBackground, ByVal Forme As ShapesEnum)
            Me.Shape = Forme
            Me.NumItem = 1
            Me.PosItem = 100

            SetNameEtPath(Path)

            SetHEADERS(Me.mRep, Me.mName, Back.Interieur, Back.Bord, OrigineBounds, Proj, Nothing, False)
        End Sub

        ''' <summary>
        ''' Every listed shape closes the same way, with no success notes and no table to finish,
        ''' matching what OpenWriter opened.
        ''' </summary>
        Public Sub CloseWriter()
            Select Case Me.Shape
                Case ShapesEnum.Point : Me.CloseFiles(False, False)
                Case ShapesEnum.PolyLine : Me.CloseFiles(False, False)
                Case ShapesEnum.Polygon : Me.CloseFiles(False, False)
                Case ShapesEnum.PolyLine3D : Me.CloseFiles(False, False)
                Case ShapesEnum.Flux, ShapesEnum.Cercle : Me.CloseFiles(False, False)
            End Select
        End Sub

        ''' <summary>
        ''' Always writes 20 bytes (code, X and Y, with no Z) and advances PosItem by 20 to match,
        ''' whatever Shape is set.
        ''' </summary>
        Public Sub WritePoint(ByVal Pt As MyTriPoint)
            FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
            FWMSH.Write(BitConverter.GetBytes(Pt.X))
            FWMSH.Write(BitConverter.GetBytes(Pt.Y))

            Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
            Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

            Me.NumItem += 1
            Me.PosItem += (20)
        End Sub

        ''' <summary>
        ''' Writes one multi-part record for the current Shape. PolyLine and PolyLine3D use the
        ''' network layout with zero flags, and Polygon uses the polygon layout with exclusion
        ''' flags. Any other Shape writes nothing and leaves the counters unchanged.
        ''' </summary>
        Public Sub WritePts(ByVal Pts As Carte.Base.MyPoints)
            Select Case Me.Shape
                Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D
                    Dim Ef(31) As Byte
                    Dim S As Integer
                    FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
                    FWMSH.Write(Ef)

                    FWMSH.Write(BitConverter.GetBytes(Pts.Count))
                    S = 0
                    For I As Integer = 0 To Pts.Count - 1
                        S = S + Pts(I).mOp.Length
                    Next
                    FWMSH.Write(BitConverter.GetBytes(S))

                    S = 0
                    For I As Integer = 0 To Pts.Count - 1
                        FWMSH.Write(BitConverter.GetBytes(S))
                        S = S + Pts(I).mOp.Length
                    Next

                    For PtsContours As Integer = 0 To Pts.Count - 1
                        For PtsDsContour As Integer = 0 To Pts(PtsContours).mOp.Length - 1
                            FWMSH.Write(BitConverter.GetBytes(Pts(PtsContours).mOp(PtsDsContour).X))
                            FWMSH.Write(BitConverter.GetBytes(Pts(PtsContours).mOp(PtsDsContour).Y))
                            If (Me.Shape = ShapesEnum.PolyLine3D) Then FWMSH.Write(BitConverter.GetBytes(Pts(PtsContours).mOp(PtsDsContour).Z))
                        Next
                    Next

                    Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
                    Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

                    Me.NumItem += 1
                    If (Me.Shape = ShapesEnum.PolyLine3D) Then
                        Me.PosItem += (44 + 4 * Pts.Count + 24 * S)
                    Else
                        Me.PosItem += (44 + 4 * Pts.Count + 16 * S)
                    End If

                Case ShapesEnum.Polygon
                    Dim Ef(31) As Byte
                    Dim S As Integer
                    FWMSH.Write(BitConverter.GetBytes(CInt(Me.Shape)))
                    For I As Integer = 0 To Math.Min(31, Pts.Count - 1)
                        If (Pts(I).IsExclude) Then
                            Ef(I) = 1
                        Else
                            Ef(I) = 0
                        End If
                    Next
                    FWMSH.Write(Ef)

                    FWMSH.Write(BitConverter.GetBytes(Pts.Count))
                    S = 0
                    For I As Integer = 0 To Pts.Count - 1
                        S = S + Pts(I).mOp.Length
                    Next
                    FWMSH.Write(BitConverter.GetBytes(S))

                    S = 0
                    For I As Integer = 0 To Pts.Count - 1
                        FWMSH.Write(BitConverter.GetBytes(S))
                        S = S + Pts(I).mOp.Length
                    Next

                    For PtsContours As Integer = 0 To Pts.Count - 1
                        ' As in the polygon writer with IsSELRAZO, a ring failing
                        ' IsOrientedClockwise has Reverse() called before its points are written.
                        If (Pts(PtsContours).mOp.IsOrientedClockwise = False) Then Pts(PtsContours).mOp.Reverse()
                        For PtsDsContour As Integer = 0 To Pts(PtsContours).mOp.Length - 1
                            FWMSH.Write(BitConverter.GetBytes(Pts(PtsContours).mOp(PtsDsContour).X))
                            FWMSH.Write(BitConverter.GetBytes(Pts(PtsContours).mOp(PtsDsContour).Y))
                        Next
                    Next

                    Me.FWMSX.Write(BitConverter.GetBytes(Me.NumItem))
                    Me.FWMSX.Write(BitConverter.GetBytes(Me.PosItem))

                    Me.NumItem += 1
                    Me.PosItem += (44 + 4 * Pts.Count + 16 * S)
            End Select
        End Sub

#End Region

#Region "-- Evenement --"

        ''' <summary>
        ''' Carries the notes raised by CloseFiles and by the layer export. With no handler
        ''' attached, RaiseEvent does nothing.
        ''' </summary>
        Public Event Infolog(ByVal Info As String)

        Public Sub onInfolog(ByVal Info As String)
            RaiseEvent Infolog(Info)
        End Sub

#End Region
    End Class
End Namespace
