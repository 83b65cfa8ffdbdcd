' A dialog for laying out a legend's items by dragging them on the panel P over a 20-pixel dot
' grid. The constructor works on a clone of the given legend, so the caller's legend is untouched
' until it reads the public mLegend after an OK result. A left-button press picks the item under
' the cursor. Moving the mouse snaps that item to the grid and frames the item under the cursor in
' red. Button1 shifts all items so their smallest coordinates become zero.
Imports System.Windows.Forms
Imports System.Drawing
Namespace Formes.Proprietes
Partial Public Class LegendesPositionsRelatives
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Holds the edited copy. It is also the dialog's result for the caller to read.
    ''' </summary>
    Public mLegend As Carte.Legendes.MyLegends

#Region "initialisations"
    ''' <summary>
    ''' Is set and cleared in Initialisation, but nothing here reads it.
    ''' </summary>
    Private Lock As Boolean = False
    Private mRectOn As Rectangle = New Rectangle
    ''' <summary>
    ''' The item being dragged. It is set on a left press over an item and cleared on a left release
    ''' over an item.
    ''' </summary>
    Private onItem As Carte.Legendes.MyLegend
    Public Sub New(ByVal Leg As Carte.Legendes.MyLegends)
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()
        If Not Leg Is Nothing Then mLegend = Leg.Clone
        AddHandler P.Paint, AddressOf P_Paint
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler Button1.Click, AddressOf Button1_Click
    End Sub

    Private Sub LegendesPositionsRelatives_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Guarantees a legend with free orientation and at least one item before it is first
        ' drawn.
        If mLegend Is Nothing Then mLegend = New Carte.Legendes.MyLegends
        mLegend.Orientation = Carte.Legendes.MyLegends.TypeOrientationLegende.Libre
        P.BackColor = Color.White
        If mLegend.Count = 0 Then
            Dim LegIt As New Carte.Legendes.MyLegend
            mLegend.Add(LegIt)
        End If

        Initialisation(mLegend)
    End Sub
    Friend Sub Initialisation(ByVal Legs As Carte.Legendes.MyLegends)
        Lock = True

        Lock = False
    End Sub
#End Region

#Region "Boutons"

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Takes the minimum of X and Y separately over all items. For example, (40,60), (20,80) and
    ''' (60,20) give (40,60), then (20,60), then (20,20). With no items it returns the default point
    ''' (0,0).
    ''' </summary>
    Private Function GetMinPosRelative() As Point
        Dim i As Integer
        Dim p As Point
        For i = 0 To mLegend.Count - 1 Step 1
            If i = 0 Then
                p = mLegend(i).PositionRelative
            Else
                Dim ct As Carte.Legendes.MyLegend = mLegend(i)
                If ct.PositionRelative.X < p.X And ct.PositionRelative.Y < p.Y Then
                    p = New Point(ct.PositionRelative.X, ct.PositionRelative.Y)
                ElseIf ct.PositionRelative.Y < p.Y Then
                    p = New Point(p.X, ct.PositionRelative.Y)
                ElseIf ct.PositionRelative.X < p.X Then
                    p = New Point(ct.PositionRelative.X, p.Y)
                End If
            End If
        Next
        Return p
    End Function

    Private Sub TranslatePos(ByVal minPos As Point)
        Dim i As Integer

        ' Subtracts the minimum from each item, so the lowest X and the lowest Y both move to 0.
        For i = 0 To mLegend.Count - 1 Step 1
            Dim ct As Carte.Legendes.MyLegend = mLegend(i)
            ct.PositionRelative.Offset(0 - minPos.X, 0 - minPos.Y)
        Next

    End Sub
#End Region

#Region "Dessins"
    Private Sub DrawGrille(ByVal g As Graphics)
        Dim st As New SolidBrush(Color.Black)
        Dim x As Integer
        Dim y As Integer
        ' Dots every 20 pixels, the same step MouseMove snaps to, so snapped items land on dots.
        For x = 0 To P.Width Step 20
            For y = 0 To P.Height Step 20
                g.FillEllipse(st, x, y, 1, 1)
            Next
        Next
        st.Dispose()
    End Sub
#End Region

#Region "Souris"
    Private Sub P_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso mLegend.IsOnItem(e.X, e.Y) Then
            onItem = mLegend.GetItem(e.X, e.Y)
            P.Invalidate()
        End If
    End Sub
    Private Sub P_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso mLegend.IsOnItem(e.X, e.Y) AndAlso onItem IsNot Nothing Then
            Dim ct As Carte.Legendes.MyLegend = mLegend.GetItem(e.X, e.Y)
            ct = onItem.Clone
            onItem = Nothing
        End If
    End Sub
    ''' <summary>
    ''' A left drag moves the selected item to the grid point under the mouse; otherwise the item
    ''' under the mouse is framed.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The legend's origin on the panel. Relative positions are measured from it.
        Dim O As Point = mLegend.mLeg.mPosition
        If e.Button = System.Windows.Forms.MouseButtons.Left AndAlso onItem IsNot Nothing Then
            ' Rounds the offset from the origin to the nearest multiple of 20. With O=(100,50) and
            ' the mouse at (137,78), 1.85 rounds to 2 and 1.4 rounds to 1, giving (40,20).
            ' Math.Round sends exact halves to the even integer, so 1.5 gives 2 and 0.5 gives 0.
            onItem.PositionRelative = New Point(CInt(Math.Round((e.X - O.X) / 20.0)) * 20, CInt(Math.Round((e.Y - O.Y) / 20.0)) * 20)
        End If
        Dim it As Carte.Legendes.MyLegend = mLegend.GetItem(e.X, e.Y)
        If it Is Nothing Then
            mRectOn = Rectangle.Empty
        Else
            ' The frame is placed in panel coordinates by adding the origin back to the relative
            ' position.
            mRectOn = New Rectangle(O.X + it.PositionRelative.X, O.Y + it.PositionRelative.Y, it.mWidth, it.mHeight)
        End If
        P.Invalidate()
    End Sub
#End Region

#Region "Dessins"
    ''' <summary>
    ''' The grid, the legend with its items at their relative positions, and the item under the
    ''' mouse framed.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The grid is drawn before the null check, so it shows even without a legend.
        DrawGrille(e.Graphics)
        If mLegend Is Nothing Then Exit Sub
        mLegend.Draw(e.Graphics)
        If Not mRectOn.IsEmpty Then e.Graphics.DrawRectangle(Pens.Red, mRectOn)
    End Sub

    ''' <summary>
    ''' Brings the items back to the legend's corner: the smallest relative position becomes 0, 0.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mLegend Is Nothing OrElse mLegend.Count = 0 Then Exit Sub
        TranslatePos(GetMinPosRelative())
        P.Invalidate()
    End Sub
#End Region

End Class
End Namespace
