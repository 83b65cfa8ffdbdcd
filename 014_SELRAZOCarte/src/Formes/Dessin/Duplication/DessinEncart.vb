' Edits one duplicated-map inset: a screen rectangle (ScreenBounds) that shows the area around a
' real-coordinate centre (Centre), scaled by a ratio (mRapport). While the form is open, it
' detaches the map control's own mouse and paint handlers and attaches its own. Clicks and drags
' then set the origin centre, the inset position or one of the two rectangles, according to Mode.
' Numeric boxes, check boxes, combos and style buttons write straight into mEncart and repaint.
' IsLock stops control events from writing back while ReinitEncart refills the controls. On
' closing, the map control's handlers are restored and both rectangles are re-added to the map's
' FilesID list for a partial redraw.
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports System.Math

Namespace Formes.Dessin.Duplication
Partial Public Class DessinEncart
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The list form that opened this one; it stays Nothing with the two-argument constructor, so
    ''' each use is checked first.
    ''' </summary>
    Private oParent As DessinEncarts
    Private mCC As ICarteControl
    Friend mEncarts As MyEncarts
    Friend mEncart As MyEncart

    ''' <summary>
    ''' Selects which part of the inset the mouse edits; Aucun is set by C_NORMAL and on closing.
    ''' </summary>
    Private Enum ModeEnum
        Aucun = 0
        PositionOrigine
        PositionDestination
        BoundsOrigine
        BoundsDestination
    End Enum

    ''' <summary>
    ''' Starts True so that control events raised while the form loads and fills itself are ignored;
    ''' Load clears it at the end.
    ''' </summary>
    Private IsLock As Boolean = True
    Private IsModif As Boolean = False
    ''' <summary>
    ''' Start and current corners of a left-button drag, in picture coordinates; both are reset to
    ''' (0,0) after each release.
    ''' </summary>
    Private mPoint As Point = New Point
    Private mPoint2 As Point = New Point
    ''' <summary>
    ''' True while this form's handlers are attached to the picture; it keeps attach and detach from
    ''' running twice.
    ''' </summary>
    Friend IsHandled As Boolean = False
    ''' <summary>
    ''' Starts at PositionOrigine, which matches the cross cursor set in Load.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.PositionOrigine
#Region "Constructeur"
    ''' <summary>
    ''' Clears the map's FilesID list and marks both the inset rectangle and its origin rectangle in
    ''' it. MX and MY share one handler because both feed the margin.
    ''' </summary>
    Public Sub New(ByVal oP As DessinEncarts, ByVal Encarts As MyEncarts, ByVal Encart As MyEncart)
        InitializeComponent()
        oParent = oP
        mCC = Encarts.oC.Picture
        mEncarts = Encarts
        mEncart = Encart
        mCC.Carte.FilesID.Clear()
        mCC.Carte.AddFilesID(mEncart.ScreenBounds.ToRectangle)
        mCC.Carte.AddFilesID(mEncart.OrigineScreenBounds)
        IsModif = True
        Me.TopMost = True
        Me.Owner = mCC.AppliForm
        AddHandler MY.ValueChanged, AddressOf MX_ValueChanged
        AddHandler MX.ValueChanged, AddressOf MX_ValueChanged
    End Sub
    ''' <summary>
    ''' Same setup without a parent form; the inset fields and window settings are set only when
    ''' Encarts is given.
    ''' </summary>
    Public Sub New(ByVal Encarts As MyEncarts, ByVal Encart As MyEncart)
        InitializeComponent()
        If Encarts IsNot Nothing Then
            mCC = Encarts.oC.Picture
            mEncarts = Encarts
            mEncart = Encart
            mCC.Carte.FilesID.Clear()
            mCC.Carte.AddFilesID(mEncart.ScreenBounds.ToRectangle)
            mCC.Carte.AddFilesID(mEncart.OrigineScreenBounds)
            IsModif = True
            Me.TopMost = True
            Me.Owner = mCC.AppliForm
        End If
        AddHandler MY.ValueChanged, AddressOf MX_ValueChanged
        AddHandler MX.ValueChanged, AddressOf MX_ValueChanged
    End Sub
#End Region

    ''' <summary>
    ''' The combos are filled with enum names, and ReinitEncart then replaces their text with the
    ''' inset's values. IsLock is still True here, so none of these changes write back.
    ''' </summary>
    Private Sub DessinEncart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LForme.Items.Clear()
        For Each s As String In [Enum].GetNames(GetType(MyEncart.TypeBackground))
            LForme.Items.Add(s)
        Next
        LForme.Text = LForme.Items.Item(0)

        Position.Items.Clear()
        For Each s As String In [Enum].GetNames(GetType(MyTexte.TypePositionTexte))
            Position.Items.Add(s)
        Next
        Position.Text = Position.Items.Item(0)

        ReinitEncart()
        mCC.Picture.Cursor = Cursors.Cross

        SetHandlers()
        IsLock = False
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' Handlers are removed first so the map control gets its own back. The inset is then redrawn
    ''' and both rectangles re-added to FilesID before the partial redraw, and the parent form is
    ''' shown again.
    ''' </summary>
    Private Sub DessinEncart_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsHandled Then RemoveHandlers()
        Mode = ModeEnum.Aucun
        If oParent IsNot Nothing Then
            oParent.ReInitLGR()
        End If

        mEncart.Redraw()
        mCC.Carte.AddFilesID(mEncart.ScreenBounds.ToRectangle)
        mCC.Carte.AddFilesID(mEncart.OrigineScreenBounds)
        mCC.Carte.RedrawBMPFinalPartiel()
        mEncarts.oC.Invalidate()
        If oParent IsNot Nothing Then oParent.Visible = True
    End Sub
    ''' <summary>
    ''' The map control's own handlers are detached before these are attached, so only one set
    ''' reacts to the picture. The IsHandled guard stops repeated mode clicks from attaching each
    ''' handler again, which would make it fire more than once.
    ''' </summary>
    Private Sub SetHandlers()
        If Not IsHandled Then
            mCC.RemoveHandlers()
            AddHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
            AddHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
            AddHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
            AddHandler mCC.Picture.Paint, AddressOf P_Paint
            IsHandled = True
        End If
    End Sub
    ''' <summary>
    ''' Reverses SetHandlers and gives the picture back to the map control's handlers.
    ''' </summary>
    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
            RemoveHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
            RemoveHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
            RemoveHandler mCC.Picture.Paint, AddressOf P_Paint
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the inset's state into the controls; callers set IsLock around it so the ValueChanged
    ''' events this raises do not write half-updated values back. The buttons receive clones of the
    ''' styles, not the inset's own objects.
    ''' </summary>
    Private Sub ReinitEncart()
        RGR.Text = mEncart.mRapport.ToString
        X.Value = mEncart.ScreenBounds.X
        Y.Value = mEncart.ScreenBounds.Y
        L.Value = mEncart.ScreenBounds.Width
        H.Value = mEncart.ScreenBounds.Height
        MX.Value = mEncart.mMarge.Width
        MY.Value = mEncart.mMarge.Height

        LForme.Text = mEncart.Forme.ToString
        Position.Text = mEncart.mPositionTexte.ToString

        IsBordDestination.Checked = mEncart.IsBackEncart
        IsBordOrigine.Checked = mEncart.IsBackOrigine

        IsTexte.Checked = mEncart.IsTexte

        Button1.IsBack = True

        Button3.IsBack = True

        Button4.IsTexte = True

        Button1.Back = DirectCast(mEncart.BackOrigine.Clone, Selrazo.Config.IBackground)
        Button3.Back = DirectCast(mEncart.BackEncart.Clone, Selrazo.Config.IBackground)
        Button4.Texte = DirectCast(mEncart.mTexte.Clone, Selrazo.Config.ITexte)
    End Sub
    ''' <summary>
    ''' Applies the dragged rectangle as the new inset bounds only if both its width and height are
    ''' non-zero; a drag from (10,20) to (110,20) is ignored because the Y values are equal.
    ''' </summary>
    Private Sub GestionBoundsDestinationFin()
        If Not mPoint.X = mPoint2.X And Not mPoint.Y = mPoint2.Y Then
            mEncart.ScreenBounds = New MyRectangleF(New MyTriPoint(mPoint.X, mPoint.Y), _
                                                    New MyTriPoint(mPoint2.X, mPoint2.Y))
            IsLock = True
            ReinitEncart()
            IsLock = False
        End If
    End Sub
    ''' <summary>
    ''' A change in any of the four boxes rebuilds the whole ScreenBounds from all four values.
    ''' </summary>
    Private Sub X_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles H.ValueChanged, L.ValueChanged, Y.ValueChanged, X.ValueChanged
        If IsLock Then Exit Sub
        If mEncart Is Nothing Then Exit Sub
        mEncart.ScreenBounds = New MyRectangleF(X.Value, Y.Value, L.Value, H.Value)
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' MX and MY give the margin between the inset and its caption.
    ''' </summary>
    Private Sub MX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLock Then Exit Sub
        If mEncart Is Nothing Then Exit Sub
        mEncart.mMarge = New Size(MX.Value, MY.Value)
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' Dots are turned into the current culture's decimal separator, so "2.5" also parses where the
    ''' separator is a comma. Non-numeric or non-positive text is ignored; a valid ratio recomputes
    ''' the origin rectangle.
    ''' </summary>
    Private Sub RGR_TextChanged(sender As Object, e As System.EventArgs) Handles RGR.TextChanged
        If IsLock Then Exit Sub
        If mEncart Is Nothing Then Exit Sub
        Dim r As Double
        Dim sr As String = RGR.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If Not IsNumeric(sr) Then Exit Sub
        r = CDbl(sr)
        If r > 0 Then
            mEncart.mRapport = r
            mEncart.OrigineScreenBounds = mEncart.GetScreenRectangleOrigine
            mCC.Picture.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' The check boxes and combos write into the inset only when IsLock is False.
    ''' </summary>
    Private Sub IsBordOrigine_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBordOrigine.CheckedChanged
        If IsLock Then Exit Sub
        mEncart.IsBackOrigine = IsBordOrigine.Checked
        mCC.Picture.Invalidate()
    End Sub
    Private Sub IsBordDestination_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBordDestination.CheckedChanged
        If IsLock Then Exit Sub
        mEncart.IsBackEncart = IsBordDestination.Checked
        mCC.Picture.Invalidate()
    End Sub
    Private Sub IsTexte_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsTexte.CheckedChanged
        If IsLock Then Exit Sub
        mEncart.IsTexte = IsTexte.Checked
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' The form is hidden while SetBackgroundSimple runs. The button preview is then refreshed with
    ''' a clone of the inset's style.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Visible = False
        mEncart.BackOrigine.SetBackgroundSimple()
        Me.Visible = True
        Button1.Back = DirectCast(mEncart.BackOrigine.Clone, Selrazo.Config.IBackground)
        mCC.Picture.Invalidate()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Visible = False
        mEncart.BackEncart.SetBackgroundSimple()
        Me.Visible = True
        Button3.Back = DirectCast(mEncart.BackEncart.Clone, Selrazo.Config.IBackground)
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' Only enabled when text is shown; the preview is refreshed only if SetProprietes returns
    ''' True.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        If IsTexte.Checked Then
            Me.Visible = False
            Dim IsValide As Boolean = mEncart.mTexte.SetProprietes(False, False)
            Me.Visible = True
            If IsValide Then
                Button4.Texte = DirectCast(mEncart.mTexte.Clone, Selrazo.Config.ITexte)
                mCC.Picture.Invalidate()
            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler for both combos: whichever one changes, both texts are parsed into the inset's
    ''' shape and text position.
    ''' </summary>
    Private Sub LForme_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LForme.SelectedIndexChanged, Position.SelectedIndexChanged
        If IsLock Then Exit Sub
        [Enum].TryParse(Of MyEncart.TypeBackground)(LForme.Text, mEncart.Forme)
        [Enum].TryParse(Of MyTexte.TypePositionTexte)(Position.Text, mEncart.mPositionTexte)
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' In the bounds modes a drag draws the rectangle from mPoint to mPoint2; the release applies
    ''' the click or the rectangle to the mode's part of the inset.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Both points start at the click, so a click with no movement gives a zero-size rectangle,
        ' which the bounds modes ignore.
        If e.Button <> MouseButtons.Left Then Exit Sub
        mPoint = e.Location
        mPoint2 = e.Location
    End Sub
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The map data under the cursor is always shown; only a left-button drag moves mPoint2 and
        ' repaints.
        mCC.AfficheDonnesPanel(mCC.Carte, e.X, e.Y)
        If e.Button = MouseButtons.Left Then
            mPoint2 = e.Location
            mCC.Picture.Invalidate()
        End If
    End Sub
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        mPoint2 = e.Location
        ' The inset's size is read before any mode changes it; the destination and ratio cases
        ' depend on the old size.
        Dim W As Double = mEncart.ScreenBounds.Width
        Dim Ht As Double = mEncart.ScreenBounds.Height
        Select Case Mode
            Case ModeEnum.PositionOrigine
                ' The click is the centre of the duplicated area.
                mEncart.Centre = mCC.Carte.GetReelCoordonneesFromPTPBox(New PointF(e.X, e.Y))
            Case ModeEnum.PositionDestination
                ' The inset keeps its size and is centred on the click.
                mEncart.ScreenBounds = New MyRectangleF(e.X - W / 2, e.Y - Ht / 2, W, Ht)
            Case ModeEnum.BoundsOrigine
                ' The rectangle is the duplicated area: its centre and the ratio of the inset's
                ' width to its width.
                If mPoint.X <> mPoint2.X And mPoint.Y <> mPoint2.Y Then
                    mEncart.Centre = mCC.Carte.GetReelCoordonneesFromPTPBox(New PointF((mPoint.X + mPoint2.X) / 2, (mPoint.Y + mPoint2.Y) / 2))
                    mEncart.mRapport = W / Abs(mPoint2.X - mPoint.X)
                End If
            Case ModeEnum.BoundsDestination
                GestionBoundsDestinationFin()
        End Select
        ' The origin rectangle is always recomputed from the centre and ratio. The controls are
        ' refilled under IsLock, and the drag points are cleared so the selection rectangle
        ' disappears.
        mEncart.OrigineScreenBounds = mEncart.GetScreenRectangleOrigine
        IsLock = True
        ReinitEncart()
        IsLock = False
        mPoint = New Point
        mPoint2 = New Point
        mCC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' The map is drawn first, then the markers and rectangles, so the selection lies on top.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        mCC.Carte.Draw(e.Graphics)
        Me.DrawPoints(e.Graphics)
        Me.DrawRectangleSelection(e.Graphics)
    End Sub
    ''' <summary>
    ''' The live drag rectangle is drawn in the "Selection" style only in the two bounds modes;
    ''' after release it has zero size.
    ''' </summary>
    Private Sub DrawRectangleSelection(ByVal g As Graphics)
        Select Case Mode
            Case ModeEnum.BoundsOrigine
                Dim oE As New MyRectangleF(New MyTriPoint(mPoint.X, mPoint.Y), _
                                           New MyTriPoint(mPoint2.X, mPoint2.Y))
                Dim oBack As New MyBackground("Selection")
                oBack.Interieur.DrawRectangle(g, oE.ToRectangle)

            Case ModeEnum.BoundsDestination
                Dim oE As New MyRectangleF(New MyTriPoint(mPoint.X, mPoint.Y), _
                                           New MyTriPoint(mPoint2.X, mPoint2.Y))
                Dim oBack As New MyBackground("Selection")
                oBack.Interieur.DrawRectangle(g, oE.ToRectangle)
        End Select
    End Sub
    ''' <summary>
    ''' An 8×8 disc marks the point being edited. In PositionOrigine this is the origin centre,
    ''' converted from real coordinates to the picture; in PositionDestination it is the inset's
    ''' centre. For example, a centre at (50,60) gives Rectangle(46,56,8,8).
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim oPuce As New MyPuce("Selection")
        Select Case Mode
            Case ModeEnum.PositionOrigine
                Dim p As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(mEncart.Centre)
                Dim r As Rectangle = New Rectangle(p.X - 4, p.Y - 4, 8, 8)
                oPuce.Back.Interieur.DrawDisque(g, r)
                oPuce.Back.Bord.DrawDisque(g, r)

            Case ModeEnum.PositionDestination
                Dim p As PointF = mEncart.ScreenBounds.Centre.ToPointF
                Dim r As Rectangle = New Rectangle(p.X - 4, p.Y - 4, 8, 8)
                oPuce.Back.Interieur.DrawDisque(g, r)
                oPuce.Back.Bord.DrawDisque(g, r)

        End Select
        ' Both rectangles are drawn in every mode with their own styles: as rectangles when Forme
        ' is Rectangle, otherwise as discs fitted to the same bounds.
        Dim ro As Rectangle = mEncart.GetScreenRectangleOrigine
        Dim rd As Rectangle = mEncart.ScreenBounds.ToRectangle
        If mEncart.Forme = MyEncart.TypeBackground.Rectangle Then
            mEncart.BackEncart.Interieur.DrawRectangle(g, rd)
            mEncart.BackEncart.Bord.DrawRectangle(g, rd)
            mEncart.BackOrigine.Interieur.DrawRectangle(g, ro)
            mEncart.BackOrigine.Bord.DrawRectangle(g, ro)
        Else
            mEncart.BackEncart.Interieur.DrawDisque(g, rd)
            mEncart.BackEncart.Bord.DrawDisque(g, rd)
            mEncart.BackOrigine.Interieur.DrawDisque(g, ro)
            mEncart.BackOrigine.Bord.DrawDisque(g, ro)
        End If

    End Sub

    ''' <summary>
    ''' The mode buttons are told apart by their Tag. C_NORMAL detaches the handlers so the map
    ''' control behaves as usual; each other tag sets its mode and reattaches them.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton1.Click, HoverGradientButton2.Click, HoverGradientButton3.Click, HoverGradientButton4.Click, HoverGradientButton5.Click
        Dim oH As Selrazo.Windows.Forms.HoverGradientButton = DirectCast(sender, Selrazo.Windows.Forms.HoverGradientButton)
        Dim s As String = oH.Tag.ToString
        Select Case s
            Case "C_NORMAL"
                Mode = ModeEnum.Aucun
                mCC.Picture.Cursor = Cursors.Default
                RemoveHandlers()
                mCC.Picture.Invalidate()
            Case "C_POSITION"
                Mode = ModeEnum.PositionOrigine
                mCC.Picture.Cursor = Cursors.Cross
                SetHandlers()
                mCC.Picture.Invalidate()
            Case "C_POSITIONDEST"
                Mode = ModeEnum.PositionDestination
                mCC.Picture.Cursor = Cursors.Cross
                SetHandlers()
                mCC.Picture.Invalidate()
            Case "C_BOUNDSORIGINE"
                Mode = ModeEnum.BoundsOrigine
                mCC.Picture.Cursor = Cursors.Cross
                SetHandlers()
                mCC.Picture.Invalidate()
            Case "C_BOUNDSDESTINATION"
                Mode = ModeEnum.BoundsDestination
                mCC.Picture.Cursor = Cursors.Cross
                SetHandlers()
                mCC.Picture.Invalidate()
        End Select
    End Sub
    ''' <summary>
    ''' Cancel only closes the form. Closing then runs as it does for any other close, keeping the
    ''' values already written into mEncart.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
End Namespace
