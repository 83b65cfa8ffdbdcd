' Loads a georeferenced raster image from a reference file (MIR, TAB, MAP, a world file or a
' GeoTIFF). It collects control points as projected coordinates in Pts, with the matching pixel
' positions in PtsREF, and derives ImageProjectedBounds, the projected rectangle of the whole
' image. Construction runs from the path to the reference file, then a format parser, then
' GetBounds, which may add a whole-image tile, and for any non-MIR source it then writes a .mir
' through SaveMIR. Large images are cut into tile files under a Dalles folder, each described by a
' MyTabRaster kept in ArrayTAB; smaller ones get a single tile standing for the whole image. Draw
' builds the tiles on first use when ArrayTAB is empty, then maps each tile from projected
' coordinates onto the owning map's screen bounds, so oP and its map must be set before drawing.
Namespace Couches.Rasters


''' <summary>
''' Holds one raster layer: where its image is, how its pixels map to projected coordinates, how it
''' is drawn and the tiles cut from it. Pts and PtsREF are parallel lists in which entry k of each
''' is the same control point, so GetBounds' pixel branch, SaveMIR and GetLigne all need the two
''' counts to be equal.
''' </summary>
Public Class MyRaster
    Implements ICloneable, IDisposable
    ''' <summary>
    ''' Progress text, raised once per block in GetSousImage and once per tile in
    ''' SetDalle(MySousImage). Only the constructor that takes a MyRasters alone connects it, to
    ''' oP.onChargementEnCours.
    ''' </summary>
    Public Event ChargementEnCours(ByVal St As String)

    ''' <summary>
    ''' ID and FullPath both receive the reference file path; FullPath's base name decides where
    ''' SaveMIR writes the .mir.
    ''' </summary>
    Public ID As String
    ''' <summary>
    ''' NomFichier is the file name up to its last dot and Extension is what follows it, so
    ''' "plan.tab" gives "plan" and "tab". Extension picks the parser and, for world files, the
    ''' image name pattern.
    ''' </summary>
    Public NomFichier As String
    Public Extension As String
    Public Repertoire As String
    Public FullPath As String

    ''' <summary>
    ''' ColorTransparent is removed with MakeTransparent when IsTransparent is set. It is also the
    ''' background SetDalle clears padded tiles to, whatever IsTransparent says.
    ''' </summary>
    Public ColorTransparent As Drawing.Color = Drawing.Color.White
    Public IsTransparent As Boolean = False
    ''' <summary>
    ''' Opacite is a percentage: below 100 the drawing paths scale each pixel's alpha by Opacite /
    ''' 100, and at 100 or more the bitmap is drawn unchanged.
    ''' </summary>
    Public Opacite As Single = 100
    ''' <summary>
    ''' IsOk becomes True when parsing left at least one projected point in Pts, otherwise False.
    ''' </summary>
    Public IsOk As Boolean
    ''' <summary>
    ''' IsMap is set only by GetPointsMAP, when at least two projected points are matched by as many
    ''' pixel points. GetBounds then reads Pts as longitude and latitude in decimal degrees and
    ''' projects them into mProjection.
    ''' </summary>
    Public IsMap As Boolean = False
    Public ImageFile As System.IO.FileInfo
    ''' <summary>
    ''' ImageSize is the image size in pixels as given by Bitmap.PhysicalDimension. GetBounds,
    ''' CreeTAB and SetDalle divide by it, so it has to be set before bounds or tiles are computed.
    ''' </summary>
    Public ImageSize As Drawing.SizeF
    ''' <summary>
    ''' ImageProjectedBounds is the projected rectangle covered by the whole image; each GetBounds
    ''' call that has enough points rewrites it.
    ''' </summary>
    Public ImageProjectedBounds As Selrazo.Parseur.GeoProjections.MyRectangleF

    <Selrazo.Carte.Base.NonSerialisable()> Private BS As System.IO.FileStream
    <Selrazo.Carte.Base.NonSerialisable()> Private BR As System.IO.BinaryReader
    ''' <summary>
    ''' Pts holds projected coordinates of the control points (longitude/latitude for MAP files).
    ''' PtsREF holds the matching pixel positions as PointF and is read by index alongside Pts.
    ''' </summary>
    Public Pts As New Selrazo.Parseur.GeoProjections.MyTriPointArray
    Public PtsREF As New ArrayList

    ''' <summary>
    ''' mProjection is the raster's own projection: first a clone of the map's, then replaced by any
    ''' Projection or CoordSys line the parser meets.
    ''' </summary>
    Public mProjection As Selrazo.Parseur.GeoProjections.IProjection

    ''' <summary>
    ''' oP is the owning collection. GetBounds and Draw reach the map through oP.oC, and Draw needs
    ''' both to be set.
    ''' </summary>
    Public oP As MyRasters

    ''' <summary>
    ''' DalleX and DalleY are the tile size in pixels. CreerDalles cuts an image only when it is
    ''' wider than 2 × DalleX or taller than 2 × DalleY.
    ''' </summary>
    Public DalleX As Integer = 1000
    Public DalleY As Integer = 1000
    ''' <summary>
    ''' ArrayTAB holds the MyTabRaster tiles that Draw and DrawBrute paint, in creation order; an
    ''' empty list makes Draw build the tiles again.
    ''' </summary>
    Private ArrayTAB As New ArrayList

    ''' <summary>
    ''' Leaves every field at its declared default: no file is read, and ImageFile and oP stay
    ''' Nothing, so Draw exits at once.
    ''' </summary>
    Public Sub New()

    End Sub


    ''' <summary>
    ''' Fills the path fields and clones the map's projection as a starting value. It then parses
    ''' the reference file through GetBoundsAndImageFile, which may replace mProjection. The file
    ''' name needs a dot: without one, LastIndexOf returns -1 and Substring throws. A missing or
    ''' unreadable file throws from the StreamReader or Bitmap used during parsing.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal oP As MyRasters)
        Dim FI As New System.IO.FileInfo(Path)
        NomFichier = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Extension = FI.Name.Substring(FI.Name.LastIndexOf(".") + 1)
        Repertoire = FI.DirectoryName
        FullPath = Path
        ID = Path
        Me.oP = oP
        If oP IsNot Nothing Then
            ' Only this constructor connects the progress event to the collection.
            AddHandler ChargementEnCours, AddressOf oP.onChargementEnCours
            If oP.oC IsNot Nothing AndAlso oP.oC.Projection IsNot Nothing Then
                mProjection = DirectCast(oP.oC.Projection.Clone, Selrazo.Parseur.GeoProjections.IProjection)
            End If
        End If

        ' mProjection has to be set before this call, because GetBounds uses it to convert the
        ' corners into the map projection.
        GetBoundsAndImageFile()
        ' A map that had no projection yet adopts a clone of the one read from the file; a map
        ' that already has one keeps it.
        If oP IsNot Nothing AndAlso oP.oC IsNot Nothing AndAlso oP.oC.Projection Is Nothing AndAlso mProjection IsNot Nothing Then
            oP.oC.Projection = DirectCast(mProjection.Clone, Selrazo.Parseur.GeoProjections.IProjection)
        End If
    End Sub

    ''' <summary>
    ''' Same steps as the other constructor, but the projection comes from the map passed in and the
    ''' progress event is left unconnected. oP is still stored, and GetBounds and Draw read the map
    ''' through oP, not through oC.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal oC As Selrazo.Carte.Base.Divers.ICarte, ByVal oP As MyRasters)
        Dim FI As New System.IO.FileInfo(Path)
        NomFichier = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Extension = FI.Name.Substring(FI.Name.LastIndexOf(".") + 1)
        Repertoire = FI.DirectoryName
        FullPath = Path
        ID = Path
        Me.oP = oP

        If oC IsNot Nothing AndAlso oC.Projection IsNot Nothing Then
            mProjection = DirectCast(oC.Projection.Clone, Selrazo.Parseur.GeoProjections.IProjection)
        End If

        GetBoundsAndImageFile()
        If oC IsNot Nothing AndAlso oC.Projection Is Nothing AndAlso mProjection IsNot Nothing Then
            oC.Projection = DirectCast(mProjection.Clone, Selrazo.Parseur.GeoProjections.IProjection)
        End If
    End Sub

    ''' <summary>
    ''' Re-reads the reference file at Path into this instance without building tiles or writing a
    ''' .mir. It resets the path fields, parses MIR, TAB or world files, and finishes with
    ''' GetBounds(False, True); MAP and TIFF sources add no points here. Points are appended to the
    ''' existing Pts and PtsREF, which are not cleared first. Declared without a return type, it
    ''' returns Nothing.
    ''' </summary>
    Friend Function GetBoundsAndImageFileWithoutDalles(ByVal Path As String)
        Dim FI As New System.IO.FileInfo(Path)
        NomFichier = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        Extension = FI.Name.Substring(FI.Name.LastIndexOf(".") + 1)
        Repertoire = FI.DirectoryName
        FullPath = Path
        ID = Path
        Dim S As New System.IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim T As String = S.ReadToEnd
        S.Close()
        ' Only carriage returns split the text, so an LF-only file arrives as a single element;
        ' the parsers strip stray LF characters from each piece.
        Dim Temps() As String = T.Split(New Char() {Microsoft.VisualBasic.vbCr})
        Select Case Extension.ToUpper
            Case "MIR"
                GetBoundsAndImageMIRFileWithoutDalles(Temps)
            Case "TAB"
                GetBoundsAndImageTABFileWithoutDalles(Temps)
            Case Else
                ' World-file rule: a three-letter extension ending in W names the image through
                ' its first two letters. So "tfw" builds the pattern plan.t*f, which plan.tif and
                ' plan.tiff both fit, and "jgw" builds plan.j*g.
                If Extension.ToUpper.EndsWith("W") AndAlso Extension.Length = 3 Then
                    Dim Ext1 As String = Extension.Substring(0, 1)
                    Dim Ext2 As String = Extension.Substring(1, 1)
                    Dim DIR As New System.IO.DirectoryInfo(Repertoire)
                    Dim Files() As System.IO.FileInfo = MyRasters.GetFichiers(DIR, NomFichier & "." & Ext1 & "*" & Ext2)
                    If Files.Length >= 1 Then
                        ' Candidates are tried in order. The first whose Bitmap opens and whose
                        ' world file parses ends the loop as ImageFile. An exception moves on to
                        ' the next candidate, so if none succeeds ImageFile is left at the last
                        ' one tried.
                        For i As Integer = 0 To Files.Length - 1
                            ImageFile = Files(i)
                            Try
                                Using BMP As New Drawing.Bitmap(Files(i).FullName)
                                    ImageSize = BMP.PhysicalDimension
                                    GetBoundsAndImageWorldFileWithoutDalles(Temps)
                                End Using
                            Catch ex As Exception
                                Continue For
                            End Try
                            Exit For
                        Next
                    End If
                End If
        End Select

        ' Here GetBounds runs without tiles but reloads ImageSize from ImageFile.
        If Pts.Count > 0 Then
            GetBounds(False, True)
            IsOk = True
        Else
            IsOk = False
        End If
    End Function

    Private Function GetBoundsAndImageWorldFileWithoutDalles(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim ResX As Double
        Dim ResY As Double
        Dim BoundsX As Double
        Dim BoundsY As Double
        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            ' Comparing a string with Nothing treats an empty string as equal, so blank lines are
            ' skipped and do not advance j.
            If Ligne <> Nothing Then
                Select Case j
                    Case 0
                        ' A comma becomes a dot and the value is parsed with the invariant culture;
                        ' GetLigne also writes a dot as the decimal separator.
                        ResX = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 3
                        ResY = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 4
                        BoundsX = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 5
                        BoundsY = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                End Select
                j += 1
            End If
            i += 1
        Loop
        ' The guard counts raw pieces, blank ones included. Example: pixel sizes 2 and -2, corner
        ' (1000, 5000) and a 300 × 200 image give the corners (1000, 5000) and (1600, 4600).
        If Temp.Length >= 6 Then
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(BoundsX, BoundsY))
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(BoundsX + ResX * Me.ImageSize.Width, BoundsY + ResY * Me.ImageSize.Height))
            GetBounds(False, True)
        End If
    End Function

    ''' <summary>
    ''' Parses a TAB file. Lines starting with "!" are skipped, a File line names the image (looked
    ''' up in the reference file's folder), and a Type "RASTER" line marks a raster table. Once both
    ''' are seen, every line containing "(" is a control point for GetPointsTAB. A CoordSys Earth
    ''' Projection line sets mProjection only while one of the two has not yet been seen.
    ''' </summary>
    Private Function GetBoundsAndImageTABFileWithoutDalles(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim TrouveFichier As Boolean
        Dim TrouveRaster As Boolean
        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                ' An empty character array makes TrimStart remove leading white space.
                Ligne = Ligne.TrimStart(New Char() {})
                If Not Ligne.Trim.StartsWith("!") Then
                    If Ligne.ToUpper.StartsWith("FILE") Then
                        ' The whole line is upper-cased, so File "plan.jpg" yields PLAN.JPG;
                        ' File.Exists still finds it where file names ignore case, as on Windows.
                        Dim NomFic As String = Ligne.ToUpper.Replace("FILE ", "").Replace("""", "")
                        If System.IO.File.Exists(Repertoire & "\" & NomFic) Then
                            TrouveFichier = True
                            ImageFile = New System.IO.FileInfo(Repertoire & "\" & NomFic)
                        End If
                    ElseIf Ligne.ToUpper.StartsWith("TYPE") Then
                        Dim Type As String = Ligne.ToUpper.Replace("TYPE ", "").Replace("""", "")
                        If Type = "RASTER" Then TrouveRaster = True
                    ElseIf TrouveRaster And TrouveFichier Then
                        If Ligne.IndexOf("(") > -1 Then
                            GetPointsTAB(Ligne)
                        End If
                    Else
                        If Ligne.TrimStart.StartsWith("CoordSys Earth Projection") Then
                            mProjection = Selrazo.Parseur.GeoProjections.MyProjections.GetProjectionFromString(Ligne.Replace("CoordSys Earth Projection", "").Trim)
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Parses a MIR file, the format SaveMIR writes. A Fichier line names the image and a
    ''' Projection line is passed to GetProjectionFromString. Once the image has been found, each
    ''' line containing "(" is a control point read by GetPointsMIR; point lines before the Fichier
    ''' line are ignored.
    ''' </summary>
    Private Function GetBoundsAndImageMIRFileWithoutDalles(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim TrouveFichier As Boolean

        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                Ligne = Ligne.TrimStart(New Char() {})
                If Ligne.ToUpper.StartsWith("FICHIER") Then
                    ' Mid is 1-based, so position 9 drops the eight characters "Fichier ": Fichier
                    ' "plan.jpg" gives plan.jpg once the quotes are removed.
                    Dim NomFic As String = Mid(Ligne, 9).Replace("""", "")
                    If System.IO.File.Exists(Repertoire & "\" & NomFic) Then
                        TrouveFichier = True
                        ImageFile = New System.IO.FileInfo(Repertoire & "\" & NomFic)
                    End If
                ElseIf Ligne.TrimStart.StartsWith("Projection") Then
                    mProjection = Selrazo.Parseur.GeoProjections.MyProjections.GetProjectionFromString(Ligne.Replace("Projection", "").Trim)
                Else
                    If TrouveFichier Then
                        If Ligne.IndexOf("(") > -1 Then
                            GetPointsMIR(Ligne)
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Reads the reference file chosen by Extension and fills Pts, PtsREF, ImageFile and possibly
    ''' mProjection. It then computes the bounds with tile setup and rewrites the .mir for non-MIR
    ''' sources. Unlike the WithoutDalles variant, it also handles MAP and TIFF and splits lines on
    ''' either separator.
    ''' </summary>
    Private Function GetBoundsAndImageFile()
        Select Case Extension.ToUpper
            Case "MIR"
                Dim S As New System.IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))
                Dim T As String = S.ReadToEnd
                S.Close()
                ' Splitting on CR and on LF and keeping the longer result copes with both line
                ' endings. A CRLF file gives the same count both ways and keeps the CR split,
                ' whose leading LFs are stripped later; an LF-only file gives one CR piece and so
                ' takes the LF split.
                Dim _T() As String = T.Split(New Char() {Microsoft.VisualBasic.vbCr})
                Dim Temp() As String = T.Split(New Char() {Microsoft.VisualBasic.vbLf})
                If Temp.Length > _T.Length Then _T = Temp

                GetBoundsAndImageMIRFile(_T)

            Case "TAB"
                Dim S As New System.IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))
                Dim T As String = S.ReadToEnd
                S.Close()
                Dim _T() As String = T.Split(New Char() {Microsoft.VisualBasic.vbCr})
                Dim Temp() As String = T.Split(New Char() {Microsoft.VisualBasic.vbLf})
                If Temp.Length > _T.Length Then _T = Temp

                GetBoundsAndImageTABFile(_T)

            Case "MAP"
                Dim S As New System.IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))
                Dim T As String = S.ReadToEnd
                S.Close()
                Dim _T() As String = T.Split(New Char() {Microsoft.VisualBasic.vbCr})
                Dim Temp() As String = T.Split(New Char() {Microsoft.VisualBasic.vbLf})
                If Temp.Length > _T.Length Then _T = Temp

                GetBoundsAndImageMAPFile(_T)

            ' For a GeoTIFF the image is its own reference file. Its pixel size is read first
            ' because GetBoundsAndImageGEOTIFF multiplies by it.
            Case "TIF", "TIFF"
                Dim BMP As New Drawing.Bitmap(FullPath)
                ImageSize = BMP.PhysicalDimension
                BMP.Dispose()
                GetBoundsAndImageGEOTIFF(FullPath)

            Case Else
                Dim S As New System.IO.StreamReader(FullPath, System.Text.Encoding.GetEncoding("iso-8859-1"))
                Dim T As String = S.ReadToEnd
                S.Close()
                Dim B() As String = T.Split(New Char() {Microsoft.VisualBasic.vbCr})
                Dim Temp() As String = T.Split(New Char() {Microsoft.VisualBasic.vbLf})
                If Temp.Length > B.Length Then B = Temp

                ' Same world-file lookup as in GetBoundsAndImageFileWithoutDalles, but the parser
                ' used here also records the pixel corners.
                If Extension.ToUpper.EndsWith("W") AndAlso Extension.Length = 3 Then
                    Dim Ext1 As String = Extension.Substring(0, 1)
                    Dim Ext2 As String = Extension.Substring(1, 1)
                    Dim DIR As New System.IO.DirectoryInfo(Repertoire)
                    Dim Files() As System.IO.FileInfo = MyRasters.GetFichiers(DIR, NomFichier & "." & Ext1 & "*" & Ext2)
                    If Files.Length >= 1 Then
                        For i As Integer = 0 To Files.Length - 1
                            ImageFile = Files(i)
                            Try
                                Using BMP As New Drawing.Bitmap(Files(i).FullName)
                                    ImageSize = BMP.PhysicalDimension
                                    GetBoundsAndImageWorldFile(B)
                                End Using
                            Catch ex As Exception
                                Continue For
                            End Try
                            Exit For
                        Next
                    End If
                End If
        End Select

        ' GetBounds(True, True) reloads ImageSize. When pixel points exist and match Pts in
        ' number, it also replaces ArrayTAB with one whole-image tile.
        If Pts.Count > 0 Then
            GetBounds(True, True)
            IsOk = True
        Else
            IsOk = False
        End If

        ' Each non-MIR source gets its georeference rewritten as a .mir beside it, overwriting any
        ' existing one. SaveMIR writes nothing when the point counts differ or no image was found,
        ' and a MIR source is not rewritten here.
        If Extension.ToUpper <> "MIR" Then
            SaveMIR(True)
        End If
    End Function

    ''' <summary>
    ''' World-file parser for the tiled path. It reads the same lines as
    ''' GetBoundsAndImageWorldFileWithoutDalles and also adds the pixel corners (0, 0) and (width,
    ''' height) to PtsREF. GetBounds then takes its pixel-to-projected branch, and SaveMIR can write
    ''' the pairs.
    ''' </summary>
    Private Function GetBoundsAndImageWorldFile(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim ResX As Double
        Dim ResY As Double
        Dim BoundsX As Double
        Dim BoundsY As Double
        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> Nothing Then
                Select Case j
                    Case 0
                        ResX = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 3
                        ResY = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 4
                        BoundsX = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                    Case 5
                        BoundsY = Double.Parse(Ligne.Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture)
                End Select
                j += 1
            End If
            i += 1
        Loop
        If Temp.Length >= 6 Then
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(BoundsX, BoundsY))
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(BoundsX + ResX * Me.ImageSize.Width, BoundsY + ResY * Me.ImageSize.Height))
            PtsREF.Add(New Drawing.PointF(0, 0))
            PtsREF.Add(New Drawing.PointF(Me.ImageSize.Width, Me.ImageSize.Height))
        End If
    End Function

    ''' <summary>
    ''' Takes the corner and pixel size from MyGEOTIFF. The lower corner's Y subtracts ResY ×
    ''' height, so ResY is used as a positive size with Y decreasing down the rows, and no pixel
    ''' points are added. When IsRaster is False nothing is added, ImageFile stays unset and IsOk
    ''' ends False.
    ''' </summary>
    Private Function GetBoundsAndImageGEOTIFF(ByVal Fichier As String)
        Dim T As New MyGEOTIFF(Fichier)
        If T.IsRaster Then
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(T.BoundsX, T.BoundsY))
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(T.BoundsX + T.ResX * Me.ImageSize.Width, T.BoundsY - T.ResY * Me.ImageSize.Height))
            ImageFile = New System.IO.FileInfo(Fichier)
        End If
    End Function

    ''' <summary>
    ''' Same TAB rules as GetBoundsAndImageTABFileWithoutDalles; this copy serves the path that
    ''' builds tiles.
    ''' </summary>
    Private Function GetBoundsAndImageTABFile(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim TrouveFichier As Boolean
        Dim TrouveRaster As Boolean
        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                Ligne = Ligne.TrimStart(New Char() {})
                If Not Ligne.Trim.StartsWith("!") Then
                    If Ligne.ToUpper.StartsWith("FILE") Then
                        Dim NomFic As String = Ligne.ToUpper.Replace("FILE ", "").Replace("""", "")
                        If System.IO.File.Exists(Repertoire & "\" & NomFic) Then
                            TrouveFichier = True
                            ImageFile = New System.IO.FileInfo(Repertoire & "\" & NomFic)
                        End If
                    ElseIf Ligne.ToUpper.StartsWith("TYPE") Then
                        Dim Type As String = Ligne.ToUpper.Replace("TYPE ", "").Replace("""", "")
                        If Type = "RASTER" Then TrouveRaster = True
                    ElseIf TrouveRaster And TrouveFichier Then
                        If Ligne.IndexOf("(") > -1 Then
                            GetPointsTAB(Ligne)
                        End If
                    Else
                        If Ligne.TrimStart.StartsWith("CoordSys Earth Projection") Then
                            mProjection = Selrazo.Parseur.GeoProjections.MyProjections.GetProjectionFromString(Ligne.Replace("CoordSys Earth Projection", "").Trim)
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Same MIR rules as GetBoundsAndImageMIRFileWithoutDalles, used on the path that builds tiles.
    ''' </summary>
    Private Function GetBoundsAndImageMIRFile(ByVal Temp() As String)
        Dim i As Integer = 0
        Dim TrouveFichier As Boolean

        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                Ligne = Ligne.TrimStart(New Char() {})
                If Ligne.ToUpper.StartsWith("FICHIER") Then
                    Dim NomFic As String = Mid(Ligne, 9).Replace("""", "")
                    If System.IO.File.Exists(Repertoire & "\" & NomFic) Then
                        TrouveFichier = True
                        ImageFile = New System.IO.FileInfo(Repertoire & "\" & NomFic)
                    End If
                ElseIf Ligne.TrimStart.StartsWith("Projection") Then
                    mProjection = Selrazo.Parseur.GeoProjections.MyProjections.GetProjectionFromString(Ligne.Replace("Projection", "").Trim)
                Else
                    If TrouveFichier Then
                        If Ligne.IndexOf("(") > -1 Then
                            GetPointsMIR(Ligne)
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Parses a MAP file. The third line (index 2) holds the image path; only the name after the
    ''' last backslash is kept and looked up beside the reference file. Each MMPNUM line whose
    ''' second comma field is numeric then makes GetPointsMAP read the point lines of the whole
    ''' file. Without the image, no points are read.
    ''' </summary>
    Private Function GetBoundsAndImageMAPFile(ByVal Temp() As String)
        Dim TrouveFichier As Boolean
        Dim Ligne As String
        If Temp.Length > 2 Then
            Ligne = Temp(2).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            ' The path is cut only when a backslash appears after the first character.
            If Ligne.IndexOf("\") > 0 Then
                Ligne = Ligne.Substring(Ligne.LastIndexOf("\") + 1)
            End If
            If System.IO.File.Exists(Repertoire & "\" & Ligne) Then
                TrouveFichier = True
                ImageFile = New System.IO.FileInfo(Repertoire & "\" & Ligne)
            End If
        End If

        Dim i As Integer = 0
        Do While i < Temp.Length
            Ligne = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                Ligne = Ligne.TrimStart(New Char() {})
                If TrouveFichier AndAlso Ligne.ToUpper.StartsWith("MMPNUM") Then
                    Dim Temp2() As String = Ligne.Split(",")
                    If Temp2.Length > 1 Then
                        If IsNumeric(Temp2(1)) Then
                            Dim NbPoints As Integer = CInt(Temp2(1))
                            ' GetPointsMAP rescans the whole array, so each qualifying MMPNUM line
                            ' appends the full set of points again.
                            GetPointsMAP(Temp, NbPoints)
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
    End Function

    ''' <summary>
    ''' Reads one control-point line of the form (x,y) (px,py): the first pair goes to Pts as
    ''' projected coordinates, the second to PtsREF as pixels. Example: in "(10.5,20) (0,0) Label"
    ''' the first comma at 5 lies between "(" at 0 and ")" at 8, so Pts gets (10.5, 20). i becomes
    ''' 9, and the rest " (0,0) Label" gives PtsREF (0, 0). A value that fails to parse becomes 0,
    ''' and a line with one pair adds to Pts only.
    ''' </summary>
    Public Sub GetPointsMIR(ByVal St As String)
        Dim i As Integer = 0
        If St.IndexOf(",") > St.IndexOf("(") AndAlso St.IndexOf(")", i) > St.IndexOf(",", i) Then
            Dim PUP As String = St.Substring(St.IndexOf("(", i) + 1)
            PUP = PUP.Substring(0, PUP.IndexOf(")", i))
            Dim Temp() As String = PUP.Split(New Char() {","})
            Dim posX As Double
            Dim posY As Double
            Try
                posX = Double.Parse(Temp(0), System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception

            End Try
            Try
                posY = Double.Parse(Temp(1), System.Globalization.CultureInfo.InvariantCulture)

            Catch ex As Exception

            End Try
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(posX, posY))
            i = St.IndexOf(")", i) + 1
        End If
        If St.IndexOf(",", i) > St.IndexOf("(", i) Then
            Dim tt As String = St.Substring(i)
            If tt.IndexOf(")") > tt.IndexOf(",") Then
                Dim PUP As String = tt.Substring(tt.IndexOf("(") + 1)
                PUP = PUP.Substring(0, PUP.IndexOf(")"))
                Dim Temp() As String = PUP.Split(New Char() {","})
                Dim posX As Double
                Dim posY As Double
                Try
                    posX = Double.Parse(Temp(0), System.Globalization.CultureInfo.InvariantCulture)
                Catch ex As Exception

                End Try
                Try
                    posY = Double.Parse(Temp(1), System.Globalization.CultureInfo.InvariantCulture)

                Catch ex As Exception

                End Try
                PtsREF.Add(New Drawing.PointF(posX, posY))
                i = St.IndexOf(")", i) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same two-pair reading as GetPointsMIR, applied to TAB control-point lines such as
    ''' (600000,2400000) (0,0) Label "Pt 1"; unparsable values again become 0.
    ''' </summary>
    Public Sub GetPointsTAB(ByVal St As String)
        Dim i As Integer = 0
        If St.IndexOf(",") > St.IndexOf("(") AndAlso St.IndexOf(")", i) > St.IndexOf(",", i) Then
            Dim PUP As String = St.Substring(St.IndexOf("(", i) + 1)
            PUP = PUP.Substring(0, PUP.IndexOf(")", i))
            Dim Temp() As String = PUP.Split(New Char() {","})
            Dim posX As Double
            Dim posY As Double
            Try
                posX = Double.Parse(Temp(0), System.Globalization.CultureInfo.InvariantCulture)
            Catch ex As Exception

            End Try
            Try
                posY = Double.Parse(Temp(1), System.Globalization.CultureInfo.InvariantCulture)

            Catch ex As Exception

            End Try
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(posX, posY))
            i = St.IndexOf(")", i) + 1
        End If
        If St.IndexOf(",", i) > St.IndexOf("(", i) Then
            Dim tt As String = St.Substring(i)
            If tt.IndexOf(")") > tt.IndexOf(",") Then
                Dim PUP As String = tt.Substring(tt.IndexOf("(") + 1)
                PUP = PUP.Substring(0, PUP.IndexOf(")"))
                Dim Temp() As String = PUP.Split(New Char() {","})
                Dim posX As Double
                Dim posY As Double
                Try
                    posX = Double.Parse(Temp(0), System.Globalization.CultureInfo.InvariantCulture)
                Catch ex As Exception

                End Try
                Try
                    posY = Double.Parse(Temp(1), System.Globalization.CultureInfo.InvariantCulture)

                Catch ex As Exception

                End Try
                PtsREF.Add(New Drawing.PointF(posX, posY))
                i = St.IndexOf(")", i) + 1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects MAP point lines. MMPXY lines give pixel positions from comma fields 2 and 3 into
    ''' PtsREF; MMPLL lines give longitude and latitude from fields 2 and 3 into Pts. A line with a
    ''' field that does not parse is dropped whole rather than stored as 0.
    ''' </summary>
    Public Sub GetPointsMAP(ByVal Temp() As String, ByVal NbPts As Integer)
        Dim i As Integer = 0

        Do While i < Temp.Length
            Dim Ligne As String = Temp(i).Replace(Microsoft.VisualBasic.vbLf, "").Replace(Microsoft.VisualBasic.vbCr, "")
            If Ligne <> "" Then
                Ligne = Ligne.TrimStart(New Char() {})
                ' Example: "MMPXY,1,120,340" splits into four fields and adds the pixel point
                ' (120, 340); Double.Parse also accepts the spaces in "MMPLL,1, 2.35, 48.85".
                If Ligne.ToUpper.StartsWith("MMPXY") Then
                    Dim Temp3() As String = Ligne.Split(",")
                    If Temp3.Length > 3 Then
                        Dim PtOk As Boolean = True
                        Dim posX As Double
                        Dim posY As Double
                        Try
                            posX = Double.Parse(Temp3(2), System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            PtOk = False
                        End Try
                        Try
                            posY = Double.Parse(Temp3(3), System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            PtOk = False
                        End Try
                        If PtOk Then
                            PtsREF.Add(New Drawing.PointF(posX, posY))
                        End If
                    End If
                End If
                If Ligne.ToUpper.StartsWith("MMPLL") Then
                    Dim Temp3() As String = Ligne.Split(",")
                    If Temp3.Length > 3 Then
                        Dim PtOk As Boolean = True
                        Dim posX As Double
                        Dim posY As Double
                        Try
                            posX = Double.Parse(Temp3(2), System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            PtOk = False
                        End Try
                        Try
                            posY = Double.Parse(Temp3(3), System.Globalization.CultureInfo.InvariantCulture)
                        Catch ex As Exception
                            PtOk = False
                        End Try
                        If PtOk Then
                            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(posX, posY))
                        End If
                    End If
                End If
            End If
            i += 1
        Loop
        ' Pairs are matched by position in the two lists, so the k-th MMPXY line goes with the
        ' k-th MMPLL line.
        If Pts.Count = PtsREF.Count And Pts.Count > 1 Then
            IsMap = True
        End If
    End Sub

    ''' <summary>
    ''' Reads one comma-separated line with pixel X and Y in fields 2 and 3 and projected X and Y in
    ''' fields 14 and 15, adding both points only when all four convert. Dots become commas, and the
    ''' strings are converted implicitly to Double through the current culture. A missing field
    ''' throws inside its Try and marks the line as failed.
    ''' </summary>
    Public Function GetPointsMAP_old(ByVal St As String) As Boolean
        Dim Temp() As String = St.Split(New Char() {","})
        Dim FinOk As Boolean = True
        Dim posX As Double
        Dim posY As Double
        Dim REFposX As Double
        Dim REFposY As Double
        Try
            REFposX = Temp(2).Replace(".", ",").Trim
        Catch ex As Exception
            FinOk = False
        End Try
        Try
            REFposY = Temp(3).Replace(".", ",").Trim
        Catch ex As Exception
            FinOk = False
        End Try

        Try
            posX = Temp(14).Replace(".", ",").Trim
        Catch ex As Exception
            FinOk = False
        End Try
        Try
            posY = Temp(15).Replace(".", ",").Trim
        Catch ex As Exception
            FinOk = False
        End Try
        If FinOk Then
            Pts.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(posX, posY))
            PtsREF.Add(New Drawing.PointF(REFposX, REFposY))
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Computes ImageProjectedBounds. With no pixel points, it is the bounding box of Pts and needs
    ''' at least two points. With pixel points, the image must exist and the lists must match in
    ''' length. The box of the projected points, converted to the map's projection where possible,
    ''' is then stretched to the whole image using the box of the pixel points. Only the two boxes
    ''' are used, so the pairing of individual points and any rotation do not change the result.
    ''' </summary>
    Public Function GetBounds(ByVal IsDalles As Boolean, ByVal IsImageSize As Boolean)
        If PtsREF.Count = 0 Then
            If Pts.Count > 1 Then
                Dim P1 As Selrazo.Parseur.GeoProjections.MyTriPoint = Pts(0)
                Dim Origine As Double = P1.X
                Dim Remote As Double = P1.X
                Dim OrigineY As Double = P1.Y
                Dim RemoteY As Double = P1.Y
                Dim U As Integer
                For U = 1 To Pts.Count - 1
                    P1 = Pts(U)
                    If P1.X < Origine Then Origine = P1.X
                    If P1.X > Remote Then Remote = P1.X

                    If P1.Y < OrigineY Then OrigineY = P1.Y
                    If P1.Y > RemoteY Then RemoteY = P1.Y
                Next
                ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(Origine, OrigineY, Remote - Origine, RemoteY - OrigineY)
                ' ImageSize is reloaded only on request; the box just computed does not depend on
                ' it.
                If IsImageSize AndAlso System.IO.File.Exists(ImageFile.FullName) Then
                    Dim BMP As New Drawing.Bitmap(ImageFile.FullName)
                    ImageSize = BMP.PhysicalDimension
                    BMP.Dispose()
                End If
            End If
        Else
            ' With unequal counts or no image on disk nothing changes, and the previous bounds
            ' stay.
            If System.IO.File.Exists(ImageFile.FullName) AndAlso Pts.Count = PtsREF.Count Then

                If IsImageSize Then
                    Dim BMP As New Drawing.Bitmap(ImageFile.FullName)
                    ImageSize = BMP.PhysicalDimension
                    BMP.Dispose()
                End If

                ' Both boxes start at the first pair and are widened over the rest, giving the
                ' minimum and maximum X and Y of each list.
                Dim P1 As Selrazo.Parseur.GeoProjections.MyTriPoint = Pts(0)
                Dim R1 As Drawing.PointF = PtsREF(0)

                Dim Origine As Double = P1.X
                Dim Remote As Double = P1.X
                Dim OrigineY As Double = P1.Y
                Dim RemoteY As Double = P1.Y

                Dim OrigineREF As Double = R1.X
                Dim RemoteREF As Double = R1.X
                Dim OrigineYREF As Double = R1.Y
                Dim RemoteYREF As Double = R1.Y

                Dim U As Integer
                For U = 1 To Pts.Count - 1
                    P1 = Pts(U)
                    R1 = PtsREF(U)
                    If P1.X < Origine Then Origine = P1.X
                    If P1.X > Remote Then Remote = P1.X

                    If P1.Y < OrigineY Then OrigineY = P1.Y
                    If P1.Y > RemoteY Then RemoteY = P1.Y

                    If R1.X < OrigineREF Then OrigineREF = R1.X
                    If R1.X > RemoteREF Then RemoteREF = R1.X

                    If R1.Y < OrigineYREF Then OrigineYREF = R1.Y
                    If R1.Y > RemoteYREF Then RemoteYREF = R1.Y
                Next
                ' MAP points are longitude/latitude, so the two corners are transformed from a
                ' clone of ProjByID(1000), set to decimal degrees, into the raster's projection.
                If IsMap And mProjection IsNot Nothing Then
                    Dim oMyProjectionTransform As New Parseur.GeoProjections.MyProjectionTransform
                    Dim SD As Selrazo.Parseur.GeoProjections.IProjection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Selrazo.Parseur.GeoProjections.IProjection)
                    SD.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                    SD.AngleUnite = Parseur.GeoProjections.IProjection.UniteAngle.DEGRESDECIMAUX
                    Dim SS As Selrazo.Parseur.GeoProjections.IProjection
                    SS = mProjection
                    oMyProjectionTransform.ProjectionSource = SD
                    oMyProjectionTransform.ProjectionDestination = SS
                    Dim P1R As Selrazo.Parseur.GeoProjections.MyTriPoint = oMyProjectionTransform.Transform(New Parseur.GeoProjections.MyTriPoint(Origine, OrigineY))
                    Dim P2R As Selrazo.Parseur.GeoProjections.MyTriPoint = oMyProjectionTransform.Transform(New Parseur.GeoProjections.MyTriPoint(Remote, RemoteY))
                    ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(P1R.X, P1R.Y, P2R.X - P1R.X, P2R.Y - P1R.Y)
                ElseIf mProjection IsNot Nothing And oP IsNot Nothing Then

                    If oP.oC IsNot Nothing Then

                        If oP.oC.Projection IsNot Nothing Then
                            Dim oMyProjectionTransform As New Parseur.GeoProjections.MyProjectionTransform
                            Dim SD As Selrazo.Parseur.GeoProjections.IProjection
                            SD = mProjection
                            Dim SS As Selrazo.Parseur.GeoProjections.IProjection
                            SS = oP.oC.Projection
                            oMyProjectionTransform.ProjectionSource = SD
                            oMyProjectionTransform.ProjectionDestination = SS
                            Dim P1R As Selrazo.Parseur.GeoProjections.MyTriPoint = oMyProjectionTransform.Transform(New Parseur.GeoProjections.MyTriPoint(Origine, OrigineY))
                            Dim P2R As Selrazo.Parseur.GeoProjections.MyTriPoint = oMyProjectionTransform.Transform(New Parseur.GeoProjections.MyTriPoint(Remote, RemoteY))
                            ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(P1R.X, P1R.Y, P2R.X - P1R.X, P2R.Y - P1R.Y)
                        Else
                            ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(Origine, OrigineY, Remote - Origine, RemoteY - OrigineY)
                        End If
                    Else
                        ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(Origine, OrigineY, Remote - Origine, RemoteY - OrigineY)
                    End If

                Else
                    ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(Origine, OrigineY, Remote - Origine, RemoteY - OrigineY)
                End If
                ' QZ expresses the pixel box as fractions of the image, and Echelle is the
                ' projected size of the whole image. Example: a 1000 × 800 image, pixel points
                ' (100, 100) and (900, 700), and a projected box from (1000, 2000) to (5000, 5000)
                ' give QZ (0.1, 0.125, 0.8, 0.75) and Echelle (5000, 4000).
                Dim QZ As New Selrazo.Parseur.GeoProjections.MyRectangleF(OrigineREF / ImageSize.Width, OrigineYREF / ImageSize.Height, (RemoteREF - OrigineREF) / ImageSize.Width, (RemoteYREF - OrigineYREF) / ImageSize.Height)
                Dim Echelle As New Drawing.SizeF(ImageProjectedBounds.Width / QZ.Width, ImageProjectedBounds.Height / QZ.Height)
                ' Pixel rows grow downward while projected Y grows upward, so the gap below the
                ' box is the part of the image under QZ's bottom. Continuing the example, with
                ' Bottom taken as Y + Height = 0.875: X = 1000 − 0.1 × 5000 = 500 and Y = 2000 −
                ' 0.125 × 4000 = 1500, for a size of 5000 × 4000.
                ImageProjectedBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(ImageProjectedBounds.X - QZ.X * Echelle.Width, ImageProjectedBounds.Y - (1 - QZ.Bottom) * Echelle.Height, Echelle.Width, Echelle.Height)

                ' Clearing drops the tile records without deleting their files; SetDalle then adds
                ' a single tile for the whole image.
                If IsDalles Then
                    ArrayTAB.Clear()
                    SetDalle()
                End If

            End If
        End If
    End Function

    ''' <summary>
    ''' Recomputes the bounds from the current points, keeping the current ImageSize. When pixel
    ''' points are present, it also resets ArrayTAB to a single whole-image tile.
    ''' </summary>
    Public Sub RecalculBounds()
        GetBounds(True, False)
    End Sub

    ''' <summary>
    ''' Writes the control points to a .mir next to the reference file, so FullPath "C:\x\plan.tab"
    ''' gives "C:\x\plan.mir". Nothing is written when the counts differ or no image is known, and
    ''' with Recreer False an existing .mir is kept. The file holds a Fichier line with the image
    ''' name, an optional Projection line, then one GetLigne line per pair, in the layout the MIR
    ''' parser reads.
    ''' </summary>
    Public Function SaveMIR(ByVal Recreer As Boolean)
        If Pts.Count = PtsREF.Count AndAlso ImageFile IsNot Nothing Then

            Dim NomImage As String = ImageFile.Name
            If Not System.IO.File.Exists(FullPath.Substring(0, FullPath.LastIndexOf(".")) & ".mir") Or Recreer Then
                Dim FS As New System.IO.FileStream(FullPath.Substring(0, FullPath.LastIndexOf(".")) & ".mir", System.IO.FileMode.Create)
                Dim SW As New System.IO.StreamWriter(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
                SW.WriteLine("Fichier """ & NomImage & """")
                If mProjection IsNot Nothing Then SW.WriteLine("Projection " & mProjection.ProjID.ToString & "," & mProjection.AngleUnite.ToString & "," & mProjection.Unite.ToString & "," & mProjection.TypeCoord.ToString)
                ' The loop runs over PtsREF while GetLigne indexes Pts with the same i, which the
                ' equal-count test above allows.
                For i As Integer = 0 To PtsREF.Count - 1
                    SW.WriteLine(GetLigne(i))
                Next
                SW.Close()
                FS.Close()
            End If
        End If
    End Function

    Private Function GetLigne(ByVal i As Integer) As String
        ' Points are already in the raster's projection, the one written on the Projection line.
        Dim P As Selrazo.Parseur.GeoProjections.MyTriPoint = Pts(i)
        Dim PREF As Drawing.PointF = PtsREF(i)

        ' ToString uses the current culture, so a decimal comma is turned into a dot for the
        ' invariant parse in GetPointsMIR. Example: Pts(0) (1000.5, 2000) with PtsREF(0) (0, 0)
        ' gives (1000.5,2000) (0,0) Label "Pt 0".
        Dim St As String = "(" & P.X.ToString.Replace(",", ".") & "," & P.Y.ToString.Replace(",", ".").ToString & ") "
        St = St & "(" & PREF.X.ToString.Replace(",", ".") & "," & PREF.Y.ToString.Replace(",", ".").ToString & ") Label ""Pt " & i.ToString & """"
        Return St
    End Function

    ''' <summary>
    ''' Draws a preview of the whole image, stretched to S at the origin of g and ignoring
    ''' georeferencing; the full image is loaded on each call.
    ''' </summary>
    Public Sub DrawApercu(ByVal g As Drawing.Graphics, ByVal S As Drawing.Size)
        If ImageFile Is Nothing Then Exit Sub
        If System.IO.File.Exists(ImageFile.FullName) Then
            Dim Bitmap As New System.Drawing.Bitmap(ImageFile.FullName)
            If IsTransparent Then Bitmap.MakeTransparent(ColorTransparent)
            Dim Bitmap2 As New Drawing.Bitmap(Bitmap, S.Width, S.Height)
            g.DrawImage(Bitmap2, 0, 0)
            Bitmap2.Dispose()
            Bitmap.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Tiles are built lazily: on the first draw, or after ArrayTAB has been emptied, CreerDalles
    ''' cuts the image or adds one whole-image tile. Each tile is then drawn in map coordinates.
    ''' </summary>
    Public Sub Draw(ByVal g As Drawing.Graphics)
        If ImageFile Is Nothing Then Exit Sub

        If ArrayTAB.Count = 0 And System.IO.File.Exists(ImageFile.FullName) Then
            Dim B As New Drawing.Bitmap(ImageFile.FullName)
            CreerDalles(B)
            B.Dispose()
        End If

        Dim Dalle As MyTabRaster
        For Each Dalle In ArrayTAB
            Draw(g, Dalle)
        Next
    End Sub

    ''' <summary>
    ''' Draws one tile in map screen coordinates. Bounds are recomputed on every call with
    ''' GetBounds(False, False), which neither resets tiles nor reloads the size. The whole raster
    ''' is skipped when its screen box misses the map's Bounds. oP and oP.oC must be set.
    ''' </summary>
    Public Sub Draw(ByVal g As Drawing.Graphics, ByVal Dalle As MyTabRaster)
        GetBounds(False, False)
        Dim RE As Drawing.RectangleF
        Dim ImageProjectedBoundsGlobal As Selrazo.Parseur.GeoProjections.MyRectangleF

        RE = oP.oC.GetBoundsPBoxFromReelCoordonnees(ImageProjectedBounds)

        If Not oP.oC.Bounds.ToRectangleF.IntersectsWith(RE) Then Exit Sub

        Dim WidthSrc, WidthDest, HeightSrc, HeightDest As Double
        Dim ProjectionSource As Selrazo.Parseur.GeoProjections.IProjection = Me.oP.oC.Projection

        Dim RectREFGLOBAL As Parseur.GeoProjections.MyRectangleF

        ' The tile is placed by its position as a fraction of OrigineBounds, and those fractions
        ' are applied to the rectangle oP.oC.Bounds.
        RectREFGLOBAL = Me.oP.oC.OrigineBounds
        ImageProjectedBoundsGlobal = Me.oP.oC.Bounds

        Dim RectREF, CetteMapREF As Drawing.RectangleF
        Dim CetteMapMyTri As Parseur.GeoProjections.MyTriPointArray

        RectREF = Dalle.GetReelBounds
        CetteMapREF = Dalle.GetBounds()
        CetteMapMyTri = New Parseur.GeoProjections.MyTriPointArray
        CetteMapMyTri.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectREF.X, RectREF.Y))
        CetteMapMyTri.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectREF.Right, RectREF.Bottom))

        ' Example: OrigineBounds (0, 0, 10000, 10000) and tile corners (2000, 3000) and (3000,
        ' 4000) give WidthSrc 0.2, HeightSrc 0.4 and both sizes 0.1. With Bounds (0, 0, 800, 800)
        ' the tile lands at X 160, with a size of 80 × 80.
        WidthSrc = (CetteMapMyTri(0).X - RectREFGLOBAL.X) / RectREFGLOBAL.Width
        HeightSrc = (CetteMapMyTri(1).Y - RectREFGLOBAL.Y) / RectREFGLOBAL.Height
        WidthDest = (CetteMapMyTri(1).X - CetteMapMyTri(0).X) / RectREFGLOBAL.Width
        HeightDest = (CetteMapMyTri(1).Y - CetteMapMyTri(0).Y) / RectREFGLOBAL.Height

        Dim W As Double = ImageProjectedBoundsGlobal.Width * WidthDest
        Dim H As Double = ImageProjectedBoundsGlobal.Height * HeightDest
        Dim X As Double = ImageProjectedBoundsGlobal.X + WidthSrc * ImageProjectedBoundsGlobal.Width
        ' The vertical fraction counts from the bottom, so it is flipped: 1 − 0.4 = 0.6 of 800
        ' puts the tile's top at y 480.
        Dim y As Double = ImageProjectedBoundsGlobal.Y + ((1 - HeightSrc) * ImageProjectedBoundsGlobal.Height)

        ' Tiles whose screen rectangle misses the visible clip area are skipped before their file
        ' is opened.
        Dim ClipBox As Drawing.RectangleF = g.VisibleClipBounds
        Dim ReelBoundsActeur As New Drawing.RectangleF(X, y, W, H)
        Dim Intersection As Drawing.RectangleF = Drawing.RectangleF.Intersect(ClipBox, ReelBoundsActeur)
        If Intersection.Width = 0 Or Intersection.Height = 0 Then
            Exit Sub
        End If
        If Not System.IO.File.Exists(Dalle.FullPath) Then Exit Sub
        Dim Bitmap As New System.Drawing.Bitmap(Dalle.FullPath)

        Dim CloneBitmap As System.Drawing.Bitmap
        ' The tile is copied into a 32-bit RGB bitmap before drawing. A failing MakeTransparent is
        ' ignored, and the tile is then drawn without transparency.
        CloneBitmap = Bitmap.Clone(New Drawing.Rectangle(0, 0, Bitmap.Width, Bitmap.Height), Drawing.Imaging.PixelFormat.Format32bppRgb)
        If IsTransparent Then
            Try
                CloneBitmap.MakeTransparent(ColorTransparent)
            Catch ex As Exception

            End Try

        End If

        If Opacite < 100 Then
            Dim imgAttribute As New System.Drawing.Imaging.ImageAttributes
            Dim CM As New System.Drawing.Imaging.ColorMatrix
            ' The colour matrix is the identity except for the alpha row, which is scaled by
            ' Opacite / 100: at 40, each pixel's alpha is multiplied by 0.4.
            Dim NIM As Single(,) = New Single(,) {{1, 0, 0, 0, 0}, {0, 1, 0, 0, 0}, {0, 0, 1, 0, 0}, {0, 0, 0, Opacite / 100, 0}, {0, 0, 0, 0, 1}}
            For i As Int16 = 0 To 4
                For j As Int16 = 0 To 4
                    CM(i, j) = NIM(i, j)
                Next
            Next
            imgAttribute.SetColorMatrix(CM)
            ' Rectangle takes integers, so the position is floored and the size rounded up.
            Dim RectDest As New Drawing.Rectangle(Math.Floor(X), Math.Floor(y), Math.Ceiling(W), Math.Ceiling(H))
            g.DrawImage(CloneBitmap, RectDest, 0, 0, CloneBitmap.Width, CloneBitmap.Height, Drawing.GraphicsUnit.Pixel, imgAttribute)
            imgAttribute.Dispose()
        Else
            Try
                g.DrawImage(CloneBitmap, New Drawing.Rectangle(Math.Floor(X), Math.Floor(y), Math.Ceiling(W), Math.Ceiling(H)), New Drawing.Rectangle(0, 0, CloneBitmap.Width, CloneBitmap.Height), Drawing.GraphicsUnit.Pixel)
            Catch ex As Exception
                ' A drawing error is handed to the message system rather than propagated, and the
                ' bitmaps are still disposed below.
                Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
            End Try

        End If

        CloneBitmap.Dispose()
        Bitmap.Dispose()
    End Sub

    ''' <summary>
    ''' Draws every tile in pixel space at its pixel origin, with no projection or clipping. Each
    ''' tile, a whole-image one included, is stretched to DalleX × DalleY.
    ''' </summary>
    Public Sub DrawBrute(ByVal g As Drawing.Graphics)
        Dim i As Integer
        For i = 0 To ArrayTAB.Count - 1
            DrawBrute(g, ArrayTAB(i))
        Next
    End Sub

    ''' <summary>
    ''' Same transparency and opacity handling as Draw, but the tile is placed at (Dalle.X, Dalle.Y)
    ''' in pixels.
    ''' </summary>
    Public Sub DrawBrute(ByVal g As Drawing.Graphics, ByVal Dalle As MyTabRaster)
        If Not System.IO.File.Exists(Dalle.FullPath) Then Exit Sub
        Dim Bitmap As New System.Drawing.Bitmap(Dalle.FullPath)

        Dim CloneBitmap As System.Drawing.Bitmap
        CloneBitmap = Bitmap.Clone(New Drawing.Rectangle(0, 0, Bitmap.Width, Bitmap.Height), Drawing.Imaging.PixelFormat.Format32bppRgb)
        If IsTransparent Then CloneBitmap.MakeTransparent(ColorTransparent)

        If Opacite < 100 Then
            Dim imgAttribute As New System.Drawing.Imaging.ImageAttributes
            Dim CM As Drawing.Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix
            Dim NIM As Single(,) = New Single(,) {{1, 0, 0, 0, 0}, {0, 1, 0, 0, 0}, {0, 0, 1, 0, 0}, {0, 0, 0, Opacite / 100, 0}, {0, 0, 0, 0, 1}}
            Dim i, j As Int16
            For i = 0 To 4
                For j = 0 To 4
                    CM(i, j) = NIM(i, j)
                Next
            Next
            imgAttribute.SetColorMatrix(CM)
            Dim PosX As Integer = Dalle.X
            Dim PosY As Integer = Dalle.Y
            Dim RectDest As New Drawing.Rectangle(Math.Floor(PosX), Math.Floor(PosY), Math.Ceiling(DalleX), Math.Ceiling(DalleY))
            g.DrawImage(CloneBitmap, RectDest, 0, 0, CloneBitmap.Width, CloneBitmap.Height, Drawing.GraphicsUnit.Pixel, imgAttribute)
            imgAttribute.Dispose()
        Else
            Dim PosX As Integer = Dalle.X
            Dim PosY As Integer = Dalle.Y
            Dim RectDest As New Drawing.Rectangle(Math.Floor(PosX), Math.Floor(PosY), Math.Ceiling(DalleX), Math.Ceiling(DalleY))
            Dim RectSrc As New Drawing.Rectangle(0, 0, CloneBitmap.Width, CloneBitmap.Height)
            g.DrawImage(CloneBitmap, RectDest, RectSrc, Drawing.GraphicsUnit.Pixel)
        End If

        CloneBitmap.Dispose()
        Bitmap.Dispose()
    End Sub

    ''' <summary>
    ''' Cuts the image into blocks of DalleX × DalleY starting at pixel (0, 0), column by column,
    ''' raising a progress event before each block. The loops run up to and including ImageSize, so
    ''' a 2500 × 1200 image with 1000-pixel tiles gives i = 0, 1000, 2000 and j = 0, 1000, six
    ''' blocks in all. Returns Nothing when the image file no longer exists.
    ''' </summary>
    Private Function GetSousImage(ByVal B As Drawing.Bitmap) As System.Collections.ArrayList
        If Not ImageFile.Exists Then Exit Function
        ' This local list is separate from the ArrayTAB field, which is not touched here.
        Dim ArrayTAB As New ArrayList
        Dim i, j As Integer
        For i = 0 To CInt(ImageSize.Width) Step 1 * DalleX
            For j = 0 To CInt(ImageSize.Height) Step 1 * DalleY
                RaiseEvent ChargementEnCours("Création des sous image : X = " & i.ToString & " ,Y = " & j.ToString)
                ArrayTAB.Add(GetSousImage(B, i, j))
            Next
        Next
        Return ArrayTAB
    End Function

    ''' <summary>
    ''' Saves one block with its top-left at pixel (i, j) to a file under Dalles and returns its
    ''' record. The crop is limited to the bitmap, so at i = 2000 on a 2500-pixel-wide image only
    ''' 500 columns are copied, while the record's Width stays DalleX.
    ''' </summary>
    Private Function GetSousImage(ByVal B As Drawing.Bitmap, ByVal i As Integer, ByVal j As Integer) As MySousImage
        If Not ImageFile.Exists Then Exit Function
        Dim LargeurCorrigee As Integer = 1 * DalleX
        Dim HauteurCorrigee As Integer = 1 * DalleY

        Do While i + LargeurCorrigee - DalleX > B.Width
            LargeurCorrigee -= DalleX
        Loop
        Do While j + HauteurCorrigee - DalleY > B.Height
            HauteurCorrigee -= DalleY
        Loop

        Dim BB As Drawing.Bitmap
        ' If cropping throws, a blank bitmap of the corrected size and the source's pixel format
        ' is saved in its place.
        Try
            BB = GetCroppedImage(B, i, j, Math.Min(LargeurCorrigee, B.Width - i), Math.Min(HauteurCorrigee, B.Height - j))
        Catch ex As Exception
            BB = New Drawing.Bitmap(LargeurCorrigee, HauteurCorrigee, B.PixelFormat)
        End Try

        Dim FI As System.IO.FileInfo = ImageFile
        Dim NF As String = FI.Name.Substring(0, FI.Name.LastIndexOf(".")) & "_"
        Dim Ni As Integer = CInt(i / DalleX)
        Dim Nj As Integer = CInt(j / DalleY)
        ' Tile files are named from the grid index with two digits: at i = 2000, j = 1000 and
        ' DalleX and DalleY 1000 the suffix is _02-01. They go in Dalles\<image name> beside the image.
        NF &= Format(Ni, "00") & "-" & Format(Nj, "00")
        Dim Dr As System.IO.DirectoryInfo = FI.Directory
        If Not System.IO.Directory.Exists(Dr.FullName & "\" & "Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf("."))) Then
            Dr.CreateSubdirectory("Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf(".")))
        End If
        Dim Repertoire As String = Dr.FullName & "\" & "Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf("."))

        ' GetFreeFile receives the folder, the base name and the image extension without its dot;
        ' the path it returns is where the block is saved.
        NF = Selrazo.Config.Fonctions.GetFreeFile(Repertoire, NF, FI.Extension.Substring(1))

        ' Only these five extensions map to a format; the block is saved in the image's own
        ' format.
        Dim tt As Drawing.Imaging.ImageFormat
        Select Case FI.Extension.ToUpper
            Case ".BMP"
                tt = Drawing.Imaging.ImageFormat.Bmp
            Case ".TIF", ".TIFF"
                tt = Drawing.Imaging.ImageFormat.Tiff
            Case ".JPG"
                tt = Drawing.Imaging.ImageFormat.Jpeg
            Case ".GIF"
                tt = Drawing.Imaging.ImageFormat.Gif
            Case ".PNG"
                tt = Drawing.Imaging.ImageFormat.Png
        End Select
        BB.Save(NF, tt)
        BB.Dispose()
        ' The record keeps the block's file, its pixel origin in the full image and its nominal
        ' size, which SetDalle(MySousImage) uses to place and split it.
        Dim M As New MySousImage
        M.Path = NF
        M.X = i
        M.Y = j
        M.Width = LargeurCorrigee
        M.Height = HauteurCorrigee
        Return M
    End Function

    ''' <summary>
    ''' Copies a Width × Height region starting at (X, Y) into a new bitmap through a raw pixel
    ''' array. Both locks use 32bppArgb over the same width, so both strides are Width × 4 and the
    ''' flat copy keeps the rows aligned; GDI+ converts to and from each bitmap's own pixel format.
    ''' The region must lie inside Original, otherwise LockBits throws.
    ''' </summary>
    Private Function GetCroppedImage(ByVal Original As Drawing.Bitmap, ByVal X As Integer, ByVal Y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Drawing.Bitmap
        Dim RECT As New System.Drawing.Rectangle(X, Y, Width, Height)
        Dim TabARGB() As Integer
        Dim BD As Drawing.Imaging.BitmapData
        BD = Original.LockBits(RECT, Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim BDBuf As IntPtr
        BDBuf = BD.Scan0
        ' Stride is in bytes, so Stride \ 4 is the number of 32-bit pixels per row.
        ReDim TabARGB(BD.Stride \ 4 * BD.Height - 1)
        System.Runtime.InteropServices.Marshal.Copy(BDBuf, TabARGB, 0, TabARGB.Length)
        Original.UnlockBits(BD)

        Dim BBB As New Drawing.Bitmap(Width, Height, Original.PixelFormat)
        Dim B As Drawing.Imaging.BitmapData
        RECT = New Drawing.Rectangle(0, 0, Width, Height)
        B = BBB.LockBits(RECT, Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim BB As IntPtr
        BB = B.Scan0
        System.Runtime.InteropServices.Marshal.Copy(TabARGB, 0, BB, TabARGB.Length)
        BBB.UnlockBits(B)

        Return BBB
    End Function

    ''' <summary>
    ''' Rebuilds the tiles from the image file, but only when ImageSize exceeds twice the tile size
    ''' in either direction; smaller images keep their tiles unchanged.
    ''' </summary>
    Public Sub ReCreerDalles()
        If System.IO.File.Exists(ImageFile.FullName) AndAlso (ImageSize.Width > 2 * DalleX Or ImageSize.Height > 2 * DalleY) Then
            Dim BMP As New Drawing.Bitmap(ImageFile.FullName)
            CreerDalles(BMP)
            BMP.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Replaces ArrayTAB from bitmap B. An image wider than 2 × DalleX or taller than 2 × DalleY is
    ''' cut: with 1000-pixel tiles, 2100 × 900 is cut and 2000 × 2000 is not. Otherwise ArrayTAB
    ''' becomes one whole-image tile.
    ''' </summary>
    Private Sub CreerDalles(ByVal B As Drawing.Bitmap)
        If B.Width > 2 * DalleX Or B.Height > 2 * DalleY Then
            Dim Tab As MyTabRaster
            ' Old tile files are deleted before new ones are made, except a tile that points at
            ' the image itself (compared without case); delete failures are ignored.
            For Each Tab In ArrayTAB
                If Tab.FullPath.ToUpper <> ImageFile.FullName.ToUpper Then
                    Try
                        System.IO.File.Delete(Tab.FullPath)
                    Catch ex As Exception
                    End Try
                End If
            Next
            ArrayTAB.Clear()
            ' SetDalle(MySousImage) turns each block into tile files and tile records.
            Dim ArraySousImage As ArrayList = GetSousImage(B)
            Dim i As Integer
            For i = 0 To ArraySousImage.Count - 1
                SetDalle(ArraySousImage.Item(i))
            Next
        Else
            ArrayTAB.Clear()
            SetDalle()
        End If
    End Sub

    ''' <summary>
    ''' Splits one saved block into tiles. With blocks of nominal size DalleX × DalleY both loops
    ''' run once, giving one tile per block. The block bitmap is opened here and disposed once its
    ''' tiles are saved.
    ''' </summary>
    Private Function SetDalle(ByVal MS As MySousImage)
        MS.Image = New System.Drawing.Bitmap(MS.Path)


        Dim i, j As Integer
        For i = 0 To Int(MS.Width / DalleX) - 1
            For j = 0 To Int(MS.Height / DalleY) - 1
                Dim PosX As Integer = MS.X + DalleX * i
                Dim PosY As Integer = MS.Y + DalleY * j

                RaiseEvent ChargementEnCours("Création des dalles : X = " & PosX.ToString & " ,Y = " & PosY.ToString)

                SetDalle(MS, i, j)
            Next
        Next
        MS.Image.Dispose()

    End Function

    ''' <summary>
    ''' Makes the tile at grid step (i, j) inside the block, names it from its pixel position in the
    ''' full image and records it through CreeTAB. Example: a block at (2000, 1000) with i = j = 0
    ''' and DalleX = DalleY = 1000 gives the suffix _02-01.
    ''' </summary>
    Private Function SetDalle(ByVal MS As MySousImage, ByVal i As Integer, ByVal j As Integer)
        Dim PosX As Integer = MS.X + DalleX * i
        Dim PosY As Integer = MS.Y + DalleY * j
        Dim FI As System.IO.FileInfo = ImageFile
        Dim NF As String = FI.Name.Substring(0, FI.Name.LastIndexOf(".")) & "_"
        Dim Ni As Integer = CInt(PosX / DalleX)
        Dim Nj As Integer = CInt(PosY / DalleX)
        NF &= Format(Ni, "00") & "-" & Format(Nj, "00")
        Dim Dr As System.IO.DirectoryInfo = FI.Directory
        If Not System.IO.Directory.Exists(Dr.FullName & "\" & "Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf("."))) Then
            Dr.CreateSubdirectory("Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf(".")))
        End If

        Dim Repertoire As String = Dr.FullName & "\" & "Dalles" & "\" & FI.Name.Substring(0, FI.Name.LastIndexOf("."))

        NF = Selrazo.Config.Fonctions.GetFreeFile(Repertoire, NF, FI.Extension.Substring(1))

        Dim tt As Drawing.Imaging.ImageFormat
        Select Case FI.Extension.ToUpper
            Case ".BMP"
                tt = Drawing.Imaging.ImageFormat.Bmp
            Case ".TIF", ".TIFF"
                tt = Drawing.Imaging.ImageFormat.Tiff
            Case ".JPG"
                tt = Drawing.Imaging.ImageFormat.Jpeg
            Case ".GIF"
                tt = Drawing.Imaging.ImageFormat.Gif
            Case ".PNG"
                tt = Drawing.Imaging.ImageFormat.Png
        End Select

        'si l'image est superieure a 1000 * 1000
        'alors il faut la ramener à la taille réelle (1000 px *1000px)
        'pour cela on crée une nouvelle image qui sera remplie de couleurs transparentes

        If MS.Image.Width > DalleX Or MS.Image.Height > DalleY Then
            ' A block bigger than one tile is redrawn into a DalleX × DalleY bitmap cleared to
            ' ColorTransparent, copying the region at (i × DalleX, j × DalleY); the new file
            ' becomes the tile.
            Dim BB As New Drawing.Bitmap(DalleX, DalleY)
            Dim G As Drawing.Graphics = Drawing.Graphics.FromImage(BB)
            G.Clear(ColorTransparent)
            G.DrawImage(MS.Image, New Drawing.Rectangle(0, 0, BB.Width, BB.Height), i * DalleX, j * DalleY, BB.Width, BB.Height, Drawing.GraphicsUnit.Pixel)
            G.Dispose()
            BB.Save(NF, tt)
            BB.Dispose()
        Else
            ' A block that fits in one tile is used directly as the tile file, and no new file is
            ' written.
            NF = MS.Path
        End If

        CreeTAB(NF, PosX, PosY)
    End Function

    ''' <summary>
    ''' Creates the record for the tile file at Path whose top-left is pixel (i, j) of the full
    ''' image, writes the tile's .mir through its SaveMIR(True) and appends the record to ArrayTAB.
    ''' EchellePixels is the projected size of one pixel: the bounds divided by ImageSize. In the
    ''' tile record, Pts holds the pixel corners and PtsRef the projected ones, the reverse of this
    ''' class's own lists.
    ''' </summary>
    Public Function CreeTAB(ByVal Path As String, ByVal i As Integer, ByVal j As Integer)
        Dim RectProjectedBounds As Selrazo.Parseur.GeoProjections.MyRectangleF = ImageProjectedBounds
        Dim EchellePixels As Drawing.SizeF = New Drawing.SizeF(ImageProjectedBounds.Width / ImageSize.Width, ImageProjectedBounds.Height / ImageSize.Height)

        Dim PtsRaster As New Selrazo.Parseur.GeoProjections.MyTriPointArray
        PtsRaster.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(0, 0))
        PtsRaster.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(DalleX, DalleY))

        Dim PtsRasterREF As New Selrazo.Parseur.GeoProjections.MyTriPointArray
        ' Tile pixel corners (0,0) and (DalleX,DalleY) are matched to projected corners widened by
        ' one pixel on each side. Rows are counted from the bottom because projected Y grows
        ' upward. Example: an image 2500 px high at 2 units per pixel, bounds at (0,0), tile at i
        ' = j = 1000, tile size 1000, gives (1998, 3002) and (4002, 998).
        PtsRasterREF.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectProjectedBounds.X + (i - 1) * EchellePixels.Width, RectProjectedBounds.Y + (ImageSize.Height - j + 1) * EchellePixels.Height))
        PtsRasterREF.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectProjectedBounds.X + (i + DalleX + 1) * EchellePixels.Width, RectProjectedBounds.Y + (ImageSize.Height - j - DalleY - 1) * EchellePixels.Height))

        Dim NTAB As New MyTabRaster(Me)
        NTAB.FullPath = Path
        NTAB.Pts = PtsRaster
        NTAB.PtsRef = PtsRasterREF
        NTAB.X = i
        NTAB.Y = j

        NTAB.SaveMIR(True)

        ArrayTAB.Add(NTAB)
    End Function

    ''' <summary>
    ''' Adds one tile covering the whole image. The pixel corners (0, 0) and (width, height) are
    ''' paired with the projected corners widened by one pixel: top-left from X and Bottom,
    ''' bottom-right from Right and Y. Example: bounds (500, 1500, 5000, 4000) on a 1000 × 800 image
    ''' give 5 units per pixel and the corners (495, 5505) and (5505, 1495), with Bottom taken as Y
    ''' + Height.
    ''' </summary>
    Public Function SetDalle()
        Dim RectProjectedBounds As Selrazo.Parseur.GeoProjections.MyRectangleF = ImageProjectedBounds
        Dim EchellePixels As Drawing.SizeF = New Drawing.SizeF(ImageProjectedBounds.Width / ImageSize.Width, ImageProjectedBounds.Height / ImageSize.Height)

        Dim PtsRaster As New Selrazo.Parseur.GeoProjections.MyTriPointArray
        PtsRaster.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(0, 0))
        PtsRaster.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(ImageSize.Width, ImageSize.Height))

        Dim PtsRasterREF As New Selrazo.Parseur.GeoProjections.MyTriPointArray
        PtsRasterREF.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectProjectedBounds.X - EchellePixels.Width, RectProjectedBounds.Bottom + EchellePixels.Height))
        PtsRasterREF.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(RectProjectedBounds.Right + EchellePixels.Width, RectProjectedBounds.Y - EchellePixels.Height))

        Dim NTAB As New MyTabRaster(Me)
        ' The tile's file is the image itself, which is why CreerDalles keeps such a file when it
        ' deletes old tiles.
        NTAB.FullPath = ImageFile.FullName
        NTAB.Pts = PtsRaster
        NTAB.PtsRef = PtsRasterREF
        NTAB.X = 0
        NTAB.Y = 0

        ' This passes False to the tile's SaveMIR, where CreeTAB passes True.
        NTAB.SaveMIR(False)

        ArrayTAB.Add(NTAB)
    End Function

    ''' <summary>
    ''' Writes a .mir for an image of the current map view saved at Path. The screen corners (0, 0)
    ''' and (Picture.Width, Picture.Height) are converted to real coordinates by the map and paired
    ''' with those pixel positions, so an 800 × 600 picture gives the pixel pairs (0,0) and
    ''' (800,600). When the map has a projection, the Projection line uses its GetString form.
    ''' </summary>
    Public Shared Function CreeMIRFile(ByVal Path As String, ByVal CC As Selrazo.Carte.Base.Divers.ICarteControl)
        Dim NomImage As String = Path.Substring(Path.LastIndexOf("\") + 1)
        Dim PtUp As Selrazo.Parseur.GeoProjections.MyTriPoint = CC.Carte.GetReelCoordonneesFromPTPBox(0, 0)
        Dim PtDown As Selrazo.Parseur.GeoProjections.MyTriPoint = CC.Carte.GetReelCoordonneesFromPTPBox(CC.Picture.Width, CC.Picture.Height)
        Dim FS As New System.IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".mir", System.IO.FileMode.Create)
        Dim SW As New System.IO.StreamWriter(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
        SW.WriteLine("Fichier """ & NomImage & """")
        If CC.Carte IsNot Nothing AndAlso CC.Carte.Projection IsNot Nothing Then SW.WriteLine("Projection " & CC.Carte.Projection.GetString)
        ' Points are written in the (x,y) (px,py) layout that GetPointsMIR reads, with decimal
        ' commas turned into dots.
        SW.WriteLine("(" & PtUp.X.ToString.Replace(",", ".") & "," & PtUp.Y.ToString.Replace(",", ".").ToString & ") (0,0)")
        SW.WriteLine("(" & PtDown.X.ToString.Replace(",", ".") & "," & PtDown.Y.ToString.Replace(",", ".") & ") (" & CC.Picture.Width.ToString & "," & CC.Picture.Height.ToString & ")")
        SW.Close()
        FS.Close()
    End Function

#Region "A"

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Builds through the constructor, which re-reads the reference file, may rewrite its .mir
        ' and may already add a whole-image tile. The source's tiles then replace it.
        Dim TIF As New MyRaster(FullPath, oP)
        TIF.ColorTransparent = ColorTransparent
        TIF.IsTransparent = IsTransparent
        TIF.Opacite = Opacite
        TIF.oP = oP

        ' Any tiles the constructor added are discarded and replaced by clones of this instance's
        ' tiles, made by MyTabRaster.Clone.
        TIF.ArrayTAB.Clear()
        Dim RR As MyTabRaster
        For Each RR In ArrayTAB
            TIF.ArrayTAB.Add(RR.Clone)
        Next
        Return TIF
    End Function

#End Region

    ''' <summary>
    ''' Dispose does no work, so disposing an instance leaves its tile files and lists as they are.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose

    End Sub
End Class

End Namespace
