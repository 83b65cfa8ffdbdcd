' Keeps a set of raster groups, each a MyRasters, under upper-cased names, and passes map-wide
' calls on to every group: parent map, bounds, drawing, cloning and disposal. Open walks a folder
' tree and makes one group for the top folder under a free name; each subfolder then adds its
' files to that same group. HasRaster and GetRasterFile test for georeferencing by probing files
' that share the image's base name, in a fixed order: .mir, .tab, .map, a world file, then the
' TIFF itself. The sidecar checks read the whole file as ISO-8859-1 and scan it line by line.
Imports System
Imports System.Collections.Generic
Imports System.Collections

Imports System.IO

Imports System.Math
Imports System.Drawing
Imports Selrazo.Symbole
Imports Selrazo.Parseur.GeoProjections

Namespace Couches.Rasters

    Public Class MyGroupesRasters
        Inherits System.Collections.DictionaryBase
        Implements ICloneable, IDisposable
        ''' <summary>
        ''' Parent map set by SetParentCarte; Remove uses it to drop the group's cached bitmap,
        ''' stored under "RASTERS " plus the key.
        ''' </summary>
        Public oC As Selrazo.Carte.Base.Divers.ICarte
        ''' <summary>
        ''' Within this class it is only copied by Clone.
        ''' </summary>
        Public IsDrawOnlyIntersect As Boolean = False
        ''' <summary>
        ''' Both get and set upper-case the key, so "Ortho" and "ORTHO" reach the same entry. A
        ''' missing key returns Nothing rather than throwing, while the setter adds or replaces.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyRasters
            Get
                If Me.Dictionary.Contains(Cle.ToUpper) Then
                    Return Me.Dictionary.Item(Cle.ToUpper)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyRasters)
                Me.Dictionary.Item(Cle.ToUpper) = Value
            End Set
        End Property
        ''' <summary>
        ''' A key already present, in any case, is ignored: the first group stays and V is neither
        ''' stored nor disposed.
        ''' </summary>
        Public Function Add(ByVal Cle As String, ByVal V As MyRasters)
            If Not (Dictionary.Contains(Cle.ToUpper)) Then
                Dictionary.Add(Cle.ToUpper, V)
            End If
        End Function
        ''' <summary>
        ''' An unknown key does nothing.
        ''' </summary>
        Public Function Remove(ByVal Cle As String)
            ' DISPOSE
            If (Dictionary.Contains(Cle.ToUpper)) Then
                If (oC IsNot Nothing) Then
                    If oC.BmpListe.Contains("RASTERS " + Cle.ToUpper) Then oC.BmpListe.Remove("RASTERS " + Cle.ToUpper)
                End If
                ' Dispose goes through the indexer before the entry is removed, because after
                ' removal the indexer returns Nothing.
                Me(Cle.ToUpper).Dispose()
                Dictionary.Remove(Cle.ToUpper)
            End If
        End Function
        ''' <summary>
        ''' Each group receives the same map reference that the collection holds.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As Selrazo.Carte.Base.Divers.ICarte)
            oC = Cs
            For Each de As DictionaryEntry In Me
                Me(de.Key).SetParentCarte(Cs)
            Next
        End Sub
        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Dictionary.Contains(Cle.ToUpper)
        End Function
        ''' <summary>
        ''' Returns Suffixe as given when it is free, otherwise the first free numbered form: with
        ''' ORTHO and ORTHO1 taken, it tries ORTHO1, then ORTHO2, and returns "ORTHO2".
        ''' </summary>
        Public Function GetFreeGroupe(ByVal Suffixe As String) As String
            Dim i As Integer
            If Not (CleExiste(Suffixe)) Then
                Return Suffixe
            Else
                i = 1
                Do Until Not (CleExiste(Suffixe & (i).ToString))
                    i += 1
                Loop
                Return Suffixe & (i).ToString
            End If
        End Function
        ''' <summary>
        ''' Image must exist and contain a dot, since the base name is cut at the last one. When no
        ''' probe succeeds, the function falls through to the Boolean default, False.
        ''' </summary>
        Friend Function HasRaster(ByVal Image As String) As Boolean

            If System.IO.File.Exists(Image) Then
                Dim InFile As String = Image.Substring(0, Image.LastIndexOf("."))

                ' A sidecar counts only if its content passes the matching check, not merely
                ' because it exists.
                If System.IO.File.Exists(InFile & ".mir") Then
                    Dim FIC As New System.IO.FileInfo(InFile & ".mir")
                    If IsMIRRasterFile(FIC) Then
                        Return True
                    End If
                End If


                If System.IO.File.Exists(InFile & ".tab") Then
                    Dim FIC As New System.IO.FileInfo(InFile & ".tab")
                    If IsTABRasterFile(FIC) Then
                        Return True
                    End If
                End If

                If System.IO.File.Exists(InFile & ".map") Then
                    Dim FIC As New System.IO.FileInfo(InFile & ".map")
                    If IsMAPRasterFile(FIC) Then
                        Return True
                    End If
                End If

                Dim EXE As String = Image.Substring(Image.LastIndexOf(".") + 1)
                ' The world-file extension is the first and last letters of the image extension
                ' plus "w": "tif" gives "tfw", "jpg" gives "jgw". Here existence alone is enough.
                Dim EXEW As String = EXE.Substring(0, 1) & EXE.Substring(EXE.Length - 1, 1) & "w"

                If System.IO.File.Exists(InFile & "." & EXEW) Then
                    Return True
                End If

                ' The TIFF's own tags are tried last, only after every sidecar has failed.
                If EXE.ToLower = "tif" Or EXE.ToLower = "tiff" Then
                    If IsGEOTIFFFile(Image) Then
                        Return True
                    End If
                End If


            End If
        End Function
        ''' <summary>
        ''' Follows the same order as HasRaster, but here existence alone chooses the file, because
        ''' the content checks already ran in HasRaster. Returns Nothing when HasRaster is False.
        ''' </summary>
        Friend Function GetRasterFile(ByVal Image As String) As String
            If HasRaster(Image) Then
                Dim InFile As String = Image.Substring(0, Image.LastIndexOf("."))

                If System.IO.File.Exists(InFile & ".mir") Then
                    Return InFile & ".mir"
                End If

                If System.IO.File.Exists(InFile & ".tab") Then
                    Return InFile & ".tab"
                End If

                If System.IO.File.Exists(InFile & ".map") Then
                    Return InFile & ".map"
                End If


                Dim EXE As String = Image.Substring(Image.LastIndexOf(".") + 1)
                Dim EXEW As String = EXE.Substring(0, 1) & EXE.Substring(EXE.Length - 1, 1) & "w"

                If System.IO.File.Exists(InFile & "." & EXEW) Then
                    Return InFile & "." & EXEW
                End If

                ' A GeoTIFF carries its own georeferencing, so the image path itself is returned.
                If EXE.ToLower = "tif" Or EXE.ToLower = "tiff" Then
                    Return Image
                End If
            End If
        End Function
        ''' <summary>
        ''' True when some line begins with "FICHIER" and the rest of it, with quotes removed, names
        ''' a file that exists beside the sidecar. Splitting on CR and then stripping LF handles
        ''' CRLF line endings.
        ''' </summary>
        Friend Shared Function IsMIRRasterFile(ByVal FIC As System.IO.FileInfo) As Boolean
            Dim file As New System.IO.StreamReader(FIC.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Result As Boolean
            Dim mStr As String = file.ReadToEnd : file.Close()
            Dim HasRasterIMG As Boolean = False
            For Each st As String In mStr.Split(vbCr)
                mStr = st.Replace(vbLf, "").Replace(vbCr, "")
                If mStr <> "" Then
                    mStr = mStr.TrimStart()
                    If mStr.ToUpper.StartsWith("FICHIER") Then
                        ' The name is upper-cased before the lookup, so finding the file depends
                        ' on the file system ignoring case.
                        If System.IO.File.Exists(IO.Path.Combine(FIC.DirectoryName, (mStr.ToUpper.Replace("FICHIER ", "").Replace(Chr(34), "")))) = True Then
                            HasRasterIMG = True
                        End If
                    End If
                End If
            Next
            If HasRasterIMG = True Then
                Return True
            Else
                Return Result
            End If
        End Function
        ''' <summary>
        ''' Same scan as IsMIRRasterFile, but returns the combined path of the first image found, or
        ''' "" when there is none.
        ''' </summary>
        Friend Shared Function GetImageFromMIRRasterFile(ByVal FIC As System.IO.FileInfo) As String
            Dim file As New System.IO.StreamReader(FIC.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim mStr As String = file.ReadToEnd : file.Close()
            For Each st As String In mStr.Split(vbCr)
                mStr = st.Replace(vbLf, "").Replace(vbCr, "")
                If mStr <> "" Then
                    mStr = mStr.TrimStart()
                    If mStr.ToUpper.StartsWith("FICHIER") Then
                        Dim Path As String = mStr.ToUpper.Replace("FICHIER ", "").Replace(Chr(34), "")
                        If System.IO.File.Exists(IO.Path.Combine(FIC.DirectoryName, Path)) = True Then
                            Return IO.Path.Combine(FIC.DirectoryName, Path)
                        End If
                    End If
                End If
            Next
            Return ""
        End Function
        ''' <summary>
        ''' Needs both a TYPE line equal to RASTER and a FILE line naming an existing image; their
        ''' order in the file does not matter. Lines starting with "!" are skipped.
        ''' </summary>
        Friend Function IsTABRasterFile(ByVal FIC As System.IO.FileInfo) As Boolean
            Dim file As New System.IO.StreamReader(FIC.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Result As Boolean
            Dim mStr As String = file.ReadToEnd : file.Close()
            Dim HasRasterIMG As Boolean = False
            Dim IsRasterType As Boolean = False
            For Each st As String In mStr.Split(vbCr)
                mStr = st.Replace(vbLf, "").Replace(vbCr, "")
                If mStr <> "" Then
                    mStr = mStr.TrimStart()
                    If mStr.Trim.StartsWith("!") Then Continue For
                    If mStr.ToUpper.StartsWith("FILE") Then
                        Dim NomFichier As String = mStr.ToUpper.Replace("FILE ", "").Replace(Chr(34), "")
                        If System.IO.File.Exists(IO.Path.Combine(FIC.DirectoryName, NomFichier)) = True Then
                            HasRasterIMG = True
                        End If
                    ElseIf mStr.ToUpper.StartsWith("TYPE") Then
                        ' For example, Type "RASTER" becomes RASTER once it is upper-cased and
                        ' "TYPE " and the quotes are removed.
                        Dim TypeTable As String = mStr.ToUpper.Replace("TYPE ", "").Replace(Chr(34), "")
                        If TypeTable = "RASTER" Then
                            IsRasterType = True
                        End If
                    End If
                End If
            Next
            If IsRasterType = True And HasRasterIMG = True Then
                Return True
            Else
                Return Result
            End If
        End Function

        ''' <summary>
        ''' True only when MyGEOTIFF reports IsRaster; otherwise it returns the default False.
        ''' </summary>
        Friend Function IsGEOTIFFFile(ByVal Fic As String) As Boolean
            Dim GEOTIFF As New MyGEOTIFF(Fic)
            If GEOTIFF.IsRaster Then Return True
        End Function
        ''' <summary>
        ''' The third line (index 2) holds the image path. Only the part after the last backslash is
        ''' kept and looked up beside the sidecar. At least two Point lines whose fields parse are
        ''' also required.
        ''' </summary>
        Friend Function IsMAPRasterFile(ByVal FIC As System.IO.FileInfo) As Boolean
            Dim file As New System.IO.StreamReader(FIC.FullName, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim Result As Boolean
            Dim mStr As String = file.ReadToEnd : file.Close()
            Dim HasRasterIMG As Boolean = False
            Dim pstr() As String = mStr.Split(vbCr)
            If pstr.Length > 2 Then
                Dim Image As String = pstr(2).Trim
                If Image.IndexOf("\") > 0 Then
                    Image = Image.Substring(Image.LastIndexOf("\") + 1)
                End If
                If System.IO.File.Exists(IO.Path.Combine(FIC.DirectoryName, Image)) = True Then
                    HasRasterIMG = True
                End If
            End If
            Dim _ppnointcalc As Integer = 0
            For Each st As String In pstr
                mStr = st.Replace(vbLf, "").Replace(vbCr, "").Trim
                If mStr <> "" Then
                    mStr = mStr.TrimStart()
                    If mStr.ToUpper.StartsWith("POINT") _
                        AndAlso GetPointsMAP(mStr) Then
                        _ppnointcalc += 1
                    End If
                End If
            Next
            ' One valid point is not enough; two or more are needed.
            If _ppnointcalc > 1 And HasRasterIMG = True Then
                Return True
            Else
                Return Result
            End If
        End Function
        ''' <summary>
        ''' Needs at least 16 comma-separated fields. Fields 2, 3, 14 and 15 are each parsed in
        ''' their own Try, so a bad or missing field makes the result False without stopping the
        ''' other parses. Dots become commas before CDbl, so parsing depends on a culture that uses
        ''' a comma as the decimal separator.
        ''' </summary>
        Private Function GetPointsMAP(ByVal St As String) As Boolean
            Dim pstr() As String = St.Split(",")
            Dim X, Y, LAT, LON As Double
            Dim errx, erry, errlat, errlon As Exception
            Dim B As Boolean = True
            Try
                X = CDbl(pstr(2).Replace(".", ",").Trim)
            Catch ex As Exception
                B = False
                errx = ex
            End Try
            Try
                Y = CDbl(pstr(3).Replace(".", ",").Trim)
            Catch ex As Exception
                B = False
                erry = ex
            End Try
            Try
                LON = CDbl(pstr(14).Replace(".", ",").Trim)
            Catch ex As Exception
                B = False
                errlon = ex
            End Try
            Try
                LAT = CDbl(pstr(15).Replace(".", ",").Trim)
            Catch ex As Exception
                B = False
                errlat = ex
            End Try
            If B = True Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The top call, with AddGroupe True, creates the group named after the folder. Recursive
        ''' calls pass False and that group's name, so the whole tree lands in one group. Groupe is
        ''' read only when AddGroupe is False.
        ''' </summary>
        Public Sub Open(ByVal Rep As String, ByVal Cs As Selrazo.Carte.Base.Divers.ICarte, ByVal AddGroupe As Boolean, ByVal Groupe As String)
            Dim Root As New DirectoryInfo(Rep)

            Dim MIR() As FileInfo = MyRasters.GetFichiers(Root, "*.MIR")
            Dim TIFF() As FileInfo = MyRasters.GetFichiers(Root, "*.TIFF")
            Dim TIF() As FileInfo = MyRasters.GetFichiers(Root, "*.TIF")
            Dim TAB() As FileInfo = MyRasters.GetFichiers(Root, "*.TAB")
            Dim MAP() As FileInfo = MyRasters.GetFichiers(Root, "*.MAP")
            ' "*.*W" matches any extension ending in W, such as .tfw or .jgw.
            Dim EXEW() As FileInfo = MyRasters.GetFichiers(Root, "*.*W")
            ' The free name is computed even on recursive calls, where Groupe then replaces it.
            Dim SousGroupe As String = GetFreeGroupe(Root.Name)
            If AddGroupe = True Then
                Me.Add(SousGroupe, New MyRasters)
            Else
                SousGroupe = Groupe
            End If
            ' Only the presence of candidate extensions is checked here; the group's Open decides
            ' which files it keeps.
            If MIR.Length > 0 Or TAB.Length > 0 Or EXEW.Length > 0 Or MAP.Length > 0 Or TIF.Length > 0 Or TIFF.Length > 0 Then
                Me(SousGroupe).Open(Rep, Cs)
            End If
            Dim Dirs() As DirectoryInfo = Root.GetDirectories
            For i As Integer = 0 To Dirs.Length - 1
                Open(Dirs(i).FullName, Cs, False, SousGroupe)
            Next
            ' A group that holds no raster once its whole tree is read is removed, which also clears
            ' its cache entry (a subfolder's call shares the group and leaves it to the top call).
            If AddGroupe AndAlso Me(SousGroupe) IsNot Nothing AndAlso Me(SousGroupe).Count = 0 Then Me.Remove(SousGroupe)
        End Sub
        ''' <summary>
        ''' The first group's bounds seed the union and every later group widens it. With no groups,
        ''' mybounds is returned without ever being assigned.
        ''' </summary>
        Public Function GetBounds() As MyRectangleF
            Dim CNT As Integer = 0
            Dim mybounds As MyRectangleF
            For Each de As DictionaryEntry In Me
                Dim R As MyRasters = de.Value
                If CNT = 0 Then
                    mybounds = R.GetBounds
                    CNT += 1
                Else
                    mybounds = MyRectangleF.Union(mybounds, R.GetBounds)
                End If
            Next
            Return mybounds
        End Function
        ''' <summary>
        ''' Forwards to each group, so bounds are recomputed for every group.
        ''' </summary>
        Public Function RecalculBounds()
            For Each de As DictionaryEntry In Me
                Me(de.Key).RecalculBounds()
            Next
        End Function

        ''' <summary>
        ''' Groups draw in the order of the DictionaryBase enumeration, which follows its hashtable
        ''' and not insertion order, so overlap order between groups is not fixed.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            For Each de As DictionaryEntry In Me
                Me(de.Key).Draw(g)
            Next
        End Sub
        ''' <summary>
        ''' Each group is copied through its own Clone, while oC is shared by reference. Keys are
        ''' already upper-case, so Add keeps them unchanged.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim MyGroupesC As New MyGroupesRasters
            MyGroupesC.oC = Me.oC
            MyGroupesC.IsDrawOnlyIntersect = Me.IsDrawOnlyIntersect
            For Each de As DictionaryEntry In Me
                With CType(de.Value, MyRasters)
                    MyGroupesC.Add(de.Key, .Clone)
                End With
            Next
            Return MyGroupesC
        End Function
        ''' <summary>
        ''' Unlike Remove, this leaves the map's bitmap cache untouched. Clear empties the
        ''' collection once every group has been disposed.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            For Each de As DictionaryEntry In Me
                With CType(de.Value, MyRasters)
                    .Dispose()
                End With
            Next
            Me.Clear()
        End Sub
    End Class

End Namespace
