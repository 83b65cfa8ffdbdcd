' Keeps the map's zones as a collection of MyCarte items and saves the whole map, with its zones,
' layer groups, decorations, fiches and docked windows, as one nested Carte XML element. It also
' reloads that XML from a file, manages the floating fiches, and finds zones by list position, by
' their position in the source file, or by ID. GetXML and SetOpenXML are the two ends of the save
' and load path. SetOpenXML must run its redraw steps in a fixed order around the dock manager's
' LockRedraw flag. Item(String) remembers its last hit in iAccel between calls, and the fiche
' methods share mFiches.
Imports System.Xml
Imports System.Xml.XPath
Imports System.ComponentModel
Imports SELRAZO.Utilities.Reflection
Imports SELRAZO.Utilities.Arrays
Imports SELRAZO.Config.Index
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Surfaces
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Soleil
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Grilles
Imports SELRAZO.Parseur.GeoProjections.Projection
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Echelle

Namespace Base

  Partial Public Class MyCartes
    Inherits CollectionBase

    ''' <summary>
    ''' Builds the full Carte element as text. IsHeader adds an XML declaration so the result can
    ''' stand alone as a file, and niveau is the nesting depth of the Carte element. Child elements
    ''' go to niveau + 1, and children of Zones and Groupes go to niveau + 2.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

      Dim strXML As New Text.StringBuilder
      Dim sTab As String = ""
      Dim sTab1 As String = ""
      Dim sTab2 As String = ""

      ' Only sTab2 is used below, for the hand-written empty Intervalles tag. It holds niveau + 2
      ' tabs, so niveau 1 gives three tabs and niveau 0 gives two.
      For index = 1 To niveau
        sTab &= vbTab
      Next
      sTab1 = sTab & vbTab
      sTab2 = sTab1 & vbTab

      If IsHeader Then
        strXML.Append("<?xml version='1.0' encoding='UTF-8'?>")
        strXML.Append(vbNewLine)
        strXML.Append(vbNewLine)
      End If
      SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau, "Carte")
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "Width", mWidth.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "Height", mHeight.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "OrigineBoundsX", OrigineBounds.X.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "OrigineBoundsY", OrigineBounds.Y.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "OrigineBoundsWidth", OrigineBounds.Width.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "OrigineBoundsHeight", OrigineBounds.Height.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "BoundsX", Bounds.X.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "BoundsY", Bounds.Y.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "BoundsWidth", Bounds.Width.ToString)
      SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 1, "BoundsHeight", Bounds.Height.ToString)
      ' The background here and mBack below are written with fixed levels 1 and 2, not with
      ' offsets of niveau.
      strXML.Append(mBackGround.GetXML(0, 1))

      If mProjection IsNot Nothing Then
        SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau + 1, "Projection")
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "ProjID", mProjection.ProjID.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "Coordonnees", mProjection.TypeCoord.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "Unite", mProjection.Unite.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "Angle", mProjection.AngleUnite.ToString)
        SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau + 1, "Projection")
      End If
      ' Zones is written only when the collection holds at least one zone. An empty map skips the
      ' frame, schemas, index settings, intervals, graphs, map-level labels and per-zone entries.
      If Me.Count > 0 Then

        SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau + 1, "Zones")

        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "CadreX", mCadreDessin.X.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "CadreY", mCadreDessin.Y.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "CadreWidth", mCadreDessin.Width.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "CadreHeight", mCadreDessin.Height.ToString)

        strXML.Append(mBack.GetXML(0, 2))


        ' Ajout de la sauvegarde des schémas

        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "SchemaCouleur", mSchemaCouleur)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "SchemaPuce", mSchemaPuce)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "SchemaBordure", mSchemaBordure)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "TypeSchema", mTypeDeSchema.ToString)


        ' The source file reference is written only when TableSELRAZO is set. Its text comes from
        ' FichierSourceMSH through Get_Librairie_Dot_Nom_FromFile.
        If Me.TableSELRAZO IsNot Nothing Then
          SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "Fichier", SELRAZO.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(FichierSourceMSH))
        End If


        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "IDIndex", mIDIndex.ToString)

        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "ValeurType", mValueType.ToString)
        SELRAZO.Config.MyXML.SetBalise(strXML, niveau + 2, "ValeurIndex", mValeurIndex.ToString)

        ' A null interval list and an empty one both produce a self-closing Intervalles tag, so
        ' the element is always present inside Zones.
        If mInterval IsNot Nothing Then
          If mInterval.Count > 0 Then
            strXML.Append(mInterval.GetXML(0, niveau + 2))
          Else
            strXML.Append(sTab2)
            strXML.Append("<Intervalles />")
            strXML.Append(vbNewLine)
          End If
        Else
          strXML.Append(sTab2)
          strXML.Append("<Intervalles />")
          strXML.Append(vbNewLine)
        End If


        strXML.Append(mGraphs.GetXML(0, niveau + 2))

        SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau + 2, "Etiquettes")

        ' mEtiquettes can hold labels with other owners. Only those whose ParentObjet is this
        ' collection itself are written here; zone labels are written by each zone.
        For Each oo As DictionaryEntry In mEtiquettes
          Dim oRedo As DictionaryEntry = oo
          Dim o As MyEtiquette = oRedo.Value
          Dim et As IEtiquettable = o.ParentObjet
          If et Is Me Then
            strXML.Append(o.GetXML(0, niveau + 3))
          End If
        Next
        SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau + 2, "Etiquettes")

        ' Only zones whose background or labels changed, or that have groups, are written. Each
        ' one gets its list position i, so a map with 500 zones where 3 were edited writes 3 zone
        ' entries.
        For i = 0 To Me.Count - 1
          Dim oMycarte As MyCarte = Me.Item(i)
          If Me.HasBackgroundChanged(oMycarte) Or Me.HasEtiquetteChanged(oMycarte) Or oMycarte.mGroupes.Count > 0 Then
            strXML.Append(oMycarte.GetXML(0, niveau + 2, i))
          End If
        Next
        SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau + 1, "Zones")
      End If

      ' Each layer in the polygon, city, network, circle and flow dictionaries writes its own
      ' element directly under Carte. The Groupes element after them then holds each dictionary's
      ' own XML.
      For Each oo As DictionaryEntry In mPolygones
        Dim oRedo As DictionaryEntry = oo
        Dim o As MyPolygones = oRedo.Value
        strXML.Append(o.GetXML(0, niveau + 1))
      Next

      For Each oo As DictionaryEntry In mVilles
        Dim oRedo As DictionaryEntry = oo
        Dim o As MyVilles = oRedo.Value
        strXML.Append(o.GetXML(0, niveau + 1))
      Next

      For Each oo As DictionaryEntry In mReseaux
        Dim oRedo As DictionaryEntry = oo
        Dim o As MyReseaux = oRedo.Value
        strXML.Append(o.GetXML(0, niveau + 1))
      Next

      For Each oo As DictionaryEntry In mCercles
        Dim oRedo As DictionaryEntry = oo
        Dim o As MyCercles = oRedo.Value
        strXML.Append(o.GetXML(0, niveau + 1))
      Next

      For Each oo As DictionaryEntry In mFlux
        Dim oRedo As DictionaryEntry = oo
        Dim o As MyFlux = oRedo.Value
        strXML.Append(o.GetXML(0, niveau + 1))
      Next

      SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau + 1, "Groupes")

      strXML.Append(mPolygones.GetXML(0, niveau + 2))
      strXML.Append(mVilles.GetXML(0, niveau + 2))
      strXML.Append(mReseaux.GetXML(0, niveau + 2))
      strXML.Append(mCercles.GetXML(0, niveau + 2))

      strXML.Append(mFlux.GetXML(0, niveau + 2))

      SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau + 1, "Groupes")

      strXML.Append(mTracesGPS.GetXML(0, niveau + 1))
      strXML.Append(mTitre2.GetXML(0, niveau + 1))

      strXML.Append(mGraphiques.GetXML(0, niveau + 1))
      strXML.Append(mTableaux.GetXML(0, niveau + 1))

      strXML.Append(mEncart.GetXML(0, niveau + 1))
      strXML.Append(mImages.GetXML(0, niveau + 1))
      strXML.Append(mIsochrone.GetXML(0, niveau + 1))

      strXML.Append(mOpenRaster.GetXML(0, niveau + 1))

      strXML.Append(mFlecheNord.GetXML(0, niveau + 1))


      strXML.Append(mEchelle.GetXML(0, niveau + 1))

      ' The current fiche (onFiche) is written on its own with the True flag. The Fiches element
      ' that follows lists every fiche held in mFiches, in list order.
      strXML.Append(onFiche.GetXML(0, niveau + 1, True))

      SELRAZO.Config.MyXML.SetBaliseOuvre(strXML, niveau + 1, "Fiches")

      For i = 0 To mFiches.Count - 1

        Dim oFiche As Couches.Divers.MyFiche = mFiches(i)
        strXML.Append(oFiche.GetXML(0, niveau + 2, True))

      Next
      SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau + 1, "Fiches")

      strXML.Append(mDockManager.GetXML(0, niveau + 1))

      ' The bitmap list is the last child before Carte is closed.
      strXML.Append(Me.ListeBMP.GetXML(0, niveau + 1))
      SELRAZO.Config.MyXML.SetBaliseFerme(strXML, niveau, "Carte")


      Return strXML.ToString

    End Function

    ''' <summary>
    ''' Loads a map file: it parses the file, applies it through SetXML, then rebuilds and redraws,
    ''' but only when the document has a /Carte/Calques/Calque node. FromUndo turns off undo
    ''' recording during the rebuild. A missing path raises FileNotFoundException.
    ''' </summary>
    Public Sub SetOpenXML(ByVal Path As String, ByVal FromUndo As Boolean)

      If IO.File.Exists(Path) Then

        ' The stream is opened before parsing and closed on both the failure path and the success
        ' path.
        Dim os As New IO.FileStream(Path, IO.FileMode.Open)
        ' The attached control is reset before the new content is applied.
        If mP IsNot Nothing Then
          mP.Reset()
        End If

        Dim navIt As XPath.XPathNodeIterator
        Dim nav As XPath.XPathNavigator
        Dim xmlsearch As XPath.XPathDocument
        Try
          ' DTDs are ignored and no resolver is set, so the reader does not fetch external
          ' entities or DTD files while parsing.
          Dim settings As New XmlReaderSettings()
          settings.DtdProcessing = DtdProcessing.Ignore
          settings.XmlResolver = Nothing
          xmlsearch = New XPath.XPathDocument(XmlReader.Create(os, settings))
          SetXML(xmlsearch, "")
        Catch ex As Exception
          Dim StrErr As String = ex.Message
          os.Close()
          Throw New InvalidCastException(StrErr)
        End Try
        os.Close()
        nav = xmlsearch.CreateNavigator
        navIt = nav.Select("/Carte/Calques/Calque")

        ' Without any Calque node, loading ends after SetXML. Layers are not reinitialised and
        ' nothing is redrawn here.
        If navIt.MoveNext Then
          ' The undo flag is saved and restored after the rebuild, so an undo-driven load does not
          ' record the rebuild as new undo steps.
          Dim BSav As Boolean = mIsUndoRedoPossible
          InitialiseCalques(False)
          If FromUndo Then
            mIsUndoRedoPossible = False
          End If

          ' The dock manager is locked while the map is redrawn without its final bitmap, then
          ' unlocked before the scale bar and north arrow are redrawn.
          mDockManager.LockRedraw = True
          Me.ReDrawSansBMPFinal(mWidth, mHeight)

          mDockManager.LockRedraw = False

          RedrawEchelle()
          RedrawFlecheNord()

          ' Legends are loaded under the lock after the dock manager is pointed at this map
          ' through oC. A single RedrawAll follows once the lock is released.
          mDockManager.LockRedraw = True
          Dim Navi As XPath.XPathNodeIterator = nav.Select("/Carte/Legendes")
          If Navi.MoveNext Then
            mDockManager.oC = Me
            mDockManager.SetXML(Navi)
          End If
          mDockManager.LockRedraw = False
          mDockManager.RedrawAll()
          ' The query is run again because the first iterator was already advanced by MoveNext.
          ' ListeBMP needs a fresh iterator positioned before the first Calque.
          navIt = nav.Select("/Carte/Calques/Calque")
          ListeBMP.SetXML(navIt)
          ' The final bitmap is composed only after ListeBMP has been loaded, and the current
          ' layer is applied after that.
          Me.RedrawBMPFinal()
          Me.ChangeCalque()
          If mP IsNot Nothing Then
            mP.onProjectionChanged()
          End If

          ' Data display and binding happen only when both the data table and the control exist.
          ' And evaluates both checks, which is harmless here since both are plain null tests.
          If TaSELRAZO IsNot Nothing And mP IsNot Nothing Then
            mP.onAfficheDonnees(Me, TaSELRAZO.Fichier)
            mP.DCBind()
          End If
          mIsUndoRedoPossible = BSav
        End If
      Else
        Throw New IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
      End If

    End Sub

    ''' <summary>
    ''' Applies only style settings from a file through SetXMLStyle, with the same parser settings
    ''' and error wrapping as SetOpenXML, then does a full ReDraw. There is no layer rebuild, no
    ''' undo handling and no dock manager step.
    ''' </summary>
    Sub SetOpenStyleXML(ByVal Path As String)
      If IO.File.Exists(Path) Then

        Dim os As New IO.FileStream(Path, IO.FileMode.Open)
        Dim xmlsearch As XPath.XPathDocument

        Try
          Dim settings As New XmlReaderSettings()
          settings.DtdProcessing = DtdProcessing.Ignore
          settings.XmlResolver = Nothing
          xmlsearch = New XPath.XPathDocument(XmlReader.Create(os, settings))
          SetXMLStyle(xmlsearch, "")
        Catch ex As Exception
          Dim StrErr As String = ex.Message
          os.Close()
          Throw New InvalidCastException(StrErr)
        End Try
        os.Close()
        ReDraw()
      Else
        Throw New IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
      End If

    End Sub



    ''' <summary>
    ''' Tests the point against each fiche's toolbar in list order and returns True at the first
    ''' hit. With no fiches it returns False.
    ''' </summary>
    Public Function IsOnFiche(ByVal x As Integer, ByVal y As Integer) As Boolean
      Dim i As Integer
      For i = 0 To mFiches.Count - 1
        Dim [oF] As MyFiche = mFiches(i)
        If [oF].IsOnToolBar(x, y) Then
          Return True
        End If
      Next
      Return False
    End Function

    ''' <summary>
    ''' Same toolbar test as IsOnFiche, but it returns the first fiche hit, or Nothing when the
    ''' point is on no toolbar.
    ''' </summary>
    Public Function GetFiche(ByVal x As Integer, ByVal y As Integer) As MyFiche
      Dim i As Integer
      For i = 0 To mFiches.Count - 1
        Dim [oF] As MyFiche = mFiches(i)
        If [oF].IsOnToolBar(x, y) Then
          Return [oF]
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Finds the fiche bound to a given attributable object, compared by reference, at a given
    ''' index position. It returns the first match, or Nothing.
    ''' </summary>
    Public Function GetFiche(ByVal IA As IAttributable, _
                            ByVal Indice As Integer) As MyFiche

      Dim i As Integer
      For i = 0 To mFiches.Count - 1
        Dim [oF] As MyFiche = mFiches(i)
        If [oF].mIA Is IA AndAlso [oF].mIndexPosition = Indice Then
          Return [oF]
        End If
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Stores a clone, not F, and wires the clone's RemoveFiche and Redraw events to this map.
    ''' Later changes must target the stored clone, for example one found by GetFiche. With
    ''' Redessine False the fiche is only listed and the screen is left unchanged.
    ''' </summary>
    Public Sub AddFiche(ByVal F As MyFiche, ByVal Redessine As Boolean)
      Dim MyFiche As MyFiche = F.Clone
      MyFiche.IsInListe = True
      AddHandler MyFiche.RemoveFiche, AddressOf Me.RemoveFiche
      AddHandler MyFiche.Redraw, AddressOf RedrawFichesTotal
      mFiches.Add(MyFiche)
      If Redessine Then
        RedrawFiches()
        RedrawBMPFinal()
        Me.Invalidate()
      End If
    End Sub
    ''' <summary>
    ''' Redraws the fiches, then recomposes the final bitmap from them, then invalidates so the
    ''' control repaints. Changing this order would paint a stale bitmap.
    ''' </summary>
    Public Sub RedrawFichesTotal()
      RedrawFiches()
      RedrawBMPFinal()
      Me.Invalidate()
    End Sub
    ''' <summary>
    ''' F is expected to be the stored instance whose events AddFiche wired. Its handlers are
    ''' removed before it leaves the list. The control's current fiche is cleared only when
    ''' Redessine is True.
    ''' </summary>
    Public Sub RemoveFiche(ByVal F As MyFiche, ByVal Redessine As Boolean)
      F.RemoveHandlers()
      mFiches.Remove(F)
      If Redessine Then
        RedrawFiches()
        RedrawBMPFinal()
        If mP IsNot Nothing Then
          mP.onFiche = Nothing
        End If

        Me.Invalidate()
      End If
    End Sub


    Public Property Rasters() As MyGroupesRasters
      Get
        Return mRasters
      End Get
      Set(ByVal Value As MyGroupesRasters)
        mRasters = Value
      End Set
    End Property
    ''' <summary>
    ''' Gestion des instances des fenêtres ancrables
    ''' </summary>
    Public Property DockManager() As MyDockManager
      Get
        Return mDockManager
      End Get
      Set(ByVal Value As MyDockManager)
        mDockManager = Value
      End Set
    End Property
    Public Property Echelle() As MyEchelle

      Get
        Return mEchelle
      End Get
      Set(ByVal Value As MyEchelle)
        mEchelle = Value
      End Set
    End Property
    Public Property Tableaux() As MyTableaux

      Get
        Return mTableaux
      End Get
      Set(ByVal Value As MyTableaux)
        mTableaux = Value
      End Set
    End Property

    Public Property Titres() As MyTitre2s
      Get
        Return mTitre2
      End Get
      Set(ByVal Value As MyTitre2s)
        mTitre2 = Value
      End Set
    End Property
    Public Property Encart() As MyEncarts
      Get
        Return mEncart
      End Get
      Set(ByVal Value As MyEncarts)
        mEncart = Value
      End Set
    End Property

    ''' <summary>
    ''' mTrace GPS
    ''' </summary>
    Public Property TraceGPS() As MyTracesGPS
      Get
        Return mTracesGPS
      End Get
      Set(ByVal Value As MyTracesGPS)
        mTracesGPS = Value
      End Set
    End Property

    Public Property OrigineBounds() As MyRectangleF
      Get
        Return mOrigineBounds
      End Get
      Set(ByVal Value As MyRectangleF)
        mOrigineBounds = Value
      End Set
    End Property

    Public Property Bounds() As MyRectangleF
      Get
        Return mBounds
      End Get
      Set(ByVal Value As MyRectangleF)
        mBounds = Value
      End Set
    End Property

    Public Property RectangleEncart() As MyRectangleF
      Get
        Return mRectangleEncart
      End Get
      Set(ByVal Value As MyRectangleF)
        mRectangleEncart = Value
      End Set
    End Property


    ''' <summary>
    ''' Plus d'utilisation pour l'instant
    ''' </summary>
    Public Property LockRedrawFinal() As Boolean
      Get
        Return mLockRedrawFinal
      End Get
      Set(ByVal Value As Boolean)
        mLockRedrawFinal = Value
      End Set
    End Property

    Public Property ZoomFactor() As Double
      Get
        Return mZoomFactor
      End Get
      Set(ByVal Value As Double)
        mZoomFactor = Value
      End Set
    End Property

    Public Property BackGround() As MyCadreBackground
      Get
        Return mBackGround
      End Get
      Set(ByVal value As MyCadreBackground)
        mBackGround = value
      End Set
    End Property


    Public Property OpenRaster() As MyOpenRaster
      Get
        Return mOpenRaster
      End Get
      Set(ByVal value As MyOpenRaster)
        mOpenRaster = value
      End Set
    End Property
    Public Property IsUndoRedoPossible() As Boolean
      Get
        Return mIsUndoRedoPossible
      End Get
      Set(ByVal value As Boolean)
        mIsUndoRedoPossible = value
      End Set
    End Property


    ''' <summary>
    ''' PB de dualité VB6 - .NET
    ''' </summary>
    Public Property Picture() As ICarteControl
      Get
        Return mP
      End Get
      Set(ByVal value As ICarteControl)
        mP = value
      End Set
    End Property

    ''' <summary>
    ''' Pour spécifier le multithreading
    ''' </summary>
    Public Property IsAsync() As Boolean
      Get
        Return mIsAsync
      End Get
      Set(ByVal Value As Boolean)
        mIsAsync = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns the base collection count, which is the number of zones that GetXML and the lookups
    ''' iterate over.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
      Get
        Return MyBase.Count
      End Get
    End Property

    ''' <summary>
    ''' The width is written by GetXML and passed to ReDrawSansBMPFinal when a file is loaded.
    ''' </summary>
    Public Property GetWidth() As Integer
      Get
        Return mWidth
      End Get
      Set(ByVal Value As Integer)
        mWidth = Value
      End Set
    End Property

    Public Property GetHeight() As Integer
      Get
        Return mHeight
      End Get
      Set(ByVal Value As Integer)
        mHeight = Value
      End Set
    End Property

    Public Property CadreDessin() As Rectangle
      Get
        Return mCadreDessin
      End Get
      Set(ByVal Value As Rectangle)
        mCadreDessin = Value
      End Set
    End Property

    Public Property Projection() As IProjection
      Get
        Return mProjection
      End Get
      Set(ByVal Value As IProjection)
        mProjection = Value
      End Set
    End Property

    ''' <summary>
    ''' gestion des modèles de légendes et non des légendes interactives deCartesControl ???
    ''' </summary>
    Public Property Legende() As Legendes.MyLegends
      Get
        Return mInterval.mLegends
      End Get
      Set(ByVal Value As Legendes.MyLegends)
        mInterval.mLegends = Value
      End Set
    End Property

    ''' <summary>
    ''' Matches IndexPostionDansFichier, not list position, with a linear scan. The getter returns
    ''' Nothing when nothing matches or the scan throws. The setter replaces the first match and
    ''' does nothing when there is none.
    ''' </summary>
    Public Property ItemByPositionDansFichier(ByVal Index As Integer) As IItemDiscretisable

      Get
        Try
          For i = 0 To Me.Count - 1
            If Me.Item(i).IndexPostionDansFichier = Index Then
              Return Me.Item(i)
            End If
          Next
        Catch ex As Exception

        End Try
        Return Nothing
      End Get
      Set(ByVal Value As IItemDiscretisable)
        For i = 0 To Me.Count - 1
          If Me.Item(i).IndexPostionDansFichier = Index Then
            List.Item(i) = Value
            Exit For
          End If
        Next
      End Set
    End Property
    ''' <summary>
    ''' The getter matches by position in the file, like ItemByPositionDansFichier.
    ''' </summary>
    Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyCarte

      Get
        Try
          For i = 0 To Me.Count - 1
            If Me.Item(i).IndexPostionDansFichier = Index Then
              Return Me.Item(i)
            End If
          Next
        Catch ex As Exception

        End Try
        Return Nothing
      End Get
      Set(ByVal Value As MyCarte)
        ' The setter passes Index to Item(Integer), so here it is used as a list position.
        Me.Item(Index) = Value
      End Set
    End Property
    ''' <summary>
    ''' Delegates to Item(String). A missing ID gives Nothing, and any exception from the lookup is
    ''' also turned into Nothing.
    ''' </summary>
    Public Property ItemDiscretisation(ByVal ID As String) As IItemDiscretisable

      Get
        Try
          Return Me.Item(ID)
        Catch ex As Exception
        End Try
        Return Nothing
      End Get
      Set(ByVal Value As IItemDiscretisable)
        Me.Item(ID) = Value
      End Set
    End Property
    ''' <summary>
    ''' The getter returns Nothing for an out-of-range index. The setter writes straight to the list
    ''' and raises for a bad index.
    ''' </summary>
    Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable

      Get
        Try
          Return List.Item(Index)
        Catch ex As Exception
        End Try
        Return Nothing
      End Get
      Set(ByVal Value As IItemDiscretisable)
        List.Item(Index) = Value
      End Set
    End Property
    ''' <summary>
    ''' Renvoie si la catégorie existe déjà
    ''' </summary>

    Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
      ' Linear scan comparing each zone's category with =. It is False for an empty collection.
      For i = 0 To Me.Count - 1
        If Me.Item(i).mCategorie = Categorie Then
          Return True
        End If
      Next
      Return False
    End Function
    ''' <summary>
    ''' Pour accéder aux Calques
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyCarte
      Get
        Try
          Return List.Item(Index)
        Catch ex As Exception

        End Try
        Return Nothing
      End Get
      Set(ByVal Value As MyCarte)
        List.Item(Index) = Value
      End Set
    End Property
    ''' <summary>
    ''' The ID index is tried first, and its first matching row is used as the list position.
    ''' Otherwise a scan starts at iAccel, the position of the last hit, and then wraps from 0 up to
    ''' iAccel. Example: with 10 zones, iAccel 7 and the ID at position 2, positions 7 to 9 are
    ''' checked first, then 0 to 2 finds it and iAccel becomes 2.
    ''' </summary>
    Default Public Property Item(ByVal ID As String) As MyCarte
      Get

        If mIDIndexIndex IsNot Nothing Then ' projet charge et tableIDINDEX connue
          Dim o As New MyStringIndexValue(ID)
          Dim d As MyRowIDArray = mIDIndexIndex.SearchEgal(o)
          ' Charge Select dans le fichier, quand 2 fichiers auront le meme champ ID, ca marchera plus ??
          ' Recherche par indexation permet ce traitement
          ' Indexation par IDColonne et IDIndexTable
          If d.Count > 0 Then
            Return Me.Item(d(0))
          End If
        End If

        ' Si pas d'indexilisation de la table ou d'erreur, traitement de recherche lente 
        Dim o1 As String

        With List
          ' If iAccel is at or past the end, for instance after items were removed, this loop is
          ' empty. The wrap loop then still covers positions 0 to Count - 1.
          For i = iAccel To .Count - 1
            o1 = CType(.Item(i), MyCarte).ID

            If o1 = ID Then
              iAccel = i
              Return CType(.Item(i), MyCarte)
            End If
          Next

          For i = 0 To Math.Min(iAccel, .Count - 1)
            o1 = CType(.Item(i), MyCarte).ID
            If o1 = ID Then
              iAccel = i
              Return CType(.Item(i), MyCarte)
            End If
          Next


        End With
        Return Nothing
      End Get

      Set(ByVal Value As MyCarte)
        ' The setter uses the getter to locate the zone, so iAccel may move. It replaces the zone
        ' at its current list position, and an unknown ID leaves the list unchanged.
        Dim oCarte As MyCarte = Me.Item(ID)
        If oCarte IsNot Nothing Then
          List.Item(List.IndexOf(oCarte)) = Value
        End If
      End Set
    End Property

  End Class


End Namespace
