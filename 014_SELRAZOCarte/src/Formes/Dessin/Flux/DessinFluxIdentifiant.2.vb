' Lets the user define a flow inside a MyFlux collection by picking an origin item on one map
' layer and a destination item on another. While open, the window takes over the map panel's mouse
' and paint events from CartesControl. Mode moves from Flux1 (origin click) to Flux2 (destination
' preview on hover, commit on click), and Appliquer then writes the picked identifiers into a
' MyFlu, rebuilds the spatial index and redraws. The first constructor creates flows named through
' AddID and ListeID; the second edits one given flow and hides those controls. Closing hands the
' panel back, closes the point data and shows the parent window again.
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Config
Imports System.ComponentModel
Namespace Formes.Dessin.Flux
    Public Class DessinFluxIdentifiant
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' Parent window, refreshed and shown again on close; every use checks it for Nothing.
        ''' </summary>
        Private oParent As DessinFlux

        Dim mCC As CartesControl
        Friend mFlux As MyFlux
        Friend mFlu As MyFlu
        ''' <summary>
        ''' Origin and destination layers, resolved from the collection's type and group; either may
        ''' be Nothing, and every use checks for that.
        ''' </summary>
        Dim IAOri As IAttributable
        Dim IADest As IAttributable
        ''' <summary>
        ''' Item indices within IAOri and IADest, with -1 meaning not picked; DrawCurrentFlu and
        ''' Appliquer act only when both are above -1.
        ''' </summary>
        Dim IndexOri As Integer = -1
        Dim IndexDest As Integer = -1
        ''' <summary>
        ''' Points of the current flow, drawn as a linked series by DrawPoints.
        ''' </summary>
        Dim mSelPoints As MyTriPointArray = New MyTriPointArray
        Dim mSelPoint As MyTriPoint
        Dim mFluxPoints As List(Of IQuadObject)
        ''' <summary>
        ''' Identifiers of the picked items; Appliquer commits only when both are non-empty and
        ''' resets them to "" afterwards.
        ''' </summary>
        Dim mIDOri As String
        Dim mIDDest As String
        Dim IsModif As Boolean = False ' Permet de savoir si c'est une modification et pas un nouveau flux
        ''' <summary>
        ''' Records whether this form's panel handlers are attached, so they are neither attached
        ''' twice nor removed when absent.
        ''' </summary>
        Dim IsHandled As Boolean = False
#Region "Alloc Handle"
        ''' <summary>
        ''' Creation mode: IsModif stays False, so the ID controls stay visible and Appliquer looks
        ''' up the flow by the AddID text.
        ''' </summary>
        Public Sub New(ByVal oP As DessinFlux, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Flux As MyFlux)
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            oParent = oP
            mCC = CC
            mFlux = Flux
            ' The collection and each flow's point data are opened here and closed again in
            ' DessinFlux_Closing.
            mFlux.OpenPTS()
            OpenFluxPoints()
            IAOri = CC.GetIAttributable(mFlux.TypeDeFluORI, mFlux.GRORI)
            IADest = CC.GetIAttributable(mFlux.TypeDeFluDEST, mFlux.GRDEST)

            ' Owner and TopMost keep this tool window above the application form while the user
            ' clicks on the map.
            Me.TopMost = True
            Me.Owner = AppliForm
        End Sub

        ''' <summary>
        ''' Edit mode: the stored origin and destination IDs become layer indices, so DrawCurrentFlu
        ''' previews the existing link at once; mIDOri and mIDDest stay unset until the user picks
        ''' both ends again.
        ''' </summary>
        Public Sub New(ByVal oP As DessinFlux, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Flux As MyFlux, ByVal Flu As MyFlu)
            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            oParent = oP
            mCC = CC
            mFlux = Flux
            mFlu = Flu
            mFlu.IsDessine = True
            mFlux.OpenPTS()


            IAOri = CC.GetIAttributable(mFlux.TypeDeFluORI, mFlux.GRORI)
            IADest = CC.GetIAttributable(mFlux.TypeDeFluDEST, mFlux.GRDEST)

            If IAOri IsNot Nothing Then
                IndexOri = IAOri.GetIndexItem(mFlu.IDOri)
            End If
            If IADest IsNot Nothing Then
                IndexDest = IADest.GetIndexItem(mFlu.IDDest)
            End If

            IsModif = True

            Me.TopMost = True
            Me.Owner = AppliForm
        End Sub

#End Region
#Region "Init Handle"
        ''' <summary>
        ''' In edit mode the ID controls are hidden before the list is filled.
        ''' </summary>
        Private Sub DessinFluxIdentifiant_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

            If IsModif Then
                AddID.Visible = False
                ListeID.Visible = False
                Label3.Visible = False
            End If
            ReInitLID()


            ' The origin layer is activated first because DessinFluxDebut reads
            ' mCC.mSelectedIndice as an index into IAOri.
            Dim IA As IAttributable = mCC.GetIAttributable(mFlux.TypeDeFluORI, mFlux.GRORI)
            If IA IsNot Nothing Then
                IA.ActiverCouche()
            End If

            Mode = ModeEnum.Flux1


            mCC.P.Cursor = Cursors.Cross


            SetHandlers()
            AfficheMode()
            mCC.P.Invalidate()
        End Sub

        Private Sub DessinFlux_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
            ' Handlers may already be gone after C_NORMAL; RemoveHandlers also gives the panel
            ' back to CartesControl's own handlers.
            If IsHandled Then
                RemoveHandlers()
            End If

            mFlux.ClosePTS()
            Dim fl As MyFlu
            For Each fl In mFlux
                fl.ClosePTS()
            Next
            Mode = ModeEnum.Aucun
            mSelPoints.Clear()
            ' Mode is set to Aucun first, and the flow bitmap is rebuilt so the committed flows
            ' appear on the map.
            Redraw()
            If oParent IsNot Nothing Then
                oParent.ReInitLID()
                oParent.Visible = True
            End If
        End Sub


        ''' <summary>
        ''' Only in creation mode: refills the list with every flow ID and asks the parent to
        ''' refresh its own list; in edit mode it does nothing.
        ''' </summary>
        Friend Sub ReInitLID()
            If IsModif = False Then
                ListeID.Items.Clear()
                ListeID.BeginUpdate()
                Dim i As Integer
                For i = 0 To mFlux.Count - 1
                    ListeID.Items.Add(mFlux.Item(i).ID)
                Next
                ListeID.EndUpdate()
                If oParent IsNot Nothing Then
                    oParent.ReInitLID()
                End If
            End If
        End Sub
#Region "Handlers"
        ''' <summary>
        ''' CartesControl's handlers are detached before these are attached, so clicks on the panel
        ''' pick flow ends instead of doing normal map interaction.
        ''' </summary>
        Private Sub SetHandlers()
            If Not IsHandled Then
                mCC.RemoveHandlers()

                AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
                AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
                AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
                AddHandler mCC.P.Paint, AddressOf P_Paint
                IsHandled = True
            End If

        End Sub
        ''' <summary>
        ''' Reverse of SetHandlers; mCC.SetHandlers restores the control's default behaviour.
        ''' </summary>
        Private Sub RemoveHandlers()
            If IsHandled Then
                RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
                RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
                RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
                RemoveHandler mCC.P.Paint, AddressOf P_Paint
                mCC.SetHandlers()
                IsHandled = False
            End If

        End Sub
#End Region
        ''' <summary>
        ''' Opens point data only for flows not yet open, so it can run again after additions or
        ''' deletions.
        ''' </summary>
        Private Sub OpenFluxPoints()
            Dim i As Integer
            Dim fl As MyFlu
            For i = 0 To mFlux.Count - 1
                fl = mFlux.Item(i)
                If Not fl.IsOpenPTS Then
                    fl.OpenPTS()
                End If
            Next
        End Sub


        ''' <summary>
        ''' Copies a clone of the flow's point array into mSelPoints, and only when that array has
        ''' points.
        ''' </summary>
        Private Sub ChargeFlu()


            If mFlu IsNot Nothing Then
                mFlu.OpenPTS()
                If mFlu.GetTriPointArray.Count > 0 Then
                    Dim lTPTA As MyTriPointArray = mFlu.GetTriPointArray
                    mSelPoints.Clear()

                    mSelPoints = lTPTA.Clone
                    mCC.P.Invalidate()
                End If

            End If

        End Sub
        ''' <summary>
        ''' Looks up the flow named in AddID; when the lookup yields Nothing, mSelPoints stays a
        ''' fresh empty array.
        ''' </summary>
        Private Sub ReChargeFlu()
            mSelPoints.Clear()
            mSelPoints = New MyTriPointArray
            mFlu = mFlux.Item(AddID.Text)
            If mFlu IsNot Nothing Then

                mSelPoints = mFlu.GetTriPointArray

                mCC.P.Invalidate()


            End If
        End Sub
#End Region
#Region "Dessin"
        ''' <summary>
        ''' Drawing order matters because later calls paint over earlier ones: map, flow points,
        ''' selected points, map selection, then the pending flow preview on top.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            mCC.mCarte.Draw(e.Graphics)
            DrawFluxPoints(e.Graphics)
            DrawPoints(e.Graphics)
            mCC.DrawSelectedCarte(e.Graphics)
            DrawCurrentFlu(e.Graphics)


        End Sub
        ''' <summary>
        ''' Builds a temporary two-point MyFlu from the origin position to the destination position
        ''' and draws it with the map's transform.
        ''' </summary>
        Private Sub DrawCurrentFlu(ByVal g As Graphics)

            If IndexOri > -1 And IndexDest > -1 Then

                Dim po As MyTriPoint = IAOri.GetPosition(IndexOri)
                Dim pd As MyTriPoint = IADest.GetPosition(IndexDest)

                ' The preview is linked to mFlux through oFs but never added to it, so it vanishes
                ' as soon as either index goes back to -1.
                Dim fl As MyFlu = New MyFlu
                fl.oFs = mFlux
                fl.PtsChemin = New MyTriPointArray
                fl.PtsChemin.Add(po)
                fl.PtsChemin.Add(pd)
                fl.IDOri = mIDOri
                fl.IDDest = mIDDest

                ' Saving and restoring the graphics state stops the map transform from leaking
                ' into drawing done later in pixel coordinates.
                Dim gs As System.Drawing.Drawing2D.GraphicsState = g.Save
                Dim mtrx As System.Drawing.Drawing2D.Matrix = mCC.mCarte.GetTransformMatrix
                g.Transform = mtrx
                fl.Draw(g)
                g.Restore(gs)


            End If
        End Sub
        ''' <summary>
        ''' Draws each point of each flow in mFluxPoints as a 4-pixel sky-blue disc with a brown
        ''' border. Each entry must be a MyFlu, since it is assigned to a MyFlu variable.
        ''' </summary>
        Private Sub DrawFluxPoints(ByVal g As Graphics)
            If mFluxPoints IsNot Nothing Then
                Dim lPuce As New SELRAZO.Utilities.Dessin.MyPuce
                lPuce.mBack.Back.Col1 = Color.SkyBlue
                lPuce.mBack.Back.IsDegrade = True
                lPuce.mBack.Back.BackDegrade = IBack.TypeDegrade.Linear_Degrade
                lPuce.mBack.Back.IsBack = True


                lPuce.mBack.Bord.Color1 = Color.Brown
                lPuce.mBack.Bord.IsBord = True

                Dim i As Integer
                Dim j As Integer
                For i = 0 To mFluxPoints.Count - 1
                    Dim mFlux As MyFlu

                    Dim ptta As MyTriPointArray
                    For j = 0 To mFluxPoints.Count - 1
                        mFlux = mFluxPoints(j)
                        ptta = mFlux.GetTriPointArray

                        Dim k As Integer
                        For k = 0 To ptta.Length - 1

                            ' Converts real coordinates to panel pixels; a point that maps to
                            ' (100, 50) gives the rectangle (98, 48, 4, 4).
                            Dim ptb_ As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(ptta(k))
                            Dim RectPt As New Rectangle(ptb_.X - 2, ptb_.Y - 2, 4, 4)
                            lPuce.mBack.Back.DrawDisque(g, RectPt)
                            lPuce.mBack.Bord.DrawDisque(g, RectPt)
                        Next

                    Next

                Next
            End If
        End Sub
        ''' <summary>
        ''' The colour shows each point's place in the series. With three points, the first is pale
        ''' turquoise, the middle blue and the last red, joined by two blue lines; a single point
        ''' counts as the first. mSelPoint is drawn last, larger and pale yellow.
        ''' </summary>
        Private Sub DrawPoints(ByVal g As Graphics)


            Dim lPuce As New SELRAZO.Utilities.Dessin.MyPuce
            lPuce.mBack.Back.Col1 = Color.Red
            lPuce.mBack.Back.IsDegrade = True
            lPuce.mBack.Back.BackDegrade = IBack.TypeDegrade.Linear_Degrade
            lPuce.mBack.Back.IsBack = True


            lPuce.mBack.Bord.Color1 = Color.Orange
            lPuce.mBack.Bord.IsBord = True

            If mSelPoints.Count > 0 Then



                Dim i As Integer
                For i = 0 To mSelPoints.Count - 1
                    Dim mtp As MyTriPoint = mSelPoints(i)
                    Dim pt As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mtp)
                    ' The Single coordinates are narrowed to Integer, so (10.6, 20.2) gives the
                    ' rectangle (8, 17, 6, 6).
                    Dim RectPt As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)

                    If i = 0 Then
                        lPuce.mBack.Back.Col1 = Color.PaleTurquoise
                    ElseIf i = mSelPoints.Count - 1 Then
                        lPuce.mBack.Back.Col1 = Color.Red
                    Else
                        lPuce.mBack.Back.Col1 = Color.Blue
                    End If
                    lPuce.mBack.Back.DrawDisque(g, RectPt)
                    lPuce.mBack.Bord.DrawDisque(g, RectPt)

                    ' Each point after the first is joined to the one before it.
                    If i > 0 Then
                        Dim mtp2 As MyTriPoint = mSelPoints(i - 1)
                        Dim pt2 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mtp2)
                        g.DrawLine(Pens.Blue, pt2.X, pt2.Y, pt.X, pt.Y)
                    End If

                Next

            End If
            If mSelPoint IsNot Nothing Then
                Dim ptp As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
                Dim RectPt As New Rectangle(ptp.X - 4, ptp.Y - 4, 8, 8)

                lPuce.mBack.Back.Col1 = Color.LightGoldenrodYellow

                lPuce.mBack.Back.DrawDisque(g, RectPt)
                lPuce.mBack.Bord.DrawDisque(g, RectPt)
            End If

        End Sub

        ''' <summary>
        ''' The collection is attached to the map if it has no parent map yet; RedrawFlux needs that
        ''' before the final bitmap is rebuilt.
        ''' </summary>
        Private Sub Redraw()
            mCC.InitialiseProgressBar(2)
            mCC.onDemarreProgress()

            If mFlux.oC Is Nothing Then
                mFlux.SetParentCarte(mCC.mCarte)
            End If
            mFlux.RedrawFlux()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        End Sub

#End Region
#Region "Evenements"


        ''' <summary>
        ''' First click: the selected item in the origin layer becomes the origin. Its item must
        ''' implement ICoucheItemMSH. The mode then moves to Flux2 and the destination layer is
        ''' activated, so later selection indices refer to it. With no selection or no origin layer,
        ''' the mode stays Flux1.
        ''' </summary>
        Public Sub DessinFluxDebut()
            If mCC.mSelectedIndice > -1 Then
                If IAOri IsNot Nothing Then
                    mIDOri = CType(IAOri(mCC.mSelectedIndice), ICoucheItemMSH).Identifiant
                    IndexOri = mCC.mSelectedIndice
                    Mode = ModeEnum.Flux2

                End If
            End If
            If Mode = ModeEnum.Flux2 Then
                Dim IA As IAttributable = mCC.GetIAttributable(mFlux.TypeDeFluDEST, mFlux.GRDEST)
                If IA IsNot Nothing Then
                    IA.ActiverCouche()
                End If
            End If
            mCC.P.Invalidate()
        End Sub
        ''' <summary>
        ''' Hover in Flux2: the destination follows the current selection, which gives the live
        ''' preview.
        ''' </summary>
        Public Sub DessinFluxEnCours()
            If mCC.mSelectedIndice > -1 Then
                If IADest IsNot Nothing Then
                    mIDDest = CType(IADest(mCC.mSelectedIndice), ICoucheItemMSH).Identifiant
                    IndexDest = mCC.mSelectedIndice

                    mCC.P.Invalidate()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Second click: fixes the destination and commits through Appliquer, whose result is not
        ''' used here, so the window stays open.
        ''' </summary>
        Public Sub DessinFluxFin()
            If mCC.mSelectedIndice > -1 Then
                If IADest IsNot Nothing Then
                    mIDDest = CType(IADest(mCC.mSelectedIndice), ICoucheItemMSH).Identifiant
                    IndexDest = mCC.mSelectedIndice
                    Appliquer()
                End If

            End If
        End Sub


        Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If Mode = ModeEnum.Aucun Then
                Exit Sub
            End If

            If e.Button = System.Windows.Forms.MouseButtons.Left Then




            End If
        End Sub
        ''' <summary>
        ''' A left click moves through the modes: Flux1 picks the origin and Flux2 picks the
        ''' destination and commits.
        ''' </summary>
        Private Sub P_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            If Mode = ModeEnum.Aucun Then
                Exit Sub
            End If
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                If Mode = ModeEnum.Flux1 Then
                    DessinFluxDebut()
                ElseIf Mode = ModeEnum.Flux2 Then
                    DessinFluxFin()

                End If
                mCC.P.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Refreshes the mode label and data panel on every move; the tooltip and preview run only
        ''' when no button is pressed.
        ''' </summary>
        Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            AfficheMode()


            mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
            If e.Button = System.Windows.Forms.MouseButtons.None Then
                ' IsCCHandled is set around the tooltip call, and any exception from it is
                ' discarded so mouse tracking goes on.
                Try
                    mCC.IsCCHandled = True
                    mCC.onMoveOnToolTip(e.X, e.Y)
                    mCC.IsCCHandled = False
                Catch ex As Exception

                End Try
                If Mode = ModeEnum.Flux2 Then
                    DessinFluxEnCours()
                End If
            End If

            mCC.P.Invalidate()
        End Sub

#End Region

#Region "Modes"
        ''' <summary>
        ''' Aucun makes the mouse handlers ignore input; Flux1 waits for the origin and Flux2 for
        ''' the destination.
        ''' </summary>
        Private Enum ModeEnum

            Aucun = 0

            Flux1
            Flux2

        End Enum
        Dim Mode As ModeEnum = ModeEnum.Flux1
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

        ''' <summary>
        ''' Four toolbar buttons share this handler and are told apart by their Tag; a Tag not
        ''' listed here does nothing.
        ''' </summary>
        Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton3.Click, HGButton118.Click, HGButton119.Click
            Dim but As HoverGradientButton
            but = sender
            ' Sender must be a HoverGradientButton whose Tag is not Nothing.
            Select Case but.Tag.ToString
                Case "C_NORMAL"

                    ' Leaves picking mode and gives the panel back to normal map interaction.
                    Mode = ModeEnum.Aucun

                    mCC.P.Cursor = System.Windows.Forms.Cursors.Default
                    RemoveHandlers()
                    AfficheMode()
                    mCC.P.Invalidate()
                Case "C_DESSIN"
                    ' Starts picking again from the origin layer.
                    Dim IA As IAttributable = mCC.GetIAttributable(mFlux.TypeDeFluORI, mFlux.GRORI)
                    If IA IsNot Nothing Then
                        IA.ActiverCouche()
                    End If
                    Mode = ModeEnum.Flux1


                    mCC.P.Cursor = Cursors.Cross



                    SetHandlers()
                    AfficheMode()
                    mCC.P.Invalidate()
                ' Deletes the current flow, then rebuilds the spatial index and bitmap and opens
                ' point data again; if mFlu is not in the collection, only the clearing and redraw
                ' happen.
                Case "C_SUPPRZONE"
                    If mFlu Is Nothing Then Exit Sub
                    Dim i As Integer = mFlux.IndexOf(mFlu)
                    If i > -1 Then
                        mFlux.Remove(i)
                    End If
                    mSelPoints.Clear()
                    mFlux.ReBuildSpatialIndex()
                    mFlux.RedrawFlux()
                    mCC.mCarte.RedrawBMPFinal()
                    OpenFluxPoints()
                    mCC.P.Invalidate()
                Case "C_FINALISER"
                    Appliquer()
            End Select

        End Sub


        ''' <summary>
        ''' Guard shared by the list and text-box handlers, because AddID_TextChanged sets
        ''' ListeID.Text, which could otherwise start the other handler during the update.
        ''' </summary>
        Dim IsLock As Boolean = False
#End Region


        ''' <summary>
        ''' Loads the chosen flow's IDs, layer indices and points so both the preview and the series
        ''' show; an unknown ID clears mFlu and refills the list.
        ''' </summary>
        Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
            If IsLock Then Exit Sub
            IsLock = True
            Dim alu As MyFlu = mFlux.Item(ListeID.Text)
            If alu IsNot Nothing Then
                mFlu = alu
                mIDOri = mFlu.IDOri
                mIDDest = mFlu.IDDest
                If IAOri IsNot Nothing Then
                    IndexOri = IAOri.GetIndexItem(mFlu.IDOri)
                End If
                If IADest IsNot Nothing Then
                    IndexDest = IADest.GetIndexItem(mFlu.IDDest)
                End If
                mSelPoints = mFlu.GetTriPointArray
            Else
                mFlu = Nothing
                ReInitLID()
            End If
            mCC.P.Invalidate()
            IsLock = False
        End Sub

        ''' <summary>
        ''' An existing ID selects that flow in the list and loads its points after making sure they
        ''' are open; any other text means a new flow, so the points are cleared.
        ''' </summary>
        Private Sub AddID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddID.TextChanged
            If IsLock Then Exit Sub
            IsLock = True
            Dim alu As MyFlu = mFlux.Item(AddID.Text)
            If alu IsNot Nothing Then
                ListeID.Text = AddID.Text
                mFlu = alu
                If Not mFlux.IsOpenPTS Then
                    mFlux.OpenPTS()
                End If
                mFlu.OpenPTS()
                mSelPoints = mFlu.GetTriPointArray

            Else
                mFlu = Nothing
                mSelPoints.Clear()
                ReInitLID()
            End If
            mCC.P.Invalidate()
            IsLock = False
        End Sub


        ''' <summary>
        ''' Creation mode fetches the flow by the AddID text, while edit mode keeps mFlu. A missing
        ''' flow is created only when both indices are set; otherwise the user sees a message and
        ''' False is returned. The commit itself needs both indices and both IDs; if any is missing,
        ''' True is returned with nothing changed.
        ''' </summary>
        Private Function Appliquer() As Boolean
            If Not IsModif Then mFlu = mFlux.Item(AddID.Text)

            If mFlu Is Nothing Then
                If IndexOri > -1 And IndexDest > -1 Then
                    ' New flow named by AddID, e.g. "A", added to the collection before its ends
                    ' are written.
                    mFlu = New MyFlu

                    mFlu.ID = AddID.Text
                    mFlu.oFs = mFlux
                    mFlu.IsDessine = True
                    mFlux.Add(mFlu)
                Else
                    MsgBox("Un flux doit posséder au minimum 2 points.", MsgBoxStyle.Information, "Information")
                    Return False
                End If
            End If
            If IndexOri > -1 And IndexDest > -1 And mIDOri <> "" And mIDDest <> "" Then

                mFlu.IDOri = mIDOri
                mFlu.IDDest = mIDDest
                mFlu.RecalculBounds()
                mFlu.IsDessine = True
                mFlux.ReBuildSpatialIndex()
                ReInitLID()
                ListeID.Text = AddID.Text
                OpenFluxPoints()


                mSelPoints.Clear()
                ' In creation mode mFlu is cleared so the next Appliquer looks up AddID again; in
                ' edit mode it stays the flow being edited.
                If Not IsModif Then mFlu = Nothing

                ' Resets the picking state and the origin layer for the next flow.
                mIDOri = ""
                mIDDest = ""
                IndexOri = -1
                IndexDest = -1
                Mode = ModeEnum.Flux1
                Dim IA As IAttributable = mCC.GetIAttributable(mFlux.TypeDeFluORI, mFlux.GRORI)
                If IA IsNot Nothing Then
                    IA.ActiverCouche()
                End If
                AfficheMode()

                Redraw()
            End If
            Return True
        End Function
        ''' <summary>
        ''' Closes only when Appliquer returns True.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            If Appliquer() Then Close()

        End Sub

        ''' <summary>
        ''' In creation mode, offers to delete the current flow by ID after confirmation; the window
        ''' closes in every case.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            If IsModif = False Then
                If mFlu IsNot Nothing Then
                    If MsgBox("Voulez-vous supprimer le flux " & mFlu.ID & "?", MsgBoxStyle.OkCancel, "Finalisation") = MsgBoxResult.Ok Then

                        mFlux.Remove(mFlu.ID)
                    End If
                End If

            End If
            Close()
        End Sub

    End Class

End Namespace
