' Connects the map user control to its toolbar bands, mouse and keyboard handlers, cursors and
' menu commands, all of which act on the map model held in mCarte. LoadControle is the setup
' entry: it sets the owner form, can open an OpenStreetMap raster from the saved configuration,
' loads the cursors and then attaches the picture-box handlers. InitialiseBarresOutils fills the
' band collection from two embedded XML resources, and the band events route indexes and arrow
' clicks to mode changes or to short-lived MyZoom objects. Several property commands check mCarte,
' gather affected file IDs into mFileIDs, show a dialog, redraw the changed part, rebuild the
' final bitmap and invalidate P. Trace commands pick the file format for mTracesGPS from the file
' extension.
Imports Selrazo.Utilities.Outils
Imports Selrazo.Config.Fonctions
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Exports
Imports Selrazo.Carte.Formes.Calques
Imports Selrazo.Carte.Formes.Dessin.Fleches
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Carte.Formes.Configuration
Imports Selrazo.Carte.Formes.Zoom
Imports Selrazo.Carte.Formes.Transformations
Imports Selrazo.Carte.Formes.Transformations.Geo
Imports Selrazo.Carte.Couches.Zoom
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config
Imports Selrazo.Carte.Couches.Textes
Imports Selrazo.Carte.Formats.GPX10
Imports Selrazo.Carte.Formes.Dessin.Images
Imports Selrazo.Carte.Formes.Dessin.Rasters
Imports Selrazo.Carte.Formes.Dessin.Titres
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Formes.Dessin.Duplication
Imports Selrazo.Carte.Base.Divers


Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits System.Windows.Forms.UserControl
    Implements Selrazo.Carte.Base.Divers.ICarteControl, IBarreSymboleControl


    Public Property IsLockZoom() As Boolean Implements ICarteControl.IsLockZoom
        Get
            Return mIsLockZoom
        End Get
        Set(ByVal value As Boolean)
            mIsLockZoom = value
        End Set
    End Property
    ''' <summary>
    ''' SetHandlers and RemoveHandlers act on whatever box P holds when they run, so swapping the
    ''' box between the two calls leaves the handlers on the earlier box.
    ''' </summary>
    Public Property Picture() As System.Windows.Forms.PictureBox Implements ICarteControl.Picture
        Get
            Return P
        End Get
        Set(ByVal value As System.Windows.Forms.PictureBox)
            P = value
        End Set
    End Property
    Public Property SelPoint() As System.Drawing.PointF Implements ICarteControl.SelPoint
        Get
            Return mSelPoint
        End Get
        Set(ByVal value As System.Drawing.PointF)
            mSelPoint = value
        End Set
    End Property
    ''' <summary>
    ''' Maps to the size of the control itself, not to the size of the picture box P.
    ''' </summary>
    Public Property SizeControl() As System.Drawing.Size Implements ICarteControl.SizeControl
        Get
            Return Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            Size = value
        End Set
    End Property

    ''' <summary>
    ''' Setting up the toolbars consists only of loading the button bands from the embedded XML.
    ''' </summary>
    Private Sub InitialiseBarresOutils()
        InitBoutonsXML()
    End Sub

    ''' <summary>
    ''' Shows the band, or hides it when it is shown: the toolbar menu entries toggle their band.
    ''' </summary>
    Public Sub AfficherBarreOutils(ByVal B As MySymboleButtonBand)
        B.Visible = Not B.Visible
        BarresChanged()
    End Sub

    ''' <summary>
    ''' Only the first band whose Text equals Titre is toggled, because the loop exits after it. If
    ''' no band has that title, nothing changes and BarresChanged is not called.
    ''' </summary>
    Public Sub AfficherBarreOutils(ByVal Titre As String)
        For i = 0 To mSymbolesButtonBandXml.Count - 1
            If mSymbolesButtonBandXml(i).Text = Titre Then
                AfficherBarreOutils(mSymbolesButtonBandXml(i))
                Exit For
            End If
        Next
    End Sub
    Public Sub ProprietesBarreOutils()
        mSymbolesButtonBandXml.SetProprietes()
    End Sub
    ''' <summary>
    ''' The order matters: first the action definitions (short name, long code and schema), then the
    ''' button sequence that refers to those codes, and only then LoadBarresXML builds the bands
    ''' from both.
    ''' </summary>
    Private Sub InitBoutonsXML()
        Dim xPathDocument As Xml.XPath.XPathDocument
        Dim A As System.Reflection.Assembly

        A = System.Reflection.Assembly.GetExecutingAssembly
        'Nom Court + CodeNom Long et un shema 
        xPathDocument = New Xml.XPath.XPathDocument(A.GetManifestResourceStream("Selrazo.Carte.ActionBouton.xml"))
        mSymbolesButtonBandXml.SetXMLBoutons(xPathDocument)

        'La séquence logique des boutons avec le code long.
        xPathDocument = New Xml.XPath.XPathDocument(A.GetManifestResourceStream("Selrazo.Carte.BarresBouton.xml"))
        mSymbolesButtonBandXml.SetXML(xPathDocument)

        mSymbolesButtonBandXml.LoadBarresXML()
    End Sub

    ''' <summary>
    ''' Every band of Zoom type receives the map zoom factor as a percentage, so a ZoomFactor of 1.5
    ''' sets the slider to 150.
    ''' </summary>
    Public Sub SetZoomPotarValue()
        Dim B As MySymboleButtonBand
        For i = 0 To mSymbolesButtonBandXml.Count - 1
            B = mSymbolesButtonBandXml(i)
            If B.mType = MySymboleButtonBand.TypeBarres.Zoom Then
                B.SetZoomValue(mCarte.ZoomFactor * 100)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Before positioning the slider, this overload replaces the value list of the first button in
    ''' each zoom band with L, so the percentage is placed against the new list of steps.
    ''' </summary>
    Public Sub SetZoomPotarValue(ByVal L As List(Of Double))
        Dim B As MySymboleButtonBand
        For i = 0 To mSymbolesButtonBandXml.Count - 1
            B = mSymbolesButtonBandXml(i)
            If B.mType = MySymboleButtonBand.TypeBarres.Zoom Then
                B(0).mValueArray = L
                B.SetZoomValue(mCarte.ZoomFactor * 100)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps the numeric button index from the XML to a command. Any index not listed here is
    ''' ignored without a message.
    ''' </summary>
    Public Sub SymboleButtonBand_IndexClick(ByVal Index As Integer) Handles mSymbolesButtonBandXml.IndexClick
        Select Case Index
            Case 1
                PassageModeNormal()
            Case 2
                PassageModeMain()
            Case 3
                ZoomFactor()
            Case 4
                PassageModeZoom(ZoomSens.Agrandir)
            Case 5
                PassageModeZoom(ZoomSens.Reduire)
            Case 6
                PassageModeDeplacementPucesCarte()
            Case 17
                GestionArrierePlan()
            Case 20
                Echelle()
            Case 63
                Dim Fenetre As New Global.SELRAZO.Windows.Forms.Library
                Fenetre.ShowDialog()
            Case 64
                Dim Fenetre As New EditeurActionPersonnalisee("")
                Fenetre.ShowDialog()
            ' The journal window opens only when the configured journal file exists; otherwise the
            ' click does nothing.
            Case 65
                Dim f = Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL.mFile
                If System.IO.File.Exists(f) Then
                    Dim mjournal As New Global.SELRAZO.Carte.Formes.Configuration.MyJournal(f)
                    mjournal.ShowDialog()
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Custom actions carry their own code, which is passed to onCompile with both flags set to
    ''' False.
    ''' </summary>
    Public Sub SymboleButtonBand_ActionPersonnalise(ByVal Code As String) Handles mSymbolesButtonBandXml.ActionPersonnalise
        onCompile(Code, False, False)
    End Sub
    ''' <summary>
    ''' A plain click on a movement band switches to hand mode, while on a zoom band it zooms to the
    ''' clicked value. Each MyZoom is created for the single operation and disposed right after it.
    ''' </summary>
    Public Sub SymboleButtonBand_Click(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.Click
        If Sender.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            PassageModeMain()
        ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
            mZoom.ZoomTo(value, True)
            mZoom.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Shifts the view horizontally by a quarter of the map width, so with mWidth = 800 the offset
    ''' is Point(200, 0). Left uses a positive X offset and right the negative one.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickLeft(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickLeft
        If Sender.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
            mZoom.MoveTo(New Point(mCarte.mWidth / 4, 0), True)
            mZoom.Dispose()
        End If
    End Sub
    Public Sub SymboleButtonBand_ClickRight(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickRight
        If Sender.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
            mZoom.MoveTo(New Point(-mCarte.mWidth / 4, 0), True)
            mZoom.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' A movement band shifts vertically by a quarter of the map height (positive Y for up). A zoom
    ''' band zooms to the value exactly as a plain click does.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickUp(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickUp
        If Sender.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
            mZoom.MoveTo(New Point(0, mCarte.mHeight / 4), True)
            mZoom.Dispose()
        ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
            mZoom.ZoomTo(value, True)
            mZoom.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the up case: a negative quarter of the map height for movement, and the same
    ''' zoom-to-value call for a zoom band.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickDown(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickDown
        If Sender.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
            mZoom.MoveTo(New Point(0, -mCarte.mHeight / 4), True)
            mZoom.Dispose()
        ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim mZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
            mZoom.ZoomTo(value, True)
            mZoom.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' IsModule is true exactly when no default map is opened. The steps run in a fixed order: the
    ''' owner is set, the optional default map is opened, the cursors are loaded, the handlers are
    ''' attached, and IsLoad is cleared last.
    ''' </summary>
    Public Sub LoadControle(ByVal AppliForm As System.Windows.Forms.Form, ByVal IsOpenDefaut As Boolean)
        Me.AppliForm = AppliForm
        TCalque.SetOwner(AppliForm)

        IsModule = Not IsOpenDefaut
        Dim IsTemp As Boolean = False
        If IsOpenDefaut AndAlso Not IsTemp Then
            ' The default view comes from the saved map configuration: longitude, latitude, zoom
            ' level and raster type name.
            Dim x1 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1
            Dim y1 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1
            Dim z As Integer
            Dim bType As Couches.Rasters.MyOpenStreetMap.TileTypeEnum
            z = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.zLevel
            ' The raster name is matched to the enum ignoring case; a name that is not a member
            ' makes Enum.Parse throw an ArgumentException.
            bType = [Enum].Parse(GetType(Couches.Rasters.MyOpenStreetMap.TileTypeEnum), Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster, True)
            Me.OuvreOpenStreetMap(z, x1, y1, bType, True)
        End If
        RecuperationCurseurs()
        SetHandlers()
        IsLoad = False
    End Sub

    Private Sub CartesControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' CC must already sit inside a container chain at least two levels deep, because Parent.Parent
    ''' is read without a null check.
    ''' </summary>
    Public Sub AddCalqueControl(ByVal CC As CalqueControl)
        mCalquesControl = CC
        mCalquesControl.SetCarteControl(Me)

        ' mPanelCalque, whose FenetreFlottante event is handled here, is only replaced when CC sits
        ' two levels inside a MyDockFormPanelNew: the Calques tool window may hold it instead.
        If TypeOf Me.mCalquesControl.Parent.Parent Is MyDockFormPanelNew Then
            mPanelCalque = Me.mCalquesControl.Parent.Parent
        End If
    End Sub
    Private Sub mPanelCalque_FenetreFlottante() Handles mPanelCalque.FenetreFlottante
        AfficherCalques()
    End Sub

    ''' <summary>
    ''' The splitter is only stored here, while both controls are given a back reference to this map
    ''' control.
    ''' </summary>
    Public Sub AddProjectionZoomControl(ByVal PC As ProjectionsControl, ByVal ZC As ZoomControl, ByVal SP As MySplitterHorizontal)
        mProjectionsControl = PC
        mZoomControl = ZC
        SplitterCalque = SP

        mProjectionsControl.SetCarteControl(Me)
        mZoomControl.SetCarteControl(Me)
    End Sub
    ''' <summary>
    ''' The IsCCHandled flag makes repeated calls harmless: each handler is subscribed at most once,
    ''' so events do not fire twice.
    ''' </summary>
    Friend Sub SetHandlers() Implements IBarreSymboleControl.SetHandlers
        If IsCCHandled Then
            Return
        End If
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler P.MouseUp, AddressOf P_MouseUp
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P.Paint, AddressOf P_Paint
        AddHandler P.DoubleClick, AddressOf P_DoubleClick
        AddHandler P.MouseWheel, AddressOf P_MouseWheel


        AddHandler Me.KeyUp, AddressOf CartesControl_KeyUp
        AddHandler Me.KeyDown, AddressOf CartesControl_KeyDown


        IsCCHandled = True
    End Sub
    ''' <summary>
    ''' Removes exactly the set attached by SetHandlers, and only if they are attached. Calling
    ''' SetHandlers again afterwards re-subscribes them.
    ''' </summary>
    Friend Sub RemoveHandlers() Implements IBarreSymboleControl.RemoveHandlers
        If IsCCHandled Then
            RemoveHandler P.MouseDown, AddressOf P_MouseDown
            RemoveHandler P.MouseUp, AddressOf P_MouseUp
            RemoveHandler P.MouseMove, AddressOf P_MouseMove
            RemoveHandler P.Paint, AddressOf P_Paint
            RemoveHandler P.DoubleClick, AddressOf P_DoubleClick

            RemoveHandler P.MouseWheel, AddressOf P_MouseWheel

            RemoveHandler Me.KeyUp, AddressOf CartesControl_KeyUp
            RemoveHandler Me.KeyDown, AddressOf CartesControl_KeyDown
            IsCCHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Loads the four custom cursors from embedded resources. Each stream is closed once its cursor
    ''' has been built from it.
    ''' </summary>
    Private Sub RecuperationCurseurs()
        Dim A As System.Reflection.Assembly
        Dim s As System.IO.Stream

        A = System.Reflection.Assembly.GetExecutingAssembly
        s = A.GetManifestResourceStream("Selrazo.Carte.Hand.cur")
        CURHand = New System.Windows.Forms.Cursor(s)
        s.Close()
        s = A.GetManifestResourceStream("Selrazo.Carte.HandGrip.cur")
        CURHandGrip = New System.Windows.Forms.Cursor(s)
        s.Close()

        s = A.GetManifestResourceStream("Selrazo.Carte.ZoomMoins.cur")
        CURZoomMoins = New System.Windows.Forms.Cursor(s)
        s.Close()
        s = A.GetManifestResourceStream("Selrazo.Carte.ZoomPlus.cur")
        CURZoomPlus = New System.Windows.Forms.Cursor(s)
        s.Close()
    End Sub
    ''' <summary>
    ''' Exactly one of the three map flags ends up true: Complet sets mIsComplet, Evaluation sets
    ''' mIsEvaluation, and any other access level sets mIsExpire. Without a map nothing is set.
    ''' </summary>
    Public Sub SetFonctionnement()
        If mCarte Is Nothing Then Return

        If Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Complet Then
            mCarte.mIsComplet = True
            mCarte.mIsExpire = False
            mCarte.mIsEvaluation = False
        ElseIf Déclarations.AccesModuleGPS = Déclarations.TypeAcces.Evaluation Then
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = True
            mCarte.mIsExpire = False
        Else
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = False
            mCarte.mIsExpire = True
        End If
    End Sub
    ''' <summary>
    ''' The control works on the map returned by C.Clone and takes that map's pixel size. It binds
    ''' the map to this control before redrawing at that size, then repaints.
    ''' </summary>
    Public Sub SetCarte(ByVal C As Base.MyCartes)
        mCarte = C.Clone
        Me.Height = mCarte.mHeight
        Me.Width = mCarte.mWidth
        mCarte.SetPictureBox(Me)
        mCarte.ReDraw(Me.Width, Me.Height)
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' With CheckComplet set, any level other than Complet shows the licence message and returns
    ''' True. Without it, Complet and Evaluation both pass, and only other levels return True. For
    ''' example, Evaluation returns True when CheckComplet is set and False otherwise.
    ''' </summary>
    Friend Function IsExpire(ByVal CheckComplet As Boolean) As Boolean
        If CheckComplet And Déclarations.AccesModuleGPS <> Déclarations.TypeAcces.Complet Then
            MyLicenceGPSProvider.SendMessageLicence(CheckComplet, Déclarations.AccesModuleGPS)
            Return True
        ElseIf Déclarations.AccesModuleGPS <> Déclarations.TypeAcces.Complet And Déclarations.AccesModuleGPS <> Déclarations.TypeAcces.Evaluation Then
            MyLicenceGPSProvider.SendMessageLicence(CheckComplet, Déclarations.AccesModuleGPS)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Implements the interface member privately by forwarding to the Friend IsExpire, so both
    ''' paths share one rule.
    ''' </summary>
    Private Function IsExpire1(ByVal CheckComplet As Boolean) As Boolean Implements Base.Divers.ICarteControl.IsExpire
        Return IsExpire(CheckComplet)
    End Function
    ''' <summary>
    ''' Declared without a return type, these Functions return Nothing, and their callers use them
    ''' as procedures.
    ''' </summary>
    Public Function AfficherMasquerCalques()
        If mCarte Is Nothing Then Exit Function
        AfficherCalques()
    End Function
    Public Function GestionArrierePlan()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64") : Exit Function
        End If
        ' Stops when SetCadreBackGround returns False, which leaves the map and the progress bar
        ' untouched.
        If mCarte.mBackGround.SetCadreBackGround = False Then Exit Function

        ' The progress bar is sized for two steps, matching the two redraws below: the background
        ' frame first, then the final bitmap built on top of it.
        mCarte.onInitialiseProgressBar(2)
        mCarte.onDemarreProgress()

        mCarte.RedrawCadreAP()
        mCarte.RedrawBMPFinal()

        mCarte.onFinProgress()

        P.Invalidate()
    End Function
    ''' <summary>
    ''' The old anchor is kept so that, if the arrow moves away from a docked block, that block is
    ''' redrawn to fill the slot it left. A floating arrow leaves no block behind, so that redraw is
    ''' skipped.
    ''' </summary>
    Public Function GestionFlecheNord()
        Dim OldAncre As AncreEnum
        If mCarte Is Nothing Then Exit Function
        OldAncre = mCarte.mFlecheNord.Ancre
        If mCarte.mFlecheNord.SetProprietes(mCarte) Then
            If OldAncre <> mCarte.mFlecheNord.Ancre And OldAncre <> AncreEnum.Flottant Then
                mCarte.mDockManager.RedrawByBlock(OldAncre)
            End If
            mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Function
    Public Function Echelle()
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64") : Exit Function
        End If
        Dim DefEchelle As DefEchelle
        Dim OldAncre As AncreEnum
        ' Clearing first means the union below holds only the file IDs under the current scale bar
        ' bounds.
        mCarte.mFileIDs.Clear()
        mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mEchelle.GetBounds))
        DefEchelle = New DefEchelle(mCarte)
        If DefEchelle.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            OldAncre = mCarte.mEchelle.Ancre
            ' The dialog edits its own scale object, whose properties are copied back only when
            ' the user confirms with OK.
            mCarte.mEchelle.GetProprietesFrom(DefEchelle.mEchelle) 'Récupère au bon mZoom ou bon mGeo
            If OldAncre <> mCarte.mEchelle.Ancre And OldAncre <> AncreEnum.Flottant Then
                mCarte.mDockManager.RedrawByBlock(OldAncre)
            End If
            mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle) 'Redraw the new Bounds + changing resolution
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
        ' The dialog is closed and mFileIDs cleared on both paths, OK or cancelled, so no IDs
        ' carry over to the next command.
        DefEchelle.Close()
        mCarte.mFileIDs.Clear()
    End Function

    Public Function Titres() As Boolean Implements Base.Divers.ICarteControl.Titres
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64") : Exit Function
        End If

        Dim mTitre As MyTitre2
        Dim mDessinTitres As DessinTitres
        mCarte.mFileIDs.Clear()
        ' IDs are collected for every title's bounds before editing. After OK the new bounds are
        ' added too, so the set covers both the areas the titles left and the ones they now occupy
        ' before the partial redraw.
        For i = 0 To mCarte.Titres.Count - 1
            mTitre = mCarte.Titres(i)
            mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTitre.GetBounds))
        Next
        mDessinTitres = New DessinTitres(mCarte.Titres)
        If mDessinTitres.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The dialog is hidden before the clone is taken and the map redrawn.
            mDessinTitres.Visible = False
            mCarte.Titres = mDessinTitres.mTitres.Clone
            For i = 0 To mCarte.Titres.Count - 1
                mTitre = mCarte.Titres(i)
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTitre.GetBounds))
            Next
            mCarte.RedrawTitres()
            mCarte.RedrawBMPFinalPartiel()
            Invalidate(True)
        End If
        mCarte.mFileIDs.Clear()
        mDessinTitres.Close()
    End Function

    Public Sub DefinirCoordonnees()
        If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Sub
        ' Unlike the modal dialogs above, the coordinate window is shown modeless with the
        ' application form passed in, so this method returns at once.
        Dim DessinCoordonnees As New DessinCoordonnees(AppliForm, Me)
        DessinCoordonnees.Show()
    End Sub
    Public Function DessinEncarts()
        If mCarte Is Nothing Then Exit Function
        Dim FormEncarts As New DessinEncarts(AppliForm, mCarte.mEncart)
        FormEncarts.Show()
    End Function

    ''' <summary>
    ''' The raster window is kept in the DRasters field, while the other modeless windows here are
    ''' held only in local variables.
    ''' </summary>
    Public Sub GestionRasters()
        If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Sub
        DRasters = New DessinRasters(AppliForm, Me)
        DRasters.Show()
    End Sub

    Public Sub GeoReferencerImage()
        If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Sub
        Dim FormGeoRef = New DessinImagesRasters(AppliForm, Me)
        FormGeoRef.Show()
    End Sub

    ''' <summary>
    ''' The symbol windows do not need a map, so there is no mCarte check here.
    ''' </summary>
    Public Function GestionSymbol()

        Dim FormSymboles As New Utilities.Formes.Proprietes.SymboleProprietes
        FormSymboles.ShowDialog()
    End Function

    Public Function GestionBibliothequeSymbol()
        Dim FormBibliotheque As New Utilities.Formes.Proprietes.SymbolesBibliotheque
        FormBibliotheque.ShowDialog()
    End Function


    ''' <summary>
    ''' Saves the currently selected trace and warns instead when no trace is selected.
    ''' </summary>
    Public Sub SaveTrace() Implements Base.Divers.ICarteControl.SaveTrace
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.34")
            Exit Sub
        End If
        SaveTrace(mSelectedTrace)
    End Sub
    ''' <summary>
    ''' The extension is compared in lower case: ".GPX" saves as GPX and ".mgp" as MGP. Any other
    ''' extension closes the dialog without writing a file.
    ''' </summary>
    Public Sub SaveTrace(ByVal Tr As MyTraceGPS) Implements Base.Divers.ICarteControl.SaveTrace
        Dim SaveFile As New SaveFile
        SaveFile.Filter = LANGMESSAGES.GetStringByNumber("Filtre.3")
        If SaveFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If SaveFile.FileName.ToLower.EndsWith(".gpx") Then
                MyMGP.SaveAs(SaveFile.FileName, Tr, MyMGP.TypeFichier.GPX)
            ElseIf SaveFile.FileName.ToLower.EndsWith(".mgp") Then
                MyMGP.SaveAs(SaveFile.FileName, Tr, MyMGP.TypeFichier.MGP)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Writes the whole trace collection to one file, with the same extension rules as the
    ''' single-trace save.
    ''' </summary>
    Public Sub SaveTraces() Implements Base.Divers.ICarteControl.SaveTraces
        Dim SaveFile As New SaveFile
        SaveFile.Filter = LANGMESSAGES.GetStringByNumber("Filtre.3")
        If SaveFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If SaveFile.FileName.ToLower.EndsWith(".gpx") Then
                mCarte.mTracesGPS.SaveAs(SaveFile.FileName, MyMGP.TypeFichier.GPX)
            ElseIf SaveFile.FileName.ToLower.EndsWith(".mgp") Then
                mCarte.mTracesGPS.SaveAs(SaveFile.FileName, MyMGP.TypeFichier.MGP)
            End If
        End If
    End Sub

    Public Sub OuvreGPX() Implements Base.Divers.ICarteControl.OuvreGPX
        OuvreGPX(True)
    End Sub
    ''' <summary>
    ''' The overloads form a chain: no argument means Redraw = True, this one asks for a path, and
    ''' the path overload does the loading.
    ''' </summary>
    Public Sub OuvreGPX(ByVal Redraw As Boolean) Implements Base.Divers.ICarteControl.OuvreGPX
        Dim OpenFile As New OpenFile
        OpenFile.Filter = LANGMESSAGES.GetStringByNumber("Filtre.4")
        If OpenFile.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            OuvreGPX(OpenFile.FileName, Redraw)
        End If
    End Sub
    ''' <summary>
    ''' m holds the trace count before loading, so a rise in Count shows that the file added traces.
    ''' An unrecognised extension loads nothing and leaves the view as it was.
    ''' </summary>
    Public Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean) Implements Base.Divers.ICarteControl.OuvreGPX
        Dim m As Integer
        m = mCarte.mTracesGPS.Count
        If Path.ToLower.EndsWith(".fitlog") Then
            mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.FITLOG)
        ElseIf Path.ToLower.EndsWith(".gpx") Then
            mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.GPX)
        ElseIf Path.ToLower.EndsWith(".tcx") Then
            mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.TCX)
        ElseIf Path.ToLower.EndsWith(".mgp") Then
            mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.MGP)
        End If

        ' Only the last trace is redrawn and selected. With 3 traces before and 1 added, Count is
        ' 4 and index 3 is redrawn; if a file adds several traces, the earlier ones are not
        ' redrawn here.
        If m < mCarte.mTracesGPS.Count And Redraw Then
            mCarte.mTracesGPS(mCarte.mTracesGPS.Count - 1).Redraw(False) 'Redraw the new
            mCarte.RedrawBMPFinal()
            SelectedTrace = mCarte.mTracesGPS(mCarte.mTracesGPS.Count - 1)
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' The path is handed unchanged to OuvreXML.
    ''' </summary>
    Public Sub OuvreMIC(ByVal Path As String)
        OuvreXML(Path)
    End Sub
    ''' <summary>
    ''' Converts the picture's top-left (0,0) and bottom-right (Width, Height) pixels to map
    ''' coordinates, then reprojects both from the map projection to projection 1000 set to
    ''' longitude/latitude, so the result describes the visible area.
    ''' </summary>
    Public Function GetLongLatBounds() As MyRectangleF
        Dim T, t2 As MyTriPoint
        Dim projLang As IProjection

        T = mCarte.GetReelCoordonneesFromPTPBox(0, 0)
        t2 = mCarte.GetReelCoordonneesFromPTPBox(P.Width, P.Height)
        projLang = Projections.ProjByID(1000)
        projLang.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        T = T.GetTransfromProjection(mCarte.mProjection, projLang)
        t2 = t2.GetTransfromProjection(mCarte.mProjection, projLang)

        Return New MyRectangleF(T, t2)
    End Function
    ''' <summary>
    ''' The new trace gets a free temporary .mgp file and its parent collection before editing. The
    ''' editor starts from the visible area and the first active raster's tile type.
    ''' </summary>
    Public Sub CreerTrace()
        Dim TraceGPS As New MyTraceGPS, EditTrace As EditTraceGPS
        TraceGPS.mFileGPX = GetFreeFile("TEMP", "_trace", ".mgp")
        TraceGPS.oParent = mCarte.mTracesGPS
        EditTrace = New EditTraceGPS(TraceGPS)
        EditTrace.DefaultOrigineBounds = GetLongLatBounds()
        EditTrace.mTileType = mCarte.mOpenRaster.GetFirstActiveRaster.mTileType
        If EditTrace.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The raster type chosen in the editor is activated before the edited clone is added,
            ' redrawn and composited into the final bitmap.
            ActiveOpenStreetMap(EditTrace.mTileType)
            TraceGPS = EditTrace.mTrace.Clone
            mCarte.mTracesGPS.Add(TraceGPS, False, True)
            TraceGPS.Redraw(False)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The selected trace's map bounds are enlarged before the zoom, and the map must exist as well
    ''' as a selection. ZoomTrace does the same for a given trace with no checks.
    ''' </summary>
    Public Sub ZoomSelectedTrace() Implements Base.Divers.ICarteControl.ZoomSelectedTrace
        If mCarte Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.64") : Exit Sub
        End If
        If mSelectedTrace Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.34") : Exit Sub
        End If

        Dim T As MyRectangleF
        T = mSelectedTrace.GetCarteBounds
        T.Inflate(1.05) 'Pour avoir un effet marge devant le cadre Carte
        Dim MyZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
        MyZoom.ZoomToPBox(T.ToRectangleF, True, False)
        MyZoom.Dispose()
    End Sub
    Public Sub ZoomTrace(ByVal T As MyTraceGPS)
        Dim R As MyRectangleF
        R = T.GetCarteBounds
        R.Inflate(1.05) 'Pour avoir un effet marge devant le cadre Carte
        Dim MyZoom As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
        MyZoom.ZoomToPBox(R.ToRectangleF, True, False)
        MyZoom.Dispose()
    End Sub

    ''' <summary>
    ''' The traces window opens modally, starting from the long/lat bounds of the current view.
    ''' </summary>
    Public Sub DessinTraces()
        If mCarte Is Nothing Then LANGMESSAGES.GetAvertissement("Carte.64") : Exit Sub
        Dim DessinTraces As New DessinTraces(Me)
        DessinTraces.DefaultOrigineBounds = GetLongLatBounds()
        DessinTraces.ShowDialog()
    End Sub

End Class
End Namespace
