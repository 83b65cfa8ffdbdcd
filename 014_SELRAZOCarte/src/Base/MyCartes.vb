' MyCartes is the map itself: a layer factory whose own items are the map's zones, holding the
' vector layer list, the furniture (scale, north arrow, titles, tables, inserts, images,
' isochrones, GPS traces, cards) and the stack of bitmap layers that make up the final picture.
' The constructor wires each part back to the map, and InitialiseCalques seeds the bitmap stack
' and hooks its change events to the attached control. GetXML writes one Carte element, and SetXML
' reads the same element names back in roughly the same order. SetOpenXML loads a file and then
' rebuilds legends and bitmaps under redraw locks. Item(ID) finds a zone through the ID index
' first and then by a scan that restarts at the last hit.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Base.Divers
Imports MyBMPCalque = Selrazo.Carte.Base.Divers.MyBMPCalque
Imports MyBMPCalques = Selrazo.Carte.Base.Divers.MyBMPCalques
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Geo
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Config
Imports Selrazo.Config.MyXML
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities

Namespace Base
Partial Public Class MyCartes
    Inherits MyCoucheFactory
    Implements Base.Divers.ICalque, IDrawable, ITableauAble, ICarte


#Region "Membres"

    ''' <summary>
    ''' Backing field of CarteControl and Picture. It stays Nothing until a control is attached,
    ''' which is why ChangeCalque, SetOpenXML and RemoveFiche test it before use.
    ''' </summary>
    Public mP As CartesControl

    ''' <summary>
    ''' The vector layers. The constructor sets their parent, SetXML clears and refills them, and
    ''' the Polygones, Reseaux, Cercles, Flux and Points properties read straight through to it.
    ''' </summary>
    Public mListeCouches As MyListeCouches
    <NonSerialisable()> Public mFileIDs As SELRAZO.Config.Index.MyRowIDArray
    Public mRasters As MyGroupesRasters
    Public mDockManager As MyDockManager
    Public mEchelle As MyEchelle
    Public mFlecheNord As MyFlecheNord
    Public mTableaux As MyTableaux
    Public mTitre2 As MyTitre2s
    Public mEncart As MyEncarts
    Public mTracesGPS As MyTracesGPS
    Public mGraphiques As Couches.Graphiques.MyGraphiques

    ''' <summary>
    ''' Size in pixels. SetPictureBox copies it from the control, SetXML reads it from Width and
    ''' Height, and SetOpenXML passes it to ReDrawSansBMPFinal.
    ''' </summary>
    Public mWidth As Integer
    Public mHeight As Integer
    ''' <summary>
    ''' Drawing frame, written as CadreX, CadreY, CadreWidth and CadreHeight. SetXML reads the last
    ''' three only when CadreX is present and expects all four together.
    ''' </summary>
    Public mCadreDessin As Rectangle

    ''' <summary>
    ''' Both rectangles are written as four elements each, and GetXMLRectangle requires all four
    ''' when reading. Bounds is also exposed as CarteBounds.
    ''' </summary>
    Private mOrigineBounds, mBounds As MyRectangleF
    ''' <summary>
    ''' Starts at 1 in the constructor.
    ''' </summary>
    Public mZoomFactor As Double
    Private mRectangleEncart As MyRectangleF
    Public mBackGround As MyCadreBackground
    Public mOpenRaster As MyOpenRaster
    Private mLockRedrawFinal As Boolean

    ''' <summary>
    ''' SetOpenXML saves this flag, clears it while a load from undo runs, and restores it once the
    ''' bitmaps are rebuilt.
    ''' </summary>
    Public mIsUndoRedoPossible As Boolean
    Private mIsAsync As Boolean

    Public mIsochrone As Couches.Isochrones.MyIsochrones
    Public mImages As Couches.Images.MyImages

    ''' <summary>
    ''' The bitmap layer stack. After InitialiseCalques(True), adding or removing an entry calls
    ''' ChangeCalque. The first two entries are always the background and frame layers.
    ''' </summary>
    <NonSerialisable()> Public ListeBMP As MyBMPCalques
    <NonSerialisable()> Public BMPFinal As MyBMPCalque
    Public mEtiquettes As Couches.MyEtiquettes
    Public mObjets As Couches.Objets.MyGroupesObjets
    Public mIcones As Couches.Icones.MyIcones
    ''' <summary>
    ''' Pinned cards. Each entry is a clone made by AddFiche and carries handlers back to
    ''' RemoveFiche and RedrawFichesTotal.
    ''' </summary>
    Public mFiches As List(Of MyFiche)
    ''' <summary>
    ''' Template card. Its Epingle event pins a copy through AddFiche, and GetXML writes it ahead of
    ''' the Fiches list.
    ''' </summary>
    Public onFiche As MyFiche
    Public mDem As Formats.Externes.MyDEM
    Public mMeridiens As MyMeridiens
    Public mParalleles As MyParalleles
    Public mGlobe As MyGlobe
    Public mCarte3D As Couches.Carte3D.MyCarte3D
    Public mCarroyage As Discretisation.MyCarroyage
    Public mTransform As Transformations.MyTransforms

    Public LabelValeur As String
    Public LibelleCarte As String
    Public IDCarte As String
    Public NiveauCarte As Fonctions.NiveauCarte
    Public NiveauDetail As Fonctions.NiveauCarte
    Public IsBandeauIGN As Boolean
    Public TexteBandeauIGN As String
    Public PoliceBandeauIGN As Font
    Public CouleurBandeauIGN As Color
    Public OrientationBandeau As Fonctions.Orientation

    ''' <summary>
    ''' Position of the last zone found by Item(ID). The next search starts scanning from here.
    ''' </summary>
    <NonSerialisable()> Public iAccel As Integer
    <NonSerialisable()> Public IsLock As Boolean
    Public mIsComplet As Boolean
    Public mIsEvaluation As Boolean
    Public mIsExpire As Boolean
    Public IsReflected As Integer
    Public IsTreeQuadLoading As Boolean
    Private mLockTreeQuadAsync As Boolean

#End Region

    Public Event DessinChanged() Implements ICarte.DessinChanged

    ''' <summary>
    ''' Builds a complete map, including the two base bitmap layers and their handlers.
    ''' </summary>
    Public Sub New()
        Me.New(True)
    End Sub

    ''' <summary>
    ''' Creates the map's furniture and layer lists. With Init False (a clone in the making) the
    ''' layer list gets no default layers and no handlers: the caller copies its own or calls
    ''' InitialiseCalques(True).
    ''' </summary>
    Public Sub New(ByVal Init As Boolean)
        MyBase.New()
        mListeCouches = New MyListeCouches
        mListeCouches.SetParentCarte(Me)
        ' The zones' default background comes from the configured default zone settings.
        Back = New Utilities.Dessin.MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.DefautZone)
        mFileIDs = New SELRAZO.Config.Index.MyRowIDArray
        mBackGround = New MyCadreBackground
        mBackGround.Oc = Me
        mRasters = New MyGroupesRasters
        mRasters.SetParentCarte(Me)
        mOpenRaster = New MyOpenRaster
        mOpenRaster.SetParentCarte(Me)
        mDockManager = New MyDockManager
        mDockManager.oC = Me
        mEchelle = New MyEchelle
        mEchelle.oC = Me
        mFlecheNord = New MyFlecheNord
        mFlecheNord.oC = Me
        mTableaux = New MyTableaux
        mTitre2 = New MyTitre2s
        mEncart = New MyEncarts
        mEncart.SetParentCarte(Me)
        mTracesGPS = New MyTracesGPS
        mGraphiques = New Couches.Graphiques.MyGraphiques
        mIsochrone = New Couches.Isochrones.MyIsochrones
        mImages = New Couches.Images.MyImages
        mEtiquettes = New Couches.MyEtiquettes
        mObjets = New Couches.Objets.MyGroupesObjets
        mIcones = New Couches.Icones.MyIcones
        mFiches = New List(Of MyFiche)
        onFiche = New MyFiche
        mMeridiens = New MyMeridiens
        mParalleles = New MyParalleles
        mGlobe = New MyGlobe
        mCarte3D = New Couches.Carte3D.MyCarte3D
        mCarroyage = New Discretisation.MyCarroyage
        mTransform = New Transformations.MyTransforms
        ' Traces get their parent only after every other part exists. SetXML repeats this call
        ' before reading traces.
        mTracesGPS.SetParentCarte(Me, False, False)
        mZoomFactor = 1
        BMPFinal = New MyBMPCalque
        PoliceBandeauIGN = New Font("Arial", 8)
        CouleurBandeauIGN = Color.Black
        IsReflected = 1
        ListeBMP = New MyBMPCalques
        ListeBMP.SetParent(Me)
        ' With Init False, ListeBMP stays empty and no event is hooked.
        If Init Then InitialiseCalques(True)
    End Sub

    ''' <summary>
    ''' With First True, the handlers are added. Each such call adds them again, and ChangeCalque
    ''' would then run once per subscription. With First False, the stack is emptied instead. Either
    ''' way, the two base layers are then added back.
    ''' </summary>
    Public Sub InitialiseCalques(ByVal First As Boolean)
        If First Then
            AddHandler Me.ListeBMP.AddCalque, AddressOf ChangeCalque
            AddHandler Me.ListeBMP.RemoveCalque, AddressOf ChangeCalque
            AddHandler Me.onFiche.Epingle, AddressOf AddFiche
        Else
            Me.ListeBMP.Clear()
        End If
        ' Both base layers draw mBackGround. Adding them first keeps them at the bottom of the
        ' stack.
        Me.ListeBMP.Add("CADRE ET ARRIERE-PLAN", New MyBMPCalque(False, Me.mBackGround))
        Me.ListeBMP.Add("CADRE", New MyBMPCalque(False, Me.mBackGround))
    End Sub

    ''' <summary>
    ''' Reinitialises the control's layer tree and then tells it the layers changed. Without a
    ''' control it does nothing.
    ''' </summary>
    Private Sub ChangeCalque()
        If Not Me.CarteControl Is Nothing Then
            Me.CarteControl.TCalque.Initialisation()
            Me.CarteControl.onChangeCalque()
        End If
    End Sub

#Region "XML"

    Public Sub SaveXML(ByVal Path As String) Implements Selrazo.Carte.Base.Divers.ICarte.SaveXML
        ' RenvoiFichier resolves the path first. FileMode.Create then truncates any existing file.
        Path = Config.Fonctions.RenvoiFichier(Path, "", False)
        Dim Fso As New FileStream(Path, FileMode.Create)
        Dim Sw As New StreamWriter(Fso)
        ' Level 0 with the XML declaration. StreamWriter's default UTF-8 matches the encoding that
        ' declaration names.
        Sw.Write(Me.GetXML(True, 0))
        Sw.Close()
        Fso.Close()
    End Sub

    ''' <summary>
    ''' Works out the background an item should have under the current classification, then compares
    ''' it with the item's own. If no value column is selected (ValeurIndex -1), the expected
    ''' background is simply the map's Back. The result is True when no expected background is found
    ''' or when the item's background is not Egale to it.
    ''' </summary>
    Public Overrides Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
        Dim CurrentBack As MyBackground = Me.Back
        Dim i As Integer
        If Me.ValeurIndex > -1 Then
            If Me.ValueType = Fonctions.TypeValeur.Numerique Then
                Dim IsSymbole As Boolean = False
                ' For numeric values, whether the first legend is a symbol decides how missing
                ' values are drawn.
                If Me.Intervals.Count > 0 Then
                    IsSymbole = Me.Intervals.mLegends(0).IsSymbole
                End If
                If Not Ob.IsMissing Then
                    For i = 0 To Me.Intervals.Count - 1
                        Dim Min As Double = Me.Intervals(i).Stat.VraiMin
                        Dim Max As Double = Me.Intervals(i).Stat.VraiMax
                        ' Intervals are half-open and the first match wins. With [0,10) and
                        ' [10,20), the value 10 falls in the second interval. A value equal to the
                        ' last maximum matches nothing and keeps Me.Back. Valeur must convert with
                        ' CDbl.
                        If CDbl(Ob.Valeur) >= Min And CDbl(Ob.Valeur) < Max Then
                            ' A symbol legend leaves the zone with the map's plain background.
                            ' Otherwise the zone takes the legend's fill.
                            If Not Me.Intervals.mLegends(i).IsSymbole Then
                                CurrentBack = Me.Intervals.mLegends(i).mLeg.Back
                            Else
                                CurrentBack = Me.Back
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' A missing value gets the missing-value background unless the first legend is
                    ' a symbol.
                    If IsSymbole Then
                        CurrentBack = Me.Back
                    Else
                        CurrentBack = Me.Intervals.BackManquant
                    End If
                End If
            ElseIf Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                Dim IsSymbole As Boolean = False
                ' There is no Exit For here, so when several intervals carry the same category,
                ' the last one wins.
                For i = 0 To Me.Intervals.Count - 1
                    ' Intervals whose category is empty or just "," take no part in matching.
                    If Not (Me.Intervals(i).Categorie = "" Or Me.Intervals(i).Categorie = ",") Then
                        If Me.Intervals(i).Categorie = Ob.Categorie Then
                            If Not Me.Intervals.mLegends(i).IsSymbole Then
                                CurrentBack = Me.Intervals.mLegends(i).mLeg.Back
                            Else
                                IsSymbole = True
                                CurrentBack = Me.Back
                            End If
                        End If
                    End If
                Next
                ' IsSymbole is True only if a symbol interval matched this item's category.
                If Ob.IsMissing Then
                    If IsSymbole Then
                        CurrentBack = Me.Back
                    Else
                        CurrentBack = Me.Intervals.BackManquant
                    End If
                End If
            End If
        End If
        Return CurrentBack Is Nothing OrElse Not Ob.Back.Egale(CurrentBack)
    End Function

    Public Overloads Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String)
        Dim xNav As XPathNavigator
        Dim xPathIterator As XPathNodeIterator

        xNav = xPathDoc.CreateNavigator()

        ' With Root "", the path is "/Carte", the document element. Every matching Carte is
        ' applied in turn, so a later one overwrites an earlier one.
        xPathIterator = xNav.Select(Root & "/Carte")
        Do While (xPathIterator.MoveNext)
            Me.SetXML(xPathIterator)
        Loop
    End Sub

    Public Overloads Sub SetXMLStyle(ByVal xPathDoc As XPathDocument, ByVal Root As String)
        Dim xNav As XPathNavigator
        Dim xPathIterator As XPathNodeIterator

        xNav = xPathDoc.CreateNavigator()

        xPathIterator = xNav.Select(Root & "/Carte")
        Do While (xPathIterator.MoveNext)
            Me.SetXMLStyle(xPathIterator)
        Loop
    End Sub

    ''' <summary>
    ''' Reads one Carte element as GetXML writes it: size, bounds, background, projection, drawing
    ''' frame, the zones' own layer (its Couche element), the layer list, the furniture and the
    ''' cards. Legends and layer bitmaps are read by SetOpenXML.
    ''' </summary>
    Public Overrides Sub SetXML(ByVal It As XPathNodeIterator)
        Dim I As XPathNodeIterator
        I = It.Current.Select("Width")
        ' Integer.Parse throws if the value is not a whole number.
        If I.MoveNext Then mWidth = Integer.Parse(I.Current.Value)
        I = It.Current.Select("Height")
        If I.MoveNext Then mHeight = Integer.Parse(I.Current.Value)
        ' The control takes the map's saved size, as an MSH opening sizes it to the map's frame.
        SetTailleCadreSansRedraw(mWidth, mHeight)
        OrigineBounds = GetXMLRectangle(It, "OrigineBounds")
        Bounds = GetXMLRectangle(It, "Bounds")
        I = It.Current.Select("ArrierePlan")
        If I.MoveNext Then mBackGround.SetXML(I)
        I = It.Current.Select("CadreX")
        If I.MoveNext Then
            mCadreDessin = New Rectangle(I.Current.ValueAsInt, It.Current.SelectSingleNode("CadreY").ValueAsInt, It.Current.SelectSingleNode("CadreWidth").ValueAsInt, It.Current.SelectSingleNode("CadreHeight").ValueAsInt)
        End If
        ' The zones' own layer is read only if GetXML wrote it, which happens only when the map
        ' had zones. Otherwise the current zones stay.
        I = It.Current.Select("Couche")
        If I.MoveNext Then MyBase.SetXML(I)
        ' Read after the zones, whose .msh gives its own projection: the map's is the one saved.
        I = It.Current.Select("Projection")
        If I.MoveNext Then
            ' An unknown ProjID leaves the current projection unchanged. The found projection is
            ' cloned before its coordinate type and units are set, so those settings go to the
            ' copy.
            Dim P As IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(Integer.Parse(I.Current.SelectSingleNode("ProjID").Value))
            If P IsNot Nothing Then
                P = CType(P.Clone, IProjection)
                ' Enum.Parse expects the enum names that GetXML writes with ToString.
                P.TypeCoord = CType([Enum].Parse(GetType(IProjection.TypeCoordonnees), I.Current.SelectSingleNode("Coordonnees").Value), IProjection.TypeCoordonnees)
                P.Unite = CType([Enum].Parse(GetType(IProjection.UniteLongueur), I.Current.SelectSingleNode("Unite").Value), IProjection.UniteLongueur)
                P.AngleUnite = CType([Enum].Parse(GetType(IProjection.UniteAngle), I.Current.SelectSingleNode("Angle").Value), IProjection.UniteAngle)
                ' Sets the field directly rather than going through the Projection property.
                mProjection = P
            End If
        End If
        ' Cleared first, so a file without Couches leaves the map with no layers.
        mListeCouches.Clear()
        I = It.Current.Select("Couches")
        If I.MoveNext Then mListeCouches.SetXML(I)
        mTracesGPS.SetParentCarte(Me, False, False)
        ' Traces read from the Carte element itself rather than from a child element.
        mTracesGPS.SetXML(It)
        ' Titles, tables and cards are cleared before reading. Graphics, images, isochrones and
        ' open rasters are not, so a missing element keeps what was there before.
        mTitre2.Clear()
        I = It.Current.Select("Titres")
        If I.MoveNext Then mTitre2.SetXML(I)
        I = It.Current.Select("Graphiques")
        If I.MoveNext Then mGraphiques.SetXML(I)
        mTableaux.Clear()
        I = It.Current.Select("Tableaux")
        If I.MoveNext Then mTableaux.SetXML(I)
        mEncart.SetParentCarte(Me)
        I = It.Current.Select("Encarts")
        If I.MoveNext Then mEncart.SetXML(I)
        I = It.Current.Select("Images")
        If I.MoveNext Then mImages.SetXML(I)
        mIsochrone.SetParentCarte(Me)
        I = It.Current.Select("Isochrones")
        If I.MoveNext Then mIsochrone.SetXML(I)
        I = It.Current.Select("OpenRasters")
        If I.MoveNext Then mOpenRaster.SetXML(I)
        I = It.Current.Select("FlecheNord")
        If I.MoveNext Then mFlecheNord.SetXML(I)
        I = It.Current.Select("Echelle")
        If I.MoveNext Then mEchelle.SetXML(I)
        I = It.Current.Select("Fiche")
        If I.MoveNext Then onFiche.SetXML(I)
        mFiches.Clear()
        I = It.Current.Select("Fiches/Fiche")
        While I.MoveNext
            Dim F As New MyFiche
            F.SetXML(I)
            ' Each card read goes through AddFiche, so the list holds a clone with handlers, and
            ' nothing is redrawn yet.
            AddFiche(F, False)
        End While
    End Sub

    ''' <summary>
    ''' Applies the style part of a Carte element: the layers' and furniture's looks; geometry,
    ''' data and projection stay as they are.
    ''' </summary>
    Public Overloads Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        ' Size, bounds, frame, projection, GPS traces, graphics and cards are not read here.
        Dim I As XPathNodeIterator
        I = It.Current.Select("ArrierePlan")
        If I.MoveNext Then mBackGround.SetXML(I)
        I = It.Current.Select("Couche")
        If I.MoveNext Then MyBase.SetXMLStyle(I)
        I = It.Current.Select("Couches")
        If I.MoveNext Then mListeCouches.SetXMLStyle(I)
        I = It.Current.Select("Titres")
        If I.MoveNext Then mTitre2.SetXMLStyle(I)
        I = It.Current.Select("Tableaux")
        If I.MoveNext Then mTableaux.SetXMLStyle(I)
        I = It.Current.Select("Encarts")
        If I.MoveNext Then mEncart.SetXMLStyle(I)
        I = It.Current.Select("Images")
        If I.MoveNext Then mImages.SetXMLStyle(I)
        I = It.Current.Select("Isochrones")
        If I.MoveNext Then mIsochrone.SetXMLStyle(I)
        I = It.Current.Select("OpenRasters")
        If I.MoveNext Then mOpenRaster.SetXMLStyle(I)
        I = It.Current.Select("FlecheNord")
        If I.MoveNext Then mFlecheNord.SetXMLStyle(I)
        I = It.Current.Select("Echelle")
        If I.MoveNext Then mEchelle.SetXMLStyle(I)
    End Sub

    ''' <summary>
    ''' The rectangle GetXML writes as Name & "X", "Y", "Width" and "Height" (current culture).
    ''' </summary>
    Private Shared Function GetXMLRectangle(ByVal It As XPathNodeIterator, ByVal Name As String) As MyRectangleF
        ' All four elements must exist, or SelectSingleNode returns Nothing and reading Value
        ' fails.
        Return New MyRectangleF(Double.Parse(It.Current.SelectSingleNode(Name & "X").Value), Double.Parse(It.Current.SelectSingleNode(Name & "Y").Value),
                                Double.Parse(It.Current.SelectSingleNode(Name & "Width").Value), Double.Parse(It.Current.SelectSingleNode(Name & "Height").Value))
    End Function

    ''' <summary>
    ''' niveau is the nesting depth passed to the element writers, and every child is written one
    ''' level deeper. IsHeader adds the XML declaration, which only a top-level document needs.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

        Dim strBuild As New StringBuilder
        Dim tab, tab1, tab2 As String
        Dim i As Integer

        tab = ""
        tab1 = ""
        For i = 1 To niveau
            tab &= vbTab
        Next
        tab1 = tab & vbTab
        tab2 = tab1 & vbTab
        If IsHeader Then
            strBuild.Append("<?xml version='1.0' encoding='UTF-8'?>")
            strBuild.Append(vbCrLf)
            strBuild.Append(vbCrLf)
        End If

        SetBaliseOuvre(strBuild, niveau, "Carte")

        SetBalise(strBuild, niveau + 1, "Width", mWidth.ToString)
        SetBalise(strBuild, niveau + 1, "Height", mHeight.ToString)


        SetBalise(strBuild, niveau + 1, "OrigineBoundsX", OrigineBounds.X.ToString)
        SetBalise(strBuild, niveau + 1, "OrigineBoundsY", OrigineBounds.Y.ToString)
        SetBalise(strBuild, niveau + 1, "OrigineBoundsWidth", OrigineBounds.Width.ToString)
        SetBalise(strBuild, niveau + 1, "OrigineBoundsHeight", OrigineBounds.Height.ToString)

        SetBalise(strBuild, niveau + 1, "BoundsX", Bounds.X.ToString)
        SetBalise(strBuild, niveau + 1, "BoundsY", Bounds.Y.ToString)
        SetBalise(strBuild, niveau + 1, "BoundsWidth", Bounds.Width.ToString)
        SetBalise(strBuild, niveau + 1, "BoundsHeight", Bounds.Height.ToString)

        strBuild.Append(Me.mBackGround.GetXML(False, niveau + 1))
        If Not Projection Is Nothing Then
            SetBaliseOuvre(strBuild, niveau + 1, "Projection")

            SetBalise(strBuild, niveau + 2, "ProjID", Me.Projection.ProjID.ToString)
            SetBalise(strBuild, niveau + 2, "Coordonnees", Me.Projection.TypeCoord.ToString)
            SetBalise(strBuild, niveau + 2, "Unite", Me.Projection.Unite.ToString)
            SetBalise(strBuild, niveau + 2, "Angle", Me.Projection.AngleUnite.ToString)

            SetBaliseFerme(strBuild, niveau + 1, "Projection")
        End If

        SetBalise(strBuild, niveau + 1, "CadreX", Me.mCadreDessin.X.ToString)
        SetBalise(strBuild, niveau + 1, "CadreY", Me.mCadreDessin.Y.ToString)
        SetBalise(strBuild, niveau + 1, "CadreWidth", Me.mCadreDessin.Width.ToString)
        SetBalise(strBuild, niveau + 1, "CadreHeight", Me.mCadreDessin.Height.ToString)

        ' Written only when the map has zones. SetXML then leaves the current zones alone for
        ' files without this element.
        If Me.Count > 0 Then
            strBuild.Append(MyBase.GetXML(False, niveau + 1))
        End If

        strBuild.Append(Me.mListeCouches.GetXML(False, niveau + 1))

        ' Always written as an empty Groupes element.
        SetBaliseOuvre(strBuild, niveau + 1, "Groupes")
        SetBaliseFerme(strBuild, niveau + 1, "Groupes")
        strBuild.Append(Me.mTracesGPS.GetXML(False, niveau + 1))

        strBuild.Append(Me.mTitre2.GetXML(False, niveau + 1))

        strBuild.Append(Me.mGraphiques.GetXML(False, niveau + 1))

        strBuild.Append(Me.mTableaux.GetXML(False, niveau + 1))

        strBuild.Append(Me.mEncart.GetXML(False, niveau + 1))

        strBuild.Append(Me.mImages.GetXML(False, niveau + 1))
        strBuild.Append(Me.mIsochrone.GetXML(False, niveau + 1))

        strBuild.Append(Me.mOpenRaster.GetXML(False, niveau + 1))

        strBuild.Append(Me.mFlecheNord.GetXML(False, niveau + 1))

        strBuild.Append(Me.mEchelle.GetXML(False, niveau + 1))


        ' The template card comes first, then the pinned cards inside Fiches, each one level
        ' deeper.
        strBuild.Append(Me.onFiche.GetXML(False, niveau + 1, True))

        SetBaliseOuvre(strBuild, niveau + 1, "Fiches")
        For i = 0 To Me.mFiches.Count - 1
            strBuild.Append(mFiches(i).GetXML(False, niveau + 2, True))
        Next
        SetBaliseFerme(strBuild, niveau + 1, "Fiches")


        ' Docked items and bitmap layers are written last. After SetXML, SetOpenXML looks for
        ' /Carte/Legendes and /Carte/Calques/Calque.
        strBuild.Append(Me.mDockManager.GetXML(False, niveau + 1))
        strBuild.Append(Me.ListeBMP.GetXML(False, niveau + 1))

        SetBaliseFerme(strBuild, niveau, "Carte")

        Return strBuild.ToString

    End Function

    ''' <summary>
    ''' Loads a saved map. When the file also holds bitmap layers, it rebuilds the picture. FromUndo
    ''' suppresses the undo flag for the duration of the rebuild.
    ''' </summary>
    Public Sub SetOpenXML(ByVal Path As String, ByVal FromUndo As Boolean)
        Dim xPathDoc As XPathDocument
        Dim xnav As XPathNavigator

        If File.Exists(Path) Then
            Dim Fso As New FileStream(Path, FileMode.Open, FileAccess.Read)
            If Not CarteControl Is Nothing Then
                ' The control is reset before parsing, so it is reset even if the file then fails
                ' to load.
                CarteControl.Reset()
            End If
            Try
                Dim Settings As New XmlReaderSettings()
                ' DTDs are ignored and no resolver is set, so no external resource is fetched
                ' while parsing.
                Settings.DtdProcessing = DtdProcessing.Ignore
                Settings.XmlResolver = Nothing
                xPathDoc = New XPathDocument(XmlReader.Create(Fso, Settings))
                Me.SetXML(xPathDoc, "")
            Catch exp As Exception
                Fso.Close()
                ' Any parse or read failure closes the file and surfaces as InvalidCastException
                ' carrying the original message.
                Throw New System.InvalidCastException(exp.Message)
            End Try
            Fso.Close()
            xnav = xPathDoc.CreateNavigator()
            Dim N As XPathNodeIterator = xnav.Select("/Carte/Calques/Calque")

            ' Without Calque elements, only the model is loaded and nothing below runs.
            If N.MoveNext Then
                Dim Ok As Boolean
                Ok = Me.mIsUndoRedoPossible
                ' The bitmap stack is reset to its two base layers before being refilled from the
                ' file.
                Me.InitialiseCalques(False)
                If FromUndo Then Me.mIsUndoRedoPossible = False
                ' Zones are drawn with the dock manager locked. Scale and arrow are then redrawn
                ' with it unlocked.
                mDockManager.LockRedraw = True
                Me.ReDrawSansBMPFinal(Me.mWidth, Me.mHeight)
                mDockManager.LockRedraw = False
                Me.RedrawEchelle()
                Me.RedrawFlecheNord()
                ' Legends are loaded under the lock, and RedrawAll then draws them once, instead
                ' of once per legend read.
                mDockManager.LockRedraw = True
                Dim Nleg As XPathNodeIterator = xnav.Select("/Carte/Legendes")
                If Nleg.MoveNext Then
                    Me.mDockManager.oC = Me
                    Me.mDockManager.SetXML(Nleg)
                End If
                mDockManager.LockRedraw = False
                Me.mDockManager.RedrawAll()
                N = xnav.Select("/Carte/Calques/Calque")
                ' The saved layer settings are applied before the final picture is composed.
                Me.ListeBMP.SetXML(N)
                Me.RedrawBMPFinal()

                Me.ChangeCalque()
                If Not Me.CarteControl Is Nothing Then
                    Me.CarteControl.onProjectionChanged()
                End If
                ' Data display and binding are refreshed only when both a table and a control
                ' exist.
                If Not Me.TableSELRAZO Is Nothing And Not Me.CarteControl Is Nothing Then
                    Me.CarteControl.onAfficheDonnees(Me, Me.TableSELRAZO.Fichier)
                    Me.CarteControl.DCBind()
                End If
                ' Restores the undo flag saved at the start.
                Me.mIsUndoRedoPossible = Ok
            End If
        Else
            Throw New System.IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Applies only the style of a saved map, then redraws everything. Unlike SetOpenXML, the
    ''' control is not reset.
    ''' </summary>
    Public Sub SetOpenStyleXML(ByVal Path As String)
        Dim xPathDoc As XPathDocument
        If File.Exists(Path) Then
            Dim Fso As New FileStream(Path, FileMode.Open, FileAccess.Read)
            Try
                Dim Settings As New XmlReaderSettings()
                Settings.DtdProcessing = DtdProcessing.Ignore
                Settings.XmlResolver = Nothing
                xPathDoc = New XPathDocument(XmlReader.Create(Fso, Settings))
                Me.SetXMLStyle(xPathDoc, "")
            Catch exp As Exception
                Fso.Close()
                Throw New System.InvalidCastException(exp.Message)
            End Try
            Fso.Close()
            Me.ReDraw()
        Else
            Throw New System.IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
        End If

    End Sub

#End Region

#Region "onFiche"

    ''' <summary>
    ''' Hit test against the tool bars of the pinned cards, in list order.
    ''' </summary>
    Public Function IsOnFiche(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim i As Integer

        For i = 0 To mFiches.Count - 1
            If mFiches(i).IsOnToolBar(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first pinned card whose tool bar contains the point, or Nothing.
    ''' </summary>
    Public Function GetFiche(ByVal x As Integer, ByVal y As Integer) As MyFiche
        Dim i As Integer

        For i = 0 To mFiches.Count - 1
            If mFiches(i).IsOnToolBar(x, y) Then
                Return mFiches(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches by the owning layer instance (reference equality) and the item's position in it.
    ''' </summary>
    Public Function GetFiche(ByVal IA As MyCoucheFactory, ByVal Indice As Integer) As MyFiche
        Dim i As Integer

        For i = 0 To mFiches.Count - 1
            If mFiches(i).mIA Is IA Then
                If mFiches(i).mIndexPosition = Indice Then
                    Return mFiches(i)
                End If
            End If
        Next
        Return Nothing
    End Function
    Public Sub AddFiche(ByVal F As MyFiche, ByVal Redessine As Boolean)

        ' A clone is stored, so the template onFiche can be pinned again without the list sharing
        ' it.
        Dim F1 As MyFiche = CType(F.Clone, MyFiche)

        F1.IsInListe = True
        AddHandler F1.RemoveFiche, AddressOf Me.RemoveFiche
        AddHandler F1.Redraw, AddressOf Me.RedrawFichesTotal

        Me.mFiches.Add(F1)
        ' SetXML passes False, so a whole list of cards loads with no redraw between them.
        If Redessine Then

            Me.RedrawFiches()
            Me.RedrawBMPFinal()
            Me.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Target of every pinned card's Redraw event. It redraws the cards, composes the final picture
    ''' and repaints.
    ''' </summary>
    Public Sub RedrawFichesTotal()
        Me.RedrawFiches()
        Me.RedrawBMPFinal()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Detaches the card's handlers before dropping it from the list. With Redessine, it also
    ''' clears the control's current card.
    ''' </summary>
    Public Sub RemoveFiche(ByVal F As MyFiche, ByVal Redessine As Boolean)
        F.RemoveHandlers()
        Me.mFiches.Remove(F)

        If Redessine Then
            Me.RedrawFiches()
            Me.RedrawBMPFinal()
            If Not Me.CarteControl Is Nothing Then
                Me.CarteControl.onFiche = Nothing
            End If
            Me.Invalidate()
        End If
    End Sub

#End Region

#Region "Couches vecteurs"


    ''' <summary>
    ''' Polygones, Reseaux, Cercles, Flux and Points return the layer list's own hashtables, not
    ''' copies.
    ''' </summary>
    Public ReadOnly Property Polygones As System.Collections.Hashtable

        Get
            Return Me.mListeCouches.Polygones
        End Get

    End Property

    Public ReadOnly Property Reseaux As System.Collections.Hashtable

        Get
            Return Me.mListeCouches.Reseaux
        End Get

    End Property

    Public ReadOnly Property Cercles As System.Collections.Hashtable

        Get
            Return Me.mListeCouches.Cercles
        End Get

    End Property

    Public ReadOnly Property Flux As System.Collections.Hashtable

        Get
            Return Me.mListeCouches.Flux
        End Get

    End Property

    Public ReadOnly Property Points As System.Collections.Hashtable

        Get
            Return Me.mListeCouches.Points
        End Get

    End Property


    Public Overrides Function SetProprietes() As Boolean

    End Function

#End Region

#Region "MSH"

    ''' <summary>
    ''' Forwards unchanged to the base method. Shadows makes calls through a MyCartes reference land
    ''' here.
    ''' </summary>
    Public Shadows Sub AddMSH(ByVal Lig As MyCoucheItemFactory, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
        MyBase.AddMSH(Lig, TestSuppression, SetProp)
    End Sub


#End Region

#Region "Dessin"

    Public Overrides Sub SetParentCarte(ByVal Cs As MyCartes)

    End Sub

    Public Overloads Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)

    End Sub

    Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean

    End Function

    Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean

    End Function

    Public Overrides Function IsDrawableZoom() As Boolean
        Return True
    End Function


#End Region

#Region "Properties"

    ''' <summary>
    ''' The map is its own Carte, and the setter ignores its value.
    ''' </summary>
    Public Overrides Property Carte() As MyCartes
        Get
            Return Me
        End Get
        Set(ByVal value As MyCartes)

        End Set
    End Property


    Public Overrides Property CarteControl() As CartesControl
        Get
            Return Me.mP
        End Get
        Set(ByVal value As CartesControl)
            Me.mP = value
        End Set
    End Property

    Public Property Rasters() As MyGroupesRasters Implements ICarte.Rasters
        Get
            Return Me.mRasters
        End Get
        Set(ByVal value As MyGroupesRasters)
            Me.mRasters = value
        End Set
    End Property


    Public Property DockManager() As MyDockManager Implements Selrazo.Carte.Base.Divers.ICarte.DockManager
        Get
            Return mDockManager
        End Get
        Set(ByVal value As MyDockManager)
            mDockManager = value
        End Set
    End Property


    Public Property Echelle() As MyEchelle Implements Selrazo.Carte.Base.Divers.ICarte.Echelle
        Get
            Return Me.mEchelle
        End Get
        Set(ByVal value As MyEchelle)
            Me.mEchelle = value
        End Set
    End Property

    Public Property Tableaux() As MyTableaux Implements Selrazo.Carte.Base.Divers.ICarte.Tableaux
        Get
            Return Me.mTableaux
        End Get
        Set(ByVal value As MyTableaux)
            Me.mTableaux = value
        End Set
    End Property


    Public Property Titres() As MyTitre2s Implements ICarte.Titres
        Get
            Return Me.mTitre2
        End Get
        Set(ByVal value As MyTitre2s)
            Me.mTitre2 = value
        End Set
    End Property

    Public Property Encart() As MyEncarts Implements Selrazo.Carte.Base.Divers.ICarte.Encart
        Get
            Return Me.mEncart
        End Get
        Set(ByVal value As MyEncarts)
            Me.mEncart = value
        End Set
    End Property


    Public Property TraceGPS() As MyTracesGPS Implements ICarte.TraceGPS
        Get
            Return Me.mTracesGPS
        End Get
        Set(ByVal value As MyTracesGPS)
            Me.mTracesGPS = value
        End Set
    End Property

    Public Property OrigineBounds() As MyRectangleF Implements ICarte.OrigineBounds
        Get
            Return mOrigineBounds
        End Get
        Set(ByVal value As MyRectangleF)
            mOrigineBounds = value
        End Set
    End Property

    Public Property Bounds() As MyRectangleF Implements ICarte.Bounds
        Get
            Return mBounds
        End Get
        Set(ByVal value As MyRectangleF)
            mBounds = value
        End Set
    End Property

    Public Property RectangleEncart() As MyRectangleF Implements Selrazo.Carte.Base.Divers.ICarte.RectangleEncart
        Get
            Return mRectangleEncart
        End Get
        Set(ByVal value As MyRectangleF)
            mRectangleEncart = value
        End Set
    End Property

    Public Property LockRedrawFinal() As Boolean Implements Selrazo.Carte.Base.Divers.ICarte.LockRedrawFinal
        Get
            Return mLockRedrawFinal
        End Get
        Set(ByVal value As Boolean)
            mLockRedrawFinal = value
        End Set
    End Property


    Public Property ZoomFactor() As Double Implements ICarte.ZoomFactor
        Get
            Return mZoomFactor
        End Get
        Set(ByVal value As Double)
            mZoomFactor = value
        End Set
    End Property

    Public Overloads Property BackGround() As MyCadreBackground Implements Selrazo.Carte.Base.Divers.ICarte.BackGround
        Get
            Return mBackGround
        End Get
        Set(ByVal value As MyCadreBackground)
            mBackGround = value
        End Set
    End Property

    Public Property OpenRaster() As MyOpenRaster Implements Selrazo.Carte.Base.Divers.ICarte.OpenRaster
        Get
            Return mOpenRaster
        End Get
        Set(ByVal value As MyOpenRaster)
            mOpenRaster = value
        End Set
    End Property


    Public Property IsUndoRedoPossible() As Boolean Implements Selrazo.Carte.Base.Divers.ICarte.IsUndoRedoPossible
        Get
            Return mIsUndoRedoPossible
        End Get
        Set(ByVal value As Boolean)
            mIsUndoRedoPossible = value
        End Set
    End Property


    ''' <summary>
    ''' The setter casts to CartesControl, so any other ICarteControl implementation throws
    ''' InvalidCastException.
    ''' </summary>
    Public Overloads Property Picture() As ICarteControl Implements ICarte.Picture
        Get
            Return CarteControl
        End Get
        Set(ByVal value As ICarteControl)
            CarteControl = CType(value, CartesControl)
        End Set
    End Property

    Public Property IsAsync() As Boolean Implements ICarte.IsAsync
        Get
            Return mIsAsync
        End Get
        Set(ByVal value As Boolean)
            mIsAsync = value
        End Set
    End Property


    ''' <summary>
    ''' Number of zones held by the base factory.
    ''' </summary>
    Public Overloads ReadOnly Property Count() As Integer Implements ICarte.Count
        Get
            Return MyBase.Count
        End Get
    End Property


    Public Property GetWidth() As Integer Implements ICarte.GetWidth
        Get
            Return Me.mWidth
        End Get
        Set(ByVal value As Integer)
            Me.mWidth = value
        End Set
    End Property

    Public Property GetHeight() As Integer Implements ICarte.GetHeight
        Get
            Return Me.mHeight
        End Get
        Set(ByVal value As Integer)
            Me.mHeight = value
        End Set
    End Property


    Public Property CadreDessin() As Rectangle Implements ICarte.CadreDessin
        Get
            Return Me.mCadreDessin
        End Get
        Set(ByVal value As Rectangle)
            Me.mCadreDessin = value
        End Set
    End Property

    ''' <summary>
    ''' Delegates to the base projection. SetXML bypasses this property and assigns mProjection
    ''' directly.
    ''' </summary>
    Public Overloads Overrides Property Projection() As IProjection Implements Selrazo.Carte.Base.Divers.ICarte.Projection
        Get
            Return MyBase.Projection
        End Get
        Set(ByVal value As IProjection)
            MyBase.Projection = value
        End Set
    End Property

#End Region

#Region "ITableauAble"

    ''' <summary>
    ''' Looks up a zone by identifier. A Nothing or empty ID returns Nothing, since VB treats "" =
    ''' Nothing as True. The ID index is tried first and its first hit is returned. Failing that,
    ''' the method scans from iAccel to the end and then from 0 to iAccel. Example: Count 5, iAccel
    ''' 3, ID held at 1. The first loop checks 3 and 4, the second finds position 1, and iAccel
    ''' becomes 1.
    ''' </summary>
    Public Overloads Overrides Property Item(ByVal ID As String) As MyCoucheItemFactory
        Get
            If ID = Nothing Then
                Return Nothing
            Else
                Dim Resultat As Index.MyRowIDArray
                Dim Value As Index.MyStringIndexValue
                Dim valeur As String
                If Not Me.IDIndexIndex Is Nothing Then
                    Value = New Index.MyStringIndexValue(ID)
                    Resultat = Me.IDIndexIndex.SearchEgal(Value)
                    If Resultat.Count > 0 Then
                        Return Me.Item(Resultat(0))
                    End If
                End If

                Dim i As Integer
                For i = iAccel To Me.Count - 1
                    valeur = Me.Item(i).Identifiant
                    If valeur = ID Then
                        iAccel = i
                        Return Me.Item(i)
                    End If
                Next

                ' Math.Min keeps this loop in range when iAccel is past the end. With Count 5 and
                ' iAccel 7, the first loop checks nothing and this one checks 0 to 4.
                For i = 0 To Math.Min(iAccel, Me.Count - 1)
                    valeur = Me.Item(i).Identifiant
                    If valeur = ID Then
                        iAccel = i
                        Return Me.Item(i)
                    End If
                Next

                Return Nothing
            End If
        End Get
        Set(ByVal value As MyCoucheItemFactory)
            ' Finds the slot the same way as the getter. An ID that matches nothing leaves the map
            ' unchanged without error.
            If Not Me.IDIndexIndex Is Nothing Then
                Dim Value1 = New Index.MyStringIndexValue(ID)
                Dim Resultat As Index.MyRowIDArray = Me.IDIndexIndex.SearchEgal(Value1)
                If Resultat.Count > 0 Then
                    Me.Item(Resultat(0)) = value
                    Exit Property
                End If
            End If
            Dim i As Integer
            For i = iAccel To Me.Count - 1
                Dim valeur As String = Me.Item(i).Identifiant
                If valeur = ID Then
                    iAccel = i
                    Me.Item(i) = value
                    Exit Property
                End If
            Next

            For i = 0 To Math.Min(iAccel, Me.Count - 1)
                Dim valeur As String = Me.Item(i).Identifiant
                If valeur = ID Then
                    iAccel = i
                    Me.Item(i) = value
                    Exit Property
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Same rectangle as Bounds.
    ''' </summary>
    Public Overrides Property CarteBounds() As MyRectangleF
        Get
            Return Me.Bounds
        End Get
        Set(ByVal value As MyRectangleF)
            Me.Bounds = value
        End Set
    End Property

    ''' <summary>
    ''' Attaches the control and takes its current size as the map size. P must be a CartesControl.
    ''' </summary>
    Public Sub SetPictureBox(ByVal P As ICarteControl) Implements Selrazo.Carte.Base.Divers.ICarte.SetPictureBox
        CarteControl = CType(P, CartesControl)
        mWidth = CarteControl.Width
        mHeight = CarteControl.Height
    End Sub

    Public Overloads Sub SetParentCarte()
        ' Every item must be a MyCarte, or the For Each cast fails.
        For Each cd As MyCarte In Me
            cd.Parent = Me
        Next

        ' Objects held by the quad tree are reparented too, so items reached through spatial
        ' queries also point to this map.
        If Not TreeQuadIndex Is Nothing Then
            For Each iq As IQuadObject In TreeQuadIndex.GetAllObjects
                CType(iq, MyCarte).Parent = Me
            Next
        End If

    End Sub

    ''' <summary>
    ''' Always "CARTE", and the setter ignores its value.
    ''' </summary>
    Public Overrides Property NomCouche() As String
        Get
            Return "CARTE"
        End Get
        Set(ByVal value As String)

        End Set
    End Property

    Public Overrides ReadOnly Property TypeParent() As Fonctions.TypeDeParent
        Get
            Return Fonctions.TypeDeParent.Carte
        End Get
    End Property

    Public Overrides Function RecreerTableSELRAZO(ByVal Path As String) As Boolean

    End Function

#End Region

#Region "Fichier MIF-MID"

    Public Overrides Sub SavePathSELRAZO()

    End Sub


    ''' <summary>
    ''' Sauvegarde du Path SELRAZO
    ''' </summary>
    ''' <param name="SerialisePoints">Inutilisé</param>
    Public Overloads Sub SavePathSELRAZO(ByVal SerialisePoints As Boolean)
        ' Records the table's file path and derives library and name from it. The layer list then
        ' saves its own paths, even when there is no table.
        If Not Me.TableSELRAZO Is Nothing Then
            PathTableSELRAZO = Me.TableSELRAZO.Fichier
            SetLibrairieEtNom()
        End If
        Me.mListeCouches.SavePathSELRAZO()
    End Sub

    Public Overrides Function OpenPathMIGetMSH(ByVal GR As String) As Boolean

    End Function

#End Region

End Class
End Namespace
