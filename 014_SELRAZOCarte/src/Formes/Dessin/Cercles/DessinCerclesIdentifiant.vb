' A tool window for placing, editing and deleting named circles on a map layer. In drawing mode it
' takes over the map panel's mouse and paint events. A left click picks a centre, which is shown
' either as map-projection X/Y or converted to longitude/latitude, and the radius box sets a
' translucent preview drawn around it. The add and delete buttons write the fields into the circle
' collection by identifier, and choosing an identifier in the list loads that circle back into the
' fields. Writes made by code to the inputs are wrapped in IsLock so their change handlers don't
' feed back. On close the panel handlers are swapped back, the layer is redrawn and the parent
' form is shown again.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities

Imports Selrazo.Config
Imports Selrazo.Parseur.GeoProjections

Imports System.Drawing.Drawing2D

Namespace Formes.Dessin.Cercles
Partial Public Class DessinCerclesIdentifiant
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Variables"

    ''' <summary>
    ''' Parent form; it gets its identifier list refreshed whenever this one is, and it is made
    ''' visible again when this form closes.
    ''' </summary>
    Dim oParent As DessinCercles

    Dim mCC As CartesControl
    Friend mCercles As Selrazo.Carte.Couches.MyCercles

    Dim IsModif As Boolean = False

    ''' <summary>
    ''' Starts True so the handlers for TextChanged and CheckedChanged ignore the values set in the
    ''' constructor and in Load; it is cleared at the end of Load. Every write to TX, TY, Rayon or
    ''' IsLongLat made by code is wrapped in True/False.
    ''' </summary>
    Dim IsLock As Boolean = True

    Private Enum ModeEnum
        Aucun = 0
        DessinEnCours = 1
    End Enum

    Dim IsHandled As Boolean = False

    ''' <summary>
    ''' Starts in drawing mode, but the panel events only reach this form after SetHandlers has run
    ''' through the C_DESSIN button.
    ''' </summary>
    Dim Mode As ModeEnum = ModeEnum.DessinEnCours

    ''' <summary>
    ''' Selected centre in the map's own projection coordinates, never in longitude/latitude; it
    ''' stays Nothing until a click, a list selection or valid typed input sets it.
    ''' </summary>
    Dim mSelPoint As MyTriPoint

#End Region
    Public Sub New(ByVal oP As DessinCercles, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Vs As Selrazo.Carte.Couches.MyCercles)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        oParent = oP

        mCC = CC
        Me.mCercles = Vs

        ' IsLock is still True here, so unchecking does not run IsLongLat_CheckedChanged.
        IsLongLat.Checked = False

        LX.Text = "X"
        LY.Text = "Y"

        Me.TopMost = True
        Me.Owner = AppliForm

    End Sub

#Region "Formulaire"
    Private Sub DessinCerclesIdentifiants_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitLID()

        ' Default radius, set while IsLock is still True so TX_TextChanged does not try to parse
        ' TX/TY, which are still empty.
        Rayon.Text = "10000"

        IsLock = False
    End Sub

    ''' <summary>
    ''' Refills the identifier list in collection order, then does the same on the parent so both
    ''' lists stay in step.
    ''' </summary>
    Friend Sub ReInitLID()
        ListeID.Items.Clear()
        ListeID.BeginUpdate()
        For I As Integer = 0 To mCercles.Count - 1
            ListeID.Items.Add(mCercles(I).Identifiant)
        Next
        ListeID.EndUpdate()

        If Not oParent Is Nothing Then
            oParent.ReInitLID()
        End If
    End Sub

    ''' <summary>
    ''' The order matters: handlers are detached and Mode is set to Aucun before Redraw, so the
    ''' final repaint goes through the map control alone and without this form's markers.
    ''' </summary>
    Private Sub DessinCerclesIdentifiants_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If IsHandled Then
            RemoveHandlers()
        End If

        Mode = ModeEnum.Aucun

        Redraw()

        If Not oParent Is Nothing Then
            oParent.ReInitLID()
            oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Guarded by IsHandled so the panel events are never subscribed twice. mCC.RemoveHandlers is
    ''' called before attaching, and RemoveHandlers calls mCC.SetHandlers after detaching, so the
    ''' two sets always swap as a pair.
    ''' </summary>
    Private Sub SetHandlers()
        If Not IsHandled Then
            mCC.RemoveHandlers()

            'Ajout Evènements
            AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
            AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
            AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
            AddHandler mCC.P.Paint, AddressOf P_Paint

            AddHandler mCC.ZoomChanged, AddressOf ZoomChanged
            IsHandled = True
        End If
    End Sub

    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
            RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
            RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
            RemoveHandler mCC.P.Paint, AddressOf P_Paint

            RemoveHandler mCC.ZoomChanged, AddressOf ZoomChanged

            mCC.SetHandlers()

            IsHandled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Writes mSelPoint into TX/TY. In longitude/latitude mode the point first goes through
    ''' MyDISTANCE.ConversionDistancesEntree with the map unit, then is transformed from the map
    ''' projection into a projection fetched by ID and switched to longitude/latitude. If the
    ''' transform fails, the boxes keep their previous text.
    ''' </summary>
    Private Sub SetCoordonnees()
        If IsLongLat.Checked Then
            Dim PP As MyTriPoint = MyDISTANCE.ConversionDistancesEntree(mSelPoint, mCC.mCarte.Projection.Unite)

            Dim PR As New MyProjectionTransform

            Dim MyProjSrc As IProjection = mCC.mCarte.Projection
            Dim MyProjDest As IProjection = Declarations.Projections.ProjByID(1000)

            MyProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            PR.ProjectionSource = MyProjSrc
            PR.ProjectionDestination = MyProjDest

            Try
                Dim PPRes As MyTriPoint = PR.Transform(PP)

                IsLock = True
                TX.Text = PPRes.X.ToString
                TY.Text = PPRes.Y.ToString
                IsLock = False
            Catch ex As Exception

            End Try
        Else
            IsLock = True
            TX.Text = mSelPoint.X.ToString
            TY.Text = mSelPoint.Y.ToString
            IsLock = False
        End If
    End Sub

#End Region

#Region "Evènements Control"
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Return

        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left click in drawing mode turns the pixel position into map coordinates, which become the
    ''' new centre. The panel is repainted whatever button was released.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Return
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
                Dim MyPTP As New PointF(e.X, e.Y)
                mSelPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(MyPTP)

                SetCoordonnees()
            End If
        End If

        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Updates the map's status panel for the cursor position and refreshes the mode label on every
    ''' move.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)

        AfficheMode()
    End Sub

    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Aucun
                Label1.Text = "Aucune action"
            Case ModeEnum.DessinEnCours
                Label1.Text = "Dessin en cours"
        End Select
    End Sub

    Private Sub ZoomChanged()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Two-step progress bar around the redraw. The layer is attached to the map if it has no
    ''' parent yet, its own image is rebuilt, then the map's final bitmap is rebuilt, and the panel
    ''' is repainted.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()

        If mCercles.Carte Is Nothing Then
            mCercles.SetParentCarte(mCC.mCarte)
        End If

        mCercles.RedrawIABase()

        mCC.mCarte.RedrawBMPFinal()

        mCC.onFinProgress()

        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Replaces the panel's painting while handlers are attached: the map first, then the overlay
    ''' on top.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        mCC.mCarte.Draw(e.Graphics)

        DrawPoints(e.Graphics)
    End Sub

    ''' <summary>
    ''' One MyPuce is reused for every shape, so colour and opacity must be set before each use.
    ''' That is why the marker resets Opacite to 100 after the preview set it to 30.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim MyP As New MyPuce
        MyP.Back.Interieur.Col1 = Color.Red
        MyP.Back.Interieur.IsDegrade = True
        MyP.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
        MyP.Back.Interieur.IsBack = True

        MyP.Back.Bord.Color1 = Color.Orange
        MyP.Back.Bord.IsBord = True

        For I As Integer = 0 To mCercles.Count - 1
            Dim MyCercle As Carte.Couches.MyCercle = mCercles(I)

            MyCercle.Draw(g)

            Dim MyCoordonnees As MyTriPoint = MyCercle.GetPosition
            ' 8×8 square centred on the circle's position, filled with the red gradient and
            ' bordered in orange.
            Dim MyRect As New Rectangle(MyCoordonnees.X - 4, MyCoordonnees.Y - 4, 8, 8)
            MyP.Back.Interieur.DrawDisque(g, MyRect)
            MyP.Back.Bord.DrawDisque(g, MyRect)
        Next

        If Not mSelPoint Is Nothing Then
            Dim Pt As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)

            Dim PtRect As New Rectangle(Pt.X - 5, Pt.Y - 5, 10, 10)

            ' The preview needs all three fields to parse and a positive radius. Example: centre
            ' at pixel (200,150) with GetRayonCarte = 40 gives the rectangle (160,110,80,80).
            If IsValideNumber() AndAlso GetRayon() > 0 Then
                Dim MyRS As Double = GetRayonCarte()

                Dim MyRectangleSelection As New Rectangle(Pt.X - MyRS, Pt.Y - MyRS, 2 * MyRS, 2 * MyRS)

                MyP.Back.Interieur.Col1 = Color.LightGreen
                MyP.Back.Interieur.Opacite = 30
                MyP.Back.Interieur.DrawDisque(g, MyRectangleSelection)
                MyP.Back.Bord.DrawDisque(g, MyRectangleSelection)
            End If

            MyP.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            MyP.Back.Interieur.Opacite = 100

            MyP.Back.Interieur.DrawDisque(g, PtRect)
            MyP.Back.Bord.DrawDisque(g, PtRect)
        End If
    End Sub

    ''' <summary>
    ''' Shared by TX, TY and Rayon. When all three parse, the centre is recomputed from the boxes so
    ''' typing moves the preview live. Partial input such as "-" leaves the previous centre and
    ''' skips the repaint.
    ''' </summary>
    Private Sub TX_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TX.TextChanged, TY.TextChanged, Rayon.TextChanged
        If IsLock Then Return

        If IsValideNumber() Then
            mSelPoint = GetReelCoordonnees()

            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        ' Looks the circle up by the identifier text. If a circle is found, its coordinates and
        ' radius are loaded into the fields.
        Dim CP As Selrazo.Carte.Couches.MyCercle = mCercles(ListeID.Text)

        If Not CP Is Nothing Then
            mSelPoint = CP.Coord.Clone

            IsLock = True
            Rayon.Text = CP.Rayon.ToString
            IsLock = False

            ' SetCoordonnees fills TX/TY, possibly converted to longitude/latitude. mSelPoint is
            ' then read back from those boxes so the stored centre matches exactly what is
            ' displayed.
            SetCoordonnees()

            mSelPoint = GetReelCoordonnees()
        End If
    End Sub

    Private Sub IsLongLat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLongLat.CheckedChanged
        If IsLock Then Return

        ' Longitude/latitude mode needs a map projection. Without one, a warning is shown and the
        ' box is unchecked under IsLock so this handler doesn't run again.
        If IsLongLat.Checked = True Then
            If mCC.mCarte.Projection Is Nothing Then
                LANGMESSAGES.GetAvertissement("Carte.150")

                IsLock = True
                IsLongLat.Checked = False
                IsLock = False

                Exit Sub
            End If

            LX.Text = "Longitude"
            LY.Text = "Latitude"
        Else
            LX.Text = "X"
            LY.Text = "Y"
        End If

        ' Re-displays the current centre in the newly chosen coordinate system; mSelPoint itself
        ' stays in map coordinates.
        If Not mSelPoint Is Nothing Then
            SetCoordonnees()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Dots are replaced with commas before IsNumeric, so either separator is accepted when the
    ''' current culture uses a comma. Or evaluates all three tests, and any single failure returns
    ''' False.
    ''' </summary>
    Private Function IsValideNumber() As Boolean
        Dim TXT As String = TX.Text
        Dim TYT As String = TY.Text
        Dim RAY As String = Rayon.Text

        TXT = TXT.Replace(".", ",")
        TYT = TYT.Replace(".", ",")
        RAY = RAY.Replace(".", ",")

        If Not IsNumeric(TXT) Or Not IsNumeric(TYT) Or Not IsNumeric(RAY) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks, in order: identifier present, fields filled, numbers parse, radius strictly
    ''' positive, then ranges in longitude/latitude mode. Each failure shows one message and stops
    ''' there.
    ''' </summary>
    Private Function IsValide() As Boolean
        If AddID.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.166")
            Return False
        End If

        If TX.Text = "" Or TY.Text = "" Or Rayon.Text = "" Then
            MsgBox("Vous devez saisir des coordonnées pour le cercle !", MsgBoxStyle.Information, "Ajout de cercle")
            Return False
        End If

        If Rayon.Text = "" Then
            MsgBox("Vous devez saisir un rayon pour le cercle !", MsgBoxStyle.Information, "Ajout de cercle")
            Return False
        End If

        Dim TXT As String = TX.Text
        Dim TYT As String = TY.Text
        Dim RAY As String = Rayon.Text

        TXT = TXT.Replace(".", ",")
        TYT = TYT.Replace(".", ",")
        RAY = RAY.Replace(".", ",")

        If Not IsNumeric(TXT) Or Not IsNumeric(TYT) Then
            MsgBox("Vous devez saisir des coordonnées numériques pour le cercle !", MsgBoxStyle.Information, "Ajout de cercle")
            Return False
        End If

        If Not IsNumeric(RAY) Then
            MsgBox("Vous devez saisir une valuer numérique pour le rayon !", MsgBoxStyle.Information, "Ajout de cercle")
            Return False
        End If

        Dim VX As Double = CDbl(TXT)
        Dim VY As Double = CDbl(TYT)
        Dim VR As Double = CDbl(RAY)

        If Not (VR > 0) Then
            MsgBox("Vous devez saisir une valeur numérique positive pour le rayon !", MsgBoxStyle.Information, "Ajout de cercle")
            Return False
        End If

        If IsLongLat.Checked Then
            ' The lower bound is excluded and the upper bound included: -180 is rejected and 180
            ' is accepted. Latitude follows the same rule with -90 and 90.
            If VX <= -180 Or VX > 180 Then
                MsgBox("La longitude du point doit être comprise entre -180 et 180 !", MsgBoxStyle.Information, "Ajout de point")
                Return False
            End If

            If VY <= -90 Or VY > 90 Then
                MsgBox("La latitude du point doit être comprise entre -90 et 90 !", MsgBoxStyle.Information, "Ajout de point")
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Assumes Rayon parses; callers check IsValideNumber or IsValide first.
    ''' </summary>
    Private Function GetRayon() As Double
        Dim RAY As String = Rayon.Text

        RAY = RAY.Replace(".", ",")

        Dim VR As Double = CDbl(RAY)

        Return VR
    End Function
    ''' <summary>
    ''' Converts the entered radius into pixels on the map box, measured along X from the selected
    ''' point, so the preview grows when zooming in.
    ''' </summary>
    Private Function GetRayonCarte() As Double
        Dim PtC As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
        Dim PtR As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(mSelPoint.X + GetRayon(), mSelPoint.Y))
        Return Math.Abs(PtR.X - PtC.X)
    End Function

    ''' <summary>
    ''' Converts a typed point to panel pixels. In longitude/latitude mode it first goes from the
    ''' longitude/latitude projection into the map projection. If that transform fails, the default
    ''' PointF (0,0) is returned.
    ''' </summary>
    Private Function GetPointCarte(ByVal PtReel As MyTriPoint) As PointF
        Dim VX As Double = PtReel.X
        Dim VY As Double = PtReel.Y

        Dim Pt As New PointF

        If IsLongLat.Checked = True Then
            Dim PT1 As MyTriPoint = New MyTriPoint(VX, VY)

            Dim PR As New MyProjectionTransform

            Dim MyProjSrc As IProjection = Declarations.Projections.ProjByID(1000)

            MyProjSrc.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            Dim MyProjDest As IProjection = mCC.mCarte.Projection

            PR.ProjectionSource = MyProjSrc
            PR.ProjectionDestination = MyProjDest

            Try
                Dim PTRes As MyTriPoint = PR.Transform(PT1)
                Dim PT2 As MyTriPoint = New MyTriPoint(PTRes.X, PTRes.Y)
                Pt = mCC.mCarte.GetPTPBoxFromReelCoordonnees(PT2)
            Catch ex As Exception
                Return Pt
            End Try
        Else
            Pt = mCC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(VX, VY))
        End If

        Return Pt
    End Function

    Private Function GetPointCarte() As PointF
        Dim TXT As String = TX.Text
        Dim TYT As String = TY.Text

        TXT = TXT.Replace(".", ",")
        TYT = TYT.Replace(".", ",")

        Dim VX As Double = CDbl(TXT)
        Dim VY As Double = CDbl(TYT)

        Return GetPointCarte(New MyTriPoint(VX, VY))
    End Function

    ''' <summary>
    ''' Reverse of SetCoordonnees: turns TX/TY into map coordinates. In longitude/latitude mode a
    ''' failed transform yields (0,0) instead of throwing. CDbl throws if the boxes don't parse.
    ''' </summary>
    Private Function GetReelCoordonnees() As MyTriPoint
        Dim TXT As String = TX.Text
        Dim TYT As String = TY.Text

        TXT = TXT.Replace(".", ",")
        TYT = TYT.Replace(".", ",")

        Dim VX As Double = CDbl(TXT)
        Dim VY As Double = CDbl(TYT)

        Dim PtCarte As MyTriPoint

        Dim Pt As New Point

        If IsLongLat.Checked = True Then
            Dim PT1 As MyTriPoint = New MyTriPoint(VX, VY)

            Dim PR As New MyProjectionTransform

            Dim MyProjSrc As IProjection = Declarations.Projections.ProjByID(1000)

            MyProjSrc.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            Dim MyProjDest As IProjection = mCC.mCarte.Projection

            PR.ProjectionSource = MyProjSrc
            PR.ProjectionDestination = MyProjDest

            Try
                Dim PT2 As MyTriPoint = PR.Transform(PT1)
                PtCarte = PT2
            Catch ex As Exception
                PtCarte = New MyTriPoint(0, 0)
            End Try
        Else
            Return New MyTriPoint(VX, VY)
        End If

        Return PtCarte
    End Function

    ''' <summary>
    ''' Position as a fraction of the map's current Bounds. For example, Left 100 and Width 400 with
    ''' X 300 give 0.5.
    ''' </summary>
    Private Function GetPointPctCarte(ByVal PtCarte As PointF) As PointF
        Dim MyRect As MyRectangleF = mCC.mCarte.Bounds

        Dim VX As Double = (PtCarte.X - MyRect.Left) / MyRect.Width
        Dim VY As Double = (PtCarte.Y - MyRect.Top) / MyRect.Height

        Dim Pt As New PointF(VX, VY)

        Return Pt
    End Function

    ''' <summary>
    ''' Same as above but against OrigineBounds and in map coordinates. For example, Left 0 and
    ''' Width 1000 with X 250 give 0.25.
    ''' </summary>
    Private Function GetPctFromReel(ByVal PtReel As MyTriPoint) As MyTriPoint
        Dim MyRect As MyRectangleF = mCC.mCarte.OrigineBounds

        Dim VX As Double = (PtReel.X - MyRect.Left) / MyRect.Width
        Dim VY As Double = (PtReel.Y - MyRect.Top) / MyRect.Height

        Return New MyTriPoint(VX, VY)
    End Function

    Private Sub AjouterPoint()
        If IsValide() Then

            Dim Rayon As Double

            Dim V1 As MyTriPoint = GetReelCoordonnees()
            ' The radius is stored as MyTriPoint.Distance between the centre and a point shifted
            ' by the typed radius along X, both in map coordinates. Example: centre (1000,2000)
            ' and radius 10000 compare against (11000,2000).
            Dim V2 As MyTriPoint = New MyTriPoint(V1.X + GetRayon, V1.Y)

            Rayon = MyTriPoint.Distance(V1, V2)

            ' An existing identifier is updated in place and the list is left unchanged. A new one
            ' is added and the list rebuilt. Setting ListeID.Text then selects the new identifier,
            ' which can reload the fields from the stored circle.
            If mCercles.ItemExiste(AddID.Text) Then
                Dim MyCercle As Carte.Couches.MyCercle = mCercles(AddID.Text)
                MyCercle.Coord = V1
                MyCercle.Rayon = Rayon
                MyCercle.IsDessine = True
            Else
                Dim MyCercle As New Carte.Couches.MyCercle

                MyCercle.IsDessine = True
                MyCercle.Identifiant = AddID.Text
                MyCercle.Coord = V1
                MyCercle.Rayon = Rayon
                MyCercle.Parent = mCercles

                mCercles.AddIfNotExist(MyCercle)
                ReInitLID()

                ListeID.Text = AddID.Text
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes by the identifier typed in AddID, not by the list selection. An unknown or empty
    ''' identifier does nothing.
    ''' </summary>
    Private Sub SupprimerPoint()
        If AddID.Text <> "" Then
            If mCercles.ItemExiste(AddID.Text) Then
                mCercles.Remove(AddID.Text)
                mCercles.IsRecreerSelrazo = False
                ReInitLID()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The four buttons share this handler and are told apart by their Tag strings. C_NORMAL leaves
    ''' drawing mode and hands the panel back to the map control. C_DESSIN enters drawing mode and
    ''' takes the panel over with a cross cursor.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton6.Click, HoverGradientButton4.Click, HoverGradientButton3.Click, HGButton117.Click
        Dim CB As Windows.Forms.HoverGradientButton = sender
        Dim Tag As String = CB.Tag.ToString

        If Tag = "C_AJOUTER" Then
            AjouterPoint()
            mCC.P.Invalidate()
        ElseIf Tag = "C_SUPPRPT" Then
            SupprimerPoint()
            mCC.P.Invalidate()
        ElseIf Tag = "C_NORMAL" Then
            Mode = ModeEnum.Aucun
            mCC.P.Cursor = Cursors.Default

            RemoveHandlers()

            AfficheMode()
            mCC.P.Invalidate()
        ElseIf Tag = "C_DESSIN" Then
            Mode = ModeEnum.DessinEnCours
            mCC.P.Cursor = Cursors.Cross

            SetHandlers()
            AfficheMode()
            mCC.P.Invalidate()
        End If
    End Sub

End Class
End Namespace
