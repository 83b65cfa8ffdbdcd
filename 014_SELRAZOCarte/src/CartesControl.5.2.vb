' Turns map and layer data into files and back for the map control. TriMSH sorts a layer's
' attribute table, rewrites the layer as MSH and puts the sorted table beside it.
' SauverFondDeCarteSelectedMSH writes only the selected map objects to a new MSH and table pair.
' OuvreMMT and AjouterFondDeCarteMMT build map objects from point rows of an MMT table. Other
' methods open dialogs for rasters, georeferencing, OpenStreetMap and image export. All of them
' work on the shared mCarte map collection, and the layer type and group named in mPanelDC choose
' which layer TriMSH handles.
Imports SELRAZO.Carte.Formes
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Reglages.Couches.Cercles
Imports SELRAZO.Carte.Reglages.Couches.Diagrammes
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Reglages.Divers
Imports SELRAZO.Carte.Couches.Diagrammes
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Reglages.Couches.Possibilites
Imports SELRAZO.Carte.Formats.Global
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Reglages.Couches.Polygones
Imports SELRAZO.Carte.Reglages.Couches.Traces
Imports SELRAZO.Carte.Reglages.Couches.Images

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

    '************************************
    '                 MODE
    '************************************

#Region "Interprétations des donnees"
    ''' <summary>
    ''' The layer is chosen by the type in mPanelDC.ListeGroupe and the name in mPanelDC.NomGroupe.
    ''' Its table is sorted on ByVars into a temporary file, and the layer is saved to Path with
    ''' that sorted table. The table is then moved to Path.selrazo. With IsRedraw set, the layer is
    ''' repointed to Path.msh and the new table, and the data panel is rebound using the ID variable
    ''' at IDIndex.
    ''' </summary>
    Public Sub TriMSH(ByVal Path As String, ByVal ByVars As String, ByVal TaSELRAZO As Data.MyTable, ByVal IDIndex As Integer, ByVal IsRedraw As Boolean)
        Dim NEWPath As String
        Dim mVilles As Couches.Points.MyVilles
        Dim mPolys As Couches.Polygones.MyPolygones
        Dim mCercles As Couches.Cercles.MyCercles
        Dim mReseau As Couches.Reseaux.MyReseaux

        Try
            ' The control is registered only for the sort. The Finally removes it even if
            ' TriKeepOrder throws.
            Base.MyFichier.SetHandle(Me)
            Dim PathOut As String = Nothing
            Try
                PathOut = Base.MyFichier.TriKeepOrder(TaSELRAZO.Fichier, ByVars, True)
            Finally
                Base.MyFichier.RemoveHandle(Me)
            End Try
            Dim myTaSELRAZOOut As New Data.MyTable
            myTaSELRAZOOut.Fichier = Config.Fonctions.RenvoiFichier(PathOut)

            ' The ID variable's name is read from the sorted table here, before that file is
            ' deleted. The redraw branches pass it to onChangeID.
            Dim IDName As String = myTaSELRAZOOut.VariablesAttributs()(IDIndex).Nom

            Dim m As New Formats.MSH.MyMIGtoMSH
            AddHandler m.Infolog, AddressOf onInfoLog
            ' Enum.Parse throws if the group list text is not a TypeDeParent name. The outer Catch
            ' reports that with Message17.
            Dim mTypeParent As Fonctions.TypeDeParent = [Enum].Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text)

            ' A failed save shows its message and leaves the method in its own branch. The copy,
            ' delete and redraw below then never run for that call.
            Select Case mTypeParent
                Case Fonctions.TypeDeParent.Carte
                    Try
                        m.SaveSansSELRAZO(Path, mCarte, myTaSELRAZOOut)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20")) : Exit Sub
                    End Try
                Case Fonctions.TypeDeParent.Point
                    ' mVilles, mPolys, mCercles and mReseau are each set only in their own branch.
                    ' The matching redraw branch below reuses that same variable.
                    mVilles = mCarte.mVilles(mPanelDC.NomGroupe.Text)
                    Try
                        m.SaveSansSELRAZO(Path, mVilles, mCarte.OrigineBounds, myTaSELRAZOOut)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20")) : Exit Sub
                    End Try
                Case Fonctions.TypeDeParent.Polygone
                    mPolys = mCarte.mPolygones(mPanelDC.NomGroupe.Text)
                    Try
                        m.SaveSansSELRAZO(Path, mPolys, mCarte.OrigineBounds, myTaSELRAZOOut)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20")) : Exit Sub
                    End Try
                Case Fonctions.TypeDeParent.Cercle
                    mCercles = mCarte.mCercles(mPanelDC.NomGroupe.Text)
                    Try
                        m.SaveSansSELRAZO(Path, mCercles, mCarte.OrigineBounds, myTaSELRAZOOut)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20")) : Exit Sub
                    End Try
                Case Fonctions.TypeDeParent.Reseau
                    mReseau = mCarte.mReseaux(mPanelDC.NomGroupe.Text)
                    Try
                        m.SaveSansSELRAZO(Path, mReseau, mCarte.OrigineBounds, myTaSELRAZOOut)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20")) : Exit Sub
                    End Try
            End Select

            ' The sorted table goes next to the saved geometry as Path.selrazo, overwriting any
            ' existing file. The temporary sort output is then deleted.
            NEWPath = Path & ".selrazo"
            IO.File.Copy(myTaSELRAZOOut.Fichier, NEWPath, True)
            IO.File.Delete(myTaSELRAZOOut.Fichier)

            ' For the whole map (Carte), the user chooses what happens. Ok reopens everything from
            ' Path.msh. Cancel keeps the current objects and only repoints their source files. The
            ' other layer types are always repointed in place.
            If IsRedraw Then

                Select Case mTypeParent
                    Case Fonctions.TypeDeParent.Carte
                        If MsgBox(Fonctions.Lang.GetString("CarteControl.Message23") & vbCrLf & _
                               Fonctions.Lang.GetString("CarteControl.Message24") & vbCrLf & vbCrLf & _
                               Fonctions.Lang.GetString("CarteControl.Message25"), MsgBoxStyle.OkCancel, Fonctions.Lang.GetString("CarteControl.Message26")) = MsgBoxResult.Ok Then
                            ' This rebuilds the whole map from the new file, so nothing after it
                            ' in this branch runs on the Ok path.
                            OuvreMSH(Path & ".msh", "", True)
                        Else
                            mCarte.FichierSourceMSH = Path & ".msh"
                            ' Both the geometry source and the table file must point at the new
                            ' pair. Otherwise later reads would still use the old files.
                            mCarte.TaSELRAZO.Fichier = NEWPath

                            mDC.OuvreDonnees(NEWPath)

                            mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
                            onChangeID(IDName)
                            mPanelDC.Text = Path & ".msh"

                            ' Guarded so the PTS data is opened only once per map.
                            If Not mCarte.IsOpenPTS Then
                                mCarte.OpenPTS()
                                mCarte.OpenPTSItems()
                            End If

                        End If
                        Exit Sub '**** fin sub
                    Case Fonctions.TypeDeParent.Point
                        mVilles.FichierSourceMSH = Path & ".msh"
                        mVilles.TaSELRAZO.Fichier = NEWPath

                        mDC.OuvreDonnees(NEWPath)

                        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString
                        onChangeID(IDName)
                        mPanelDC.Text = Path & ".msh"

                    Case Fonctions.TypeDeParent.Polygone
                        mPolys.FichierSourceMSH = Path & ".msh"
                        mPolys.TaSELRAZO.Fichier = NEWPath

                        mDC.OuvreDonnees(NEWPath)

                        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                        onChangeID(IDName)
                        mPanelDC.Text = Path & ".msh"
                        ' Only the polygon and network branches call OpenPtsGroupeSelected after
                        ' rebinding.
                        OpenPtsGroupeSelected()

                    Case Fonctions.TypeDeParent.Cercle
                        mCercles.FichierSourceMSH = Path & ".msh"
                        mCercles.TaSELRAZO.Fichier = NEWPath

                        mDC.OuvreDonnees(NEWPath)

                        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Cercle.ToString
                        onChangeID(IDName)
                        mPanelDC.Text = Path & ".msh"
                    Case Fonctions.TypeDeParent.Reseau
                        mReseau.FichierSourceMSH = Path & ".msh"
                        mReseau.TaSELRAZO.Fichier = NEWPath

                        mDC.OuvreDonnees(NEWPath)

                        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                        onChangeID(IDName)
                        mPanelDC.Text = Path & ".msh"
                        OpenPtsGroupeSelected()
                End Select ' select case

            End If
        Catch ex As Exception
            ' This catch-all covers the sort, the enum parse, the file copy and delete, and the
            ' redraw steps. Each is reported with the extra Message17 line.
            MsgBox(ex.Message & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message17"), MsgBoxStyle.Information, Fonctions.Lang.GetString("CarteControl.Message20"))
        End Try
    End Sub

    ''' <summary>
    ''' The save dialog starts in the last visited directory. The chosen name is passed to the
    ''' overload below, and Cancel does nothing.
    ''' </summary>
    Public Sub SauverFondDeCarteSelectedMSH()
        Dim saveFichier As New Windows.Forms.Librairies.SaveFile
        saveFichier.InitialDirectory = Config.CONFIG.GENERAL.LastDirectoryVisited
        saveFichier.Filter = Fonctions.Lang.GetString("CarteControl.Message16")
        saveFichier.IsValideNameCouche = True
        Dim rep As DialogResult = saveFichier.ShowDialog
        If rep = DialogResult.OK Then
            SauverFondDeCarteSelectedMSH(saveFichier.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Writes the selected objects, and only those, as a new MSH file with a matching .selrazo
    ''' table. The method quietly does nothing in any of these cases: nothing is selected, the map
    ''' has no table, the table file is missing, or no .msh file with the same base name sits next
    ''' to the table.
    ''' </summary>
    Public Sub SauverFondDeCarteSelectedMSH(ByVal Path As String)
        If mSelectedIDs.Count = 0 Then Exit Sub
        Dim myMSH As New Formats.MSH.MyMSH

        If mCarte.TaSELRAZO Is Nothing Then Exit Sub
        If Not IO.File.Exists(mCarte.TaSELRAZO.Fichier) Then Exit Sub

        Dim mFicSELRAZO As New IO.FileInfo(mCarte.TaSELRAZO.Fichier)
        ' For example, "C:\d\france.selrazo" gives "C:\d\france.msh".
        Dim PathMSH As String = mFicSELRAZO.DirectoryName & "\" & mFicSELRAZO.Name.Substring(0, mFicSELRAZO.Name.LastIndexOf(".")) & ".msh"

        If Not IO.File.Exists(PathMSH) Then Exit Sub

        ' Each selected object is cloned, and its points are read back from the source MSH at the
        ' object's stored file position. The reader is disposed only after the loop, once all
        ' points are read.
        myMSH.GetFileInfoAlaVolee(PathMSH, mCarte.mProjection)
        Dim newMCartes As New Base.MyCartes

        For i As Integer = 0 To mSelectedIDs.Count - 1
            'Set de la carte carte
            Dim myCarte As Base.MyCarte = mCarte(mSelectedIDs(i)).Clone
            myCarte.mPts = myMSH.GetPointsCarte(myCarte.IndexPostionDansFichier)
            newMCartes.Add(myCarte, False)
        Next
        ' The ID index is built once, after all objects are added.
        newMCartes.ConstruitIDIndex()
        myMSH.Dispose()

        Dim ORB As Parseur.GeoProjections.MyRectangleF = mCarte.OrigineBounds
        Dim newORB As Parseur.GeoProjections.MyRectangleF = newMCartes.SetOrigineBounds
        ' Only Y is changed: it becomes the original Bottom plus (original Y minus the selection's
        ' Bottom). With ORB.Y=0, ORB.Bottom=100 and newORB.Bottom=40, Y=100+(0-40)=60. The
        ' selection's distance from the top becomes its distance from the bottom. Save is still
        ' passed newORB, and this rectangle goes only into OrigineBounds.
        Dim OriginePointLeftDown As New Parseur.GeoProjections.MyRectangleF(newORB.X, ORB.Bottom + (ORB.Y - newORB.Bottom), newORB.Width, newORB.Height)
        newMCartes.OrigineBounds = OriginePointLeftDown

        Dim s As New Formats.MSH.MyMIGtoMSH
        AddHandler s.Infolog, AddressOf onInfoLog
        Try
            ' The extension is stripped before Save. A path with no dot makes Substring throw,
            ' which the Catch reports.
            s.Save(Path.Substring(0, Path.LastIndexOf(".")), newMCartes, newORB, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon, False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement") : Exit Sub
        End Try

        If mCarte.TaSELRAZO Is Nothing Then Exit Sub
        Dim myVars As Parseur.MyVariables = mCarte.TaSELRAZO.VariablesAttributs
        Dim mySelectedFile As New IO.FileInfo(Path)
        Dim myNvTabSelrazo As New Data.MyTable
        ' The new table takes the chosen file name with a .selrazo extension.
        myNvTabSelrazo.NouveauFichier = mySelectedFile.FullName.Substring(0, mySelectedFile.FullName.LastIndexOf(".")) & ".selrazo"
        myNvTabSelrazo.InitTab(myVars)
        ' Each new object's row is fetched from the original table, using the file position of the
        ' original object with the same ID. Rows are written in the order of newMCartes. myVars is
        ' reused as a one-row buffer, filled by SetValues and then appended.
        For i As Integer = 0 To newMCartes.Count - 1
            Dim myNewCarte As Base.MyCarte = mCarte(newMCartes(i).ID)
            Dim MyTabS As String() = mCarte.TaSELRAZO.RecupLigneTexte(myNewCarte.IndexPostionDansFichier)
            myVars.SetValues(MyTabS)
            myNvTabSelrazo.RempliTab(myVars, True)
        Next
        ' RempliFin finishes the table before CloseTable releases it.
        myNvTabSelrazo.RempliFin() : myNvTabSelrazo.CloseTable()
    End Sub

    Public Sub GestionRasters()
        ' A map must be open. The raster window is kept in DRasters and shown non-modally.
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message30"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Sub
        DRasters = New Formes.Dessin.Rasters.DessinRasters(AppliForm, Me)
        DRasters.Show()
    End Sub

    Public Sub GeoReferencerImage()
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Sub
        Dim DGeo As New Formes.Dessin.Images.DessinImagesRasters(AppliForm, Me)
        DGeo.Show()
    End Sub

    Public Sub OpenStreetMap(ByVal T As Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Sub
        ' OpenStreetMap needs a projection whose ProjID is 1019. A missing projection and any
        ' other ID both show the same message and stop.
        If mCarte.mProjection Is Nothing Then MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbCrLf & _
                                                        "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map") : Exit Sub
        If mCarte.mProjection.ProjID <> 1019 Then MsgBox("Vous devez définir une projection de Mercator avant de pouvoir utiliser Open Street Map" & vbCrLf & _
                                                        "Menu Coordonnées --> Projection --> Définir ou appliquer une projection", MsgBoxStyle.Exclamation, "Open Street Map") : Exit Sub
        ' The raster for tile type T comes from the map's mOpenRaster and is shown in a modal
        ' dialog.
        Dim myOSM As New Formes.Dessin.Rasters.MyOpenStreetMap(Me, mCarte.mOpenRaster.GetRaster(T))
        myOSM.ShowDialog()
    End Sub
#End Region

#Region "Contrôles de la carte"
    ''' <summary>
    ''' Clears all pending objects, selections and the trace, and sets mSelectedIndice to -1.
    ''' CsToAdd is also dropped, so a collection prepared by AjouterFondDeCarteMMT is discarded.
    ''' Finally the group list returns to Carte and the mode to Normal.
    ''' </summary>
    Public Sub Reset()
        onImage = Nothing : onLegende = Nothing : onLegendeGraphVilles = Nothing : onTitre = Nothing : onGraph = Nothing : onGraphDiag = Nothing : CsToAdd = Nothing
        mSelectedIDs.Clear() : mSelectedIndice = -1 : mSelObjet = Nothing : mSelCercle = Nothing : mSelFlu = Nothing : mSelEtiq = Nothing : mSelEncart = Nothing : SelectedTrace = Nothing
        onGraphGPS = Nothing : onInfosGPS = Nothing : onMark = Nothing
        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
        mMode = Fonctions.ModificationMode.Normal
    End Sub


    ''' <summary>
    ''' When a map is already open and msg is True, the user can save it under a new name before it
    ''' is replaced. Only a map that ends up with a table gets its command syntax generated, its
    ''' data shown and the panel bound.
    ''' </summary>
    Public Sub OuvreMIC(ByVal Path As String, ByVal msg As Boolean, ByVal Redessine As Boolean)

        If Not mCarte Is Nothing And msg Then
            Dim rep As MsgBoxResult = MsgBox(Fonctions.Lang.GetString("CarteControl.Message11"), MsgBoxStyle.YesNo, Fonctions.Lang.GetString("CarteControl.Message12"))
            If rep = MsgBoxResult.Yes Then EnregistrerMICSous()
        End If

        OuvreXML(Path)

        If Not mCarte Is Nothing AndAlso Not mCarte.TaSELRAZO Is Nothing Then
            GenereSyntaxeOUVREMIC(Path)
            onAfficheDonnees(Me, mCarte.TaSELRAZO.Fichier)
            DCBind()
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when no map is open. Otherwise it hands the style file and the redraw flag to
    ''' the map.
    ''' </summary>
    Public Sub OuvreStyleCARTE(ByVal Path As String, ByVal msg As Boolean, ByVal Redessine As Boolean)
        If mCarte Is Nothing Then Exit Sub
        mCarte.OuvreStyleCARTE(Path, Redessine)
    End Sub

    Public Sub EnregistrerCarte()
        If mCarte Is Nothing Then Exit Sub
        Dim expImage As New Formes.Divers.ExportImage(mCarte)
        expImage.ShowDialog()
    End Sub

    ''' <summary>
    ''' onSaveMIC is raised only when Exporter returns True.
    ''' </summary>
    Public Sub EnregistrerMIC(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        If Formes.Divers.ExportImage.Exporter(Path, mCarte) Then
            onSaveMIC(Path)
        End If
    End Sub

    ''' <summary>
    ''' The map is written as XML under the chosen name, then onSaveMIC is raised with that name.
    ''' Cancel does nothing.
    ''' </summary>
    Public Sub EnregistrerMICSous()
        Dim saveFichier As New Windows.Forms.Librairies.SaveFile
        saveFichier.InitialDirectory = Config.CONFIG.GENERAL.LastDirectoryVisited
        saveFichier.Filter = Fonctions.Lang.GetString("CarteControl.Message81")
        Dim rep As DialogResult = saveFichier.ShowDialog
        If rep = DialogResult.OK Then
            mCarte.SaveXML(saveFichier.FileName)
            onSaveMIC(saveFichier.FileName)
        End If
    End Sub

#End Region 'Gestion des fichiers MIC - Click du Toolbar 

#Region "Modif from Mmt"

    ''' <summary>
    ''' The import asks for the columns ID, X, Y and IDZONE. An empty result, or a path with no
    ''' file, opens nothing. Otherwise the file is opened as MMT with redraw and adjustment on.
    ''' </summary>
    Public Sub OuvreAutreSource(ByVal SavePath As String)
        Dim Path As String = ImportDonnees("ID,X,Y,IDZONE")
        If Not Path = "" Then
            If IO.File.Exists(Path) Then OuvreMMT(Path, SavePath, True, True)
        End If
    End Sub

    ''' <summary>
    ''' Builds a separate collection from an MMT table and leaves it in CsToAdd; mCarte itself is
    ''' not changed. Rows are read in file order. Consecutive rows with the same ID extend one
    ''' object, and the IDZONE value picks the part inside mPts that receives the point.
    ''' </summary>
    Public Sub AjouterFondDeCarteMMT(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub

        Dim myMMT As New Data.MyTable
        Dim MyTabS() As String, OldValue As String, NewValue As String
        Dim MyCarte As Base.MyCarte
        Dim X, Y As Double
        Dim IDIndice, IDZONEIndice, XIdice, YIndice As Short
        Dim AttributeName As String
        Dim Debut As Integer = 1

        Dim myCarteColor As Color = Color.Black
        Dim myInterieurColor As Color = Color.White

        '*** Reconnaissance du mmt
        myMMT.Fichier = Path
        ' IsVarInTab fills AttributeName. Any non-empty result rejects the file.
        myMMT.IsVarInTab("ID X Y IDZONE", AttributeName)
        If Not AttributeName = "" Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message32") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message33"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message34"))
            Exit Sub
        End If

        IDIndice = myMMT.get_IndiceVar("ID") : IDZONEIndice = myMMT.get_IndiceVar("IDZONE") : XIdice = myMMT.get_IndiceVar("X") : YIndice = myMMT.get_IndiceVar("Y")
        Dim newCartes As New Base.MyCartes : newCartes.SetPictureBox(Me) : Dim AncId As String = ""
        ' The progress bar gets N/100 steps, and one step is taken every 100 rows below.
        InitialiseProgressBar(myMMT.N / 100) : onDemarreProgress() : ProgressInfoText(Fonctions.Lang.GetString("CarteControl.Message36") & Path)
        For i As Integer = Debut To myMMT.N
            MyTabS = myMMT.RecupLigneTexte(i)
            Dim IsErr As Boolean = False
            Try
                ' The strings are converted implicitly to Double. Non-numeric text or a missing
                ' column throws, and either one skips the row.
                X = MyTabS(XIdice - 1)
                Y = MyTabS(YIndice - 1)
            Catch ex As Exception
                IsErr = True
            End Try
            If Not IsErr Then
                ' The column indices are one-based against the row array, hence the -1.
                OldValue = MyTabS(IDIndice - 1)
                NewValue = MyTabS(IDZONEIndice - 1)

                ' Only the immediately previous ID is compared. There is no IDExiste check, so IDs
                ' A,A,B,A give three objects: A, B, and a second A.
                If AncId = OldValue Then
                    MyCarte.mPts(NewValue).AddPoint(X, Y, True)
                Else
                    AncId = OldValue
                    MyCarte = New Base.MyCarte
                    MyCarte.ID = OldValue
                    MyCarte.CouleurBord = myCarteColor
                    MyCarte.CouleurInterieure = myInterieurColor
                    MyCarte.mPts(NewValue).AddPoint(X, Y, True)
                    newCartes.Add(MyCarte, False)
                End If
            End If

            ' Panel text and the progress bar are refreshed once every 100 rows, not on every row.
            If i Mod 100 = 0 Then
                RaiseEvent AffichePanel(mCarte, 0, (Fonctions.Lang.GetString("CarteControl.Message35") & Format(i, "# ##0") & " / " & Format(myMMT.N, "# ##0")), ModeDonneesPanel.Normal)
                PerformStep()
            End If
        Next
        myMMT.CloseTable() : onFinProgress()
        ' The ID index is built after all objects are added, then the collection is left in
        ' CsToAdd.
        newCartes.ConstruitIDIndex() : CsToAdd = newCartes
    End Sub
#End Region

    ''' <summary>
    ''' Does nothing without a map or when IsExpire(True) reports expiry. Points of the selected
    ''' layer are exported using both the origin bounds and the current Bounds.
    ''' </summary>
    Public Sub ExportXY(ByVal SavePath As String)
        If mCarte Is Nothing Then Exit Sub
        If IsExpire(True) Then Exit Sub
        Dim myORB As Parseur.GeoProjections.MyRectangleF = mCarte.Bounds

        '*** Diff: type des objects de la couche (point, trace, etc.)
        Dim mySender As Base.Divers.IAttributable = GetIAttributableSelected()

        ' GetIAttributableSelected may return Nothing, and then nothing is written.
        If mySender IsNot Nothing Then
            Formats.MSH.MyMSH.ExportXY(mySender, SavePath, mCarte.OrigineBounds, myORB)
        End If
    End Sub

    ''' <summary>
    ''' Replaces the current map with objects built from an MMT file. The objects are saved as
    ''' SavePath.msh, the companion table is copied next to them, and the map is reopened from that
    ''' .msh.
    ''' </summary>
    Public Sub OuvreMMT(ByVal Path As String, ByVal SavePath As String, ByVal Redessine As Boolean, ByVal Ajuste As Boolean)
        Dim myMMT As New Data.MyTable
        Dim MyTabS() As String
        Dim MyCarte As Base.MyCarte
        Dim OldValue As String, NewValue As String
        Dim X, Y As Double
        Dim IDIndice, IDZONEIndice, XIdice, YIndice As Short
        Dim Debut As Integer = 1

        '*** Reconnaissance du mmt
        If Not Base.MyFichier.IsFichierFondDeCarte(Path) Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message32") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message33"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message34"))
            Exit Sub
        End If
        myMMT.Fichier = Path

        IDIndice = myMMT.get_IndiceVar("ID") : IDZONEIndice = myMMT.get_IndiceVar("IDZONE") : XIdice = myMMT.get_IndiceVar("X") : YIndice = myMMT.get_IndiceVar("Y")
        ' The old map is disposed before the new empty collection replaces it.
        If Not mCarte Is Nothing Then mCarte.Dispose()
        mCarte = New Base.MyCartes : SetFonctionnement() : mCarte.SetPictureBox(Me)
        ' Undo/redo is turned on only for tables of at most 300000 rows.
        If myMMT.N <= 300000 Then mCarte.mIsUndoRedoPossible = True

        Dim LastID As String = ""
        InitialiseProgressBar(myMMT.N / 100) : onDemarreProgress() : ProgressInfoText(Fonctions.Lang.GetString("CarteControl.Message36") & Path)
        For i As Integer = Debut To myMMT.N
            MyTabS = myMMT.RecupLigneTexte(i)
            Dim IsErr As Boolean = False
            Try
                X = MyTabS(XIdice - 1)
                Y = MyTabS(YIndice - 1)
            Catch ex As Exception
                IsErr = True
            End Try
            If Not IsErr Then
                OldValue = MyTabS(IDIndice - 1)
                NewValue = MyTabS(IDZONEIndice - 1)

                ' Unlike AjouterFondDeCarteMMT, an ID seen earlier but not on the last row is
                ' looked up with IDExiste. IDs A,A,B,A therefore give two objects, and the last
                ' row is appended to the existing A.
                If LastID = OldValue Then
                    MyCarte.mPts(NewValue).AddPoint(X, Y, True)
                Else
                    LastID = OldValue
                    If Not mCarte.IDExiste(LastID) Then
                        MyCarte = New Base.MyCarte
                        MyCarte.ID = OldValue
                        MyCarte.mPts(NewValue).AddPoint(X, Y, True)
                        mCarte.Add(MyCarte, False)
                    Else
                        MyCarte = mCarte(LastID)
                        MyCarte.mPts(NewValue).AddPoint(X, Y, True)
                    End If
                End If
            End If

            If i Mod 100 = 0 Then
                RaiseEvent AffichePanel(mCarte, 0, (Fonctions.Lang.GetString("CarteControl.Message35") & Format(i, "# ##0") & " / " & Format(myMMT.N, "# ##0")), ModeDonneesPanel.Normal)
                PerformStep()
            End If
        Next
        onFinProgress() : myMMT.CloseTable()


        ' Origin bounds are set from all the points read, before the map is saved.
        mCarte.SetOrigineBounds()

        'Gestion des fichiers du mic lors de la lecture d'un .mmt
        SauverMSH(SavePath)
        ' The companion table is named after the source without its last four characters, so
        ' "C:\d\zones.mmt" gives "C:\d\zones_Data.selrazo". It is copied to SavePath & ".selrazo"
        ' and overwrites any existing file.
        If IO.File.Exists(Path.Substring(0, Path.Length - 4) & "_Data.selrazo") Then
            IO.File.Copy(Path.Substring(0, Path.Length - 4) & "_Data.selrazo", SavePath & ".selrazo", True)
        End If
        ' The map is then opened from the .msh just written, passing Redessine on.
        OuvreMSH(SavePath & ".msh", "", Redessine)

        If Redessine Then
            ' With Redessine, the map is redrawn at the control's size, a snapshot is saved and P
            ' is repainted.
            mCarte.ReDraw(Me.Width, Me.Height) : mCarte.SaveSnapshot() : P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Requires an open map and a table that passes the ID X Y check. After reading the rows, the
    ''' map's drawing is refreshed.
    ''' </summary>
    Public Sub OuvreValeursResidusMMT(ByVal Path As String)
        If mCarte Is Nothing Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message41") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message42"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message10")) : Exit Sub

        Dim myMMT As New Data.MyTable
        Dim MyTabS() As String

        myMMT.Fichier = Path
        Dim AttributeName As String : myMMT.IsVarInTab("ID X Y", AttributeName)
        If Not AttributeName = "" Then MsgBox(Fonctions.Lang.GetString("CarteControl.Message43") & vbCrLf & Fonctions.Lang.GetString("CarteControl.Message33"), MsgBoxStyle.Exclamation, Fonctions.Lang.GetString("CarteControl.Message34")) : Exit Sub
        Dim IDIndice As Short = myMMT.get_IndiceVar("ID") : Dim YIndice As Short = myMMT.get_IndiceVar("Y") : Dim XIdice As Short = myMMT.get_IndiceVar("X")
        ' X and Y are converted to Single with no Try here. Non-numeric text throws out of the
        ' method, unlike in the MMT loaders.
        For i As Integer = 1 To myMMT.N
            MyTabS = myMMT.RecupLigneTexte(i)
            Dim newValue As String = MyTabS(IDIndice - 1)
            Dim X As Single = MyTabS(XIdice - 1)
            Dim Y As Single = MyTabS(YIndice - 1)
        Next
        myMMT.CloseTable()
        ' When intervals exist, they are fed the map's value vector again and reapplied. Otherwise
        ' the interior, diagrams, legend and final bitmap are redrawn in that order, under a
        ' five-step progress bar.
        If mCarte.mInterval.Count > 0 Then
            mCarte.mInterval.ChangeTableau(mCarte.GetVecteurValeur)
            mCarte.AppliquerIntervalles()
        Else
            InitialiseProgressBar(5) : onDemarreProgress() : mCarte.RedrawInterieur() : mCarte.RedrawDiagrammes() : mCarte.RedrawLegende() : mCarte.RedrawBMPFinal() : onFinProgress() : Me.Invalidate(True)
        End If
    End Sub

End Class
