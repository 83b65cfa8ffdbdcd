' Partial definition of a Windows Forms user control that implements ICarteControl for GPS traces
' and keeps the map object, the selected trace, the point lists and the layers it works on. Its
' constructor builds the designer controls, turns on repainting on resize, creates the symbol
' button band and then sets up the toolbars, in that order. Most interface properties simply read
' and write backing fields, but assigning SelectedTrace also raises TraceActiveChanged. Dispose
' frees the designer components, the map object and the licence, and clears each reference so a
' later call skips that work.
#Region "Imports"

Imports System.ComponentModel
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Utilities.Recherches
Imports System.Threading
Imports SELRAZO.Carte.Base.Interfaces
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Utilities.Pages.UserControls

#End Region

Namespace Couches.Traces
    <Serializable()>
    <ToolboxBitmap(GetType(CartesControl), "Carte.ico")>
    <LicenseProviderAttribute(GetType(Config.MyLicenceGPSProvider))>
    Partial Public Class GPSControl
        Inherits System.Windows.Forms.UserControl
        Implements ICarteControl

#Region "Declarations"

#Region "SHARED"

#Region "Barre de formes"

#End Region 'Barre de formes

#End Region 'SHARED

#Region "WITHEVENTS"

        'Groupe ProjectionsControl


        'Groupe ZoomControl

        Friend DZoom As SELRAZO.Carte.Formes.Transformations.ChoixZoom

        ''' <summary>
        ''' Declared without an initializer, so it stays Nothing until code elsewhere in the class
        ''' assigns it.
        ''' </summary>
        Private DDist As SELRAZO.Carte.Formes.Distances.ADistance 'gestion des distances
        '
        '

        '

        Friend mSelEncart As Duplication.MyEncart = New Duplication.MyEncart '-> SUIVI DES BLOCS A DEPLACER
        Public onArrayIDBeforeDoubleClick As New Config.Index.MyRowIDArray 'contient les triggers si on est passe en double click


        Public Property SelectedTrace() As MyTraceGPS Implements Base.Divers.ICarteControl.SelectedTrace
            Get
                Return mSelectedTrace
            End Get
            Set(ByVal value As MyTraceGPS)
                mSelectedTrace = value
                ' Raised on every assignment, even when the same trace or Nothing is set again, so
                ' subscribers must tolerate repeated notifications.
                RaiseEvent TraceActiveChanged()
            End Set
        End Property

        Friend mSelPoints As New SELRAZO.Parseur.GeoProjections.MyTriPointArray '-> SUIVI DES EXTREMITES DES PTS A DEPLACER

        ''' <summary>
        ''' Unlike SelectedTrace, assigning this list raises no event, so listeners are not told
        ''' that the distance points changed.
        ''' </summary>
        Public Property DistancePts() As SELRAZO.Parseur.GeoProjections.MyTriPointArray Implements Base.Divers.ICarteControl.DistancePts
            Get
                Return mDistancePts
            End Get
            Set(Value As SELRAZO.Parseur.GeoProjections.MyTriPointArray)
                mDistancePts = Value
            End Set
        End Property

#End Region 'WITHEVENTS

#Region "Property SelectionDisplay"

        ''' <summary>
        ''' Created with the control, so TCalque is never Nothing right after construction even
        ''' before a map is attached.
        ''' </summary>
        Public TCalque As SELRAZO.Carte.Formes.Calques.Calques = New Formes.Calques.Calques '-> COPIE DE L'OBJET CALQUE STOCK DANS CARTE

#End Region 'Property SelectionDisplay

#Region "Symboles"

#End Region 'Symboles

#Region "Progression"

#End Region 'Progression

#Region "Evenements"

#Region "Progression"

#End Region 'Progression

#Region "Traitements interne"

#End Region 'Traitements interne

#Region "Pour eviter SHARED"

#Region "ICarteControl"

        ''' <summary>
        ''' Raised only by the SelectedTrace setter in this part of the class.
        ''' </summary>
        Public Event TraceActiveChanged As ICarteControl.TraceActiveChangedEventHandler Implements Base.Divers.ICarteControl.TraceActiveChanged

#End Region 'ICarteControl

#End Region 'Pour eviter SHARED

#Region "Scroll"

#End Region 'Scroll

#Region "Progress"

#End Region 'Progress

#End Region 'Evenements

#End Region 'Declarations

        Public Sub New()
            MyBase.new()
            ' Runs first so that the image lists, the P picture box and the hidden IsAjuste button
            ' already exist when the symbol band and toolbars are set up.
            Call InitializeComponent()
            ' ResizeRedraw makes the control invalidate its whole surface on every resize instead
            ' of repainting only the newly exposed strip.
            Me.SetStyle(ControlStyles.ResizeRedraw, True) 'NECESSAIRE POUR IMAGE TRANSPARENTE
            '
            mSymbolesButtonBandXml = New MySymboleButtonBandArray(Me)
            '
            'INITIALISE LES COMMANDES
            Call InitialiseBarresOutils()
        End Sub

        ''' <summary>
        ''' The map and licence cleanup runs whether disposing is True or False; only the designer
        ''' components depend on that flag.
        ''' </summary>
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then components.Dispose()
            End If
            '
            If mCarte IsNot Nothing Then
                'MODIFICATION 01.00.00.06
                'ON DECONNECTE LES TILES CAR ELLE SERVE STATIQUEMENT AU COPIER COLLER (ET ON VA LES DECONNECTER A LA FERMETURE DE L'APPLICATION)
                mCarte.Dispose()
                ' Runs only when a map was attached, and after the map itself has been disposed.
                Call onFinProgress()
                ' Stops the map's finalizer from running after it has already been disposed
                ' explicitly, and GC.Collect then forces an immediate collection.
                GC.SuppressFinalize(mCarte)
                GC.Collect()
                ' Clearing the field makes a second Dispose call skip this block instead of
                ' disposing the map twice.
                mCarte = Nothing
            End If
            '
            If oLic IsNot Nothing Then
                oLic.Dispose()
                ' Cleared for the same reason as mCarte, so a repeated Dispose does not dispose
                ' the licence again.
                oLic = Nothing
            End If
            '
            MyBase.Dispose(disposing)
        End Sub

#Region "Buttons"


        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GPSControl))
            Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
            Me.IL162 = New System.Windows.Forms.ImageList(Me.components)
            Me.IsAjuste = New SELRAZO.Windows.Forms.Button(Me.components)
            Me.P = New MyPBox()
            CType(Me.P, ComponentModel.ISupportInitialize).BeginInit()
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
            CType(Me.P, ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
        End Sub

#End Region 'Buttons

#Region "Proprietes ICarteControl"

        ''' <summary>
        ''' Plain storage with no change notification; code that relies on the mode must read it
        ''' again after it is set.
        ''' </summary>
        Public Property Mode() As Fonctions.ModificationMode Implements Base.Divers.ICarteControl.Mode
            Get
                Return mMode
            End Get
            Set(value As Fonctions.ModificationMode)
                mMode = value
            End Set
        End Property

        Public Property AppliForm() As Object Implements Base.Divers.ICarteControl.AppliForm
            Get
                Return mAppliForm
            End Get
            Set(value As Object)
                mAppliForm = value
            End Set
        End Property

        Public Property ProjectionsControl() As SELRAZO.Carte.Formes.Transformations.Geo.ProjectionsControl Implements Base.Divers.ICarteControl.ProjectionsControl
            Get
                Return mProjectionsControl
            End Get
            Set(value As SELRAZO.Carte.Formes.Transformations.Geo.ProjectionsControl)
                mProjectionsControl = value
            End Set
        End Property

        Public Property CalquesControl() As SELRAZO.Carte.Formes.Calques.CalqueControl Implements Base.Divers.ICarteControl.CalquesControl
            Get
                Return mCalquesControl
            End Get
            Set(value As SELRAZO.Carte.Formes.Calques.CalqueControl)
                mCalquesControl = value
            End Set
        End Property

        Public Property Carte() As ICarte Implements Base.Divers.ICarteControl.Carte
            Get
                Return mCarte
            End Get
            Set(value As ICarte)
                ' The cast throws InvalidCastException for any ICarte that is not a MyCarteGPS;
                ' Nothing passes through and detaches the map.
                mCarte = CType(value, MyCarteGPS)
            End Set
        End Property

        Public Property ClipRectangle() As Rectangle Implements Base.Divers.ICarteControl.ClipRectangle
            Get
                Return mClipRectangle
            End Get
            Set(value As Rectangle)
                mClipRectangle = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only through the interface; only this class can change the backing flag.
        ''' </summary>
        Public ReadOnly Property IsLockProgress() As Boolean Implements Base.Divers.ICarteControl.IsLockProgress
            Get
                Return mIsLockProgress
            End Get
        End Property

#End Region 'Proprietes ICarteControl

#Region "Affichage de la carte"

        'LIMITE D'AFFICHAGE DU RECTANGLE VISIBLE POUR LA BASE (FENETRE)
        Private mPrint As New MyPrint 'OBJET GERANT L'IMPRESSION

#End Region 'Affichage de la carte

    End Class

End Namespace
