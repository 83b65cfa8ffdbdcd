' Holds a chart as a list of drawable items (mItems) over a real range Min..Max and turns it into
' pictures through a stack of bitmap layers. Each redraw follows the same path. It lays out the
' title, left, bottom and plotting rectangles for a pixel size and derives the pixels-per-unit
' scale. It pushes that layout into every item, renders one transparent layer per item type and
' group, plus one per legend, into ListeBMP, and composites the layers into BMPFinal. An optional
' GraphControl (mGR) supplies the size and receives selection, tree and layer notices; without
' one, BMP_WIDTH by BMP_HEIGHT is used and the notices are skipped. Builder methods add axes,
' grids and labels, and the automatic label routines compute steps for numbers and dates. State is
' saved as XML, through the MyMMG format for an undo stack capped at 30 snapshots, and through
' ISerializable.
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Graph.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Graph.Serialisation
Imports Selrazo.Graph.Formes.GraphToolControl
Imports Selrazo.Config
Imports System.Runtime.Serialization
Imports System.IO
Imports System.Xml
Imports System.ComponentModel
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Graph.Formes
Imports Selrazo.Graph.Formats
<Serializable()> _
Partial Public Class MyGraph
    Implements ICloneable
    Implements ISerializable
    Implements IDisposable
    ''' <summary>
    ''' The attached control, or Nothing. Most drawing and selection methods test it: with a control
    ''' the size comes from its surface mGR.P, without one from BMP_WIDTH and BMP_HEIGHT, and
    ''' notices to the interface are skipped.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Private mGR As GraphControl
    <NonSerialized(), NonSerialisable()> _
    Private myGraphics As Drawing.Graphics
    ''' <summary>
    ''' Path last given to SaveBMP; when it is Nothing, SaveBMP picks a free temporary .BMP name.
    ''' Like every field marked NonSerialized, it is left out of serialization and starts from its
    ''' New() value when a graph is read back.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mBmpFile As String
    <NonSerialized(), NonSerialisable()> Public mFile As String
    ''' <summary>
    ''' Image file that both Image overloads load and copy.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> Public mBMPTempFile As String
    ''' <summary>
    ''' Current selection, set by the SelectObj overloads, GetLegendeObject and SelectedObject.
    ''' SupprimerLesObjets deletes every item sharing its type and group.
    ''' </summary>
    Public mSelectedObj As MyGraphItemFactory
    '
    ' Boite délémite les objets
    '
    <NonSerialized(), NonSerialisable()> _
    Public mRectGraph As RectangleF
    ''' <summary>
    ''' Band above the plotting area: full width and as tall as the top margin, so it has zero
    ''' height when HasMarge is off. DefinitionDesRectangles recomputes all five rectangles together
    ''' for each redraw size, and RedrawGroupes copies them into every item.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mRectTitre As RectangleF
    ''' <summary>
    ''' Band left of the plotting area, as wide as the left margin and as tall as mRectCentre.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mRectGauche As RectangleF
    ''' <summary>
    ''' Band under the plotting area, starting at mRectCentre.Bottom and as tall as the bottom
    ''' margin.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mRectBas As RectangleF
    ''' <summary>
    ''' Plotting area inside the margins, never less than 1 pixel in either direction. Unité is
    ''' derived from its width and height.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public mRectCentre As RectangleF
    ''' <summary>
    ''' Root of the tree shown by the control. Each item type gets a child node and each type and
    ''' group a grandchild, as built by AddGraphElement.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Private mGraphNode As MyGraphTreenode
    <NonSerialized(), NonSerialisable()> _
    Private m_DrawingObjects() As MyGraph
    <NonSerialized(), NonSerialisable()> _
    Private m_MaxDrawingObject As Integer
    <NonSerialized(), NonSerialisable()> _
    Private m_UndoStack2 As Collection
    ''' <summary>
    ''' Snapshots of the whole graph as MyUndoFile entries, each a full save made through the
    ''' Serialization property; at most 30 are kept.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Private m_UndoStack As MyUndoFiles
    ''' <summary>
    ''' Position of the shown snapshot in m_UndoStack. It equals the stack count right after
    ''' SaveSnapshot and is 0 before the first snapshot.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Private m_CurrentSnapshot As Integer
    <NonSerialized(), NonSerialisable()> _
    Private mUndoEnabled As Boolean
    <NonSerialized(), NonSerialisable()> _
    Private mRedoEnabled As Boolean
    ''' <summary>
    ''' While True, SaveSnapshot returns at once. Batch edits set it so that the batch ends in a
    ''' single snapshot.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Private mLockSnapShot As Boolean
    ' Image de l'ensemble du graphique
    <NonSerialized(), NonSerialisable()> Public BMPFinal As MyBMPCalque
    ' Image de l'ensemble du graphique decomposé en calques
    <NonSerialized(), NonSerialisable()> Public ListeBMP As MyBMPCalques
    '
    Public BMP_WIDTH As Integer
    ''' <summary>
    ''' BMP_WIDTH and this field give the drawing size used whenever no control is attached (800 by
    ''' 600 from New). SaveBMP and Image change them for one call and then restore them.
    ''' </summary>
    Public BMP_HEIGHT As Integer

    'Coordonnées et marges

    'Marges internes à l'intérieur du graphique
    Public HasMarge As Boolean
    ''' <summary>
    ''' X is the top margin and Y the bottom margin, in pixels; they are read only when HasMarge is
    ''' True.
    ''' </summary>
    Public MargeHautBas As Point
    ''' <summary>
    ''' X is the left margin and Y the right margin, in pixels.
    ''' </summary>
    Public MargeGaucheDroite As Point
    'Le container des objets dessinés
    Public mItems As MyGraphItems
    'Coordonnées Réelles
    Public Unité As PointF
    ''' <summary>
    ''' Pixel position of the real origin inside the plotting area, recomputed with Unité by
    ''' InitGraph and InitGraphInvisible.
    ''' </summary>
    Public Centre As PointF
    ''' <summary>
    ''' Lower corner of the real range. Min.X must differ from Max.X and Min.Y from Max.Y; otherwise
    ''' the floating division in InitGraph makes Unité infinite.
    ''' </summary>
    Public Min As PointF
    Public Max As PointF
    '
    Public mRapportImpression As Single
    ''' <summary>
    ''' Raised when RedrawBMPFinal has composited, and again at the end of ReDraw and ReDrawPartiel,
    ''' so one redraw raises it twice.
    ''' </summary>
    Public Event DessinChanged()
    ''' <summary>
    ''' Re-raised from mItems.DataSourceChanged, with this graph added as the first argument.
    ''' </summary>
    Public Event DataSourceChanged(ByVal Graph As MyGraph, ByVal Sender As MyGraphItemSerie)

    ''' <summary>
    ''' Handlers are attached before the first layer is added so the control is told about it.
    ''' "Cadre 0" follows the "Type Groupe" key for the frame in group 0 and needs mItems to hold at
    ''' least one item.
    ''' </summary>
    ''' <summary>
    ''' An empty graph: its frame, its layers, the root of its tree and an empty undo stack, drawn
    ''' at 800 by 600 until a control or a size is given, on the range -10 to 10.
    ''' </summary>
    Public Sub New()
        ' Created first, because the handlers below, Clear and InitialiseCalques all work on it.
        mItems = New MyGraphItems
        AddHandler mItems.DrawItem, AddressOf onDrawItem
        AddHandler mItems.RemovedItem, AddressOf onRemovedItem
        AddHandler mItems.DataSourceChanged, AddressOf OnDataSourceChanged
        ListeBMP = New MyBMPCalques
        BMPFinal = New MyBMPCalque(False, Nothing)
        m_UndoStack = New MyUndoFiles
        m_DrawingObjects = New MyGraph() {}
        mGraphNode = New MyGraphTreenode()
        mGraphNode.Text = "Graph"
        mGraphNode.Graph = Me
        BMP_WIDTH = 800
        BMP_HEIGHT = 600
        mRapportImpression = 1.0
        MargeGaucheDroite = New Point(60, 20)
        MargeHautBas = New Point(40, 40)
        Min = New PointF(-10, -10)
        Max = New PointF(10, 10)
        Clear()
        InitialiseCalques()
    End Sub

    ''' <summary>
    ''' Only stores the control. Nothing is redrawn here; the layout follows the control's size at
    ''' the next InitGraph or ReDraw.
    ''' </summary>
    Public Sub setGraphControl(ByVal GR As GraphControl)
        mGR = GR
    End Sub

    Private Sub DefinitionDesRectangles(ByVal Zone As Control)
        DefinitionDesRectangles(Zone.Size)
    End Sub

    Private Sub DefinitionDesRectangles(ByVal Zone As Image)
        DefinitionDesRectangles(Zone.Size)
    End Sub

    ''' <summary>
    ''' Lays out the drawing: the whole graph, the plotting area inside the margins (when HasMarge
    ''' is set), and the title band above it, the left band and the bottom band around it.
    ''' </summary>
    Private Sub DefinitionDesRectangles(ByVal Taille As Size)
        ' G, D, H and B stay 0 without margins, so the plotting area then fills the whole size and
        ' the three bands have no thickness.
        Dim G, D, H, B As Integer
        If HasMarge Then
            G = MargeGaucheDroite.X
            D = MargeGaucheDroite.Y
            H = MargeHautBas.X
            B = MargeHautBas.Y
        End If
        mRectGraph = New RectangleF(0, 0, Taille.Width, Taille.Height)
        ' Example with margins (60, 20) and (40, 40) on 800 by 600: mRectCentre is (60, 40, 720,
        ' 520), mRectTitre is 800 by 40 at the top, mRectGauche is 60 by 520 at (0, 40) and
        ' mRectBas is 800 by 40 at y = 560. The Math.Max floor keeps the area at 1 pixel when the
        ' margins exceed the size.
        mRectCentre = New RectangleF(G, H, Math.Max(Taille.Width - G - D, 1), Math.Max(Taille.Height - H - B, 1))
        mRectTitre = New RectangleF(0, 0, Taille.Width, H)
        mRectGauche = New RectangleF(0, H, G, mRectCentre.Height)
        mRectBas = New RectangleF(0, mRectCentre.Bottom, Taille.Width, B)
    End Sub

    ''' <summary>
    ''' Reads one Graph element written by GetXML: the range, then each Item in draw order. The
    ''' frame already in the graph takes the saved frame's settings.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' CSng parses with the current culture, as ToString in GetXML formats with it. A file
        ' therefore reads back only under the decimal separator it was written with.
        Min = New PointF(CSng(It.Current.SelectSingleNode("MinX").Value), CSng(It.Current.SelectSingleNode("MinY").Value))
        Max = New PointF(CSng(It.Current.SelectSingleNode("MaxX").Value), CSng(It.Current.SelectSingleNode("MaxY").Value))
        Dim ItItem As XPath.XPathNodeIterator = It.Current.Select("Item")
        While ItItem.MoveNext
            ' Enum.Parse throws on a Type attribute that names no TypeItem member, and the
            ' exception leaves this method.
            Dim T As IGraphItem.TypeItem = CType([Enum].Parse(GetType(IGraphItem.TypeItem), ItItem.Current.GetAttribute("Type", "")), IGraphItem.TypeItem)
            ' GetBalise gives the child element to look for. An Item element without that child is
            ' skipped.
            Dim ItObj As XPath.XPathNodeIterator = ItItem.Current.Select(GetBalise(T))
            If ItObj.MoveNext Then
                ' The frame is not added a second time. Clear already put one frame in mItems, so
                ' the saved settings are read into that frame.
                If T = IGraphItem.TypeItem.Cadre Then
                    mItems.GetGraphItem(IGraphItem.TypeItem.Cadre).SetXML(ItObj, WithData)
                Else
                    ' GetItem builds an empty item of the parsed type, which reads its own XML
                    ' before it joins mItems.
                    Dim Obj As MyGraphItemFactory = CType(GetItem(Me, T), MyGraphItemFactory)
                    Obj.SetXML(ItObj, WithData)
                    AddItem(Obj)
                End If
            End If
        End While
        ' Recomputes the layout and the scale for the range just read.
        InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
    End Sub

    ''' <summary>
    ''' Subscribes to the layer list's add and remove events, then creates the frame layer on
    ''' mItems.Item(0). Clear must have run first so that the frame sits at that index.
    ''' </summary>
    Public Sub InitialiseCalques()
        AddHandler ListeBMP.AddCalque, AddressOf ChangeCalque
        AddHandler ListeBMP.RemoveCalque, AddressOf ChangeCalque
        ListeBMP.Add("Cadre 0", New MyBMPCalque(False, mItems.Item(0)))
    End Sub
    ''' <summary>
    ''' Passes a change in the layer list on to the control; it does nothing without a control.
    ''' </summary>
    Private Sub ChangeCalque()
        If mGR IsNot Nothing Then mGR.onChangeCalque()
    End Sub
    Public Property FichierBMP() As String
        Get
            Return mBmpFile
        End Get
        Set(ByVal Value As String)
            mBmpFile = Value
        End Set
    End Property
    Public Property Fichier() As String
        Get
            Return mFile
        End Get
        Set(ByVal Value As String)
            mFile = Value
        End Set
    End Property
    ''' <summary>
    ''' Recomputed by EnableUndo after each snapshot, undo and redo, so a value set from outside
    ''' lasts only until the next of those.
    ''' </summary>
    Public Property UndoEnabled() As Boolean
        Get
            Return mUndoEnabled
        End Get
        Set(ByVal Value As Boolean)
            mUndoEnabled = Value
        End Set
    End Property
    Public Property RedoEnabled() As Boolean
        Get
            Return mRedoEnabled
        End Get
        Set(ByVal Value As Boolean)
            mRedoEnabled = Value
        End Set
    End Property
    ''' <summary>
    ''' Méthode de sauvegarde du graphique
    ''' </summary>
    Friend Property Serialization() As MyUndoFile
        Get
            ' Every read creates a new MyUndoFile and writes the whole graph to its path with
            ' MyMMG.SaveGRAPH, so the getter costs a full save.
            Dim F As MyUndoFile = New MyUndoFile
            Dim G As New Formats.MyMMG()
            G.SaveGRAPH(F.Path, Me)
            Return F
        End Get
        Set(ByVal Value As MyUndoFile)
            If Value Is Nothing Then
                Exit Property
            End If
            ' The reader is chosen by the extension after the last dot of the snapshot's path. A
            ' path with no dot makes LastIndexOf return -1, and Substring then throws.
            Dim xExt As String = Value.Path.Substring(Value.Path.LastIndexOf("."))
            Dim G As New Formats.MyMMG(xExt)
            G.Lance(Value.Path)
            ' The loaded graph serves only as a source: AddAllObjectsFromGraph clones its items
            ' into this graph, and it is then disposed.
            AddAllObjectsFromGraph(G.Graph)
            G.Graph.Dispose()
            m_MaxDrawingObject = m_DrawingObjects.GetUpperBound(0)
        End Set
    End Property

    ''' <summary>
    ''' Leaves exactly one item, a new frame bound to this graph, at index 0. InitialiseCalques
    ''' relies on that index, while AddAllObjectsFromGraph finds the frame by its type.
    ''' </summary>
    Public Sub Clear()
        mItems.Clear()
        Dim tmpC As New MyCadre(Me)
        mItems.Add(tmpC)
    End Sub
    '
    Public Sub InitGraph()
        ' Without a control, the layout is computed on a throwaway bitmap of BMP_WIDTH by
        ' BMP_HEIGHT; with one, on the control's surface mGR.P.
        If mGR Is Nothing Then
            InitGraphInvisible()
        Else
            ' Définition des rectangles de délimitation des zones du graphiques
            DefinitionDesRectangles(mGR.P)
            '
            ' Initialisation des coordonnées
            ' Définition de l'unité d'une coordonnée;
            ' Conversion des coordonnées relles en coordonnées client
            Unité.X = Math.Abs(mRectCentre.Width) / (Max.X - Min.X)
            ' Unité is pixels per real unit. Example: 800 by 600 without margins and the range
            ' -10..10 give Unité (40, 30) and Centre (400, 300), so the real origin lands in the
            ' middle of the plotting area.
            Unité.Y = Math.Abs(mRectCentre.Height) / (Max.Y - Min.Y)
            Centre.Y = Max.Y * Unité.Y
            Centre.X = -Min.X * Unité.X
        End If
    End Sub
    ''' <summary>
    ''' The bitmap is allocated only to lend its size and is disposed right after.
    ''' </summary>
    Private Sub InitGraphInvisible()
        Dim myBMP As New Bitmap(BMP_WIDTH, BMP_HEIGHT)
        InitGraphInvisible(myBMP)
        myBMP.Dispose()
    End Sub
    ''' <summary>
    ''' Same computation as InitGraph, but on the given bitmap's size. This lets ReDraw(Width,
    ''' Height) lay out for any requested size, whatever control is attached.
    ''' </summary>
    Private Sub InitGraphInvisible(ByVal B As Bitmap)
        ' Définition des rectangles de délimitation des zones du graphiques
        DefinitionDesRectangles(B)
        '
        ' Initialisation des coordonnées
        ' Définition de l'unité d'une coordonnée;
        ' Conversion des coordonnées relles en coordonnées client
        Unité.X = Math.Abs(mRectCentre.Width) / (Max.X - Min.X)
        Unité.Y = Math.Abs(mRectCentre.Height) / (Max.Y - Min.Y)
        Centre.Y = Max.Y * Unité.Y
        Centre.X = -Min.X * Unité.X
    End Sub
    ''' <summary>
    ''' The ByRef parameters are only read. Every change of range should pass through here so that
    ''' Unité and Centre match the new range before the next drawing.
    ''' </summary>
    Public Sub InitMinMax(ByRef MinX As Single, ByRef MinY As Single, ByRef MaxX As Single, ByRef MaxY As Single)
        Min.X = MinX
        Min.Y = MinY
        Max.X = MaxX
        Max.Y = MaxY
        ' Initialisation des coordonnées
        InitGraph()
    End Sub
    Public Sub onChangeMinMax(ByVal MinX As Single, ByVal MinY As Single, ByVal MaxX As Single, ByVal MaxY As Single)
        InitMinMax(MinX, MinY, MaxX, MaxY)
    End Sub
    ''' <summary>
    ''' Composites the layers as last drawn, without redrawing them, onto an opaque white
    ''' background. 32-bit: under Mono a 24-bit image that fills a window's paint area draws nothing.
    ''' </summary>
    Public Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
        Dim tmpResult As Bitmap = New Bitmap(Width, Height, Imaging.PixelFormat.Format32bppArgb)
        ' Takes the resolution from the shared configuration, the same value RedrawGroupe and
        ' RedrawBMPFinal give their bitmaps.
        tmpResult.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(tmpResult)
        myGraphics.Clear(Drawing.Color.White)
        ListeBMP.Draw(myGraphics, 0, 0)
        myGraphics.Dispose()
        Return tmpResult
    End Function
    ''' <summary>
    ''' Puts the requested size in place for this one save, then restores the previous BMP_WIDTH and
    ''' BMP_HEIGHT. The previous values are held in Int16 locals, so sizes above 32767 overflow when
    ''' they are copied.
    ''' </summary>
    Public Sub SaveBMP(ByVal Path As String, ByVal F As Imaging.ImageFormat, ByVal Width As Int16, ByVal Height As Int16)
        Dim assWidth As Int16 = BMP_WIDTH
        Dim assHeight As Int16 = BMP_HEIGHT
        BMP_WIDTH = Width
        BMP_HEIGHT = Height
        SaveBMP(Path, F)
        BMP_WIDTH = assWidth
        BMP_HEIGHT = assHeight
    End Sub
    Public Sub SaveBMP(ByVal Path As String, ByVal F As Imaging.ImageFormat)
        ' The path is also kept as FichierBMP.
        mBmpFile = Path
        ' The layers are first redrawn at the export size, then composited onto white in a
        ' separate bitmap.
        ReDraw(BMP_WIDTH, BMP_HEIGHT)
        Dim tmpBitmap As Bitmap = New Bitmap(BMP_WIDTH, BMP_HEIGHT, Imaging.PixelFormat.Format32bppArgb)
        Dim myGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(tmpBitmap)
        myGraphics.Clear(Drawing.Color.White)
        ListeBMP.Draw(myGraphics, 0, 0)
        myGraphics.Dispose()
        ' Redraws at the display size (the control's size, or BMP_WIDTH by BMP_HEIGHT) so that the
        ' layers shown afterwards are not left at the export size.
        ReDraw()
        ' A Nothing path falls back to a free temporary file name with a .BMP extension.
        If IsNothing(mBmpFile) Then
            mBmpFile = GetFreeFile("TEMP", "GraphiqueTemporaire", "BMP")
        End If
        ' The format comes from the extension, compared in upper case. Only .JPG, .BMP, .TIFF,
        ' .PNG and .ICO are written; other extensions, .JPEG included, write no file. A name
        ' without a dot makes Substring throw.
        Dim Ext As String = mBmpFile.Substring(mBmpFile.LastIndexOf(".")).ToUpper()
        Select Case Ext
            Case ".JPG"
                tmpBitmap.Save(mBmpFile, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case ".BMP"
                tmpBitmap.Save(mBmpFile, System.Drawing.Imaging.ImageFormat.Bmp)
            Case ".TIFF"
                tmpBitmap.Save(mBmpFile, System.Drawing.Imaging.ImageFormat.Tiff)
            Case ".PNG"
                tmpBitmap.Save(mBmpFile, System.Drawing.Imaging.ImageFormat.Png)
            Case ".ICO"
                tmpBitmap.Save(mBmpFile, System.Drawing.Imaging.ImageFormat.Icon)
        End Select
        tmpBitmap.Dispose()
    End Sub
    ''' <summary>
    ''' Sets the requested size, redraws, and reads the result from mBMPTempFile, then restores the
    ''' size and redraws again. With a control attached, ReDraw takes the control's size, so Width
    ''' and Height take effect only without one.
    ''' </summary>
    Public Function Image(ByVal Width As Integer, ByVal Height As Integer) As System.Drawing.Image
        Dim myBMP As Bitmap

        Dim tmpWidth As Int16 = BMP_WIDTH
        Dim tmpHeight As Int16 = BMP_HEIGHT
        BMP_WIDTH = Width
        BMP_HEIGHT = Height
        ReDraw()
        myBMP = New Bitmap(mBMPTempFile)
        ' Copying into a new Bitmap and disposing the one opened from the file releases the file,
        ' which GDI+ keeps locked for as long as a Bitmap loaded from it lives.
        Dim tmpImage As System.Drawing.Image = New Bitmap(myBMP)
        myBMP.Dispose()
        BMP_WIDTH = tmpWidth
        BMP_HEIGHT = tmpHeight
        ReDraw()
        Return tmpImage
    End Function
    Public Function Image() As System.Drawing.Image
        Dim myBMP As Bitmap = New Bitmap(mBMPTempFile)
        Dim tmpImage As System.Drawing.Image = New Bitmap(myBMP)
        myBMP.Dispose()
        Return tmpImage
    End Function
    ' Redessine l'ensemble des objets contenus dans le Graphique
    Public Sub ReDraw(ByVal Width As Integer, ByVal Height As Integer)
        ' A zero or negative size does nothing, since no bitmap can be created with it.
        If Width > 0 And Height > 0 Then
            ' Items draw at a print ratio of 1 here; RedrawGroupes copies this value into each
            ' item.
            mRapportImpression = 1.0
            ' The bitmap only lends its size to InitGraphInvisible, so the layout and scale follow
            ' Width and Height rather than the control.
            Dim ESSAI As New Bitmap(Width, Height)
            InitGraphInvisible(ESSAI)
            ESSAI.Dispose()
            ' The order matters: the layers must be rendered before RedrawBMPFinal composites
            ' them.
            RedrawGroupes(Width, Height)
            RedrawBMPFinal(Width, Height)
            RaiseEvent DessinChanged()
        End If
    End Sub
    ' Redessine l'ensemble des objets contenus dans le Graphique
    Public Sub ReDraw()
        ' Without a control the stored size is used; with one, the control's surface size. The
        ' rest follows ReDraw(Width, Height).
        If mGR Is Nothing Then
            ReDraw(BMP_WIDTH, BMP_HEIGHT)
            Return
        End If
        If mGR.P.Width > 0 And mGR.P.Height > 0 Then
            mRapportImpression = 1.0
            Dim ESSAI As New Bitmap(mGR.P.Width, mGR.P.Height)
            InitGraphInvisible(ESSAI)
            ESSAI.Dispose()
            RedrawGroupes(mGR.P.Width, mGR.P.Height)
            RedrawBMPFinal(mGR.P.Width, mGR.P.Height)
            RaiseEvent DessinChanged()
        End If
    End Sub
    ''' <summary>
    ''' A change to the frame takes the full ReDraw. Any other type re-renders only the layers of
    ''' its own type and group and then recomposites, without recomputing the layout or pushing it
    ''' into the items, so the size is expected not to have changed since the last full redraw.
    ''' </summary>
    Public Sub ReDrawPartiel(ByVal Groupe As Integer, ByVal T As IGraphItem.TypeItem)
        If T = IGraphItem.TypeItem.Cadre Then
            ReDraw()
        Else
            If mGR Is Nothing Then
                ReDrawPartiel(Groupe, T, BMP_WIDTH, BMP_HEIGHT)
                Return
            End If
            If mGR.P.Width > 0 And mGR.P.Height > 0 Then
                RedrawGroupe(Groupe, T, mGR.P.Width, mGR.P.Height)
                RedrawBMPFinal(mGR.P.Width, mGR.P.Height)
                RaiseEvent DessinChanged()
            End If
        End If
    End Sub
    Public Sub ReDrawPartiel(ByVal Groupe As Integer, ByVal T As IGraphItem.TypeItem, ByVal Width As Integer, ByVal Height As Integer)
        If Width > 0 And Height > 0 Then
            RedrawGroupe(Groupe, T, Width, Height)
            RedrawBMPFinal(Width, Height)
            RaiseEvent DessinChanged()
        End If
    End Sub
    ' Redessine l'ensemble des objets contenus dans le Graphique
    Public Sub RedrawGroupes(ByVal Width As Integer, ByVal Height As Integer)
        ' Every item receives the layout, scale and range just computed before any drawing starts,
        ' so all items draw on the same geometry.
        Dim O As MyGraphItemFactory
        For Each O In mItems
            O.RapportImpression = mRapportImpression
            O.RectGraph = mRectGraph
            O.RectCentre = mRectCentre
            O.RectBas = mRectBas
            O.RectGauche = mRectGauche
            O.RectTitre = mRectTitre
            O.Unite = Unité
            O.Min = Min
            O.Max = Max
            O.Rapport = New PointF(1.0F, 1.0F)
        Next
        ' The tree is emptied here; AddGraphElement, reached through the DrawItem handler set in
        ' New, adds the nodes back.
        mGraphNode.Nodes.Clear()


        Dim h As Hashtable = mItems.GetListeGroupe()
        ' h2 records each "Type Groupe" key already rendered, and RedrawGroupe draws a whole group
        ' at once, so each group is rendered only once. Example: two Barre items in group 1 and
        ' one in group 2 lead to two RedrawGroupe calls.
        Dim h2 As New Hashtable
        Dim cle As String
        Dim Obj As MyGraphItemFactory
        For Each Obj In mItems
            cle = Obj.Type.ToString & " " & Obj.Groupe.ToString
            If Not h2.Contains(cle) Then
                RedrawGroupe(Obj.Groupe, Obj.Type, Width, Height)
                h2.Add(cle, Obj)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Makes sure every group listed by GetListeGroupe has a layer, plus a legend layer when its
    ''' item implements ILegende, then applies a saved order and visibility. Order and oVisible run
    ''' in parallel: oVisible.Item(i) is the visibility of the layer named Order.Item(i).
    ''' </summary>
    Public Sub SetBMPCalques(ByVal Order As MyStringArray, ByVal oVisible As MyBooleanArray)
        Dim h As Hashtable = mItems.GetListeGroupe()
        Dim Obj As MyGraphItemFactory
        Dim ObjCopie As MyGraphItemFactory
        Dim cle As String
        Dim i As Int32
        For Each oItem As DictionaryEntry In h
            Obj = oItem.Value
            ObjCopie = mItems.GetGraphItem(Obj.Type, Obj.Groupe)
            cle = Obj.Type.ToString & " " & Obj.Groupe.ToString
            If Not ListeBMP.Contains(cle) Then
                ListeBMP.Add(cle, New MyBMPCalque(True, ObjCopie))
            End If
            ' La légende a son propre calque, que Order nomme aussi (voir RedrawGroupe).
            If TypeOf ObjCopie Is ILegende AndAlso Not ListeBMP.Contains("Legende " & cle) Then ListeBMP.Add("Legende " & cle, New MyBMPCalque(True, ObjCopie))
        Next
        ' The order is applied only when it names exactly as many layers as exist. On any mismatch
        ' the current order and every visibility flag stay as they are.
        If Order.Count = ListeBMP.Count Then
            ListeBMP.OrderDraw = Order.Clone
            Dim oCalque As MyBMPCalque
            For i = 0 To Order.Count - 1
                oCalque = ListeBMP.Item(Order.Item(i))
                ' A name in Order that matches no layer is skipped.
                If oCalque IsNot Nothing Then
                    oCalque.IsVisible = oVisible.Item(i)
                End If
            Next
        End If
    End Sub
    '
    Public Sub RedrawGroupe(ByVal Groupe As Integer, ByVal T As IGraphItem.TypeItem, ByVal Width As Integer, ByVal Height As Integer)
        ' Renders one group of one type into its layer, adding the layer on first use. A layer key
        ' is "Type Groupe", for example "Barre 2", and the legend's key adds the prefix "Legende
        ' ", for example "Legende Barre 2".
        Dim ObjCopie As MyGraphItemFactory = mItems.GetGraphItem(T, Groupe)
        Dim cle As String = T.ToString & " " & Groupe.ToString
        Dim cle2 As String = "Legende " & T.ToString & " " & Groupe.ToString
        If ObjCopie IsNot Nothing Then
            If Not ListeBMP.Contains(cle) Then
                ListeBMP.Add(cle, New MyBMPCalque(True, ObjCopie))
            End If
            ' Each layer is drawn on a transparent bitmap of the full drawing size, so all layers
            ' share the same origin when they are composited.
            Dim myBMP As New Bitmap(Width, Height)
            myBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            Dim myBMPGraphics As Graphics = System.Drawing.Graphics.FromImage(myBMP)
            myBMPGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            myBMPGraphics.Clear(Color.Transparent)
            mItems.Draw(myBMPGraphics, T, Groupe)
            myBMPGraphics.Dispose()
            ' The bitmap is disposed right after this call, so the layer's content lives on only
            ' in what SaveCalque writes and keeps.
            SaveCalque(myBMP, cle, Width, Height)
            myBMP.Dispose()
            ' Items implementing ILegende get a second layer that holds only the legend, drawn by
            ' the series' mLegend. The cast expects every ILegende item to be a MyGraphItemSerie.
            If TypeOf (ObjCopie) Is ILegende Then
                If Not ListeBMP.Contains(cle2) Then
                    ListeBMP.Add(cle2, New MyBMPCalque(True, ObjCopie))
                End If
                myBMP = New Bitmap(Width, Height)
                myBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                myBMPGraphics = System.Drawing.Graphics.FromImage(myBMP)
                myBMPGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
                myBMPGraphics.Clear(Color.Transparent)
                CType(ObjCopie, MyGraphItemSerie).mLegend.Draw(myBMPGraphics, ObjCopie)
                myBMPGraphics.Dispose()
                SaveCalque(myBMP, cle2, Width, Height)
                myBMP.Dispose()
            End If
        Else
            ' When the group no longer has an item, both its layer and its legend layer are
            ' removed.
            ListeBMP.Remove(cle)
            ListeBMP.Remove(cle2)
        End If
        ' Prunes the other layers of this type whose group no longer exists. The group is the text
        ' after the type name and a space, so "Barre 3" yields "3"; a key whose remainder is not
        ' numeric is left alone.
        Dim l As ArrayList = ListeBMP.GetListeCalquesGroupe(T)
        Dim i As Int32
        Dim Grp As String
        For i = 0 To l.Count - 1
            If cle <> l.Item(i) Then
                Grp = CStr(l.Item(i)).Substring(T.ToString.Length + 1)
                If IsNumeric(Grp) Then
                    If Not mItems.GroupeExiste(T, CInt(Grp)) Then
                        ListeBMP.Remove(l.Item(i))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Composites all layers into a new transparent bitmap, which becomes BMPFinal's in-memory
    ''' image that Draw paints.
    ''' </summary>
    Friend Sub RedrawBMPFinal(ByVal Width As Integer, ByVal Height As Integer)
        Dim myBMP As New Bitmap(Width, Height)
        myBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        '
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
        Dim myBMPGraphics As Graphics = System.Drawing.Graphics.FromImage(myBMP)
        myBMPGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        myBMPGraphics.Clear(Color.Transparent)
        DrawCALQUES(myBMPGraphics)
        myBMPGraphics.Dispose()
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
        BMPFinal.IsMemoryBMP = True
        BMPFinal.mBMP = myBMP
        RaiseEvent DessinChanged()
    End Sub
    ''' <summary>
    ''' Paints the last composite as it stands; the layers are not redrawn.
    ''' </summary>
    Friend Sub Draw(g As Graphics)
        BMPFinal.DrawGROS(g, 0, 0)
    End Sub
    Friend Sub DrawCALQUES(g As Graphics)
        ListeBMP.DrawGROS(g, 0, 0)
    End Sub
    Friend Sub DrawCALQUESMovable(g As Graphics)
        ListeBMP.DrawGROSMovable(g, 0, 0)
    End Sub
    ''' <summary>
    ''' Names the layer's files after its key, then stores three forms: the bitmap as drawn to
    ''' Fichier, a copy scaled to Width by Height to FichierGros, and a 48 by 48 thumbnail kept in
    ''' Thumb. The layer must already exist in ListeBMP, as every caller ensures before calling.
    ''' </summary>
    Friend Sub SaveCalque(ByVal B As Bitmap, ByVal Calque As String, ByVal Width As Integer, ByVal Height As Integer)
        Dim C As MyBMPCalque = ListeBMP.Item(Calque)
        C.SetFichier(Calque)
        B.Save(C.Fichier)
        Dim newImage As Bitmap = New Bitmap(B, Width, Height)
        newImage.Save(C.FichierGros)
        newImage.Dispose()
        'Thumb:
        Dim callb As Bitmap.GetThumbnailImageAbort
        Dim newthumb As System.Drawing.Image = B.GetThumbnailImage(48, 48, callb, Nothing)
        C.Thumb = newthumb
    End Sub
    ''' <summary>
    ''' Final step after building a graph in code: it draws the graph and records its state as an
    ''' undo snapshot.
    ''' </summary>
    Public Sub EndGraph()
        ReDraw()
        SaveSnapshot()
    End Sub
    ' Ajout d'un nouvel objet à dessiner
    Public Sub Cadre(ByVal C As MyCadre)
        ' Effacer l'ensemble des objets Graphique
        mItems.Clear()
        ' Ajouter l'objet à la liste des objets "Graphique"
        mItems.Add(C)
    End Sub
    ''' <summary>
    ''' Goes through mItems, whose events reach this graph through the handlers set in New.
    ''' </summary>
    Public Sub AddItem(ByVal T As IGraphItem)
        ' Ajouter l'objet à la liste des objets "Graphique"
        mItems.Add(T)
    End Sub
    ''' <summary>
    ''' Returns True as soon as one item implements ISerie, and False when none does.
    ''' </summary>
    Public Function HasISerieItem() As Boolean
        Dim Z As Integer
        For Z = 0 To mItems.Count - 1
            If TypeOf (mItems.Item(Z)) Is ISerie Then
                Return True
            End If
        Next Z
        Return False
    End Function

    ' Fonctions d'ajout à un objet
    Public Sub AxeX(ByVal Groupe As Integer, ByVal V As Double)
        ' Appends V to an existing abscissa group, or creates that group with V as its only value.
        ' The lookup uses the graph held by the attached control, so without a control a new item
        ' is always added, even when the group exists.
        Dim OnAdd As Boolean
        Dim tmpAbs As New MyAbscisse
        OnAdd = False
        If mGR IsNot Nothing Then
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Abscisse, Groupe) Then
                OnAdd = True
            End If
        End If
        If OnAdd Then
            tmpAbs = mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Abscisse, Groupe)
            tmpAbs.mSeries.mX.Add(V)
        Else
            tmpAbs = New MyAbscisse
            Dim ar As New ArrayList
            ar.Add(V)
            tmpAbs.Groupe = Groupe
            tmpAbs.IsSchema = False
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ar)
            AddItem(tmpAbs)
        End If
    End Sub
    ''' <summary>
    ''' Same as AxeX for the ordinate type, using MyOrdonnee.
    ''' </summary>
    Public Sub AxeY(ByVal Groupe As Integer, ByVal V As Double)
        Dim OnAdd As Boolean
        Dim tmpAbs As New MyOrdonnee
        OnAdd = False
        If mGR IsNot Nothing Then
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Ordonnee, Groupe) Then
                OnAdd = True
            End If
        End If
        If OnAdd Then
            tmpAbs = mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ordonnee, Groupe)
            tmpAbs.mSeries.mX.Add(V)
        Else
            tmpAbs = New MyOrdonnee
            Dim ar As New ArrayList
            ar.Add(V)
            tmpAbs.Groupe = Groupe
            tmpAbs.IsSchema = False
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", ar)
            AddItem(tmpAbs)
        End If
    End Sub
    ''' <summary>
    ''' Unlike AxeX, replaces the group's whole value list with Ax instead of appending. The same
    ''' control-only lookup decides between updating and adding.
    ''' </summary>
    Public Sub GrilleX(ByVal Groupe As Integer, ByVal Ax As ArrayList)
        Dim OnAdd As Boolean = False
        If mGR IsNot Nothing Then
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Abscisse, Groupe) Then
                OnAdd = True
            End If
        End If
        Dim tmpAbs As MyAbscisse
        If OnAdd Then
            tmpAbs = mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Abscisse, Groupe)
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ax)
        Else
            tmpAbs = New MyAbscisse
            tmpAbs.Groupe = Groupe
            tmpAbs.IsSchema = False
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ax)
            AddItem(tmpAbs)
        End If
    End Sub
    Public Sub GrilleY(ByVal Groupe As Integer, ByVal Ax As ArrayList)
        Dim OnAdd As Boolean = False
        If mGR IsNot Nothing Then
            If mGR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Ordonnee, Groupe) Then
                OnAdd = True
            End If
        End If
        Dim tmpAbs As MyOrdonnee
        If OnAdd Then
            tmpAbs = mGR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ordonnee, Groupe)
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ax)
        Else
            tmpAbs = New MyOrdonnee
            tmpAbs.Groupe = Groupe
            tmpAbs.IsSchema = False
            tmpAbs.mSeries.Clear()
            tmpAbs.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ax)
            AddItem(tmpAbs)
        End If
    End Sub
    ''' <summary>
    ''' Builds a label series with X from Ax, Y from Ay and texts from ALabels, formatted by Typ and
    ''' Format. The three lists are used as given, so they are expected to line up index by index. T
    ''' is cloned rather than shared with the caller.
    ''' </summary>
    Public Sub AddLabel(ByVal Groupe As Integer, ByVal Ax As ArrayList, ByVal Ay As ArrayList, ByVal ALabels As ArrayList _
    , ByVal T As MyTexte, ByVal Typ As Selrazo.Parseur.MyVariable.TypeDeVariable, ByVal Format As String)
        Dim tmpLabel As New MyLabel
        tmpLabel.Groupe = Groupe
        tmpLabel.IsSchema = False
        tmpLabel.Texte = T.Clone
        tmpLabel.mSeries.Clear()
        tmpLabel.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ax)
        tmpLabel.mSeries.mSeries.Add(New MySerie("Y", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Ay))
        tmpLabel.mSeries.mLabel = New MySerie("LABELS", Typ, Format, "", ALabels)

        AddItem(tmpLabel)
    End Sub
    ''' <summary>
    ''' Builds a one-point label at the real coordinates (X1, Y1) showing Text. Col colours the text
    ''' fill and colback the label background, and Bold and Italic take effect when nonzero. Angle
    ''' is converted to Int16 with banker's rounding, so 45.5 becomes 46 and 44.5 becomes 44.
    ''' </summary>
    Public Sub AddLabel(ByVal X1 As Single, ByVal Y1 As Single, ByVal Text As String, ByVal Forma As String _
                                                , ByVal Col As Drawing.Color _
                                                , ByVal Gr As Int16, ByVal FontName As String, ByVal Taille As Single _
                                                , ByVal Bold As Int16, ByVal Italic As Int16, ByVal colback As Drawing.Color, ByVal Angle As Single)
        Dim ObjLab As New MyLabel
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(X1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(Y1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = New Font(FontName, Taille)
        If Bold <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Bold)
        End If
        If Italic <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Italic)
        End If
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    ''' <summary>
    ''' Same as the previous overload, but the Font is used as given.
    ''' </summary>
    Public Sub AddLabel(ByVal X1 As Single, ByVal Y1 As Single, ByVal Text As String, ByVal Forma As String _
                                                    , ByVal Col As Drawing.Color _
                                                    , ByVal Gr As Int16, ByVal F As Font, ByVal colback As Drawing.Color _
                                                    , ByVal Angle As Single)
        Dim ObjLab As New MyLabel
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(X1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(Y1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = F
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    ''' <summary>
    ''' An abscissa label: the text sits at X1 and its Y value is fixed at 0.
    ''' </summary>
    Public Sub AddLabelX(ByVal X1 As Single, ByVal Text As String, ByVal Forma As String _
                                                    , ByVal Col As Drawing.Color _
                                                    , ByVal Gr As Int16, ByVal FontName As String, ByVal Taille As Single _
                                                    , ByVal Bold As Int16, ByVal Italic As Int16, ByVal colback As Drawing.Color, ByVal Angle As Single)
        Dim ObjLab As New MyLabelAbscisse
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(X1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(0), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = New Font(FontName, Taille)
        If Bold <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Bold)
        End If
        If Italic <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Italic)
        End If
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    Public Sub AddLabelX(ByVal X1 As Single, ByVal Text As String, ByVal Forma As String _
                                                    , ByVal Col As Drawing.Color _
                                                    , ByVal Gr As Int16, ByVal F As Font, ByVal colback As Drawing.Color _
                                                    , ByVal Angle As Single)
        Dim ObjLab As New MyLabelAbscisse
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(X1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(0), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = F
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    ''' <summary>
    ''' An ordinate label: Y1 places it and its X value is fixed at 0.
    ''' </summary>
    Public Sub AddLabelY(ByVal Y1 As Single, ByVal Text As String, ByVal Forma As String _
                                            , ByVal Col As Drawing.Color _
                                            , ByVal Gr As Int16, ByVal FontName As String, ByVal Taille As Single _
                                            , ByVal Bold As Int16, ByVal Italic As Int16, ByVal colback As Drawing.Color, ByVal Angle As Single)
        Dim ObjLab As New MyLabelOrdonnee
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(0), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(Y1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = New Font(FontName, Taille)
        If Bold <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Bold)
        End If
        If Italic <> 0 Then
            ObjLab.PoliceValeurs.F = New Font(ObjLab.PoliceValeurs.F, FontStyle.Italic)
        End If
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    Public Sub AddLabelY(ByVal Y1 As Single, ByVal Text As String, ByVal Forma As String _
                                            , ByVal Col As Drawing.Color _
                                            , ByVal Gr As Int16, ByVal F As System.Drawing.Font, ByVal colback As Drawing.Color _
                                            , ByVal Angle As Single)
        Dim ObjLab As New MyLabelOrdonnee
        ObjLab.IsSchema = False
        ObjLab.mSeries.Clear()
        ObjLab.mSeries.mX.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        ObjLab.mSeries.mX.Add(New MyValue(CStr(0), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mLabel.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.C
        ObjLab.mSeries.mLabel.Nom = "LABELS"
        ObjLab.mSeries.mLabel.mFormat = Forma
        ObjLab.mSeries.mLabel.Add(New MyValue(CStr(Text), Selrazo.Parseur.MyVariable.TypeDeVariable.C))
        Dim mySerie1 As New MySerie
        mySerie1.Nom = "Serie1"
        mySerie1.mT = Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]
        mySerie1.Add(New MyValue(CStr(Y1), Selrazo.Parseur.MyVariable.TypeDeVariable.[Double]))
        ObjLab.mSeries.mSeries.Add(mySerie1)
        ObjLab.PoliceValeurs.BackTexte.Interieur.Col1 = Col
        ObjLab.Back.Col1 = colback
        ObjLab.PoliceValeurs.MacroTexte = Text
        ObjLab.PoliceValeurs.mFormat = Forma
        ObjLab.Groupe = Gr
        ObjLab.PoliceValeurs.F = F
        ObjLab.PoliceValeurs.Angle = CType(Angle, Int16)
        AddItem(ObjLab)
    End Sub
    '
    Public Sub Axes(Optional ByVal AxeDesX As Single = 0, Optional ByVal AxeDesY As Single = 0)
        ' Adds one abscissa item at AxeDesX and one ordinate item at AxeDesY, each in a group
        ' numbered one past the count of groups of its type. Example: with two abscissa groups
        ' already present, the new one is group 3.
        Dim ObjAxeX As New MyAbscisse
        Dim AxeX As New ArrayList
        AxeX.Add(AxeDesX)
        ObjAxeX.mSeries.Clear()
        ObjAxeX.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", AxeX)
        ObjAxeX.Groupe = mItems.CountGroupe(IGraphItem.TypeItem.Abscisse) + 1
        AddItem(ObjAxeX)
        Dim ObjAxeY As New MyOrdonnee
        Dim AxeY As New ArrayList
        AxeY.Add(AxeDesY)
        ObjAxeY.mSeries.Clear()
        ObjAxeY.mSeries.mX = New MySerie("X", Selrazo.Parseur.MyVariable.TypeDeVariable.[Double], "0", "", AxeY)
        ObjAxeY.Groupe = mItems.CountGroupe(IGraphItem.TypeItem.Ordonnee) + 1
        AddItem(ObjAxeY)
    End Sub

    ''' <summary>
    ''' Dispatches on the item's type. LL must also implement ISerie for the cast, and any type
    ''' other than the two label types does nothing.
    ''' </summary>
    Public Sub SetAutomatiqueLabelAxe(ByVal LL As ILabelAxe, ByVal nInterval As Integer, ByVal refvalue As Double)
        Select Case CType(LL, ISerie).Type
            Case IGraphItem.TypeItem.LabelAbscisse
                SetAutomatiqueLabelAbscisses(LL, nInterval, refvalue)
            Case IGraphItem.TypeItem.LabelOrdonnee
                SetAutomatiqueLabelOrdonnees(LL, nInterval, refvalue)
        End Select
    End Sub

    ''' <summary>
    ''' Uses the defaults: the axis name "Defaut" and numeric values.
    ''' </summary>
    Public Sub SetAutomatiqueLabelAbscisses(ByVal LL As MyLabelAbscisse, ByVal nInterval As Integer, ByVal refvalue As Double)
        SetAutomatiqueLabelAbscisses(LL, nInterval, refvalue, "Defaut", MyVariable.TypeDeVariable.[Double])
    End Sub
    Public Sub SetAutomatiqueLabelOrdonnees(ByVal LL As MyLabelOrdonnee, ByVal nInterval As Integer, ByVal refvalue As Double)
        SetAutomatiqueLabelOrdonnees(LL, nInterval, refvalue, "Defaut", MyVariable.TypeDeVariable.[Double], "0")
    End Sub
    ''' <summary>
    ''' Fills LL with nInterval + 1 evenly spaced values over Min.X..Max.X. It adds an ordinate item
    ''' named NomAxe in group 0 that carries the same positions, then adds LL itself. Nothing
    ''' happens when Max.X equals Min.X.
    ''' </summary>
    Public Sub SetAutomatiqueLabelAbscisses(ByVal LL As MyLabelAbscisse, ByVal nInterval As Integer, ByVal refvalue As Double, ByVal NomAxe As String, ByVal T As MyVariable.TypeDeVariable)
        Dim MinX As Double = Min.X
        Dim MaxX As Double = Max.X
        If MaxX <> MinX Then
            LL.RefValue = refvalue
            LL.IsAbscisseLabel = True
            LL.IsValuesLabel = True
            LL.mSeries.Clear()
            Dim mSerieLabel As MySerie = LL.Values
            mSerieLabel.Nom = "VALUES"
            Dim startLabel As Double
            Dim tmpPas As Double
            ' Date values are OLE Automation dates counted in days. The step and the start are
            ' computed as TimeSpans and converted back to days.
            If MyVariable.IsTypeDate(T) Then
                'DEBUT DATE ABS
                Dim tPas As MyGraph.TypePasTime = GetTypePasTime(MinX, MaxX, nInterval + 1)
                mSerieLabel.Format = GetFormatAutoTime(tPas)
                Dim pas As TimeSpan = GetPasTimeAutomatique(MinX, MaxX, nInterval + 1)
                Dim DebTime As TimeSpan = GetDebTimeAutomatique(MinX, pas, tPas)
                ' The start is Min.X rounded to the nearest whole step, then one step is added, so
                ' the first label lies after Min.X. Example: a 1-day step and Min.X = 45000.3 give
                ' 45000, then 45001.
                startLabel = DebTime.Ticks / TimeSpan.TicksPerDay
                tmpPas = pas.Ticks / TimeSpan.TicksPerDay
                startLabel += tmpPas
            Else
                Dim grad As Double
                ' Example with Min.X = 0, Max.X = 20 and nInterval = 5: grad = GetFacteurDigit(20)
                ' = 10 and GetPasAutomatique(20, 6) = 0.3, so the step is 3.
                grad = GetFacteurDigit(MaxX - MinX)
                tmpPas = GetPasAutomatique(MaxX - MinX, nInterval + 1) * grad
                Dim facteurD As Double = GetFacteurDigit(MinX)
                ' The start is Min.X floored to its own order of magnitude, then raised by whole
                ' steps until the next step would reach Min.X, so it lies at most one step below
                ' Min.X. With Min.X = 0 the start is 0 and the labels are 0, 3, 6, 9, 12 and 15.
                startLabel = Math.Floor(MinX / facteurD) * facteurD
                If startLabel < MinX Then
                    Do While (startLabel + tmpPas < MinX)
                        startLabel = startLabel + tmpPas
                    Loop
                End If
                ' For a range below 1, the text of the range's magnitude becomes the format: a
                ' range of 0.03 has magnitude 0.01 and uses that text. Otherwise the step's
                ' magnitude decides, and steps of 1 or more use "0".
                If grad < 1 Then
                    mSerieLabel.Format = grad.ToString
                Else
                    Dim gradlabels As Double = GetFacteurDigit(tmpPas)
                    If gradlabels < 1 Then
                        mSerieLabel.Format = gradlabels.ToString()
                    Else
                        mSerieLabel.Format = "0"
                    End If
                End If
                'FIN NUM ABS

            End If
            mSerieLabel.Type = T
            Dim tmpLabel As Double = startLabel
            Dim AxeLab As New ArrayList
            ' Exactly nInterval + 1 labels are made. Because the step is rounded, the last label
            ' can fall short of Max.X or beyond it.
            For i As Integer = 1 To nInterval + 1
                AxeLab.Add(tmpLabel)
                mSerieLabel.Add(New MyValue(tmpLabel, T))
                tmpLabel += tmpPas
            Next
            ' Each label position also becomes a value in the X series of an ordinate item named
            ' NomAxe in group 0.
            Dim ObjAxeX As New MyOrdonnee(NomAxe)
            ObjAxeX.Groupe = 0
            ObjAxeX.mSeries.mX.Clear()
            ObjAxeX.mSeries.mX = New MySerie("X", T, "0", "", AxeLab)
            AddItem(ObjAxeX)
            AddItem(LL)
        End If
    End Sub
    ''' <summary>
    ''' Mirror of SetAutomatiqueLabelAbscisses over Min.Y..Max.Y. The labels are paired with an
    ''' abscissa item in group 0, and IsAbscisseLabel is set True here as well.
    ''' </summary>
    Public Sub SetAutomatiqueLabelOrdonnees(ByVal LL As MyLabelOrdonnee, ByVal nInterval As Integer, ByVal refvalue As Double, ByVal NomAxe As String, ByVal T As MyVariable.TypeDeVariable, ByVal Format As String)
        Dim minY As Double = Min.Y
        Dim maxY As Double = Max.Y
        If maxY <> minY Then
            LL.RefValue = refvalue
            LL.IsAbscisseLabel = True
            LL.IsValuesLabel = True
            LL.mSeries.Clear()
            Dim mSerieLabel As MySerie = LL.Values
            mSerieLabel.Nom = "VALUES"
            Dim startLabel As Double
            Dim tmpPas As Double
            If MyVariable.IsTypeDate(T) Then
                'DEBUT DATE ORD

                Dim tPas As MyGraph.TypePasTime = GetTypePasTime(minY, maxY, nInterval + 1)
                mSerieLabel.Format = GetFormatAutoTime(tPas)
                Dim pas As TimeSpan = GetPasTimeAutomatique(minY, maxY, nInterval + 1)
                Dim DebTime As TimeSpan = GetDebTimeAutomatique(minY, pas, tPas)
                startLabel = DebTime.Ticks / TimeSpan.TicksPerDay
                tmpPas = pas.Ticks / TimeSpan.TicksPerDay
                startLabel += tmpPas

                'FIN DATE ORD

            Else
                Dim grad As Double
                grad = GetFacteurDigit(maxY - minY)
                tmpPas = GetPasAutomatique(maxY - minY, nInterval + 1) * grad
                'NumOrd
                Dim facteurD As Double = GetFacteurDigit(minY)
                startLabel = Math.Floor(minY / facteurD) * facteurD
                If startLabel < minY Then
                    Do While (startLabel + tmpPas < minY)
                        startLabel = startLabel + tmpPas
                    Loop
                End If
                If grad < 1 Then
                    mSerieLabel.Format = grad.ToString
                Else
                    Dim gradlabels As Double = GetFacteurDigit(tmpPas)
                    If gradlabels < 1 Then
                        ' Turns the magnitude's text into a zero mask: "0.01", or "0,01" under a
                        ' comma culture, becomes "0.00", which gives two decimals.
                        mSerieLabel.Format = gradlabels.ToString().Replace("1", "0").Replace(",", ".")
                    Else
                        mSerieLabel.Format = "0"
                    End If
                End If
                'FIN NumORD

            End If
            mSerieLabel.Type = T
            Dim tmpLabel As Double = startLabel
            Dim AxeLab As New ArrayList
            For i As Integer = 1 To nInterval + 1
                AxeLab.Add(tmpLabel)
                mSerieLabel.Add(New MyValue(tmpLabel, T))
                tmpLabel += tmpPas
            Next
            Dim ObjAxeY As New MyAbscisse(NomAxe)
            ObjAxeY.Groupe = 0
            ObjAxeY.mSeries.mX.Clear()
            ObjAxeY.mSeries.mX = New MySerie("X", T, "0", "", AxeLab)
            AddItem(ObjAxeY)
            AddItem(LL)
        End If
    End Sub
    ''' <summary>
    ''' Maps a step kind to a DateTime format, coarser steps showing larger units: minutes give
    ''' "HH:mm", days "dd/MM", years "yyyy". A value outside the enum returns Nothing.
    ''' </summary>
    Public Function GetFormatAutoTime(ByVal p As MyGraph.TypePasTime) As String
        Select Case p
            Case MyGraph.TypePasTime.MilliSecondes
                Return "mi"
            Case MyGraph.TypePasTime.Secondes
                Return "mm:ss"
            Case MyGraph.TypePasTime.Minutes
                Return "HH:mm"
            Case MyGraph.TypePasTime.Heures
                Return "dd HH:mm"
            Case MyGraph.TypePasTime.Jours
                Return "dd/MM"
            Case MyGraph.TypePasTime.Mois
                Return "MM-yy"
            Case MyGraph.TypePasTime.Annees
                Return "yyyy"
        End Select
    End Function
    ''' <summary>
    ''' Kinds of step for date axes, chosen by GetTypePasTime and read by GetFormatAutoTime and
    ''' GetPasTimeAutomatique.
    ''' </summary>
    Public Enum TypePasTime
        Secondes
        Minutes
        Heures
        Jours
        Mois
        Annees
        MilliSecondes
    End Enum
    ''' <summary>
    ''' Picks the smallest unit whose count per interval stays under a threshold: under 1000 ms, 60
    ''' s, 1440 minutes (a day), 168 hours (a week), 180 days or 72 thirty-day months, and years
    ''' otherwise. Example: a 10-day range over 6 intervals is 40 hours per interval, which gives
    ''' Heures.
    ''' </summary>
    Public Function GetTypePasTime(ByVal min As Double, ByVal max As Double, ByVal nInter As Integer) As TypePasTime
        Dim d1 As DateTime = DateTime.FromOADate(min)
        Dim d2 As DateTime = DateTime.FromOADate(max)
        Dim diff As TimeSpan = d2.Subtract(d1)
        ' Dividing by 10,000 turns 100-nanosecond ticks into milliseconds, and the later divisors
        ' do the same for seconds, minutes, hours, days and 30-day months. VB's / divides in
        ' Double, and the assignment to Long rounds the result.
        Dim mil As Long = diff.Ticks / (1000 * 10)
        If (mil / nInter) < 1000.0 Then
            Return MyGraph.TypePasTime.MilliSecondes
        End If
        Dim s As Long = diff.Ticks / (1000 * 1000 * 10)
        If s / nInter < 60.0 Then
            Return MyGraph.TypePasTime.Secondes
        End If
        Dim mi As Long = diff.Ticks / (1000 * 1000 * 60 * 10)
        If mi / nInter < 24 * 60 Then
            Return MyGraph.TypePasTime.Minutes
        End If
        ' 1000L makes the product a Long. The minute divisor, 600,000,000, still fits in an
        ' Integer, but the hour divisor, 36,000,000,000, would not.
        Dim h As Long = diff.Ticks / (1000L * 1000 * 60 * 60 * 10)
        If h / nInter < 24 * 7 Then
            Return MyGraph.TypePasTime.Heures
        End If
        Dim d As Long = diff.Ticks / (1000L * 1000 * 60 * 60 * 24 * 10)
        If d / nInter < 30 * 6 Then
            Return MyGraph.TypePasTime.Jours
        End If
        Dim m As Long = diff.Ticks / (1000L * 1000 * 60 * 60 * 24 * 30 * 10)
        If m / nInter < 12 * 6 Then
            Return MyGraph.TypePasTime.Mois
        End If
        Return MyGraph.TypePasTime.Annees
    End Function
    ''' <summary>
    ''' Returns a step that is a whole number of the unit GetTypePasTime picks: the range in that
    ''' unit divided by nInter, rounded. Example: 10 days over 6 intervals, counted in hours, is 240
    ''' / 6 = 40, a 40-hour step. Months count as 30 days and years as 360.
    ''' </summary>
    Public Function GetPasTimeAutomatique(ByVal min As Double, ByVal max As Double, ByVal nInter As Integer) As TimeSpan
        Dim tmpTime As TypePasTime = GetTypePasTime(min, max, nInter)
        Dim d1 As DateTime = DateTime.FromOADate(min)
        Dim d2 As DateTime = DateTime.FromOADate(max)
        Dim diff As TimeSpan = d2.Subtract(d1)
        Dim diffs As Long = diff.Ticks
        Select Case tmpTime
            Case MyGraph.TypePasTime.MilliSecondes
                Return New TimeSpan(1000 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 10)))
            Case MyGraph.TypePasTime.Secondes
                Return New TimeSpan(1000 * 1000 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 10)))
            Case MyGraph.TypePasTime.Minutes
                Return New TimeSpan(1000 * 1000 * 60 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 60 * 10)))
            Case MyGraph.TypePasTime.Heures
                Return New TimeSpan(1000L * 1000 * 60 * 60 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 60 * 60 * 10)))
            Case MyGraph.TypePasTime.Jours
                Return New TimeSpan(1000L * 1000 * 60 * 60 * 24 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 60 * 60 * 24 * 10)))
            Case MyGraph.TypePasTime.Mois
                Return New TimeSpan(1000L * 1000 * 60 * 60 * 24 * 30 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 60 * 60 * 24 * 30 * 10)))
            Case MyGraph.TypePasTime.Annees
                Return New TimeSpan(1000L * 1000 * 60 * 60 * 24 * 30 * 12 * 10 * Math.Round(diff.Ticks / (nInter * 1000L * 1000 * 60 * 60 * 24 * 30 * 12 * 10)))
        End Select
    End Function

    ''' <summary>
    ''' Converts min from days to ticks (864,000,000,000 per day) and rounds it to the nearest
    ''' multiple of pas, as a span counted from the OLE Automation date zero, the same origin as
    ''' min.
    ''' </summary>
    Public Function GetDebTimeAutomatique(ByVal min As Double, ByVal pas As TimeSpan, ByVal tPas As TypePasTime) As TimeSpan
        Dim d1 As DateTime = DateTime.FromOADate(min)
        Return New TimeSpan(pas.Ticks * Math.Round((24 * 60 * 60 * (10 ^ 7) * min) / pas.Ticks))
    End Function
    ''' <summary>
    ''' Reduces d to its leading digits (d divided by its order of magnitude, rounded) and divides
    ''' that by n. A result below 1 is rounded to one decimal, or to two below 0.1; any other result
    ''' is rounded to a whole number. Callers multiply back by GetFacteurDigit(d). Examples: d = 20,
    ''' n = 6 gives 2 / 6 = 0.33, rounded to 0.3; d = 75, n = 4 gives 8 / 4 = 2.
    ''' </summary>
    Public Function GetPasAutomatique(ByVal d As Double, ByVal n As Integer) As Double
        Dim facteur As Double = GetFacteurDigit(d)
        Dim tmp As Double = Math.Round(d / facteur)
        Dim result As Double = tmp / n
        If tmp > 0 Then
            If result < 1 Then
                If result * 10 < 1 Then
                    result = Math.Round(result, 2)
                Else
                    result = Math.Round(result, 1)
                End If
            Else
                result = Math.Round(result)
            End If
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the power of ten of d's leading digit. For 0.03 it counts how many times d must be
    ''' multiplied by 10 to reach 1, which gives 0.01; for 250 it takes the three digits of the
    ''' rounded value, which gives 100. Zero returns 1.
    ''' </summary>
    Public Function GetFacteurDigit(ByVal d As Double) As Double
        If d = 0 Then
            Return 1
        End If
        ' Math.Round uses banker's rounding, so 0.5 rounds to 0 and takes the fractional branch,
        ' giving 0.1. A value outside the Integer range throws on this conversion.
        Dim i As Integer = Math.Round(d)
        If i = 0 Then
            Dim somme As Integer = 0
            Dim nb As Double = d
            While Math.Abs(nb) < 1
                somme += 1
                nb = nb * 10
            End While
            Return 10 ^ (-somme)
        Else
            Dim leng As Integer
            Dim s As String = i.ToString
            leng = s.Length
            Return 10 ^ (leng - 1)
        End If

    End Function
    ''' <summary>
    ''' Converts a real X to pixels from the left edge of the plotting area. With Unité.X = 40 and
    ''' Min.X = -10, X = 0 maps to 400.
    ''' </summary>
    Public Function CoordX(ByRef V As Single) As Single
        CoordX = Unité.X * (V - Min.X)
    End Function
    ''' <summary>
    ''' Pixels grow downward, so Y is measured from Max.Y. With Unité.Y = 30 and Max.Y = 10, Y = 0
    ''' maps to 300.
    ''' </summary>
    Public Function CoordY(ByRef V As Single) As Single
        CoordY = Unité.Y * (Max.Y - V)
    End Function
    ''' <summary>
    ''' Turns a pixel back into a real X, first subtracting the left margin when HasMarge is set.
    ''' Example without margins: 400 gives -10 + 400 / 40 = 0.
    ''' </summary>
    Public Function CoordInvX(ByRef V As Single) As Single
        Dim XM As Double = 0
        If HasMarge Then
            XM = MargeGaucheDroite.X
        End If
        CoordInvX = Min.X + ((V - XM) / Unité.X)
    End Function
    ''' <summary>
    ''' Turns a pixel back into a real Y, subtracting MargeHautBas.Y first when HasMarge is set.
    ''' Example without margins: 300 gives 10 - 300 / 30 = 0.
    ''' </summary>
    Public Function CoordInvY(ByRef V As Single) As Single
        Dim YM As Double = 0
        If HasMarge Then
            YM = MargeHautBas.Y
        End If
        CoordInvY = Max.Y - ((V - YM) / Unité.Y)
    End Function
    ''' <summary>
    ''' Handler for mItems.DrawItem, wired in New, which rebuilds the tree from the items as they
    ''' are drawn.
    ''' </summary>
    Public Sub onDrawItem(ByVal It As IGraphItem)
        AddGraphElement(It)
    End Sub
    ''' <summary>
    ''' Hands the root node to the control so it can rebuild its tree view; it does nothing without
    ''' a control or a root.
    ''' </summary>
    Friend Sub ReInitTree()
        If mGR Is Nothing Then Exit Sub
        If mGraphNode Is Nothing Then Exit Sub
        mGR.ReInitTree(mGraphNode)
    End Sub

    ''' <summary>
    ''' Finds a direct child whose full path ends with Text, ignoring case. An exception raised on
    ''' one child is swallowed, and the search moves on to the next.
    ''' </summary>
    Public Function NodeExist(ByVal N As TreeNode, ByVal Text As String) As MyGraphTreenode
        For Each tmp As MyGraphTreenode In N.Nodes
            Try
                If tmp.FullPath.ToUpper.EndsWith(Text.ToUpper) Then
                    Return tmp
                End If
            Catch ex As Exception

            End Try
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches on type and group rather than on reference, so any item of a group finds that
    ''' group's node.
    ''' </summary>
    Public Function NodeExist(ByVal N As TreeNode, ByVal It As IGraphItem) As MyGraphTreenode
        For Each tmp As MyGraphTreenode In N.Nodes
            If It.Type = tmp.GR_Object.Type And It.Groupe = tmp.GR_Object.Groupe Then
                Return tmp
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps a two-level tree under the root: one node per type, each holding one node per type and
    ''' group. Example: a Barre in group 2 creates or reuses the "Barre" node, then adds "Barre 2"
    ''' under it unless that group already has a node. Each call ends with the control rebuilding
    ''' its view.
    ''' </summary>
    Public Sub AddGraphElement(ByVal It As IGraphItem)
        If mGR Is Nothing Then Exit Sub
        If mGraphNode Is Nothing Then Exit Sub
        Dim GraphTreeType As MyGraphTreenode = NodeExist(mGraphNode, It.Type.ToString)
        Dim GraphTreeObj As MyGraphTreenode
        If GraphTreeType IsNot Nothing Then
            GraphTreeObj = NodeExist(GraphTreeType, It)
            If GraphTreeObj Is Nothing Then
                GraphTreeObj = New MyGraphTreenode(It.Type.ToString & " " & It.Groupe.ToString, Me, It, GraphTreeType)
                GraphTreeType.Nodes.Add(GraphTreeObj)
            End If
        Else
            GraphTreeType = New MyGraphTreenode(It.Type, Me, mGraphNode)
            mGraphNode.Nodes.Add(GraphTreeType)
            GraphTreeObj = New MyGraphTreenode(It.Type.ToString & " " & It.Groupe.ToString, Me, It, GraphTreeType)
            GraphTreeType.Nodes.Add(GraphTreeObj)
        End If
        ReInitTree()
    End Sub
    ''' <summary>
    ''' Checks the series from the last item back. It returns True when any series' legend contains
    ''' the point, and otherwise the function's default False.
    ''' </summary>
    Public Function IsOnLegende(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Int16 = mItems.Count - 1 To 0 Step -1
            Dim Item As MyGraphItemFactory = mItems.Item(i)
            If TypeOf (Item) Is MyGraphItemSerie Then
                Dim Obj As MyGraphItemSerie = CType(Item, MyGraphItemSerie)
                If Obj.mLegend.IsOnLegende(x, y) Then
                    Return True
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Same search as IsOnLegende, but it selects the first series hit and notifies the control,
    ''' returning Nothing on a miss. The control is called without a check, so a hit needs an
    ''' attached control.
    ''' </summary>
    Public Function GetLegendeObject(ByVal x As Integer, ByVal y As Integer) As MyGraphItemSerie
        For i As Int16 = mItems.Count - 1 To 0 Step -1
            Dim Item As MyGraphItemFactory = mItems.Item(i)
            If TypeOf (Item) Is MyGraphItemSerie Then
                Dim Obj As MyGraphItemSerie = CType(Item, MyGraphItemSerie)
                If Obj.mLegend.IsOnLegende(x, y) Then
                    mSelectedObj = Item
                    mGR.onSelectGraphItem(mSelectedObj)
                    Return Obj
                End If
            End If
        Next
    End Function
    ' Objet sélectionné
    Public Property SelectedObject() As MyGraphItemFactory
        Get
            Return mSelectedObj
        End Get
        Set(ByVal Value As MyGraphItemFactory)
            mSelectedObj = Value
            ' The value is stored even without a control; only the notice to the control is
            ' skipped.
            If mGR Is Nothing Then
                Exit Property
            End If
            mGR.onSelectGraphItem(mSelectedObj)
        End Set
    End Property

    ' Sélection d'un objet par les coordonnées
    Public Sub SelectObj(ByVal x As Integer, ByVal y As Integer)
        ' Without a control, the selection is left unchanged.
        If mGR Is Nothing Then
            Exit Sub
        End If
        Dim Z As Int16
        ' Walks from the last item to the first, so among overlapping items the one added later
        ' wins. A miss clears the selection and still notifies the control.
        For Z = mItems.Count - 1 To 0 Step -1
            Dim Item As MyGraphItemFactory = mItems(Z)
            If Item.IsOnObject(x, y) Then
                mSelectedObj = Item
                mGR.onSelectGraphItem(mSelectedObj)
                Exit Sub
            End If
        Next Z
        mSelectedObj = Nothing
        mGR.onSelectGraphItem(mSelectedObj)
    End Sub

    ' Fonctions "outils" relevant du graphique
    Public Function GetObject(ByVal x As Integer, ByVal y As Integer) As MyGraphItemFactory
        ' Same hit test as SelectObj, but the selection is left alone. Without a control it
        ' returns Nothing.
        If mGR Is Nothing Then
            Return Nothing
        End If
        Dim Z As Int16
        For Z = mItems.Count - 1 To 0 Step -1
            Dim Item As MyGraphItemFactory = mItems(Z)
            If Item.IsOnObject(x, y) Then
                Return Item
            End If
        Next Z
        Return Nothing
    End Function

    ' Sélection d'un objet par son nom
    Public Sub SelectObj(ByVal Nom As String)
        If mGR Is Nothing Then
            Exit Sub
        End If
        ' The name must match exactly, and the first match wins. With no match the previous
        ' selection stays, and the control is notified anyway.
        Dim Obj As MyGraphItemFactory
        For Each Obj In mItems
            If Obj.Name = Nom Then
                mSelectedObj = Obj
                Exit For
            End If
        Next Obj
        mGR.onSelectGraphItem(mSelectedObj)
    End Sub
    ' Sélection d'un objet par son noeud
    Public Sub SelectObj(ByVal N As MyGraphTreenode)
        If mGR Is Nothing Then
            Exit Sub
        End If
        ' A node without GR_Object, such as a type node, leaves the current selection in place.
        If N.GR_Object IsNot Nothing Then
            mSelectedObj = N.GR_Object
        End If
        mGR.onSelectGraphItem(mSelectedObj)
    End Sub
    '
    ' Removes an object from the list
    Public Sub Remove(ByVal Ob As MyGraphItemFactory)
        ' Compares by reference and removes only the first occurrence. An object that is not in
        ' the list is ignored.
        Dim Z As Int16
        For Z = 0 To mItems.Count - 1
            If Ob Is mItems.Item(Z) Then
                mItems.Remove(Z)
                Exit Sub
            End If
        Next Z
    End Sub
    ' Suprression d'une série
    Sub onRemovedItem(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        ' Layers belong to a group rather than to one item, so they are dropped only when the last
        ' item of that type and group is gone.
        If Not mItems.GroupeExiste(T, Groupe) Then
            Dim cle As String = T.ToString & " " & Groupe.ToString
            Dim cle2 As String = "Legende " & T.ToString & " " & Groupe.ToString
            ListeBMP.Remove(cle)
            ListeBMP.Remove(cle2)
        End If
    End Sub
    Public Function GetCoordFromPetitGraph(ByVal x As Single, ByVal y As Single) As PointF
        Dim p As PointF
        Dim Xd, Yd As Single
        If mGR IsNot Nothing Then
            ' Scales a point on the control to the BMP_WIDTH by BMP_HEIGHT drawing, then makes it
            ' relative to the plotting area before converting it to real values. Example: a
            ' drawing 800 wide, a control 400 wide and x = 100 give 200 - mRectCentre.X. Without a
            ' control, x and y act as fractions of the drawing size.
            Xd = (x * Me.BMP_WIDTH / mGR.P.Width) - Me.mRectCentre.X
            Yd = (y * Me.BMP_HEIGHT / mGR.P.Height) - Me.mRectCentre.Y
        Else
            Xd = (x * Me.BMP_WIDTH) - Me.mRectCentre.X
            Yd = (y * Me.BMP_HEIGHT) - Me.mRectCentre.Y
        End If
        p = New PointF(CoordInvX(Xd), CoordInvY(Yd))
        Return p
    End Function
    ' Coller des objets 
    Sub CollerLesObjets(ByVal mObjCopie As MyGraphItems)
        ' A Nothing list does nothing. The items are added as the list holds them, and the lock
        ' keeps the whole paste to the single snapshot taken after the redraw.
        If mObjCopie Is Nothing Then
            Exit Sub
        End If
        mLockSnapShot = True
        Dim tmpObj As MyGraphItemFactory
        For Each tmpObj In mObjCopie
            mItems.Add(tmpObj)
        Next
        mLockSnapShot = False
        If mGR IsNot Nothing Then
            mGR.onSelectGraphItem(Nothing)
        End If
        ' Clearing the selection through the property notifies the control a second time.
        SelectedObject = Nothing
        ReDraw()
        If mGR IsNot Nothing Then
            mGR.P.Invalidate()
        End If
        SaveSnapshot()
    End Sub
    'supprimer des objets 
    Sub SupprimerLesObjets()
        If mSelectedObj IsNot Nothing Then
            mLockSnapShot = True
            Dim Obj As MyGraphItemFactory
            Dim z As Int16
            Dim ObjCopie As MyGraphItemFactory = mSelectedObj.Clone
            ' Removes every item that shares the selection's type and group. The walk goes
            ' backwards, so a removal does not shift the items still to be visited.
            For z = mItems.Count - 1 To 0 Step -1
                Obj = mItems.Item(z)
                If Obj.Groupe = ObjCopie.Groupe And Obj.Type = ObjCopie.Type Then
                    Remove(Obj)
                End If
            Next
            mLockSnapShot = False
            If mGR IsNot Nothing Then
                mGR.onSelectGraphItem(Nothing)
            End If
            SelectedObject = Nothing
            ReDraw()
            If mGR IsNot Nothing Then
                mGR.P.Invalidate()
            End If
            SaveSnapshot()
        End If
    End Sub
    '
    ' UnDo methods
    '
    Public Sub SaveSnapshot()
        If mLockSnapShot Then Exit Sub
        ' Trims the stack to m_CurrentSnapshot entries (the one shown is Item(m_CurrentSnapshot),
        ' 1-based) by removing at the current index, discarding the redo branch before the new
        ' state is appended.
        Do While (m_CurrentSnapshot < m_UndoStack.Count)
            m_UndoStack.Remove(m_CurrentSnapshot)
        Loop
        ' Example: with 5 snapshots after two undos (current 3), two removals leave 3, the new
        ' snapshot makes 4, and it becomes current.
        Dim sFic As MyUndoFile = Serialization
        m_UndoStack.Add(sFic)
        ' Past 30 entries, the oldest snapshots are removed first.
        Do While m_UndoStack.Count > 30
            m_UndoStack.Remove(0)
        Loop
        m_CurrentSnapshot = m_UndoStack.Count
        EnableUndo()
    End Sub

    ' Ensures that the Undo and Redo buttons are enabled properly.
    Private Sub EnableUndo()
        ' Undo is available while a snapshot stands before the one shown, redo while the index is
        ' below the stack count.
        mUndoEnabled = (m_CurrentSnapshot > 1)
        mRedoEnabled = (m_CurrentSnapshot < m_UndoStack.Count)
    End Sub
    ''' <summary>
    ''' Steps back one snapshot and reloads the graph from it. The stack itself is unchanged, so
    ''' Redo can step forward again until the next SaveSnapshot cuts off that branch. The final
    ''' invalidate needs an attached control.
    ''' </summary>
    Friend Sub Undo()
        If (m_CurrentSnapshot < 2) Then Exit Sub

        m_CurrentSnapshot = m_CurrentSnapshot - 1
        Dim sFic As MyUndoFile = m_UndoStack.Item(m_CurrentSnapshot)
        Serialization = sFic
        EnableUndo()
        ReDraw()
        mGR.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Steps forward one snapshot when one lies beyond the shown one, reloading the graph from it
    ''' the same way Undo does.
    ''' </summary>
    Friend Sub Redo()
        If (m_CurrentSnapshot >= m_UndoStack.Count) Then Exit Sub
        m_CurrentSnapshot += 1
        Serialization = m_UndoStack.Item(m_CurrentSnapshot)
        EnableUndo()
        ReDraw()
        mGR.P.Invalidate()
    End Sub
    Public Sub Dispose() Implements System.IDisposable.Dispose
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Builds a new graph with this graph's range, margins and scale, sized to the control when one
    ''' is attached. The layer list is cloned and its events are rewired to the copy, because the
    ''' handlers New set on the copy belong to the list being replaced.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim tmpClone As New MyGraph()
        If mGR IsNot Nothing Then
            tmpClone.BMP_WIDTH = mGR.P.Width
            tmpClone.BMP_HEIGHT = mGR.P.Height
        Else
            tmpClone.BMP_WIDTH = BMP_WIDTH
            tmpClone.BMP_HEIGHT = BMP_HEIGHT
        End If
        tmpClone.Unité = Unité
        tmpClone.Centre = Centre
        tmpClone.Min = Min
        tmpClone.Max = Max
        tmpClone.HasMarge = HasMarge
        tmpClone.MargeHautBas = MargeHautBas
        tmpClone.MargeGaucheDroite = MargeGaucheDroite
        tmpClone.mRapportImpression = mRapportImpression
        If ListeBMP IsNot Nothing Then
            tmpClone.ListeBMP = CType(ListeBMP.Clone, MyBMPCalques)
            AddHandler tmpClone.ListeBMP.AddCalque, AddressOf tmpClone.ChangeCalque
            AddHandler tmpClone.ListeBMP.RemoveCalque, AddressOf tmpClone.ChangeCalque
        Else
            tmpClone.InitialiseCalques()
        End If
        ' Drops the frame New made, so the cloned frame takes its place. The copy has no control,
        ' so the final InitMinMax lays it out at the copied size.
        tmpClone.mItems.Clear()
        Dim tmpItem As MyGraphItemFactory
        For Each tmpItem In mItems
            tmpClone.mItems.Add(CType(tmpItem.Clone, MyGraphItemFactory))
        Next
        tmpClone.InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
        Return tmpClone
    End Function

    ''' <summary>
    ''' Merges the content items of Gr, leaving out its frame, axes and title so that this graph
    ''' keeps its own. The items are passed to mItems as they are, not cloned as
    ''' AddAllObjectsFromGraph does.
    ''' </summary>
    Public Sub AddObjectsFromGraph(ByVal Gr As MyGraph)
        Dim tmpItem As MyGraphItemFactory
        For Each tmpItem In Gr.mItems
            If Not (tmpItem.Type = IGraphItem.TypeItem.Cadre) And
            (tmpItem.Type <> IGraphItem.TypeItem.Abscisse) And
            (tmpItem.Type <> IGraphItem.TypeItem.Ordonnee) And
            (tmpItem.Type <> IGraphItem.TypeItem.Titre) Then
                mItems.Add(tmpItem)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces this graph's content with Gr's. The range and margins are copied and every item
    ''' except the frame is cloned in. The existing frame keeps its identity but takes Gr's frame
    ''' properties and this graph as its parent. Layer order and visibility are then copied through
    ''' SetBMPCalques, and the layout is recomputed.
    ''' </summary>
    Public Sub AddAllObjectsFromGraph(ByVal Gr As MyGraph)
        Clear()
        Min = Gr.Min
        Max = Gr.Max
        HasMarge = Gr.HasMarge
        MargeGaucheDroite = Gr.MargeGaucheDroite
        MargeHautBas = Gr.MargeHautBas

        Dim tmpItem As MyGraphItemFactory
        For Each tmpItem In Gr.mItems
            If tmpItem.Type <> IGraphItem.TypeItem.Cadre Then
                mItems.Add(CType(tmpItem.Clone, MyGraphItemFactory))
            Else
                Dim myObj As MyCadre = CType(mItems.GetGraphItem(IGraphItem.TypeItem.Cadre), MyCadre)
                myObj.GetProprietesFrom(tmpItem)
                myObj.oParent = Me
            End If
        Next
        ' Builds the visibility list in Gr's draw order, in parallel with OrderDraw, as
        ' SetBMPCalques expects.
        Dim b As New MyBooleanArray
        Dim c As MyBMPCalque
        For i As Int32 = 0 To Gr.ListeBMP.OrderDraw.Count - 1
            c = Gr.ListeBMP.Item(Gr.ListeBMP.OrderDraw.Item(i))
            b.Add(c.IsVisible)
        Next
        SetBMPCalques(Gr.ListeBMP.OrderDraw, b)

        InitMinMax(Min.X, Min.Y, Max.X, Max.Y)
    End Sub

    ''' <summary>
    ''' Constructeur par appel d'un objet sérialise
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Me.New() runs first, so every NonSerialized field, the frame and the layers exist before
        ' MySerialiseur writes the saved fields into this instance.
        Me.New()
        Dim Obj As Object = Me
        MySerialiseur.SetValues(Obj, info, GetType(MyGraph), False, False)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Uses the same type and flags as the serialization constructor.
        MySerialiseur.GetValues(Me, info, GetType(MyGraph), False, False)
    End Sub

    ' Sauvegarde 
    Public Sub SaveAs(ByVal Path As String)
        ' An empty path saves nothing. Otherwise the path goes through RenvoiFichier with the .mmg
        ' extension and is written with its data.
        If Path = "" Then
            Return
        End If
        Path = RenvoiFichier(Path, ".mmg", False)
        SaveXML(Path, True)
    End Sub
    Public Sub SaveXML(ByVal Path As String, ByVal WithData As Boolean)
        Path = Selrazo.Config.RenvoiFichier(Path, ".mmg", False)
        ' FileMode.Create replaces any existing file. StreamWriter writes UTF-8 by default, the
        ' encoding named in the header.
        Dim Strm As New System.IO.FileStream(Path, IO.FileMode.Create)
        Dim Str As New System.IO.StreamWriter(Strm)
        Str.Write(GetXML(True, 0, WithData))
        Str.Close()
        Strm.Close()
        ' Fichier is updated only once the write has finished.
        Fichier = Path
    End Sub

    ' Chargement 
    Public Sub SetXML(ByVal xPathDoc As XPath.XPathDocument, ByVal Root As String, ByVal WithData As Boolean)
        Dim xPathNav As XPath.XPathNavigator = xPathDoc.CreateNavigator()
        Dim xPathIterator As XPath.XPathNodeIterator
        ' Root is put in front of the path, so an empty Root selects a document element named
        ' Graph. Each matching Graph element is read into this same graph in turn.
        xPathIterator = xPathNav.Select(Root & "/Graph")
        While xPathIterator.MoveNext
            SetXML(xPathIterator, WithData)
        End While
    End Sub
    ''' <summary>
    ''' Writes the range, then one Item element per layer in draw order, skipping legend layers
    ''' because their item is already written under its own layer. niveau sets the indentation in
    ''' tabs, and IsHeader adds the XML declaration. SetXML reads this layout back.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim str As New System.Text.StringBuilder
        Dim Tabs As String = ""
        For j As Integer = 1 To niveau
            Tabs += vbTab
        Next
        Dim tabsPlus As String = Tabs & vbTab
        If IsHeader Then
            str.Append("<?xml version='1.0' encoding='UTF-8'?>")
            str.Append(vbCrLf)
            str.Append(vbCrLf)
        End If
        MyXML.SetBaliseOuvre(str, niveau, "Graph")
        MyXML.SetBalise(str, niveau + 1, "MinX", Min.X.ToString)
        MyXML.SetBalise(str, niveau + 1, "MaxX", Max.X.ToString)
        MyXML.SetBalise(str, niveau + 1, "MinY", Min.Y.ToString)
        MyXML.SetBalise(str, niveau + 1, "MaxY", Max.Y.ToString)
        Dim i As Integer

        Dim c As MyBMPCalque
        Dim tmpItem As MyGraphItemFactory
        Dim tmpCadre As MyCadre
        For i = 0 To ListeBMP.Count - 1
            ' OrderDraw is indexed up to ListeBMP.Count, so it must name every layer.
            c = ListeBMP.Item(ListeBMP.OrderDraw.Item(i))
            If Not c.Nom.ToUpper.StartsWith("LEGENDE") Then
                tmpItem = c.oB
                str.Append(tabsPlus & "<Item Type=" & Chr(34) & c.oB.Type.ToString & Chr(34) & ">" & vbCrLf)
                Try
                    If tmpItem.Type = IGraphItem.TypeItem.Cadre Then
                        tmpCadre = CType(tmpItem, MyCadre)
                        ' Named items are written in their named form through GetXMLNamed, other
                        ' items as full XML. The frame's IsNamed takes this graph as its argument.
                        If tmpCadre.IsNamed(Me) Then
                            str.Append((tmpItem.GetXMLNamed(niveau + 2, WithData)))
                        Else
                            str.Append((tmpItem.GetXML(False, niveau + 2, WithData)))
                        End If
                    Else
                        If tmpItem.IsNamed Then
                            str.Append((tmpItem.GetXMLNamed(niveau + 2, WithData)))
                        Else
                            str.Append((tmpItem.GetXML(False, niveau + 2, WithData)))
                        End If
                    End If
                Catch ex As Exception

                End Try
                ' A failure while one item is written is swallowed, leaving that Item element
                ' empty and the rest of the output intact.
                MyXML.SetBaliseFerme(str, niveau + 1, "Item")
            End If
        Next
        MyXML.SetBaliseFerme(str, niveau, "Graph")
        Return str.ToString
    End Function
    ''' <summary>
    ''' Loads an XML graph file into a new graph and gives it the requested size, and IsRedraw draws
    ''' it at once. A missing file shows a message and returns Nothing; a read failure returns
    ''' Nothing without a message.
    ''' </summary>
    Public Shared Function OpenXML(ByVal Path As String, ByVal Width As Integer, ByVal Height As Integer, ByVal IsRedraw As Boolean) As MyGraph
        If File.Exists(Path) Then
            Dim Strm As New FileStream(Path, FileMode.Open, FileAccess.Read)
            Dim tmpGraph As New MyGraph
            Try
                Dim settings As New XmlReaderSettings()
                ' DTDs are ignored and no resolver is set, so no external resource is fetched
                ' while the file is read.
                settings.DtdProcessing = DtdProcessing.Ignore
                settings.XmlResolver = Nothing
                Dim xPathDoc As New System.Xml.XPath.XPathDocument(XmlReader.Create(Strm, settings))
                tmpGraph.SetXML(xPathDoc, "", True)
            Catch ex As Exception
                Strm.Close()
                Return Nothing
            End Try
            Strm.Close()
            If tmpGraph IsNot Nothing Then
                tmpGraph.Fichier = Path
                tmpGraph.BMP_WIDTH = Width
                tmpGraph.BMP_HEIGHT = Height
                If IsRedraw Then tmpGraph.ReDraw()
                Return tmpGraph
            Else
                MsgBox("Le fichier " & Path & " n'est pas un graphique Cynorel valide.", MsgBoxStyle.Information, "Attention")
            End If
        Else
            MsgBox("Le fichier " & Path & " n'existe pas.", MsgBoxStyle.Information, "Attention")
        End If
        Return Nothing
    End Function
    ' Constructeur à partir d'un fichier "*.MMG"
    Public Shared Function Open(ByVal Path As String, ByVal Width As Integer, ByVal Height As Integer, ByVal IsRedraw As Boolean) As MyGraph
        If File.Exists(Path) Then
            Return OpenXML(Path, Width, Height, IsRedraw)
        ElseIf File.Exists(Path) Then
            Dim tmpMMG As New MyMMG
            tmpMMG.Lance(Path)
            If tmpMMG.Graph IsNot Nothing Then
                tmpMMG.Graph.Fichier = Path
                tmpMMG.Graph.BMP_WIDTH = Width
                tmpMMG.Graph.BMP_HEIGHT = Height
                If IsRedraw Then tmpMMG.Graph.ReDraw()
                Return tmpMMG.Graph
            Else
                MsgBox("Le fichier " & Path & " n'est pas un graphique Cynorel valide.", MsgBoxStyle.Information, "Attention")
            End If
        Else
            MsgBox("Le fichier " & Path & " n'existe pas.", MsgBoxStyle.Information, "Attention")
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Factory that gives an empty item for each type; only the frame is built bound to G. A type
    ''' not listed returns Nothing.
    ''' </summary>
    Friend Shared Function GetItem(ByVal G As MyGraph, ByVal TItem As IGraphItem.TypeItem) As IGraphItem
        Select Case TItem
            Case IGraphItem.TypeItem.Abscisse
                Return New MyAbscisse
            Case IGraphItem.TypeItem.Barre
                Return New MyBarre
            Case IGraphItem.TypeItem.Cadre
                Return New MyCadre(G)
            Case IGraphItem.TypeItem.Cercle
                Return New MyCercle
            Case IGraphItem.TypeItem.GradX
                Return New MyGradX
            Case IGraphItem.TypeItem.GradY
                Return New MyGradY
            Case IGraphItem.TypeItem.Label
                Return New MyLabel
            Case IGraphItem.TypeItem.LabelAbscisse
                Return New MyLabelAbscisse
            Case IGraphItem.TypeItem.LabelOrdonnee
                Return New MyLabelOrdonnee
            Case IGraphItem.TypeItem.Titre
                Return New MyLabelTitre
            Case IGraphItem.TypeItem.Ligne
                Return New MyLigne
            Case IGraphItem.TypeItem.Ordonnee
                Return New MyOrdonnee
            Case IGraphItem.TypeItem.Point
                Return New MyPoint
            Case IGraphItem.TypeItem.Slice
                Return New MySlice
            Case IGraphItem.TypeItem.Spline
                Return New MySpline
            Case IGraphItem.TypeItem.Radar
                Return New MyRadar
            Case IGraphItem.TypeItem.Pie
                Return New MyPie
        End Select
    End Function

    ''' <summary>
    ''' Child element name inside Item for each type. Paired types share one name: Abscisse and
    ''' Ordonnee give "Axe", GradX and GradY "Graduation", LabelAbscisse and LabelOrdonnee
    ''' "LabelAxe", and Pie uses "Slice" like Slice. A type not listed returns Nothing.
    ''' </summary>
    Friend Shared Function GetBalise(ByVal TItem As IGraphItem.TypeItem) As String
        Select Case TItem
            Case IGraphItem.TypeItem.Abscisse
                Return "Axe"
            Case IGraphItem.TypeItem.Ordonnee
                Return "Axe"
            Case IGraphItem.TypeItem.Barre
                Return "Barre"
            Case IGraphItem.TypeItem.Cadre
                Return "Cadre"
            Case IGraphItem.TypeItem.Cercle
                Return "Cercle"
            Case IGraphItem.TypeItem.GradX
                Return "Graduation"
            Case IGraphItem.TypeItem.GradY
                Return "Graduation"
            Case IGraphItem.TypeItem.Label
                Return "Label"
            Case IGraphItem.TypeItem.LabelAbscisse
                Return "LabelAxe"
            Case IGraphItem.TypeItem.LabelOrdonnee
                Return "LabelAxe"
            Case IGraphItem.TypeItem.Titre
                Return "Titre"
            Case IGraphItem.TypeItem.Ligne
                Return "Ligne"
            Case IGraphItem.TypeItem.Point
                Return "Point"
            Case IGraphItem.TypeItem.Slice
                Return "Slice"
            Case IGraphItem.TypeItem.Spline
                Return "Spline"
            Case IGraphItem.TypeItem.Radar
                Return "Radar"
            Case IGraphItem.TypeItem.Pie
                Return "Slice"
        End Select
    End Function

    Protected Sub OnDataSourceChanged(ByVal Sender As MyGraphItemSerie)
        RaiseEvent DataSourceChanged(Me, Sender)
    End Sub
End Class
