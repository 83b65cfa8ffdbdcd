' Loads, builds, saves and resets the map data shown by this control, and opens the related tool
' dialogs. Opening an MSH or MMT file replaces the map collection held in mCarte. The new
' collection is then wired back to the control through SetFonctionnement and SetPictureBox, fitted
' to the frame by AjusteCarteTailleCadre, and optionally redrawn. MMT tables are read row by row,
' and each row adds an X/Y point to the zone named by IDZONE of the object named by ID. OuvreMMT
' then saves the built map as MSH and reopens that file. Most entry points show a localized
' warning and return early when no map is loaded.
Option Strict Off
Option Explicit On

Imports Selrazo.Config
Imports Selrazo.Carte.Formes.Corrections
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Transformations
Imports Selrazo.Carte.Formes.Divers
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Carte.Formats.MIC
Imports Selrazo.Carte.Base
Imports System.IO
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Data
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Couches.Grilles
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Geocodage
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Legendes
Imports Selrazo.Utilities
Imports Selrazo.Parseur.GeoProjections


Partial Public Class CartesControl
    Inherits UserControl
    Implements Base.Divers.ICarteControl


#Region "Declaration des variables"
    ' variable qui contient l'information
    ' pour le fichier XML>Carte>Infos
    ' a lafin du processus l'info sera ecrite

    'Objet Selection

    'Evenement et delegate

#End Region

#Region "Fonctions Animations/URL"


    ''' <summary>
    ''' Reads the file header first so that its shape type picks the loading path. A polygon file
    ''' becomes the whole map collection, while point, line and circle files are loaded into a fresh
    ''' MyCartes whose bounds come from the header. A missing file returns the current map
    ''' unchanged, and a caught exception leaves the function without a return value, so the caller
    ''' gets Nothing.
    ''' </summary>
    Public Function OuvreMSH(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean) As MyCoucheFactory
        If Not File.Exists(Path) Then
            LANGMESSAGES.GetAvertissement("Carte.12")
            Return mCarte
        End If

        ' Only the header is parsed here, so an unreadable file fails before the current map or
        ' the progress display is touched.
        Dim MSH As MyMSHInfo = New MyMSHInfo()
        Try
            MSH.Lance(Path)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Function
        End Try

        Dim Msh2 As MyMSH
        Msh2 = New MyMSH()
        ' From here on, every early exit calls onFinProgress so that the progress display is not
        ' left running.
        onDemarreProgress()

        If MSH.Shape = MyMSHInfo.ShapesEnum.Polygon Then
            Try
                Msh2.Lance(Path, NomCouche, False)
                GenereSyntaxeFONDDECARTE(Path, NomCouche)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                onFinProgress()
                Exit Function
            End Try

            ' Reset and Dispose run only after the new data has loaded without error, so a failed
            ' load keeps the previous map on screen.
            Reset()
            If mCarte IsNot Nothing Then
                mCarte.Dispose()
            End If

            mCarte = Msh2.Cs


            ' The order matters: names and parent links are set first, then the control is wired
            ' and the origin bounds are recorded, because AjusteCarteTailleCadre reads Bounds and
            ' rescales from it.
            mCarte.SetLibrairieEtNom()
            mCarte.SetParentCarte()
            SetFonctionnement()
            mCarte.SetPictureBox(Me)
            mCarte.SetOrigineBounds()
            AjusteCarteTailleCadre()
            onProjectionChanged()

            If Redessine Then
                mCarte.ReDraw(Width, Height)
                P.Invalidate()

            End If

            If Not mCarte.TableSELRAZO Is Nothing Then
                onAfficheDonnees(Me, mCarte.TableSELRAZO.Fichier)
                DCBind()
            End If
        Else
            Dim NouvelleCarte As New MyCartes

            ' Origin and current bounds both start from the header extent, so the fit to the frame
            ' below works on the file's full extent.
            NouvelleCarte.OrigineBounds = MSH.Bounds
            NouvelleCarte.Bounds = MSH.Bounds
            Try
                Msh2.Lance(NouvelleCarte, Path, NomCouche)
                GenereSyntaxeFONDDECARTE(Path, NomCouche)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                onFinProgress()
                Exit Function
            End Try

            Reset()
            If mCarte IsNot Nothing Then
                mCarte.Dispose()
            End If

            mCarte = NouvelleCarte

            SetFonctionnement()
            mCarte.SetPictureBox(Me)

            ' This branch closes the data view, which the polygon branch does not do.
            mDC.Close()

            AjusteCarteTailleCadre()
            onProjectionChanged()

            If Redessine Then
                mCarte.ReDraw(Width, Height)
                P.Invalidate()

            End If

            Select Case MSH.Shape

                ' The group list label is set to the parent type that matches the loaded geometry.
                ' Both 2D and 3D polylines map to Reseau.
                Case MyMSHInfo.ShapesEnum.Point : mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Point.ToString

                Case MyMSHInfo.ShapesEnum.PolyLine, MyMSHInfo.ShapesEnum.PolyLine3D : mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString

                Case MyMSHInfo.ShapesEnum.Cercle : mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Cercle.ToString

                Case MyMSHInfo.ShapesEnum.Polygon
                    If Not (mCarte.TableSELRAZO Is Nothing) Then
                        onAfficheDonnees(Me, mCarte.TableSELRAZO.Fichier)
                        DCBind()
                    End If
            End Select

        End If

        ' Selected IDs refer to objects in the map that was just replaced, so they are cleared
        ' before the zoom control is synced.
        Dim Couche As MyCoucheFactory = GetCoucheFactorySelected()
        If Couche IsNot Nothing Then
            Couche.SelectedIDs.Clear()
        End If

        SetZoomPotarValue()

        onFinProgress()

        Return Msh2.IA
    End Function

    ''' <summary>
    ''' Asks for a layer file name without extension and returns it, or returns Nothing if the
    ''' dialog is cancelled. The current data table is copied beside that name as name &amp;
    ''' ".selrazo", overwriting any existing file. The copy is skipped when the paths match
    ''' case-insensitively: choosing "D:\x\Zones" while the table is "d:\x\zones.selrazo" copies
    ''' nothing.
    ''' </summary>
    Friend Function SaveDialog_Prefixe() As String

        Dim mDialog As New SaveFile
        mDialog.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        mDialog.IsValideNameCouche = True
        Dim Ret As DialogResult = mDialog.ShowDialog()
        If Ret = DialogResult.OK Then
            Dim Couche As String = mDialog.FileNameWithoutExtension
            'Copie du SELRAZO
            If Not mCarte.TableSELRAZO Is Nothing Then
                If Couche.ToLower & ".selrazo" <> mCarte.TableSELRAZO.Fichier.ToLower Then
                    File.Copy(mCarte.TableSELRAZO.Fichier, Couche & ".selrazo", True)
                End If
            End If

            Return Couche
        End If

        Return Nothing


    End Function

    ''' <summary>
    ''' Behaves like the parameterless overload but copies the given table. TableSELRAZO must not be
    ''' Nothing, because its Fichier is read without a check.
    ''' </summary>
    Friend Function SaveDialog_Prefixe(ByVal TableSELRAZO As MyTable) As String
        Dim mDialog As New SaveFile
        mDialog.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        mDialog.IsValideNameCouche = True
        Dim Ret As DialogResult = mDialog.ShowDialog()
        If Ret = DialogResult.OK Then
            Dim Couche As String = mDialog.FileNameWithoutExtension
            'Copie du SELRAZO
            If Couche.ToLower & ".selrazo" <> TableSELRAZO.Fichier.ToLower Then
                File.Copy(TableSELRAZO.Fichier, Couche & ".selrazo", True)
            End If
            Return Couche
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads a second MSH as a separate collection and keeps mCarte as it is. The loaded layer is
    ''' handed to the modeless AjoutFondCarte form for placement. The control enters
    ''' CsToAddDeplacement mode only after the load and the syntax recording have both succeeded.
    ''' </summary>
    Public Sub AjouterFondDeCarteMSH(ByVal Path As String, ByVal NomCouche As String)

        If mCarte Is Nothing Then Return

        Dim MSH2 As New MyMSH


        Try
            MSH2.Lance(Path, NomCouche, False)

            MSH2.Cs.SetOrigineBounds()
            GenereSyntaxeAJOUTERCOUCHE(Path, NomCouche)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub
        End Try

        mMode = Fonctions.ModificationMode.CsToAddDeplacement
        MSH2.Cs.OpenPTS()

        Dim F As New AjoutFondCarte(AppliForm, Me, MSH2.Cs)
        F.Show()

    End Sub

    ''' <summary>
    ''' Converts the current map to MSH and relays the converter's log events to onInfoLog. Errors
    ''' are shown rather than thrown, and the Boolean result tells callers such as OuvreMMT whether
    ''' to continue.
    ''' </summary>
    Public Function SauverMSH(ByVal Path As String) As Boolean
        Dim oMyMIGtoMSH As New MyMIGtoMSH
        AddHandler oMyMIGtoMSH.Infolog, AddressOf onInfoLog
        Try
            oMyMIGtoMSH.Save(Path, mCarte, mCarte.IsOpenPTS)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Sorting is delegated to the layer selected in the layer list. Nothing happens when no layer
    ''' is selected.
    ''' </summary>
    Public Sub TriMSH()
        If mCarte Is Nothing Then Return

        Dim CoucheFactory As MyCoucheFactory = GetCoucheFactorySelected()
        If Not CoucheFactory Is Nothing Then CoucheFactory.TriMSH()

    End Sub

#End Region

#Region "Rasters"

    ''' <summary>
    '''    Dessine Les Rasters
    ''' </summary>
    Public Sub GestionRasters()

        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If

        DRasters = New Formes.Dessin.Rasters.DessinRasters(AppliForm, Me)
        DRasters.Show()
    End Sub

    Public Overloads Sub GeoReferencerImage()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If
        Dim DRasters As New Formes.Dessin.Images.DessinImagesRasters(AppliForm, Me)
        DRasters.Show()

    End Sub

    ''' <summary>
    ''' Requires a loaded map whose projection has ProjID 1019; any other projection, or none, gives
    ''' the warning Carte.3. The raster for the requested tile type is taken from the map and shown
    ''' in a modal dialog.
    ''' </summary>
    Public Overloads Sub OpenStreetMap(ByVal T As Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.1")
            Exit Sub
        End If

        If mCarte.Projection Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.3")
            Exit Sub
        End If
        If mCarte.Projection.ProjID <> 1019 Then
            LANGMESSAGES.GetAvertissement("Carte.3")
            Exit Sub
        End If
        Dim oMyOpenStreetMap As New Formes.Dessin.Rasters.MyOpenStreetMap(Me, mCarte.mOpenRaster.GetRaster(T))
        oMyOpenStreetMap.ShowDialog()
    End Sub

#End Region

#Region "Fonctions MIC"

    ''' <summary>
    ''' Drops every overlay, pending layer and selection held by the control and returns to Normal
    ''' mode. A selected index of -1 means nothing is selected. The map collection itself is not
    ''' disposed here; callers such as OuvreMSH do that afterwards.
    ''' </summary>
    Public Sub Reset()
        onImage = Nothing

        onLegende = Nothing
        onLegendeGraphVilles = Nothing
        onTitre = Nothing
        onGraph = Nothing

        onGraphDiag = Nothing

        CsToAdd = Nothing
        Dim Couche As MyCoucheFactory = GetCoucheFactorySelected()
        If Couche IsNot Nothing Then
            Couche.SelectedIDs.Clear()
        End If

        mSelectedIndice = -1
        mSelObjet = Nothing
        mSelCercle = Nothing
        mSelFlu = Nothing

        mSelEtiq = Nothing
        mSelEncart = Nothing

        SelectedTrace = Nothing

        onGraphGPS = Nothing
        onInfosGPS = Nothing
        onMark = Nothing

        mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
        mMode = Fonctions.ModificationMode.Normal
    End Sub

    ''' <summary>
    ''' When a map is loaded and msg is True, the user chooses between saving first (Yes),
    ''' discarding (No) or aborting (Cancel). Cancelling the save dialog after Yes also aborts the
    ''' open. The data view is bound only when the opened map carries a data table.
    ''' </summary>
    Public Sub OuvreMIC(ByVal Path As String, ByVal msg As Boolean, ByVal Redessine As Boolean)
        If mCarte IsNot Nothing And msg Then
            Dim dr As DialogResult = LANGMESSAGES.GetOuiNonAnnuler("Carte.111")
            If dr = DialogResult.Yes Then
                If Not EnregistrerMICSous() Then Exit Sub
            ElseIf dr = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        OuvreXML(Path)
        P.Invalidate()

        ' OuvreXML can leave mCarte as Nothing, so the layer list event and the data binding are
        ' skipped in that case.
        If mCarte Is Nothing Then Exit Sub
        RaiseEvent ChangeListeCouches()
        If Not mCarte.TableSELRAZO Is Nothing Then
            GenereSyntaxeOUVREMIC(Path)
            onAfficheDonnees(Me, mCarte.TableSELRAZO.Fichier)
            DCBind()
        End If


    End Sub

    ''' <summary>
    ''' Applies a style file to the current map and does nothing when no map is loaded.
    ''' </summary>
    Public Sub OuvreStyleCARTE(ByVal Path As String, ByVal msg As Boolean, ByVal Redessine As Boolean)

        If mCarte Is Nothing Then Exit Sub

        mCarte.OuvreStyleCARTE(Path, Redessine)

    End Sub


    Public Sub EnregistrerCarte()
        If mCarte Is Nothing Then Exit Sub
        Dim F As New ExportImage(mCarte, ExportImage.SaveType.Carte)
        F.ShowDialog()

    End Sub

    Public Sub EnregistrerImage()
        If mCarte Is Nothing Then Exit Sub
        Dim F As New ExportImage(mCarte, ExportImage.SaveType.Image)
        F.ShowDialog()

    End Sub

    ''' <summary>
    ''' onSaveMIC runs only when the export reports success.
    ''' </summary>
    Public Sub EnregistrerMIC(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub
        Dim b As Boolean = ExportImage.Exporter(Path, mCarte, True)
        If b Then
            onSaveMIC(Path)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when the dialog is cancelled; OuvreMIC uses this to abort. mCarte must be set
    ''' before this is called.
    ''' </summary>
    Public Function EnregistrerMICSous() As Boolean
        Dim dlg As New SaveFile
        dlg.Filter = LANGMESSAGES.GetStringByNumber("Filtre.1")
        Dim Ret As DialogResult = dlg.ShowDialog()

        If Ret = DialogResult.OK Then
            mCarte.SaveXML(dlg.FileName)
            onSaveMIC(dlg.FileName)
            Return True
        End If
        Return False
    End Function

#End Region


#Region "Fonctions MMT XY"
    ''' <summary>
    ''' Builds a new collection from an MMT table and leaves mCarte untouched. The result is stored
    ''' in CsToAdd for later placement. Rows are grouped by consecutive ID, so the table should be
    ''' sorted by ID: with IDs A, A, B, A, the last row starts a second object named A.
    ''' </summary>
    Public Sub AjouterFondDeCarteMMT(ByVal Path As String)
        If mCarte Is Nothing Then Exit Sub

        Dim TableMMT As New MyTable
        Dim Cpt As MyCarte
        Dim OutColon, OutFill As Color

        OutColon = Drawing.Color.Black
        OutFill = Drawing.Color.White

        TableMMT.Fichier = Path

        'VERIFICATION QUE LES VARIABLES CONTIENNENT ID X Y IDZONE
        Dim StrValid As String
        ' A non-empty StrValid after this call means the required columns check failed.
        TableMMT.IsVarInTab("ID X Y IDZONE", StrValid)

        If StrValid <> "" Then
            LANGMESSAGES.GetAvertissement("Carte.65")
            Exit Sub
        End If
        'LIT LE MMT
        Dim PosID As Short = TableMMT.IndiceVar("ID")
        Dim PosIZ As Short = TableMMT.IndiceVar("IDZONE")
        Dim PosX As Short = TableMMT.IndiceVar("X")
        Dim PosY As Short = TableMMT.IndiceVar("Y")

        Dim Cs As New MyCartes
        Cs.SetPictureBox(Me)

        Dim OldID As String = ""
        ' The bar gets one step per 100 rows, matching the PerformStep call on every hundredth row
        ' below.
        InitialiseProgressBar(CInt(TableMMT.N / 100))
        onDemarreProgress()
        ProgressInfoText(LANGMESSAGES.GetStringByNumber("Carte.75") & Path)
        For i As Integer = 1 To TableMMT.N
            Dim x As Double
            Dim y As Double
            Dim Tab() As String = TableMMT.RecupLigneTexte(i)

            Dim IsError As Boolean = False
            ' With Option Strict Off the strings convert to Double implicitly. A row whose X or Y
            ' does not convert, or is too short, is skipped entirely.
            Try
                x = Tab(PosX - 1)
                y = Tab(PosY - 1)
            Catch ex As Exception
                IsError = True
            End Try
            If Not IsError Then


                Dim NewID As String = Tab(PosID - 1)


                Dim IZ As String = Tab(PosIZ - 1)
                'Si l'ID est le même on sauve que les coordonnees
                If OldID = NewID Then
                    ' mPts is indexed by the IDZONE text, so an object's points are split into
                    ' zones by that value.
                    Cpt.mPts(IZ).AddPoint(x, y, True)
                Else
                    OldID = NewID
                    Cpt = New MyCarte
                    Cpt.Identifiant = NewID
                    Cpt.CouleurBord = OutColon
                    Cpt.CouleurInterieure = OutFill
                    Cpt.mPts(IZ).AddPoint(x, y, True)
                    Cs.Add(Cpt, False)
                End If
            End If

            If i Mod 100 = 0 Then
                ' The "# ##0" format groups thousands with a space, so 12345 is shown as "12 345".
                Dim Num As Object = Format(i, "# ##0")
                Dim Num2 As Object = Format(TableMMT.N, "# ##0")
                RaiseEvent AffichePanel(mCarte, 0, LANGMESSAGES.GetStringByNumber("Carte.76") + Num + " / " + Num2, Base.Divers.ModeDonneesPanel.Normal)
                PerformStep()
            End If
        Next i
        TableMMT.CloseTable()
        onFinProgress()
        'Renumerote les ID
        Cs.ConstruitIDIndex()
        CsToAdd = Cs
    End Sub

    ''' <summary>
    ''' Does nothing after IsExpire(True) returns True. Otherwise the selected layer is exported
    ''' together with both the origin bounds and the current bounds.
    ''' </summary>
    Public Sub ExportXY(ByVal SavePath As String)

        If mCarte Is Nothing Then Exit Sub
        If IsExpire(True) = True Then Exit Sub

        Dim R As MyRectangleF = mCarte.Bounds
        Dim CoucheSelected As MyCoucheFactory = GetCoucheFactorySelected()
        If CoucheSelected IsNot Nothing Then
            MyMSH.ExportXY(CoucheSelected, SavePath, mCarte.OrigineBounds, R)
        End If

    End Sub


    ''' <summary>
    ''' Replaces the current map without confirmation and without calling Reset. Unlike
    ''' AjouterFondDeCarteMMT, a repeated ID that is not consecutive is merged into the existing
    ''' object. With IDs A, A, B, A, all points of A end up in a single object.
    ''' </summary>
    Public Sub OuvreMMT(ByVal Path As String, ByVal SavePath As String, ByVal Redessine As Boolean, ByVal Ajuste As Boolean)
        Dim TableMMT As New MyTable
        If Not Base.MyFichier.IsFichierFondDeCarte(Path) Then
            LANGMESSAGES.GetAvertissement("Carte.65")
            Exit Sub
        End If
        TableMMT.Fichier = Path

        Dim PosID As Short = TableMMT.IndiceVar("ID")
        Dim PosIZ As Short = TableMMT.IndiceVar("IDZONE")
        Dim PosX As Short = TableMMT.IndiceVar("X")
        Dim PosY As Short = TableMMT.IndiceVar("Y")

        If Not mCarte Is Nothing Then
            mCarte.Dispose()
        End If

        mCarte = New MyCartes
        SetFonctionnement()
        mCarte.SetPictureBox(Me)
        ' Undo/redo is enabled only for tables of at most 300000 rows.
        If TableMMT.N <= 300000 Then
            mCarte.mIsUndoRedoPossible = True
        End If
        Dim NewID As String
        Dim Cpt As MyCarte

        Dim IZ As String
        Dim OldID As String = ""
        InitialiseProgressBar(CInt(TableMMT.N / 100))
        onDemarreProgress()
        ProgressInfoText(LANGMESSAGES.GetStringByNumber("Carte.75") & Path)

        For i As Integer = 1 To TableMMT.N
            Dim x As Double
            Dim y As Double
            Dim Tab() As String = TableMMT.RecupLigneTexte(i)

            Dim IsError As Boolean = False
            Try
                x = Tab(PosX - 1)
                y = Tab(PosY - 1)
            Catch ex As Exception
                IsError = True
            End Try
            If Not IsError Then
                NewID = Tab(PosID - 1)

                IZ = Tab(PosIZ - 1)
                'Si l'ID est le même on sauve que les coordonnees
                If OldID = NewID Then
                    Cpt.mPts(IZ).AddPoint(x, y, True)
                Else
                    OldID = NewID
                    ' OldID has just been set to NewID, so this test checks whether the new ID is
                    ' already in the map.
                    If Not mCarte.IDExiste(OldID) Then
                        Cpt = New MyCarte
                        Cpt.Identifiant = NewID
                        Cpt.mPts(IZ).AddPoint(x, y, True)
                        mCarte.Add(Cpt, False)
                    Else
                        Cpt = CType(mCarte(OldID), MyCarte)
                        Cpt.mPts(IZ).AddPoint(x, y, True)
                    End If

                End If
            End If

            If i Mod 100 = 0 Then
                Dim Num As Object = Format(i, "# ##0")
                Dim Num2 As Object = Format(TableMMT.N, "# ##0")
                RaiseEvent AffichePanel(mCarte, 0, LANGMESSAGES.GetStringByNumber("Carte.76") + Num + " / " + Num2, Base.Divers.ModeDonneesPanel.Normal)
                PerformStep()
            End If
        Next i

        onFinProgress()
        TableMMT.CloseTable()

        ' The origin bounds are fixed from the built data before saving, so the saved MSH carries
        ' its full extent.
        mCarte.SetOrigineBounds()

        ' Save errors are shown and not rethrown. If the save fails, the data table is not
        ' copied and the saved file is not reopened.
        If SauverMSH(SavePath) Then
            ' The data table is looked for beside the source, with its last four characters (a dot
            ' and a three-letter extension) replaced by "_Data.selrazo". For example
            ' "C:\cartes\pays.mmt" gives "C:\cartes\pays_Data.selrazo", which is copied to
            ' SavePath & ".selrazo" so that it sits beside the saved MSH.
            If File.Exists(Path.Substring(0, Path.Length - 4) & "_Data.selrazo") Then
                File.Copy(Path.Substring(0, Path.Length - 4) & "_Data.selrazo", SavePath & ".selrazo", True)
            End If

            ' SavePath carries no extension. Reopening the saved MSH replaces mCarte again with
            ' the loaded file.
            OuvreMSH(SavePath & ".msh", "", Redessine)
        End If

        ' This redraw runs whether or not the save succeeded, and it also records a snapshot.
        If Redessine Then
            mCarte.ReDraw(Me.Width, Me.Height)
            mCarte.SaveSnapshot()
            P.Invalidate()
        End If

    End Sub
#End Region


#Region "Fonctions RESIDUS ANAMORPHOSE"
    ''' <summary>
    ''' Requires a loaded map and an MMT table with ID, X and Y columns.
    ''' </summary>
    Public Sub OuvreValeursResidusMMT(ByVal Path As String)

        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If

        Dim TableMMT As New MyTable
        TableMMT.Fichier = Path

        'VERIFICATION QUE LES VARIABLES CONTIENNENT X Y ID
        Dim StrValid As String
        TableMMT.IsVarInTab("ID X Y", StrValid)

        If StrValid <> "" Then
            LANGMESSAGES.GetAvertissement("Carte.66")
            Exit Sub
        End If

        Dim PosID As Short = TableMMT.IndiceVar("ID")
        Dim PosY As Short = TableMMT.IndiceVar("Y")
        Dim PosX As Short = TableMMT.IndiceVar("X")

        Dim ID As String
        Dim x, y As Single
        For i As Integer = 1 To TableMMT.N
            Dim Tab() As String = TableMMT.RecupLigneTexte(i)
            ID = Tab(PosID - 1)
            x = Tab(PosX - 1)
            y = Tab(PosY - 1)
        Next i

        TableMMT.CloseTable()

        ' When class intervals exist, they are recomputed from the map's current value vector and
        ' then reapplied. Otherwise the interior, the diagrams, the legend and the final bitmap
        ' are redrawn in that order.
        If mCarte.Intervals.Count > 0 Then
            mCarte.Intervals.ChangeTableau(mCarte.GetVecteurValeur())
            mCarte.AppliquerIntervalles()
        Else
            InitialiseProgressBar(5)
            onDemarreProgress()

            mCarte.RedrawInterieur()
            mCarte.RedrawDiagrammes()
            mCarte.RedrawLegende()
            mCarte.RedrawBMPFinal()

            onFinProgress()
            Me.Invalidate(True)
        End If
    End Sub
#End Region

#Region "Fonction GROUPE/ID MMT"

    ''' <summary>
    ''' Adds to each existing object the group named on its row. Rows whose ID is not in the map are
    ''' ignored.
    ''' </summary>
    Public Sub OuvreGroupeMMT(ByVal Path As String)
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        Dim TableMMT As New MyTable
        TableMMT.Fichier = Path

        'VERIFICATION QUE LES VARIABLES CONTIENNENT ID GROUPE
        Dim StrValid As String
        TableMMT.IsVarInTab("ID GROUPE", StrValid)


        If StrValid <> "" Then
            LANGMESSAGES.GetAvertissement("Carte.69")
            Exit Sub
        End If
        Dim PosID As Short = TableMMT.IndiceVar("ID")
        Dim PosG As Short = TableMMT.IndiceVar("GROUPE")
        Dim Idt, Grp As String
        For i As Integer = 1 To TableMMT.N
            Dim Tab() As String = TableMMT.RecupLigneTexte(i)

            Idt = Tab(PosID - 1)
            Grp = Tab(PosG - 1)

            If mCarte.IDExiste(Idt) Then
                Dim Cpt As MyCarte = mCarte(Idt)
                ' Backticks are turned into apostrophes before both the test and the add, so
                ' "Nord`Est" is stored as "Nord'Est" and is not stored twice.
                If Not Cpt.Groupes.Contains(Grp.Replace("`", "'")) Then
                    Cpt.Groupes.Add(Grp.Replace("`", "'"))
                End If
            End If
        Next i
        TableMMT.CloseTable()
    End Sub

#End Region

#Region "Reinitialisation de la Carte"

    ''' <summary>
    ''' Returns False only when the user cancels the confirmation. Otherwise any current map is
    ''' disposed and replaced by an empty, wired collection, and the data view is closed.
    ''' </summary>
    Public Function ReinitialisationCarte(ByVal msg As Boolean) As Boolean

        If mCarte IsNot Nothing Then
            If msg Then
                If LANGMESSAGES.GetOkCancel("Carte.70") = DialogResult.Cancel Then
                    Return False
                End If
            End If
            mCarte.Dispose()
        End If

        mCarte = New MyCartes

        SetFonctionnement()
        mCarte.SetPictureBox(Me)

        mDC.Close()

        Return True
    End Function

    ''' <summary>
    ''' Resizes the control to the configured frame, then scales the map so that its larger relative
    ''' side fits the configured map area, moves it to the configured origin and centres it.
    ''' </summary>
    Friend Sub AjusteCarteTailleCadre()
        'places l'origine
        mCarte.ReplaceALOrigineSansRedraw()

        Width = Config.Déclarations.CONFIG.CARTE.CadreWidth
        Height = Config.Déclarations.CONFIG.CARTE.CadreHeight

        mCarte.CadreDessin = New Rectangle(0, 0, Me.Width, Me.Height)

        Dim dx, dy As Double

        mCarte.SetSize(Width, Height)

        dx = mCarte.Bounds.Width / Config.Déclarations.CONFIG.CARTE.CarteWidth
        dy = mCarte.Bounds.Height / Config.Déclarations.CONFIG.CARTE.CarteHeight

        ' The scale is 1 over the larger of the two ratios. For bounds of 2000×1000 and a map area
        ' of 800×600, dx is 2.5 and dy is about 1.67, so the scale is 0.4 and the map becomes
        ' 800×400.
        Dim mRapp As Double
        If dx > 1 Or dy > 1 Then
            mRapp = 1 / Math.Max(dx, dy)
        Else
            mRapp = 1 / Math.Max(dx, dy)
        End If
        mCarte.ChangeRapportSansRedraw(mRapp, False, False)

        'Place la carte au point de base
        mCarte.TranslateSansRedraw(Config.Déclarations.CONFIG.CARTE.CarteLeft, Config.Déclarations.CONFIG.CARTE.CarteTop)

        'Centre la Carte au milieu du cadre
        mCarte.TranslateSansRedraw((Config.Déclarations.CONFIG.CARTE.CarteWidth - mCarte.Bounds.Width) / 2, (Config.Déclarations.CONFIG.CARTE.CarteHeight - mCarte.Bounds.Height) / 2)
    End Sub

#End Region

#Region "RasterVierge"

    ''' <summary>
    ''' Starts at the last visited folder. That folder is updated and the configuration saved only
    ''' when the user confirms.
    ''' </summary>
    Public Sub OuvreRepertoireRasterVierge()
        Dim fdg As New FolderBrowserDialog
        fdg.SelectedPath = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited

        Dim dr As DialogResult = fdg.ShowDialog

        If dr = DialogResult.OK Then
            OuvreRepertoireRasterVierge(fdg.SelectedPath)
            Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = fdg.SelectedPath
            Config.Configuration.MyCONFIG.Save()
        End If

    End Sub

    ''' <summary>
    ''' Exits without a message when the folder does not exist or when the user cancels the reset.
    ''' The map extent is then taken from the rasters found in the folder.
    ''' </summary>
    Public Sub OuvreRepertoireRasterVierge(ByVal Path As String)

        If IO.Directory.Exists(Path) = False Then
            Exit Sub
        End If

        If Not ReinitialisationCarte(True) Then Exit Sub

        Dim dir As New IO.DirectoryInfo(Path)

        mCarte.mRasters.IsDrawOnlyIntersect = False
        mCarte.mRasters.Open(Path, mCarte, True, "")
        'FUSION------
        mCarte.OrigineBounds = mCarte.mRasters.GetBounds()
        mCarte.Bounds = mCarte.OrigineBounds
        'FUSION------
        AjusteCarteTailleCadre()
        ' The final bitmap is left out here because the layer order is adjusted below before
        ' RedrawBMPFinal composes it.
        mCarte.ReDrawSansBMPFinal(Width, Height)

        ' Each raster layer found in ListeBMP is moved to a 1-based position that follows
        ' enumeration order. Indice grows for every raster, including those with no list entry.
        Dim Indice As Integer = 1

        Dim Entry As DictionaryEntry

        For Each Entry In mCarte.mRasters

            If mCarte.ListeBMP.Contains(("RASTERS").ToUpper & " " & CStr(Entry.Key).ToUpper) Then
                mCarte.ListeBMP.InsertOrder(Indice, ("RASTERS").ToUpper & " " & CStr(Entry.Key).ToUpper)
            End If

            Indice = Indice + 1

        Next

        mCarte.RedrawBMPFinal()
        P.Invalidate()

    End Sub


#End Region


End Class
