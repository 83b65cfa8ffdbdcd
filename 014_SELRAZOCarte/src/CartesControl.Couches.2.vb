' Exposes the map control's state through properties, loads its toolbars from embedded XML and
' manages the map's layers. Most properties are plain pass-throughs to backing fields, but a few
' raise an event, cast the value or act on the control itself. Toolbar events from
' mSymbolesButtonBandXml arrive in the handlers below. IndexClick maps a numeric action to a
' command, and the directional clicks pan or zoom through a short-lived MyZoom that is created and
' disposed per action. Layer methods find a layer by its msh path through GetIAFromPathMSH, change
' it, then recompose the final bitmap and invalidate P so the picture box repaints. Most of them
' do nothing when mCarte is Nothing.
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region " --------------- DECLARATIONS / PROPRIETES --------------- " '=====================================================================================

    '. Déclarations Variables
    '. Déclarations events de la Carte

    '. Propriétés de l'objet 

    '. Propriétés Majeures

    '. Autres propriétés necessaires au bon fonctionnement

    '. gestion des Trace ChangeActive

    Public Property SelectedTrace() As Couches.Traces.MyTraceGPS
        Get
            Return mSelectedTrace
        End Get
        Set(ByVal value As Couches.Traces.MyTraceGPS)
            mSelectedTrace = value
            ' The event is raised on every assignment, including assigning the same trace again or
            ' Nothing, so handlers must tolerate repeated or empty notifications.
            RaiseEvent TraceActiveChanged()
        End Set
    End Property

    Public Property DistancePts() As Parseur.GeoProjections.MyTriPointArray
        Get
            Return mDistancePts
        End Get
        Set(ByVal value As Parseur.GeoProjections.MyTriPointArray)
            mDistancePts = value
        End Set
    End Property

    Public Property Mode() As Fonctions.ModificationMode
        Get
            Return mMode
        End Get
        Set(ByVal value As Fonctions.ModificationMode)
            mMode = value
        End Set
    End Property

    Public Property AppliForm() As Object
        Get
            Return mAppliForm
        End Get
        Set(ByVal value As Object)
            mAppliForm = value
        End Set
    End Property

    Public Property ProjectionsControl() As Formes.Transformations.Geo.ProjectionsControl
        Get
            Return mProjectionsControl
        End Get
        Set(ByVal value As Formes.Transformations.Geo.ProjectionsControl)
            mProjectionsControl = value
        End Set
    End Property

    Public Property CalquesControl() As Formes.Calques.CalqueControl
        Get
            Return mCalquesControl
        End Get
        Set(ByVal value As Formes.Calques.CalqueControl)
            mCalquesControl = value
        End Set
    End Property

    Public Property Carte() As Base.Divers.ICarte
        Get
            Return mCarte
        End Get
        Set(ByVal value As Base.Divers.ICarte)
            ' Any ICarte assigned here must really be a MyCartes: another implementation makes
            ' CType throw InvalidCastException, while Nothing passes through and clears the map.
            mCarte = CType(value, SELRAZO.Carte.Base.MyCartes)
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

    Public Property SizeControl() As Size
        Get
            ' No backing field here: reading or writing goes straight to the control's own Size,
            ' so setting it resizes the control and triggers its normal resize handling.
            Return Me.Size
        End Get
        Set(ByVal value As Size)
            Me.Size = value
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

    Public Property IsLockProgress() As Boolean
        Get
            Return mIsLockProgress
        End Get
        Set(ByVal value As Boolean)
            mIsLockProgress = value
        End Set
    End Property

    Public Property Picture() As PictureBox
        Get
            Return P
        End Get
        Set(ByVal value As PictureBox)
            ' The setter accepts a PictureBox but stores it in P as MyPBox, so a plain PictureBox
            ' that is not a MyPBox throws InvalidCastException.
            P = CType(value, MyPBox)
        End Set
    End Property

    Public Property ClipRectangle() As Rectangle
        Get
            Return mClipRectangle
        End Get
        Set(ByVal value As Rectangle)
            mClipRectangle = value
        End Set
    End Property

#End Region 'DECLARATIONS / PROPRIETES ---------------------------------------------------------

#Region " --------------- GESTION DES BARRE D'OUTILS --------------- " '=========================================================================

    Private Sub InitialiseBarresOutils()
        ' Only delegates to InitBoutonsXML; the band has no bars to show or update until this has
        ' run.
        InitBoutonsXML()
    End Sub

    'Affichage de la liste des barres d'outils Publique
    Public Sub AfficherBarreOutils(ByVal Titre As String)
        ' Linear search by the bar's displayed Text; the first match is passed to the overload
        ' taking the bar itself, so with duplicate titles only the first is shown, and an unknown
        ' title does nothing.
        For i = 0 To mSymbolesButtonBandXml.Count - 1
            If mSymbolesButtonBandXml(i).Text = Titre Then
                AfficherBarreOutils(mSymbolesButtonBandXml(i))
                Exit Sub
            End If
        Next

    End Sub

    Public Sub ProprietesBarreOutils()
        mSymbolesButtonBandXml.SetProprietes()
    End Sub

    Private Sub InitBoutonsXML()
        Dim asm As Reflection.Assembly
        ' Both XML files are read from resources embedded in this assembly, so the names must
        ' match the embedded resource names exactly; a missing resource gives a Nothing stream,
        ' and the XPathDocument constructor then throws.
        asm = Reflection.Assembly.GetExecutingAssembly()

        ' ouvrir le fichier XML
        Dim myXMLDoc As New Xml.XPath.XPathDocument(asm.GetManifestResourceStream("SELRAZO.Carte.ActionBouton.xml"))
        ' charger les infos
        mSymbolesButtonBandXml.SetXMLBoutons(myXMLDoc)

        ' ouvrir le fichier XML
        myXMLDoc = New Xml.XPath.XPathDocument(asm.GetManifestResourceStream("SELRAZO.Carte.BarresBouton.xml"))
        ' charger les infos
        mSymbolesButtonBandXml.SetXML(myXMLDoc)

        ' Order matters: button definitions from ActionBouton.xml are loaded first, then the bar
        ' layout from BarresBouton.xml, and only then are the bars built from both.
        mSymbolesButtonBandXml.LoadBarresXML()
    End Sub

    ''' <summary>
    ''' Syncs every slider-type bar (Potar) with the current map zoom, given as a percentage: a
    ''' ZoomFactor of 1.5 is sent as 150. It reads mCarte, so it must be called only once a map is
    ''' set whenever a Potar bar exists, as OuvreCarteVierge does after creating its map.
    ''' </summary>
    Public Sub SetZoomPotarValue()

        Dim SymbolesButtonBandZOOM As UTILITIES.Symboles.MySymboleButtonBand

        For i = 0 To mSymbolesButtonBandXml.Count - 1
            SymbolesButtonBandZOOM = mSymbolesButtonBandXml(i)

            If SymbolesButtonBandZOOM.mType = UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.Potar Then
                SymbolesButtonBandZOOM.SetZoomValue(mCarte.ZoomFactor * 100)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same as the overload above, but each Potar bar first gets L as the value list of its first
    ''' element, so the slider's steps come from L before its position is set.
    ''' </summary>
    Public Sub SetZoomPotarValue(ByVal L As List(Of Double))

        Dim SymbolesButtonBandZOOM As UTILITIES.Symboles.MySymboleButtonBand

        For i = 0 To mSymbolesButtonBandXml.Count - 1
            SymbolesButtonBandZOOM = mSymbolesButtonBandXml(i)

            If SymbolesButtonBandZOOM.mType = UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.Potar Then
                SymbolesButtonBandZOOM(0).mValueArray = L
                SymbolesButtonBandZOOM.SetZoomValue(mCarte.ZoomFactor * 100)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Action indices are grouped by toolbar in tens (mode 1–6, format 9–22, drawing 30–35,
    ''' analysis 40–51, display 60–62, configuration 63–67, layer creation 70–75). Any index not
    ''' listed, such as 7 or 23, is ignored. Indices 14 and 41 both open the colour scheme.
    ''' </summary>
    Public Sub SymboleButtonBand_IndexClick(ByVal Index As Integer) Handles mSymbolesButtonBandXml.IndexClick

        Select Case Index

            'actions Bandeau MODE
            Case 1 : PassageModeNormal()
            Case 2 : PassageModeMain()
            Case 3 : AfficherZoom()
            Case 4 : PassageModeZoom(Fonctions.ZoomSens.Agrandir)
            Case 5 : PassageModeZoom(Fonctions.ZoomSens.Reduire)
            Case 6 : PassageModeDeplacementPucesCarte()
                'actions BandeauFORMAT
            Case 9 : Titres()
            Case 10 : InterieurZones()
            Case 11 : Bordures()
            Case 12 : Legendes()
            Case 13 : MiseEnPage()
            Case 14 : SchemaCouleurs()
            Case 15 : InfosBulles()
            Case 16 : AffichageBandeau()
            Case 17 : GestionArrierePlan()
            Case 18 : GestionImages()
            Case 19 : Automatisation()
            Case 20 : Echelle()
            Case 21 : LissageCouleurs()
            Case 22 : AjouterIdentifiantIA()

                'actions BandeauDessin
            Case 30 : DessinPolygones()
            Case 31 : DessinDeReseaux()
            Case 32 : DessinGestionVilles()
            Case 33 : DessinCercles()
            Case 34 : DessinFlux()
            Case 35 : GestionRasters()

                'actions BandeauAnalyse
            Case 40 : CreeClasseQuartiles()
            Case 41 : SchemaCouleurs()
            Case 42 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.Batons)
            Case 43 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.Disques)
            Case 44 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.Secteurs)
            Case 45 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.SecteursAffrontes)
            Case 46 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.Symboles)
            Case 47 : Analyse(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme.NuageDePoints)
            Case 48 : Etiquettes()


            Case 50 : ChangeVariableIdentifiant()
            Case 51 : ChangerDeVariableDAnalyse()

                'actions BandeauAffichage
            Case 60 : AfficherCalques()
            Case 61 : AfficherPanelDonnees()
            Case 62 : AfficherProjections()

                'BandeauConfiguration
            Case 63
                ' Configuration dialogs are opened modally here, blocking the map until they
                ' close.
                Dim F As New Formes.Configuration.Library
                F.ShowDialog()
            Case 64
                Dim f1 As New UTILITIES.Symboles.EditeurActionPersonnalisee("")
                f1.ShowDialog()
            Case 65
                ' The journal is shown only when its configured file exists; otherwise the click
                ' does nothing, with no message.
                Dim Fichier As String = Config.Déclarations.CONFIG.JOURNAL.mFile
                If IO.File.Exists(Fichier) Then
                    Dim fJournal As New Formes.Configuration.MyJournal(Fichier)
                    fJournal.ShowDialog()
                End If
            Case 66
                SetLicence(False)
            Case 67
                ' Break is handed to the host through an event; this control takes no further
                ' action itself.
                RaiseEvent Break()

                'actions BandeauZonesIA
            Case 70 : CreerCouchePoints()
            Case 71 : CreerCoucheReseaux()
            Case 72 : CreerCouchePolygones()
            Case 73 : CreerCoucheCercles()
            Case 74 : CreerCoucheFlux()
            Case 75 : RechercherAdresses()


        End Select
    End Sub

    ''' <summary>
    ''' A user-defined action carries its code as text, which is passed to onCompile with both flags
    ''' False.
    ''' </summary>
    Public Sub SymboleButtonBand_ActionPersonnalise(ByVal Code As String) Handles mSymbolesButtonBandXml.ActionPersonnalise
        'ActionPersonnalise
        onCompile(Code, False, False)
    End Sub

    Public Sub SymboleButtonBand_Click(ByVal Sender As UTILITIES.Symboles.MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.Click
        ' For a ComboPlus, the main click switches to hand (pan) mode; for a Potar, value is the
        ' zoom the slider reached and is applied at once through ZoomTo.
        Select Case Sender.mType

            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.ComboPlus 'Mode ZOOM
                PassageModeMain()

            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.Potar 'Potar ZOOM

                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()

        End Select

    End Sub

    Public Sub SymboleButtonBand_ClickLeft(ByVal Sender As UTILITIES.Symboles.MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickLeft
        ' Pans by a quarter of the map width: with mWidth = 800 the offset is (200, 0). CInt
        ' rounds, so 801 / 4 = 200.25 gives 200.
        Select Case Sender.mType
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.ComboPlus
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(CInt(mCarte.mWidth / 4), 0), True)
                Z.Dispose()
            Case Else

        End Select
    End Sub


    ''' <summary>
    ''' Mirror of ClickLeft: with mWidth = 800 the offset is (-200, 0), moving the view the opposite
    ''' way.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickRight(ByVal Sender As UTILITIES.Symboles.MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickRight
        Select Case Sender.mType
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.ComboPlus
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(CInt(-mCarte.mWidth / 4), 0), True)
                Z.Dispose()
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' For a ComboPlus, pans by a quarter of the map height (mHeight = 600 gives (0, 150)). For a
    ''' Potar, up and down behave like Click and zoom to value.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickUp(ByVal Sender As UTILITIES.Symboles.MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickUp
        Select Case Sender.mType
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.ComboPlus
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(0, CInt(mCarte.mHeight / 4)), True)
                Z.Dispose()
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.Potar
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()
            Case Else

        End Select
    End Sub

    ''' <summary>
    ''' Mirror of ClickUp: with mHeight = 600 a ComboPlus pans by (0, -150), and a Potar again zooms
    ''' to value.
    ''' </summary>
    Public Sub SymboleButtonBand_ClickDown(ByVal Sender As UTILITIES.Symboles.MySymboleButtonBand, ByVal value As Double) Handles mSymbolesButtonBandXml.ClickDown
        Select Case Sender.mType
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.ComboPlus
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
                Z.MoveTo(New Point(0, CInt(-mCarte.mHeight / 4)), True)
                Z.Dispose()
            Case UTILITIES.Symboles.MySymboleButtonBand.TypeBarres.Potar
                Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                Z.ZoomTo(value, True)
                Z.Dispose()
            Case Else

        End Select
    End Sub

#End Region 'GESTION DES BARRE D'OUTILS -------------------------------------------------------

#Region " --------------- GESTION DE LA CARTE --------------- " '============================================================================

    ''' <summary>
    ''' Polygon data is migrated by constructing MyMIGtoMSH with Polygon as the shape type; the
    ''' object itself is not kept.
    ''' </summary>
    Public Sub MigrerFondDeCarteV33(ByVal Path As String)
        ' Cancel stops the cynoreln. Otherwise the conversion is done by creating the migrator.
        If MsgBox("Pour migrer un jeu de polygônes (ou fond de carte) de la version 3.3, vérifiez ses coordonnées en l'ouvrant en tant que fond de carte dans le menu Transformations --> Choix des dimensions." + vbNewLine + _
                  "Voulez-vous continuer ?", MsgBoxStyle.OkCancel, "Cynoreln des données") = MsgBoxResult.Cancel Then Exit Sub
        ' Any failure is only shown to the user and is not rethrown, so the caller cannot tell
        ' whether the migration succeeded.
        Try
            Dim Cynoreln As New Formats.MSH.MyMIGtoMSH(Path, Formats.MSH.MyMIGtoMSH.ShapesEnum.Polygon)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as MigrerFondDeCarteV33, with Point as the shape type; errors are likewise only
    ''' reported in a message box.
    ''' </summary>
    Public Sub MigrerPointsV33(ByVal Path As String)
        If MsgBox("Les coordonnées du jeu de points correspondront à celles de la carte sur la quelle ils étaient déssinés.Vous pouvez vérifiez ses coordonnées en l'ouvrant en tant que fond de carte et en allant dans le menu Transformations --> Choix des dimensions." + vbNewLine + _
                  "Voulez-vous continuer ?", MsgBoxStyle.OkCancel, "Cynoreln des données") = MsgBoxResult.Cancel Then Exit Sub
        Try
            Dim Cynoreln As New Formats.MSH.MyMIGtoMSH(Path, Formats.MSH.MyMIGtoMSH.ShapesEnum.Point)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub

    ''' <summary>
    ''' Same flow again, with PolyLine as the shape type for networks.
    ''' </summary>
    Public Sub MigrerReseaux(ByVal Path As String)
        If MsgBox("Les coordonnées des réseaux correspondront à celles de la carte sur la quelle ils étaient déssinés.Vous pouvez vérifiez ses coordonnées en l'ouvrant en tant que fond de carte et en allant dans le menu Transformations --> Choix des dimensions." + vbNewLine + _
                  "Voulez-vous continuer ?", MsgBoxStyle.OkCancel, "Cynoreln des données") = MsgBoxResult.Cancel Then Exit Sub
        Try
            Dim Cynoreln As New Formats.MSH.MyMIGtoMSH(Path, Formats.MSH.MyMIGtoMSH.ShapesEnum.PolyLine)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the current map with an empty one whose bounds come from the BoundsCarte dialog;
    ''' Cancel leaves the current map untouched. The old map is disposed before it is replaced.
    ''' Bounds is set equal to OrigineBounds, so the first view shows the whole chosen extent. The
    ''' steps then run in order: the parent link and mode are set before the map is tied to this
    ''' control, the size is adjusted before the projection notice and the zoom-slider sync (which
    ''' reads the new map's ZoomFactor), and drawing at the control size comes last, before
    ''' P.Invalidate.
    ''' </summary>
    Public Sub OuvreCarteVierge()
        Dim BC As New Formes.Transformations.BoundsCarte
        If BC.ShowDialog() = DialogResult.OK Then
            If mCarte Is Nothing = False Then mCarte.Dispose()
            mCarte = New SELRAZO.Carte.Base.MyCartes
            mCarte.OrigineBounds = BC.OrigineBounds
            mCarte.Bounds = BC.OrigineBounds
            mCarte.IsReflected = 1
            mCarte.mProjection = BC.Projection
            mDC.Close()
            mCarte.SetParentCarte()
            SetFonctionnement()
            mCarte.SetPictureBox(Me)
            AjusteCarteTailleCadre()
            onProjectionChanged()
            SetZoomPotarValue()
            mCarte.ReDraw(Me.Width, Me.Height)
            P.Invalidate()
        End If
    End Sub

    Public Sub AjouteCouche(ByVal PathSELRAZO As String)
        If IO.File.Exists(PathSELRAZO) Then
            '=================
            Dim PathMSH As String
            ' The msh path is the given path with its last three characters replaced:
            ' "D:\data\zone.abc" gives "D:\data\zone.msh". Only the original path is checked for
            ' existence, not the msh one.
            PathMSH = PathSELRAZO.Substring(0, PathSELRAZO.Length - 3) & "msh"
            '=================
            If mCarte Is Nothing Then
                ' With no map open, the layer is opened as the map itself rather than added to
                ' one.
                OuvreMSH(PathMSH, "", True)
            Else
                Dim IA As Base.Divers.IAttributable
                IA = GetIAFromPathMSH(PathMSH)
                '=================
                If IA Is Nothing Then
                    AjouteMSH(PathMSH, "", True)
                Else
                    ' A layer already loaded from this msh is only made visible again, so calling
                    ' this twice does not load the layer twice.
                    IA.IsCoucheVisible(True) = True
                    P.Invalidate()
                End If
            End If
        End If
    End Sub

    Public Sub ChangeCoucheData(ByVal PathMSH As String)
        If mCarte Is Nothing = False AndAlso IO.File.Exists(PathMSH) Then
            Dim IA As IAttributable
            IA = GetIAFromPathMSH(PathMSH)
            If IA Is Nothing = False Then
                ' The layer reloads its data, then DCBind refreshes what depends on it; a missing
                ' file or an unknown layer does nothing.
                IA.DataBind(False)
                DCBind()
            End If
        End If
    End Sub

    Public Sub RenameCouche(ByVal oldPathMSH As String, ByVal NewPathMSH As String)
        ' The existence check is on the new path while the lookup uses the old one, so the file
        ' must already carry its new name when this is called.
        If mCarte Is Nothing = False AndAlso IO.File.Exists(NewPathMSH) Then
            Dim IA As IAttributable
            IA = GetIAFromPathMSH(oldPathMSH)
            If IA Is Nothing = False Then
                IA.RenameCouche(NewPathMSH)
            End If
        End If
    End Sub

    Public Sub RemoveCouche(ByVal PathMSH As String)
        If mCarte Is Nothing = False AndAlso IO.File.Exists(PathMSH) Then
            Dim IA As IAttributable
            IA = GetIAFromPathMSH(PathMSH)
            If IA Is Nothing = False Then
                ' The base map (TypeParent Carte) is never removed; the user is offered a reset
                ' instead. Other layer types are removed from their own dictionary by NomCouche,
                ' then group names are rebound, that layer family is redrawn, the final bitmap is
                ' recomposed and P repaints, in that order. Any other TypeParent is left alone.
                Select Case IA.TypeParent
                    Case Fonctions.TypeDeParent.Carte
                        If MsgBox("Voulez-vous réinitialiser la carte ?", MsgBoxStyle.OkCancel, "Fond de carte") = MsgBoxResult.Ok Then
                            Dim Str As String
                            ' The reset reopens the configured default background when that file
                            ' exists, otherwise falls back to the blank-map dialog, which the user
                            ' can still cancel.
                            Str = Config.Déclarations.CONFIG.CARTE.GetDefautFondDeCarte()
                            If IO.File.Exists(Str) Then
                                OuvreMSH(Str, "", True)
                            Else
                                OuvreCarteVierge()
                            End If
                        End If
                    Case Fonctions.TypeDeParent.Polygone
                        mCarte.mPolygones.Remove(IA.NomCouche)
                        BindNomGroupes()
                        mCarte.RedrawPolygones(False)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    Case Fonctions.TypeDeParent.Point
                        mCarte.mVilles.Remove(IA.NomCouche)
                        BindNomGroupes()
                        mCarte.RedrawVilles(False)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    Case Fonctions.TypeDeParent.Reseau
                        mCarte.mReseaux.Remove(IA.NomCouche)
                        BindNomGroupes()
                        mCarte.RedrawReseaux(False)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    Case Fonctions.TypeDeParent.Flux
                        mCarte.mFlux.Remove(IA.NomCouche)
                        BindNomGroupes()
                        mCarte.RedrawFlux(False)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    Case Fonctions.TypeDeParent.Cercle
                        mCarte.mCercles.Remove(IA.NomCouche)
                        BindNomGroupes()
                        mCarte.RedrawCercles(False)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                End Select
            End If
        End If
    End Sub

    Public Sub CacheCouche(ByVal PathSELRAZO As String)
        ' The existence check is made on the SELRAZO path, not on the derived msh path. The lookup
        ' then uses the msh path, whose extension is rebuilt as in AjouteCouche.
        If mCarte Is Nothing = False AndAlso IO.File.Exists(PathSELRAZO) Then
            Dim IA As IAttributable
            Dim PathMSH As String
            '=================
            PathMSH = PathSELRAZO.Substring(0, PathSELRAZO.Length - 3) & "msh"
            '................
            IA = GetIAFromPathMSH(PathMSH)
            '=================
            If IA Is Nothing = False Then
                ' Hiding only recomposes the final bitmap, without redrawing the layer family as
                ' RemoveCouche does.
                IA.IsCoucheVisible(True) = False
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            End If
        End If
    End Sub

    Public Sub ActiverCouche(ByVal PathSELRAZO As String)
        ' As in CacheCouche, the file checked is the SELRAZO path, and the layer is found through
        ' the derived msh path.
        If mCarte Is Nothing = False AndAlso IO.File.Exists(PathSELRAZO) Then
            Dim IA As IAttributable
            Dim PathMSH As String
            '=================
            PathMSH = PathSELRAZO.Substring(0, PathSELRAZO.Length - 3) & "msh"
            '................
            IA = GetIAFromPathMSH(PathMSH)
            '=================
            If IA Is Nothing = False Then
                ' Activation is left entirely to the layer; no repaint is requested here.
                IA.ActiverCouche()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Loads an msh file as a new layer of the open map and returns its IAttributable. It returns
    ''' Nothing when no map is open (after a message) or when loading fails, and MSH.IA itself may
    ''' be Nothing. The AJOUTERCOUCHE syntax is generated only after a successful load. On failure
    ''' the progress display is closed before the message box, so it does not stay open behind it.
    ''' </summary>
    Public Function AjouteMSH(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean) As Base.Divers.IAttributable
        If mCarte Is Nothing Then
            MsgBox(Fonctions.Lang.GetString("CarteControl.Message8") + vbNewLine + _
                   Fonctions.Lang.GetString("CarteControl.Message9"), vbExclamation, Fonctions.Lang.GetString("CarteControl.Message10"))
            Exit Function
        End If
        '-------------------------
        onDemarreProgress()
        Dim MSH As New SELRAZO.Carte.Formats.MSH.MyMSH
        Try
            MSH.Lance(mCarte, Path, NomCouche)
            GenereSyntaxeAJOUTERCOUCHE(Path, NomCouche)
        Catch e As Exception
            onFinProgress()
            MsgBox(e.Message, vbInformation, Fonctions.Lang.GetString("CarteControl.Message10"))
            Exit Function
        End Try
        '----------------------
        '. traitement vue
        BindNomGroupes()
        ' Redrawing runs with a two-step progress bar: the layer first, then the final composite
        ' bitmap, then a repaint. Passing Redessine = False lets callers batch several additions
        ' and redraw once.
        If Redessine = True AndAlso MSH.IA IsNot Nothing Then
            InitialiseProgressBar(2)
            onDemarreProgress()
            MSH.IA.Redraw()
            mCarte.RedrawBMPFinal()
            onFinProgress()
            P.Invalidate()
        End If
        onFinProgress()

        Return MSH.IA
    End Function

#End Region 'GESTION DE LA CARTE --------------------------------------------------------------

    ''' <summary>
    ''' With no map open, the file is opened directly as the map. Otherwise the ChoixOuvertureMSH
    ''' dialog offers three choices: Add1 replaces the map, Add2 adds a layer and Add3 adds a
    ''' background. Cancel does nothing.
    ''' </summary>
    Public Sub OuvreChoixMSH(ByVal Path As String, ByVal msg As Boolean)
        '--------------
        'ajoute un msh a la carte ouverte, ou ouvre le msh si necessaire
        '--------------
        Dim Fc As Formes.Transformations.ChoixOuvertureMSH
        '--------------
        If mCarte Is Nothing Then
            P.Cursor = Cursors.WaitCursor
            OuvreMSH(Path, "", True)
            P.Cursor = Cursors.Default
            Exit Sub
        End If
        '--------------
        Fc = New Formes.Transformations.ChoixOuvertureMSH
        If Fc.ShowDialog() = DialogResult.OK Then
            '-------
            If Fc.Add1.Checked = True Then
                '--------------
                'ouvre le Msh (enleve tout sauf BMP)
                '--------------
                If msg = True Then
                    If (MsgBox(Fonctions.Lang.GetString("CarteControl.Message11"), _
                               MsgBoxStyle.YesNo, _
                               Fonctions.Lang.GetString("CarteControl.Message12")) = MsgBoxResult.Yes) Then
                        ' Yes saves the current map through EnregistrerMICSous before it is
                        ' replaced; No replaces it without saving. The question is asked only when
                        ' msg is True.
                        EnregistrerMICSous()
                    End If
                End If
                '-------
                P.Cursor = Cursors.WaitCursor
                OuvreMSH(Path, "", True)
                P.Cursor = Cursors.Default
            ElseIf Fc.Add2.Checked = True Then
                '--------------
                'Ajoute au msh selectionne
                '--------------
                P.Cursor = Cursors.WaitCursor
                AjouteMSH(Path, "", True)
                P.Cursor = Cursors.Default
            ElseIf Fc.Add3.Checked = True Then
                ' Unlike the other two choices, the background option does not switch to the wait
                ' cursor.
                AjouterFondDeCarteMSH(Path, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' This list runs parallel to GetListeIAVisible. Both add the map table first, then walk the
    ''' same dictionaries with the same TableSELRAZO filter, so index i refers to the same layer in
    ''' both. Change the order or the filter in both methods together, and do not change the map
    ''' between the two calls.
    ''' </summary>
    Public Function GetListePathSELRAZOToUpperOpened() As Config.MyStringArray
        '-------------------------
        Dim MyStr As New Config.MyStringArray
        '-------------------------
        If mCarte Is Nothing = False Then
            If mCarte.TableSELRAZO Is Nothing = False Then
                ' Paths are uppercased, so callers comparing them against another uppercased path
                ' get a case-insensitive match.
                MyStr.Add(mCarte.TableSELRAZO.Fichier.ToUpper)
            End If
            ' Example: a map table, a polygon layer with a table and a point layer without one
            ' give two entries here, and two in GetListeIAVisible.
            Dim MAttrDico As ArrayList = mCarte.GetArrayIDictionaryIA
            For i As Integer = 0 To MAttrDico.Count - 1
                Dim MDico As IDictionary = MAttrDico(i)
                For Each Entry As DictionaryEntry In MDico
                    '------------------
                    Dim MIA As Base.Divers.IAttributable = Entry.Value
                    If MIA.TableSELRAZO Is Nothing = False Then
                        MyStr.Add(MIA.TableSELRAZO.Fichier.ToUpper)
                    End If
                Next
            Next
        End If
        '-------------------------
        Return MyStr
    End Function

    ''' <summary>
    ''' A layer without a TableSELRAZO is skipped here, exactly as in
    ''' GetListePathSELRAZOToUpperOpened, to keep both lists aligned.
    ''' </summary>
    Public Function GetListeIAVisible() As Config.MyBooleanArray
        '-------------------------
        Dim MyBool As New Config.MyBooleanArray
        '-------------------------
        If mCarte Is Nothing = False Then
            If mCarte.TableSELRAZO Is Nothing = False Then
                ' The map's own visibility comes first whenever the map has a table, matching the
                ' first entry of the path list.
                MyBool.Add(mCarte.IsCoucheVisible(False))
            End If
            Dim MAttrDico As ArrayList = mCarte.GetArrayIDictionaryIA
            For i As Integer = 0 To MAttrDico.Count - 1
                Dim MDico As IDictionary = MAttrDico(i)
                For Each Entry As DictionaryEntry In MDico
                    '------------------
                    Dim MIA As Base.Divers.IAttributable = Entry.Value
                    If MIA.TableSELRAZO Is Nothing = False Then
                        ' Visibility is read with the same argument as for the map, so every entry
                        ' of this list is read the same way.
                        MyBool.Add(MIA.IsCoucheVisible(False))
                    End If
                Next
            Next
        End If
        '-------------------------
        Return MyBool
    End Function

End Class
