' Connects the map control to its button bands and to the layers loaded from MSH files. The
' properties expose the control's state through the ICarteControl interface. InitBoutonsXML fills
' mSymbolesButtonBandXml from two embedded XML resources, and that collection's IndexClick,
' ActionPersonnalise, Click and arrow events come back here as mode changes, dialogs, pans and
' zooms. Layer methods take a file path, swap its extension to msh where needed, and find the
' layer through GetIAFromPathMSH, which compares upper-cased SELRAZO paths. They then show, hide,
' activate, rebind, rename or remove that layer and redraw through mCarte.RedrawBMPFinal and
' P.Invalidate.
Imports System.Reflection
Imports System.Xml

Partial Public Class CartesControl
    Inherits UserControl

    ''' <summary>
    ''' The setter raises TraceActiveChanged on every assignment, including when the same trace is
    ''' assigned again.
    ''' </summary>
    Public Property SelectedTrace As Couches.Traces.MyTraceGPS Implements Selrazo.Carte.Base.Divers.ICarteControl.SelectedTrace
        Get
            Return mSelectedTrace
        End Get
        Set(ByVal value As Couches.Traces.MyTraceGPS)
            mSelectedTrace = value
            RaiseEvent TraceActiveChanged()
        End Set
    End Property

    Public Property DistancePts As Parseur.GeoProjections.MyTriPointArray Implements Selrazo.Carte.Base.Divers.ICarteControl.DistancePts
        Get
            Return mDistancePts
        End Get
        Set(ByVal value As Parseur.GeoProjections.MyTriPointArray)
            mDistancePts = value
        End Set
    End Property

    Public Property Mode As Fonctions.ModificationMode Implements Selrazo.Carte.Base.Divers.ICarteControl.Mode
        Get
            Return mMode
        End Get
        Set(ByVal value As Fonctions.ModificationMode)
            mMode = value
        End Set
    End Property

    Public Property AppliForm As Object Implements Selrazo.Carte.Base.Divers.ICarteControl.AppliForm
        Get
            Return mAppliForm
        End Get
        Set(ByVal value As Object)
            mAppliForm = value
        End Set
    End Property

    Public Property ProjectionsControl As Formes.Transformations.Geo.ProjectionsControl Implements Selrazo.Carte.Base.Divers.ICarteControl.ProjectionsControl
        Get
            Return mProjectionsControl
        End Get
        Set(ByVal value As Formes.Transformations.Geo.ProjectionsControl)
            mProjectionsControl = value
        End Set
    End Property

    Public Property CalquesControl As Formes.Calques.CalqueControl Implements Selrazo.Carte.Base.Divers.ICarteControl.CalquesControl
        Get
            Return mCalquesControl
        End Get
        Set(ByVal value As Formes.Calques.CalqueControl)
            mCalquesControl = value
        End Set
    End Property

    ''' <summary>
    ''' The setter converts with CType to Base.MyCartes, so assigning an ICarte of any other class
    ''' throws InvalidCastException rather than being stored.
    ''' </summary>
    Public Property Carte As Base.Divers.ICarte Implements Selrazo.Carte.Base.Divers.ICarteControl.Carte
        Get
            Return mCarte
        End Get
        Set(ByVal value As Base.Divers.ICarte)
            mCarte = CType(value, Base.MyCartes)
        End Set
    End Property

    Public Property SelPoint As PointF Implements Selrazo.Carte.Base.Divers.ICarteControl.SelPoint
        Get
            Return mSelPoint
        End Get
        Set(ByVal value As PointF)
            mSelPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Has no backing field of its own: it reads and writes the control's Size, so setting it
    ''' resizes the control itself.
    ''' </summary>
    Public Property SizeControl As Size Implements Selrazo.Carte.Base.Divers.ICarteControl.SizeControl
        Get
            Return Me.Size
        End Get
        Set(ByVal value As Size)
            Me.Size = value
        End Set
    End Property

    Public Property IsLockZoom As Boolean Implements Selrazo.Carte.Base.Divers.ICarteControl.IsLockZoom
        Get
            Return mIsLockZoom
        End Get
        Set(ByVal value As Boolean)
            mIsLockZoom = value
        End Set
    End Property

    Public Property IsLockProgress As Boolean Implements Selrazo.Carte.Base.Divers.ICarteControl.IsLockProgress
        Get
            Return mIsLockProgress
        End Get
        Set(ByVal value As Boolean)
            mIsLockProgress = value
        End Set
    End Property

    ''' <summary>
    ''' The setter converts with CType to MyPBox, so a plain PictureBox that is not a MyPBox throws
    ''' InvalidCastException; the getter hands back the same object the setter stored.
    ''' </summary>
    Public Property Picture As PictureBox Implements Selrazo.Carte.Base.Divers.ICarteControl.Picture
        Get
            Return P
        End Get
        Set(ByVal value As PictureBox)
            P = CType(value, MyPBox)
        End Set
    End Property

    Public Property ClipRectangle As Rectangle Implements Selrazo.Carte.Base.Divers.ICarteControl.ClipRectangle
        Get
            Return mClipRectangle
        End Get
        Set(ByVal value As Rectangle)
            mClipRectangle = value
        End Set
    End Property

    Private Sub InitialiseBarresOutils()

        ' All of the toolbar setup is done by InitBoutonsXML.
        InitBoutonsXML()

    End Sub

    ''' <summary>
    '''Afficher les boutons d'un titre sur le control Pbox.
    ''' </summary>
    ''' <param name="Titre">Text des boutons devant être affichés.</param>
    ''' <summary>
    ''' Shows the band, or hides it when it is shown: the toolbar menu entries toggle their band.
    ''' </summary>
    Public Sub AfficherBarreOutils(ByVal B As Utilities.Symboles.MySymboleButtonBand)
        ' BarresChanged runs after every toggle, both when the band is shown and when it is
        ' hidden.
        B.Visible = Not B.Visible
        BarresChanged()
    End Sub

    Public Sub AfficherBarreOutils(ByVal Titre As String)

        Dim I As Integer
        ' Linear search on the band Text: only the first band whose Text equals Titre is toggled,
        ' and nothing happens when no band matches.
        For I = 0 To mSymbolesButtonBandXml.Count - 1

            If mSymbolesButtonBandXml.Item(I).Text = Titre Then
                AfficherBarreOutils(mSymbolesButtonBandXml.Item(I))
                Exit For
            End If

        Next

    End Sub

    ''' <summary>
    ''' 
    ''' Affiche la propridtés principales des symboles de la barre .
    ''' </summary>
    Public Sub ProprietesBarreOutils()


        ' The property display is handled entirely by the band collection.
        Me.mSymbolesButtonBandXml.SetProprietes()

    End Sub

    ''' <summary>
    '''Initialiser les boutons livré dans le XML.
    ''' </summary>
    Private Sub InitBoutonsXML()

        ' Resources are read from the assembly running this code, so both XML files must be
        ' embedded in it under exactly these names.
        Dim A As Assembly = Assembly.GetExecutingAssembly

        Dim S As System.IO.Stream


        ' Clearing first means a second call reloads the bands instead of appending duplicates to
        ' them.
        mSymbolesButtonBandXml.Clear()
        'Les boutons sont toujours stockés en début de tableau 

        Dim X As XPath.XPathDocument

        ' GetManifestResourceStream returns Nothing when no resource has that name. The action
        ' file is read before the bands file, which keeps the order the note above relies on.
        S = A.GetManifestResourceStream("Selrazo.Carte.ActionBouton.xml")
        X = New XPath.XPathDocument(S)

        '**************************************************
        mSymbolesButtonBandXml.SetXMLBoutons(X)
        '**************************************************

        S = A.GetManifestResourceStream("Selrazo.Carte.BarresBouton.xml")
        X = New XPath.XPathDocument(S)

        '**************************************************
        mSymbolesButtonBandXml.SetXML(X)
        ' LoadBarresXML comes after SetXML, so it works on the bands document that was just set.
        mSymbolesButtonBandXml.LoadBarresXML()
        '**************************************************

    End Sub

    '******************************************
    '******************************************
    'Partie des boutons
    Public Sub SetZoomPotarValue()

        ' Sets every band of type Zoom, not just the first, to the current zoom as a percentage.
        ' For example, a ZoomFactor of 1.5 gives 150. mCarte must already exist, because its
        ' ZoomFactor is read.
        Dim I As Integer
        Dim sbr As Utilities.Symboles.MySymboleButtonBand
        For I = 0 To mSymbolesButtonBandXml.Count - 1
            sbr = mSymbolesButtonBandXml.Item(I)
            If sbr.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
                sbr.SetZoomValue(Me.mCarte.ZoomFactor * 100)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same as the overload above, but first replaces the value array of item 0 of each Zoom band
    ''' with L, so each Zoom band needs at least one item.
    ''' </summary>
    Public Sub SetZoomPotarValue(ByVal L As List(Of Double))

        Dim I As Integer
        Dim sbr As Utilities.Symboles.MySymboleButtonBand
        For I = 0 To mSymbolesButtonBandXml.Count - 1
            sbr = mSymbolesButtonBandXml.Item(I)
            If sbr.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
                sbr.Item(0).mValueArray = L
                sbr.SetZoomValue(Me.mCarte.ZoomFactor * 100)
            End If
        Next

    End Sub

    Public Sub SymboleButtonBand_IndexClick(ByVal Index As Integer) Handles mSymbolesButtonBandXml.IndexClick

        ' Index is the numeric code sent by the button collection. Codes without a Case, such as
        ' 7, 8 or 23 to 29, fall through and do nothing. Codes 14 and 41 both call SetSchema.
        Select Case Index
            Case 1 'Mode Normal
                PassageModeNormal()
            Case 2 'Mode Principal
                PassageModeMain()
            Case 3 'Afficher Boite dialogue ZOOM
                Formes.Tools.ToolWindowFactory.AfficherToolsZoom(Me)
            Case 4 'Agrandir Carte
                PassageModeZoom(Fonctions.ZoomSens.Agrandir)
            Case 5 'Réduire Carte
                PassageModeZoom(Fonctions.ZoomSens.Reduire)
            Case 6 'Déplacer Carte
                PassageModeDeplacementPucesCarte()
            Case 9 'Créer Cartouche
                Titres()
            Case 10 'Afficher Intérieur Zones
                InterieurZones()
            Case 11 'Afficher Bordures Zones
                Bordures()
            Case 12 'Créer Légende
                Legendes()
            Case 13 'Créer Mise en Page
                MiseEnPage()
            Case 14 'Créer Schéma
                SetSchema()
            Case 15 'Gestions des Infos Bulles
                InfosBulles()
            Case 16 'Gestions des canvas (titre,sélection,elastic,etc...)
                AffichageBandeau()
            Case 17 'Gestions Arriere Plan
                GestionArrierePlan()
            Case 18 'Gestionde la liste des images
                GestionImages()
            Case 19 'Gerer les automatismes
                Automatisation()
            Case 20 'Echelle
                Echelle()
            Case 21
                LissageCouleurs()
            Case 22
                AjouterIdentifiantIA()


            Case 30 'Polygones
                DessinPolygones()
            Case 31 'Réseaux
                DessinDeReseaux()
            Case 32 'Points
                DessinGestionVilles()
            Case 33 'Cercles
                DessinCercles()
            Case 34 'Flux
                DessinFlux()
            Case 35 'Rasters
                GestionRasters()

            Case 40 'Réaliser quartiles
                CreeClasseQuartiles()
            Case 41 'Préparer Schéma
                SetSchema()
            Case 42 'Analyser par Batons
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons)
            Case 43 'Analyser par Disques
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques)
            Case 44 'Analyser par Pies
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs)
            Case 45 'Analyser par Pies
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.SecteursAffrontes)
            Case 46 'Analyser par Symbole
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Symboles)
            Case 47 'Analyse par Taille Etiquettes
                Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.TailleEtiquettes)
            Case 48 'Créer Etiquettes
                Etiquettes()
            Case 50 'Changer de Variables d'ID
                ChangeVariableIdentifiant()
            Case 51 'Changer de Variables d'Analyse
                ChangerDeVariableDAnalyse()

            Case 60 'Afficher Calques
                AfficherCalques()
            Case 61 'Panel Données
                AfficherPanelDonnees()
            Case 62 'Projeter Coordonnées
                AfficherProjections()
            Case 63 'Configurarion
                ' The dialogs in cases 63 to 65 are modal, so this handler does not return until
                ' they are closed.
                Dim F As New Global.SELRAZO.Windows.Forms.Library
                F.ShowDialog()
            Case 64 'Editeur de Macro
                Dim F As New Utilities.Symboles.EditeurActionPersonnalisee("")
                F.ShowDialog()
            Case 65 'Journal
                Dim NomJournal As String = Config.Déclarations.CONFIG.JOURNAL.mFile
                ' The journal window opens only when the configured journal file exists; otherwise
                ' the button has no visible effect.
                If IO.File.Exists(NomJournal) Then
                    Dim F As New Formes.Configuration.MyJournal(NomJournal)
                    F.ShowDialog()
                End If
            Case 66 'Information Licence
                SetLicence(False)
            Case 67 'Sortir
                ' Leaving is left to whatever handles the Break event; this control only raises
                ' it.
                RaiseEvent Break()

            Case 70
                Me.CreerCouchePoints()
            Case 71
                Me.CreerCoucheReseaux()
            Case 72
                Me.CreerCouchePolygones()
            Case 73
                Me.CreerCoucheCercles()
            Case 74
                Me.CreerCoucheFlux()
            Case 75
                Me.RechercherAdresses()


        End Select

    End Sub

    'déclanchement des actions liées aux boutons renvoyant un texte
    Public Sub SymboleButtonBand_ActionPersonnalise(ByVal Code As String) Handles mSymbolesButtonBandXml.ActionPersonnalise

        ' The text attached to a custom button goes straight to onCompile with both flags False.
        Me.onCompile(Code, False, False)

    End Sub

    Public Sub SymboleButtonBand_Click(Sender As Utilities.Symboles.MySymboleButtonBand, value As Double) Handles mSymbolesButtonBandXml.Click

        ' A plain click on a Deplacement band switches to main mode, and on a Zoom band it zooms
        ' to the value the band reports. Other band types are ignored.
        If Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Deplacement Then
            PassageModeMain()
        ElseIf Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
            ' A new MyZoom is created for each click and disposed as soon as the single operation
            ' ends. The same pattern is used in the arrow handlers below.
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Z.ZoomTo(value, True)
            Z.Dispose()
        End If

    End Sub

    Public Sub SymboleButtonBand_ClickLeft(Sender As Utilities.Symboles.MySymboleButtonBand, value As Double) Handles mSymbolesButtonBandXml.ClickLeft

        If Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
            ' Each arrow press pans by a quarter of the map size. For example, mWidth 800 gives
            ' Point(200, 0). The quotient is rounded to an integer when it becomes a Point
            ' coordinate. Left uses +x, Right −x, Up +y and Down −y.
            Z.MoveTo(New Point(mCarte.mWidth / 4, 0), True)
            Z.Dispose()
        End If

    End Sub

    Public Sub SymboleButtonBand_ClickRight(Sender As Utilities.Symboles.MySymboleButtonBand, value As Double) Handles mSymbolesButtonBandXml.ClickRight

        If Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
            ' The negated quarter width, e.g. Point(−200, 0) for an mWidth of 800.
            Z.MoveTo(New Point(-mCarte.mWidth / 4, 0), True)
            Z.Dispose()
        End If

    End Sub

    Public Sub SymboleButtonBand_ClickUp(Sender As Utilities.Symboles.MySymboleButtonBand, value As Double) Handles mSymbolesButtonBandXml.ClickUp

        If Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
            ' A vertical move uses a quarter of mHeight. For example, mHeight 600 gives Point(0,
            ' 150).
            Z.MoveTo(New Point(0, mCarte.mHeight / 4), True)
            Z.Dispose()
        ElseIf Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Z.ZoomTo(value, True)
            Z.Dispose()
        End If

    End Sub

    Public Sub SymboleButtonBand_ClickDown(Sender As Utilities.Symboles.MySymboleButtonBand, value As Double) Handles mSymbolesButtonBandXml.ClickDown

        If Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
            ' The negated quarter height, e.g. Point(0, −150) for an mHeight of 600.
            Z.MoveTo(New Point(0, -mCarte.mHeight / 4), True)
            Z.Dispose()
        ElseIf Sender.mType = Utilities.Symboles.MySymboleButtonBand.TypeBarres.Zoom Then
            Dim Z As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Z.ZoomTo(value, True)
            Z.Dispose()
        End If

    End Sub
    '******************************************
    '******************************************

    Public Sub AjouteCouche(ByVal PathSELRAZO As String)
        ' The existence check is made on the SELRAZO path, not on the derived msh path. A missing
        ' file makes the call do nothing.
        If IO.File.Exists(PathSELRAZO) Then
            ' Replaces the extension with "msh", whatever its length, e.g. "Zones.abc" gives
            ' "Zones.msh". The MSH and SELRAZO files must share the name and folder.
            Dim path As String = IO.Path.ChangeExtension(PathSELRAZO, "msh")
            ' With no map loaded, the msh file becomes the map itself, not an added layer.
            If mCarte Is Nothing Then
                Me.OuvreMSH(path, "", True)
            Else

                Dim CI As Couches.MyCoucheFactory
                CI = Me.GetIAFromPathMSH(path)
                ' A layer that is already loaded is made visible again instead of being loaded a
                ' second time.
                If CI Is Nothing Then
                    Me.AjouteMSH(path, "", True)
                Else
                    CI.IsCoucheVisible(True) = True
                    Me.P.Invalidate()
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike AjouteCouche, this takes the msh path directly, with no extension swap. The layer's
    ''' data is bound again, then DCBind runs.
    ''' </summary>
    Public Sub ChangeCoucheData(ByVal PathMSH As String)
        If mCarte Is Nothing Then Exit Sub
        If IO.File.Exists(PathMSH) = False Then Exit Sub

        Dim CI As Couches.MyCoucheFactory
        CI = Me.GetIAFromPathMSH(PathMSH)
        If CI Is Nothing Then Exit Sub

        CI.DataBind(False)
        Me.DCBind()


    End Sub


    ''' <summary>
    ''' The file check is made on the new path, while the lookup uses the old one. So the renamed
    ''' file must already exist on disk before this is called.
    ''' </summary>
    Public Sub RenameCouche(ByVal oldPathMSH As String, ByVal NewPathMSH As String)

        If mCarte Is Nothing Then Exit Sub
        If IO.File.Exists(NewPathMSH) = False Then Exit Sub

        Dim CI As Couches.MyCoucheFactory
        CI = Me.GetIAFromPathMSH(oldPathMSH)

        If CI Is Nothing Then Exit Sub

        CI.RenameCouche(NewPathMSH)


    End Sub

    Public Sub RemoveCoucheActive()

        ' The target is whatever GetCoucheFactorySelected returns; with no selected layer the call
        ' does nothing.
        Dim ia As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected

        If ia Is Nothing Then Exit Sub
        RemoveCouche(ia)

    End Sub

    Public Sub RemoveCouche(ByVal IA As Couches.MyCoucheFactory)
        If IA Is Nothing Then Exit Sub

        'supprimer la couche de la carte
        Dim T As Fonctions.TypeDeParent = IA.TypeParent
        If T = Fonctions.TypeDeParent.Carte Then
            ' On OK the default map is loaded. On any other answer mCarte.RemoveCouche runs and
            ' the whole display is rebuilt, docked items included.
            If CONFIG.LANGMESSAGES.GetOkCancel("Carte.4") = DialogResult.OK Then
                LoadCarteDefaut()
            Else
                mCarte.RemoveCouche()
                Me.BindNomGroupes()
                Me.Reset()
                mCarte.mDockManager.RedrawAll()
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
            End If


        Else
            ' Calques are removed before the list entry, which is removed by NomCouche. The legend
            ' is then redrawn before the final bitmap.
            IA.RemoveCalques()
            mCarte.mListeCouches.Remove(IA.NomCouche)


            Me.BindNomGroupes()
            Me.Reset()
            mCarte.mListeCouches.RedrawLegende()
            mCarte.RedrawBMPFinal()
            Me.P.Invalidate()

        End If

    End Sub
    ''' <summary>
    ''' Also takes an msh path directly. When no layer matches, CI is Nothing and the overload above
    ''' returns at its null check.
    ''' </summary>
    Public Sub RemoveCouche(ByVal PathMSH As String)
        If mCarte Is Nothing Then Exit Sub
        If IO.File.Exists(PathMSH) = False Then Exit Sub

        Dim CI As Couches.MyCoucheFactory
        CI = Me.GetIAFromPathMSH(PathMSH)
        RemoveCouche(CI)

    End Sub

    ''' <summary>
    ''' Only hides the layer: it stays in mCarte.mListeCouches and can be shown again by
    ''' AjouteCouche. The final bitmap is redrawn, but not the legend.
    ''' </summary>
    Public Sub CacheCouche(ByVal PathSELRAZO As String)
        If mCarte Is Nothing Then Exit Sub
        If IO.File.Exists(PathSELRAZO) = False Then Exit Sub

        ' Same extension swap as in AjouteCouche, e.g. "Zones.abc" gives "Zones.msh".
        Dim path As String = IO.Path.ChangeExtension(PathSELRAZO, "msh")

        Dim IA As Couches.MyCoucheFactory
        IA = Me.GetIAFromPathMSH(path)

        If IA Is Nothing Then Exit Sub

        IA.IsCoucheVisible(True) = False
        mCarte.RedrawBMPFinal()
        Me.P.Invalidate()


    End Sub

    ''' <summary>
    ''' Looks the layer up by the same SELRAZO-to-msh swap as CacheCouche and leaves the activation
    ''' itself to the layer.
    ''' </summary>
    Public Sub ActiverCouche(ByVal PathSELRAZO As String)
        If mCarte Is Nothing Then Exit Sub
        If IO.File.Exists(PathSELRAZO) = False Then Exit Sub

        ' Same extension swap as in AjouteCouche.
        Dim path As String = IO.Path.ChangeExtension(PathSELRAZO, "msh")

        Dim IA As Couches.MyCoucheFactory
        IA = Me.GetIAFromPathMSH(path)
        If IA Is Nothing Then Exit Sub

        IA.ActiverCouche()

    End Sub

    ''' <summary>
    ''' Ajouter une Couche définie par son fichier MSH
    ''' </summary>
    ''' <param name="Path">Path pointe un fichier MSH.</param>
    ''' <remarks>Les fichier MSH et SELRAZO doivent avoir le même nom et se trouver dans le même répertoire.</remarks>
    Public Function AjouteMSH(ByVal Path As String, ByVal NomCouche As String, ByVal Redessine As Boolean) As Couches.MyCoucheFactory

        ' Unlike AjouteCouche, this never creates a map: without one it shows a warning and
        ' returns Nothing.
        If mCarte Is Nothing Then
            CONFIG.LANGMESSAGES.GetAvertissement("Carte.5")
            Exit Function
        End If

        ' Progress starts before loading. If Lance or GenereSyntaxeAJOUTERCOUCHE throws, progress
        ' is ended, the exception message is shown and Nothing is returned.
        onDemarreProgress()

        Dim ML As New Formats.MSH.MyMSH
        Try

            ML.Lance(mCarte, Path, NomCouche)
            ' The AJOUTERCOUCHE syntax is produced only after Lance has succeeded.
            GenereSyntaxeAJOUTERCOUCHE(Path, NomCouche)
        Catch ex As Exception
            onFinProgress()
            CONFIG.LANGMESSAGES.GetAvertissement(ex.Message)
            'Afficher un mess.
            Exit Function
        End Try


        ' Group names are refreshed whether or not Redessine asks for a redraw.
        Me.BindNomGroupes()

        If Redessine = True Then

            If ML.IA IsNot Nothing Then
                ' When a redraw is asked for, the progress bar is set up with 2 and restarted
                ' around the layer redraw and the final bitmap redraw.
                InitialiseProgressBar(2)
                onDemarreProgress()
                ML.IA.ReDrawIA()

                'Actualiser la carte 
                mCarte.RedrawBMPFinal()
                onFinProgress()

                'ReDessiner gette couche
                P.Invalidate()

            End If

        End If

        onFinProgress()

        ' Returns ML.IA, which is Nothing when Lance produced none. With Redessine False the layer
        ' is added but not drawn.
        Return ML.IA

    End Function

    ''' <summary>
    ''' With no map, the file is opened as the map with a wait cursor. Otherwise a dialog offers
    ''' three choices: Add1 replaces the map, Add2 adds a layer and Add3 adds a map background. If
    ''' the dialog is not closed with OK, nothing happens.
    ''' </summary>
    Public Sub OuvreChoixMSH(ByVal Path As String, ByVal msg As Boolean)

        If mCarte Is Nothing Then
            P.Cursor = Cursors.WaitCursor
            OuvreMSH(Path, "", True)
            P.Cursor = Cursors.Default
        Else
            'Souhaitez vous remplacer votre carte ?
            Dim F As New Formes.Transformations.ChoixOuvertureMSH
            If F.ShowDialog = DialogResult.OK Then
                If F.Add1.Checked = True Then
                    ' When msg is True the user is asked about saving first. Yes saves through
                    ' EnregistrerMICSous and stops if that returns False; No goes on without
                    ' saving; Cancel stops.
                    If msg = True Then
                        'Souhaitez vous enregistrer vos modificatios ?
                        Select Case CONFIG.LANGMESSAGES.GetOuiNonAnnuler("Carte.111")
                            Case DialogResult.Yes
                                If Not EnregistrerMICSous() Then Exit Sub
                            Case DialogResult.Cancel
                                Exit Sub
                        End Select
                    End If
                    P.Cursor = Cursors.WaitCursor
                    OuvreMSH(Path, "", True)
                    P.Cursor = Cursors.Default
                ElseIf F.Add2.Checked = True Then
                    P.Cursor = Cursors.WaitCursor
                    AjouteMSH(Path, "", True)
                    P.Cursor = Cursors.Default
                ElseIf F.Add3.Checked = True Then
                    AjouterFondDeCarteMSH(Path, "")
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the upper-cased SELRAZO paths of the map and then of each layer in list order.
    ''' Entries without a TableSELRAZO are skipped, and the list is empty when no map is loaded.
    ''' </summary>
    Public Function GetListePathSELRAZOToUpperOpened() As Config.MyStringArray

        Dim L As New Config.MyStringArray

        ' "mCarte Is Nothing = False" evaluates as (mCarte Is Nothing) = False, that is, mCarte
        ' IsNot Nothing.
        If mCarte Is Nothing = False Then
            If mCarte.TableSELRAZO Is Nothing = False Then L.Add(mCarte.TableSELRAZO.Fichier.ToUpper)

            Dim ii As KeyValuePair(Of String, Couches.MyCoucheFactory)
            For Each II In mCarte.mListeCouches
                If II.Value.TableSELRAZO Is Nothing = False Then L.Add(II.Value.TableSELRAZO.Fichier.ToUpper)
            Next

        End If

        Return L

    End Function

    ''' <summary>
    ''' Uses the same order and the same TableSELRAZO filter as GetListePathSELRAZOToUpperOpened:
    ''' the map first, then the layers in list order. Index i of both lists describes the same
    ''' layer, so keep the two loops in step.
    ''' </summary>
    Public Function GetListeIAVisible() As Config.MyBooleanArray

        Dim L As New Config.MyBooleanArray

        If mCarte Is Nothing = False Then
            ' Each entry reads visibility with the argument False, while the show and hide methods
            ' above set it with True.
            If mCarte.TableSELRAZO Is Nothing = False Then L.Add(mCarte.IsCoucheVisible(False))

            Dim ii As KeyValuePair(Of String, Couches.MyCoucheFactory)
            For Each II In mCarte.mListeCouches
                If II.Value.TableSELRAZO Is Nothing = False Then L.Add(II.Value.IsCoucheVisible(False))
            Next

        End If

        Return L


    End Function

    ''' <summary>
    ''' Returns the loaded layer, or the map itself, whose SELRAZO file matches the msh path. It
    ''' returns Nothing when no map is loaded, when reading the msh info fails (after a warning) or
    ''' when nothing matches.
    ''' </summary>
    Public Function GetIAFromPathMSH(ByVal Path As String) As Couches.MyCoucheFactory

        If mCarte Is Nothing Then
            Return Nothing
        End If

        Dim MI As New Formats.MSH.MyMSHInfo

        Try
            ' The msh header is read first so that its shape type is known before the comparison.
            MI.Lance(Path)
        Catch ex As Exception

            CONFIG.LANGMESSAGES.GetAvertissement(ex.Message)
            'Afficher un mess.
            Exit Function
        End Try

        ' Drops the last four characters (the ".msh" extension), upper-cases the rest and appends
        ' ".SELRAZO", e.g. "c:\d\Zones.msh" gives "C:\D\ZONES.SELRAZO". Both sides of the
        ' comparisons below are upper-cased, so the match ignores case.
        Path = Path.Substring(0, Path.Length - 4).ToUpper & ".SELRAZO"

        ' The map itself can match only when the msh holds polygons. When it matches, it wins over
        ' any layer with the same file.
        If MI.Shape = Formats.MSH.MyMSHInfo.ShapesEnum.Polygon Then
            If mCarte.TableSELRAZO Is Nothing = False Then
                If mCarte.TableSELRAZO.Fichier.ToUpper = Path Then
                    Return mCarte
                End If
            End If
        End If

        ' Layers are scanned in list order and the first match is returned. For example,
        ' "c:\d\Zones.msh" matches a layer whose table file is "C:\d\zones.SELRAZO".
        For Each ii In mCarte.mListeCouches
            If ii.Value.TableSELRAZO Is Nothing = False Then
                If ii.Value.TableSELRAZO.Fichier.ToUpper = Path Then
                    Return ii.Value
                End If
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Expects at least one path, because Item(0) is always read on the open branches. The first
    ''' path becomes the map and each later path is added as a layer, so a single path adds nothing
    ''' more.
    ''' </summary>
    Public Sub OuvreChoixMSH(ByVal Path As List(Of String), ByVal msg As Boolean)

        If mCarte Is Nothing Then
            P.Cursor = Cursors.WaitCursor
            If Path.Count = 1 Then
                OuvreMSH(Path.Item(0), "", True)
            Else
                OuvreMSH(Path.Item(0), "", True)
            End If

            For I As Integer = 1 To Path.Count - 1
                If I < Path.Count - 1 Then
                    AjouteMSH(Path.Item(I), "", True)
                Else
                    AjouteMSH(Path.Item(I), "", True)
                End If
            Next
            P.Cursor = Cursors.Default
        Else
            'Souhaitez vous remplacer votre carte ?
            Dim F As New Formes.Transformations.ChoixOuvertureMSH
            If F.ShowDialog = DialogResult.OK Then
                If F.Add1.Checked = True Then
                    If msg = True Then
                        'Souhaitez vous enregistrer vos modificatios ?
                        Select Case CONFIG.LANGMESSAGES.GetOuiNonAnnuler("Carte.111")
                            Case DialogResult.Yes
                                If Not EnregistrerMICSous() Then Exit Sub
                            Case DialogResult.Cancel
                                Exit Sub
                        End Select
                    End If

                    P.Cursor = Cursors.WaitCursor
                    If Path.Count = 1 Then
                        OuvreMSH(Path.Item(0), "", True)
                    Else
                        OuvreMSH(Path.Item(0), "", True)
                    End If

                    For I As Integer = 1 To Path.Count - 1
                        If I < Path.Count - 1 Then
                            AjouteMSH(Path.Item(I), "", True)
                        Else
                            AjouteMSH(Path.Item(I), "", True)
                        End If
                    Next
                    P.Cursor = Cursors.Default
                ElseIf F.Add2.Checked = True Then

                    ' On the add branch every path, including the first, becomes a layer of the
                    ' current map.
                    P.Cursor = Cursors.WaitCursor
                    For I As Integer = 0 To Path.Count - 1
                        If I < Path.Count - 1 Then
                            AjouteMSH(Path.Item(I), "", True)
                        Else
                            AjouteMSH(Path.Item(I), "", True)
                        End If
                    Next
                    P.Cursor = Cursors.Default

                ElseIf F.Add3.Checked = True Then
                    ' Backgrounds cannot be added from a list of files: this choice only shows a
                    ' warning and loads nothing.
                    CONFIG.LANGMESSAGES.GetAvertissement("Carte.25")
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Sauvegarde des paramètres de la carte dans un Fichier XML.
    ''' </summary>
    ''' <param name="Path">Chemin du fichier XML.</param>
    Private Sub SaveXML(ByVal Path As String)

        ' With no map loaded nothing is written.
        If mCarte Is Nothing Then Exit Sub
        mCarte.SaveXML(Path)

    End Sub

    ''' <summary>
    ''' Chargement des paramètres de la carte à l'aide dun Fichier XML.
    ''' </summary>
    ''' <param name="Path">Chemain du fichier XML.</param>
    Private Sub OuvreXML(ByVal Path As String)

        ' A missing map is created and linked to this control before loading, and it stays even if
        ' loading then fails.
        If mCarte Is Nothing Then
            mCarte = New Selrazo.Carte.Base.MyCartes
            mCarte.SetPictureBox(Me)
        End If

        onDemarreProgress()

        Try
            ' After a load, the zoom is reset to 1 and the zoom bands are synced, so they show
            ' 100.
            mCarte.SetOpenXML(Path, False)
            mCarte.ZoomFactor = 1
            Me.SetZoomPotarValue()
            onFinProgress()
        Catch ex As Exception
            onFinProgress()
            ' The warning joins the text for message key Carte.11 with the exception message and
            ' its stack trace.
            CONFIG.LANGMESSAGES.GetAvertissement(CONFIG.LANGMESSAGES.GetStringByNumber("Carte.11") & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try


    End Sub

End Class
