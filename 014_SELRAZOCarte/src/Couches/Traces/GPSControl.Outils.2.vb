' Links a map display control to its surrounding interface: toolbars built from embedded XML, side
' panels, mouse and keyboard handlers, and the dialogs that edit map elements and GPS traces.
' Toolbar events arrive through the button band's handlers. Those handlers either switch
' interaction mode or pan and zoom through a short-lived MyZoom object. Almost every map operation
' works on mCarte and stops early when no map is loaded. Edits usually end with a partial redraw,
' RedrawBMPFinal or RedrawBMPFinalPartiel, and then P.Invalidate so the picture box repaints from
' the rebuilt bitmap. LoadControle, or SetCarte and the Add*Control methods, must run before the
' mouse handlers and editing methods have a box and a map to act on.
Imports System.Windows.Forms
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Formes.Dessin.Traces
Imports SELRAZO.Carte.Formats.Externes
Imports SELRAZO.Carte.Formes.Zoom
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Carte.Formes.Dessin.Rasters
Imports SELRAZO.Carte.Formes.Dessin.Images
Imports SELRAZO.Carte.Formes.Dessin.Titres
Imports SELRAZO.Carte.Formes.Dessin.Duplication
Imports SELRAZO.Carte.Formes.Configuration
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Config.Index
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Carte.Formats.Internes
Imports SELRAZO.Utilities.Formes.Proprietes
Imports SELRAZO.Carte.HugeImg
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Windows.Forms.Librairies

Namespace Couches.Traces
    Partial Public Class GPSControl
        Inherits UserControl
        Implements ICarteControl

        Public WriteOnly Property IsLockProgress() As Boolean
            Set(ByVal value As Boolean)
                ' Only stored here; nothing in this file reads the flag back.
                mIsLockProgress = value
            End Set
        End Property

        Public Property IsLockZoom() As Boolean
            Get
                Return mIsLockZoom
            End Get
            Set(ByVal value As Boolean)
                mIsLockZoom = value
            End Set
        End Property

        ''' <summary>
        ''' The box exposed here is the one SetHandlers and RemoveHandlers subscribe to. They act on
        ''' whatever P holds when they are called, so swapping the box changes which control later
        ''' add or remove calls touch.
        ''' </summary>
        Public Property Picture() As PictureBox
            Get
                Return P
            End Get
            Set(ByVal value As PictureBox)
                P = value
            End Set
        End Property

        Public Property SelPoint() As PointF
            Get
                Return mSelPoint
            End Get
            Set(ByVal value As PointF)
                mSelPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the control's own Size; no separate field is kept.
        ''' </summary>
        Public Property SizeControl() As Size
            Get
                Return Me.Size
            End Get
            Set(ByVal value As Size)
                Me.Size = value
            End Set
        End Property

#Region "Gestion Barres de Boutons"

        ''' <summary>
        ''' Toolbar setup is entirely data-driven from the embedded XML resources loaded by
        ''' InitBoutonsXML.
        ''' </summary>
        Private Sub InitialiseBarresOutils()
            'ICI gestyion symboles
            InitBoutonsXML()
        End Sub

        ''' <summary>
        ''' Finds the first band whose Text exactly equals Titre, with case counting, and passes the
        ''' band object to the other overload. If no band matches, the call does nothing.
        ''' </summary>
        Public Sub AfficherBarreOutils(ByVal Titre As String)
            For I As Integer = 0 To mSymbolesButtonBandXml.Count - 1
                If mSymbolesButtonBandXml(I).Text = Titre Then
                    AfficherBarreOutils(mSymbolesButtonBandXml(I))
                    Exit Sub
                End If
            Next
        End Sub

        Public Sub ProprietesBarreOutils()
            ' Delegates to the band collection, which handles any properties dialog and its result
            ' itself.
            mSymbolesButtonBandXml.SetProprietes()
        End Sub

        ''' <summary>
        ''' Two embedded XML resources are read in a fixed order. The button actions document goes
        ''' to SetXMLBoutons first, then the bar layout document goes to SetXML. LoadBarresXML is
        ''' called only after both have been supplied.
        ''' </summary>
        Private Sub InitBoutonsXML()
            Dim AssemblySELRAZO As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim xmlDoc As System.Xml.XPath.XPathDocument
            xmlDoc = New System.Xml.XPath.XPathDocument(AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.ActionBouton.xml"))
            mSymbolesButtonBandXml.SetXMLBoutons(xmlDoc)
            xmlDoc = New System.Xml.XPath.XPathDocument(AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.BarresBouton.xml"))

            mSymbolesButtonBandXml.SetXML(xmlDoc)
            mSymbolesButtonBandXml.LoadBarresXML()
        End Sub

        ''' <summary>
        ''' Syncs every zoom-slider band with the map's current zoom, expressed as a percentage. For
        ''' example, a ZoomFactor of 1.5 is sent as 150.
        ''' </summary>
        Public Sub SetZoomPotarValue()

            For I As Integer = 0 To mSymbolesButtonBandXml.Count - 1
                With mSymbolesButtonBandXml(I)
                    If .mType = MySymboleButtonBand.TypeBarres.PotarZoom Then

                        .SetZoomValue(mCarte.ZoomFactor * 100)
                    End If
                End With
            Next

        End Sub

        ''' <summary>
        ''' Same sync as above, but first replaces the value list of each zoom band's first item
        ''' with L, so the slider's steps come from the caller.
        ''' </summary>
        Public Sub SetZoomPotarValue(ByVal L As List(Of Double))

            For I As Integer = 0 To mSymbolesButtonBandXml.Count - 1
                With mSymbolesButtonBandXml(I)
                    If .mType = MySymboleButtonBand.TypeBarres.PotarZoom Then
                        .Item(0).mValueArray = L
                        .SetZoomValue(mCarte.ZoomFactor * 100)
                    End If
                End With
            Next

        End Sub

        ''' <summary>
        ''' Maps toolbar button indices to actions: 1 normal mode, 2 hand (pan) mode, 3 zoom factor,
        ''' 4 and 5 zoom in and zoom out modes, 6 moving map markers, 17 background, 20 scale bar,
        ''' 63 library, 64 custom action editor, 65 journal viewer. Any other index is ignored.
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
                    ' Brackets are needed because LIB is used here as a variable name.
                    Dim [LIB] As New Library
                    [LIB].ShowDialog()
                Case 64
                    'Macro
                    Dim frm As New EditeurActionPersonnalisee("")
                    frm.ShowDialog()
                Case 65
                    Dim F As String = Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL.mFile
                    ' The journal viewer opens only if the configured log file exists; otherwise
                    ' the click does nothing and shows no message.
                    If IO.File.Exists(F) Then
                        Dim frm As New MyJournal(F)
                        frm.ShowDialog()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Custom action code from an XML button is passed straight to onCompile, with both options
        ''' off.
        ''' </summary>
        Public Sub SymboleButtonBand_ActionPersonnalise(ByVal Code As String) Handles mSymbolesButtonBandXml.ActionPersonnalise
            onCompile(Code, False, False)
        End Sub


        ''' <summary>
        ''' On the sample slider, a click only switches to hand mode. On the zoom slider, it zooms
        ''' to the slider value through a throwaway MyZoom that is disposed right away.
        ''' </summary>
        Public Sub SymboleButtonBand_Click(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.Click
            If Sender.mType = MySymboleButtonBand.TypeBarres.PotarSample Then
                PassageModeMain()

            ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.PotarZoom Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Pans by a quarter of the map width. Left adds W/4 to X, and ClickRight below subtracts
        ''' it. For example, width 800 moves 200 pixels. The division gives a fraction that Point
        ''' rounds to an integer, so width 802 gives 200.5, which rounds to even as 200.
        ''' </summary>
        Public Sub SymboleButtonBand_ClickLeft(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickLeft
            If Sender.mType = MySymboleButtonBand.TypeBarres.PotarSample Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(mCarte.mWidth / 4, 0), True)
                Z.Dispose()
            End If
        End Sub

        Public Sub SymboleButtonBand_ClickRight(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickRight
            If Sender.mType = MySymboleButtonBand.TypeBarres.PotarSample Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(-mCarte.mWidth / 4, 0), True)
                Z.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Up and down shift by a quarter of the map height with the same sign pattern (+H/4 for
        ''' up, -H/4 for down). On a zoom slider, both arrows simply zoom to the value the band
        ''' reports.
        ''' </summary>
        Public Sub SymboleButtonBand_ClickUp(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickUp
            If Sender.mType = MySymboleButtonBand.TypeBarres.PotarSample Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(0, mCarte.mHeight / 4), True)
                Z.Dispose()

            ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.PotarZoom Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()
            End If
        End Sub
        Public Sub SymboleButtonBand_ClickDown(ByVal Sender As MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickDown
            If Sender.mType = MySymboleButtonBand.TypeBarres.PotarSample Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(0, -mCarte.mHeight / 4), True)
                Z.Dispose()

            ElseIf Sender.mType = MySymboleButtonBand.TypeBarres.PotarZoom Then
                Dim Z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()
            End If
        End Sub

#End Region

        ''' <summary>
        ''' IsModule is set to the opposite of IsOpenDefaut. Only when the default map is requested
        ''' does it open the map tiles over the configured longitude and latitude box. Cursors and
        ''' handlers are set up in either case, and IsLoad is cleared last.
        ''' </summary>
        Public Sub LoadControle(ByVal AppliForm As Form, ByVal IsOpenDefaut As Boolean)
            'On écrase le précédent
            Me.AppliForm = AppliForm
            TCalque.SetOwner(AppliForm)
            IsModule = Not IsOpenDefaut
            ' This flag is never set to True here, so the second half of the condition below is
            ' always met.
            Dim restorelayout As Boolean = False


            If IsOpenDefaut AndAlso Not restorelayout Then
                'V 3.1.0 
                Dim Lon1 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1
                Dim Lon2 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon2
                Dim Lat1 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1
                Dim Lat2 As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat2
                ' The configured tile type name is parsed with case ignored. Enum.Parse throws if
                ' the stored text is not a member of TileTypeEnum.
                Dim OSMOpen As MyOpenStreetMap.TileTypeEnum = System.Enum.Parse(GetType(MyOpenStreetMap.TileTypeEnum), Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster, True)
                OuvreOpenStreetMap(Lon1, Lat1, Lon2, Lat2, OSMOpen, True)
            End If



            RecuperationCurseurs()
            SetHandlers()
            IsLoad = False
        End Sub

        Private Sub CartesControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub

        ''' <summary>
        ''' The panel hosting the layer control is taken as its parent's parent. Its
        ''' FenetreFlottante event is handled just below.
        ''' </summary>
        Sub AddCalqueControl(ByVal CC As CalqueControl)
            mCalquesControl = CC
            mCalquesControl.SetCarteControl(Me)
            mPanelCalque = mCalquesControl.Parent.Parent
        End Sub

        Private Sub mPanelCalque_FenetreFlottante() Handles mPanelCalque.FenetreFlottante
            AfficherCalques()
        End Sub
        ''' <summary>
        ''' Stores the projection and zoom panels and the splitter, then gives both panels a
        ''' reference back to this control.
        ''' </summary>
        Sub AddProjectionZoomControl(ByVal PC As ProjectionsControl, _
                                     ByVal ZC As ZoomControl,
                                     ByVal SP As MySplitterHorizontal)
            mProjectionsControl = PC
            mZoomControl = ZC
            SplitterCalque = SP
            mProjectionsControl.SetCarteControl(Me)
            mZoomControl.SetCarteControl(Me)

        End Sub
        ''' <summary>
        ''' IsCCHandled guards against subscribing twice. Each AddHandler adds another subscription,
        ''' so a second unguarded call would fire every mouse, paint and key handler twice.
        ''' </summary>
        Friend Sub SetHandlers() Implements IBarreSymboleControl.SetHandlers
            If Not IsCCHandled Then
                AddHandler P.MouseDown, AddressOf P_MouseDown
                AddHandler P.MouseUp, AddressOf P_MouseUp
                AddHandler P.MouseMove, AddressOf P_MouseMove
                AddHandler P.Paint, AddressOf P_Paint
                AddHandler P.DoubleClick, AddressOf P_DoubleClick
                AddHandler P.MouseWheel, AddressOf P_MouseWheel
                AddHandler Me.KeyUp, AddressOf CartesControl_KeyUp
                AddHandler Me.KeyDown, AddressOf CartesControl_KeyDown
                IsCCHandled = True
            End If
        End Sub

        ''' <summary>
        ''' Mirrors SetHandlers and clears the flag, so a later SetHandlers can attach again.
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
        ''' Builds the four custom cursors from embedded cursor resources. Each stream is closed as
        ''' soon as its Cursor has been created from it.
        ''' </summary>
        Private Sub RecuperationCurseurs()
            Dim AssemblySELRAZO As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim MyStream As IO.Stream
            MyStream = AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.Hand.cur")
            CURHand = New Cursor(MyStream)
            MyStream.Close()
            MyStream = AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.HandGrip.cur")
            CURHandGrip = New Cursor(MyStream)
            MyStream.Close()
            MyStream = AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.ZoomMoins.cur")
            CURZoomMoins = New Cursor(MyStream)
            MyStream.Close()
            MyStream = AssemblySELRAZO.GetManifestResourceStream("SELRAZO.Carte.ZoomPlus.cur")
            CURZoomPlus = New Cursor(MyStream)
            MyStream.Close()
        End Sub


        ''' <summary>
        ''' Sets exactly one of the map's three licence flags from the GPS module access level.
        ''' Complete access sets mIsComplet, evaluation sets mIsEvaluation, and any other level sets
        ''' mIsExpire. Without a map it does nothing.
        ''' </summary>
        Public Sub SetFonctionnement()
            If mCarte Is Nothing Then Exit Sub
            If SELRAZO.Config.Déclarations.AccesModuleGPS = SELRAZO.Config.Déclarations.TypeAcces.Complet Then
                mCarte.mIsComplet = True
                mCarte.mIsExpire = False
                mCarte.mIsEvaluation = False

            ElseIf SELRAZO.Config.Déclarations.AccesModuleGPS = SELRAZO.Config.Déclarations.TypeAcces.Evaluation Then
                mCarte.mIsComplet = False
                mCarte.mIsEvaluation = True
                mCarte.mIsExpire = False
            Else
                mCarte.mIsComplet = False
                mCarte.mIsEvaluation = False
                mCarte.mIsExpire = True
            End If
        End Sub

        'Juste pour recuperer le proprietes et leure evenements carte 
        Sub SetCarte(ByVal C As Base.MyCartes)
            ' The control keeps the result of C.Clone, resizes itself to the map's dimensions, and
            ' then redraws at that size. The Width and Height passed to ReDraw are the values just
            ' assigned.
            mCarte = C.Clone

            'Meme taille que la carte
            Me.Height = mCarte.mHeight
            Me.Width = mCarte.mWidth


            'MANTIS 85 
            mCarte.SetPictureBox(Me)

            mCarte.ReDraw(Width, Height)

            P.Invalidate()

        End Sub

        'Manipulations diverses
        Friend Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements ICarteControl.IsExpire


            ' Returns True, after the licence message, when CheckComplet is set and access is not
            ' complete. Otherwise it returns True only when access is neither complete nor
            ' evaluation. For example, evaluation access gives False with CheckComplet off and
            ' True with it on.
            If CheckComplet And Not SELRAZO.Config.Déclarations.AccesModuleGPS = SELRAZO.Config.Déclarations.TypeAcces.Complet Then
                MyLicenceGPSProvider.SendMessageLicence(CheckComplet, SELRAZO.Config.Déclarations.AccesModuleGPS)
                Return True
            End If

            If Not (SELRAZO.Config.Déclarations.AccesModuleGPS = SELRAZO.Config.Déclarations.TypeAcces.Complet Or SELRAZO.Config.Déclarations.AccesModuleGPS = SELRAZO.Config.Déclarations.TypeAcces.Evaluation) Then
                MyLicenceGPSProvider.SendMessageLicence(CheckComplet, SELRAZO.Config.Déclarations.AccesModuleGPS)
                Return True
            End If

            Return False
        End Function

        Public Function AfficherMasquerCalques()
            If mCarte Is Nothing Then Exit Function
            AfficherCalques()

        End Function

        ''' <summary>
        ''' After a confirmed background change, the frame and then the final bitmap are redrawn
        ''' between the progress start and end calls. The progress bar is initialised with a count
        ''' of 2 before those two redraws.
        ''' </summary>
        Public Function GestionArrierePlan()
            If mCarte Is Nothing Then
                MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler l'arrière plan et les images de fond.", MsgBoxStyle.Exclamation, "Avertissement")
            ElseIf mCarte.mBackGround.SetCadreBackGround Then
                mCarte.onInitialiseProgressBar(2)
                mCarte.onDemarreProgress()
                mCarte.RedrawCadreAP()
                mCarte.RedrawBMPFinal()
                mCarte.onFinProgress()
                P.Invalidate()
            End If
        End Function

        Public Function GestionFlecheNord()
            If mCarte IsNot Nothing Then
                ' The anchor is captured before the dialog. If it changes and the old one was
                ' docked rather than floating, the old dock block is redrawn so the arrow's former
                ' spot is repainted. The arrow is then redrawn at its new position.
                Dim LastAncre As AncreEnum = mCarte.mFlecheNord.Ancre
                If mCarte.mFlecheNord.SetProprietes(mCarte) Then
                    If LastAncre <> mCarte.mFlecheNord.Ancre And LastAncre <> AncreEnum.Flottant Then
                        mCarte.mDockManager.RedrawByBlock(LastAncre)
                    End If
                    mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)

                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            End If
        End Function

        Public Function Echelle()

            If mCarte Is Nothing Then
                MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler l'échelle.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Function
            End If

            ' mFileIDs is filled with the IDs covering the scale bar's current bounds before the
            ' dialog opens, and is cleared again after it closes, whatever the result.
            mCarte.mFileIDs.Clear()
            mCarte.mFileIDs = mCarte.mFileIDs.Union(Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mCarte.mEchelle.GetBounds))

            Dim FormEchelle As New DefEchelle(mCarte)
            If FormEchelle.ShowDialog = DialogResult.OK Then
                Dim LastAncre As AncreEnum = mCarte.mEchelle.Ancre
                ' Properties are copied from the dialog's own scale object into the map's. Anchor
                ' changes are handled the same way as for the north arrow.
                mCarte.mEchelle.GetProprietesFrom(FormEchelle.mEchelle)
                If LastAncre <> mCarte.mEchelle.Ancre And LastAncre <> AncreEnum.Flottant Then
                    mCarte.mDockManager.RedrawByBlock(LastAncre)
                End If
                mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)

                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
            FormEchelle.Close()
            mCarte.mFileIDs.Clear()

        End Function

        Public Function Titres() As Boolean Implements ICarteControl.Titres

            If mCarte Is Nothing Then


                MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de manipuler des titres.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Function
            End If

            ' Collects the file IDs under every title's current bounds. After a confirmed edit,
            ' the IDs for the new bounds are added to the same set, so it covers the areas titles
            ' occupied both before and after editing. RedrawBMPFinalPartiel then runs.
            mCarte.mFileIDs.Clear()
            For I As Integer = 0 To mCarte.Titres.Count - 1
                Dim T As MyTitre2 = mCarte.Titres(I)
                mCarte.mFileIDs = mCarte.mFileIDs.Union(Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, T.GetBounds))
            Next


            Dim FT As New DessinTitres(mCarte.Titres)
            If FT.ShowDialog() = DialogResult.OK Then
                ' The dialog is hidden before the redraw work and closed only at the end.
                FT.Visible = False
                ' The map's titles are replaced by the result of Clone on the dialog's collection.
                mCarte.Titres = CType(FT.mTitres.Clone, MyTitre2s)
                For I As Integer = 0 To mCarte.Titres.Count - 1
                    Dim T As MyTitre2 = mCarte.Titres(I)
                    mCarte.mFileIDs = mCarte.mFileIDs.Union(Base.Divers.MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, T.GetBounds))
                Next
                mCarte.RedrawTitres()
                mCarte.RedrawBMPFinalPartiel()
                ' Passing True invalidates child controls too, not only this control's own
                ' surface.
                Me.Invalidate(True)
            End If
            mCarte.mFileIDs.Clear()
            FT.Close()
        End Function

        Public Sub DefinirCoordonnees()

            If mCarte Is Nothing Then
                MsgBox("Vous devez d'abord ouvrir une carte ou importer un fond de carte avant de définir des coordonnées.", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            End If
            ' Opened modeless with the application form as owner, so the user can keep working on
            ' the map.
            Dim DC As New DessinCoordonnees(AppliForm, Me)
            DC.Show()
        End Sub


        Public Function DessinEncarts()
            ' Unlike the other editors, this returns silently when no map is loaded.
            If mCarte Is Nothing Then Exit Function

            'V 3.1.0 
            Dim DE As New DessinEncarts(AppliForm, mCarte.mEncart)
            DE.Show()

        End Function

        Public Sub GestionRasters()
            If mCarte Is Nothing Then
                MsgBox(Lang.GetString("CarteControl.Message30"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))
                Exit Sub
            End If

            ' The rasters window is kept in a field rather than a local variable, and is shown
            ' modeless.
            DRasters = New DessinRasters(AppliForm, Me)
            DRasters.Show()
        End Sub
        Public Sub GeoReferencerImage()
            If mCarte Is Nothing Then
                MsgBox(Lang.GetString("CarteControl.Message31"), MsgBoxStyle.Exclamation, Lang.GetString("CarteControl.Message10"))

                Exit Sub
            End If
            Dim DI As New DessinImagesRasters(AppliForm, Me)
            DI.Show()
        End Sub

        Public Function GestionSymbol()

            Dim Form As New SymboleProprietes
            Form.ShowDialog()
        End Function

        Public Function GestionBibliothequeSymbol()
            Dim Form As New SymbolesBibliotheque
            Form.ShowDialog()
        End Function

        Public Sub SaveTrace() Implements ICarteControl.SaveTrace
            ' Needs a selected trace and shows a warning otherwise. The overload below does the
            ' saving.
            If mSelectedTrace Is Nothing Then
                MsgBox("Vous devez d'abord sélectionner une trace", MsgBoxStyle.Exclamation, "Avertissement")
                Exit Sub
            End If
            SaveTrace(mSelectedTrace)
        End Sub

        Public Sub SaveTrace(ByVal Tr As MyTraceGPS) Implements ICarteControl.SaveTrace
            Dim f As New SaveFile
            f.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            f.Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx"
            If f.ShowDialog() = DialogResult.OK Then
                ' The format comes from the extension, checked case-insensitively. A name ending
                ' in neither .gpx nor .mgp saves nothing.
                If f.FileName.ToLower.EndsWith(".gpx") Then

                    MyMGP.SaveAs(f.FileName, Tr, MyMGP.TypeFichier.GPX)

                ElseIf f.FileName.ToLower.EndsWith(".mgp") Then
                    MyMGP.SaveAs(f.FileName, Tr, MyMGP.TypeFichier.MGP)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Writes the whole trace collection to a single file, using the same extension rule as
        ''' SaveTrace.
        ''' </summary>
        Public Sub SaveTraces() Implements ICarteControl.SaveTraces
            Dim f As New SaveFile
            f.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            f.Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx"
            If f.ShowDialog() = DialogResult.OK Then
                If f.FileName.ToLower.EndsWith(".gpx") Then

                    mCarte.mTracesGPS.SaveAs(f.FileName, MyMGP.TypeFichier.GPX)

                ElseIf f.FileName.ToLower.EndsWith(".mgp") Then
                    mCarte.mTracesGPS.SaveAs(f.FileName, MyMGP.TypeFichier.MGP)

                End If
            End If

        End Sub

        Public Sub OuvreGPX() Implements ICarteControl.OuvreGPX
            OuvreGPX(True)
        End Sub
        ''' <summary>
        ''' Shows the open dialog and passes the chosen path on. Cancelling does nothing.
        ''' </summary>
        Public Sub OuvreGPX(ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX
            Dim f As New OpenFile
            f.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            f.Filter = "Trace Cynorel (*.mgp)|*.mgp|Trace GPX (*.gpx)|*.gpx|Trace Garmin (*.tcx)|*.tcx" & _
                                        "|Trace Fitlog (*.fitlog)|*.fitlog"
            If f.ShowDialog() = DialogResult.OK Then
                OuvreGPX(f.FileName, Redraw)
            End If
        End Sub

        Public Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean) Implements ICarteControl.OuvreGPX

            ' The trace count is taken before opening, so the code can tell whether a trace was
            ' added. An unrecognised extension opens nothing.
            Dim c As Integer = mCarte.mTracesGPS.Count
            If Path.ToLower.EndsWith(".fitlog") Then
                mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.FITLOG)
            ElseIf Path.ToLower.EndsWith(".gpx") Then
                mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.GPX)
            ElseIf Path.ToLower.EndsWith(".tcx") Then
                mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.TCX)
            ElseIf Path.ToLower.EndsWith(".mgp") Then
                mCarte.mTracesGPS.Open(Path, MyMGP.TypeFichier.MGP)
            End If

            ' Only when the count grew and Redraw is set does it draw the last trace in the list,
            ' refresh the final bitmap and select that trace. Otherwise the new trace stays
            ' undrawn until a later redraw.
            If c < mCarte.mTracesGPS.Count And Redraw Then
                mCarte.mTracesGPS(mCarte.mTracesGPS.Count - 1).Redraw(False)

                mCarte.RedrawBMPFinal()
                SelectedTrace = mCarte.mTracesGPS(mCarte.mTracesGPS.Count - 1)
                P.Invalidate()
            End If
        End Sub

        Public Sub OuvreMIC(ByVal Path As String)
            OuvreXML(Path)
        End Sub

        ''' <summary>
        ''' Converts the picture box corners (0,0) and (Width,Height) into real coordinates in the
        ''' map's projection. It then transforms both corners into geographic coordinates of
        ''' projection 1000 to get the visible extent.
        ''' </summary>
        Public Function GetLongLatBounds() As MyRectangleF
            'Recupere les coordonnées reel
            Dim P1 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(0, 0)
            Dim P2 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(P.Width, P.Height)

            'Calcul Longlat
            Dim ProjLL As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
            ProjLL.TypeCoord = IProjection.TypeCoordonnees.Geographique


            P1 = P1.GetTransfromProjection(mCarte.mProjection, ProjLL)
            P2 = P2.GetTransfromProjection(mCarte.mProjection, ProjLL)

            'Rectangle LongLat de la fenetre 
            Return New MyRectangleF(P1, P2)

        End Function

        ''' <summary>
        ''' The new trace gets a free temporary file name and its parent collection before the
        ''' editor opens. The editor starts from the visible geographic extent and the tile type of
        ''' the first active raster.
        ''' </summary>
        Public Sub CreerTrace()


            Dim frm As EditTraceGPS
            Dim trace As New MyTraceGPS
            trace.mFileGPX = GetFreeFile("TEMP", "_trace", ".mgp")
            trace.oParent = mCarte.mTracesGPS
            frm = New EditTraceGPS(trace)
            frm.DefaultOrigineBounds = GetLongLatBounds()
            'V 3.1.0
            frm.mTileType = mCarte.mOpenRaster.GetFirstActiveRaster().mTileType
            If frm.ShowDialog = DialogResult.OK Then
                'V 3.1.0
                ActiveOpenStreetMap(frm.mTileType)

                ' What goes into the collection is the clone returned by the dialog's trace, not
                ' the local trace object created above.
                trace = CType(frm.mTrace.Clone, MyTraceGPS)


                mCarte.mTracesGPS.Add(trace, False, True)

                ' Only this trace is redrawn before the final bitmap is rebuilt and the box
                ' repainted.
                trace.Redraw(False)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
        End Sub

    End Class

End Namespace
