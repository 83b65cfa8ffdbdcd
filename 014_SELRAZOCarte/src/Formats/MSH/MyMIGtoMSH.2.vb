' Writes map geometry to a binary .msh file, a .msx index and a .selrazo attribute table. The
' input is either a .selrazo coordinate table (one row per vertex, grouped by ID and IDZONE) or
' in-memory layers of polygons, networks, flows, circles and points. The layer Save overloads copy
' a layer into a temporary MyCartes and pass it to a dispatcher that picks a record writer from
' Shape, while OpenWriter, WritePoint, WritePts and CloseWriter let a caller stream records one at
' a time. The writers share FWMSH and FWMSX for output, NumItem and PosItem for the index, and
' Vars with TaSELRAZO for attribute rows. Calls follow one order: split folder and name, write the
' header, write records, then CloseFiles; PosItem has to track the .msh bytes written so far,
' because each .msx entry stores it as a record's start offset.
Imports System.IO
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config

Namespace Formats.MSH
Partial Public Class MyMIGtoMSH
    ''' <summary>
    ''' Shape codes, written as 4-byte integers at header offset 32 and at the start of each record.
    ''' Point3D and PolyLine3D share the value 9, so every test against PolyLine3D in the point
    ''' writers is also true for Point3D, and that test is what makes them add a Z coordinate.
    ''' </summary>
    Public Enum ShapesEnum As Integer
        Point3D = &H9
        PolyLine3D = &H9
        Point = &H1
        PolyLine = &H3
        Polygon = &H5
        Cercle = &H6
        Flux = &H7
    End Enum

    ''' <summary>
    ''' Attribute table written alongside the geometry: RempliTab adds one row per record, and
    ''' CloseFiles finalises it only when its IsSELRAZO argument is True.
    ''' </summary>
    Public TaSELRAZO As New SELRAZO.Data.MyTable()


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Does nothing when the file is missing, which leaves Shape and the folder and name unset.
    ''' Otherwise the folder and name are split from Path first, because ImportDonneesSELRAZO builds
    ''' its .selrazo path from them.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal ShapeType As ShapesEnum)

        If IO.File.Exists(Path) Then
            Shape = ShapeType
            SetNameEtPath(Path)
            ImportDonneesSELRAZO()
        End If
    End Sub
    ''' <summary>
    ''' Reads the .selrazo with the same folder and base name as the given path. Shapes other than
    ''' Point, Polygon and PolyLine import nothing.
    ''' </summary>
    Public Sub ImportDonneesSELRAZO()
        ' The polygon import takes no bounds because it computes them from the data itself; the
        ' point and network imports write their header from OBounds before reading any row.
        Select Case Shape
            Case ShapesEnum.Point
                ConvertPointMMT(mRep & mName & ".selrazo", OBounds)
            Case ShapesEnum.Polygon
                ConvertPolygoneMMT(mRep & mName & ".selrazo")
            Case ShapesEnum.PolyLine
                ConvertReseauMMT(mRep & mName & ".selrazo", OBounds)
        End Select
    End Sub
    ''' <summary>
    ''' Reads the whole table into memory before writing anything, because the header bounds come
    ''' from the collected polygons. Consecutive rows with the same ID form one polygon, and IDZONE
    ''' picks the part each vertex joins. Rows must be grouped by ID: the IDs A, A, B, A give three
    ''' polygons, with the last A written as a separate record.
    ''' </summary>
    Public Sub ConvertPolygoneMMT(ByVal Path As String)
        Dim TaMMT As New SELRAZO.Data.MyTable()
        ' For a table that fails the format check, a message box is shown and no output file is
        ' created or opened.
        If Not Carte.Base.MyFichier.IsFichierFondDeCarte(Path) Then
            MsgBox("La table Cynorel doit contenir les variables ID, X, Y, IDZONE." & vbCrLf & "Modifiez la table avec la fenêtre PGM et réessayez.", MsgBoxStyle.Exclamation, "Mauvais format")
            Exit Sub
        End If
        TaMMT.Fichier = Path
        Dim NumPoly As String
        Dim IdZone As String
        Dim IndID, IndIdZone, IndX, IndY As Short

        ' IndiceVar positions are used minus one as indexes into each zero-based row array
        ' returned by RecupLigneTexte.
        IndID = TaMMT.IndiceVar("ID")
        IndIdZone = TaMMT.IndiceVar("IDZONE")
        IndX = TaMMT.IndiceVar("X")
        IndY = TaMMT.IndiceVar("Y")

        Dim CMmt As New Carte.Base.MyCartes

        Dim PolyTmp As Carte.Base.MyCarte
        Dim IdPoly As String = ""

        For i As Integer = 1 To TaMMT.N

            Dim Buffer() As String = TaMMT.RecupLigneTexte(i)
            NumPoly = Buffer(IndID - 1)
            IdZone = Buffer(IndIdZone - 1)
            ' The text cell is converted to Double by Visual Basic's implicit conversion, which
            ' follows the current culture's number format; a non-numeric cell throws an
            ' InvalidCastException.
            Dim x As Double = Buffer(IndX - 1)
            Dim y As Double = Buffer(IndY - 1)


            ' Comparing each row's ID with the previous row's ID is what groups vertices: only a
            ' change of ID starts a new MyCarte.
            If IdPoly = NumPoly Then
                PolyTmp.mPts(IdZone).AddPoint(x, y, True)
            Else
                IdPoly = NumPoly
                PolyTmp = New Carte.Base.MyCarte()
                PolyTmp.ID = NumPoly
                PolyTmp.mPts(IdZone).AddPoint(x, y, True)
                ' The polygon is added to the collection at once; later rows with the same ID keep
                ' adding vertices to that same object through PolyTmp.
                CMmt.Add(PolyTmp, False)
            End If

        Next

        ' Bounds are taken from the collected polygons, and the vertical reflection uses that
        ' rectangle as its reference area, so the polygons are mirrored before the header and
        ' records are written.
        Dim RF As MyRectangleF = CMmt.SetOrigineBounds()
        CMmt.RotateSansRedraw(Fonctions.TypeRotation.ReflectionVerticale, RF.X, RF.Y, RF.Width, RF.Height)
        CMmt.ConstruitIDIndex()
        ' The one-argument SetHEADERS opens the version-suffixed output files and writes the
        ' header with RF as bounds.
        SetHEADERS(RF)
        For Each CarteTmp As Carte.Base.MyCarte In CMmt
            SetPolygoneToMSH(CarteTmp)
        Next
        CMmt.Dispose()
        TaMMT.CloseTable()
        ' Both flags are True here: the attribute table is finalised and the success messages are
        ' logged.
        CloseFiles(True, True)
    End Sub
    ''' <summary>
    ''' Streams networks. The header is written first from the given bounds, then each network is
    ''' written as soon as a row with a different ID appears, so only one network is held at a time.
    ''' Y is negated on reading, where the polygon import mirrors with a reflection instead.
    ''' </summary>
    Public Sub ConvertReseauMMT(ByVal Path As String, ByVal OrigineBounds As MyRectangleF)
        Dim TaRMmt As New SELRAZO.Data.MyTable()
        If Not Carte.Base.MyFichier.IsFichierFondDeCarte(Path) Then
            MsgBox("La table Cynorel doit contenir les variables ID, X, Y, IDZONE." & vbCrLf & "Modifiez la table avec la fenêtre PGM et réessayez.", MsgBoxStyle.Exclamation, "Mauvais format")
            Exit Sub
        End If
        SetHEADERS(OrigineBounds)
        TaRMmt.Fichier = Path

        Dim NumReseau As String
        Dim IdZone As String
        Dim IndID, IndIdZone, IndX, IndY As Short

        IndID = TaRMmt.IndiceVar("ID")
        IndIdZone = TaRMmt.IndiceVar("IDZONE")
        IndX = TaRMmt.IndiceVar("X")
        IndY = TaRMmt.IndiceVar("Y")


        Dim ReseauTmp As Carte.Couches.Reseaux.MyReseau

        Dim IdReseau As String = ""

        For i As Integer = 1 To TaRMmt.N

            Dim Buffer() As String = TaRMmt.RecupLigneTexte(i)
            NumReseau = Buffer(IndID - 1)
            IdZone = Buffer(IndIdZone - 1)
            Dim x As Double = Buffer(IndX - 1)
            Dim y As Double = Buffer(IndY - 1)

            ' Rows of the current network add to the part named by IDZONE; a new network creates
            ' its first part through mPts.Add before adding the vertex.
            If IdReseau = NumReseau Then
                ReseauTmp.mPts(IdZone).AddPoint(x, -y, True)
            Else
                ' The finished network is flushed before switching to the new ID; on the first row
                ' there is no network yet, so nothing is written.
                If ReseauTmp IsNot Nothing Then
                    SetReseauToMSH(ReseauTmp)
                End If
                IdReseau = NumReseau
                ReseauTmp = New Carte.Couches.Reseaux.MyReseau
                ReseauTmp.ID = NumReseau
                ReseauTmp.mPts.Add(False, True, IdZone).AddPoint(x, -y, True)

            End If

        Next

        ' The last network is never followed by a change of ID, so it is written here. An empty
        ' table leaves only the header in the .msh.
        If ReseauTmp IsNot Nothing Then
            SetReseauToMSH(ReseauTmp)
        End If

        TaRMmt.CloseTable()
        CloseFiles(True, True)
    End Sub
    ''' <summary>
    ''' Each row becomes its own point record, with no grouping, so repeated IDs give repeated
    ''' points. Y is kept as read, unlike in the network import.
    ''' </summary>
    Public Sub ConvertPointMMT(ByVal Path As String, ByVal OrigineBounds As MyRectangleF)
        Dim TaPMmt As New SELRAZO.Data.MyTable()
        ' Points need only the ID, X and Y columns, so a different format check is used than for
        ' polygons and networks.
        If Not Carte.Base.MyFichier.IsFichierDePoint(Path) Then
            MsgBox("La table Cynorel doit contenir les variables ID, X, Y." & vbCrLf & "Modifiez la table avec la fenêtre PGM et réessayez.", MsgBoxStyle.Exclamation, "Mauvais format")
            Exit Sub
        End If
        SetHEADERS(OrigineBounds)
        TaPMmt.Fichier = Path

        Dim NumPoint As String
        Dim IndID, IndX, IndY As Short

        IndID = TaPMmt.IndiceVar("ID")
        IndX = TaPMmt.IndiceVar("X")
        IndY = TaPMmt.IndiceVar("Y")


        Dim PointTmp As Carte.Couches.Points.MyVille

        Dim IdPoint As String = ""

        For i As Integer = 1 To TaPMmt.N

            Dim Buffer() As String = TaPMmt.RecupLigneTexte(i)
            NumPoint = Buffer(IndID - 1)
            Dim x As Double = Buffer(IndX - 1)
            Dim y As Double = Buffer(IndY - 1)
            PointTmp = New Carte.Couches.Points.MyVille
            PointTmp.ID = NumPoint
            PointTmp.Coord = New MyTriPoint(x, y)

            ' Written immediately after the row is read, so attribute row i of the output table
            ' pairs with point record i of the .msh.
            SetPointToMSH(PointTmp)

        Next

        TaPMmt.CloseTable()
        CloseFiles(True, True)
    End Sub
    ''' <summary>
    ''' Opens both outputs and the attribute table, declares the ID column, and writes the fixed
    ''' 100-byte .msh header. It must run before any Set...ToMSH call, because those write through
    ''' FWMSH, FWMSX and Vars(0).
    ''' </summary>
    Private Sub SetHEADERS(ByVal OrigineBounds As MyRectangleF)

        ' Output names carry the configured version as a suffix, so they never match the source
        ' .selrazo read by the import. FileMode.Create overwrites earlier exports.
        FSMSH = New FileStream(mRep & mName & "_" & Déclarations.CONFIG.General.Version.ToString & ".msh", FileMode.Create, FileAccess.Write)
        FSMSX = New FileStream(mRep & mName & "_" & Déclarations.CONFIG.General.Version.ToString & ".msx", FileMode.Create, FileAccess.Write)
        TaSELRAZO.NouveauFichier = mRep & mName & "_" & Déclarations.CONFIG.General.Version.ToString & ".selrazo"
        Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)

        FWMSH = New BinaryWriter(FSMSH)
        FWMSX = New BinaryWriter(FSMSX)
        ' Header layout: the version bytes start at offset 0, the shape code sits at 32, and the
        ' four bounds sit at 36, 44, 52 and 60 (see SetBoundsHeader). All other bytes stay zero.
        Dim buffer(99) As Byte

        Dim T() As Byte = System.BitConverter.GetBytes(Déclarations.CONFIG.General.Version)
        'buffer[0]  1er octet 
        SetByte(buffer, 0 + 0, T)
        'buffer[32]  32ème octet 
        T = System.BitConverter.GetBytes(Shape)
        SetByte(buffer, 32 + 0, T)

        SetBoundsHeader(buffer, OrigineBounds)

        FWMSH.Write(buffer)
        ' The first record starts right after the 100-byte header, so the first .msx entry points
        ' at offset 100.
        PosItem = 100
    End Sub
    ''' <summary>
    ''' Record layout: the shape code (4 bytes), 32 part-flag bytes, the part count, the total
    ''' vertex count, one start offset per part, then X and Y for each vertex. Example with parts of
    ''' 4 and 5 vertices: counts 2 and 9, offsets 0 and 4, then 18 coordinates.
    ''' </summary>
    Private Sub SetPolygoneToMSH(ByVal C As Carte.Base.MyCarte)
        Vars(0).Valeur = C.ID
        ' Vars(0) is the ID column. One attribute row is written per record, before the geometry,
        ' so row N of the .selrazo matches record N of the .msh.
        TaSELRAZO.RempliTab(Vars, False)

        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        Dim buffer(31) As Byte
        ' One flag byte per part, set to 1 for an excluded part, for the first 32 parts only. With
        ' no parts the loop runs zero times and every flag stays 0.
        For i As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
            If C.mPts(i).IsExclude Then
                buffer(i) = 1
            Else
                buffer(i) = 0
            End If
        Next
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        ' The total vertex count has to come before the offsets, so a first pass only sums the
        ' part lengths.
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        ' Second pass: each part's offset is the number of vertices in the parts before it,
        ' counted in vertices, not bytes.
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next

        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).X))
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Y))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        ' Each .msx entry pairs the record number with the byte offset where the record starts in
        ' the .msh. It is written before PosItem moves past this record.
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        ' Advances by the bytes just written when each coordinate is an 8-byte value: 4+32+4+4 =
        ' 44, plus 4 per part offset, plus 16 per vertex. For 2 parts and 9 vertices this gives
        ' 44+8+144 = 196, so the next record starts 196 bytes later.
        PosItem += 44 + 4 * C.mPts.Count + 16 * Pos
    End Sub
    ''' <summary>
    ''' Same layout as the polygon record, but the 32 flag bytes are all zero and the rings are
    ''' written as stored. With PolyLine3D a Z follows each X and Y, which makes 24 bytes per
    ''' vertex.
    ''' </summary>
    Private Sub SetReseauToMSH(ByVal C As Carte.Couches.Reseaux.MyReseau)
        Vars(0).Valeur = C.ID
        TaSELRAZO.RempliTab(Vars, False)

        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        Dim buffer(31) As Byte
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).X))
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Y))
                If Shape = ShapesEnum.PolyLine3D Then FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Z))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        If Shape = ShapesEnum.PolyLine3D Then
            ' 3D example: 1 part with 3 vertices gives 44+4+72 = 120 bytes.
            PosItem += 44 + (4 * C.mPts.Count) + (24 * Pos)
        Else
            PosItem += 44 + (4 * C.mPts.Count) + (16 * Pos)
        End If
    End Sub
    ''' <summary>
    ''' Point records have no part header: the shape code, then X and Y, plus Z when Shape is 9.
    ''' That gives 20 or 28 bytes, the amount PosItem advances below.
    ''' </summary>
    Private Sub SetPointToMSH(ByVal C As Carte.Couches.Points.MyVille)
        Vars(0).Valeur = C.ID
        TaSELRAZO.RempliTab(Vars, False)

        FWMSH.Write(System.BitConverter.GetBytes(Shape))

        FWMSH.Write(System.BitConverter.GetBytes(C.Coord.X))
        FWMSH.Write(System.BitConverter.GetBytes(C.Coord.Y))
        If Shape = ShapesEnum.PolyLine3D Then FWMSH.Write(System.BitConverter.GetBytes(C.Coord.Z))

        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        If Shape = ShapesEnum.PolyLine3D Then
            PosItem += 28 'points3D taille=28 octets
        Else
            PosItem += 20 'points2d taille=20 octets
        End If
    End Sub
    ''' <summary>
    ''' Copies Left, Top, Right and Bottom into slots that start at offsets 36, 44, 52 and 60, eight
    ''' bytes apart, inside the 100-byte header buffer.
    ''' </summary>
    Private Sub SetBoundsHeader(ByRef B() As Byte, ByVal OrigineBounds As MyRectangleF)
        Dim T() As Byte = System.BitConverter.GetBytes(OrigineBounds.Left)
        For i As Integer = 0 To T.Length - 1
            B(36 + i) = T(i)
        Next
        T = System.BitConverter.GetBytes(OrigineBounds.Top)
        For i As Integer = 0 To T.Length - 1
            B(44 + i) = T(i)
        Next
        T = System.BitConverter.GetBytes(OrigineBounds.Right)
        For i As Integer = 0 To T.Length - 1
            B(52 + i) = T(i)
        Next
        T = System.BitConverter.GetBytes(OrigineBounds.Bottom)
        For i As Integer = 0 To T.Length - 1
            B(60 + i) = T(i)
        Next
    End Sub
    ''' <summary>
    ''' Copies all of T into B starting at Index. B must have room for Index + T.Length bytes, or an
    ''' IndexOutOfRangeException is thrown.
    ''' </summary>
    Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
        For i As Integer = Index To Index + (T.Length - 1)
            B(i) = T(i - Index)
        Next
    End Sub

#Region "Import des fichiers SHP"
    ''' <summary>
    ''' Variant used by the shapefile import. The output names carry no version suffix, the caller's
    ''' Vars become the attribute columns, and SetBoundsHeader is not called, so header bytes 36 to
    ''' 67 stay zero. The Shape parameter hides the field: Me.Shape stores it, and the later
    ''' GetBytes(Shape) reads the parameter, which holds the same value.
    ''' </summary>
    Friend Sub SetHEADERSFromSHP(ByVal Rep As String, ByVal Name As String, ByVal Vars As SELRAZO.Parseur.MyVariables, ByVal Shape As ShapesEnum)
        Me.Shape = Shape
        FSMSH = New FileStream(Rep & Name & ".msh", FileMode.Create, FileAccess.Write)
        FSMSX = New FileStream(Rep & Name & ".msx", FileMode.Create, FileAccess.Write)
        TaSELRAZO.NouveauFichier = Rep & Name & ".selrazo"
        Me.Vars = Vars

        FWMSH = New BinaryWriter(FSMSH)
        FWMSX = New BinaryWriter(FSMSX)
        Dim buffer(99) As Byte

        Dim T() As Byte = System.BitConverter.GetBytes(Déclarations.CONFIG.General.Version)
        'buffer[0]  1er octet 
        SetByte(buffer, 0 + 0, T)
        'buffer[32]  32ème octet 
        T = System.BitConverter.GetBytes(Shape)
        SetByte(buffer, 32 + 0, T)

        FWMSH.Write(buffer)
        PosItem = 100
    End Sub
    ''' <summary>
    ''' Writes the attribute row from the Vars passed in, as they stand, instead of setting an ID.
    ''' The geometry layout and offset arithmetic match SetPolygoneToMSH, and rings keep their
    ''' stored orientation.
    ''' </summary>
    Private Sub SetPolygoneToMSHFromSHP(ByVal C As Carte.Base.MyCarte, ByVal Vars As MyVariables)
        TaSELRAZO.RempliTab(Vars, False)


        FWMSH.Write(System.BitConverter.GetBytes(Shape))

        Dim buffer(31) As Byte
        For i As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
            If C.mPts(i).IsExclude Then
                buffer(i) = 1
            Else
                buffer(i) = 0
            End If
        Next
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        Dim Xtmp As Double
        Dim Ytmp As Double
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                'Uniquement pour le SHP
                Xtmp = C.mPts(i).mOp(j).X
                Ytmp = C.mPts(i).mOp(j).Y
                FWMSH.Write(System.BitConverter.GetBytes(Xtmp))
                FWMSH.Write(System.BitConverter.GetBytes(Ytmp))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        PosItem += 44 + 4 * C.mPts.Count + 16 * Pos
    End Sub
    ''' <summary>
    ''' Z is read for every vertex but written only for shape 9, and the offset step grows from 16
    ''' to 24 bytes per vertex to match.
    ''' </summary>
    Private Sub SetReseauToMSHFromSHP(ByVal C As Carte.Couches.Reseaux.MyReseau, ByVal Vars As MyVariables)
        TaSELRAZO.RempliTab(Vars, False)
        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        Dim buffer(31) As Byte
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        Dim Xtmp As Double
        Dim Ytmp As Double
        Dim Ztmp As Double
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                Xtmp = C.mPts(i).mOp(j).X
                Ytmp = C.mPts(i).mOp(j).Y
                Ztmp = C.mPts(i).mOp(j).Z
                FWMSH.Write(System.BitConverter.GetBytes(Xtmp))
                FWMSH.Write(System.BitConverter.GetBytes(Ytmp))
                If Shape = ShapesEnum.PolyLine3D Then
                    FWMSH.Write(System.BitConverter.GetBytes(Ztmp))
                End If
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        If Shape = ShapesEnum.PolyLine3D Then
            PosItem += 44 + (4 * C.mPts.Count) + (24 * Pos)
        Else
            PosItem += 44 + (4 * C.mPts.Count) + (16 * Pos)
        End If
    End Sub
    ''' <summary>
    ''' Ztmp stays 0 unless Shape is 9, and it is written only in that case, keeping the record at
    ''' 20 or 28 bytes.
    ''' </summary>
    Private Sub SetPointToMSHFromSHP(ByVal C As Carte.Couches.Points.MyVille, ByVal Vars As MyVariables)
        TaSELRAZO.RempliTab(Vars, False)

        FWMSH.Write(System.BitConverter.GetBytes(Shape))

        Dim Xtmp As Double
        Dim Ytmp As Double
        Dim Ztmp As Double = 0
        Xtmp = C.Coord.X
        Ytmp = C.Coord.Y
        If Shape = ShapesEnum.PolyLine3D Then Ztmp = C.Coord.Z

        FWMSH.Write(System.BitConverter.GetBytes(Xtmp))
        FWMSH.Write(System.BitConverter.GetBytes(Ytmp))
        If Shape = ShapesEnum.PolyLine3D Then FWMSH.Write(System.BitConverter.GetBytes(Ztmp))

        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        If Shape = ShapesEnum.PolyLine3D Then
            PosItem += 28 'points3D taille=28 octets
        Else
            PosItem += 20 'points2d taille=20 octets
        End If
    End Sub

    ''' <summary>
    ''' Same layout as the one-argument writer, but the attribute row is optional and each ring's
    ''' orientation is checked just before its vertices are written.
    ''' </summary>
    Private Sub SetPolygoneToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
        If IsSELRAZO Then
            Vars(0).Valeur = C.ID
            TaSELRAZO.RempliTab(Vars, False)
        End If

        FWMSH.Write(System.BitConverter.GetBytes(Shape))

        Dim buffer(31) As Byte
        For i As Integer = 0 To Math.Min(31, C.mPts.Count - 1)
            If C.mPts(i).IsExclude Then
                buffer(i) = 1
            Else
                buffer(i) = 0
            End If
        Next
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        For i As Integer = 0 To C.mPts.Count - 1
            ' Only rings for which IsOrientedClockwise returns False go through Reverse. The order
            ' of the vertices changes but not their number, so the counts and offsets already
            ' written still hold.
            Dim O As Boolean = C.mPts(i).mOp.IsOrientedClockwise()
            If Not O Then
                C.mPts(i).mOp.Reverse()
            End If
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).X))
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Y))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        PosItem += 44 + 4 * C.mPts.Count + 16 * Pos
    End Sub
    ''' <summary>
    ''' MyCarte version of the network writer, used by the Save dispatcher for PolyLine and
    ''' PolyLine3D. The attribute row is added only when IsSELRAZO is True.
    ''' </summary>
    Private Sub SetReseauToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
        If IsSELRAZO Then
            Vars(0).Valeur = C.ID
            TaSELRAZO.RempliTab(Vars, False)
        End If

        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        Dim buffer(31) As Byte
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).X))
                FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Y))
                If Shape = ShapesEnum.PolyLine3D Then FWMSH.Write(System.BitConverter.GetBytes(C.mPts(i).mOp(j).Z))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        If Shape = ShapesEnum.PolyLine3D Then
            PosItem += 44 + (4 * C.mPts.Count) + (24 * Pos)
        Else
            PosItem += 44 + (4 * C.mPts.Count) + (16 * Pos)
        End If
    End Sub
    Private Sub SetPointToMSH(ByVal C As Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
        ' Writes one 20-byte 2D point record per vertex across all parts; CDbl makes each
        ' coordinate an 8-byte double. No attribute row is added, even when IsSELRAZO is True.
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                FWMSH.Write(System.BitConverter.GetBytes(Shape))

                FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(i).mOp(j).X)))
                FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(i).mOp(j).Y)))


                ' Insertion du contenu de la table MITAB.
                FWMSX.Write(System.BitConverter.GetBytes(NumItem))
                FWMSX.Write(System.BitConverter.GetBytes(PosItem))
                NumItem += 1
                PosItem += 20 'points2d taille=20 octets
            Next

        Next
    End Sub
    ''' <summary>
    ''' A circle is stored as its two box corners, taken from the first two vertices of part 0: the
    ''' shape code plus four doubles, 4+32 = 36 bytes. C needs at least one part with two vertices,
    ''' which is what the circle Save paths build.
    ''' </summary>
    Private Sub SetCercleToMSH(ByVal C As SELRAZO.Carte.Base.MyCarte, ByVal IsSELRAZO As Boolean)
        If IsSELRAZO Then
            Vars(0).Valeur = C.ID
            TaSELRAZO.RempliTab(Vars, False)
        End If
        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(0).mOp(0).X)))
        FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(0).mOp(0).Y)))
        FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(0).mOp(1).X)))
        FWMSH.Write(System.BitConverter.GetBytes(CDbl(C.mPts(0).mOp(1).Y)))
        NumItem += 1
        PosItem += 36
    End Sub
    ''' <summary>
    ''' A flow path is written like a 2D polyline record: zero flag bytes, one offset per part, and
    ''' X and Y for each vertex.
    ''' </summary>
    Private Sub SetFluToMSH(ByVal C As SELRAZO.Carte.Base.MyCarte, ByVal OrigineBounds As MyRectangleF, ByVal CBounds As MyRectangleF, ByVal IsSELRAZO As Boolean)
        If IsSELRAZO Then
            Vars(0).Valeur = C.ID
            TaSELRAZO.RempliTab(Vars, False)
        End If
        FWMSH.Write(System.BitConverter.GetBytes(Shape))
        Dim buffer(31) As Byte
        FWMSH.Write(buffer)
        FWMSH.Write(System.BitConverter.GetBytes(C.mPts.Count))
        Dim Pos As Integer = 0
        For i As Integer = 0 To C.mPts.Count - 1
            Pos += C.mPts(i).mOp.Length
        Next

        FWMSH.Write(System.BitConverter.GetBytes(Pos))
        Pos = 0
        For i As Integer = 0 To C.mPts.Count - 1
            FWMSH.Write(System.BitConverter.GetBytes(Pos))
            Pos += C.mPts(i).mOp.Length
        Next
        For i As Integer = 0 To C.mPts.Count - 1
            For j As Integer = 0 To C.mPts(i).mOp.Length - 1
                Dim X As Double = C.mPts(i).mOp(j).X
                Dim Y As Double = C.mPts(i).mOp(j).Y
                FWMSH.Write(System.BitConverter.GetBytes(X))
                FWMSH.Write(System.BitConverter.GetBytes(Y))
            Next
        Next
        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        PosItem += 44 + 4 * C.mPts.Count + 16 * Pos
    End Sub
#End Region
    ''' <summary>
    ''' Finalises the attribute table only when IsSELRAZO is True (RempliFin before CloseTable),
    ''' then closes the writers and streams. The null checks let it run when no output was opened.
    ''' BinaryWriter.Close also closes its underlying stream, so the later stream Close has nothing
    ''' left to release.
    ''' </summary>
    Friend Sub CloseFiles(ByVal Msg As Boolean, ByVal IsSELRAZO As Boolean)
        If IsSELRAZO Then
            TaSELRAZO.RempliFin()
            TaSELRAZO.CloseTable()
        End If

        If FWMSH IsNot Nothing Then FWMSH.Close()
        If FSMSH IsNot Nothing Then FSMSH.Close()
        If FWMSX IsNot Nothing Then FWMSX.Close()
        If FSMSX IsNot Nothing Then FSMSX.Close()

        If Msg Then
            onInfolog("NOTE:" & vbTab & "La cynoreln du fichiers " & mRep & mName & ".selrazo s'est déroulée avec succès.")
            onInfolog("NOTE:" & vbTab & "Création des fichiers:")
            onInfolog("NOTE:" & vbTab & vbTab & mRep & mName & "_" & Déclarations.CONFIG.General.Version.ToString & ".msh, .msx et .selrazo")
            onInfolog("NOTE:" & vbTab & "Création des fichiers:")
            onInfolog("")
            onInfolog("Le fichier à ouvrir est désormais celui comportant l'extension .msh")
        End If
    End Sub
    ''' <summary>
    ''' Writes one file set per group. The group key is appended to Path with no separator, so Path
    ''' ...\carte with key A gives ...\carteA. Nothing is written when Path's folder does not exist,
    ''' and each group gets an ID-only attribute table.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal GRPolygones As SELRAZO.Carte.Couches.Polygones.MyGroupesPolygones, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF)
        Shape = ShapesEnum.Polygon
        SetNameEtPath(Path)
        If IO.Directory.Exists(mRep) Then
            Dim Ps As Carte.Couches.Polygones.MyPolygones

            For Each de As DictionaryEntry In GRPolygones
                Ps = CType(de.Value, Carte.Couches.Polygones.MyPolygones)
                Dim Pathtmp As String = Path
                Pathtmp = Pathtmp & de.Key
                Save(Pathtmp, Ps, ProjCarte, OrigineBounds, True, False)
                onInfolog("NOTE:" & vbTab & "Export du groupe de polygônes " & de.Key)
                onInfolog("NOTE:" & vbTab & "dans les fichiers " & Pathtmp & " .msh, .msx et .selrazo")
                onInfolog("")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same per-group scheme as the polygon overload, with each group passed to the circle Save.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal GRCercles As SELRAZO.Carte.Couches.Cercles.MyGroupesCercles, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF)
        Shape = ShapesEnum.Cercle
        SetNameEtPath(Path)
        If IO.Directory.Exists(mRep) Then
            Dim Ps As Carte.Couches.Cercles.MyCercles

            For Each de As DictionaryEntry In GRCercles
                Ps = CType(de.Value, Carte.Couches.Cercles.MyCercles)
                Dim Pathtmp As String = Path
                Pathtmp = Pathtmp & de.Key
                Save(Pathtmp, Ps, ProjCarte, OrigineBounds, True, False)
                onInfolog("NOTE:" & vbTab & "Export du groupe de Cercles " & de.Key)
                onInfolog("NOTE:" & vbTab & "dans les fichiers " & Pathtmp & " .msh, .msx et .selrazo")
                onInfolog("")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same per-group scheme, with each network group passed to the network Save, which picks
    ''' PolyLine3D for 3D groups.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal GRReseaux As SELRAZO.Carte.Couches.Reseaux.MyGroupesReseaux, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF)
        Shape = ShapesEnum.PolyLine
        SetNameEtPath(Path)
        If IO.Directory.Exists(mRep) Then
            Dim Rs As Carte.Couches.Reseaux.MyReseaux

            For Each de As DictionaryEntry In GRReseaux
                Rs = CType(de.Value, Carte.Couches.Reseaux.MyReseaux)
                Dim Pathtmp As String = Path
                Pathtmp = Pathtmp & de.Key
                Save(Pathtmp, Rs, ProjCarte, OrigineBounds, True, False)
                onInfolog("NOTE:" & vbTab & "Export du groupe de réseaux " & de.Key)
                onInfolog("NOTE:" & vbTab & "dans les fichiers " & Pathtmp & " .msh, .msx et .selrazo")
                onInfolog("")
            Next
        End If
    End Sub
    ''' <summary>
    ''' The Shape set here is replaced by Flux inside the per-group Save.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal GRFlux As SELRAZO.Carte.Couches.Flux.MyGroupesFlux, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF)
        Shape = ShapesEnum.PolyLine
        SetNameEtPath(Path)
        If IO.Directory.Exists(mRep) Then
            Dim Fs As Carte.Couches.Flux.MyFlux

            For Each de As DictionaryEntry In GRFlux
                Fs = CType(de.Value, Carte.Couches.Flux.MyFlux)
                Dim Pathtmp As String = Path
                Pathtmp = Pathtmp & de.Key
                Save(Pathtmp, Fs, ProjCarte, OrigineBounds, True, False)
                onInfolog("NOTE:" & vbTab & "Export du groupe de flux " & de.Key)
                onInfolog("NOTE:" & vbTab & "dans les fichiers " & Pathtmp & " .msh, .msx et .selrazo")
                onInfolog("")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Each group goes to a five-argument Save with IsSelrazo True; only the folder check and the
    ''' logging are done here.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal GRPoints As SELRAZO.Carte.Couches.Points.MyGroupesVilles, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF)
        Shape = ShapesEnum.Point
        SetNameEtPath(Path)
        If IO.Directory.Exists(mRep) Then
            Dim Fs As Carte.Couches.Points.MyVilles

            For Each de As DictionaryEntry In GRPoints
                Fs = CType(de.Value, Carte.Couches.Points.MyVilles)
                Dim Pathtmp As String = Path
                Pathtmp = Pathtmp & de.Key
                Save(Pathtmp, Fs, ProjCarte, OrigineBounds, True)
                onInfolog("NOTE:" & vbTab & "Export du groupe de points " & de.Key)
                onInfolog("NOTE:" & vbTab & "dans les fichiers " & Pathtmp & " .msh, .msx et .selrazo")
                onInfolog("")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes polygons without attribute rows. The counters are reset so numbering restarts at 1
    ''' and the first offset is 100, and CloseFiles is told not to finalise a table.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.MyCartes)
        Index = 0
        Shape = ShapesEnum.Polygon
        NumItem = 1
        PosItem = 100
        Dim IsSelrazo As Boolean = False
        SetNameEtPath(Path)
        SetHEADERS(mRep, mName, Cs.mBack.Back, Cs.mBack.Bord, Cs.OrigineBounds, Cs.mProjection, Vars, IsSelrazo)
        For Each C As Carte.Base.MyCarte In Cs
            SetPolygoneToMSH(C, IsSelrazo)
        Next
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' With TaNewOrder, records follow the table's row order and its _ORDER_ positions; without it,
    ''' they follow the collection order.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.MyCartes, ByVal TaNewOrder As SELRAZO.Data.MyTable)
        Index = 0
        Shape = ShapesEnum.Polygon
        NumItem = 1
        PosItem = 100
        Dim IsSelrazo As Boolean = False
        SetNameEtPath(Path)
        SetHEADERS(mRep, mName, Cs.mBack.Back, Cs.mBack.Bord, Cs.OrigineBounds, Cs.mProjection, Vars, IsSelrazo)
        Cs.OpenPTS()
        If (TaNewOrder IsNot Nothing) Then


            Dim IndexOrder As Integer
            Dim CstrI As Integer
            Dim RStr() As String

            Dim C As Carte.Base.MyCarte

            ' For each row, _ORDER_ gives the position of the polygon in the source file. When
            ' IndiceVariable does not return a value above 0, the row number itself is used.
            IndexOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")

            For strI As Integer = 1 To TaNewOrder.N

                RStr = TaNewOrder.RecupLigneTexte(strI)

                CstrI = strI
                ' A cell that fails to parse leaves CstrI at 0, TryParse's failure value, and the
                ' row is skipped; 0 and negative values are skipped too. Example: row 3 with
                ' _ORDER_ 7 writes the polygon at file position 7 as the third record.
                If IndexOrder > 0 Then Integer.TryParse(RStr(IndexOrder), CstrI)
                If CstrI > 0 Then
                    C = CType(Cs.ItemByPositionDansFichier(CstrI), Carte.Base.MyCarte)
                    C.OpenPTS()
                    SetPolygoneToMSH(C, IsSelrazo)
                End If
            Next


            ' The order table is closed once all its rows are read; the other branch has no table
            ' to close.
            TaNewOrder.CloseTable()
        Else
            For Each C As Carte.Base.MyCarte In Cs
                C.OpenPTS()
                SetPolygoneToMSH(C, IsSelrazo)
            Next
        End If
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Collects networks in _ORDER_ order into a temporary MyCartes, with cloned parts and the
    ''' network line style as Bord, then writes them through the dispatcher as PolyLine with no
    ''' attribute rows. TaNewOrder is read without a null check, so it must be set.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Rs As SELRAZO.Carte.Couches.Reseaux.MyReseaux, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As SELRAZO.Data.MyTable)
        Dim Crtmp As New Carte.Base.MyCartes
        Dim RSOBounds As MyRectangleF = OrigineBounds

        Crtmp.mBack.Bord = Rs.Trait
        Rs.OpenPTS()

        Dim IndexOrder As Integer
        Dim CstrI As Integer
        Dim RStr() As String

        Dim Ct As Carte.Base.MyCarte
        Dim Calc As Carte.couches.reseaux.myReseau

        IndexOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")

        For strI As Integer = 1 To TaNewOrder.N

            RStr = TaNewOrder.RecupLigneTexte(strI)

            CstrI = strI
            If IndexOrder > 0 Then Integer.TryParse(RStr(IndexOrder), CstrI)
            If CstrI > 0 Then
                Calc = CType(Rs.ItemByPositionDansFichier(CstrI), Carte.Couches.Reseaux.MyReseau)
                Ct = New Carte.Base.MyCarte
                Ct.ID = Calc.ID
                Calc.OpenPTS()
                Ct.mPts = Calc.mPts.Clone
                Crtmp.Add(Ct, False)

            End If

        Next
        TaNewOrder.CloseTable()

        Dim CurrentOrigineBounds As MyRectangleF = Crtmp.SetOrigineBounds()
        Save(Path, Crtmp, CurrentOrigineBounds, ShapesEnum.PolyLine, False)

        Crtmp.Dispose()
        CloseFiles(False, False)
    End Sub
    ''' <summary>
    ''' A flow with no stored path is written as a straight two-vertex line from its origin to its
    ''' destination, in _ORDER_ order.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Fs As SELRAZO.Carte.Couches.Flux.MyFlux, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As SELRAZO.Data.MyTable)
        Dim Crtmp As New Carte.Base.MyCartes
        Dim RSOBounds As MyRectangleF = OrigineBounds

        Crtmp.mBack = Fs.mBack

        Dim IndexOrder As Integer
        Dim CstrI As Integer
        Dim RStr() As String

        IndexOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")

        For strI As Integer = 1 To TaNewOrder.N

            RStr = TaNewOrder.RecupLigneTexte(strI)

            CstrI = strI
            If IndexOrder > 0 Then Integer.TryParse(RStr(IndexOrder), CstrI)
            If CstrI > 0 Then
                Dim Flu As Carte.Couches.Flux.MyFlu = CType(Fs.ItemByPositionDansFichier(CstrI), Carte.Couches.Flux.MyFlu)
                Dim PtsC As MyTriPointArray
                If Flu.PtsChemin IsNot Nothing Then
                    PtsC = Flu.PtsChemin
                Else
                    PtsC = New SELRAZO.Parseur.GeoProjections.MyTriPointArray
                    PtsC.Add(Flu.GetPtOri)
                    PtsC.Add(Flu.GetPtDest)
                End If
                If PtsC IsNot Nothing Then
                    Dim Ct As New Carte.Base.MyCarte
                    Ct.ID = Flu.ID
                    Dim Pt As New Carte.Base.MyPoint
                    Pt.mOp = PtsC
                    Ct.mPts.Add(Pt)
                    Crtmp.Add(Ct, False)
                End If
            End If
        Next
        TaNewOrder.CloseTable()

        Dim CurrentOrigineBounds As MyRectangleF = Crtmp.SetOrigineBounds()
        Save(Path, Crtmp, CurrentOrigineBounds, ShapesEnum.Flux, False)

        Crtmp.Dispose()
        CloseFiles(False, False)
    End Sub
    ''' <summary>
    ''' Same _ORDER_ scheme as the network overload; parts are taken through Clone after OpenPTS on
    ''' each polygon, and the records are written as Polygon.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As SELRAZO.Data.MyTable)
        Dim Crtmp As New Carte.Base.MyCartes
        Dim RSOBounds As MyRectangleF = OrigineBounds

        Crtmp.mBack = Ps.mBack
        Ps.OpenPTS()

        Dim IndexOrder As Integer
        Dim CstrI As Integer
        Dim RStr() As String
        IndexOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")

        For strI As Integer = 1 To TaNewOrder.N

            RStr = TaNewOrder.RecupLigneTexte(strI)

            CstrI = strI
            If IndexOrder > 0 Then Integer.TryParse(RStr(IndexOrder), CstrI)
            If CstrI > 0 Then
                Dim Ct As New Carte.Base.MyCarte()
                Dim Calc As Carte.Couches.Polygones.MyPolygone = CType(Ps.ItemByPositionDansFichier(CstrI), Carte.Couches.Polygones.MyPolygone)
                Ct.ID = Calc.ID
                Calc.OpenPTS()
                Ct.mPts = Calc.mPts.Clone
                Crtmp.Add(Ct, False)
            End If
        Next
        TaNewOrder.CloseTable()

        Dim CurrentOrigineBounds As MyRectangleF = Crtmp.SetOrigineBounds()
        Save(Path, Crtmp, CurrentOrigineBounds, ShapesEnum.Polygon, False)
        Crtmp.Dispose()
        CloseFiles(False, False)
    End Sub
    ''' <summary>
    ''' Each circle becomes a one-part, two-vertex carte whose vertices are the corners of its
    ''' bounding square: centre (10, 20) with radius 5 gives (5, 15) and (15, 25). These records are
    ''' written with the Polygon shape code, not Cercle.
    ''' </summary>
    Public Sub SaveSansSELRAZO(ByVal Path As String, ByVal Cers As SELRAZO.Carte.Couches.Cercles.MyCercles, ByVal OrigineBounds As MyRectangleF, ByVal TaNewOrder As SELRAZO.Data.MyTable)
        Dim Crtmp As New Carte.Base.MyCartes
        Dim RSOBounds As MyRectangleF = OrigineBounds

        Crtmp.mBack = Cers.mBack

        Dim IndexOrder As Integer
        Dim CstrI As Integer
        Dim RStr() As String
        IndexOrder = TaNewOrder.VariablesAttributs.IndiceVariable("_ORDER_")

        For strI As Integer = 1 To TaNewOrder.N

            RStr = TaNewOrder.RecupLigneTexte(strI)

            CstrI = strI
            If IndexOrder > 0 Then Integer.TryParse(RStr(IndexOrder), CstrI)
            If CstrI > 0 Then
                Dim Calc As Carte.Couches.Cercles.MyCercle = CType(Cers.ItemByPositionDansFichier(CstrI), Carte.Couches.Cercles.MyCercle)
                Dim Pt As New MyTriPointArray
                Dim Pttmp As MyTriPoint = Calc.Coord
                Dim p As Double = Calc.Rayon
                Pt.Add(New MyTriPoint(Pttmp.X - p, Pttmp.Y - p))
                Pt.Add(New MyTriPoint(Pttmp.X + p, Pttmp.Y + p))
                Dim Ct As New Carte.Base.MyCarte()
                Ct.ID = Calc.ID
                Dim Point As New Carte.Base.MyPoint
                Point.mOp = Pt
                Ct.mPts.Add(Point)
                Crtmp.Add(Ct, False)
            End If
        Next
        TaNewOrder.CloseTable()

        Dim CurrentOrigineBounds As MyRectangleF = Crtmp.SetOrigineBounds()
        Save(Path, Crtmp, CurrentOrigineBounds, ShapesEnum.Polygon, False)
        Crtmp.Dispose()
        CloseFiles(False, False)
    End Sub
    ''' <summary>
    ''' When IsOpenPTS is False, each carte's points are opened just for its write and closed right
    ''' after. Cartes whose mPts is Nothing are skipped and get neither a record nor a row.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.MyCartes, ByVal IsOpenPTS As Boolean)
        Shape = ShapesEnum.Polygon
        NumItem = 1
        PosItem = 100
        SetNameEtPath(Path)
        Dim IsSelrazo As Boolean = True
        ' Without an attribute table, a new one holding only ID is written alongside the geometry.
        ' With a table, that file is copied under the output name and no rows are added (IsSelrazo
        ' is False).
        If Cs.TaSELRAZO Is Nothing Then
            Vars.Clear()
            Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
            IsSelrazo = True
        Else
            ' Paths are compared case-insensitively, so a table already at the output path is not
            ' copied onto itself. The copy overwrites any older file.
            If Cs.TaSELRAZO.Fichier.ToLower() <> (mRep.ToLower() & mName.ToLower() & ".selrazo") Then
                IO.File.Copy(Cs.TaSELRAZO.Fichier, mRep & mName & ".selrazo", True)
            End If
            IsSelrazo = False
        End If
        SetHEADERS(mRep, mName, Cs.mBack.Back, Cs.mBack.Bord, Cs.OrigineBounds, Cs.mProjection, Vars, IsSelrazo)
        For Each C As Carte.Base.MyCarte In Cs
            If Not IsOpenPTS Then C.OpenPTS()
            If Not IsNothing(C.mPts) Then
                SetPolygoneToMSH(C, IsSelrazo)
            End If
            If Not IsOpenPTS Then C.ClosePTS()
        Next

        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Routes each carte to the writer for Forme. The header takes its bounds from
    ''' Cs.OrigineBounds, and CBounds reaches only the flow writer. Files are closed here only for
    ''' polygon and polyline shapes, so callers using Point, Flux or Cercle must call CloseFiles
    ''' themselves, as the circle and flow overloads do.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.MyCartes, ByVal CBounds As MyRectangleF, ByVal Forme As ShapesEnum, ByVal IsSelrazo As Boolean)
        Shape = Forme
        NumItem = 1
        PosItem = 100
        ' The attribute variables are reset to a single ID column only when IsSelrazo is True.
        ' Otherwise the current Vars are kept.
        If IsSelrazo Then
            Vars.Clear()
            Select Case Shape
                Case ShapesEnum.Polygon
                    Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
                Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D
                    Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des réseaux", 64)
                Case ShapesEnum.Point
                    Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des points", 64)
                Case ShapesEnum.Flux
                    Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des Flux", 64)
                Case ShapesEnum.Cercle
                    Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des cercles", 64)
            End Select

        End If

        SetNameEtPath(Path)
        SetHEADERS(mRep, mName, Cs.mBack.Back, Cs.mBack.Bord, Cs.OrigineBounds, Cs.mProjection, Vars, IsSelrazo)
        For Each C As Carte.Base.MyCarte In Cs
            Select Case Shape
                Case ShapesEnum.Polygon
                    SetPolygoneToMSH(C, IsSelrazo)
                Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D
                    SetReseauToMSH(C, IsSelrazo)
                Case ShapesEnum.Point
                    SetPointToMSH(C, IsSelrazo)
                Case ShapesEnum.Flux
                    SetFluToMSH(C, Cs.OrigineBounds, CBounds, IsSelrazo)
                Case ShapesEnum.Cercle
                    SetCercleToMSH(C, IsSelrazo)
            End Select
        Next
        Select Case Shape
            Case ShapesEnum.PolyLine, ShapesEnum.Polygon, ShapesEnum.PolyLine3D
                CloseFiles(False, IsSelrazo)
        End Select

    End Sub
    ''' <summary>
    ''' Copies every polygon that has points into a MyCartes, taking its parts through Clone before
    ''' ClosePTS runs on the source. It then hands off to the dispatcher, which writes the header
    ''' with the bounds that SetOrigineBounds computes from the copies.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)

        If Not IsOpenPTS Then Ps.OpenPTS()
        Dim Cs As New Carte.Base.MyCartes()
        Cs.mProjection = ProjCarte
        Cs.mBack = Ps.mBack
        Dim RSOBounds As MyRectangleF = OrigineBounds
        Dim Crtmp As Carte.Base.MyCarte
        For Each Calc As Carte.Couches.Polygones.MyPolygone In Ps
            If Not IsOpenPTS Then Calc.OpenPTS()
            If Not IsNothing(Calc.mPts) Then
                Crtmp = New Carte.Base.MyCarte()
                Crtmp.ID = Calc.ID
                Crtmp.mPts = Calc.mPts.Clone
                Cs.Add(Crtmp, False)
            End If
            If Not IsOpenPTS Then Calc.ClosePTS()
        Next

        If Not IsOpenPTS Then Ps.ClosePTS()
        Dim CurrentOrigineBounds As MyRectangleF = Cs.SetOrigineBounds()
        Save(Path, Cs, CurrentOrigineBounds, ShapesEnum.Polygon, IsSelrazo)
        Cs.Dispose()
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Header bounds come from the copied polygons, and the projection and fill are passed straight
    ''' from the layer to the eight-argument SetHEADERS.
    ''' </summary>
    Public Sub SaveWithRealCoord(ByVal Path As String, ByVal Ps As SELRAZO.Carte.Couches.Polygones.MyPolygones, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
        Shape = ShapesEnum.Polygon
        NumItem = 1
        PosItem = 100
        If IsSelrazo Then
            Vars.Clear()
            Vars.Add("ID", MyVariable.TypeDeVariable.C, "", "Identifiant des polygônes", 64)
        End If
        SetNameEtPath(Path)

        Dim CTmp As New Carte.Base.MyCartes


        Dim Crtmp As Carte.Base.MyCarte
        For Each Calc As Carte.Couches.Polygones.MyPolygone In Ps
            If Not IsOpenPTS Then Calc.OpenPTS()
            If Not IsNothing(Calc.mPts) Then
                Crtmp = New Carte.Base.MyCarte()
                Crtmp.ID = Calc.ID
                Crtmp.mPts = Calc.mPts.Clone
                CTmp.Add(Crtmp)
            End If
            If Not IsOpenPTS Then Calc.ClosePTS()
        Next
        CTmp.SetOrigineBounds()
        Dim Cs As MyRectangleF = CTmp.OrigineBounds

        SetHEADERS(mRep, mName, Ps.mBack.Back, Ps.mBack.Bord, Cs, ProjCarte, Vars, IsSelrazo)
        For Each C As Carte.Base.MyCarte In CTmp
            ' Uses the one-argument writer. It always adds an ID row to TaSELRAZO and writes rings
            ' in their stored orientation.
            SetPolygoneToMSH(C)
        Next

        CTmp.Dispose()

        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Only circles whose oP and oP.oC are both set are exported; the others are skipped and get no
    ''' record. Each exported circle becomes the two-corner box that SetCercleToMSH writes under the
    ''' Cercle code.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Cers As SELRAZO.Carte.Couches.Cercles.MyCercles, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
        If Not IsOpenPTS Then Cers.OpenPTS()
        Dim Cs As New Carte.Base.MyCartes()
        Cs.mProjection = ProjCarte
        Cs.mBack = Cers.mBack
        Dim RSOBounds As MyRectangleF = OrigineBounds
        Dim Crtmp As Carte.Base.MyCarte
        Dim Calc As Carte.Couches.Cercles.MyCercle
        Dim Pt As MyTriPointArray
        Dim Pttmp As MyTriPoint
        Dim p As Double

        SetNameEtPath(Path)

        For Each Calc In Cers
            Pt = Nothing
            ' The box is built from the circle's centre and radius, so (10, 20) with radius 5
            ' gives corners (5, 15) and (15, 25).
            If CType(Calc, Carte.Couches.Cercles.MyCercle).oP IsNot Nothing AndAlso CType(Calc, Carte.Couches.Cercles.MyCercle).oP.oC IsNot Nothing Then
                Pttmp = CType(Calc, Carte.Couches.Cercles.MyCercle).Coord
                p = CType(Calc, Carte.Couches.Cercles.MyCercle).Rayon
                Pt = New MyTriPointArray
                Pt.Add(New MyTriPoint(Pttmp.X - p, Pttmp.Y - p))
                Pt.Add(New MyTriPoint(Pttmp.X + p, Pttmp.Y + p))
            End If

            If Not IsNothing(Pt) Then
                Crtmp = New Carte.Base.MyCarte()
                Crtmp.ID = Calc.ID
                Dim Pts As New Carte.Base.MyPoint
                Pts.mOp = Pt
                Crtmp.mPts.Add(Pts)
                Cs.Add(Crtmp, False)
            End If
        Next


        If Not IsOpenPTS Then Cers.ClosePTS()
        Dim CurrentOrigineBounds As MyRectangleF = Cs.SetOrigineBounds()
        Save(Path, Cs, CurrentOrigineBounds, ShapesEnum.Cercle, IsSelrazo)
        Cs.Dispose()
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Same copy-then-dispatch scheme as the polygon overload, with the network line style carried
    ''' as Bord.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Rs As SELRAZO.Carte.Couches.Reseaux.MyReseaux, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
        If Not IsOpenPTS Then Rs.OpenPTS()
        Dim Cs As New Carte.Base.MyCartes()
        Cs.mProjection = ProjCarte
        Dim RSOBounds As MyRectangleF = OrigineBounds
        Cs.mBack.Bord = Rs.Trait
        For Each Calc As Carte.Couches.Reseaux.MyReseau In Rs
            If Not IsOpenPTS Then Calc.OpenPTS()
            If Not IsNothing(Calc.mPts) Then
                Dim Crtmp As New Carte.Base.MyCarte()
                Crtmp.ID = Calc.ID
                Crtmp.mPts = Calc.mPts.Clone
                Cs.Add(Crtmp, False)
            End If
            If Not IsOpenPTS Then Calc.ClosePTS()
        Next

        If Not IsOpenPTS Then Rs.ClosePTS()
        Dim CurrentOrigineBounds As MyRectangleF = Cs.SetOrigineBounds()
        ' This local hides the field. It only decides between PolyLine and PolyLine3D, and the
        ' field is set by the dispatcher it is passed to.
        Dim Shape As ShapesEnum = ShapesEnum.PolyLine
        If Rs.mIs3D Then Shape = ShapesEnum.PolyLine3D
        Save(Path, Cs, CurrentOrigineBounds, Shape, IsSelrazo)
        Cs.Dispose()
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Builds one single-part carte per flow from its stored path, or from its origin and
    ''' destination when no path is stored, then dispatches as Flux and closes the files.
    ''' </summary>
    Public Sub Save(ByVal Path As String, ByVal Fs As SELRAZO.Carte.Couches.Flux.MyFlux, ByVal ProjCarte As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF, ByVal IsSelrazo As Boolean, ByVal IsOpenPTS As Boolean)
        Dim Cs As New Carte.Base.MyCartes()
        Cs.mProjection = ProjCarte
        Dim RSOBounds As MyRectangleF = OrigineBounds
        Cs.mBack = Fs.mBack
        Dim PtsChemin As MyTriPointArray
        For Each Calc As Carte.Couches.Flux.MyFlu In Fs
            If Calc.PtsChemin IsNot Nothing Then
                PtsChemin = Calc.PtsChemin
            Else
                PtsChemin = New SELRAZO.Parseur.GeoProjections.MyTriPointArray
                PtsChemin.Add(Calc.GetPtOri)
                PtsChemin.Add(Calc.GetPtDest)
            End If
            If PtsChemin IsNot Nothing Then
                Dim Crtmp As New Carte.Base.MyCarte()
                Crtmp.ID = Calc.ID
                Dim Pts As New Carte.Base.MyPoint
                Pts.mOp = PtsChemin
                Crtmp.mPts.Add(Pts)
                Cs.Add(Crtmp, False)
            End If
        Next

        Dim CurrentOrigineBounds As MyRectangleF = Cs.SetOrigineBounds()
        Save(Path, Cs, CurrentOrigineBounds, ShapesEnum.Flux, IsSelrazo)
        Cs.Dispose()
        CloseFiles(False, IsSelrazo)
    End Sub
    ''' <summary>
    ''' Splits at the last backslash: C:\data\carte.msh gives the folder C:\data\ and the name
    ''' carte. Without a backslash the folder is empty and the name is the whole path. Only a .msh
    ''' extension (any case) is removed, so x.shp stays x.shp.
    ''' </summary>
    Private Sub SetNameEtPath(ByVal Path As String)
        mRep = Path.Substring(0, Path.LastIndexOf("\") + 1)
        mName = Path.Substring(Path.LastIndexOf("\") + 1)
        If (mName.ToUpper.EndsWith(".MSH")) Then mName = mName.Substring(0, mName.Length - 4)
    End Sub

#Region "Fonctions pour les agents"
    ''' <summary>
    ''' Streaming use: call OpenWriter once, then WritePoint or WritePts once per record, then
    ''' CloseWriter. No attribute table is set up, so no rows are written.
    ''' </summary>
    Public Sub OpenWriter(ByVal Path As String, ByVal Proj As Parseur.GeoProjections.IProjection, ByVal OrigineBounds As MyRectangleF, ByVal Back As Dessin.MyPathBackground, ByVal Forme As ShapesEnum)
        Shape = Forme
        NumItem = 1
        PosItem = 100
        SetNameEtPath(Path)
        SetHEADERS(mRep, mName, Back.Back, Back.Bord, OrigineBounds, Proj, Nothing, False)
    End Sub
    ''' <summary>
    ''' Every named ShapesEnum value is in the list (Point3D shares PolyLine3D's value), so any
    ''' Shape set by OpenWriter leads to CloseFiles. The attribute table is left alone.
    ''' </summary>
    Public Sub CloseWriter()

        Select Case Shape
            Case ShapesEnum.Point, ShapesEnum.PolyLine, ShapesEnum.Polygon, ShapesEnum.PolyLine3D, ShapesEnum.Flux, ShapesEnum.Cercle
                CloseFiles(False, False)
        End Select
    End Sub

    ''' <summary>
    ''' Writes a 20-byte 2D point record and its index entry; no Z is written, even for shape 9.
    ''' </summary>
    Public Sub WritePoint(ByVal Pt As MyTriPoint)
        FWMSH.Write(System.BitConverter.GetBytes(Shape))

        FWMSH.Write(System.BitConverter.GetBytes(Pt.X))
        FWMSH.Write(System.BitConverter.GetBytes(Pt.Y))

        ' Insertion du contenu de la table MITAB.
        FWMSX.Write(System.BitConverter.GetBytes(NumItem))
        FWMSX.Write(System.BitConverter.GetBytes(PosItem))
        NumItem += 1
        PosItem += 20 'points2d taille=20 octets
    End Sub
    ''' <summary>
    ''' Treats Pts as the parts of one record. With a Point, Flux or Cercle shape nothing is written
    ''' here and the counters do not move.
    ''' </summary>
    Public Sub WritePts(ByVal Pts As Carte.Base.MyPoints)
        Select Case Shape
            Case ShapesEnum.PolyLine, ShapesEnum.PolyLine3D
                FWMSH.Write(System.BitConverter.GetBytes(Shape))
                Dim buffer(31) As Byte
                FWMSH.Write(buffer)
                FWMSH.Write(System.BitConverter.GetBytes(Pts.Count))
                Dim Pos As Integer = 0
                For i As Integer = 0 To Pts.Count - 1
                    Pos += Pts(i).mOp.Length
                Next

                FWMSH.Write(System.BitConverter.GetBytes(Pos))
                Pos = 0
                For i As Integer = 0 To Pts.Count - 1
                    FWMSH.Write(System.BitConverter.GetBytes(Pos))
                    Pos += Pts(i).mOp.Length
                Next
                For i As Integer = 0 To Pts.Count - 1
                    For j As Integer = 0 To Pts(i).mOp.Length - 1
                        FWMSH.Write(System.BitConverter.GetBytes(Pts(i).mOp(j).X))
                        FWMSH.Write(System.BitConverter.GetBytes(Pts(i).mOp(j).Y))
                        If Shape = ShapesEnum.PolyLine3D Then FWMSH.Write(System.BitConverter.GetBytes(Pts(i).mOp(j).Z))
                    Next
                Next
                ' Insertion du contenu de la table MITAB.
                FWMSX.Write(System.BitConverter.GetBytes(NumItem))
                FWMSX.Write(System.BitConverter.GetBytes(PosItem))
                NumItem += 1
                If Shape = ShapesEnum.PolyLine3D Then
                    PosItem += 44 + (4 * Pts.Count) + (24 * Pos)
                Else
                    PosItem += 44 + (4 * Pts.Count) + (16 * Pos)
                End If
            Case ShapesEnum.Polygon
                FWMSH.Write(System.BitConverter.GetBytes(Shape))
                Dim buffer(31) As Byte
                For i As Integer = 0 To Math.Min(31, Pts.Count - 1)
                    If Pts(i).IsExclude Then
                        buffer(i) = 1
                    Else
                        buffer(i) = 0
                    End If
                Next
                FWMSH.Write(buffer)
                FWMSH.Write(System.BitConverter.GetBytes(Pts.Count))
                Dim Pos As Integer = 0
                For i As Integer = 0 To Pts.Count - 1
                    Pos += Pts(i).mOp.Length
                Next

                FWMSH.Write(System.BitConverter.GetBytes(Pos))
                Pos = 0
                For i As Integer = 0 To Pts.Count - 1
                    FWMSH.Write(System.BitConverter.GetBytes(Pos))
                    Pos += Pts(i).mOp.Length
                Next
                For i As Integer = 0 To Pts.Count - 1
                    ' Same orientation check as the polygon writer; the vertex counts and offsets
                    ' written above stay valid because only the order of the vertices can change.
                    Dim O As Boolean = Pts(i).mOp.IsOrientedClockwise()
                    If Not O Then
                        Pts(i).mOp.Reverse()
                    End If
                    For j As Integer = 0 To Pts(i).mOp.Length - 1
                        FWMSH.Write(System.BitConverter.GetBytes(Pts(i).mOp(j).X))
                        FWMSH.Write(System.BitConverter.GetBytes(Pts(i).mOp(j).Y))
                    Next
                Next
                ' Insertion du contenu de la table MITAB.
                FWMSX.Write(System.BitConverter.GetBytes(NumItem))
                FWMSX.Write(System.BitConverter.GetBytes(PosItem))
                NumItem += 1
                PosItem += 44 + 4 * Pts.Count + 16 * Pos
        End Select
    End Sub
#End Region
    ''' <summary>
    ''' Raises Infolog with each progress message; the imports and the group Save overloads report
    ''' through it.
    ''' </summary>
    Public Sub onInfolog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub


End Class
End Namespace
