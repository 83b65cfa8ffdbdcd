' A dialog that creates or edits one flow link (MyFlu) in a MyFlux collection by picking an origin
' item on one map layer and a destination item on another. While it is active it takes over the
' map panel's mouse and paint events; a left click in mode Flux1 records the origin and switches
' to Flux2, hovering in Flux2 previews the destination, and a second click commits through
' Appliquer. One constructor serves creation, where links are chosen or named through ListeID and
' AddID. The other edits a given link (IsModif) and hides those controls. Closing unhooks the
' panel, closes the opened point data, redraws the map and refreshes and shows the parent
' DessinFlux.
Namespace Formes.Dessin.Flux
Partial Public Class DessinFluxIdentifiant

#Region "Propriétés"
    ''' <summary>
    ''' Parent dialog; its identifier list is refreshed on ReInitLID and on closing, and it is made
    ''' visible again when this form closes.
    ''' </summary>
    Private oParent As DessinFlux
    Private mCC As CartesControl
    Friend mFlu As Selrazo.Carte.Couches.MyFlu
    Friend mFlux As Selrazo.Carte.Couches.MyFlux
    Private IAOri As Selrazo.Carte.Couches.MyCoucheFactory
    Private IADest As Selrazo.Carte.Couches.MyCoucheFactory
    ''' <summary>
    ''' Item indexes of the chosen origin and destination in IAOri and IADest; -1 means no end is
    ''' chosen, and both DrawCurrentFlu and Appliquer act only when both are above -1.
    ''' </summary>
    Private IndexOri As Integer = -1
    Private IndexDest As Integer = -1
    ''' <summary>
    ''' Path points of the current link, drawn by DrawPoints with coloured discs joined by blue
    ''' segments.
    ''' </summary>
    Private mSelPoints As New Selrazo.Parseur.GeoProjections.MyTriPointArray
    Private mSelPoint As Selrazo.Parseur.GeoProjections.MyTriPoint
    Private mFluxPoints As List(Of Selrazo.Parseur.GeoProjections.IQuadObject)
    Private mIDOri As String
    Private mIDDest As String
    ''' <summary>
    ''' True only when built with an existing link; it hides the identifier controls, skips
    ''' ReInitLID and keeps mFlu after a commit.
    ''' </summary>
    Private IsModif As Boolean = False
    ''' <summary>
    ''' Guards SetHandlers and RemoveHandlers so the panel handlers are attached at most once and
    ''' detached only if attached.
    ''' </summary>
    Private IsHandled As Boolean = False

    Private Enum ModeEnum
        Aucun
        Flux1
        Flux2
    End Enum

    ''' <summary>
    ''' Current picking step: Flux1 waits for the origin click, Flux2 for the destination click, and
    ''' Aucun ignores mouse clicks.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.Flux1

#End Region

#Region "New - Init - Dispose"

    ''' <summary>
    ''' Creation mode: opens the point data of the collection and of every link, then resolves the
    ''' origin and destination layers from the collection's type and group settings. With no map
    ''' control the form stays uninitialised.
    ''' </summary>
    Public Sub New( oP As DessinFlux,AppliForm As Object , CC As CartesControl , Flux As Selrazo.Carte.Couches.MyFlux )
        MyBase.New
        InitializeComponent()
        If CC Is Nothing Then Exit Sub
        oParent = oP
        mCC = CC
        mFlux = Flux
        mFlux.OpenPTS
        OpenFluxPoints
        IAOri = CC.GetCoucheFactory( mFlux.TypeDeFluORI , mFlux.GRORI )
        IADest = CC.GetCoucheFactory( mFlux.TypeDeFluDEST , mFlux.GRDEST )
        Me.TopMost = True
        Me.Owner = AppliForm
    End Sub
    ''' <summary>
    ''' Edit mode: resolves both layer indexes from the link's stored identifiers so DrawCurrentFlu
    ''' previews the existing link at once. mIDOri and mIDDest stay unset, so Appliquer updates the
    ''' link only after both ends are picked again.
    ''' </summary>
    Public Sub New( oP As DessinFlux , AppliForm As Object , CC As CartesControl , Flux As Selrazo.Carte.Couches.MyFlux , Flu As Selrazo.Carte.Couches.MyFlu )
        MyBase.New
        InitializeComponent()
        If CC Is Nothing Then Exit Sub
        oParent = oP
        mCC = CC
        mFlux = Flux
        mFlu = Flu
        mFlu.IsDessine = True
        mFlux.OpenPTS
        IAOri = CC.GetCoucheFactory( mFlux.TypeDeFluORI , mFlux.GRORI )
        IADest = CC.GetCoucheFactory( mFlux.TypeDeFluDEST , mFlux.GRDEST )
        If Not IAOri Is Nothing Then
            IndexOri = IAOri.GetIndexItem( mFlu.IDOri )
        End If
        If Not IADest Is Nothing Then
            IndexDest = IADest.GetIndexItem( mFlu.IDDest )
        End If
        IsModif = True
        Me.TopMost = True
        Me.Owner = AppliForm
    End Sub

#End Region

    ''' <summary>
    ''' Startup order matters: the origin layer is activated before SetHandlers hooks the panel, so
    ''' the first click in Flux1 selects among origin items.
    ''' </summary>
    Private Sub DessinFluxIdentifiant_Load(sender As Object , e As EventArgs) Handles Me.Load
        If IsModif Then
            AddID.Visible = False
            ListeID.Visible = False
            Label3.Visible = False
        End If
        ReInitLID
        Dim Fac As Selrazo.Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactory( mFlux.TypeDeFluORI , mFlux.GRORI )
        If Not Fac Is Nothing Then
            Fac.ActiverCouche
        End If
        Mode = ModeEnum.Flux1
        mCC.P.Cursor = Cursors.Cross
        SetHandlers
        AfficheMode
        mCC.P.Invalidate
    End Sub

#Region "Form Evènements - Events"
    ''' <summary>
    ''' Teardown: handlers go back to the map control before point data is closed on the collection
    ''' and each link. mSelPoints is cleared and Redraw runs so no selection marks remain, then the
    ''' parent's list is refreshed.
    ''' </summary>
    Private Sub DessinFlux_Closing(sender As Object , e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsHandled Then RemoveHandlers
        mFlux.ClosePTS
        Dim oReadF As Selrazo.Carte.Couches.MyFlu
        For Each oReadF In mFlux
            oReadF.ClosePTS
        Next
        Mode = ModeEnum.Aucun
        mSelPoints.Clear
        Redraw
        If Not oParent Is Nothing Then
            oParent.ReInitLID
            oParent.Visible = True
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds ListeID from the identifiers of all links in order, then cascades to the parent's
    ''' own ReInitLID; skipped in edit mode because the list is hidden.
    ''' </summary>
    Friend Sub ReInitLID( )
        If IsModif Then Exit Sub
        Dim i As Integer
        ListeID.Items.Clear
        ListeID.BeginUpdate
        For i = 0 To mFlux.Count - 1
            ListeID.Items.Add( mFlux(i).Identifiant )
        Next
        ListeID.EndUpdate
        If Not oParent Is Nothing Then
            oParent.ReInitLID
        End If
    End Sub
#End Region

#Region "Gestion Handlers"
    ''' <summary>
    ''' mCC.RemoveHandlers runs first so the map control's own mouse and paint handling does not run
    ''' alongside this form's; RemoveHandlers reverses this by calling mCC.SetHandlers.
    ''' </summary>
    Private Sub SetHandlers( )
        If IsHandled = False Then
            mCC.RemoveHandlers
            AddHandler mCC.P.MouseDown , AddressOf P_MouseDown
            AddHandler mCC.P.MouseMove , AddressOf P_MouseMove
            AddHandler mCC.P.MouseUp , AddressOf P_MouseUp
            AddHandler mCC.P.Paint , AddressOf P_Paint
            IsHandled = True
        End If
    End Sub

    Private Sub RemoveHandlers( )
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown , AddressOf P_MouseDown
            RemoveHandler mCC.P.MouseMove , AddressOf P_MouseMove
            RemoveHandler mCC.P.MouseUp , AddressOf P_MouseUp
            RemoveHandler mCC.P.Paint , AddressOf P_Paint
            mCC.SetHandlers
            IsHandled = False
        End If
    End Sub
#End Region

#Region "Flux - Init"
    ''' <summary>
    ''' Opens the point data of each link not yet open, so later drawing and lookups have
    ''' coordinates available.
    ''' </summary>
    Private Sub OpenFluxPoints( )
        Dim i As Integer
        Dim oFlx As Selrazo.Carte.Couches.MyFlu
        For i = 0 To mFlux.Count - 1
            oFlx = mFlux( i )
            If oFlx.IsOpenPTS = False Then
                oFlx.OpenPTS
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces mSelPoints with a clone of the current link's points, but only when the link has at
    ''' least one point; otherwise the selection is left as it was.
    ''' </summary>
    Private Sub ChargeFlu()
        If Not mFlu Is Nothing Then
            mFlu.OpenPTS
            If mFlu.GetTriPointArray.Count > 0 Then
                Dim mflx As Selrazo.Parseur.GeoProjections.MyTriPointArray = mFlu.GetTriPointArray
                mSelPoints.Clear
                mSelPoints = mflx.Clone
                mCC.P.Invalidate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the selection, looks the link up by the text typed in AddID and shows its points;
    ''' with no match mSelPoints stays empty.
    ''' </summary>
    Private Sub ReChargeFlu()
        mSelPoints.Clear
        mSelPoints = New Selrazo.Parseur.GeoProjections.MyTriPointArray
        mFlu = mFlux( AddID.Text )
        If Not mFlu Is Nothing Then
            mSelPoints = mFlu.GetTriPointArray
            mCC.P.Invalidate
        End If
    End Sub


#End Region

#Region "Gestion Dessin"
    ''' <summary>
    ''' Paint order sets layering: map first, then the link vertices, selected path points, the map
    ''' control's selection, and the preview link on top.
    ''' </summary>
    Private Sub P_Paint( sender As Object , e As System.Windows.Forms.PaintEventArgs )
        mCC.mCarte.Draw( e.Graphics )
        DrawFluxPoints( e.Graphics )
        DrawPoints( e.Graphics )
        mCC.DrawSelectedCarte( e.Graphics )
        DrawCurrentFlu( e.Graphics )
    End Sub

    ''' <summary>
    ''' Previews the link being built as a temporary two-point MyFlu running from the origin item's
    ''' position to the destination item's position.
    ''' </summary>
    Private Sub DrawCurrentFlu( g As Graphics )
        If IndexOri > -1 And IndexDest > -1 Then
            Dim ptReel1 , ptReel2 As Selrazo.Parseur.GeoProjections.MyTriPoint
            ' Each layer's open state is remembered in d so point data opened only for this lookup
            ' is closed again afterwards, leaving a closed layer closed.
            Dim d As Boolean = IAOri.IsOpenPTS
            If d = False Then IAOri.OpenPTS
            If IAOri(IndexOri).IsOpenPTS = False Then IAOri(IndexOri).OpenPTS
            ptReel1 = IAOri.GetPosition( IndexOri )
            If d = False Then IAOri.ClosePTS
            If d = False Then IAOri(IndexOri).ClosePTS
            d = IADest.IsOpenPTS
            If d = False Then IADest.OpenPTS
            If IADest(IndexDest).IsOpenPTS = False Then IADest(IndexDest).OpenPTS
            ptReel2 = IADest.GetPosition( IndexDest )
            If d = False Then IADest.ClosePTS
            If d = False Then IADest(IndexDest).ClosePTS
            ' The temporary link gets the collection as parent and the picked identifiers; it is
            ' never added to the collection.
            Dim fluxTemp As New Selrazo.Carte.Couches.MyFlu
            fluxTemp.Parent = mFlux
            fluxTemp.PtsChemin = New Selrazo.Parseur.GeoProjections.MyTriPointArray
            fluxTemp.PtsChemin.Add( ptReel1 )
            fluxTemp.PtsChemin.Add( ptReel2 )
            fluxTemp.IDOri = mIDOri
            fluxTemp.IDDest = mIDDest
            ' Drawing uses the map's transform so the link can be drawn in real coordinates; the
            ' saved graphics state is restored so later painting is unaffected.
            Dim ooldg As System.Drawing.Drawing2D.GraphicsState = g.Save
            Dim Mis As Drawing2D.Matrix = mCC.mCarte.GetTransformMatrix
            g.Transform = Mis
            fluxTemp.Draw( g , True )
            g.Restore( ooldg )
        End If
    End Sub
    ''' <summary>
    ''' Marks each vertex of the links in mFluxPoints with a 4-pixel sky-blue disc with a brown
    ''' border, centred on the vertex's screen position; does nothing while mFluxPoints is Nothing.
    ''' </summary>
    Private Sub DrawFluxPoints( g As Graphics )
        If mFluxPoints Is Nothing Then Exit Sub
        Dim mPuce As New Selrazo.Utilities.Dessin.MyPuce
        mPuce.Back.Interieur.Col1 = Color.SkyBlue
        mPuce.Back.Interieur.IsDegrade = True
        mPuce.Back.Interieur.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Horizontal
        mPuce.Back.Interieur.IsBack = True
        mPuce.Back.Bord.Color1 = Color.Brown
        mPuce.Back.Bord.IsBord = True
        Dim al As Integer
        For al = 0 To mFluxPoints.Count - 1
            Dim f As Integer
            For f = 0 To mFluxPoints.Count - 1
                Dim [oF] As Selrazo.Carte.Couches.MyFlu = mFluxPoints( f )
                Dim ofPoint As Selrazo.Parseur.GeoProjections.MyTriPointArray = [oF].GetTriPointArray
                Dim b1 As Integer
                For b1 = 0 To ofPoint.Length - 1
                    Dim ptg As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees( ofPoint( b1 ) )
                    Dim RectTemp As New System.Drawing.Rectangle( CType( ptg.X - 2 , Integer ) , CType( ptg.Y - 2 , Integer ) , 4 , 4 )
                    mPuce.Back.Interieur.DrawDisque( g , RectTemp )
                    mPuce.Back.Bord.DrawDisque( g , RectTemp )
                Next

            Next
        Next

    End Sub
    ''' <summary>
    ''' Draws mSelPoints as 6-pixel discs with blue segments between consecutive points. For three
    ''' points: turquoise, blue, red, and two segments. A single point is drawn turquoise because
    ''' the first-index test wins.
    ''' </summary>
    Private Sub DrawPoints( g As Graphics )
        Dim mPuce As New Selrazo.Utilities.Dessin.MyPuce
        mPuce.Back.Interieur.Col1 = Color.Red
        mPuce.Back.Interieur.IsDegrade = True
        mPuce.Back.Interieur.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Horizontal
        mPuce.Back.Interieur.IsBack = True
        mPuce.Back.Bord.Color1 = Color.Orange
        mPuce.Back.Bord.IsBord = True
        If mSelPoints.Count > 0 Then
            Dim i As Integer
            For i = 0 To mSelPoints.Count - 1
                Dim ptReel As Selrazo.Parseur.GeoProjections.MyTriPoint = mSelPoints( i )
                Dim ptg As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees( ptReel )
                Dim RRect As New Rectangle( CType( ptg.X - 3 , Integer ) , CType( ptg.Y - 3 , Integer ) , 6 , 6 )
                If i = 0 Then
                    mPuce.Back.Interieur.Col1 = Color.PaleTurquoise
                ElseIf i = mSelPoints.Count - 1 Then
                    mPuce.Back.Interieur.Col1 = Color.Red
                Else
                    mPuce.Back.Interieur.Col1 = Color.Blue
                End If
                mPuce.Back.Interieur.DrawDisque( g , RRect )
                mPuce.Back.Bord.DrawDisque( g , RRect )
                If i > 0 Then
                    Dim pt As Drawing.PointF
                    Dim ptReel0 As Selrazo.Parseur.GeoProjections.MyTriPoint = mSelPoints( i - 1 )
                    pt = mCC.mCarte.GetPTPBoxFromReelCoordonnees( ptReel0 )
                    g.DrawLine( System.Drawing.Pens.Blue , pt.X , pt.Y , ptg.X , ptg.Y )
                End If
            Next
        End If
        ' mSelPoint, when set, gets a larger 8-pixel pale-yellow marker drawn over the path
        ' points.
        If Not mSelPoint Is Nothing Then
            Dim ptg As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees( mSelPoint )
            Dim RRect As New Rectangle( CType( ptg.X - 4 , Integer ) , CType( ptg.Y - 4 , Integer ) , 8 , 8 )
            mPuce.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            mPuce.Back.Interieur.DrawDisque( g , RRect )
            mPuce.Back.Bord.DrawDisque( g , RRect )
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the collection's base rendering and the map's final bitmap inside a two-step
    ''' progress bar, then repaints the panel.
    ''' </summary>
    Private Sub Redraw( )
        Dim md As Integer = 2
        mCC.InitialiseProgressBar( md )
        mCC.onDemarreProgress

        ' The collection needs its parent map before RedrawIABase, so it is attached here if
        ' missing.
        If mFlux.Carte Is Nothing Then
            mFlux.SetParentCarte( mCC.mCarte )
        End If
        mFlux.RedrawIABase


        mCC.mCarte.RedrawBMPFinal

        mCC.onFinProgress
        mCC.P.Invalidate
    End Sub

#End Region

#Region "Gestion FLux"
    ''' <summary>
    ''' First click: the item currently selected in the map control becomes the origin. Its
    ''' identifier and index are stored and the mode moves to Flux2; with nothing selected, the mode
    ''' stays Flux1.
    ''' </summary>
    Public Sub DessinFluxDebut( )
        If mCC.mSelectedIndice > -1 Then
            If Not IAOri Is Nothing Then
                mIDOri = CType( IAOri(mCC.mSelectedIndice) , Selrazo.Carte.Couches.ICoucheItemMSH ).Identifiant
                IndexOri = mCC.mSelectedIndice
                Mode = ModeEnum.Flux2
            End If
        End If
        ' After the origin is taken, the destination layer is activated so the next click and
        ' hover select destination items.
        If Mode = ModeEnum.Flux2 Then
            Dim fac As Selrazo.Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactory( mFlux.TypeDeFluDEST , mFlux.GRDEST )
            If Not fac Is Nothing Then
                fac.ActiverCouche
            End If
        End If
        mCC.P.Invalidate

    End Sub

    ''' <summary>
    ''' Hover preview: whichever index the map control reports as selected becomes the tentative
    ''' destination, and DrawCurrentFlu shows it without committing.
    ''' </summary>
    Public Sub DessinFluxEnCours( )
        If mCC.mSelectedIndice > -1 Then
            If Not IADest Is Nothing Then
                mIDDest = CType( IADest(mCC.mSelectedIndice) , Selrazo.Carte.Couches.ICoucheItemMSH ).Identifiant
                IndexDest = mCC.mSelectedIndice
                mCC.P.Invalidate
            End If
        End If
    End Sub

    ''' <summary>
    ''' Second click: fixes the destination the same way as the hover preview and commits the link
    ''' through Appliquer.
    ''' </summary>
    Public Sub DessinFluxFin( )
        If mCC.mSelectedIndice > -1 Then
            If Not IADest Is Nothing Then
                mIDDest = CType( IADest(mCC.mSelectedIndice) , Selrazo.Carte.Couches.ICoucheItemMSH ).Identifiant
                IndexDest = mCC.mSelectedIndice
                Appliquer
            End If
        End If
    End Sub

    Private Sub P_MouseDown( ByVal sender As Object , ByVal e As System.Windows.Forms.MouseEventArgs )
        If Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = MouseButtons.Left Then
        End If
    End Sub

    Private Sub P_MouseUp( ByVal sender As Object , ByVal e As System.Windows.Forms.MouseEventArgs )
        If Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.Flux1 Then
                DessinFluxDebut
            ElseIf Mode = ModeEnum.Flux2 Then
                DessinFluxFin
            End If
            mCC.P.Invalidate
        End If
    End Sub

    ''' <summary>
    ''' Runs on every move: refreshes the mode label and the map control's data panel, and only with
    ''' no button pressed shows the tooltip and updates the preview.
    ''' </summary>
    Private Sub P_MouseMove( ByVal sender As Object , ByVal e As System.Windows.Forms.MouseEventArgs )
        AfficheMode
        mCC.AfficheDonnesPanel( mCC.mCarte , e.X , e.Y )
        If e.Button = MouseButtons.None Then
            ' IsCCHandled is set around the tooltip call and reset in the Catch as well, so an
            ' exception cannot leave it set; the exception itself is discarded.
            Try
                mCC.IsCCHandled = True
                mCC.onMoveOnToolTip( e.X , e.Y )
                mCC.IsCCHandled = False
            Catch ex As Exception
                mCC.IsCCHandled = False
            End Try
            If Mode = ModeEnum.Flux2 Then
                DessinFluxEnCours
            End If
        End If
        mCC.P.Invalidate

    End Sub
#End Region

#Region "Raffraichissement de l'affichage"
    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Aucun
                Label1.Text = "Aucune action"
            Case ModeEnum.Flux1
                Label1.Text = "Dessin du premier point du flux"
            Case ModeEnum.Flux2
                Label1.Text = "Dessin du deuxième point du flux"
        End Select
    End Sub
#End Region

#Region "Gestion de la fenêtre"

#Region "Possibilité de zoomer sur l'image, ou la déplacer"

    ''' <summary>
    ''' Shared handler for four toolbar buttons, dispatched on the Tag text of the clicked button.
    ''' </summary>
    Private Sub HoverGradientButton4_Click( sender As Object , e As EventArgs ) Handles HoverGradientButton4.Click , HoverGradientButton3.Click , HGButton118.Click , HGButton119.Click
        Dim b As Selrazo.Windows.Forms.HoverGradientButton = sender
        Select Case b.Tag.ToString
            Case "C_NORMAL"
                Mode = DessinFluxIdentifiant.ModeEnum.Aucun
                mCC.P.Cursor = Cursors.Default
                RemoveHandlers
                AfficheMode
                mCC.P.Invalidate
            Case "C_DESSIN"
                Dim Fac As Selrazo.Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactory( mFlux.TypeDeFluORI , mFlux.GRORI )
                If Not Fac Is Nothing Then
                    Fac.ActiverCouche
                End If
                Mode = ModeEnum.Flux1
                mCC.P.Cursor = Cursors.Cross
                SetHandlers
                AfficheMode
                mCC.P.Invalidate
            ' Deletes the current link, rebuilds the spatial index and both renderings, and
            ' reopens link points so the display matches the shortened collection.
            Case "C_SUPPRZONE"
                If Not mFlu Is Nothing Then
                    Dim ind As Integer = mFlux.IndexOf( mFlu )
                    If ind > -1 Then mFlux.Remove( ind )
                    mSelPoints.Clear
                    mFlux.ReBuildSpatialIndex
                    mFlux.RedrawIABase
                    mCC.mCarte.RedrawBMPFinal
                    OpenFluxPoints
                    mCC.P.Invalidate
                End If
            Case "C_FINALISER"
                Appliquer
        End Select
    End Sub



#End Region

    ''' <summary>
    ''' Reentrancy guard: AddID_TextChanged sets ListeID.Text, which raises SelectedIndexChanged,
    ''' and the flag stops that echo from reloading the link.
    ''' </summary>
    Private IsLock As Boolean = False
    ''' <summary>
    ''' Loading a link from the list restores its identifiers and both layer indexes, so its preview
    ''' and path appear and Appliquer can update it without new clicks.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged( sender As System.Object , e As System.EventArgs ) Handles ListeID.SelectedIndexChanged
        If IsLock Then Exit Sub
        IsLock = True
        Dim Obj As Selrazo.Carte.Couches.MyFlu = mFlux(ListeID.Text)
        If Obj IsNot Nothing Then
            mFlu = Obj
            mIDOri = mFlu.IDOri
            mIDDest = mFlu.IDDest
            If Not IAOri Is Nothing Then
                IndexOri = IAOri.GetIndexItem( mFlu.IDOri )
            End If
            If Not IADest Is Nothing Then
                IndexDest = IADest.GetIndexItem( mFlu.IDDest )
            End If
            ' When the name no longer matches a link, the current link is dropped and the list is
            ' rebuilt.
            mSelPoints = mFlu.GetTriPointArray
        Else
            mFlu = Nothing
            ReInitLID
        End If
        mCC.P.Invalidate
        IsLock = False
    End Sub

    ''' <summary>
    ''' Typing a name that matches an existing link selects it in the list and opens its points; any
    ''' other text clears the current link and selection, so Appliquer will create a new link under
    ''' that name.
    ''' </summary>
    Private Sub AddID_TextChanged( sender As System.Object , e As System.EventArgs ) Handles AddID.TextChanged
        If IsLock Then Exit Sub
        IsLock = True
        Dim Obj As Selrazo.Carte.Couches.MyFlu = mFlux(AddID.Text)
        If Obj IsNot Nothing Then
            ListeID.Text = AddID.Text
            mFlu = Obj
            If mFlux.IsOpenPTS = False Then mFlux.OpenPTS
            mFlu.OpenPTS
            mSelPoints = mFlu.GetTriPointArray
        Else
            mFlu = Nothing
            mSelPoints.Clear
            ReInitLID
        End If
        mCC.P.Invalidate
        IsLock = False
    End Sub
    ''' <summary>
    ''' Returns False only when no link matches and an end is missing, with a message; otherwise it
    ''' returns True, even if the update block below is skipped, so Button1 then closes the form.
    ''' </summary>
    Private Function Appliquer( ) As Boolean
        ' Outside edit mode, the link is looked up by the typed identifier, not by the list selection.
        ' A new link is created only when both ends have been picked.
        If Not IsModif Then mFlu = mFlux( AddID.Text )
        If mFlu Is Nothing Then
            If IndexOri > -1 And IndexDest > -1 Then
                mFlu = New Selrazo.Carte.Couches.MyFlu
                mFlu.Identifiant = AddID.Text
                mFlu.Parent = mFlux
                mFlu.IsDessine = True
                mFlux.AddIfNotExist( mFlu )
            Else
                MsgBox( "Un flux doit posséder au minimum 2 points." , MsgBoxStyle.Information Or MsgBoxStyle.OkOnly , "Information" )
                Return False
            End If
        End If
        ' The update needs both indexes and both identifiers non-empty; a Nothing string also
        ' counts as empty here. For example, AddID "F1" with no such link and ends 3 and 7 creates
        ' "F1", stores the two identifiers and resets both indexes to -1.
        If IndexOri > -1 And IndexDest > -1 And mIDOri <> "" And mIDDest <> "" Then
            mFlu.IDOri = mIDOri
            mFlu.IDDest = mIDDest
            mFlu.RecalculBounds
            mFlu.IsDessine = True
            mFlux.ReBuildSpatialIndex
            ReInitLID
            ListeID.Text = AddID.Text
            OpenFluxPoints
            mSelPoints.Clear
            ' In creation mode the link is released so the next commit looks up AddID again; in
            ' edit mode the same link stays the target.
            If Not IsModif Then mFlu = Nothing
            mIDOri = ""
            mIDDest = ""
            IndexOri = -1
            IndexDest = -1
            ' The next click picks the origin of a new link, on the origin layer.
            If Mode = ModeEnum.Flux2 Then
                Mode = ModeEnum.Flux1
                Dim Fac As Selrazo.Carte.Couches.MyCoucheFactory = mCC.GetCoucheFactory( mFlux.TypeDeFluORI , mFlux.GRORI )
                If Not Fac Is Nothing Then
                    Fac.ActiverCouche
                End If
                AfficheMode
            End If
            Redraw
        End If
        Return True
    End Function
    ''' <summary>
    ''' Closes the dialog only when Appliquer succeeds, so a failed commit keeps the form open.
    ''' </summary>
    Private Sub Button1_Click( sender As System.Object , e As System.EventArgs ) Handles Button1.Click
        If Appliquer( ) Then
            Me.Close
        End If
    End Sub

    ''' <summary>
    ''' In creation mode with a current link, the user is asked whether to delete that link by
    ''' identifier; the form closes whatever the answer.
    ''' </summary>
    Private Sub Button2_Click( sender As System.Object , e As System.EventArgs ) Handles Button2.Click
        If IsModif Then
        ElseIf Not mFlu Is Nothing Then
            If MsgBox( "Voulez-vous supprimer le flux " & mFlu.Identifiant & "?" , MsgBoxStyle.OkCancel , "Finalisation" ) = MsgBoxResult.Ok Then
                mFlux.Remove( mFlu.Identifiant )
            End If
        End If
        Me.Close
    End Sub

#End Region

End Class
End Namespace
