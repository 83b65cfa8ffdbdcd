' Defines the GPS map user control, which implements ICarteControl around a MyCarteGPS held in
' mCarte and shown inside the docked MyPBox P. Construction runs in a fixed order: the designer
' layout creates the image lists, the hidden IsAjuste button and P, then the symbol button band is
' created, then the toolbars are initialised. Much of the selection, drag and display state sits
' in Public or Friend fields, so it can be changed directly as well as through the interface
' properties, which mostly store and return those fields. Dispose releases the designer container,
' then the map, then the licence, calling onFinProgress after the map is gone.
Imports Selrazo.Carte.Couches.Termes
Imports Selrazo.Carte.Couches.Media
Imports Selrazo.Carte.Couches.Geo
Imports Selrazo.Utilities
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Encarts
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Localites
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Formes.Divers
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Formes.Dessin.Rasters
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Calques
Imports Selrazo.Carte.Formes.Divers.Dimensions
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Carte.Formes.Zoom
Imports Selrazo.Carte.Formes.Transformations
Imports Selrazo.Carte.Formes.Transformations.Geo

Namespace Couches.Traces

    <Serializable(), _
    ToolboxBitmap(GetType(CartesControl), "Carte.ico"), _
    System.ComponentModel.LicenseProviderAttribute(GetType(MyLicenceGPSProvider))> _
    Partial Public Class GPSControl
        Inherits System.Windows.Forms.UserControl
        Implements ICarteControl

#Region "CopyFunction"
        ''' <summary>
        ''' These events carry no Implements clause, so handlers can reach them only through a
        ''' GPSControl reference, not through ICarteControl.
        ''' </summary>
        Public Event AffichePanel As AffichePanelEventHandler
        Public Event AffichePanelProgresse As AffichePanelProgresseEventHandler
        Public Event InitProgresse As InitProgresseEventHandler
        Public Event IncrementeProgresse As IncrementeProgresseEventHandler
        Public Event Compile As CompileEventHandler
        Public Event InfoLog As InfoLogEventHandler
        Public Event Close As CloseEventHandler
        Public Event CopieFicSansDecomp As CopieFicSansDecompEventHandler
        Public Event SaveMIC As SaveMICEventHandler
        ''' <summary>
        ''' Being Friend, the field can be written by code in the same assembly without going
        ''' through AppliForm.
        ''' </summary>
        Friend mAppliForm As Object
        ''' <summary>
        ''' Typed as Object, so the setter keeps whatever reference it is given and raises nothing.
        ''' </summary>
        Public Property AppliForm() As Object Implements ICarteControl.AppliForm
            Get
                Return mAppliForm
            End Get
            Set(ByVal value As Object)
                mAppliForm = value
            End Set
        End Property
        Public Event ZoomChanged As ZoomChangedEventHandler
        ''' <summary>
        ''' MainMoved, ProjectionChanged and TraceActiveChanged belong to ICarteControl. Of the
        ''' three, only TraceActiveChanged is raised in this file, by the SelectedTrace setter.
        ''' </summary>
        Public Event MainMoved As ICarteControl.MainMovedEventHandler Implements ICarteControl.MainMoved
        Public Event ProjectionChanged As ICarteControl.ProjectionChangedEventHandler Implements ICarteControl.ProjectionChanged
        Public Event TraceActiveChanged As ICarteControl.TraceActiveChangedEventHandler Implements ICarteControl.TraceActiveChanged
        Public Event CalqueVisibleChanged As CalqueVisibleChangedEventHandler
        Public Event BeforeFocused As BeforeFocusedEventHandler
        Public Event AfterFocused As AfterFocusedEventHandler
        Public Event FinProgress As FinProgressEventHandler
        Public Event DemarreDessin As DemarreDessinEventHandler
        ''' <summary>
        ''' The companion panels are held here. The ProjectionsControl and CalquesControl properties
        ''' below only store and return these fields, so assigning one does not dock, show or wire
        ''' it.
        ''' </summary>
        Friend mCalquesControl As CalqueControl
        Friend WithEvents mPanelCalque As MyDockFormPanelNew
        Friend mProjectionsControl As ProjectionsControl
        Friend mZoomControl As ZoomControl
        Friend SplitterCalque As MySplitterHorizontal
        Private DRasters As DessinRasters
        Private CURHand As System.Windows.Forms.Cursor
        Private CURHandGrip As System.Windows.Forms.Cursor
        Private CURZoomPlus As System.Windows.Forms.Cursor
        Private CURZoomMoins As System.Windows.Forms.Cursor
#End Region
        ''' <summary>
        ''' The same value is reachable through this Public field and through the Mode property, and
        ''' neither route raises an event.
        ''' </summary>
        Public mMode As Fonctions.ModificationMode = Fonctions.ModificationMode.Normal
        ''' <summary>
        ''' IsLoad and IsDrawOnSurvol start True; the other flags in this group start False.
        ''' </summary>
        Private IsPucesFlottantes As Boolean = False
        Private oldAncrage As AncreEnum = AncreEnum.Flottant
        Private NewAncrage As AncreEnum = AncreEnum.Flottant
        Private oLic As System.ComponentModel.License = Nothing
        Private IsModule As Boolean = False
        Private IsControlPressed As Boolean = False
        Private IsLoad As Boolean = True
        Private IsDCHandled As Boolean = False
        Friend IsCCHandled As Boolean = False
        Private IsDrawOnSurvol As Boolean = True
        ''' <summary>
        ''' mIsLockProgress is also exposed as IsLockProgress, so writing either one changes the
        ''' same value.
        ''' </summary>
        Public mIsLockProgress As Boolean = False
        Public mIsLockZoom As Boolean = False
        ''' <summary>
        ''' The control treats the map as its own: Dispose disposes whatever object this field
        ''' holds, so a map shared with another control would be disposed as well.
        ''' </summary>
        Public mCarte As MyCarteGPS
        ''' <summary>
        ''' Assigning this Public field directly skips the TraceActiveChanged event that the
        ''' SelectedTrace setter raises.
        ''' </summary>
        Public mSelectedTrace As MyTraceGPS
        Public onMark As MyAnnotation
        ''' <summary>
        ''' Starts as an empty MyEncart rather than Nothing, while mSelTableau below starts as
        ''' Nothing.
        ''' </summary>
        Friend mSelEncart As MyEncart = New MyEncart
        Friend mSelTableau As Utilities.Tableaux.MyTableau
        Public onTitre As MyTitre2
        Public onEchelle As MyEchelle
        Public onArrayIDBeforeDoubleClick As New MyRowIDArray
        Public onInfosGPS As MyTraceInfo
        Public onGraphGPS As MyTraceGraph
        Friend mSelPoints As New MyTriPointArray
        Friend mSelPoint As PointF
        Friend mPoint As Point
        Friend mPointDock As Point
        Private mTranslateItems As Point
        ''' <summary>
        ''' Starts as Nothing, unlike mSelPoints, until DistancePts is set.
        ''' </summary>
        Friend mDistancePts As MyTriPointArray
        Private mRectIsOn As Rectangle = New Rectangle
        Friend mTempRectSelection As RectangleF = New RectangleF
        ''' <summary>
        ''' The layer collection is created with the control, so it is never Nothing after
        ''' construction unless reassigned.
        ''' </summary>
        Public TCalque As Calques = New Calques
        Private TCalqueVisible As Boolean
        Private IsAlreadyHide As Boolean = False
        ''' <summary>
        ''' WithEvents means any Handles handlers for the band follow whatever object is assigned
        ''' here; New assigns it once.
        ''' </summary>
        Public WithEvents mSymbolesButtonBandXml As MySymboleButtonBandArray

        ''' <summary>
        ''' PB and Th start as Nothing and are not created by the constructor.
        ''' </summary>
        Friend PB As MyProgressForm
        Private Th As System.Threading.Thread

        ''' <summary>
        ''' The image lists are created inside this container, and Dispose(True) releases it before
        ''' the map.
        ''' </summary>
        Private components As System.ComponentModel.IContainer
        ''' <summary>
        ''' In the designer layout P fills the whole control, so its size follows the control's 752
        ''' by 440 design size and any later resize.
        ''' </summary>
        Public WithEvents P As MyPBox
        Friend WithEvents IL16 As System.Windows.Forms.ImageList
        Friend WithEvents IL162 As System.Windows.Forms.ImageList
        ''' <summary>
        ''' The button is placed at (336, 208), 80 by 24, and starts hidden.
        ''' </summary>
        Friend WithEvents IsAjuste As Selrazo.Windows.Forms.Button

        Private mClipRectangle As Rectangle
        Friend mIsVisibleAdresses As Boolean = False
        Friend mIsVisibleDistanceAdresses As Boolean = False
        ''' <summary>
        ''' A MyPrint instance is created with the control rather than on demand.
        ''' </summary>
        Private mPrint As MyPrint = New MyPrint
        Private mIsSymbolBarreHandle As Boolean = False


        ''' <summary>
        ''' ResizeRedraw makes the whole control repaint on every resize instead of only the newly
        ''' exposed strip.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call.
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            ' Assigning through the WithEvents field hooks its Handles handlers. The band exists
            ' before InitialiseBarresOutils runs.
            mSymbolesButtonBandXml = New MySymboleButtonBandArray(Me)
            Me.InitialiseBarresOutils()
        End Sub
        ''' <summary>
        ''' The components container is released only when disposing is True; when this runs from
        ''' finalisation, those objects are left to their own finalisers while the map and licence
        ''' are still released.
        ''' </summary>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If

            ' The map is released whether or not disposing is true, and onFinProgress runs only
            ' after mCarte.Dispose has returned. Clearing mCarte afterwards makes a second Dispose
            ' call skip this whole block.
            If (mCarte IsNot Nothing) Then
                mCarte.Dispose()
                Me.onFinProgress()
                ' SuppressFinalize applies to the map object, not to this control, and GC.Collect
                ' then forces a full collection on every dispose that still finds a map.
                System.GC.SuppressFinalize(mCarte)
                System.GC.Collect()
                mCarte = Nothing
            End If
            ' Clearing oLic keeps a repeated Dispose from disposing the licence twice.
            If (oLic IsNot Nothing) Then
                oLic.Dispose()
                oLic = Nothing
            End If

            ' The base class is disposed last, after the map and licence are released.
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GPSControl))
            Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
            Me.IL162 = New System.Windows.Forms.ImageList(Me.components)
            Me.IsAjuste = New Selrazo.Windows.Forms.Button(Me.components)
            Me.P = New MyPBox()
            CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'IL16
            '
            Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.IL16.TransparentColor = System.Drawing.Color.Transparent
            Me.IL16.Images.SetKeyName(0, "")
            Me.IL16.Images.SetKeyName(1, "")
            Me.IL16.Images.SetKeyName(2, "")
            Me.IL16.Images.SetKeyName(3, "")
            Me.IL16.Images.SetKeyName(4, "")
            Me.IL16.Images.SetKeyName(5, "")
            Me.IL16.Images.SetKeyName(6, "")
            Me.IL16.Images.SetKeyName(7, "")
            Me.IL16.Images.SetKeyName(8, "")
            Me.IL16.Images.SetKeyName(9, "")
            Me.IL16.Images.SetKeyName(10, "")
            Me.IL16.Images.SetKeyName(11, "")
            Me.IL16.Images.SetKeyName(12, "")
            Me.IL16.Images.SetKeyName(13, "")
            Me.IL16.Images.SetKeyName(14, "")
            Me.IL16.Images.SetKeyName(15, "")
            Me.IL16.Images.SetKeyName(16, "")
            Me.IL16.Images.SetKeyName(17, "")
            Me.IL16.Images.SetKeyName(18, "")
            Me.IL16.Images.SetKeyName(19, "")
            Me.IL16.Images.SetKeyName(20, "")
            Me.IL16.Images.SetKeyName(21, "")
            Me.IL16.Images.SetKeyName(22, "")
            Me.IL16.Images.SetKeyName(23, "")
            Me.IL16.Images.SetKeyName(24, "")
            Me.IL16.Images.SetKeyName(25, "")
            Me.IL16.Images.SetKeyName(26, "")
            Me.IL16.Images.SetKeyName(27, "")
            Me.IL16.Images.SetKeyName(28, "")
            Me.IL16.Images.SetKeyName(29, "")
            Me.IL16.Images.SetKeyName(30, "")
            Me.IL16.Images.SetKeyName(31, "")
            Me.IL16.Images.SetKeyName(32, "")
            Me.IL16.Images.SetKeyName(33, "")
            Me.IL16.Images.SetKeyName(34, "")
            Me.IL16.Images.SetKeyName(35, "")
            Me.IL16.Images.SetKeyName(36, "")
            Me.IL16.Images.SetKeyName(37, "")
            Me.IL16.Images.SetKeyName(38, "")
            Me.IL16.Images.SetKeyName(39, "")
            Me.IL16.Images.SetKeyName(40, "")
            Me.IL16.Images.SetKeyName(41, "")
            Me.IL16.Images.SetKeyName(42, "")
            Me.IL16.Images.SetKeyName(43, "")
            Me.IL16.Images.SetKeyName(44, "")
            Me.IL16.Images.SetKeyName(45, "")
            Me.IL16.Images.SetKeyName(46, "")
            Me.IL16.Images.SetKeyName(47, "")
            Me.IL16.Images.SetKeyName(48, "")
            Me.IL16.Images.SetKeyName(49, "")
            Me.IL16.Images.SetKeyName(50, "")
            Me.IL16.Images.SetKeyName(51, "")
            Me.IL16.Images.SetKeyName(52, "")
            Me.IL16.Images.SetKeyName(53, "")
            Me.IL16.Images.SetKeyName(54, "")
            Me.IL16.Images.SetKeyName(55, "")
            Me.IL16.Images.SetKeyName(56, "")
            Me.IL16.Images.SetKeyName(57, "")
            Me.IL16.Images.SetKeyName(58, "")
            Me.IL16.Images.SetKeyName(59, "")
            Me.IL16.Images.SetKeyName(60, "")
            Me.IL16.Images.SetKeyName(61, "")
            Me.IL16.Images.SetKeyName(62, "")
            Me.IL16.Images.SetKeyName(63, "")
            Me.IL16.Images.SetKeyName(64, "")
            Me.IL16.Images.SetKeyName(65, "")
            Me.IL16.Images.SetKeyName(66, "")
            Me.IL16.Images.SetKeyName(67, "")
            Me.IL16.Images.SetKeyName(68, "")
            Me.IL16.Images.SetKeyName(69, "")
            Me.IL16.Images.SetKeyName(70, "")
            Me.IL16.Images.SetKeyName(71, "")
            Me.IL16.Images.SetKeyName(72, "")
            Me.IL16.Images.SetKeyName(73, "")
            Me.IL16.Images.SetKeyName(74, "")
            Me.IL16.Images.SetKeyName(75, "")
            Me.IL16.Images.SetKeyName(76, "")
            Me.IL16.Images.SetKeyName(77, "")
            Me.IL16.Images.SetKeyName(78, "")
            Me.IL16.Images.SetKeyName(79, "")
            Me.IL16.Images.SetKeyName(80, "")
            Me.IL16.Images.SetKeyName(81, "")
            Me.IL16.Images.SetKeyName(82, "")
            '
            'IL162
            '
            Me.IL162.ImageStream = CType(resources.GetObject("IL162.ImageStream"), System.Windows.Forms.ImageListStreamer)
            Me.IL162.TransparentColor = System.Drawing.Color.Silver
            Me.IL162.Images.SetKeyName(0, "")
            Me.IL162.Images.SetKeyName(1, "")
            Me.IL162.Images.SetKeyName(2, "")
            Me.IL162.Images.SetKeyName(3, "")
            Me.IL162.Images.SetKeyName(4, "")
            Me.IL162.Images.SetKeyName(5, "")
            Me.IL162.Images.SetKeyName(6, "")
            Me.IL162.Images.SetKeyName(7, "")
            Me.IL162.Images.SetKeyName(8, "")
            Me.IL162.Images.SetKeyName(9, "")
            '
            'IsAjuste
            '
            Me.IsAjuste.BackColor = System.Drawing.Color.LightSteelBlue
            Me.IsAjuste.Location = New System.Drawing.Point(336, 208)
            Me.IsAjuste.Name = "IsAjuste"
            Me.IsAjuste.Size = New System.Drawing.Size(80, 24)
            Me.IsAjuste.TabIndex = 81
            Me.IsAjuste.Text = "Ajuster"
            Me.IsAjuste.UseVisualStyleBackColor = False
            Me.IsAjuste.Visible = False
            '
            'P
            '
            Me.P.BackColor = System.Drawing.Color.White
            Me.P.Dock = System.Windows.Forms.DockStyle.Fill
            Me.P.Location = New System.Drawing.Point(0, 0)
            Me.P.Name = "P"
            Me.P.Size = New System.Drawing.Size(752, 440)
            Me.P.TabIndex = 2
            Me.P.TabStop = False
            '
            'CartesControl
            '
            Me.Controls.Add(Me.IsAjuste)
            Me.Controls.Add(Me.P)
            Me.Name = "CartesControl"
            Me.Size = New System.Drawing.Size(752, 440)
            CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

        Public Property SelectedTrace() As MyTraceGPS Implements ICarteControl.SelectedTrace
            Get
                ' Returns the raw field, which may hold a value written directly to mSelectedTrace
                ' without any event.
                Return mSelectedTrace
            End Get
            Set(ByVal value As MyTraceGPS)
                ' TraceActiveChanged is raised on every set, including Nothing or the trace
                ' already selected, so handlers must tolerate repeats.
                mSelectedTrace = value
                RaiseEvent TraceActiveChanged()
            End Set
        End Property

        ''' <summary>
        ''' Setting DistancePts raises no event, unlike SelectedTrace.
        ''' </summary>
        Public Property DistancePts() As MyTriPointArray Implements ICarteControl.DistancePts
            Get
                Return mDistancePts
            End Get
            Set(ByVal value As MyTriPointArray)
                mDistancePts = value
            End Set
        End Property

#Region "Function And Sub Generic"
        ''' <summary>
        ''' Changing the mode raises no event; it starts as Normal.
        ''' </summary>
        Public Property Mode() As Fonctions.ModificationMode Implements ICarteControl.Mode
            Get
                Return mMode
            End Get
            Set(ByVal value As Fonctions.ModificationMode)
                mMode = value
            End Set
        End Property

        Public Property ProjectionsControl() As ProjectionsControl Implements ICarteControl.ProjectionsControl
            Get
                Return mProjectionsControl
            End Get
            Set(ByVal value As ProjectionsControl)
                mProjectionsControl = value
            End Set
        End Property

        Public Property CalquesControl() As CalqueControl Implements ICarteControl.CalquesControl
            Get
                Return mCalquesControl
            End Get
            Set(ByVal value As CalqueControl)
                mCalquesControl = value
            End Set
        End Property

        Public Property Carte() As ICarte Implements ICarteControl.Carte
            Get
                ' Returns Nothing until a map is assigned, and again after Dispose has cleared
                ' mCarte.
                Return mCarte
            End Get
            Set(ByVal value As ICarte)
                ' The cast throws InvalidCastException for any ICarte that is not a MyCarteGPS;
                ' Nothing passes through and clears the map.
                mCarte = CType(value, MyCarteGPS)
            End Set
        End Property

        ''' <summary>
        ''' The rectangle is only stored; setting it does not invalidate or repaint the control.
        ''' </summary>
        Public Property ClipRectangle() As Rectangle Implements ICarteControl.ClipRectangle
            Get
                Return mClipRectangle
            End Get
            Set(ByVal value As Rectangle)
                mClipRectangle = value
            End Set
        End Property

        ''' <summary>
        ''' Setting the lock only changes the flag and raises nothing.
        ''' </summary>
        Public Property IsLockProgress() As Boolean Implements ICarteControl.IsLockProgress
            Get
                Return mIsLockProgress
            End Get
            Set(ByVal value As Boolean)
                mIsLockProgress = value
            End Set
        End Property
#End Region

    End Class

End Namespace
