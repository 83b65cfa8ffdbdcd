' Handles several options of a map-layer procedure: WHERE builds a row selection from retained
' bounds, a filter expression or a circle; SAUVER writes the map or layer in one or more formats;
' EXPORTXY, REDUCTION, ANALYSE and CREERVARIABLE export coordinates, simplify geometry, build
' classes and add an attribute variable. Every method first requires an open map in mCC.mCarte,
' and most then work through IA. They share the fields ArrayIndexSelection and IsSelection: WHERE
' sets them, SAUVER reads them to save only the selected rows, and ANALYSE refuses to run while
' IsSelection is True. WHERE RETAIN stores a selection in the *Retained fields so that a later
' WHERE FROMRETAIN can rebuild a selection from it, possibly on another layer.
Imports Selrazo.Parseur.ClasseMFC
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Geocodage
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Imagerie
Imports Selrazo.Carte.Formes.Divers
Imports Selrazo.Parseur.GeoProjections

Namespace Procedures
    Partial Public Class ClasseProcCOUCHEMSH
        Implements IDisposable


        ''' <summary>
        ''' Tries one selection mode in a fixed order: FROMRETAIN, then SYNTAXE, then
        ''' CENTREX/CENTREY/RAYON, then LONGITUDE/LATITUDE/RAYON, then X/Y/WIDTH/HEIGHT. Only the
        ''' first mode that applies is used. If none applies, it logs a warning and does not throw.
        ''' The result goes into ArrayIndexSelection, and IsSelection is True only when the
        ''' selection has at least one row. RETAIN is handled last, whichever branch ran.
        ''' </summary>
        Private Sub GestionWHERE(ByVal Op As MyOption)

            '########################################################################
            'Gestion de l'option WHERE                                               #
            '########################################################################

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas gérer de couche de réseaux.", Op)
            End If

            If IA Is Nothing Then
                Throw New MyErreurException("Aucune couche d'objets n'est sélectionnée.", Op)
            End If

            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est affectée à la couche d'objets sélectionnée.", Op)
            End If

            ' This runs before the FROMRETAIN test. When CLEARRETAIN and FROMRETAIN are given
            ' together, the retained state is emptied first, so the FROMRETAIN branch is skipped
            ' and the later branches are tried instead.
            If Op.Args("CLEARRETAIN").IsInit = True Then
                ArrayIndexSelectionRetained = Nothing
                TypeParentRetained = Fonctions.TypeDeParent.Aucun
                NomCoucheRetained = ""
                IsSelectionRetained = False
            End If

            ' FROMRETAIN has effect only when an earlier WHERE RETAIN stored a selection.
            ' Otherwise control falls through to the SYNTAXE and geometry branches as if
            ' FROMRETAIN were absent. And is not short-circuiting, but every operand here is safe
            ' to evaluate.
            If Op.Args("FROMRETAIN").IsInit = True And IsSelectionRetained = True And Not ArrayIndexSelectionRetained Is Nothing Then

                ' The retained layer is found again by the type and name stored by RETAIN. If no
                ' layer matches, CF is Nothing and the whole branch does nothing, which leaves
                ' ArrayIndexSelection and IsSelection as they were.
                Dim CF As Couches.MyCoucheFactory = mCC.GetCoucheFactory(TypeParentRetained, NomCoucheRetained)

                If Not CF Is Nothing Then

                    ' The current selection is cleared first, so the rows found below replace the
                    ' earlier selection instead of adding to it.
                    mCC.ClearSelected(False)
                    Select Case TypeParentRetained
                        Case Fonctions.TypeDeParent.Carte
                            ' Retained rows are read from mCC.mCarte itself rather than from CF.
                            ' Only their bounding rectangles are collected, so the match below is
                            ' rectangle against IA, not the exact outline.
                            Dim ARRAYRectangleF As New List(Of MyRectangleF)

                            For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                                Dim Mi As MyCarte = CType(mCC.mCarte(ArrayIndexSelectionRetained(i)), MyCarte)
                                ARRAYRectangleF.Add(Mi.Bounds)
                            Next
                            ' Every rectangle is passed in one call with the intersection mode,
                            ' and the resulting row IDs of IA are added to the selection held by
                            ' mCC.
                            Dim AI As MyRowIDArray = IA.SelectRegion(ARRAYRectangleF, Fonctions.mIntersection)
                            mCC.AddIDToSelection(AI)
                        Case Fonctions.TypeDeParent.Polygone
                            Dim ARRAYRectangleF As New List(Of MyRectangleF)
                            ' Polygon points are opened on demand for reading the bounds. After
                            ' the loop, IsOpenPTS is True in both cases, so the points are closed
                            ' again whether or not they were open on entry.
                            Dim Mi As MyPolygones = CType(CF, MyPolygones)
                            Mi.SetParentCarte(mCC.mCarte)
                            If Mi.IsOpenPTS = False Then
                                Mi.OpenPTS()
                                Mi.OpenPTSItems()
                            End If

                            For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                                Dim Mv As MyPolygone = CType(Mi(ArrayIndexSelectionRetained(i)), MyPolygone)
                                ARRAYRectangleF.Add(Mv.Bounds)
                            Next
                            If Mi.IsOpenPTS = True Then
                                Mi.ClosePTS()
                                Mi.ClosePTSItems()
                            End If
                            Dim AI As MyRowIDArray = IA.SelectRegion(ARRAYRectangleF, Fonctions.mIntersection)
                            mCC.AddIDToSelection(AI)
                        Case Fonctions.TypeDeParent.Point
                            ' Each retained point's position is tested against the shapes of IA.
                            ' Only a Carte or Polygone target selects anything; the Point, Reseau,
                            ' Flux and Cercle cases are empty.
                            For i As Integer = 0 To ArrayIndexSelectionRetained.Count - 1
                                Dim Mv As Couches.MyVille = CF(ArrayIndexSelectionRetained(i))
                                Dim Pos As Parseur.GeoProjections.MyTriPoint = Mv.GetPosition()
                                Select Case IA.TypeParent
                                    Case Fonctions.TypeDeParent.Point
                                    Case Fonctions.TypeDeParent.Reseau
                                    Case Fonctions.TypeDeParent.Flux
                                    Case Fonctions.TypeDeParent.Cercle
                                    Case Fonctions.TypeDeParent.Carte
                                        ' The quad index narrows the search to candidate rows near
                                        ' Pos. GraphicsPath.IsVisible then makes the exact
                                        ' point-in-shape test on each path of the candidate. Exit
                                        ' For stops at the first matching path, and the Contains
                                        ' check stops a row from being added twice when several
                                        ' retained points fall in the same shape.
                                        Dim TList As List(Of IQuadObject) = mCC.mCarte.TreeQuadIndex.Query(Pos)
                                        For j As Integer = 0 To TList.Count - 1
                                            Dim MiBis As MyCarte = mCC.mCarte(TList(j).Row)
                                            Dim Paths As System.Drawing.Drawing2D.GraphicsPath() = MiBis.GetPath
                                            For k As Integer = 0 To Paths.Length - 1
                                                If Paths(k).IsVisible(Pos.ToPointF) AndAlso Not IA.SelectedIDs.Contains(TList(j).Row) = True Then
                                                    IA.SelectedIDs.Add(TList(j).Row)
                                                    Exit For
                                                End If
                                            Next
                                        Next
                                    Case Fonctions.TypeDeParent.Polygone
                                        ' Same test as the Carte case, but the quad index and
                                        ' items come from IA cast to MyPolygones. If IA is not
                                        ' that type, the cast throws InvalidCastException.
                                        Dim TList As List(Of IQuadObject) = CType(IA, Couches.MyPolygones).TreeQuadIndex.Query(Pos)
                                        For j As Integer = 0 To TList.Count - 1
                                            Dim MiBis As MyPolygone = CType(CType(IA, Couches.MyPolygones), Couches.MyPolygones).Item(TList(j).Row)
                                            Dim Paths As System.Drawing.Drawing2D.GraphicsPath() = MiBis.GetPath
                                            For k As Integer = 0 To Paths.Length - 1
                                                If Paths(k).IsVisible(Pos.ToPointF) AndAlso Not IA.SelectedIDs.Contains(TList(j).Row) = True Then
                                                    IA.SelectedIDs.Add(TList(j).Row)
                                                    Exit For
                                                End If
                                            Next
                                        Next
                                End Select
                            Next
                    End Select

                    ' The IDs now selected on IA become the procedure's selection. An empty result
                    ' only logs a warning and sets IsSelection to False.
                    ArrayIndexSelection = IA.SelectedIDs

                    If ArrayIndexSelection.Count > 0 Then
                        IsSelection = True
                    Else
                        IsSelection = False
                        onInfoLogATTENTION("Aucune observation n'a été retournée par la FROMRETAIN de la clause WHERE.")
                    End If

                End If


            ElseIf Op.Args("SYNTAXE").IsInit = True Then
                ' An empty SYNTAXE does nothing at all, so the previous ArrayIndexSelection and
                ' IsSelection stay in force.
                If Op.Args("SYNTAXE").GetString("") <> "" Then
                    Try
                        ' The expression is evaluated by IA.Where with False as second argument,
                        ' and the returned row IDs become the selection.
                        ArrayIndexSelection = IA.Where(Op.Args("SYNTAXE").GetString(""), False)
                        If ArrayIndexSelection.Count > 0 Then
                            IsSelection = True
                        Else
                            IsSelection = False
                            onInfoLogATTENTION("Aucune observation n'a été retournée par la SYNTAXE de la clause WHERE.")
                        End If
                    Catch excep1 As MyErreurException
                        Throw excep1
                    Catch ex1 As MyAttentionException
                        Throw ex1
                    Catch exep As Exception
                        onInfoLogATTENTION("Mauvaise valeurs pour l'argument SYNTAXE de l'option WHERE, " & vbCrLf & "ATTENTION:" & vbTab & exep.Message)
                    End Try
                End If

            ElseIf (Op.Args("CENTREX").IsInit = True And Op.Args("CENTREY").IsInit = True And Op.Args("RAYON").IsInit = True) Then
                ' These are the fallback values given to GetNumber. By the log message below,
                ' RAYON is in metres. For example, CENTREX=600000 CENTREY=2400000 RAYON=5000 asks
                ' mCC for a 5000 m circle around that point in the map's own coordinates.
                Dim Cx As Double = Op.Args("CENTREX").GetNumber(0.0)
                Dim Cy As Double = Op.Args("CENTREY").GetNumber(0.0)
                Dim rayon As Double = Op.Args("RAYON").GetNumber(10000.0)
                ' mCC builds the circular selection, and the result is read back through
                ' IA.SelectedIDs instead of being returned by the call.
                mCC.CreerSelectionCercleReelle(Cx, Cy, rayon)
                ArrayIndexSelection = IA.SelectedIDs
                If ArrayIndexSelection.Count > 0 Then
                    IsSelection = True
                Else
                    IsSelection = False
                    onInfoLogATTENTION("Aucune observation n'a été retournée par la clause WHERE de rayon " & rayon.ToString & " m.")
                End If

            ElseIf (Op.Args("LONGITUDE").IsInit = True And Op.Args("LATITUDE").IsInit = True And Op.Args("RAYON").IsInit = True) Then
                Dim [Clng] As Double = Op.Args("LONGITUDE").GetNumber(0.0)
                Dim Clat As Double = Op.Args("LATITUDE").GetNumber(0.0)
                Dim rayon As Double = Op.Args("RAYON").GetNumber(10000.0)
                mCC.CreerSelectionCercleLngLat([Clng], Clat, rayon)
                ' Unlike the CENTREX/CENTREY branch, this branch also records the centre and
                ' radius in mCC.mAdresses as a MyGeoPosition.
                mCC.mAdresses.Add(New MyGeoPosition([Clng], Clat, rayon))
                ArrayIndexSelection = IA.SelectedIDs
                If ArrayIndexSelection.Count > 0 Then
                    IsSelection = True
                Else
                    IsSelection = False
                    onInfoLogATTENTION("Aucune observation n'a été retournée par la clause WHERE de rayon " & rayon.ToString & " m.")
                End If

            ElseIf (Op.Args("X").IsInit = True And Op.Args("Y").IsInit = True And Op.Args("WIDTH").IsInit = True And Op.Args("HEIGHT").IsInit = True) Then
                ' X, Y, WIDTH and HEIGHT are not read here. The branch only turns whatever
                ' IA.SelectedIDs already holds into the selection.
                ArrayIndexSelection = IA.SelectedIDs
                If ArrayIndexSelection.Count > 0 Then
                    IsSelection = True
                Else
                    IsSelection = False
                    onInfoLogATTENTION("Aucune observation n'a été retournée par la SYNTAXE de la clause WHERE.")
                End If
            Else
                ' No usable combination was given, so the selection state is left unchanged and
                ' only a warning listing the four accepted forms is logged.
                onInfoLogATTENTION("Mauvaise valeurs pour les arguments de l'option WHERE, " _
                                    & Chr(13) & Chr(10) & "ATTENTION:" & vbTab & "vous devez spécifier les arguments" _
                                                          & Chr(13) & Chr(10) & "ATTENTION:" & vbTab & "SYNTAXE ou" _
                                                          & Chr(13) & Chr(10) & "ATTENTION:" & vbTab & "X, Y, WIDTH et HEIGHT ou" _
                                                          & Chr(13) & Chr(10) & "ATTENTION:" & vbTab & "CENTREX, CENTREY et RAYON ou" _
                                                          & Chr(13) & Chr(10) & "ATTENTION:" & vbTab & "LONGITUDE, LATITUDE et RAYON")
            End If

            ' RETAIN stores a clone of the current selection together with IA's parent type and
            ' layer name, which FROMRETAIN needs to find the layer again. For example, WHERE
            ' SYNTAXE=... RETAIN on one layer, then WHERE FROMRETAIN on another, selects the rows
            ' of the second that meet the first's shapes. ArrayIndexSelection must be set here,
            ' because Clone is called on it.
            If Op.Args("RETAIN").IsInit = True Then
                ArrayIndexSelectionRetained = ArrayIndexSelection.Clone
                TypeParentRetained = IA.TypeParent
                NomCoucheRetained = IA.NomCouche
                IsSelectionRetained = IsSelection
            End If

        End Sub
        ''' <summary>
        ''' Exports the open map or layer once for each format flag given, all sharing the library
        ''' and file name from FICHIER. The body runs only when the option itself is initialised,
        ''' but the trailing empty log line is always written.
        ''' </summary>
        Private Sub GestionSAUVER(ByVal Op As MyOption)

            '#################################################################################
            'Gestion de l'option SAUVER                                                      #
            '#################################################################################

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de sauvegarde.", Op)
            End If

            If Op.IsInit = True Then
                ' Image and vector output needs the map to be redrawn first. MIC, MIR and MSH do
                ' not trigger a redraw here.
                If Op.Args("BMP").IsInit = True _
                Or Op.Args("JPG").IsInit = True _
                Or Op.Args("GIF").IsInit = True _
                Or Op.Args("TIFF").IsInit = True _
                Or Op.Args("WMF").IsInit = True _
                Or Op.Args("EMF").IsInit = True _
                Or Op.Args("SVG").IsInit = True _
                Or Op.Args("PNG").IsInit = True Then
                    mCC.mCarte.ReDraw()
                End If

                Dim str As String = Op.Args("FICHIER").GetString("")

                ' FICHIER is split at its first dot into a library key and a file name. For
                ' example, "MALIB.region.v2" gives [Lib] "MALIB" and "region.v2". A value without
                ' a dot is reported as an invalid path.
                If str.IndexOf(".") < 0 Then
                    Throw New MyErreurException("Le prefix " & str & " n'est pas un chemin valide !", Op)
                End If
                Dim [Lib] As String = str.Substring(0, str.IndexOf("."))
                Dim FullFileWithouExt As String = str.Substring(str.IndexOf(".") + 1)

                ' These are two parallel lists filled in the same order, so an index means the
                ' same format in both. That order, BMP JPG GIF TIFF PNG WMF EMF SVG MIC MSH MIR,
                ' is also the order in which the exports run.
                Dim imgform As ArrayList = New ArrayList
                Dim strform As ArrayList = New ArrayList

                If Op.Args("BMP").IsInit = True Then
                    strform.Add(".BMP")
                    imgform.Add(System.Drawing.Imaging.ImageFormat.Bmp)
                End If

                If Op.Args("JPG").IsInit = True Then
                    strform.Add(".JPG")
                    imgform.Add(System.Drawing.Imaging.ImageFormat.Jpeg)
                End If

                If Op.Args("GIF").IsInit = True Then
                    strform.Add(".GIF")
                    imgform.Add(System.Drawing.Imaging.ImageFormat.Gif)
                End If

                If Op.Args("TIFF").IsInit = True Then
                    strform.Add(".TIFF")
                    imgform.Add(System.Drawing.Imaging.ImageFormat.Tiff)
                End If

                If Op.Args("PNG").IsInit = True Then
                    strform.Add(".PNG")
                    imgform.Add(System.Drawing.Imaging.ImageFormat.Png)
                End If

                If Op.Args("WMF").IsInit = True Then
                    strform.Add(".WMF")
                    imgform.Add(Nothing)
                End If

                If Op.Args("EMF").IsInit = True Then
                    strform.Add(".EMF")
                    imgform.Add(Nothing)
                End If

                If Op.Args("SVG").IsInit = True Then
                    strform.Add(".SVG")
                    imgform.Add(Nothing)
                End If
                If Op.Args("MIC").IsInit = True Then
                    strform.Add(".MIC")
                    imgform.Add(Nothing)
                End If
                If Op.Args("MSH").IsInit = True Then
                    strform.Add(".MSH")
                    imgform.Add(Nothing)
                End If
                If Op.Args("MIR").IsInit = True Then
                    strform.Add(".MIR")
                    imgform.Add(Nothing)
                End If

                For i As Integer = 0 To strform.Count - 1 'Image
                    Dim strformat As String = CType(strform(i), String)

                    ' The directory is looked up by the library key in the configured libraries,
                    ' and the lowercase extension is appended to the file name. For example,
                    ' FICHIER "MALIB.zones" with PNG gives the path of MALIB joined to
                    ' "zones.png".
                    Dim CheminLib As String = Déclarations.CONFIG.GENERAL.mLibs.Item([Lib])
                    Dim Path As String = IO.Path.Combine(CheminLib, (FullFileWithouExt + strformat.ToLower))

                    ' Raster formats, MIR and MIC all go through ExportImage.Exporter.
                    ' ISTRANSPARENT is passed as a flag that is True when the argument is present.
                    ' A failed export only logs a warning, and the loop goes on to the next
                    ' format.
                    If strformat = ".BMP" Or strformat = ".JPG" Or strformat = ".GIF" Or strformat = ".TIFF" Or strformat = ".PNG" Or strformat = ".MIR" Or strformat = ".MIC" Then

                        If ExportImage.Exporter(Path, mCC.mCarte, Op.Args("ISTRANSPARENT").IsInit) = False Then
                            onInfoLogATTENTION("Echec de l'exportation vers " & [Lib] & "." & FullFileWithouExt + strformat)
                        End If
                    ElseIf strformat = ".MSH" Then

                        ' The MSH branch needs IA. With an active selection only the selected rows
                        ' are saved; otherwise the whole of IA is written to Path.
                        If Not IA Is Nothing Then
                            If IsSelection = True Then
                                ' The target already exists and REPLACE was not given, so a free
                                ' name is taken in the same library and saved there. Path is
                                ' updated to that name so that the SORTBY step below works on the
                                ' file actually written.
                                If IO.File.Exists(Path) = True And Op.Args("REPLACE").IsInit = False Then

                                    Dim Newfile As String = Selrazo.Config.Fonctions.GetFreeFile(CheminLib, FullFileWithouExt, "selrazo")
                                    Newfile = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Newfile)

                                    IA.SauverMSHSelection(Newfile, ArrayIndexSelection)

                                    onInfoLogATTENTION("Le fichier " & CheminLib & "." & FullFileWithouExt + " existe déjà !")
                                    onInfoLogNOTE("Exportation vers " & Newfile + strformat.ToLower)
                                    Path = Newfile + strformat.ToLower
                                Else

                                    ' SauverMSHSelection is given a path without extension, so a
                                    ' trailing .selrazo or .msh in FICHIER is removed.
                                    Dim Newfile As String = IO.Path.Combine(CheminLib, FullFileWithouExt)

                                    If Newfile.ToUpper.EndsWith(".SELRAZO") Or Newfile.ToUpper.EndsWith(".MSH") Then
                                        Newfile = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Newfile)
                                    End If

                                    IA.SauverMSHSelection(Newfile, ArrayIndexSelection)


                                End If
                            Else
                                IA.SauverMSH(Path)
                            End If

                            ' Sorting happens only after a successful save, when a map exists at
                            ' Path. SORTBY holds variable names separated by single spaces. Each
                            ' name is checked against the table in the .selrazo file next to Path,
                            ' and a single unknown name cancels the sort with a warning.
                            If Selrazo.Config.Fonctions.FondCarteExist(Path) And Op.Args("SORTBY").IsInit = True Then
                                Dim bOk As Boolean = True
                                Dim tmig As New MyTable
                                tmig.Fichier = Selrazo.Config.Fonctions.GetFullPathWithOutExtension(Path) & ".selrazo"
                                Dim strsortby As String = Op.Args("SORTBY").GetString("")
                                For Each s As String In strsortby.Split(New Char() {CType(" ", Char)})
                                    If tmig.VariablesAttributs.VariableExiste(s) = False Then
                                        onInfoLogATTENTION("La variable " & s & " n'est pas dans la table, le fond de carte ne sera pas trié !")
                                        bOk = False
                                    End If
                                Next

                                If bOk = True Then
                                    ' A program template embedded in the assembly is read in full.
                                    ' Its placeholders are filled with the saved map's
                                    ' library.name, a free temporary _TriMSH map in TEMP and the
                                    ' SORTBY list, and it is then compiled and run through
                                    ' onCompile.
                                    Dim monAssembly = System.Reflection.Assembly.GetExecutingAssembly()
                                    Dim s As IO.Stream = monAssembly.GetManifestResourceStream("Selrazo.Carte.PGM.TriMSH.mat")
                                    Dim sr As New IO.StreamReader(s)
                                    Dim PRG As String = sr.ReadToEnd

                                    sr.Close()

                                    PRG = PRG.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Path))
                                    Dim DestCarte As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_TriMSH", ".msh")
                                    PRG = PRG.Replace("##TEMPMSH##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(DestCarte))
                                    PRG = PRG.Replace("##SORTBY##", strsortby)
                                    onCompile(PRG, True, True)
                                    onInfoLogNOTE("Fond de carte trié par " & strsortby)
                                End If
                            End If
                        End If
                    End If

                    ' This note is logged for every requested format, including one whose export
                    ' only produced a failure warning.
                    onInfoLogNOTE("Exportation vers " & [Lib] & "." & FullFileWithouExt + strformat)

                Next

            End If
            onInfoLog("")

        End Sub
        ''' <summary>
        ''' Passes a validated output path to mCC.ExportXY. RenvoiFichier is given ".selrazo" as the
        ''' extension. If IA is Nothing or FICHIER is missing, the option does nothing and gives no
        ''' message.
        ''' </summary>
        Private Sub GestionEXPORTXY(ByVal Op As MyOption)

            '#################################################################################            
            'Gestion de l'option EXPORTXY
            '#################################################################################            

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer d'export.", Op)
            End If

            If Not IA Is Nothing Then

                If Op.Args("FICHIER").IsInit = True Then

                    Dim Fichier As String = Selrazo.Config.Fonctions.RenvoiFichier(Op.Args("FICHIER").GetString(""), ".selrazo", False)

                    If Selrazo.Config.Fonctions.IsValidePathMSHorSELRAZO(Fichier) = False Then
                        Throw New MyErreurException("Le prefix " & Op.Args("FICHIER").GetString("") & " n'est pas un chemin valide !", Op)
                    End If

                    mCC.ExportXY(Fichier)

                End If

            End If

        End Sub
        ''' <summary>
        ''' Needs both SORTIE and TOLERANCE. Otherwise it does nothing and gives no message. The
        ''' geometry is taken from mCC.mCarte, not from IA. Simplified points are written into a
        ''' clone of the map and saved to SORTIE, and the open map itself is never changed.
        ''' </summary>
        Private Sub GestionREDUCTION(ByVal Op As MyOption)

            '#################################################################################            
            'Gestion de l'option de REDUCTION                                                #
            '#################################################################################

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de réduction.", Op)
            End If

            If Not IA Is Nothing Then

                If Op.Args("SORTIE").IsInit = True And Op.Args("TOLERANCE").IsInit = True Then


                    Dim FichierSortie As String = Selrazo.Config.Fonctions.RenvoiFichier(Op.Args("SORTIE").GetString(""), ".msh", False)

                    If Selrazo.Config.Fonctions.IsValidePathMSHorSELRAZO(FichierSortie) = False Then
                        Throw New MyErreurException("Le prefix " & Op.Args("SORTIE").GetString("") & " n'est pas un chemin valide !", Op)
                    End If


                    ' Every point array of every object is cloned and appended in object order,
                    ' then part order, into one flat list. For example, objects with 2 and 3 parts
                    ' fill positions 0-1 and 2-4.
                    Dim AList As New List(Of MyTriPointArray)
                    For ii As Integer = 0 To mCC.mCarte.Count - 1
                        Dim Mif As MyCarte = CType(mCC.mCarte(ii), MyCarte)
                        For i As Integer = 0 To Mif.mPts.Count - 1
                            Dim Op1 As MyTriPointArray = Mif.mPts(i).mOp.Clone()
                            AList.Add(Op1)
                        Next
                    Next

                    ' The fallback value is given as the string "0" rather than a number.
                    Dim Tolerance As Double = Op.Args("TOLERANCE").GetNumber("0")

                    Dim Dp As New MyDouglasPeuker(AList, Tolerance)

                    ' The panel handler is attached only while Execute runs and is detached right
                    ' after, so later runs of this option do not stack handlers on a shared event.
                    AddHandler Dp.AffichePanel, AddressOf onAffichePanel


                    Dp.Execute()

                    RemoveHandler Dp.AffichePanel, AddressOf onAffichePanel

                    ' The clone must list the same objects with the same part counts as the
                    ' source, because the counter j below reads mArrayOpOut back in exactly the
                    ' order in which AList was filled.
                    Dim MCI As MyCartes = mCC.mCarte.CloneSansSpatialIndex

                    Dim j As Integer = 0
                    For k As Integer = 0 To MCI.Count - 1
                        Dim MifOut As MyCarte = CType(MCI(k), MyCarte)
                        For i As Integer = 0 To MifOut.mPts.Count - 1
                            MifOut.mPts(i).mOp = Dp.mArrayOpOut(j)
                            j = j + 1
                        Next

                    Next

                    ' The origin bounds of the clone are recomputed only when the source map has a
                    ' projection.
                    If Not mCC.mCarte.Projection Is Nothing Then
                        MCI.OrigineBounds = MCI.SetOrigineBounds()
                    End If


                    ' The output path is derived again from SORTIE with the same arguments, so it
                    ' is the same as FichierSortie checked above.
                    MCI.SauverMSH(Selrazo.Config.Fonctions.RenvoiFichier(Op.Args("SORTIE").GetString(""), ".msh", False))

                    Dp.Clear()


                    onInfoLogNOTE("Réduction vers " & Op.Args("SORTIE").GetString("") & " effectuée avec succès")



                End If

            End If

        End Sub
        ''' <summary>
        ''' Checks run in order: open map, no active selection, IA present, and then an attribute
        ''' table on IA. SUPPRIMER and ETIQUETTES are applied before NOM is checked, so a missing
        ''' NOM still leaves those changes in place before the warning is thrown.
        ''' </summary>
        Private Sub GestionANALYSE(ByVal Op As MyOption)

            '##########################################################################################
            'Gestion de l'option Analyse Classe -> Valeur du groupe sélectionner                      #
            '##########################################################################################

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas effectuer de discrétisation.", Op)
            End If

            If IsSelection = True Then
                Throw New MyErreurException("Vous ne pouvez pas définir d'analyse sur une sélection.", Op)
            End If

            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If

            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If

            If Op.Args("SUPPRIMER").IsInit = True Then
                ' Existing values are cleared with False as argument before any new classes are
                ' built.
                IA.ClearValeurs(False)
            End If

            If Op.Args("ETIQUETTES").IsInit Then
                ' A label set is used only if its key exists and it belongs to this same IA
                ' object, compared by reference with Is. Any other label set is ignored without a
                ' message.
                If mCC.mCarte.mEtiquettes.CleExiste(Op.Args("ETIQUETTES").GetString("")) Then
                    Dim Et As MyEtiquette = mCC.mCarte.mEtiquettes(Op.Args("ETIQUETTES").GetString(""))
                    If Et.ParentObjet Is IA Then
                        IA.EtiquetteInterval = Et.ID
                    End If
                End If
            End If


            If Op.Args("NOM").IsInit = True Then

                ' Builds the classes under the name given in NOM, with "DEFAUT" as the fallback
                ' value of GetString.
                IA.CreeClasseQuartilesSansRedraw(Op.Args("NOM").GetString("DEFAUT"))

            Else
                Throw New MyAttentionException("Aucune analyse n'est spécifiée", Op)
            End If

        End Sub
        ''' <summary>
        ''' Builds a MyVariable from the option's arguments and adds it to IA only after every check
        ''' has passed. Any exception before AddVariable therefore leaves the table unchanged.
        ''' </summary>
        Private Sub GestionCREERVARIABLE(ByVal Op As MyOption)

            '#########################################################################################################################
            'Gestion de l'option creer VariableAnalyse                                                                               #
            '#########################################################################################################################

            If mCC.mCarte Is Nothing Then
                Throw New MyErreurException("Aucun fond de carte n'est ouvert, vous ne pouvez pas définir de variable d'analyse.", Op)
            End If

            If IA Is Nothing Then
                Throw New MyErreurException("Aucun groupe d'objets n'est sélectionné.", Op)
            End If

            If IA.TableSELRAZO Is Nothing Then
                Throw New MyErreurException("Aucune table d'attributs n'est définie pour le groupe d'objets sélectionné.", Op)
            End If


            Dim v As New MyVariable

            If Op.Args("NOM").IsInit = True Then
                ' The name is upper-cased before the quotes are removed, so "'pop'" becomes "POP".
                ' A name of exactly two quotes is kept as it is, because only values longer than
                ' two characters are unwrapped.
                v.Nom = Op.Args("NOM").GetString("").ToUpper
                If v.Nom <> "" Then
                    If v.Nom.StartsWith("'") And v.Nom.EndsWith("'") Then
                        If v.Nom.Length > 2 Then
                            v.Nom = v.Nom.Substring(1, v.Nom.Length - 2)
                        End If
                    End If
                End If
            Else
                Throw New MyAttentionException("L'option CREERVARIABLE requiert la définition d'une variable avec l'argument NOM.", Op)
            End If

            ' The duplicate check uses the final name, after the quotes are removed, so "'POP'"
            ' and POP count as the same variable.
            If IA.TableSELRAZO.VariablesAttributs.VariableExiste(v.Nom) = True Then
                Throw New MyAttentionException("La variable " & v.Nom & " existe déjà dans la table " & IA.TableSELRAZO.Fichier, Op)
            End If

            ' Without TYPE the variable is Double. LONGUEUR is read only for type C, with 64 as
            ' its default.
            If Op.Args("TYPE").IsInit = True Then
                v.mType = MyVariable.GetTypeVariable(Op.Args("TYPE").GetString(MyVariable.TypeDeVariable.[Double].ToString))
            Else
                v.mType = MyVariable.TypeDeVariable.[Double]
            End If

            If v.mType = MyVariable.TypeDeVariable.C Then
                v.Longueur = Op.Args("LONGUEUR").GetInteger(64)
            End If

            v.mFormat = Op.Args("FORMAT").GetString(String.Empty)
            v.Label = Op.Args("LABEL").GetString(String.Empty)

            ' FORMAT and LABEL are unwrapped from single quotes in the same way as the name, but
            ' they are not upper-cased.
            If v.mFormat <> "" Then
                If v.mFormat.StartsWith("'") And v.mFormat.EndsWith("'") Then
                    If v.mFormat.Length > 2 Then
                        v.mFormat = v.mFormat.Substring(1, v.mFormat.Length - 2)
                    End If
                End If
            End If

            If v.Label <> "" Then
                If v.Label.StartsWith("'") And v.Label.EndsWith("'") Then
                    If v.Label.Length > 2 Then
                        v.Label = v.Label.Substring(1, v.Label.Length - 2)
                    End If
                End If
            End If

            IA.AddVariable(v)


        End Sub

    End Class
End Namespace
