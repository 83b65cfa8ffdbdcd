' Holds a list of georeferenced raster images for a map, and finds, loads, bounds and draws them.
' Rasters enter through Add or through Open. Add takes one image path and uses the first sidecar
' file that fits. Open scans a whole directory format by format. The Is...File tests read each
' candidate file to decide whether it points to an existing image. The map held in oC supplies
' progress callbacks, zoom, bounds and bitmap layers, so oC must be set before Draw or Redraw run;
' Redraw renders the rasters into tiled bitmaps through Draw and passes each tile to the map with
' SaveCalque.
Imports System.IO
Imports System
Imports System.Text
Imports System.Collections
Imports System.Drawing


Namespace Couches.Rasters
''' <summary>
''' Collection of MyRaster items backed by CollectionBase's List; it clones and disposes its items
''' along with itself.
''' </summary>
Public Class MyRasters
    Inherits CollectionBase
    Implements System.ICloneable, IDisposable

    ''' <summary>
    ''' The map this collection belongs to; Open and SetParentCarte set it, and Add by path, Draw
    ''' and Redraw read it.
    ''' </summary>
    Public oC As Carte.Base.Divers.ICarte
    Event ChargementEnCours(ByVal St As String)
    ''' <summary>
    ''' Draw paints only when the map's zoom factor lies strictly between ZoomLimiteInf and
    ''' ZoomLimiteSup; with the defaults, a zoom of exactly 0 or 1000 draws nothing.
    ''' </summary>
    Public ZoomLimiteSup As Double = 1000
    Public ZoomLimiteInf As Double = 0

    Default Public Overloads Property Item(ByVal Index As Integer) As MyRaster
        Get
            ' An index outside 0..Count-1 makes List throw; the exception is swallowed, so the
            ' getter returns Nothing instead.
            Try
                Return List(Index)
            Catch mye As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyRaster)
            List(Index) = Value
        End Set
    End Property

    Default Public Overloads ReadOnly Property Item(ByVal ID As String) As MyRaster
        Get
            ' Compares IDs without regard to case and returns the first match in list order; when
            ' nothing matches the result is Nothing.
            Try
                Dim i As Integer
                For i = 0 To List.Count - 1
                    If CType(List(i), MyRaster).ID.ToUpper = ID.ToUpper Then
                        Return List(i)
                    End If
                Next
            Catch mye As Exception
            End Try
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The files of Rep whose name fits Motif (* and ?) in any case, as Windows finds them: Mono's
    ''' GetFiles tells the case of a pattern apart.
    ''' </summary>
    Friend Shared Function GetFichiers(ByVal Rep As DirectoryInfo, ByVal Motif As String) As FileInfo()
        ' The pattern is escaped first, then the escaped * and ? become .* and ., anchored at both
        ' ends. Example: plan.t*fw becomes ^plan\.t.*fw$, which matches plan.tfw and PLAN.TFW.
        Dim R As New RegularExpressions.Regex("^" & RegularExpressions.Regex.Escape(Motif).Replace("\*", ".*").Replace("\?", ".") & "$", RegularExpressions.RegexOptions.IgnoreCase)
        Return Array.FindAll(Rep.GetFiles, Function(F) R.IsMatch(F.Name))
    End Function

    ''' <summary>
    ''' This overload sets oP before storing, so rasters added through it point back to this
    ''' collection.
    ''' </summary>
    Public Overloads Sub Add(ByVal Lig As MyRaster)
        Lig.oP = Me
        List.Add(Lig)
    End Sub

    ''' <summary>
    ''' Adds one raster for the first sidecar found, in this order: .MIR, .TAB, world file, .MAP,
    ''' .TIF, .TIFF. A candidate whose image is already listed falls through to the next format. If
    ''' nothing is added, a message box is shown.
    ''' </summary>
    Public Overloads Sub Add(ByVal FichierImage As String)
        Dim R As MyRaster
        ' suppression de l'extension
        Dim St As String = FichierImage.Substring(0, FichierImage.LastIndexOf("."))
        Dim StrRep As String = Path.GetDirectoryName(St)
        St = Path.GetFileName(St)
        Dim ext As String = FichierImage.Substring(FichierImage.LastIndexOf(".") + 1)
        Dim Repertoire As New DirectoryInfo(StrRep)

        ' Exactly one .MIR match is required; with zero or several matches this format is skipped.
        Dim FicsMIR() As FileInfo = GetFichiers(Repertoire, St & ".MIR")
        ' recherche des fichiers .MIR
        If FicsMIR.Length = 1 AndAlso IsMIRRasterFile(FicsMIR(0)) Then
            R = New MyRaster(FicsMIR(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If

        Dim FicsTAB() As FileInfo = GetFichiers(Repertoire, St & ".TAB")
        ' recherche des fichiers .TAB
        If FicsTAB.Length = 1 AndAlso IsTABRasterFile(FicsTAB(0)) Then
            R = New MyRaster(FicsTAB(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If
        'recherche des fichiers  .*w 
        Dim Fics() As FileInfo = GetFichiers(Repertoire, St & "." & ext.Substring(0, 1) & "*" & ext.Substring(ext.Length - 1, 1) & "w")
        If Fics.Length > 0 AndAlso Not RasterExiste(Fics(0).FullName) Then
            R = New MyRaster(Fics(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If
        'recherche des fichiers  .map 
        Dim FicsMAP() As FileInfo = GetFichiers(Repertoire, St & ".MAP")
        ' .MAP and GeoTIFF candidates also need a map with a projection in oC; without one they
        ' are skipped and the message appears.
        If FicsMAP.Length > 0 AndAlso IsMAPRasterFile(FicsMAP(0)) AndAlso Not RasterExiste(FicsMAP(0).FullName) AndAlso Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing Then
            R = New MyRaster(FicsMAP(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If
        'recherche des fichiers  .tif 
        Dim FicsTIF() As FileInfo = GetFichiers(Repertoire, St & ".TIF")
        If FicsTIF.Length > 0 AndAlso IsGEOTIFFFile(FicsTIF(0).FullName) AndAlso Not RasterExiste(FicsTIF(0).FullName) AndAlso Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing Then
            R = New MyRaster(FicsTIF(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If
        'recherche des fichiers  .tiff 
        Dim FicsTIFF() As FileInfo = GetFichiers(Repertoire, St & ".TIFF")
        If FicsTIFF.Length > 0 AndAlso IsGEOTIFFFile(FicsTIFF(0).FullName) AndAlso Not RasterExiste(FicsTIFF(0).FullName) AndAlso Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing Then
            R = New MyRaster(FicsTIFF(0).FullName, Me)
            If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                Me.Add(R)
                Exit Sub
            End If
        End If

        ' Reached only when every format above was missing, rejected or already loaded.
        MsgBox("Le fichier " & FichierImage & " n'est pas géoréférencé (associé à un fichier .tab ou ." & ext.Substring(0, 1) & "*" & ext.Substring(ext.Length - 1, 1) & ".Si vous voulez le géoréférencer, vous pouvez l'importer en tant qu'image de fond, le placer sur la carte, puis le géoréférencer", MsgBoxStyle.Information, CONFIG.LANGMESSAGES.GetStringByNumber("Avertissement"))
    End Sub

    Public Overloads Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored silently rather than thrown.
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
        Catch mye As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the string Item getter, this comparison is case-sensitive; scanning from the end
    ''' removes the last raster with that ID and then stops.
    ''' </summary>
    Public Overloads Sub Remove(ByVal ID As String)
        Dim i As Integer
        For i = List.Count - 1 To 0 Step -1
            If CType(List(i), MyRaster).ID = ID Then
                Me.Remove(i)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Scans a directory and adds every raster found, format by format in the same order as Add;
    ''' within each format, a raster whose image is already listed is skipped. Cs is used before any
    ''' null test, so it must not be Nothing.
    ''' </summary>
    Public Sub Open(ByVal Rep As String, ByVal Cs As Carte.Base.Divers.ICarte)
        Dim i As Integer
        Dim Repertoire As New DirectoryInfo(Rep)

        ' GetFichiers matches the whole name in any case; the Extension tests below keep only the
        ' exact extension, as Windows' GetFiles also returned .TIFF for *.TIF.
        Dim FicsMIR() As FileInfo = GetFichiers(Repertoire, "*.MIR")
        ' The bar is sized to every matching file but only steps for files that pass the tests, so
        ' it may end short of full.
        Cs.onInitialiseProgressBar(FicsMIR.Length)
        Cs.onDemarreProgress()
        ' oC is set before any MyRaster is built, so the collection passed to the constructors
        ' already refers to the map.
        Me.oC = Cs

        ' recherche des fichiers .MIR
        For i = 0 To FicsMIR.Length - 1
            If FicsMIR(i).Extension.ToUpper = ".MIR" AndAlso IsMIRRasterFile(FicsMIR(i)) Then
                Cs.onProgressInfoText(FicsMIR(i).FullName)

                Cs.onPerformStep()
                Dim R As New MyRaster(FicsMIR(i).FullName, Me)
                If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                    Me.Add(R)
                End If

            End If
        Next
        Cs.onFinProgress()

        ' recherche des fichiers .TAB
        Dim FicsTAB() As FileInfo = GetFichiers(Repertoire, "*.TAB")
        Cs.onInitialiseProgressBar(FicsTAB.Length)
        Cs.onDemarreProgress()
        For i = 0 To FicsTAB.Length - 1
            If FicsTAB(i).Extension.ToUpper = ".TAB" AndAlso IsTABRasterFile(FicsTAB(i)) Then
                Cs.onProgressInfoText(FicsTAB(i).FullName)
                Cs.onPerformStep()
                Dim R As New MyRaster(FicsTAB(i).FullName, Me)
                If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                    Me.Add(R)
                End If
            End If
        Next
        Cs.onFinProgress()
        ' recherche des fichiers .MAP
        Dim FicsMAP() As FileInfo = GetFichiers(Repertoire, "*.MAP")
        ' .MAP files need a projection on the map and, unlike the other formats, update no
        ' progress bar.
        For i = 0 To FicsMAP.Length - 1
            If FicsMAP(i).Extension.ToUpper = ".MAP" AndAlso IsMAPRasterFile(FicsMAP(i)) AndAlso Cs IsNot Nothing AndAlso Cs.Projection IsNot Nothing Then
                Me.oC = Cs
                Dim R As New MyRaster(FicsMAP(i).FullName, Me)
                If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                    Me.Add(R)
                End If
            End If
        Next
        ' recherche des fichiers .world
        FicsMAP = GetFichiers(Repertoire, "*.*W")
        If FicsMAP.Length > 0 Then
            Cs.onInitialiseProgressBar(FicsMAP.Length)
            Cs.onDemarreProgress()
            For i = 0 To FicsMAP.Length - 1
                Cs.onProgressInfoText(FicsMAP(i).FullName)
                Cs.onPerformStep()
                Dim R As New MyRaster(FicsMAP(i).FullName, Me)
                If Not (IsRasterAlreadyExist(R.ImageFile.FullName)) Then
                    Me.Add(R)
                End If
            Next
            Cs.onFinProgress()
        End If

        ' recherche des fichiers.TIF 
        FicsMAP = GetFichiers(Repertoire, "*.TIF")
        If FicsMAP.Length > 0 Then
            Cs.onInitialiseProgressBar(FicsMAP.Length)
            Cs.onDemarreProgress()
            For i = 0 To FicsMAP.Length - 1
                Cs.onProgressInfoText(FicsMAP(i).FullName)
                Cs.onPerformStep()
                ' Checks for duplicates on the TIF path itself before a raster is built.
                If Not (IsRasterAlreadyExist(FicsMAP(i).FullName)) AndAlso IsGEOTIFFFile(FicsMAP(i).FullName) Then
                    Dim R As New MyRaster(FicsMAP(i).FullName, Me)
                    Me.Add(R)
                End If

            Next
            Cs.onFinProgress()
        End If
        ' recherche des fichiers.TIFF 
        FicsMAP = GetFichiers(Repertoire, "*.TIFF")
        If FicsMAP.Length > 0 Then
            Cs.onInitialiseProgressBar(FicsMAP.Length)
            Cs.onDemarreProgress()
            For i = 0 To FicsMAP.Length - 1
                Cs.onProgressInfoText(FicsMAP(i).FullName)
                Cs.onPerformStep()
                If Not (IsRasterAlreadyExist(FicsMAP(i).FullName)) AndAlso IsGEOTIFFFile(FicsMAP(i).FullName) Then
                    Dim R As New MyRaster(FicsMAP(i).FullName, Me)
                    Me.Add(R)
                End If
            Next
            Cs.onFinProgress()
        End If

    End Sub

    ''' <summary>
    ''' Linear, case-insensitive comparison of full image paths; it runs before every add, so one
    ''' image is loaded only once.
    ''' </summary>
    Friend Function IsRasterAlreadyExist(ByVal ImageFile As String) As Boolean
        Dim Flag As Boolean = False
        Dim i As Integer
        For i = 0 To Me.Count - 1
            Dim R As MyRaster = Me(i)
            If R.ImageFile.FullName.ToUpper = ImageFile.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    Friend Function IsMIRRasterFile(ByVal Fic As System.IO.FileInfo) As Boolean
        ' The whole file is read as Latin-1 text.
        Dim Sr As New StreamReader(Fic.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Ret As Boolean
        Dim St As String = Sr.ReadToEnd
        Sr.Close()
        ' Splitting on CR and on LF and keeping the longer result handles CR, LF and CRLF line
        ' ends; leftover CR or LF characters are stripped from each line below.
        Dim Mots() As String = St.Split(vbCr)
        Dim MotsN() As String = St.Split(Chr(10))
        If MotsN.Length > Mots.Length Then Mots = MotsN
        Dim i As Integer
        For i = 0 To Mots.Length - 1
            St = Mots(i).Replace(Chr(10), "").Replace(Chr(13), "")
            If St = "" Then Continue For
            St = St.TrimStart(Nothing)
            If St.ToUpper.StartsWith("FICHIER") Then
                ' Mid from position 9 skips FICHIER and the one character after it. Example:
                ' FICHIER "plan.tif" gives plan.tif, which is looked for in the .MIR file's own
                ' directory.
                Dim Fichier As String = Mid(St, 9).Replace("""", "")
                If IO.File.Exists(Fic.DirectoryName & "\" & Fichier) Then
                    Ret = True
                End If
            End If

        Next
        ' True when at least one FICHIER line names an existing file; otherwise the function ends
        ' without a return value and VB yields False.
        If Ret Then Return True
    End Function
    ''' <summary>
    ''' A .TAB qualifies only when it has both a File line naming an existing file in its directory
    ''' and a Type "RASTER" line; lines starting with ! are skipped.
    ''' </summary>
    Friend Function IsTABRasterFile(ByVal Fic As System.IO.FileInfo) As Boolean
        Dim Sr As New StreamReader(Fic.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Ret As Boolean
        Dim TypeRaster As Boolean
        Dim St As String = Sr.ReadToEnd
        Sr.Close()
        Dim Mots() As String = St.Split(vbCr)
        Dim MotsN() As String = St.Split(Chr(10))
        If MotsN.Length > Mots.Length Then Mots = MotsN
        Dim i As Integer
        For i = 0 To Mots.Length - 1
            St = Mots(i).Replace(Chr(10), "").Replace(Chr(13), "")
            If St = "" Then Continue For
            St = St.TrimStart(Nothing)
            If St.Trim.StartsWith("!") Then Continue For
            If St.ToUpper.StartsWith("FILE") Then
                ' Example: File "plan.tif" is upper-cased and stripped to PLAN.TIF before the
                ' existence test.
                Dim Fichier As String = St.ToUpper.Replace("FILE ", "").Replace("""", "")
                If IO.File.Exists(Fic.DirectoryName & "\" & Fichier) Then
                    Ret = True
                End If
            ElseIf St.ToUpper.StartsWith("TYPE") Then
                Dim [Type] As String = St.ToUpper.Replace("TYPE ", "").Replace("""", "")
                If [Type] = "RASTER" Then
                    TypeRaster = True
                End If
            End If

        Next
        If TypeRaster And Ret Then Return True
    End Function
    ''' <summary>
    ''' Reads a .MAP as lines. The third line holds the image name, and an MMPNUM,n line must be
    ''' followed by n MMPXY lines and then n MMPLL lines.
    ''' </summary>
    Friend Function IsMAPRasterFile(ByVal Fic As System.IO.FileInfo) As Boolean
        Dim Sr As New StreamReader(Fic.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Ret As Boolean
        Dim RasterFile As Boolean
        Dim St As String = Sr.ReadToEnd
        Sr.Close()
        Dim Mots() As String
        Mots = St.Split(vbCr)
        Dim MotsN() As String = St.Split(Chr(10))
        If MotsN.Length > Mots.Length Then Mots = MotsN
        If Mots.Length > 2 Then
            Dim Fichier As String = Mots(2).Trim
            ' A name with a backslash after its first character is cut to its last part, so the
            ' image is looked for beside the .MAP.
            If Fichier.IndexOf("\") > 0 Then
                Fichier = Fichier.Substring(Fichier.LastIndexOf("\") + 1)
            End If
            If IO.File.Exists(Fic.DirectoryName & "\" & Fichier) Then
                RasterFile = True
            End If

        End If
        Dim i, j As Integer
        Dim NbPoints As Integer = 0
        For i = 0 To Mots.Length - 1
            St = Mots(i).Replace(Chr(10), "").Replace(Chr(13), "").Trim
            If St = "" Then Continue For
            St = St.TrimStart(Nothing)
            If St.ToUpper.StartsWith("MMPNUM") Then

                Dim Mot() As String = St.Split(",")
                ' Example: MMPNUM,4 gives NbPoints 4, and the next 8 lines are collected; the
                ' first 4 must start with MMPXY and the last 4 with MMPLL. Too few lines left, or
                ' a line of the wrong kind, returns False. With MMPNUM,0 the array is empty and
                ' the result is just RasterFile.
                If Mot.Length > 1 AndAlso IsNumeric(Mot(1)) Then
                    NbPoints = CInt(Mot(1))
                    Dim P(2 * NbPoints - 1) As Object
                    For j = 0 To 2 * NbPoints - 1
                        If Mots.Length > i + j + 1 Then
                            St = Mots(i + j + 1).Replace(Chr(10), "").Replace(Chr(13), "").Trim

                            P(j) = St
                        Else
                            Return False
                        End If
                    Next
                    For j = 0 To NbPoints - 1

                        If Not P(j).ToUpper.StartsWith("MMPXY") Then Return False
                        If Not P(NbPoints + j).ToUpper.StartsWith("MMPLL") Then Return False
                    Next
                    ' The first numeric MMPNUM line decides the result; later lines are never
                    ' read.
                    Return RasterFile
                End If

            End If

        Next
        If NbPoints > 1 And RasterFile Then Return True
    End Function

    ''' <summary>
    ''' Whether a .TIF counts as georeferenced is decided entirely by MyGEOTIFF.IsRaster on that
    ''' file.
    ''' </summary>
    Friend Function IsGEOTIFFFile(ByVal Fic As String) As Boolean
        Dim G As New MyGEOTIFF(Fic)
        If G.IsRaster Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Splits a comma-separated line and tries to read fields 2, 3, 14 and 15 as numbers after
    ''' turning dots into commas. A missing field or failed conversion is caught and makes the
    ''' result False. The parsed values are not kept.
    ''' </summary>
    Private Function GetPointsMAP_old(ByVal St As String) As Boolean

        Dim Mots() As String = St.Split(",")
        Dim IsOk As Boolean = True
        Dim eX1, eX2, eY1, eY2 As Double
        Try
            eX1 = CType(Mots(2).Replace(".", ",").Trim, Double)
        Catch e As Exception
            IsOk = False
        End Try
        Try
            eY1 = CType(Mots(3).Replace(".", ",").Trim, Double)
        Catch e As Exception
            IsOk = False
        End Try
        Try
            eX2 = CType(Mots(14).Replace(".", ",").Trim, Double)
        Catch e As Exception
            IsOk = False
        End Try
        Try
            eY2 = CType(Mots(15).Replace(".", ",").Trim, Double)
        Catch e As Exception
            IsOk = False
        End Try
        If IsOk Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Sets the map reference and points every raster's oP back to this collection.
    ''' </summary>
    Public Sub SetParentCarte(ByVal Cs As Carte.Base.Divers.ICarte)
        oC = Cs
        Dim L As MyRaster
        For Each L In List
            L.oP = Me
        Next
    End Sub
    ''' <summary>
    ''' Tries Suffixe followed by 1, 2, 3 and so on, and returns the first ID no raster uses.
    ''' Example: with R1 and R2 present, GetFreeID("R") returns R3. The test is case-sensitive.
    ''' </summary>
    Public Function GetFreeID(ByVal Suffixe As String) As String
        Dim l As Integer = 1
        Do While RasterExiste(Suffixe & l.ToString)
            l = l + 1
        Loop
        Return Suffixe & l.ToString
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison of IDs.
    ''' </summary>
    Public Function RasterExiste(ByVal ID As String) As Boolean
        Dim L As MyRaster
        For Each L In List
            If L.ID = ID Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Needs at least one raster: on an empty list, Item(0) returns Nothing and reading its bounds
    ''' throws. The result is the union of every raster's projected bounds.
    ''' </summary>
    Public Function GetBounds() As Parseur.GeoProjections.MyRectangleF
        Dim i As Integer
        Dim R As Parseur.GeoProjections.MyRectangleF = Me.Item(0).ImageProjectedBounds
        For i = 1 To List.Count - 1
            Dim r2 As Parseur.GeoProjections.MyRectangleF = Me.Item(i).ImageProjectedBounds
            R = Parseur.GeoProjections.MyRectangleF.Union(R, r2)
        Next
        Return R
    End Function
    Public Sub RecalculBounds()
        Dim L As MyRaster
        For Each L In List
            L.RecalculBounds()
        Next
    End Sub
    ''' <summary>
    ''' Skips all drawing when the zoom is outside the limits, or when the combined bounds,
    ''' converted to picture-box coordinates, miss the drawing frame. Otherwise it clips to that
    ''' frame and draws the rasters in list order, so later ones paint over earlier ones.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics)
        If oC.ZoomFactor >= Me.ZoomLimiteSup Or oC.ZoomFactor <= Me.ZoomLimiteInf Then Exit Sub
        Dim Zr As Parseur.GeoProjections.MyRectangleF = oC.Bounds
        Dim oZr As Parseur.GeoProjections.MyRectangleF = oC.OrigineBounds
        Dim R As RectangleF = oC.GetBoundsPBoxFromReelCoordonnees(Me.GetBounds)
        If Not oC.CadreDessin.IntersectsWith(Rectangle.Round(R)) Then Exit Sub

        g.SetClip(oC.CadreDessin)
        Dim i As Integer
        For i = 0 To List.Count - 1

            Me.Item(i).Draw(g)
        Next
    End Sub
    ''' <summary>
    ''' Renders the group into the map's tiled bitmap layer named "RASTERS " plus the upper-cased
    ''' group, or removes that layer when the collection is empty.
    ''' </summary>
    Friend Sub Redraw(ByVal Groupe As String)
        If Me.oC Is Nothing Then Exit Sub
        Dim r As Region
        ' The region is created and used only when drawing is limited to the intersection; it is
        ' disposed at the end.
        If Me.oC.Rasters.IsDrawOnlyIntersect Then
            r = Me.oC.GetRegionPBox
        End If
        Dim strGroupe As String = Groupe.ToUpper
        Dim NomBMP As String = "RASTERS".ToUpper & " " & strGroupe
        If Count > 0 Then
            ' The layer object is created once per name, using the class that matches the kind of
            ' map.
            If Not Me.oC.BmpListe.Contains(NomBMP) Then
                If TypeOf Me.oC Is Carte.Base.MyCartes Then
                    Me.oC.BmpListe.Add(NomBMP, New Carte.Base.Divers.MyBMPCalque(True, Me))
                Else
                    Me.oC.BmpListe.Add(NomBMP, New Carte.Couches.Traces.MyBMPCalque(True, Me))
                End If
            End If
            Me.oC.onProgressInfoText("Dessin des rasters : " & strGroupe)
            Me.oC.onPerformStep()

            Dim Tr As Parseur.GeoProjections.MyRectangleF
            ' While the map is being panned, Tr is the viewport shifted by the pan offset; the
            ' part of each tile it covers is copied from the previous tiles rather than redrawn.
            If Me.oC.TranslateDeplacement IsNot Nothing Then
                Tr = New Parseur.GeoProjections.MyRectangleF(Me.oC.TranslateDeplacement.X, Me.oC.TranslateDeplacement.Y, CDbl(Me.oC.GetWidth), CDbl(Me.oC.GetHeight))
            End If
            Dim NbImages As Integer = Carte.Base.Divers.MyBMPCalques.GetNbImages(Me.oC.GetWidth, Me.oC.GetHeight)
            Dim Liste As New List(Of System.Drawing.Bitmap)
            Dim i As Integer
            For i = 1 To NbImages
                Dim Bounds As Rectangle = Carte.Base.Divers.MyBMPCalques.GetBoundsImage(i, Me.oC.GetWidth, Me.oC.GetHeight)
                Dim flg As Boolean = False
                ' Tiles outside the inset rectangle are saved as Nothing and get no bitmap, so
                ' Liste holds only the tiles that were drawn.
                If Me.oC.RectangleEncart IsNot Nothing Then
                    If Not Bounds.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                        Me.oC.SaveCalque(Nothing, NomBMP, i - 1)
                        flg = True

                    End If
                End If
                If Not flg Then

                    Dim BmpImage As New Bitmap(Bounds.Width, Bounds.Height)
                    Me.oC.onProgressInfoText("Dessin des Rasters : " & strGroupe & " " & i.ToString)
                    BmpImage.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    ' Export mode is switched on only while this tile is drawn, and off again
                    ' before the next tile.
                    Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim g As Graphics = System.Drawing.Graphics.FromImage(BmpImage)
                    g.Clear(Color.Transparent)
                    If Not Me.oC.TranslateDeplacement Is Nothing Then
                        Dim k As Integer
                        For k = 1 To NbImages
                            If Tr.IntersectWith(Bounds) Then
                                Dim Bb As Rectangle = Carte.Base.Divers.MyBMPCalques.GetBoundsImage(k, Me.oC.GetWidth, Me.oC.GetHeight)
                                Bb.Offset(CInt(Me.oC.TranslateDeplacement.X), CInt(Me.oC.TranslateDeplacement.Y))
                                If Bb.IntersectsWith(Bounds) Then
                                    If TypeOf Me.oC Is Carte.Base.MyCartes Then
                                        ' The old tile k-1 is drawn shifted by the pan offset
                                        ' minus this tile's origin. Example: a pan of (50, 0) on a
                                        ' tile at (0, 0) draws the old content 50 pixels to the
                                        ' right.
                                        CType(Me.oC.BmpListe.Item(NomBMP), Carte.Base.Divers.MyBMPCalque).Draw(g, k - 1, CInt(Me.oC.TranslateDeplacement.X - Bounds.X), CInt(Me.oC.TranslateDeplacement.Y - Bounds.Y))
                                    Else
                                        CType(Me.oC.BmpListe.Item(NomBMP), Carte.Couches.Traces.MyBMPCalque).Draw(g, k - 1, CInt(Me.oC.TranslateDeplacement.X - Bounds.X), CInt(Me.oC.TranslateDeplacement.Y - Bounds.Y))
                                    End If
                                End If
                            End If
                        Next
                    End If
                    Dim flgDessin As Boolean = True
                    ' When the shifted viewport covers the whole tile, the copied content is
                    ' complete and nothing is redrawn.
                    If Not Me.oC.TranslateDeplacement Is Nothing AndAlso Tr.Contains(Bounds) Then
                        flgDessin = False
                    End If

                    If flgDessin Then
                        ' Moving the origin to the tile's corner makes Draw's canvas coordinates
                        ' land inside this tile's bitmap; the clip keeps drawing inside the
                        ' background's rounded frame.
                        g.TranslateTransform(-Bounds.X, -Bounds.Y)

                        If Me.oC.Rasters.IsDrawOnlyIntersect Then
                            r.Intersect(Me.oC.BackGround.GetRoundedRectPath)
                            g.SetClip(r, Drawing2D.CombineMode.Intersect)
                        Else
                            g.SetClip(Me.oC.BackGround.GetRoundedRectPath)
                        End If
                        If Me.oC.TranslateDeplacement IsNot Nothing Then
                            ' Excluding Tr leaves the area already filled by the copied content
                            ' untouched.
                            g.ExcludeClip(Tr.ToRectangle)
                        End If

                        Me.Draw(g)
                    End If
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    g.Dispose()
                    Liste.Add(BmpImage)
                End If
            Next

            ' The same skip test is repeated so that j walks Liste in step with the tiles that got
            ' a bitmap; each bitmap is disposed once it is saved.
            Dim j As Integer = 0
            For i = 1 To NbImages
                Dim Bounds As Rectangle = Carte.Base.Divers.MyBMPCalques.GetBoundsImage(i, Me.oC.GetWidth, Me.oC.GetHeight)
                Dim flg As Boolean = False
                If Me.oC.RectangleEncart IsNot Nothing Then
                    If Not Bounds.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                        Me.oC.SaveCalque(Nothing, NomBMP, i - 1)
                        flg = True

                    End If
                End If
                If Not flg Then
                    Me.oC.SaveCalque(Liste(j), NomBMP, i - 1)
                    Liste(j).Dispose()
                    j = j + 1
                End If
            Next

        Else
            ' With no rasters, the layer is dropped from the map's list.
            Me.oC.BmpListe.Remove(NomBMP)
        End If
        If r IsNot Nothing Then r.Dispose()
    End Sub
    Public Sub onChargementEnCours(ByVal St As String)
        ' Lets other code raise ChargementEnCours from outside the class.
        RaiseEvent ChargementEnCours(St)
    End Sub
    ''' <summary>
    ''' Copies the map reference and zoom limits, then clones each raster; Add sets each clone's oP
    ''' to the new collection.
    ''' </summary>
    Public Function Clone() As System.Object Implements System.ICloneable.Clone
        Dim P As New MyRasters
        P.oC = Me.oC
        P.ZoomLimiteInf = Me.ZoomLimiteInf
        P.ZoomLimiteSup = Me.ZoomLimiteSup
        For Each L As MyRaster In List
            P.Add(L.Clone)
        Next
        Return P
    End Function

    ''' <summary>
    ''' Disposes every raster, then empties the list.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        Dim T As MyRaster
        For Each T In List
            T.Dispose()
        Next
        List.Clear()
    End Sub
End Class
End Namespace
