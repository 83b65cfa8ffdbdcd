' Keeps one map document: where it sits on screen (Bounds) against the real-world extent it shows
' (OrigineBounds), its projection, and its parts (open rasters, GPS traces, inserts, titles, scale
' bar, north arrow, tables and docked items). Redraws work per part and per tile. Each part writes
' one image file per tile into ListeBMP through SaveCalque. RedrawBMPFinal then composes each
' tile's layer images, plus any watermark, into BMPFinal, which Draw paints on the attached
' control mP. Geometry methods ending in SansRedraw only change Bounds and object sizes; their
' plain forms also redraw and invalidate mP, so they need a control attached. The whole state
' round-trips as XML through GetXML and SetXML/SetOpenXML; this also feeds the undo stack, which
' saves a snapshot after a composed redraw and reloads one with snapshotting switched off.
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyXML
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Transformations
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Parseur.GeoProjections.Declarations
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Config.DIALOGUE

Imports Selrazo.Parseur.Kernel
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Geo
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Dessin
Imports Selrazo.Carte.Base.Positionement

Imports Selrazo.Carte.Base.Divers

Namespace Couches.Traces
    Partial Public Class MyCarteGPS
        Implements System.ICloneable
        Implements System.IDisposable
        Implements ICalque
        Implements ICarte

#Region "PARTIE CALQUES"
        ''' <summary>
        ''' No options are offered, so CalqueHeight reduces to its 36-pixel header and
        ''' CalqueOptionName, CalqueSetOption and CalqueOptionVignette are never reached with a
        ''' valid index.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 0
        End Function

        ''' <summary>
        ''' With no options every index is out of range, and the result is the empty string whatever
        ''' the index.
        ''' </summary>
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
            Return ""
        End Function

        ''' <summary>
        ''' An empty Select: choosing an option changes nothing on this map.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
            Select Case Index
            End Select
        End Sub

        ''' <summary>
        ''' Returns a W x H bitmap that is only cleared to transparent. The caller owns it and must
        ''' dispose it.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements ICalque.CalqueOptionVignette
            Dim mThumb As System.Drawing.Bitmap
            Dim g As System.Drawing.Graphics
            mThumb = New System.Drawing.Bitmap(W, H)
            g = Graphics.FromImage(mThumb)
            g.Clear(Color.Transparent)
            Select Case Index
                Case 0
            End Select
            g.Dispose()
            Return mThumb
        End Function

        ''' <summary>
        ''' Height of the layer-panel entry: a 36-pixel header plus 16 pixels per option, so 36
        ''' here.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Return 36 + 16 * CalqueNbOption()
        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        ''' <summary>
        ''' Maps a pixel offset to an option row: x = 60 gives Int(24 / 16) = 1, x = 36 gives 0.
        ''' Offsets inside the header give negative rows, because Int rounds down, e.g. x = 30 gives
        ''' -1.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            Return Int((x - 36) / 16)
        End Function
#End Region


        ''' <summary>
        ''' Name under which this map's traces layer is known.
        ''' </summary>
        Public Const Calque_TRACES_GPS As String = "TRACES"

        ''' <summary>
        ''' Tile IDs waiting for a partial redraw. AddFilesID grows the set, and
        ''' RedrawBMPFinalPartiel consumes and empties it.
        ''' </summary>
        Public mFileIDs As Selrazo.Config.Index.MyRowIDArray
        ''' <summary>
        ''' The attached display control, or Nothing for an off-screen copy. Every redraw and
        ''' progress call that reaches it first checks for Nothing, except the plain geometry
        ''' methods, which use it unguarded.
        ''' </summary>
        Public mP As GPSControl
        ''' <summary>
        ''' Per-layer tile images that RedrawBMPFinal composes. Adding or removing an entry fires
        ''' ChangeCalque once InitialiseCalques(True) has wired the handlers.
        ''' </summary>
        Public ListeBMP As MyBMPCalques

        Public Sub New()
            Me.New(True)
        End Sub

        ''' <summary>
        ''' Creates the map's parts. With Init False (a clone in the making) the layer list gets no
        ''' handlers: the caller copies its own list or calls InitialiseCalques(True).
        ''' </summary>
        Public Sub New(ByVal Init As Boolean)
            ' Each part is created here so that the XML loaders and the redraws can assume none of
            ' them is Nothing. Parts with a parent link are pointed back at this map straight
            ' away.
            mFileIDs = New Selrazo.Config.Index.MyRowIDArray
            mBackGround = New MyCadreBackground
            mBackGround.Oc = Me
            mOpenRaster = New MyOpenRaster
            mOpenRaster.SetParentCarte(Me)
            mEncart = New MyEncarts
            mEncart.SetParentCarte(Me)
            mTitre2 = New MyTitre2s
            mEchelle = New Geo.MyEchelle
            mEchelle.oC = Me
            mFlecheNord = New Geo.MyFlecheNord
            mFlecheNord.oC = Me
            mTableaux = New MyTableaux
            mDockManager = New MyDockManager
            mDockManager.oC = Me
            mRasters = New MyGroupesRasters
            mRasters.SetParentCarte(Me)
            mTransform = New MyTransforms
            mTracesGPS = New MyTracesGPS
            mTracesGPS.oC = Me
            ' Starts as an empty displacement; Translate replaces it for the length of one redraw
            ' and then sets it to Nothing.
            mTranslateDeplacement = New MyTriPoint
            ' A zoom factor of 1 means the map has not been scaled since the last fit;
            ' ChangeRapportSansRedraw multiplies it by each ratio.
            mZoomFactor = 1
            BMPFinal = New MyBMPCalque
            ListeBMP = New MyBMPCalques
            ListeBMP.SetParent(Me)
            ' Only the handlers depend on Init; every part above is built in both cases.
            If Init Then InitialiseCalques(True)
        End Sub
        Public IsLock As Boolean

        Private mIsAsync As Boolean

        ''' <summary>
        ''' The setter casts to MyBMPCalques, so any other IBmpListe implementation throws an
        ''' InvalidCastException.
        ''' </summary>
        Public Property BmpListe As IBmpListe Implements ICarte.BmpListe
            Get
                Return Me.ListeBMP
            End Get
            Set(ByVal Value As IBmpListe)
                ListeBMP = CType(Value, MyBMPCalques)
            End Set
        End Property
        Public Property FilesID() As Selrazo.Config.Index.MyRowIDArray Implements ICarte.FilesID
            Get
                Return mFileIDs
            End Get
            Set(ByVal value As Selrazo.Config.Index.MyRowIDArray)
                mFileIDs = value
            End Set
        End Property

        ''' <summary>
        ''' Adds to mFileIDs the tiles that rectangle R (in picture pixels) touches, given the map's
        ''' current size, keeping the IDs already collected.
        ''' </summary>
        Public Sub AddFilesID(ByVal R As Rectangle) Implements Selrazo.Utilities.Tableaux.ITableauAble.AddFilesID
            mFileIDs = Selrazo.Config.Index.MyRowIDArray.Union(Me.mFileIDs, MyBMPCalques.GetFileIDs(Me.mWidth, Me.mHeight, R))
        End Sub

        Public Sub Invalidate() Implements ICarte.Invalidate
            If Me.mP IsNot Nothing Then Me.mP.P.Invalidate()
        End Sub

        ''' <summary>
        ''' A map with no control attached counts as expired; otherwise the control decides.
        ''' </summary>
        Public Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements ICarte.IsExpire
            Return Me.mP Is Nothing OrElse Me.mP.IsExpire(CheckComplet)
        End Function

        ''' <summary>
        ''' First = True wires the layer-list events to ChangeCalque and must run only once per
        ''' list, or each change would notify twice. First = False only empties the list, keeping
        ''' the handlers.
        ''' </summary>
        Public Sub InitialiseCalques(ByVal First As Boolean)
            If First Then
                AddHandler ListeBMP.AddCalque, AddressOf ChangeCalque
                AddHandler ListeBMP.RemoveCalque, AddressOf ChangeCalque
            Else
                ListeBMP.Clear()
            End If
        End Sub

        ''' <summary>
        ''' Reinitialises the control's layer panel and tells it the layer list changed; off-screen
        ''' copies (mP Nothing) skip this.
        ''' </summary>
        Private Sub ChangeCalque()
            If Me.mP IsNot Nothing Then
                Me.mP.TCalque.Initialisation()
                Me.mP.onChangeCalque()
            End If
        End Sub

#Region " Lecture et écriture XML "
        ''' <summary>
        ''' The file is created or truncated, then filled with the full XML including its header
        ''' line.
        ''' </summary>
        Public Sub SaveXML(ByVal Path As String) Implements ICarte.SaveXML
            Path = RenvoiFichier(Path, "", False)
            Dim FS As New IO.FileStream(Path, IO.FileMode.Create)
            Dim SW As New IO.StreamWriter(FS)
            ' GetXML writes numbers with the current culture's ToString, and SetXML reads them
            ' with the current culture's Parse, so a file reads back correctly under the culture
            ' that wrote it.
            SW.Write(GetXML(True, 0))
            SW.Close()
            FS.Close()
        End Sub

        ''' <summary>
        ''' Applies one Carte element to this map. Width and Height are optional, but the eight
        ''' OrigineBounds* and Bounds* elements are read without checking MoveNext, so every saved
        ''' map must carry them.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim RBounds As MyRectangleF
            Dim nH As Double
            Dim Iter As XPathNodeIterator = It.Current.Select("Width")
            If Iter.MoveNext() Then
                Me.mWidth = Integer.Parse(Iter.Current.Value)
            End If
            Iter = It.Current.Select("Height")
            If Iter.MoveNext() Then
                Me.mHeight = Integer.Parse(Iter.Current.Value)
            End If
            ' The control is resized before anything else so later steps see the loaded size.
            If Me.mP IsNot Nothing Then
                Me.mP.Width = Me.mWidth
                Me.mP.Height = Me.mHeight
            End If
            Iter = It.Current.Select("OrigineBoundsX")
            Iter.MoveNext()
            Dim ItP As XPathNodeIterator
            Dim ROriBounds As MyRectangleF
            Dim nW As Double
            Dim nX As Double = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("OrigineBoundsY")
            Iter.MoveNext()
            Dim nY As Double = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("OrigineBoundsWidth")
            Iter.MoveNext()
            nW = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("OrigineBoundsHeight")
            Iter.MoveNext()
            nH = Double.Parse(Iter.Current.Value)
            ROriBounds = New MyRectangleF(nX, nY, nW, nH)
            ' A clone is stored, so the map does not keep the rectangle built from the parsed
            ' values.
            Me.OrigineBounds = CType(ROriBounds.Clone(), MyRectangleF)
            Iter = It.Current.Select("BoundsX")
            Iter.MoveNext()
            nX = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("BoundsY")
            Iter.MoveNext()
            nY = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("BoundsWidth")
            Iter.MoveNext()
            nW = Double.Parse(Iter.Current.Value)
            Iter = It.Current.Select("BoundsHeight")
            Iter.MoveNext()
            nH = Double.Parse(Iter.Current.Value)
            RBounds = New MyRectangleF(nX, nY, nW, nH)
            Me.Bounds = CType(RBounds.Clone(), MyRectangleF)
            ' When Projection is present, its four children are required. An ID unknown to
            ' Projections leaves the current projection in place.
            Iter = It.Current.Select("Projection")
            If Iter.MoveNext() Then
                Dim UAngle As IProjection.UniteAngle
                Dim TCoord As IProjection.TypeCoordonnees
                Dim ProjID As Integer = -1
                Dim ULongueur As IProjection.UniteLongueur = IProjection.UniteLongueur.METRES
                UAngle = IProjection.UniteAngle.DEGRESDECIMAUX
                TCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                ItP = Iter.Current.Select("ProjID")
                ItP.MoveNext()
                ProjID = Integer.Parse(ItP.Current.Value)
                ItP = Iter.Current.Select("Coordonnees")
                ItP.MoveNext()
                TCoord = CType([Enum].Parse(GetType(IProjection.TypeCoordonnees), ItP.Current.Value), IProjection.TypeCoordonnees)
                ItP = Iter.Current.Select("Unite")
                ItP.MoveNext()
                ULongueur = CType([Enum].Parse(GetType(IProjection.UniteLongueur), ItP.Current.Value), IProjection.UniteLongueur)
                ItP = Iter.Current.Select("Angle")
                ItP.MoveNext()
                UAngle = CType([Enum].Parse(GetType(IProjection.UniteAngle), ItP.Current.Value), IProjection.UniteAngle)
                If Projections.ProjByID(ProjID) IsNot Nothing Then
                    ' The units are set on a clone, not on the object ProjByID returns.
                    Dim Proj As IProjection = CType(Projections.ProjByID(ProjID).Clone(), IProjection)
                    Proj.AngleUnite = UAngle
                    Proj.Unite = ULongueur
                    Proj.TypeCoord = TCoord
                    Me.mProjection = Proj
                End If
            End If
            ' Traces, inserts, titles and tables are emptied before loading, so a Carte element
            ' without them leaves the map with none. Open rasters, north arrow and scale bar are
            ' not cleared, and keep their state when their element is missing.
            Me.mTracesGPS.Clear()
            Me.mTracesGPS.SetParentCarte(Me, False, False)
            Iter = It.Current.Select("Tracks")
            If Iter.MoveNext() Then
                ' The traces, north arrow and scale bar receive the Carte iterator It; open
                ' rasters, inserts, titles and tables receive the iterator positioned on their own
                ' element.
                Me.mTracesGPS.SetXML(It)
            End If
            Iter = It.Current.Select("OpenRasters")
            If Iter.MoveNext() Then
                Me.mOpenRaster.SetXML(Iter)
            End If
            Iter = It.Current.Select("FlecheNord")
            If Iter.MoveNext() Then
                Me.mFlecheNord.SetXML(It)
            End If
            Iter = It.Current.Select("Echelle")
            If Iter.MoveNext() Then
                Me.mEchelle.SetXML(It)
            End If
            Me.mEncart.Clear()
            Iter = It.Current.Select("Encarts")
            If Iter.MoveNext() Then
                Me.mEncart.SetXML(Iter)
            End If
            Me.mTitre2.Clear()
            Iter = It.Current.Select("Titres")
            If Iter.MoveNext() Then
                Me.mTitre2.SetXML(Iter)
            End If
            Me.mTableaux.Clear()
            Iter = It.Current.Select("Tableaux")
            If Iter.MoveNext() Then
                Me.mTableaux.SetXML(Iter)
            End If
        End Sub

        ''' <summary>
        ''' Root is prefixed to "/Carte"; with Root "" the path is the document's root Carte
        ''' element. Each matching element is applied in turn, so for repeated elements the last one
        ''' sets the scalar fields.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String)
            Dim It As XPathNodeIterator
            Dim Nav As XPathNavigator = xPathDoc.CreateNavigator()
            It = Nav.Select(Root & "/Carte")
            While It.MoveNext()
                SetXML(It)
            End While
        End Sub

        ''' <summary>
        ''' Same selection as SetXML, but applies only the style parts through the iterator overload
        ''' below.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal xPathDoc As XPathDocument, ByVal Root As String)
            Dim It As XPathNodeIterator
            Dim Nav As XPathNavigator = xPathDoc.CreateNavigator()
            It = Nav.Select(Root & "/Carte")
            While It.MoveNext()
                SetXMLStyle(It)
            End While
        End Sub

        ''' <summary>
        ''' Loads a style: size, screen bounds and the look of rasters, inserts, titles, arrow,
        ''' scale bar and tables. It leaves the map's real extent, projection and traces as they
        ''' are.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
            Dim RBounds As MyRectangleF
            Dim nH As Single
            Dim Iter As XPathNodeIterator = It.Current.Select("Width")
            If Iter.MoveNext() Then
                Me.mWidth = Integer.Parse(Iter.Current.Value)
            End If
            Iter = It.Current.Select("Height")
            If Iter.MoveNext() Then
                Me.mHeight = Integer.Parse(Iter.Current.Value)
            End If
            If Me.mP IsNot Nothing Then
                Me.mP.Width = Me.mWidth
                Me.mP.Height = Me.mHeight
            End If
            ' Bounds values go through Single here, unlike SetXML, which keeps Double precision.
            Iter = It.Current.Select("BoundsX")
            Iter.MoveNext()
            Dim nW As Single
            Dim nX As Single = CSng(Double.Parse(Iter.Current.Value))
            Iter = It.Current.Select("BoundsY")
            Iter.MoveNext()
            Dim nY As Single = CSng(Double.Parse(Iter.Current.Value))
            Iter = It.Current.Select("BoundsWidth")
            Iter.MoveNext()
            nW = CSng(Double.Parse(Iter.Current.Value))
            Iter = It.Current.Select("BoundsHeight")
            Iter.MoveNext()
            nH = CSng(Double.Parse(Iter.Current.Value))
            RBounds = New MyRectangleF(nX, nY, nW, nH)
            Me.Bounds = CType(RBounds.Clone(), MyRectangleF)
            Iter = It.Current.Select("OpenRasters")
            If Iter.MoveNext() Then
                Me.mOpenRaster.SetXMLStyle(Iter)
            End If
            Iter = It.Current.Select("Encarts")
            If Iter.MoveNext() Then
                Me.mEncart.SetXMLStyle(Iter)
            End If
            Iter = It.Current.Select("Titres")
            If Iter.MoveNext() Then
                Me.mTitre2.SetXMLStyle(Iter)
            End If
            Iter = It.Current.Select("FlecheNord")
            If Iter.MoveNext() Then
                Me.mFlecheNord.SetXMLStyle(It)
            End If
            Iter = It.Current.Select("Echelle")
            If Iter.MoveNext() Then
                Me.mEchelle.SetXMLStyle(It)
            End If
            Iter = It.Current.Select("Tableaux")
            If Iter.MoveNext() Then
                Me.mTableaux.SetXMLStyle(Iter)
            End If
            ' Bounds is reset to the map's own real extent and fitted to the drawing frame. The
            ' style's screen rectangle, kept in RBounds, is applied last, so the map ends up
            ' fitted inside that rectangle.
            Me.OrigineBounds = CType(Me.OrigineBounds.Clone(), MyRectangleF)
            Me.Bounds = CType(Me.OrigineBounds.Clone(), MyRectangleF)
            AjusteCarteTailleCadre()
            ' Fits the map inside RBounds at its top-left corner without centring.
            SetBoundsSansRedraw(RBounds)
        End Sub

        ''' <summary>
        ''' niveau sets the indentation depth passed to SetBalise: the Carte element sits at niveau
        ''' and its children at niveau + 1. IsHeader adds the XML declaration and a blank line, as
        ''' SaveXML needs and embedded uses must not.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim Tab1, Tab2, Tab3 As String
            Dim SB As New System.Text.StringBuilder
            Tab1 = ""
            Tab2 = ""
            For i As Integer = 1 To niveau
                Tab1 &= vbTab
            Next
            Tab2 = Tab1 & vbTab
            Tab3 = Tab2 & vbTab
            If IsHeader Then
                SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                SB.Append(vbNewLine)
                SB.Append(vbNewLine)
            End If
            SetBaliseOuvre(SB, niveau, "Carte")
            SetBalise(SB, niveau + 1, "Width", Me.mWidth.ToString)
            SetBalise(SB, niveau + 1, "Height", Me.mHeight.ToString)
            SetBalise(SB, niveau + 1, "OrigineBoundsX", Me.OrigineBounds.X.ToString)
            SetBalise(SB, niveau + 1, "OrigineBoundsY", Me.OrigineBounds.Y.ToString)
            SetBalise(SB, niveau + 1, "OrigineBoundsWidth", Me.OrigineBounds.Width.ToString)
            SetBalise(SB, niveau + 1, "OrigineBoundsHeight", Me.OrigineBounds.Height.ToString)
            SetBalise(SB, niveau + 1, "BoundsX", Me.Bounds.X.ToString)
            SetBalise(SB, niveau + 1, "BoundsY", Me.Bounds.Y.ToString)
            SetBalise(SB, niveau + 1, "BoundsWidth", Me.Bounds.Width.ToString)
            SetBalise(SB, niveau + 1, "BoundsHeight", Me.Bounds.Height.ToString)
            ' Projection is written only when set; SetXML then leaves the projection unchanged on
            ' reload.
            If Me.mProjection IsNot Nothing Then
                SetBaliseOuvre(SB, niveau + 1, "Projection")
                SetBalise(SB, niveau + 2, "ProjID", Me.mProjection.ProjID.ToString)
                SetBalise(SB, niveau + 2, "Coordonnees", Me.mProjection.TypeCoord.ToString)
                SetBalise(SB, niveau + 2, "Unite", Me.mProjection.Unite.ToString)
                SetBalise(SB, niveau + 2, "Angle", Me.mProjection.AngleUnite.ToString)
                SetBaliseFerme(SB, niveau + 1, "Projection")
            End If
            ' Each part writes its own element. SetXML reads the first seven back, and SetOpenXML
            ' reads the Legendes and Calques elements separately.
            SB.Append(Me.mTracesGPS.GetXML(False, niveau + 1))
            SB.Append(Me.mTitre2.GetXML(False, niveau + 1))
            SB.Append(Me.mOpenRaster.GetXML(False, niveau + 1))
            SB.Append(Me.mEncart.GetXML(False, niveau + 1))
            SB.Append(Me.mFlecheNord.GetXML(False, niveau + 1))
            SB.Append(Me.mEchelle.GetXML(False, niveau + 1))
            SB.Append(Me.mTableaux.GetXML(False, niveau + 1))
            SB.Append(Me.mDockManager.GetXML(False, niveau + 1))
            SB.Append(ListeBMP.GetXML(False, niveau + 1))
            SetBaliseFerme(SB, niveau, "Carte")
            Return SB.ToString
        End Function

        ''' <summary>
        ''' DOCTYPE declarations are skipped and no external resource is fetched while the map file
        ''' is read.
        ''' </summary>
        Private Shared Function CreateXmlReader(ByVal S As IO.Stream) As XmlReader
            Dim Settings As New XmlReaderSettings
            Settings.DtdProcessing = DtdProcessing.Ignore
            Settings.XmlResolver = Nothing
            Return XmlReader.Create(S, Settings)
        End Function

        ''' <summary>
        ''' Loads a saved map and, when the file lists layer images, rebuilds and composes all of
        ''' them. FromUndo switches snapshotting off for the duration, so reloading an undo entry
        ''' does not push a new one.
        ''' </summary>
        Public Sub SetOpenXML(ByVal Path As String, ByVal FromUndo As Boolean)
            If IO.File.Exists(Path) Then
                Dim FS As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
                ' The control is reset before parsing, so it is already reset if the file then
                ' fails to parse.
                If Me.mP IsNot Nothing Then
                    Me.mP.Reset()
                End If
                Dim It As XPathNodeIterator
                Dim Nav As XPathNavigator
                Dim xPathDoc As XPathDocument
                Try
                    xPathDoc = New XPathDocument(CreateXmlReader(FS))
                    SetXML(xPathDoc, "")
                Catch ex As Exception
                    FS.Close()
                    ' Any parse or load error reaches callers as an InvalidCastException carrying
                    ' the original message. The stream is closed on both paths.
                    Throw New InvalidCastException(ex.Message)
                End Try
                FS.Close()
                Nav = xPathDoc.CreateNavigator()
                It = Nav.Select("/Carte/Calques/Calque")
                ' Without any /Carte/Calques/Calque element, only SetXML's values are applied and
                ' nothing is redrawn.
                If It.MoveNext() Then
                    Dim ItL As XPathNodeIterator
                    Dim OldUndo As Boolean = Me.mIsUndoRedoPossible
                    ' Empties the layer list but keeps its handlers, so the reload below refills
                    ' the same list.
                    InitialiseCalques(False)
                    ' RedrawBMPFinal saves a snapshot whenever mIsUndoRedoPossible is set.
                    ' Clearing it here keeps the undo stack unchanged while an undo entry is
                    ' reloaded.
                    If FromUndo Then
                        Me.mIsUndoRedoPossible = False
                    End If
                    ' Docked items are cleared and the layers redrawn while the dock is locked;
                    ' the saved legends are then loaded and drawn once after unlocking.
                    Me.mDockManager.LockRedraw = True
                    Me.mDockManager.Clear()
                    ReDrawSansBMPFinal(Me.mWidth, Me.mHeight)
                    ItL = Nav.Select("/Carte/Legendes")
                    If ItL.MoveNext() Then
                        Me.mDockManager.oC = Me
                        Me.mDockManager.SetXML(ItL)
                    End If
                    Me.mDockManager.LockRedraw = False
                    Me.mDockManager.RedrawAll()
                    ' The iterator is selected again because the one above was already advanced by
                    ' MoveNext.
                    It = Nav.Select("/Carte/Calques/Calque")
                    ListeBMP.SetXML(It)
                    ' Composes the tiles from the reloaded layer images before telling the control
                    ' that the layers and projection changed.
                    RedrawBMPFinal()
                    ChangeCalque()
                    If Me.mP IsNot Nothing Then
                        Me.mP.onProjectionChanged()
                    End If
                    ' Restores the caller's undo setting even when FromUndo cleared it.
                    Me.mIsUndoRedoPossible = OldUndo
                End If
            Else
                ' Missing files are reported with a French message naming the path.
                Throw New IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
            End If
        End Sub

        ''' <summary>
        ''' Like SetOpenXML, but applies only a style, then runs a full ReDraw. Parse errors surface
        ''' as InvalidCastException.
        ''' </summary>
        Public Sub SetOpenStyleXML(ByVal Path As String)
            If IO.File.Exists(Path) Then
                Dim FS As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
                Try
                    Dim xPathDoc As New XPathDocument(CreateXmlReader(FS))
                    SetXMLStyle(xPathDoc, "")
                Catch ex As Exception
                    FS.Close()
                    Throw New InvalidCastException(ex.Message)
                End Try
                FS.Close()
                ReDraw()
            Else
                Throw New IO.FileNotFoundException("Le fichier " & Path & " n'existe pas.")
            End If
        End Sub
#End Region

        ''' <summary>
        ''' This map keeps no spatial index: the getter always returns Nothing and the setter
        ''' discards its value.
        ''' </summary>
        Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject) Implements ICarte.TreeQuadIndex
            Get
                Return Nothing
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
            End Set
        End Property

        Public Property IsAsync() As Boolean Implements ICarte.IsAsync
            Get
                Return Me.mIsAsync
            End Get
            Set(ByVal value As Boolean)
                Me.mIsAsync = value
            End Set
        End Property
        Public Property Rasters() As Couches.Rasters.MyGroupesRasters Implements ICarte.Rasters
            Get
                Return Me.mRasters
            End Get
            Set(ByVal Value As Couches.Rasters.MyGroupesRasters)
                Me.mRasters = Value
            End Set
        End Property
        Public Property DockManager() As MyDockManager Implements ICarte.DockManager
            Get
                Return Me.mDockManager
            End Get
            Set(ByVal value As MyDockManager)
                Me.mDockManager = value
            End Set
        End Property
        Public Property Echelle() As Geo.MyEchelle Implements ICarte.Echelle
            Get
                Return Me.mEchelle
            End Get
            Set(ByVal Value As Geo.MyEchelle)
                Me.mEchelle = Value
            End Set
        End Property
        Public Property Tableaux() As MyTableaux Implements ICarte.Tableaux
            Get
                Return Me.mTableaux
            End Get
            Set(ByVal Value As MyTableaux)
                Me.mTableaux = Value
            End Set
        End Property
        Public Property Titres() As Titres.MyTitre2s Implements ICarte.Titres
            Get
                Return Me.mTitre2
            End Get
            Set(ByVal Value As Titres.MyTitre2s)
                Me.mTitre2 = Value
            End Set
        End Property
        Public Property Encart() As Duplication.MyEncarts Implements ICarte.Encart
            Get
                Return Me.mEncart
            End Get
            Set(ByVal Value As Duplication.MyEncarts)
                Me.mEncart = Value
            End Set
        End Property
        Public mEncart As MyEncarts
        Public mTitre2 As MyTitre2s

        Public Property TraceGPS() As MyTracesGPS Implements ICarte.TraceGPS
            Get
                Return Me.mTracesGPS
            End Get
            Set(ByVal Value As MyTracesGPS)
                Me.mTracesGPS = Value
            End Set
        End Property
        Public Property ZoomFactor() As Double Implements ICarte.ZoomFactor
            Get
                Return Me.mZoomFactor
            End Get
            Set(ByVal value As Double)
                Me.mZoomFactor = value
            End Set
        End Property
        Public Property OrigineBounds() As MyRectangleF Implements ICarte.OrigineBounds
            Get
                Return Me.mOrigineBounds
            End Get
            Set(ByVal value As MyRectangleF)
                Me.mOrigineBounds = value
            End Set
        End Property
        Public Property Bounds() As MyRectangleF Implements ICarte.Bounds
            Get
                Return Me.mBounds
            End Get
            Set(ByVal value As MyRectangleF)
                Me.mBounds = value
            End Set
        End Property
        Public Property Picture() As ICarteControl Implements ICarte.Picture
            Get
                Return Me.mP
            End Get
            Set(ByVal Value As ICarteControl)
                ' The cast throws an InvalidCastException for any control that is not a
                ' GPSControl.
                Me.mP = CType(Value, GPSControl)
            End Set
        End Property
        ''' <summary>
        ''' Attaching a control also takes its size as the map's image size. P must not be Nothing.
        ''' </summary>
        Public Sub SetPictureBox(ByVal P As ICarteControl) Implements ICarte.SetPictureBox
            Me.mP = CType(P, GPSControl)
            Me.mWidth = Me.mP.Width
            Me.mHeight = Me.mP.Height
        End Sub
        Public Property Projection() As IProjection Implements ICarte.Projection
            Get
                Return Me.mProjection
            End Get
            Set(ByVal Value As IProjection)
                Me.mProjection = Value
            End Set
        End Property
        Public Property BackGround() As MyCadreBackground Implements ICarte.BackGround
            Get
                Return Me.mBackGround
            End Get
            Set(ByVal Value As MyCadreBackground)
                Me.mBackGround = Value
            End Set
        End Property

        Public Property RectangleEncart() As MyRectangleF Implements ICarte.RectangleEncart
            Get
                Return Me.mRectangleEncart
            End Get
            Set(ByVal Value As MyRectangleF)
                Me.mRectangleEncart = Value
            End Set
        End Property
        Public Property LockRedrawFinal() As Boolean Implements ICarte.LockRedrawFinal
            Get
                Return Me.mLockRedrawFinal
            End Get
            Set(ByVal Value As Boolean)
                Me.mLockRedrawFinal = Value
            End Set
        End Property

        Public Event DessinChanged() Implements ICarte.DessinChanged

        Public Property IsUndoRedoPossible() As Boolean Implements ICarte.IsUndoRedoPossible
            Get
                Return Me.mIsUndoRedoPossible
            End Get
            Set(ByVal Value As Boolean)
                Me.mIsUndoRedoPossible = Value
            End Set
        End Property
        ''' <summary>
        ''' Always 0 for this map.
        ''' </summary>
        Public ReadOnly Property Count() As Integer Implements ICarte.Count
            Get
                Return 0
            End Get
        End Property
        Public Property OpenRaster() As MyOpenRaster Implements ICarte.OpenRaster
            Get
                Return Me.mOpenRaster
            End Get
            Set(ByVal Value As MyOpenRaster)
                Me.mOpenRaster = Value
            End Set
        End Property

        Public Property GetWidth() As Integer Implements ICarte.GetWidth
            Get
                Return Me.mWidth
            End Get
            Set(ByVal Value As Integer)
                Me.mWidth = Value
            End Set
        End Property
        Public Property GetHeight() As Integer Implements ICarte.GetHeight
            Get
                Return Me.mHeight
            End Get
            Set(ByVal Value As Integer)
                Me.mHeight = Value
            End Set
        End Property
        Public Property CadreDessin() As Rectangle Implements ICarte.CadreDessin
            Get
                Return Me.mCadreDessin
            End Get
            Set(ByVal Value As Rectangle)
                Me.mCadreDessin = Value
            End Set
        End Property
        ''' <summary>
        ''' Draws the frame and background layer. Redraws point its Oc back at this map first.
        ''' </summary>
        Public Property mBackGround As MyCadreBackground
        Public mOpenRaster As MyOpenRaster
        Public mEchelle As Geo.MyEchelle
        Public mFlecheNord As Geo.MyFlecheNord
        Public mTableaux As MyTableaux
        Public mDockManager As MyDockManager
        Public mRasters As MyGroupesRasters
        Public mTransform As MyTransforms
        ''' <summary>
        ''' The composed tiles shown on screen. RedrawBMPFinal writes one file per tile into it.
        ''' </summary>
        Public BMPFinal As MyBMPCalque


        Public IsTailleAuto2 As Boolean

        ' contient le trace GPS
        Public mTracesGPS As MyTracesGPS
        Public mWidth As Integer
        Public mHeight As Integer
        Public mIsUndoRedoPossible As Boolean
        ''' <summary>
        ''' Holds at most 30 snapshots; SaveSnapshot removes the oldest beyond that.
        ''' </summary>
        Private m_UndoStack As New Base.UndoFiles
        ''' <summary>
        ''' Position in m_UndoStack of the state currently loaded. Undo moves it down and Redo up.
        ''' </summary>
        Private m_CurrentSnapshot As Integer
        Private mUndoEnabled As Boolean
        Private mRedoEnabled As Boolean
        ''' <summary>
        ''' When set, SaveSnapshot does nothing.
        ''' </summary>
        Private mLockSnapShot As Boolean

        ''' <summary>
        ''' These two flags select the watermark: evaluation draws the light grid, and neither flag
        ''' set draws the dense grid.
        ''' </summary>
        Public mIsComplet As Boolean
        Public mIsEvaluation As Boolean
        Public mIsExpire As Boolean

        Public mOrigineBounds As MyRectangleF ' vaut la bounds de la carte quand 
        'on ouvre ou qu'on import une carte ajoute est tiré du fichier de maniere fixe, 
        Public mBounds As MyRectangleF
        Public mZoomFactor As Double 'correspond au rapport de changement d'echelle avec l'espace de duplication
        Public mProjection As IProjection
        Public mCadreDessin As Rectangle
        Public mRectangleEncart As MyRectangleF
        ''' <summary>
        ''' Guard that keeps the full and region RedrawBMPFinal overloads from running while one is
        ''' already composing.
        ''' </summary>
        Public mLockRedrawFinal As Boolean
        ''' <summary>
        ''' Screen displacement of the move in progress. Translate sets it for the length of one
        ''' redraw, after which it is Nothing.
        ''' </summary>
        Public mTranslateDeplacement As MyTriPoint

#Region " L'encart"
        ''' <summary>
        ''' Inserts are reattached to this map before drawing, since a clone or load may have left
        ''' them pointing elsewhere.
        ''' </summary>
        Public Sub RedrawEncart() Implements ICarte.RedrawEncart
            Me.mEncart.SetParentCarte(Me)
            For Each E As MyEncart In Me.mEncart
                E.Redraw()
            Next
        End Sub


        Public Sub SetProjectionBeforeProjecting() Implements ICarte.SetProjectionBeforeProjecting

        End Sub


        ''' <summary>
        ''' Recomputes the extents of the raster groups after pointing them back at this map.
        ''' </summary>
        Public Sub RecalculBoundsCouches() Implements ICarte.RecalculBoundsCouches
            Me.mRasters.SetParentCarte(Me)
            Me.mRasters.RecalculBounds()
        End Sub

#End Region

#Region " Gestion des couches de la carte "


        Public Sub SetCadreDessin(ByVal R As Rectangle)
            Me.mCadreDessin = R
        End Sub


        Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF, ByVal IsAsync As Boolean) Implements ICarte.ReBuildSpatialIndex
        End Sub

        ''' <summary>
        ''' Size to open a map at: the real extent scaled to fit CONFIG's map area and centred in
        ''' it. Both branches give 1 / max of the two ratios. For example, an extent of 2000 x 1000
        ''' in an 800 x 600 area gives ratios 2.5 and 1.67, scale 0.4, size 800 x 400, placed at
        ''' CarteLeft and CarteTop + 100.
        ''' </summary>
        Public Function GetBoundsOuverture() As MyRectangleF
            Dim nBounds As MyRectangleF
            Dim FW As Integer
            Dim FH As Integer

            nBounds = CType(mOrigineBounds.Clone(), MyRectangleF)
            nBounds = New MyRectangleF(0, 0, mOrigineBounds.Width, mOrigineBounds.Height)


            'calculer pour que cela fasse la totalité de la carte
            ' on calcul le rapport pour que y rentre dans la carte
            Dim hRapport As Double
            Dim vRapport As Double
            Dim Rapport As Double
            FW = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth
            FH = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight

            ' Each ratio is real size divided by the available pixels; the larger one limits the
            ' fit.
            hRapport = nBounds.Width / Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth
            vRapport = nBounds.Height / Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight
            If hRapport > 1 Or vRapport > 1 Then
                Rapport = 1 / Math.Max(hRapport, vRapport)
            Else
                Rapport = 1 / Math.Max(hRapport, vRapport)
            End If
            nBounds = New MyRectangleF(nBounds.X * Rapport, nBounds.Y * Rapport, nBounds.Width * Rapport, nBounds.Height * Rapport)
            ' Centres the scaled rectangle in the map area. The X and Y scaled above are 0, so
            ' only the size carries over.
            nBounds = New MyRectangleF(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft + (Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth - nBounds.Width) / 2, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop + (Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight - nBounds.Height) / 2, nBounds.Width, nBounds.Height)

            Return nBounds
        End Function

        ''' <summary>
        ''' Resets both extents to a freshly constructed MyRectangleF. Bounds gets a clone, so the
        ''' two do not share one instance.
        ''' </summary>
        Public Function SetOrigineBounds_() As MyRectangleF
            'Modifier l'Origine Bounds
            ' dans le cas du point GPS, l'origine des bounds c'est le point qui sert de centre
            Dim ReelBounds As New MyRectangleF
            Me.mOrigineBounds = ReelBounds
            Me.mBounds = CType(ReelBounds.Clone(), MyRectangleF)
            Return ReelBounds
        End Function


        ''' <summary>
        ''' Rebuilds the real extent after the screen rectangle moved from OldBounds to NewBounds,
        ''' starting from OldOriBounds. For example, OldBounds (0, 0, 400, 200) with bottom 200,
        ''' NewBounds (-100, 0, 800, 400) with bottom 400, and OldOri (1000, 5000, 2000, 1000) give
        ''' width 4000, height 2000, Y 5000 - 200 x 5 = 4000 and X 1000 - 100 x 5 = 500.
        ''' </summary>
        Public Sub SetNewOrigineBounds(ByVal OldBounds As MyRectangleF, ByVal NewBounds As MyRectangleF, ByVal OldOriBounds As MyRectangleF)
            'Modifier l'Origine Bounds
            ' dans le cas du point GPS, l'origine des bounds c'est le point qui sert de centre
            Dim RBounds As New MyRectangleF
            Dim Nw As Double
            Dim Nh As Double
            Dim NTy As Double
            Dim NTx As Double

            ' Width and height scale by the new-to-old screen ratio; the offsets convert screen
            ' shifts to real units at the old scale.
            Nw = OldOriBounds.Width * (NewBounds.Width / OldBounds.Width)
            Nh = OldOriBounds.Height * (NewBounds.Height / OldBounds.Height)
            NTy = OldOriBounds.Y - (((NewBounds.Bottom - OldBounds.Bottom) * OldOriBounds.Height / OldBounds.Height))
            NTx = OldOriBounds.X - ((OldBounds.Left - NewBounds.Left) * OldOriBounds.Width / OldBounds.Width)
            RBounds = New MyRectangleF(NTx, NTy, Nw, Nh)


            Me.mOrigineBounds = RBounds
        End Sub

        ''' <summary>
        ''' The drawing frame stands for the map's extent at 100 %.
        ''' </summary>
        Public Function GetBoundsAt100Pct() As Rectangle Implements ICarte.GetBoundsAt100Pct
            Return Me.mCadreDessin
        End Function


        ''' <summary>
        ''' Always an empty region, so GetRegionPBox is empty as well.
        ''' </summary>
        Public Function GetRegion() As Region
            Dim M As New Region
            M.MakeEmpty()

            Return M
        End Function

        Public Function GetRegionPBox() As Region Implements ICarte.GetRegionPBox
            Dim M As Region = GetRegion()
            M.Transform(GetTransformMatrix())
            Return M
        End Function

        ''' <summary>
        ''' Real units per screen pixel, used to scale line widths: an extent 2000 wide shown 400
        ''' pixels wide gives 5.
        ''' </summary>
        Public Function GetTransformRapportTrait() As Single Implements ICarte.GetTransformRapportTrait
            Return CSng(Me.OrigineBounds.Width / Me.Bounds.Width)
        End Function

        ''' <summary>
        ''' Real-to-picture transform, applied in order: shift the extent's X, Y to the origin, flip
        ''' Y, scale by Bounds over OrigineBounds, then move to (Bounds.X, Bounds.Bottom). The
        ''' extent's (X, Y) corner thus lands on the bottom-left of Bounds, and higher real Y goes
        ''' up the screen.
        ''' </summary>
        Public Function GetTransformMatrix() As Drawing.Drawing2D.Matrix Implements ICarte.GetTransformMatrix
            Dim Mtx As New Drawing.Drawing2D.Matrix
            Mtx.Translate(CSng(-Me.OrigineBounds.X), CSng(-Me.OrigineBounds.Y), Drawing2D.MatrixOrder.Append)
            ' The flip makes real Y grow upwards while picture Y grows downwards.
            Mtx.Multiply(New Drawing.Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
            Mtx.Scale(CSng(Me.Bounds.Width / Me.OrigineBounds.Width), CSng(Me.Bounds.Height / Me.OrigineBounds.Height), Drawing2D.MatrixOrder.Append)
            ' Anchoring at Bounds.Bottom, not Top, puts the real minimum Y on the bottom edge
            ' after the flip.
            Mtx.Translate(CSng(Me.Bounds.X), CSng(Me.Bounds.Bottom), Drawing2D.MatrixOrder.Append)
            Return Mtx
        End Function

        ''' <summary>
        ''' Same transform as above, aimed at BoundsDest instead of the map's own screen bounds;
        ''' GetBitmapContour uses it for a whole output image.
        ''' </summary>
        Public Function GetTransformMatrix(ByVal BoundsDest As MyRectangleF) As Drawing.Drawing2D.Matrix
            Dim Mtx As New Drawing.Drawing2D.Matrix
            Mtx.Translate(CSng(-Me.OrigineBounds.X), CSng(-Me.OrigineBounds.Y), Drawing2D.MatrixOrder.Append)
            Mtx.Multiply(New Drawing.Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
            Mtx.Scale(CSng(BoundsDest.Width / Me.OrigineBounds.Width), CSng(BoundsDest.Height / Me.OrigineBounds.Height), Drawing2D.MatrixOrder.Append)
            Mtx.Translate(CSng(BoundsDest.X), CSng(BoundsDest.Bottom), Drawing2D.MatrixOrder.Append)
            Return Mtx
        End Function

        Public Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox
            Return Me.GetReelCoordonneesFromPTPBox(New PointF(x, y))
        End Function
        Public Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox
            Return Me.GetReelCoordonneesFromPTPBox(New PointF(CSng(x), CSng(y)))
        End Function

        ''' <summary>
        ''' Inverts the real-to-picture matrix, so a picture point maps back to real coordinates
        ''' with the same flip and scale.
        ''' </summary>
        Public Function GetReelCoordonneesFromPTPBox(ByVal Pt As PointF) As MyTriPoint Implements ICarte.GetReelCoordonneesFromPTPBox
            Dim MTx As Drawing.Drawing2D.Matrix = GetTransformMatrix()
            MTx.Invert()
            Dim Pts As PointF() = New PointF(0) {}
            Pts(0) = Pt
            MTx.TransformPoints(Pts)
            Return New MyTriPoint(Pts(0))
        End Function

        ''' <summary>
        ''' The same mapping written out without a Matrix, in Double: real X at OrigineBounds.Left
        ''' lands on Bounds.Left, and real Y at OrigineBounds.Bottom lands on Bounds.Top.
        ''' </summary>
        Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF Implements ICarte.GetPTPBoxFromReelCoordonnees
            Dim nX As Double = Me.Bounds.Left + (Pt.X - Me.OrigineBounds.Left) * Me.Bounds.Width / Me.OrigineBounds.Width
            Dim nY As Double = Me.Bounds.Top - (Pt.Y - Me.OrigineBounds.Bottom) * Me.Bounds.Height / Me.OrigineBounds.Height
            Dim P As New PointF(CSng(nX), CSng(nY))
            Return P
        End Function
        ''' <summary>
        ''' Maps both corners and rebuilds the rectangle with Min and Abs, since the Y flip puts the
        ''' real top corner at the smaller picture Y.
        ''' </summary>
        Public Function GetBoundsPBoxFromReelCoordonnees(ByVal R As MyRectangleF) As RectangleF Implements ICarte.GetBoundsPBoxFromReelCoordonnees
            Dim P1 As New MyTriPoint(R.X, R.Y)
            Dim P2 As New MyTriPoint(R.X + R.Width, R.Y + R.Height)
            Dim Pt1 As PointF = GetPTPBoxFromReelCoordonnees(P1)
            Dim Pt2 As PointF = GetPTPBoxFromReelCoordonnees(P2)
            Dim RF As New RectangleF(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Abs(Pt1.X - Pt2.X), Math.Abs(Pt1.Y - Pt2.Y))
            Return RF
        End Function
        ''' <summary>
        ''' The inverse of GetBoundsPBoxFromReelCoordonnees: a picture-box rectangle in real
        ''' coordinates, rebuilt from its two corners because of the Y flip.
        ''' </summary>
        Public Function GetReelBoundsFromPTPBox(ByVal R As RectangleF) As MyRectangleF Implements ICarte.GetReelBoundsFromPTPBox
            Dim P1 As MyTriPoint = GetReelCoordonneesFromPTPBox(New PointF(R.Left, R.Top))
            Dim P2 As MyTriPoint = GetReelCoordonneesFromPTPBox(New PointF(R.Right, R.Bottom))
            Return New MyRectangleF(Math.Min(P1.X, P2.X), Math.Min(P1.Y, P2.Y), Math.Abs(P1.X - P2.X), Math.Abs(P1.Y - P2.Y))
        End Function
        ''' <summary>
        ''' Builds a separate map in projection 1019, in decimal longitudes and latitudes, covering
        ''' ROrigineBounds reprojected from ProjSoucre. Its screen bounds equal that extent, and
        ''' only raster type T is active.
        ''' </summary>
        Public Function GetCarteMercator(ByVal ROrigineBounds As MyRectangleF, ByVal ProjSoucre As IProjection, ByVal T As MyOpenStreetMap.TileTypeEnum) As ICarte Implements ICarte.GetCarteMercator
            Dim C As New MyCarteGPS
            C.mProjection = Projections.ProjByID(1019).Clone
            C.mProjection.AngleUnite = IProjection.UniteAngle.DEGRESDECIMAUX
            C.mProjection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            ' The source extent is turned into corner points, transformed between the two
            ' projections, and the transformed points' bounding box becomes the new extent.
            C.OrigineBounds = CType(ROrigineBounds.Clone().ToMyTripointArray.GetTransfromProjection(ProjSoucre, C.mProjection).Bounds, MyRectangleF)
            C.Bounds = CType(C.OrigineBounds.Clone(), MyRectangleF)
            C.mOpenRaster.SetParentCarte(C)
            C.mOpenRaster.ActiveUnique(T)
            Return C
        End Function
#End Region
        ''' <summary>
        ''' Fits the map to the drawing frame and redraws. It reads mP's size, so a control must be
        ''' attached.
        ''' </summary>
        Public Sub AjusterRapport()
            AjusterRapportSansRedraw()
            Me.ReDrawMovable(Me.mP.Width, Me.mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Fits the map inside mCadreDessin and centres it there. For example, Bounds 800 x 400 in
        ''' frame (50, 30, 400, 300) gives ratios 2 and 1.33 and R 0.5, hence 400 x 200. The map
        ''' moves to (50, 30), then by (0, 50) to centre it, ending at (50, 80, 400, 200).
        ''' </summary>
        Public Sub AjusteCarteTailleCadre() Implements ICarte.AjusteCarteTailleCadre
            ' The rectangle goes to (0, 0) first, because ChangeRapportSansRedraw scales X and Y
            ' too and would otherwise move it.
            ReplaceALOrigineSansRedraw()
            Dim RBounds As MyRectangleF = Me.Bounds
            Dim Nw As Double
            Dim Nh As Double
            Dim R As Double

            ' Both branches give 1 / max(Nw, Nh), which shrinks an oversized map or enlarges a
            ' small one until one side matches the frame.
            Nw = RBounds.Width / mCadreDessin.Width
            Nh = RBounds.Height / mCadreDessin.Height
            If Nw > 1 Or Nh > 1 Then
                R = 1 / Math.Max(Nw, Nh)
            Else
                R = 1 / Math.Max(Nw, Nh)
            End If
            ChangeRapportSansRedraw(R, False, False)

            TranslateSansRedraw(mCadreDessin.Left, mCadreDessin.Top)
            'Récupérer la bounds à l'origine car la couche à deja dé translaté
            RBounds = Me.Bounds
            ' Centres using the scaled size read back after the first move.
            TranslateSansRedraw((mCadreDessin.Width - RBounds.Width) / 2, (mCadreDessin.Height - RBounds.Height) / 2)
        End Sub




        ''' <summary>
        ''' Fits the map into the drawing frame from its top-left corner without centring.
        ''' ZoomFactor is then set to 1, so later zooms count from the fitted size.
        ''' </summary>
        Public Sub AjusterRapportSansRedraw() Implements ICarte.AjusterRapportSansRedraw
            Call Me.ReplaceALOrigineSansRedraw()
            Dim RBounds As MyRectangleF = Me.Bounds
            Dim Nw As Double
            Dim Nh As Double
            Dim R As Double


            ' After ReplaceALOrigineSansRedraw, X and Y are 0, so these ratios are the plain size
            ' ratios.
            Nw = RBounds.X + (RBounds.Width / mCadreDessin.Width)
            Nh = RBounds.Y + (RBounds.Height / mCadreDessin.Height)
            If Nw > 1 Or Nh > 1 Then
                R = 1 / Math.Max(Nw, Nh)
            Else
                R = 1 / Math.Max(Nw, Nh)
            End If

            Call Me.ChangeRapportSansRedraw(R, False, False)
            TranslateSansRedraw(mCadreDessin.X, mCadreDessin.Y)
            Me.ZoomFactor = 1
        End Sub

        ''' <summary>
        ''' Zooms in one step, the point (x, y) of the picture becoming the centre of the view.
        ''' </summary>
        Public Sub ZoomAgrandir(ByVal x As Integer, ByVal y As Integer)
            ZoomSens(x, y, Fonctions.ZoomSens.Agrandir)
        End Sub

        ''' <summary>
        ''' Zooms out one step, the point (x, y) of the picture becoming the centre of the view.
        ''' </summary>
        Public Sub ZoomReduire(ByVal x As Integer, ByVal y As Integer)
            ZoomSens(x, y, Fonctions.ZoomSens.Reduire)
        End Sub

        ''' <summary>
        ''' Does nothing without a control. The zoom object is built on the control, reports to its
        ''' ZoomFinished handler and is disposed once the zoom step has run.
        ''' </summary>
        Private Sub ZoomSens(ByVal x As Integer, ByVal y As Integer, ByVal Sens As Fonctions.ZoomSens)
            If mP Is Nothing Then Exit Sub
            Dim Z As New Couches.Zoom.MyZoom(mP, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            AddHandler Z.DessinFinished, AddressOf mP.ZoomFinished
            Z.ZoomReduireAgrandir(x, y, Sens, True)
            Z.Dispose()
        End Sub

        Public Sub ReplaceALOrigine()
            ReplaceALOrigineSansRedraw()
            Me.ReDrawMovable(Me.mP.Width, Me.mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub


        ''' <summary>
        ''' Keeps the size but moves the screen rectangle to the picture origin.
        ''' </summary>
        Public Sub ReplaceALOrigineSansRedraw()
            Me.Bounds = New MyRectangleF(0, 0, Me.Bounds.Width, Me.Bounds.Height)
        End Sub

        ''' <summary>
        ''' Scales the map's screen bounds and its zoom by R about the picture box origin; WithObjects
        ''' also scales the objects placed on it, WithCadreDessin the drawing frame.
        ''' </summary>
        Public Sub ChangeRapportSansRedraw(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean) Implements ICarte.ChangeRapportSansRedraw
            ' Everything scales about the picture origin. R = 0.5 turns (100, 40, 800, 400) into
            ' (50, 20, 400, 200) and halves ZoomFactor.
            Me.Bounds = New MyRectangleF(Me.Bounds.X * R, Me.Bounds.Y * R, Me.Bounds.Width * R, Me.Bounds.Height * R)
            Me.ZoomFactor *= R
            If WithObjects Then Me.ChangeRapportObjectsNonMovable(R)
            ' CInt rounds halves to the nearest even number, so a frame X of 25 scaled by 0.5
            ' becomes 12.
            If WithCadreDessin Then Me.CadreDessin = New Rectangle(CInt(Me.CadreDessin.X * R), CInt(Me.CadreDessin.Y * R), CInt(Me.CadreDessin.Width * R), CInt(Me.CadreDessin.Height * R))
        End Sub

        ''' <summary>
        ''' Scales, then redraws the movable parts and invalidates the control, which must be
        ''' attached.
        ''' </summary>
        Public Sub ChangeRapport(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean)
            Call ChangeRapportSansRedraw(R, WithObjects, WithCadreDessin)
            Call Me.ReDrawMovable(Me.mP.Width, Me.mP.Height, True, False)
            Me.mP.P.Invalidate()
        End Sub


        ''' <summary>
        ''' Scales the placed objects about the picture origin by the same R as the map bounds: each
        ''' insert's screen rectangle and text, each title, the traces, scale bar, north arrow and
        ''' tables.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements ICarte.ChangeRapportObjectsNonMovable
            ' les encarts
            Dim R1 As MyRectangleF

            Dim My As MyEncarts = Me.Encart
            For J As Integer = 0 To My.Count - 1
                With My.Item(J)
                    R1 = .ScreenBounds
                    .ScreenBounds = New MyRectangleF(R1.X * R, R1.Y * R, R1.Width * R, R1.Height * R)
                    .mTexte.ChangeRapportObjects(R)
                End With
            Next

            ' les titres
            Dim MT2 As MyTitre2s = Me.Titres
            For J As Integer = 0 To MT2.Count - 1
                MT2.Item(J).ChangeRapportObjectsNonMovable(R)
            Next


            ' la trace GPS
            mTracesGPS.ChangeRapportObjectsNonMovable(R)


            Me.mEchelle.ChangeRapportObjectsNonMovable(R)
            Me.mFlecheNord.ChangeRapportObjectsNonMovable(R)

            ' les tableaux
            Me.mTableaux.ChangeRapportObjectsNonMovable(R)
        End Sub
        ''' <summary>
        ''' Fits the map inside R at R's top-left corner, keeping its aspect ratio. For example,
        ''' Bounds 400 x 200 into R (10, 10, 200, 200) gives ratios 2 and 1, scale 0.5, and the
        ''' result (10, 10, 200, 100).
        ''' </summary>
        Public Sub SetBoundsSansRedraw(ByVal R As MyRectangleF)
            Dim nw As Double
            Dim nh As Double
            Dim nR As Double
            Dim RBounds As MyRectangleF = Me.Bounds

            ' A zero-sized R yields infinite ratios and a zero scale.
            nw = RBounds.Width / R.Width
            nh = RBounds.Height / R.Height
            If nw > 1 Or nh > 1 Then
                nR = 1 / Math.Max(nw, nh)
            Else
                nR = 1 / Math.Max(nw, nh)
            End If

            ReplaceALOrigineSansRedraw()
            ChangeRapportSansRedraw(nR, False, False)
            TranslateSansRedraw(R.X, R.Y)
        End Sub
        Public Property TranslateDeplacement() As MyTriPoint Implements ICarte.TranslateDeplacement
            Get
                Return Me.mTranslateDeplacement
            End Get
            Set(ByVal value As MyTriPoint)
                Me.mTranslateDeplacement = value
            End Set
        End Property
        ''' <summary>
        ''' Moves the map by (x, y) pixels and redraws the movable parts. The displacement is
        ''' readable through TranslateDeplacement only while that redraw runs.
        ''' </summary>
        Public Sub Translate(ByVal x As Double, ByVal y As Double) Implements ICarte.Translate
            Me.mTranslateDeplacement = New MyTriPoint(x, y)
            TranslateSansRedraw(x, y)
            Me.ReDrawMovable(Me.mP.Width, Me.mP.Height, True, False)
            Me.mTranslateDeplacement = Nothing
            Me.mP.Invalidate()
        End Sub
        Public Sub TranslateSansRedraw(ByVal x As Double, ByVal y As Double) Implements ICarte.TranslateSansRedraw
            Me.Bounds = New MyRectangleF(Me.Bounds.X + x, Me.Bounds.Y + y, Me.Bounds.Width, Me.Bounds.Height)
        End Sub


        ''' <summary>
        ''' Redraws and returns True when ProjectSansRedraw succeeds; needs a control attached.
        ''' </summary>
        Public Function Project(ByVal P As MyProjectionTransform) As Boolean
            If Me.ProjectSansRedraw(P) Then
                Me.ReDrawMovable(Me.mP.Width, Me.mP.Height, True, False)
                Me.mP.P.Invalidate()
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' The body only sets the result to True. The Catch would report a calculation error in a
        ''' message box and return False.
        ''' </summary>
        Public Function ProjectSansRedraw(ByVal P As MyProjectionTransform) As Boolean Implements ICarte.ProjectSansRedraw
            Try
                ProjectSansRedraw = True
            Catch Ex As Exception
                MsgBox("Un problème de calcul ce coordonnées est intervenu pendant la projection" & vbNewLine & Ex.Message, MsgBoxStyle.Information, "Projection")
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Like SetBoundsSansRedraw for (Left, Top, Width, Height), but also scales the drawing
        ''' frame. For example, Bounds 800 x 600 into 400 x 400 gives ratios 2 and 1.5, scale 0.5,
        ''' size 400 x 300, and halves mCadreDessin.
        ''' </summary>
        Public Sub SetPositionCarteSansRedraw(ByVal Left As Integer, ByVal Top As Integer, ByVal Width As Integer, ByVal Height As Integer)
            Dim RBounds As MyRectangleF
            Dim nw As Double
            Dim nh As Double
            Dim nR As Double

            Call Me.ReplaceALOrigineSansRedraw()

            RBounds = Me.Bounds

            nw = RBounds.X + (RBounds.Width / Width)
            nh = RBounds.Y + (RBounds.Height / Height)
            If nw > 1 Or nh > 1 Then
                nR = 1 / Math.Max(nw, nh)
            Else
                nR = 1 / Math.Max(nw, nh)
            End If

            ' WithCadreDessin = True keeps the drawing frame in step with the map.
            Call Me.ChangeRapportSansRedraw(nR, False, True)
            Call Me.TranslateSansRedraw(Left, Top)
        End Sub

        ''' <summary>
        ''' Sets the image size, and the control's size when one is attached, without touching
        ''' Bounds.
        ''' </summary>
        Public Sub SetTailleCadreSansRedraw(ByVal Width As Integer, ByVal Height As Integer)
            Me.mWidth = Width
            Me.mHeight = Height
            If Me.mP IsNot Nothing Then
                mP.Width = mWidth
                mP.Height = mHeight
            End If
        End Sub

        ''' <summary>
        ''' Where the full real extent appears in picture pixels, through
        ''' GetBoundsPBoxFromReelCoordonnees.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF
            Dim esp As MyRectangleF
            Dim RBounds As RectangleF

            RBounds = GetBoundsPBoxFromReelCoordonnees(mOrigineBounds)

            esp = New MyRectangleF(RBounds.X, RBounds.Y, RBounds.Width, RBounds.Height)

            Return esp
        End Function
        ''' <summary>
        ''' Returns the map's own extent instance, not a copy, so a caller that changes it changes
        ''' the map.
        ''' </summary>
        Public Function GetReelBounds() As MyRectangleF
            Return mOrigineBounds
        End Function
#Region " Gestion des undo Redo"

        ''' <summary>
        ''' Records the current map as an XML snapshot. It does nothing while snapshots are locked
        ''' or undo is switched off, as SetOpenXML arranges during undo reloads.
        ''' </summary>
        Public Sub SaveSnapshot()
            If Me.mLockSnapShot Then Exit Sub
            If Not Me.mIsUndoRedoPossible Then Exit Sub
            ' Drops the redo branch: the cursor counts from 1 as the stack's getter does, so the
            ' current state is entry m_CurrentSnapshot - 1. With 10 entries and m_CurrentSnapshot 4,
            ' six removals leave entries 0 to 3.
            While m_CurrentSnapshot < m_UndoStack.Count
                ' Remove all elements after the current index
                m_UndoStack.Remove(m_UndoStack.Count - 1)
            End While

            ' Serialization writes the whole map to a new snapshot file. If that fails, a warning
            ' is shown and nothing is added, although the redo branch above is already gone.
            Dim Snapshot As UndoFile
            Try
                Snapshot = Serialization
            Catch ex As Exception
                Call LANGMESSAGES.GetAvertissement("Carte.172", "MESSAGE", ex.Message)
                Exit Sub
            End Try

            ' The 30-entry cap drops the oldest entries first, so after a trim the cursor below
            ' still points at the newest.
            m_UndoStack.Add(Snapshot)
            While m_UndoStack.Count > 30
                ' remove old items
                m_UndoStack.Remove(0)
            End While
            ' After a save, m_CurrentSnapshot equals Count: the getter counts from 1, so that is the
            ' snapshot just written, and the next Undo reloads the one before it.
            m_CurrentSnapshot = m_UndoStack.Count
            EnableUndo()
        End Sub


        ''' <summary>
        ''' Undo is possible once there is a state before the current one; redo while the cursor is
        ''' below the stack size.
        ''' </summary>
        Private Sub EnableUndo()
            mUndoEnabled = m_CurrentSnapshot > 1
            mRedoEnabled = m_CurrentSnapshot < m_UndoStack.Count
        End Sub

        ''' <summary>
        ''' Steps the cursor back one and reloads that entry. Loading goes through SetOpenXML with
        ''' FromUndo set, so it adds no snapshot; it needs a control for the invalidate.
        ''' </summary>
        Public Sub Undo()
            If m_CurrentSnapshot < 1 Then Exit Sub
            m_CurrentSnapshot -= 1
            Dim Snapshot As UndoFile = m_UndoStack.Item(m_CurrentSnapshot)
            Me.Serialization = Snapshot
            Me.mP.P.Invalidate()
            EnableUndo()
        End Sub

        ''' <summary>
        ''' Nothing happens at the top of the stack. Otherwise the cursor steps up and that entry is
        ''' reloaded the same way as in Undo.
        ''' </summary>
        Public Sub Redo()
            If m_CurrentSnapshot >= m_UndoStack.Count Then
                Return
            End If

            m_CurrentSnapshot += 1

            Serialization = m_UndoStack.Item(m_CurrentSnapshot)
            Me.mP.P.Invalidate()
            EnableUndo()

        End Sub


        ''' <summary>
        ''' Reading writes the whole map to a new UndoFile's path as XML. Writing reloads the map
        ''' from that file as an undo reload.
        ''' </summary>
        Friend Property Serialization() As UndoFile
            Get
                ' récupération des informations nécessaires
                ' dans le cas d'une carte, ses élements suffisent
                Dim U As New UndoFile
                Me.SaveXML(U.Path)
                Return U
            End Get
            Set(ByVal value As UndoFile)
                ' A missing snapshot shows warning Carte.171 and leaves the map unchanged.
                If value Is Nothing Then
                    LANGMESSAGES.GetAvertissement("Carte.171", "MESSAGE", "")
                    Exit Property
                End If
                Try
                    Me.SetOpenXML(value.Path, True)
                Catch ex As Exception
                    ' Load errors are shown as the same warning, with their message, and are not
                    ' rethrown.
                    LANGMESSAGES.GetAvertissement("Carte.171", "MESSAGE", ex.Message)
                End Try
            End Set
        End Property


        ''' <summary>
        ''' Serialises the whole map with BinaryFormatter into memory and returns its bytes. This
        ''' only works if the map and every object it reaches are serializable.
        ''' </summary>
        Friend Function ByteSerialization() As Byte()
            Dim m_DataStream As IO.MemoryStream
            Dim format As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = _
                       New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            ' Where we'll keep the binary data.
            m_DataStream = New IO.MemoryStream()

            ' serialization
            format.Serialize(m_DataStream, Me)

            ' position back to the beginning of the stream.
            m_DataStream.Seek(0, IO.SeekOrigin.Begin)

            Dim ByteDean() As Byte
            Dim binary As New IO.BinaryReader(m_DataStream)
            binary.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            ByteDean = New Byte(CInt(binary.BaseStream.Length)) {}

            ' Reads the full stream length from the start, so the array holds exactly the
            ' serialised bytes.
            Return binary.ReadBytes(CInt(binary.BaseStream.Length))
        End Function
        ''' <summary>
        ''' Reverses ByteSerialization: the bytes go into a fresh memory stream, which is rewound
        ''' and deserialised as a MyCarteGPS.
        ''' </summary>
        Friend Function ByteDeSerialization(ByVal Value() As Byte) As MyCarteGPS
            Dim m_DataStream As IO.MemoryStream
            Dim format As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter = _
                       New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter

            ' Where we'll keep the binary data.
            m_DataStream = New IO.MemoryStream()

            Dim binary As New IO.BinaryWriter(m_DataStream)
            binary.Write(Value)
            binary.Flush()

            ' position back to the beginning of the stream.
            m_DataStream.Seek(0, IO.SeekOrigin.Begin)


            Return CType(format.Deserialize(m_DataStream), MyCarteGPS)

        End Function

#End Region
        ''' <summary>
        ''' Draws a dense diagonal text watermark over the whole image when the map is neither
        ''' complete nor in evaluation; at most one of the two watermark methods draws, since the
        ''' evaluation one needs mIsEvaluation set.
        ''' </summary>
        Private Sub DrawProtectionSansLicence(ByVal g As System.Drawing.Graphics)
            If Me.mIsComplet = False And Me.mIsEvaluation = False Then
                Dim mR1 As New RectangleF(-250, -75, 500, 150)
                Dim mRT As New RectangleF(-250, -50, 500, 40)
                Dim mR2 As New RectangleF(-250, -10, 500, 20)
                g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                Dim sf As StringFormat
                Dim Tx1 As String = "Carte réalisée avec Cartoprod"
                Dim Tx2 As String = "Licence sur http://www.cartoprod.example/"
                Dim FT As New Font("Arial", 24, FontStyle.Bold)
                Dim F2 As New Font("Arial", 14, FontStyle.Regular)
                Dim mSB As New SolidBrush(Color.Black)
                Dim mSB2 As New SolidBrush(Color.Blue)
                sf = New StringFormat
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                Dim i As Integer = 0
                Dim j As Integer = 0

                ' Columns step 300 pixels from x = 200 and rows 200 pixels from y = -50, until
                ' past the image plus a margin. A 1000 x 600 image gives columns j = 0 to 3 (while
                ' (j - 1) x 500 < 1400) and rows i = 0 to 5 (while (i - 1) x 150 < 650).
                While (j - 1) * mR1.Width < Me.mWidth + 400
                    While (i - 1) * mR1.Height < Me.mHeight + 50
                        ' Each stamp saves and restores the graphics state, so the translate and
                        ' the -45 degree rotation do not build up from stamp to stamp.
                        Dim Gb As Drawing2D.GraphicsState = g.Save
                        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                        g.TranslateTransform(200 + (j * (mR1.Width - 200)), -50 + (i * (mR1.Height + 50)))
                        g.RotateTransform(-45)
                        g.DrawString(Tx1, FT, mSB, mRT, sf)
                        g.DrawString(Tx2, F2, mSB2, mR2, sf)

                        g.Restore(Gb)
                        i += 1
                    End While
                    i = 0
                    j += 1
                End While

                sf.Dispose()
                FT.Dispose()
                mSB.Dispose()
                F2.Dispose()
                mSB2.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Draws the lighter evaluation watermark: two lines of 12-point text, with columns
        ''' stepping 130 pixels from x = 100 and rows 180 pixels from y = -30, covering the image
        ''' plus a margin.
        ''' </summary>
        Private Sub DrawProtectionEvaluation(ByVal g As System.Drawing.Graphics)
            If Me.mIsEvaluation Then
                Dim mR1 As New RectangleF(-115, -75, 230, 150)
                Dim mRT As New RectangleF(-115, -75, 230, 15)
                Dim mR2 As New RectangleF(-115, -60, 230, 15)
                g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                Dim sf As StringFormat
                Dim Tx1 As String = "Carte réalisée avec Cartoprod"
                Dim Tx2 As String = "http://www.cartoprod.example/"
                Dim FT As New Font("Arial", 12, FontStyle.Bold)
                Dim F2 As New Font("Arial", 12, FontStyle.Bold)
                Dim mSB As New SolidBrush(Color.Black)
                Dim mSB2 As New SolidBrush(Color.Blue)
                sf = New StringFormat
                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center

                Dim t As String = Tx1 & vbNewLine & Tx2
                Dim Sz As SizeF = g.MeasureString(t, FT)

                Dim i As Integer = 0
                Dim j As Integer = 0
                While (j - 1) * mR1.Width < Me.mWidth + 200
                    While (i - 1) * mR1.Height < Me.mHeight + 30
                        Dim Gb As Drawing2D.GraphicsState = g.Save
                        g.SmoothingMode = Drawing.Drawing2D.SmoothingMode.AntiAlias
                        g.TranslateTransform(100 + (j * (mR1.Width - 100)), -30 + (i * (mR1.Height + 30)))
                        g.RotateTransform(-45)
                        g.DrawString(Tx1, FT, mSB, mRT, sf)
                        g.DrawString(Tx2, F2, mSB2, mR2, sf)
                        g.Restore(Gb)
                        i += 1
                    End While
                    i = 0
                    j += 1
                End While

                sf.Dispose()
                FT.Dispose()
                mSB.Dispose()
                F2.Dispose()
                mSB2.Dispose()
            End If
        End Sub



        ''' <summary>
        ''' Renders only the active open-raster layers into a new Width x Height transparent image.
        ''' The map's screen bounds are set to the whole output for the duration and restored
        ''' afterwards.
        ''' </summary>
        Public Function GetBitmapContour(ByVal Width As Integer, ByVal Height As Integer, ByVal IsCadredessinOnly As Boolean) As Bitmap Implements ICarte.GetBitmapContour
            'Release 3.4.0.4
            ' on affiche l'image dans la taille de l'écran
            ' en faisant le zoom  sur la position de Cadredessin
            Dim rect1 As Rectangle
            Dim vidage As Graphics
            Dim C As Integer
            Dim OriByunds As MyRectangleF

            ' The previous screen bounds are kept here and put back at the end.
            OriByunds = CType(Me.Bounds.Clone, MyRectangleF)
            Me.Bounds = New MyRectangleF(0, 0, Width, Height)

            GetBitmapContour = New Bitmap(Width, Height)

            GetBitmapContour.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            vidage = Graphics.FromImage(GetBitmapContour)

            vidage.Clear(Color.Transparent)
            ' Loops over every tile of a Width x Height image, passing the 1-based tile number to
            ' each raster's Draw.
            C = MyBMPCalques.GetNbImages(Width, Height)
            Dim i As Integer
            For i = 1 To C

                rect1 = MyBMPCalques.GetBoundsImage(i, Width, Height)

                ' Export mode is on only while the rasters draw each tile.
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                Dim G As Drawing2D.GraphicsState = vidage.Save()

                Dim Mz As New Drawing2D.Matrix
                ' Stretches map pixels to the output: mWidth 1000 and Width 2000 draw at 2x.
                Mz.Scale(Width / mWidth, Height / mHeight, Drawing2D.MatrixOrder.Append)
                vidage.Transform = Mz
                For j As Integer = 0 To Me.mOpenRaster.mListe.Count - 1
                    If Me.mOpenRaster.mListe.Item(j).mIsActive Then
                        Me.mOpenRaster.mListe.Item(j).Draw(vidage, i)
                    End If
                Next
                vidage.Restore(G)

                G = vidage.Save()
                vidage.Transform = GetTransformMatrix(New MyRectangleF(0, 0, Width, Height))
                vidage.Transform.Translate(-rect1.X, -rect1.Y, Drawing2D.MatrixOrder.Append)
                vidage.Restore(G)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False

            Next

            vidage.Dispose()
            Me.Bounds = OriByunds
        End Function
        ''' <summary>
        ''' Composes all layer images into one bitmap. The bitmap keeps the map's size, mWidth x
        ''' mHeight; Width and Height set only the drawing scale, so Width 500 with mWidth 1000
        ''' draws at half size.
        ''' </summary>
        Public Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer, ByVal IsTransparent As Boolean) As Bitmap Implements ICarte.GetBitmap
            Dim g As Graphics

            If IsTransparent Then
                ' A transparent image uses premultiplied 32-bit ARGB; otherwise it is 24-bit RGB
                ' on white.
                GetBitmap = New Bitmap(Me.mWidth, Me.mHeight, Imaging.PixelFormat.Format32bppPArgb)
            Else
                GetBitmap = New Bitmap(Me.mWidth, Me.mHeight, Imaging.PixelFormat.Format24bppRgb)
            End If

            GetBitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

            g = Graphics.FromImage(GetBitmap)

            If Not IsTransparent Then g.Clear(Color.White)

            Dim l As Drawing2D.GraphicsState = g.Save
            Dim Mz As New Drawing2D.Matrix

            Mz.Scale(Width / mWidth, Height / mHeight, Drawing2D.MatrixOrder.Append)

            g.Transform = Mz

            Dim C As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

            For i As Integer = 1 To C
                ' The layer list takes 0-based tile indices, hence i - 1.
                Me.ListeBMP.DrawGROS(g, i - 1, 0, 0)
            Next

            ' The watermarks are drawn after the scale is removed, so they cover the image at full
            ' size.
            g.Restore(l)

            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)


            g.Dispose()


        End Function
        ''' <summary>
        ''' Same composition as above, at the map's own size and with no scaling or set resolution.
        ''' </summary>
        Public Function GetBitmap(ByVal IsTransparent As Boolean) As Bitmap Implements ICarte.GetBitmap
            Dim g As Graphics

            If IsTransparent Then
                GetBitmap = New Bitmap(Me.mWidth, Me.mHeight, Imaging.PixelFormat.Format32bppPArgb)
            Else
                GetBitmap = New Bitmap(Me.mWidth, Me.mHeight, Imaging.PixelFormat.Format24bppRgb)
            End If

            g = Graphics.FromImage(GetBitmap)

            If Not IsTransparent Then g.Clear(Color.White)

            Dim C As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

            For i As Integer = 1 To C
                Me.ListeBMP.DrawGROS(g, i - 1, 0, 0)
            Next
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()


        End Function

        ''' <summary>
        ''' Opaque composition on white at the map's size, with the DPI taken from the printer
        ''' resolution.
        ''' </summary>
        Public Function GetBitmap(ByVal Resolution As Printing.PrinterResolution) As Bitmap Implements ICarte.GetBitmap
            Dim g As Graphics

            GetBitmap = New Bitmap(Me.mWidth, Me.mHeight, Imaging.PixelFormat.Format24bppRgb)

            ' Only the DPI metadata changes; the pixel size stays mWidth x mHeight.
            GetBitmap.SetResolution(Resolution.X, Resolution.Y)

            g = Graphics.FromImage(GetBitmap)

            g.Clear(Color.White)

            Dim C As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

            For i As Integer = 1 To C
                Me.ListeBMP.DrawGROS(g, i - 1, 0, 0)
            Next

            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()


        End Function

        ''' <summary>
        ''' Renders tile i (1-based) of a tiling cut into Width x Height tiles. The shared tile size
        ''' is changed for the call and restored afterwards, so other tiling code is unaffected.
        ''' </summary>
        Public Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements ICarte.GetBitmap
            Dim g As Graphics
            Dim TW As Integer = MyBMPCalques.TailleDalleX
            Dim TH As Integer = MyBMPCalques.TailleDalleY
            MyBMPCalques.TailleDalleX = Width
            MyBMPCalques.TailleDalleY = Height

            ' The tile's rectangle in map pixels gives the bitmap size; the translate below puts
            ' map coordinates at that tile's origin.
            Dim Rect1 As Rectangle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

            GetBitmap = New Bitmap(Rect1.Width, Rect1.Height, Imaging.PixelFormat.Format24bppRgb)

            GetBitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

            g = Graphics.FromImage(GetBitmap)
            g.TranslateTransform(-Rect1.X, -Rect1.Y)
            g.Clear(Color.White)

            Me.ListeBMP.DrawGROS(g, i - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)

            g.Dispose()
            ' Restores the shared tile size saved at the start of the method.
            MyBMPCalques.TailleDalleX = TW
            MyBMPCalques.TailleDalleY = TH
        End Function

        ''' <summary>
        ''' Same as the previous overload, with the printer resolution as DPI.
        ''' </summary>
        Public Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer,
                                  ByVal Resolution As Printing.PrinterResolution) As Bitmap Implements ICarte.GetBitmap
            Dim g As Graphics
            Dim TW As Integer = MyBMPCalques.TailleDalleX
            Dim TH As Integer = MyBMPCalques.TailleDalleY
            MyBMPCalques.TailleDalleX = Width
            MyBMPCalques.TailleDalleY = Height

            Dim Rect1 As Rectangle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

            GetBitmap = New Bitmap(Rect1.Width, Rect1.Height, Imaging.PixelFormat.Format24bppRgb)

            GetBitmap.SetResolution(Resolution.X, Resolution.Y)

            g = Graphics.FromImage(GetBitmap)

            g.TranslateTransform(-Rect1.X, -Rect1.Y)
            g.Clear(Color.White)

            Me.ListeBMP.DrawGROS(g, i - 1, 0, 0)
            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)
            g.Dispose()
            MyBMPCalques.TailleDalleX = TW
            MyBMPCalques.TailleDalleY = TH

        End Function


        ''' <summary>
        ''' Returns a detached copy scaled by R, with the drawing frame's centre moved to the centre
        ''' of a map of mWidth x mHeight times R. For example, 1000 x 800 with R 0.25 and frame
        ''' (100, 100, 800, 600): the frame centre (500, 400) goes to the origin, is scaled, then
        ''' moved to (125, 100).
        ''' </summary>
        Public Function GetTransformedParent2(ByVal R As Double) As ICarte Implements ICarte.GetTransformedParent2
            Dim w As Double
            Dim h As Double
            Dim hw As Double
            Dim hh As Double
            Dim Scroll As Point
            Dim Cp As MyCarteGPS = CType(Me.Clone(), MyCarteGPS)

            Dim deltaX As Double
            Dim deltaY As Double

            w = Me.mWidth * R
            h = Me.mHeight * R
            hw = w / 2
            hh = h / 2

            ' Centre of the drawing frame in picture pixels.
            deltaX = (Me.mCadreDessin.X + (Me.mCadreDessin.Width / 2))
            deltaY = (Me.mCadreDessin.Y + (Me.mCadreDessin.Height / 2))

            Scroll = New Point(CInt(hw), CInt(hh))

            Cp.ReBuildSpatialIndex(Cp, Cp.OrigineBounds, False)
            ' The copy records no undo snapshots when it is redrawn.
            Cp.mIsUndoRedoPossible = False
            ' Translate, scale, then translate: the centre must be at the origin when scaling,
            ' since scaling works about the origin.
            Cp.TranslateSansRedraw(-deltaX, -deltaY)

            Cp.ChangeRapportSansRedraw(R, False, False)
            Cp.ChangeRapportObjectsNonMovable(R)
            Cp.TranslateSansRedraw(Scroll.X, Scroll.Y)
            ' Detaching the control makes the copy's progress and invalidate calls skip the
            ' display.
            Cp.mP = Nothing
            Return Cp
        End Function

        ''' <summary>
        ''' Scale that fits the map into Width x Height without distortion: the smaller of the two
        ''' ratios, e.g. 200 / 1000 and 300 / 800 gives 0.2.
        ''' </summary>
        Public Function GetTransformedParent2(ByVal Width As Integer, ByVal Height As Integer) As ICarte Implements ICarte.GetTransformedParent2
            Dim w As Integer
            Dim h As Integer
            Dim R, RW, RH As Double

            w = Width
            h = Height
            RW = w / Me.mWidth
            RH = h / Me.mHeight
            R = RW
            If RH < RW Then R = RH
            Return GetTransformedParent2(R)
        End Function

        ''' <summary>
        ''' The copy shown by the zoom window's thumbnail: scaled to fit Width x Height, with all
        ''' its layers drawn at that size (the thumbnail draws its first tile).
        ''' </summary>
        Public Function GetTransformedParentForVignetteZoom(ByVal Width As Integer, ByVal Height As Integer) As ICarte
            Dim C As ICarte = GetTransformedParent2(Width, Height)
            C.ReDrawSansBMPFinal(C.GetWidth, C.GetHeight)
            Return C
        End Function

        ''' <summary>
        ''' The five progress relays below forward to the control and do nothing on a detached map.
        ''' </summary>
        Public Sub onProgressInfoText(ByVal text As String) Implements ICarte.onProgressInfoText
            If Me.mP IsNot Nothing Then
                Me.mP.ProgressInfoText(text)
            End If
        End Sub

        Public Sub onPerformStep() Implements ICarte.onPerformStep
            If Me.mP IsNot Nothing Then
                Me.mP.PerformStep()
            End If
        End Sub

        Public Sub onDemarreProgress() Implements ICarte.onDemarreProgress
            If Me.mP IsNot Nothing Then
                Me.mP.onDemarreProgress()
            End If
        End Sub

        Public Sub onFinProgress() Implements ICarte.onFinProgress
            If Me.mP IsNot Nothing Then
                Me.mP.onFinProgress()
            End If
        End Sub

        ''' <summary>
        ''' The bar counts tiles times Count: 6 tiles and 4 layers give 24 steps.
        ''' </summary>
        Public Sub onInitialiseProgressBar(ByVal Count As Integer) Implements ICarte.onInitialiseProgressBar
            If Me.mP IsNot Nothing Then
                Dim C As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                Me.mP.InitialiseProgressBar(C * Count)
            End If
        End Sub
        ''' <summary>
        ''' Changes only the image size fields, not the control or Bounds.
        ''' </summary>
        Public Sub SetSize(ByVal Width As Integer, ByVal Height As Integer)
            Me.mWidth = Width
            Me.mHeight = Height
        End Sub
        ''' <summary>
        ''' Quick redraw after a move or scale: only the open rasters and the movable trace parts
        ''' are redrawn, then the tiles are composed when WithBMPFinal is set.
        ''' </summary>
        Public Sub ReDrawMovable(ByVal Width As Integer, ByVal Height As Integer, ByVal WithBMPFinal As Boolean, ByVal IsAsync As Boolean) Implements ICarte.ReDrawMovable
            Dim M As MyRectangleF = Me.Bounds
            Me.mWidth = Width
            Me.mHeight = Height


            Call Me.RedrawOpenRaster()
            Call RedrawTracesGPS(True)
            If WithBMPFinal Then Call Me.RedrawBMPFinal()
        End Sub


        ''' <summary>
        ''' Full redraw of every part, then composition of the tiles and the end of the progress
        ''' display.
        ''' </summary>
        Public Sub ReDraw(ByVal Width As Integer, ByVal Height As Integer) Implements ICarte.ReDraw
            'Release 3.4.0.8 : on remet RWH cad RH et RW are in 100 %
            ' il faut peut changer la taille pour avoir le nouveau rapport
            Call ReDrawSansBMPFinal(Width, Height)
            Call Me.RedrawBMPFinal()
            Call Me.onFinProgress()
        End Sub


        ''' <summary>
        ''' Redraws every part's layer images at Width x Height but does not compose them. The frame
        ''' and background go first, then rasters, inserts, traces, titles, scale bar, north arrow
        ''' and tables.
        ''' </summary>
        Public Sub ReDrawSansBMPFinal(ByVal Width As Integer, ByVal Height As Integer) Implements ICarte.ReDrawSansBMPFinal

            Me.SetSize(Width, Height)
            Me.onDemarreProgress()
            ' One step per layer plus one for the composition, for each tile.
            Me.onInitialiseProgressBar(Me.ListeBMP.Count + 1)
            ' The dock stays locked while parts redraw and returns to its previous lock state
            ' before a single RedrawAll.
            Dim iL As Boolean = Me.mDockManager.LockRedraw
            Me.mDockManager.LockRedraw = True
            Me.RedrawCadreAP()
            Me.RedrawOpenRaster()

            Me.RedrawEncart()

            Me.RedrawTracesGPS(False)

            Me.RedrawTitres()
            Me.RedrawEchelle()
            Me.RedrawFlecheNord()

            ' le Tableau
            Me.RedrawTableaux()


            Me.mDockManager.LockRedraw = iL
            Me.mDockManager.RedrawAll()
            Me.onFinProgress()

        End Sub
        ''' <summary>
        ''' A zero size, e.g. before a control was attached, falls back to the control's size when
        ''' one exists.
        ''' </summary>
        Public Sub ReDraw() Implements ICarte.ReDraw
            If Me.mWidth = 0 Or Me.mHeight = 0 Then
                If Me.mP IsNot Nothing Then
                    Me.mWidth = Me.mP.Width
                    Me.mHeight = Me.mP.Height
                End If
            End If
            Call ReDraw(Me.mWidth, Me.mHeight)
        End Sub


        ''' <summary>
        ''' Same zero-size fallback as ReDraw, then a movable redraw with composition.
        ''' </summary>
        Public Sub ReDrawMovable(ByVal IsAsync As Boolean) Implements ICarte.ReDrawMovable
            'Release 3.4.0.8 : on remet RWH cad RH et RW are in 100 %
            ' il faut peut changer la taille pour avoir le nouveau rapport
            If Me.mWidth = 0 Or Me.mHeight = 0 Then
                If Me.mP IsNot Nothing Then
                    Me.mWidth = Me.mP.Width
                    Me.mHeight = Me.mP.Height
                End If
            End If

            Call Me.ReDrawMovable(Me.mWidth, Me.mHeight, True, IsAsync)
        End Sub
        ''' <summary>
        ''' Recalculer toutes les images de la carte
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RedrawBMPFinal() Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawBMPFinal
            ' Returns at once when a composition is already running, which stops nested redraws.
            If Me.mLockRedrawFinal Then
                Exit Sub
            End If
            Me.mLockRedrawFinal = True
            Me.onProgressInfoText("Dessin de l'image finalisée")
            Me.onPerformStep()
            Me.BMPFinal.oC = Me
            Me.BMPFinal.SetFichier("BMPFINAL")

            Dim nImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            Dim bitmap As Bitmap
            Dim TailleDalle As Rectangle

            ' Tiles are numbered from 1 here and stored from 0 in BMPFinal.
            For i As Integer = 1 To nImages
                TailleDalle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

                Me.onProgressInfoText("Dessin de l'image finalisée " & i.ToString & "/" & nImages.ToString)


                bitmap = New Bitmap(TailleDalle.Width, TailleDalle.Height)
                bitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True

                Dim Im As Graphics = Drawing.Graphics.FromImage(bitmap)

                ' Shifting by the tile's origin lets layers draw in map coordinates while only
                ' this tile's area lands in the bitmap.
                Im.TranslateTransform(-TailleDalle.X, -TailleDalle.Y)
                Im.Clear(Color.Transparent)
                Me.DrawCALQUES(Im, i)
                Im.Dispose()


                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False

                ' Each tile is saved to its own file and flagged, so Draw can paint it later.
                bitmap.Save(Me.BMPFinal.Fichier(i - 1))

                Me.BMPFinal.IsFile(i - 1) = True
                bitmap.Dispose()
            Next i
            Me.onProgressInfoText("Fin du dessin")
            Me.onPerformStep()
            ' The snapshot is recorded on this thread after every tile has been written. The
            ' redraw returns once the XML save is done.
            If Me.mIsUndoRedoPossible Then
                Me.SaveSnapshot()
            End If

            ' Listeners hear of the change only when a control is attached and is not holding its
            ' progress display.
            If Me.mP IsNot Nothing AndAlso Me.mP.IsLockProgress = False Then
                RaiseEvent DessinChanged()
            End If
            ' The lock is released only when composition ends normally.
            Me.mLockRedrawFinal = False
        End Sub


        ''' <summary>
        ''' Recomposes the single tile numbered nImages from 1. It does not take the lock, call
        ''' SetFichier, save a snapshot or raise DessinChanged, so BMPFinal must already have its
        ''' files from a full composition.
        ''' </summary>
        Public Sub RedrawBMPFinal(ByVal nImages As Integer) Implements ICarte.RedrawBMPFinal
            If Me.mLockRedrawFinal Then
                Exit Sub
            End If
            Dim g As Graphics
            Dim bmp As Bitmap
            Dim NbImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            Dim TailleDalle As Rectangle = MyBMPCalques.GetBoundsImage(nImages, Me.mWidth, Me.mHeight)
            Me.onProgressInfoText("Dessin de l'image finalisée " & nImages.ToString & "/" & NbImages.ToString)

            bmp = New Bitmap(TailleDalle.Width, TailleDalle.Height)

            bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (True)

            g = Drawing.Graphics.FromImage(bmp)
            g.TranslateTransform(-TailleDalle.X, -TailleDalle.Y)
            g.Clear(Color.Transparent)
            Me.DrawCALQUES(g, nImages)
            g.Dispose()
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (False)

            bmp.Save(Me.BMPFinal.Fichier(nImages - 1))

            Me.BMPFinal.IsFile(nImages - 1) = True
            bmp.Dispose()

        End Sub
        ''' <summary>
        ''' Recomposes every tile but draws only inside mReg. Each tile is cleared to transparent
        ''' before the clip is set, so outside the region it is saved transparent.
        ''' </summary>
        Friend Sub RedrawBMPFinal(ByVal mReg As Region)
            If Me.mLockRedrawFinal Then
                Exit Sub
            End If
            Me.mLockRedrawFinal = True
            Me.onProgressInfoText("Dessin de l'image finalisée")
            Me.BMPFinal.oC = Me
            Me.BMPFinal.SetFichier("BMPFINAL")
            Dim nImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            Dim bitmap As Bitmap
            Dim TailleDalle As Rectangle


            For i As Integer = 1 To nImages
                Me.onPerformStep()
                TailleDalle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

                bitmap = New Bitmap(TailleDalle.Width, TailleDalle.Height)
                bitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (True)
                Dim Im As Graphics = Drawing.Graphics.FromImage(bitmap)
                Im.TranslateTransform(-TailleDalle.X, -TailleDalle.Y)
                Im.Clear(Color.Transparent)
                Im.SetClip(mReg, Drawing2D.CombineMode.Intersect)
                Me.DrawCALQUES(Im, i)
                Im.Dispose()
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (False)
                bitmap.Save(Me.BMPFinal.Fichier(i - 1))
                Me.BMPFinal.IsFile(i - 1) = True
                bitmap.Dispose()
            Next i
            Me.onProgressInfoText("Fin du dessin")
            Me.onPerformStep()
            Me.mLockRedrawFinal = False


        End Sub
        ''' <summary>
        ''' Recomposes the final image for each collected file ID, then empties the list and records
        ''' a snapshot, subject to SaveSnapshot's checks.
        ''' </summary>
        Public Sub RedrawBMPFinalPartiel() Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawBMPFinalPartiel
            Me.onInitialiseProgressBar(Me.mFileIDs.Count)
            Me.onDemarreProgress()

            For i As Integer = 0 To Me.mFileIDs.Count - 1
                Me.RedrawBMPFinal(Me.mFileIDs.Item(i))
            Next
            Me.onFinProgress()
            Me.mFileIDs.Clear()
            Me.SaveSnapshot()

        End Sub

        ''' <summary>
        ''' Paints only the composed tiles that intersect the area being repainted.
        ''' </summary>
        Friend Sub Draw(ByVal g As System.Drawing.Graphics) Implements ICarte.Draw
            Dim nImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            Dim TailleDalle As Rectangle
            For i As Integer = 1 To nImages
                TailleDalle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                If TailleDalle.IntersectsWith(Rectangle.Round(g.VisibleClipBounds)) Then
                    Me.BMPFinal.Draw(g, i - 1, 0, 0)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Thumbnail of the composed image; the caller owns the bitmap.
        ''' </summary>
        Friend Function GetVignette(ByVal Width As Integer, ByVal Height As Integer) As Bitmap Implements ICarte.GetVignette
            Dim mBit As Bitmap = Me.BMPFinal.GetThumbnail(Width, Height)
            Return mBit
        End Function
        ''' <summary>
        ''' One tile's layer images (0-based index nImages - 1), then the watermark.
        ''' </summary>
        Friend Sub DrawCALQUES(ByVal g As Graphics, ByVal nImages As Integer)
            ListeBMP.DrawGROS(g, nImages - 1, 0, 0)

            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)

        End Sub

        ''' <summary>
        ''' Same as DrawCALQUES, using the movable drawing of the layer list.
        ''' </summary>
        Friend Sub DrawCALQUESMovable(ByVal g As Graphics, ByVal nImages As Integer)

            ListeBMP.DrawGROSMovable(g, nImages - 1, 0, 0)

            DrawProtectionEvaluation(g)
            DrawProtectionSansLicence(g)

        End Sub


        ''' <summary>
        ''' Redraws the frame and background layer, creating its entry on first use; adding it fires
        ''' ChangeCalque.
        ''' </summary>
        Friend Sub RedrawCadreAP() Implements ICarte.RedrawCadreAP
            'en rajouter un qui va tracer le cadre avec 
            ' l'arriere plan ou une surimpreession si 
            ' modèle
            Dim nom As String
            Dim bitmap As Bitmap
            Dim bg As Graphics
            Dim NbImages As Integer
            Dim TailleDalle As Rectangle
            Me.mBackGround.Oc = Me
            Me.mEncart.SetParentCarte(Me)
            nom = "CADRE ET ARRIERE-PLAN"

            If Me.ListeBMP.Contains(nom) = False Then Me.ListeBMP.Add(nom, New MyBMPCalque(False, Me.mBackGround))

            Me.onProgressInfoText("Dessin du cadre et de l'arrière plan")

            NbImages = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            For c As Integer = 1 To NbImages

                Me.onPerformStep()
                TailleDalle = MyBMPCalques.GetBoundsImage(c, Me.mWidth, Me.mHeight)
                Dim Annuler As Boolean = False
                ' When an insert rectangle is set, tiles outside it lose their background file, so
                ' no stale image remains there.
                If Me.RectangleEncart IsNot Nothing AndAlso Not TailleDalle.IntersectsWith(RectangleEncart.ToRectangle) Then
                    'ON efface toutes les couches cad BMP.. a 0'
                    Call SaveCalque(Nothing, nom, c - 1)
                    Annuler = True
                End If
                If Annuler = False Then
                    bitmap = New Bitmap(TailleDalle.Width, TailleDalle.Height)

                    Me.onProgressInfoText("Dessin du cadre et de l'arrière plan " & c.ToString)
                    bitmap.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    bg = Drawing.Graphics.FromImage(bitmap)

                    bg.TranslateTransform(-TailleDalle.X, -TailleDalle.Y)
                    bg.Clear(Color.Transparent)
                    ' The background draws in map coordinates; the translate above keeps only this
                    ' tile's part.
                    Me.mBackGround.Draw(bg)
                    bg.Dispose()
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    Call SaveCalque(bitmap, nom, c - 1)
                    bitmap.Dispose()
                End If
            Next c
        End Sub

        ''' <summary>
        ''' Reattaches the open rasters to this map before each redraw, since they may have been
        ''' cloned from another map.
        ''' </summary>
        Friend Sub RedrawOpenRaster()
            Me.mOpenRaster.SetParentCarte(Me)
            Me.mOpenRaster.Redraw()
        End Sub
        Friend Sub RedrawOpenRaster(ByVal T As MyOpenStreetMap.TileTypeEnum)
            Me.mOpenRaster.SetParentCarte(Me)
            Me.mOpenRaster.Redraw(T)
        End Sub

        ''' <summary>
        ''' Redraws each raster group that has rasters. An empty group loses its "RASTERS " +
        ''' upper-case key layer instead.
        ''' </summary>
        Friend Sub RedrawRasters() Implements ICarte.RedrawRasters
            Me.mBackGround.Oc = Me
            Me.mRasters.SetParentCarte(Me)
            Dim reg As Region
            If Me.mRasters.IsDrawOnlyIntersect Then
                reg = GetRegion()
            End If

            Dim Re As DictionaryEntry
            Dim key As String
            Dim Rs As MyRasters

            For Each Re In Me.mRasters
                Rs = CType(Re.Value, MyRasters)
                key = CType(Re.Key, String).ToUpper
                If Rs.Count > 0 Then
                    Rs.Redraw(key)
                Else
                    Me.ListeBMP.Remove("RASTERS " & key)
                End If


            Next
        End Sub

        ''' <summary>
        ''' Reattaches the traces to this map, then redraws each trace, only its movable part when
        ''' MovableOnly is set.
        ''' </summary>
        Friend Sub RedrawTracesGPS(ByVal MovableOnly As Boolean) Implements ICarte.RedrawTracesGPS
            Me.mTracesGPS.SetParentCarte(Me, True, False)
            For Each t As MyTraceGPS In Me.mTracesGPS
                t.Redraw(MovableOnly)
            Next
        End Sub

        ''' <summary>
        ''' Reattaches the tables to this map, then redraws each one by its ID.
        ''' </summary>
        Public Sub RedrawTableaux() Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawTableaux
            'On remet la liaison avec la couche

            mTableaux.SetParentCarte(Me)

            ' on parcours tout les tableaux

            For Each t As MyTableau In Me.mTableaux
                Me.RedrawTableaux(t.ID)
            Next

        End Sub

        ''' <summary>
        ''' Redraws one table into its "TABLEAU " + upper-case ID layer. An unknown ID does nothing.
        ''' </summary>
        Public Sub RedrawTableaux(ByVal ID As String) Implements Selrazo.Utilities.Tableaux.ITableauAble.RedrawTableaux
            'Calcul sur PBox et pas sur Bmp
            Dim Tx As MyTableau = Me.mTableaux.Item(ID)
            If Tx Is Nothing Then Exit Sub
            Dim NbImages As Integer
            Dim Txt As String = Tx.ID.ToUpper
            Dim TailleBrosse As Rectangle
            Dim Calque As String = "TABLEAU " & Txt.ToUpper
            Dim TailleDalle As Rectangle
            ' Creates the table's layer entry on first use; adding it fires ChangeCalque.
            If Me.ListeBMP.Contains(Calque) = False Then Me.ListeBMP.Add(Calque, New MyBMPCalque(False, Nothing))
            Me.onProgressInfoText("Dessin du tableau :" & Txt)
            Me.onPerformStep()


            TailleBrosse = Tx.GetBounds
            'Release 3.3.0.6
            'on balaye juste les images dans lesquelles se trouvent l'image
            NbImages = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            For i As Integer = 1 To NbImages
                Me.onPerformStep()
                TailleDalle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

                ' Only tiles the table overlaps are drawn. Other tiles have their file deleted, so
                ' a table that moved leaves nothing behind.
                If TailleDalle.IntersectsWith(TailleBrosse) Then

                    Dim BitTableau As New Bitmap(TailleDalle.Width, TailleDalle.Height)

                    ' l'intersection n'est pas nulle donc on redéssine

                    Me.onProgressInfoText("Dessin du tableau :" & Txt & " " & i.ToString)

                    BitTableau.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (True)
                    Dim g As Graphics = Drawing.Graphics.FromImage(BitTableau)
                    g.TranslateTransform(-TailleDalle.X, -TailleDalle.Y)
                    g.Clear(Color.Transparent)

                    Tx.Draw(g)
                    g.Dispose()
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = (False)
                    Call SaveCalque(BitTableau, Calque, i - 1)
                    BitTableau.Dispose()

                Else
                    'si elle n'intersecte pas l'image on sauvegarde 
                    Call SaveCalque(Nothing, Calque, i - 1)
                End If
            Next
        End Sub


        Friend Sub DrawFlecheNord(ByVal g As System.Drawing.Graphics)
            Me.mFlecheNord.Draw(g, Me)
        End Sub

        Friend Function GetFlecheNordObject() As Object
            Return Me.mFlecheNord
        End Function
        ''' <summary>
        ''' Keeps the north arrow in the dock in step with its IsAffiche flag: when shown, it is
        ''' added with its draw and object delegates, refreshed and redrawn; when hidden, it is
        ''' removed.
        ''' </summary>
        Friend Sub RedrawFlecheNord()
            Dim [lib] As String
            Me.mBackGround.Oc = Me
            Me.mFlecheNord.oC = Me
            [lib] = "FLECHE NORD"
            If Me.mFlecheNord.IsAffiche Then
                ' When the arrow has no layer name yet, any docked entry already under "FLECHE
                ' NORD" is removed before the arrow is named and added.
                If Me.mFlecheNord.Calque = Nothing Then
                    Me.mDockManager.Remove([lib])
                End If
                Me.mFlecheNord.Calque = [lib]
                Me.mDockManager.Add(Me.mFlecheNord, AddressOf DrawFlecheNord, AddressOf GetFlecheNordObject)
                Me.mDockManager.RefreshObject(Me.mFlecheNord.Calque, Me.mFlecheNord)
                Me.mDockManager.Redraw(Me, Me.mFlecheNord)
            Else
                Me.mDockManager.Remove([lib])
            End If
        End Sub

        Friend Sub DrawEchelle(ByVal g As System.Drawing.Graphics)
            Me.mEchelle.Draw(g)
        End Sub

        Friend Function GetEchelleObject() As Object
            Return Me.mEchelle
        End Function
        ''' <summary>
        ''' Same dock handling as RedrawFlecheNord, for the scale bar under "ECHELLE".
        ''' </summary>
        Friend Sub RedrawEchelle()
            Dim [lib] As String
            Me.mBackGround.Oc = Me
            Me.mEchelle.oC = Me
            [lib] = "ECHELLE"
            If Me.mEchelle.IsAffiche Then
                If Me.mEchelle.Calque = Nothing Then
                    Me.mDockManager.Remove([lib])
                End If
                Me.mEchelle.Calque = [lib]
                Me.mDockManager.Add(Me.mEchelle, AddressOf DrawEchelle, AddressOf GetEchelleObject)
                Me.mDockManager.RefreshObject(Me.mEchelle.Calque, Me.mEchelle)
                Me.mDockManager.Redraw(Me, Me.mEchelle)
            Else
                Me.mDockManager.Remove([lib])
            End If
        End Sub
#Region " Les Titres "

#Region " Calque Titre 2 "

        ''' <summary>
        ''' Reattaches the titles, then redraws each one.
        ''' </summary>
        Friend Sub RedrawTitres()
            Me.mTitre2.SetParentCarte(Me)
            For Each T As MyTitre2 In Me.mTitre2
                T.Redraw()
            Next
        End Sub

#End Region


#End Region


        ''' <summary>
        ''' Stores tile i (0-based) of a layer: it saves B to the tile's file, or deletes the file
        ''' and clears its flag when B is Nothing. The layer named Calque must already be in the
        ''' list.
        ''' </summary>
        Friend Sub SaveCalque(ByVal B As Bitmap, ByVal Calque As String, ByVal i As Integer) Implements ICarte.SaveCalque
            'Release 3.4.0.3'
            Dim NI As Integer
            Dim L As MyBMPCalque = CType(Me.BmpListe(Calque), MyBMPCalque)
            L.SetFichier(Calque)
            If B IsNot Nothing Then
                B.Save(L.Fichier(i))
                L.IsFile(i) = True
            Else
                ' on supprime le fichier image

                'suppression du fichier
                L.DeleteFichier(i)
                'on change le nom du fichier en vide!
                L.IsFile(i) = False
            End If


            NI = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            ' The 48 x 48 thumbnail is rebuilt once per pass, when the last tile is stored: with 6
            ' tiles, at i = 5.
            If NI - 1 = i Then
                L.Thumb = L.GetThumbnail(48, 48)
            End If

        End Sub

        ''' <summary>
        ''' Ignores both flags and returns the plain clone.
        ''' </summary>
        Public Function Clone(ByVal IsSpatialIndex As Boolean, ByVal IsAsync As Boolean) As Object Implements ICarte.Clone
            Return Me.Clone
        End Function
        ''' <summary>
        ''' Copies each part into a new map built without layer handlers, then points the parts back
        ''' at the copy and wires the copy's own layer-list events. The background, BMPFinal, file
        ''' IDs, zoom factor and displacement are not copied; the copy keeps the fresh ones from its
        ''' constructor.
        ''' </summary>
        Public Overridable Function Clone() As Object Implements ICarte.Clone, System.ICloneable.Clone
            Dim c As New MyCarteGPS(False)
            '5.0.2 
            c.mIsUndoRedoPossible = Me.mIsUndoRedoPossible
            c.mOpenRaster = CType(Me.mOpenRaster.Clone, MyOpenRaster)
            c.mOpenRaster.SetParentCarte(c)
            c.mEncart = CType(Me.mEncart.Clone, MyEncarts)
            c.mTitre2 = CType(Me.mTitre2.Clone, MyTitre2s)
            c.mEchelle = CType(Me.mEchelle.Clone, Geo.MyEchelle)
            c.mFlecheNord = CType(Me.mFlecheNord.Clone, Geo.MyFlecheNord)
            c.mTracesGPS = CType(Me.mTracesGPS.Clone, MyTracesGPS)
            c.mDockManager = CType(Me.mDockManager.Clone, MyDockManager)
            c.mTableaux = CType(Me.mTableaux.Clone, MyTableaux)
            c.mRasters = CType(Me.mRasters.Clone, MyGroupesRasters)
            c.mRasters.SetParentCarte(c)
            ' 3.3.0.6 
            If Me.ListeBMP IsNot Nothing Then
                ' The copied list gets this copy as its parent and its own handlers, so layer
                ' changes on the copy notify the copy.
                c.ListeBMP = CType(Me.ListeBMP.Clone, MyBMPCalques)
                c.ListeBMP.SetParent(c)
                AddHandler c.ListeBMP.AddCalque, AddressOf c.ChangeCalque
                AddHandler c.ListeBMP.RemoveCalque, AddressOf c.ChangeCalque
            Else
                ' With no list to copy, the constructor's empty list gets the handlers.
                c.InitialiseCalques(True)
            End If

            c.mWidth = Me.mWidth
            c.mHeight = Me.mHeight

            c.mIsComplet = Me.mIsComplet
            c.mIsEvaluation = Me.mIsEvaluation
            c.mIsExpire = Me.mIsExpire

            ' Rectangles are cloned so moving the copy leaves this map's bounds alone.
            c.mOrigineBounds = CType(Me.mOrigineBounds.Clone, MyRectangleF)
            c.mBounds = CType(Me.mBounds.Clone, MyRectangleF)

            c.mTransform = CType(Me.mTransform.Clone, MyTransforms)

            If Me.mProjection IsNot Nothing Then
                c.mProjection = CType(Me.mProjection.Clone, IProjection)
            End If
            ' Rectangle is a structure, so the frame is copied by value.
            c.mCadreDessin = Me.mCadreDessin
            Return c
        End Function

        ''' <summary>
        ''' Replaces this map's parts, size, extents and projection with clones of Cl's. No parent
        ''' link is reset here and no layer-list handler is added; the Redraw methods reattach
        ''' parents themselves.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal Cl As MyCarteGPS)
            Me.mOpenRaster = CType(Cl.mOpenRaster.Clone, MyOpenRaster)
            Me.mEncart = CType(Cl.mEncart.Clone, MyEncarts)
            Me.mTitre2 = CType(Cl.mTitre2.Clone, MyTitre2s)
            Me.mEchelle = CType(Cl.mEchelle.Clone, Geo.MyEchelle)
            Me.mFlecheNord = CType(Cl.mFlecheNord.Clone, Geo.MyFlecheNord)
            Me.mDockManager = CType(Cl.mDockManager.Clone, MyDockManager)
            Me.mTracesGPS = CType(Cl.mTracesGPS.Clone, MyTracesGPS)

            Me.mTableaux = CType(Cl.mTableaux.Clone, MyTableaux)
            Me.mRasters = CType(Cl.mRasters.Clone, MyGroupesRasters)
            If Cl.ListeBMP IsNot Nothing Then
                Me.ListeBMP = CType(Cl.ListeBMP.Clone, MyBMPCalques)
            End If
            Me.mWidth = Cl.mWidth
            Me.mHeight = Cl.mHeight


            Me.mOrigineBounds = CType(Cl.mOrigineBounds.Clone, MyRectangleF)
            Me.mBounds = CType(Cl.mBounds.Clone, MyRectangleF)

            Me.mTransform = CType(Cl.mTransform.Clone, MyTransforms)

            If Cl.mProjection IsNot Nothing Then
                Me.mProjection = CType(Cl.mProjection.Clone, IProjection)
            End If


            Me.mCadreDessin = Cl.mCadreDessin
        End Sub

        ''' <summary>
        ''' Releases the layer images and the composed image, then unhooks the layer-list events.
        ''' </summary>
        Public Sub DisposeBMP()
            DisposeTHUMB()
            RemoveHandler ListeBMP.AddCalque, AddressOf ChangeCalque
            RemoveHandler ListeBMP.RemoveCalque, AddressOf ChangeCalque
        End Sub
        Private Sub EffaceImageTemporaires()
            'pour chaque calque temporaire, il faut effacer tous les BMP
            ListeBMP.EffaceImageTemporaires()
        End Sub


        ''' <summary>
        ''' The layer images go first, then the composed tiles when they exist.
        ''' </summary>
        Private Sub DisposeTHUMB()
            'version 1.28'
            'on traite le bitmap qui mémorise l'état actuel de la carte
            ListeBMP.Dispose()
            If Me.BMPFinal IsNot Nothing Then Me.BMPFinal.Dispose()
        End Sub

        ''' <summary>
        ''' Releases images, empties inserts, titles and tables, and resets the control. Any
        ''' exception is swallowed, so Dispose never throws.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Try
                Call DisposeBMP()
                Me.mEncart.Clear()
                Me.mTitre2.Clear()
                mTableaux.Clear()

                If Me.mP IsNot Nothing Then
                    Me.mP.Reset()
                End If
                GC.Collect()
            Catch ex As Exception

            End Try
        End Sub
    End Class

End Namespace
