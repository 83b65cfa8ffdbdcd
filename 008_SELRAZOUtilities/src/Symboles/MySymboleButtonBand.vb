' Holds a band of symbol buttons that is drawn on the parent control's picture box, and lays them
' out as a row, a column or a ring. It draws the buttons with hover chrome and, when the pointer
' is over it, a title strip with a close cross, and turns mouse input into dragging, hovering and
' clicks that it relays as its own events. SetHandlers takes the picture's mouse and paint events
' from the parent, and RemoveHandlers hands them back once the pointer leaves. Mouse moves set
' mIsOn, mIsOnBarre and mIsOnCroix, which drawing, hover handling and button release all read.
' Buttons sit at coordinates relative to Location, and bands are read from and written to XML
' fragments that can refer to the sample band's buttons by their Index.
Imports System.Windows.Forms
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms


Namespace Symboles
Partial Public Class MySymboleButtonBand
    Inherits CollectionBase
    ''' <summary>
    ''' Relays a button's Click with its value; onClick suppresses it for a Sample band.
    ''' </summary>
    Public Event Click(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Public Event ClickLeft(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Public Event ClickRight(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Public Event ClickUp(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Public Event ClickDown(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    ''' <summary>
    ''' Carries the button's own Index value, not its position in the list.
    ''' </summary>
    Public Event IndexClick(ByVal Index As Integer)

    Public Event ActionPersonnalise(ByVal Code As String)

    ''' <summary>
    ''' Aucun means mouse releases reach the buttons; Barre means the title strip is being dragged
    ''' and mouse moves shift Location.
    ''' </summary>
    Private Enum ModeDeplacement
        Aucun
        Barre
    End Enum

    ''' <summary>
    ''' The band type decides which button events Add subscribes to and which relays fire. Sample
    ''' bands raise no click events, and Deplacement and Zoom bands also relay direction clicks.
    ''' </summary>
    Public Enum TypeBarres
        XML
        Personalisée
        Sample
        Deplacement
        Zoom
        Interne
    End Enum

    ''' <summary>
    ''' In Cercle, Size.Width is the outer diameter of the ring and Size.Height its thickness. Liste
    ''' is treated exactly like Verticale for layout, hit testing and drawing.
    ''' </summary>
    Public Enum OrientationBarre
        Horizontale
        Verticale
        Cercle
        Liste
    End Enum

    ''' <summary>
    ''' Only Windows draws the hover background and border; the other styles draw buttons and the
    ''' title strip alone.
    ''' </summary>
    Public Enum StyleBarre
        Windows
        Boutons
        GroupOption
    End Enum

    Private Mode As ModeDeplacement

    ''' <summary>
    ''' Public field; Add, Remove and Clear read it to choose which button events to wire, so
    ''' changing it after buttons are added leaves their subscriptions out of step.
    ''' </summary>
    Public mType As TypeBarres
    ''' <summary>
    ''' Top-left corner of the band body in picture coordinates. The title strip is drawn 15 pixels
    ''' outside it, above or to the left. Button locations are relative to this point.
    ''' </summary>
    Public Location As Point
    ''' <summary>
    ''' A public field rather than a property, so its members can be assigned directly, as Add does
    ''' with Size.Width; ArrangeButton recomputes it.
    ''' </summary>
    Public Size As Size

    Private mOrientation As OrientationBarre
    Private mStyleBarre As StyleBarre

    Private mVisible As Boolean

    Private mBackColor As Color

    Public mBack As MyBackground
    Public mT As MyTexte

    Private mText As String

    Private mMargeXButton As Integer
    Private mMargeYButton As Integer
    Private mHauteurButton As Integer
    Private mLargeurButton As Integer

    ''' <summary>
    ''' Pointer position at the previous drag step; onMouseMove moves the band by the difference and
    ''' then updates it.
    ''' </summary>
    Private mPoint As Point

    Public mParent As IBarreSymboleControl
    Public mParentArray As MySymboleButtonBandArray

    ''' <summary>
    ''' Looks buttons up by their Index value rather than by list position. The getter returns the
    ''' first match or Nothing; the setter replaces every button carrying that Index.
    ''' </summary>
    Public Property ItemByIndex(ByVal Index As Integer) As MySymboleButton
        Get
            For i As Integer = 0 To Count - 1
                If Me.Item(i).Index = Index Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MySymboleButton)
            For i As Integer = 0 To Count - 1
                If Me.Item(i).Index = Index Then
                    Me.Item(i) = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Case-insensitive lookup by Tag, comparing both sides upper-cased. The getter returns the
    ''' first match or Nothing, and the setter replaces every match.
    ''' </summary>
    Default Public Property Item(ByVal Tag As String) As MySymboleButton
        Get
            For i As Integer = 0 To List.Count - 1
                If Me.Item(i).Tag.ToUpper = Tag.ToUpper Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal Value As MySymboleButton)
            For i As Integer = 0 To List.Count - 1
                If Me.Item(i).Tag.ToUpper = Tag.ToUpper Then
                    Me.Item(i) = Value
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Positional access to the underlying CollectionBase list, with a cast to MySymboleButton.
    ''' </summary>
    Default Public Property Item(ByVal i As Integer) As MySymboleButton
        Get
            Return CType(List.Item(i), MySymboleButton)
        End Get
        Set(ByVal Value As MySymboleButton)
            List.Item(i) = Value
        End Set
    End Property

    Public Property Parent() As IBarreSymboleControl
        Get
            Return mParent
        End Get
        Set(ByVal Value As IBarreSymboleControl)
            mParent = Value
        End Set
    End Property

    Public Property ParentArray() As MySymboleButtonBandArray
        Get
            Return mParentArray
        End Get
        Set(ByVal Value As MySymboleButtonBandArray)
            mParentArray = Value
        End Set
    End Property

    ''' <summary>
    ''' Guards against subscribing twice to the picture's events, which would deliver each paint and
    ''' mouse event twice.
    ''' </summary>
    Private IsHandle As Boolean
    Public Sub SetHandlers()
        If IsHandle = False Then
            IsHandle = True
            ' The parent drops its own picture handlers first, so that while the band has the
            ' mouse only the band reacts to the picture box.
            Me.Parent.RemoveHandlers()
            AddHandler Parent.mPicture.Paint, AddressOf onPaint
            AddHandler Parent.mPicture.MouseUp, AddressOf onMouseUp
            AddHandler Parent.mPicture.MouseMove, AddressOf onMouseMove
            AddHandler Parent.mPicture.MouseDown, AddressOf onMouseDown
            AddHandler Parent.mPicture.MouseLeave, AddressOf onMouseLeave
            Parent.IsSymbolBarreHandle = True
        End If
    End Sub

    ''' <summary>
    ''' Reverses SetHandlers and gives the picture events back to the parent. It is a no-op unless
    ''' the band currently holds them.
    ''' </summary>
    Public Sub RemoveHandlers()
        If IsHandle Then
            IsHandle = False
            If Parent IsNot Nothing Then
                RemoveHandler Parent.mPicture.MouseUp, AddressOf onMouseUp
                RemoveHandler Parent.mPicture.MouseMove, AddressOf onMouseMove
                RemoveHandler Parent.mPicture.MouseDown, AddressOf onMouseDown
                RemoveHandler Parent.mPicture.MouseLeave, AddressOf onMouseLeave
                RemoveHandler Parent.mPicture.Paint, AddressOf onPaint
                Parent.SetHandlers()
                Parent.IsSymbolBarreHandle = False
            End If
        End If
    End Sub

    Property Visible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal Value As Boolean)
            ' Each change of visibility or title makes the parent redraw its bands right away.
            mVisible = Value
            If Parent IsNot Nothing Then
                Parent.RefreshBarres()
            End If
        End Set
    End Property

    Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            If Parent IsNot Nothing Then
                Parent.RefreshBarres()
            End If
        End Set
    End Property

    ReadOnly Property Height() As Integer
        Get
            Return Size.Height
        End Get
    End Property

    ReadOnly Property Width() As Integer
        Get
            Return Size.Width
        End Get
    End Property

    ReadOnly Property X() As Integer
        Get
            Return Location.X
        End Get
    End Property

    ReadOnly Property Y() As Integer
        Get
            Return Location.Y
        End Get
    End Property

    ''' <summary>
    ''' The four button metrics below clamp negative values to zero. SetXML writes the margin fields
    ''' directly and so bypasses this clamp.
    ''' </summary>
    Property MargeXButton() As Integer
        Get
            Return mMargeXButton
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            mMargeXButton = Value
        End Set
    End Property

    Property MargeYButton() As Integer
        Get
            Return mMargeYButton
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            mMargeYButton = Value
        End Set
    End Property

    Property HauteurButton() As Integer
        Get
            Return mHauteurButton
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            mHauteurButton = Value
        End Set
    End Property

    Property LargeurButton() As Integer
        Get
            Return mLargeurButton
        End Get
        Set(ByVal Value As Integer)
            If Value < 0 Then Value = 0
            mLargeurButton = Value
        End Set
    End Property

    Property Orientation() As OrientationBarre
        Get
            Return mOrientation
        End Get
        Set(ByVal Value As OrientationBarre)
            mOrientation = Value
        End Set
    End Property

    Property Style() As StyleBarre
        Get
            Return mStyleBarre
        End Get
        Set(ByVal Value As StyleBarre)
            mStyleBarre = Value
        End Set
    End Property

    ''' <summary>
    ''' Splits St on semicolons and adds one button per piece, using the piece as its Tag; "a;b;c"
    ''' gives three buttons. The layout runs once at the end rather than after each button.
    ''' </summary>
    Public Sub Add(ByVal St As String)
        Me.Size.Width = mMargeXButton
        For Each s As String In St.Split(";"c)
            Dim btn As New MySymboleButton
            btn.Tag = s
            Me.Add(btn, False)
        Next
        Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Copies the display settings of another band, but not its buttons or LargeurButton. Visible
    ''' and Text each trigger a parent refresh before the final layout pass.
    ''' </summary>
    Public Sub GetProprieteFrom(ByVal It As MySymboleButtonBand)
        Me.Orientation = It.Orientation
        Me.Visible = It.Visible
        Me.Text = It.Text
        Me.Location = It.Location
        Me.MargeXButton = It.MargeXButton
        Me.MargeYButton = It.MargeYButton
        Me.HauteurButton = It.HauteurButton
        Me.Style = It.Style
        Me.mBack.GetProprietesFrom(It.mBack)
        Me.mT.GetProprietesFrom(It.mT, False)
        Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Makes this band the button's parent and relays its events. Click, IndexClick and
    ''' ActionPersonnalise are always wired, and the direction events depend on mType. Passing
    ''' Arrange False lets callers add many buttons and lay them out once.
    ''' </summary>
    Public Sub Add(ByVal It As MySymboleButton, ByVal Arrange As Boolean)
        It.Parent = Me

        AddHandler It.Click, AddressOf onClick
        If mType = TypeBarres.Deplacement Then
            AddHandler It.ClickLeft, AddressOf onClickLeft
            AddHandler It.ClickRight, AddressOf onClickRight
            AddHandler It.ClickUp, AddressOf onClickUp
            AddHandler It.ClickDown, AddressOf onClickDown
        ElseIf mType = TypeBarres.Zoom Then
            AddHandler It.ClickUp, AddressOf onClickUp
            AddHandler It.ClickDown, AddressOf onClickDown
        End If
        AddHandler It.IndexClick, AddressOf onIndexClick
        AddHandler It.ActionPersonnalise, AddressOf onActionPersonnalise

        ' The button is stored only after its handlers are attached.
        Me.List.Add(It)

        If Arrange Then Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Removes the button from the list and detaches the same handlers Add attached, choosing them
    ''' by the same mType test.
    ''' </summary>
    Public Sub Remove(ByVal It As MySymboleButton, ByVal Arrange As Boolean)

        Me.List.Remove(It)
        RemoveHandler It.Click, AddressOf onClick
        If mType = TypeBarres.Deplacement Then
            RemoveHandler It.ClickLeft, AddressOf onClickLeft
            RemoveHandler It.ClickRight, AddressOf onClickRight
            RemoveHandler It.ClickUp, AddressOf onClickUp
            RemoveHandler It.ClickDown, AddressOf onClickDown
        ElseIf mType = TypeBarres.Zoom Then
            RemoveHandler It.ClickUp, AddressOf onClickUp
            RemoveHandler It.ClickDown, AddressOf onClickDown
        End If
        RemoveHandler It.IndexClick, AddressOf onIndexClick
        RemoveHandler It.ActionPersonnalise, AddressOf onActionPersonnalise

        If Arrange Then Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Detaches every button's handlers before the base class empties the list, so removed buttons
    ''' no longer raise events through this band.
    ''' </summary>
    Public Overloads Sub Clear()
        Dim btn As MySymboleButton
        For Each btn In List
            RemoveHandler btn.Click, AddressOf onClick
            If mType = TypeBarres.Deplacement Then
                RemoveHandler btn.ClickLeft, AddressOf onClickLeft
                RemoveHandler btn.ClickRight, AddressOf onClickRight
                RemoveHandler btn.ClickUp, AddressOf onClickUp
                RemoveHandler btn.ClickDown, AddressOf onClickDown
            ElseIf mType = TypeBarres.Zoom Then
                RemoveHandler btn.ClickUp, AddressOf onClickUp
                RemoveHandler btn.ClickDown, AddressOf onClickDown
            End If
            RemoveHandler btn.IndexClick, AddressOf onIndexClick
            RemoveHandler btn.ActionPersonnalise, AddressOf onActionPersonnalise
        Next
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' Zoom helpers use the first button's value list and current position, so the band must hold
    ''' at least one button.
    ''' </summary>
    Public Function GetZoomArray() As List(Of Double)
        Dim btn As MySymboleButton = Me.Item(0)
        Return btn.mValueArray
    End Function

    Public Function GetZoomValue() As Double
        Dim btn As MySymboleButton = Me.Item(0)
        Return btn.mValueArray(btn.mCurrentIndex)
    End Function

    ''' <summary>
    ''' Picks the interval that holds Value. With values 0.5, 1, 2, 4 and Value 1.5, the pair 1 and
    ''' 2 matches and the index becomes 1. Value 4, or any value that no pair brackets, falls
    ''' through to the last index, 3.
    ''' </summary>
    Public Sub SetZoomValue(ByVal Value As Double)
        Dim btn As MySymboleButton = Me.Item(0)
        For i As Integer = 0 To btn.mValueArray.Count - 2
            Dim v0 As Double = btn.mValueArray(i)
            Dim v1 As Double = btn.mValueArray(i + 1)
            If v0 <= Value And v1 > Value Then
                btn.mCurrentIndex = i
                Exit Sub
            End If
        Next
        btn.mCurrentIndex = btn.mValueArray.Count - 1
    End Sub


    ''' <summary>
    ''' The band draws nothing itself on Paint; it hands the event to the parent's DrawLight.
    ''' </summary>
    Private Sub onPaint(ByVal sender As Object, ByVal e As PaintEventArgs)
        mParent.DrawLight(e)
    End Sub

    ''' <summary>
    ''' Draw order matters: background, then all buttons, then all tooltips so that none is covered
    ''' by a later button, then the title strip and finally the border on top.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        If mVisible = False Then Exit Sub
        If Style = StyleBarre.Windows Then
            DrawBackground(g)
        End If
        For i As Integer = 0 To Count - 1
            Me.Item(i).Draw(g)
        Next
        For i As Integer = 0 To Count - 1
            Me.Item(i).DrawToolTip(g)
        Next
        DrawBarre(g)
        If Style = StyleBarre.Windows Then
            DrawBorder(g)
        End If

    End Sub

    ''' <summary>
    ''' Draws the outline only while the pointer is on the body or its strip. With the strip shown,
    ''' the outline grows by 15 pixels on the strip's side, or on every side for a ring.
    ''' </summary>
    Private Sub DrawBorder(ByVal g As Graphics)
        If Not Me.mIsOnBarre And Not mIsOn Then Exit Sub
        Dim Pen As New Pen(SystemColors.ControlDark)
        If mIsOnBarre = True Then
            If Orientation = OrientationBarre.Horizontale Then
                Dim R As New Rectangle(Me.Location.X, Me.Location.Y - 15, Me.Size.Width, 15 + Me.Size.Height)
                g.DrawRectangle(Pen, R)
            ElseIf Orientation = OrientationBarre.Verticale Or Orientation = OrientationBarre.Liste Then
                Dim R As New Rectangle(Me.Location.X - 15, Me.Location.Y, 15 + Me.Size.Width, Me.Size.Height)
                g.DrawRectangle(Pen, R)
            ElseIf Orientation = OrientationBarre.Cercle Then
                Dim State As Drawing2D.GraphicsState = g.Save
                Dim BackColor As Color = Color.FromArgb(255, mBackColor)
                Dim Brush As New SolidBrush(BackColor)
                Dim RExt As New RectangleF(Me.Location.X - 15, Me.Location.Y - 15, Me.Size.Width + 30, Me.Size.Width + 30)
                Dim RInt As New RectangleF(Me.Location.X + Me.Size.Height, Me.Location.Y + Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height)
                g.DrawEllipse(Pen, RExt)
                g.DrawEllipse(Pen, RInt)
                Brush.Dispose()
            End If

        Else
            If Orientation = OrientationBarre.Cercle Then
                Dim State As Drawing2D.GraphicsState = g.Save
                Dim BackColor As Color = Color.FromArgb(255, mBackColor)
                Dim Brush As New SolidBrush(BackColor)
                Dim RExt As New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Width)
                Dim RInt As New RectangleF(Me.Location.X + Me.Size.Height, Me.Location.Y + Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height)
                g.DrawEllipse(Pen, RExt)
                g.DrawEllipse(Pen, RInt)
                Brush.Dispose()
            Else
                Dim R As New Rectangle(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
                g.DrawRectangle(Pen, R)
            End If
        End If
        Pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the close cross: two round-capped diagonals through the centre of R, each reaching 30
    ''' percent of the width and height either side. For a 12 by 12 box they run from -3.6 to 3.6.
    ''' </summary>
    Private Sub DrawCroix(ByVal g As Graphics, ByVal R As RectangleF)
        Dim State As Drawing2D.GraphicsState = g.Save
        ' Moving the origin to the box centre lets the lines be drawn symmetrically. g.Restore
        ' then undoes the translation for later drawing.
        g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

        Dim PenNoir As New Pen(SystemColors.ActiveCaptionText, 2)
        PenNoir.StartCap = Drawing2D.LineCap.Round
        PenNoir.EndCap = Drawing2D.LineCap.Round

        g.DrawLine(PenNoir, CSng(-0.3 * R.Width), CSng(-0.3 * R.Height), CSng(0.3 * R.Width), CSng(0.3 * R.Height))
        g.DrawLine(PenNoir, CSng(-0.3 * R.Width), CSng(0.3 * R.Height), CSng(0.3 * R.Width), CSng(-0.3 * R.Height))
        PenNoir.Dispose()
        g.Restore(State)
    End Sub

    ''' <summary>
    ''' When the pointer is on the cross, it frames the box before drawing the cross: top and left
    ''' edges in the caption text colour, right and bottom edges in black.
    ''' </summary>
    Private Sub DrawOnCroix(ByVal g As Graphics, ByVal R As RectangleF)
        If mIsOnCroix Then
            Dim State As Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(R.X + R.Width / 2, R.Y + R.Height / 2)

            Dim PenNoir As New Pen(SystemColors.ActiveCaptionText, 2)
            PenNoir.StartCap = Drawing2D.LineCap.Round
            PenNoir.EndCap = Drawing2D.LineCap.Round

            Dim PenNoir2 As New Pen(Color.Black, 2)

            g.DrawLine(PenNoir, -R.Width / 2, -R.Height / 2, +R.Width / 2, -R.Height / 2)
            g.DrawLine(PenNoir, -R.Width / 2, -R.Height / 2, -R.Width / 2, R.Height / 2)

            g.DrawLine(PenNoir2, +R.Width / 2, -R.Height / 2, +R.Width / 2, +R.Height / 2)
            g.DrawLine(PenNoir2, -R.Width / 2, +R.Height / 2, +R.Width / 2, R.Height / 2)
            PenNoir.Dispose()
            PenNoir2.Dispose()
            g.Restore(State)
            DrawCroix(g, R)
        Else
            DrawCroix(g, R)
        End If
    End Sub

    ''' <summary>
    ''' Fills the body only while the pointer is on it or on its strip. A ring is filled by clipping
    ''' out the inner disc and then filling the outer disc.
    ''' </summary>
    Private Sub DrawBackground(ByVal g As Graphics)
        If Not mIsOn And Not Me.mIsOnBarre Then Exit Sub
        If Orientation = OrientationBarre.Cercle Then
            Dim State As Drawing2D.GraphicsState = g.Save
            Dim BackColor As Color = Color.FromArgb(255, mBackColor)
            Dim Brush As New SolidBrush(BackColor)
            Dim RExt As New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Width)
            Dim RInt As New RectangleF(Me.Location.X + Me.Size.Height, Me.Location.Y + Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height)

            ' The region starts empty and receives only the inner ellipse, so ExcludeClip removes
            ' exactly the hole. The saved state is restored afterwards, which puts the clip back.
            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim FigInt As New Drawing2D.GraphicsPath
            FigInt.AddEllipse(RInt)
            Reg.Union(FigInt)
            g.ExcludeClip(Reg)
            Reg.Dispose()

            FigInt.Dispose()

            g.FillEllipse(Brush, RExt)
            Brush.Dispose()
            g.Restore(State)

        Else


            Dim BackColor As Color = Color.FromArgb(255, mBackColor)
            Dim Brush As New SolidBrush(BackColor)
            Dim R As New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)

            g.FillRectangle(Brush, R)

            Brush.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Paints the draggable title strip, its title and its close cross, but only while the pointer
    ''' is on the band or the strip. The cross box here matches the one IsOnCroix tests.
    ''' </summary>
    Private Sub DrawBarre(ByVal g As Graphics)
        If Me.mIsOnBarre = False Then Exit Sub

        Dim BeginColor As Color
        Dim EndColor As Color

        BeginColor = SystemColors.ActiveCaption
        EndColor = SystemColors.Desktop

        Dim D As Drawing2D.LinearGradientBrush
        Dim R, RForCroix As RectangleF

        If Orientation = OrientationBarre.Horizontale Then
            R = New RectangleF(Me.Location.X, Me.Location.Y - 15, Me.Size.Width, 15)
            RForCroix = New RectangleF(Me.Location.X + Me.Width - 14, Me.Location.Y - 14, 12, 12)
            D = New Drawing2D.LinearGradientBrush(R, BeginColor, EndColor, Drawing2D.LinearGradientMode.Horizontal)

            g.FillRectangle(D, R)
        ElseIf Orientation = OrientationBarre.Verticale Or _
            Orientation = OrientationBarre.Liste Then
            R = New RectangleF(Me.Location.X - 15, Me.Location.Y, 15, Me.Size.Height)
            RForCroix = New RectangleF(Me.Location.X - 14, Me.Location.Y + 2, 12, 12)
            D = New Drawing2D.LinearGradientBrush(R, EndColor, BeginColor, Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(D, R)
        ElseIf Orientation = OrientationBarre.Cercle Then
            Dim State As Drawing2D.GraphicsState = g.Save
            ' For a ring, the strip is a band 15 pixels wide around the outside. RForCroix first
            ' serves as the disc to exclude, so only that outer band is filled.
            R = New RectangleF(Me.Location.X - 15, Me.Location.Y - 15, Me.Size.Width + 30, Me.Size.Width + 30)
            RForCroix = New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Width)
            D = New Drawing2D.LinearGradientBrush(R, EndColor, BeginColor, Drawing2D.LinearGradientMode.Horizontal)

            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim FigInt As New Drawing2D.GraphicsPath
            FigInt.AddEllipse(RForCroix)
            Reg.Union(FigInt)
            g.ExcludeClip(Reg)
            Reg.Dispose()

            FigInt.Dispose()
            g.FillEllipse(D, R)

            g.Restore(State)
            ' Only after the fill does RForCroix become the 12-pixel cross box, centred
            ' horizontally above the ring.
            RForCroix = New RectangleF(Me.Location.X + Me.Width / 2 - 6, Me.Location.Y - 14, 12, 12)
        End If
        D.Dispose()

        If mText <> "" Then
            Dim Brush As New SolidBrush(SystemColors.ActiveCaptionText)
            If Orientation = OrientationBarre.Horizontale Then
                g.DrawString(mText, mParent.P_Font, Brush, Me.Location.X, Me.Location.Y - 15)
            ElseIf Orientation = OrientationBarre.Verticale Or _
                Orientation = OrientationBarre.Liste Then
                ' The vertical title is drawn rotated by -90 degrees from the strip's bottom-left
                ' corner, so it reads upwards. The rotation and translation are then undone in
                ' reverse order to leave the transform as it was.
                g.TranslateTransform(Me.Location.X - 15, Me.Location.Y + Me.Height)
                g.RotateTransform(-90)
                g.DrawString(mText, mParent.P_Font, Brush, 0, 0)
                g.RotateTransform(90)
                g.TranslateTransform(-Me.Location.X + 15, -Me.Location.Y - Me.Height)
            ElseIf Orientation = OrientationBarre.Cercle Then

            End If
            Brush.Dispose()
        End If
        DrawOnCroix(g, RForCroix)
    End Sub

    ''' <summary>
    ''' Converts picture coordinates into band-local ones, as the buttons' locations are. The first
    ''' button that reports a hit handles the click and stops the search.
    ''' </summary>
    Public Sub ItemClick(ByVal x As Integer, ByVal y As Integer)
        x = x - Me.Location.X
        y = y - Me.Location.Y
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).ItemClick(x, y) Then Exit Sub
        Next
    End Sub

    ''' <summary>
    ''' Sets each button's hover flag from the band-local point, and notes whether any flag changed.
    ''' The pointer state from the last mouse move then decides between releasing the mouse and a
    ''' refresh.
    ''' </summary>
    Private Sub SetHover(ByVal x As Integer, ByVal y As Integer)
        x = x - Me.Location.X
        y = y - Me.Location.Y
        Dim Bool As Boolean = False
        Dim btn As MySymboleButton

        For i As Integer = 0 To Me.Count - 1
            btn = Me.Item(i)
            If btn.IsOnButton(x, y) Then
                If btn.mIsHover = False Then
                    btn.mIsHover = True
                    Bool = True
                End If
            Else
                If btn.mIsHover Then
                    btn.mIsHover = False
                    Bool = True
                End If
            End If
        Next
        ' When the pointer is neither on the body nor on the strip, the band returns the picture
        ' events to its parent and always redraws.
        If Not mIsOnBarre And Not mIsOn Then
            If Parent IsNot Nothing Then
                RemoveHandlers()
                Me.Parent.RefreshBarres()
            End If
        Else
            If Parent IsNot Nothing Then
                ' When the pointer is still on the band, a redraw happens only if some button's
                ' hover state changed.
                If Bool Then
                    Me.Parent.RefreshBarres()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hit test of the body without its strip. For a ring, the point must lie inside the outer disc
    ''' of diameter Width but outside the inner disc inset by Height. With Width 94 and Height 28,
    ''' the hole is 38 pixels wide.
    ''' </summary>
    Private Function IsOnBarre(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Orientation = OrientationBarre.Horizontale Or
            Orientation = OrientationBarre.Verticale Or
            Orientation = OrientationBarre.Liste Then
            Dim R As New Rectangle(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Height)
            Return R.Contains(x, y)
        ElseIf Orientation = OrientationBarre.Cercle Then
            Dim RExt As New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Width)
            Dim RInt As New RectangleF(Me.Location.X + Me.Size.Height, Me.Location.Y + Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height)
            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim FigExt As New Drawing2D.GraphicsPath
            FigExt.AddEllipse(RExt)
            Dim FigInt As New Drawing2D.GraphicsPath
            FigInt.AddEllipse(RInt)
            Reg.Union(FigExt)
            Reg.Exclude(FigInt)
            Dim b As Boolean = Reg.IsVisible(x, y)
            Reg.Dispose()
            FigExt.Dispose()
            FigInt.Dispose()
            Return b

        End If
        Return False
    End Function

    ''' <summary>
    ''' Hit test of the title strip alone, the area that starts a drag: 15 pixels above a row, 15
    ''' pixels left of a column, or a 15-pixel ring around the outside of a circle.
    ''' </summary>
    Private Function IsOnBarrePourDeplacement(ByVal x As Integer, ByVal y As Integer) As Boolean

        Dim R As Rectangle
        If Orientation = OrientationBarre.Horizontale Then
            R = New Rectangle(Me.Location.X, Me.Location.Y - 15, Me.Size.Width, 15)
        ElseIf Orientation = OrientationBarre.Verticale Or
            Orientation = OrientationBarre.Liste Then
            R = New Rectangle(Me.Location.X - 15, Me.Location.Y, 15, Me.Size.Height)
        ElseIf Orientation = OrientationBarre.Cercle Then
            Dim RExt As New RectangleF(Me.Location.X - 15, Me.Location.Y - 15, Me.Size.Width + 30, Me.Size.Width + 30)
            Dim RInt As New RectangleF(Me.Location.X, Me.Location.Y, Me.Size.Width, Me.Size.Width)
            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim FigExt As New Drawing2D.GraphicsPath
            FigExt.AddEllipse(RExt)
            Dim FigInt As New Drawing2D.GraphicsPath
            FigInt.AddEllipse(RInt)
            Reg.Union(FigExt)
            Reg.Exclude(FigInt)
            Dim b As Boolean = Reg.IsVisible(x, y)
            Reg.Dispose()
            FigExt.Dispose()
            FigInt.Dispose()
            If b Then Return True
            Return False
        End If
        Return R.Contains(x, y)

    End Function

    ''' <summary>
    ''' The same 12 by 12 boxes DrawBarre uses for the cross. For a ring, the left edge is rounded
    ''' by CInt from half the width less 6.
    ''' </summary>
    Private Function IsOnCroix(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim R As Rectangle
        If Orientation = OrientationBarre.Horizontale Then
            R = New Rectangle(Me.Location.X + Me.Width - 14, Me.Location.Y - 14, 12, 12)
        ElseIf Orientation = OrientationBarre.Verticale Or
            Orientation = OrientationBarre.Liste Then
            R = New Rectangle(Me.Location.X - 14, Me.Location.Y + 2, 12, 12)
        ElseIf Orientation = OrientationBarre.Cercle Then
            R = New Rectangle(CInt(Me.Location.X + Me.Width / 2 - 6), Me.Location.Y - 14, 12, 12)
        End If
        Return R.Contains(x, y)
    End Function

    ''' <summary>
    ''' True while the pointer is over the body itself, as IsOnBarre tests it.
    ''' </summary>
    Private mIsOn As Boolean
    ''' <summary>
    ''' True while the pointer is over the body or its strip. Drawing of the background, border and
    ''' strip depends on it.
    ''' </summary>
    Friend mIsOnBarre As Boolean
    ''' <summary>
    ''' Hit test of the body together with its title strip; a hidden band never reports a hit. A
    ''' ring counts from 15 pixels outside its outer edge down to its inner hole.
    ''' </summary>
    Public Function IsOnToolBar(ByVal x As Integer, ByVal y As Integer) As Boolean
        If Me.Visible = False Then Return False
        If Orientation = OrientationBarre.Horizontale Then
            Dim R As New Rectangle(Me.Location.X, Me.Location.Y - 15, Me.Size.Width, Me.Size.Height + 15)
            Return R.Contains(x, y)
        ElseIf Orientation = OrientationBarre.Verticale Or
        Orientation = OrientationBarre.Liste Then
            Dim R As New Rectangle(Me.Location.X - 15, Me.Location.Y, Me.Size.Width + 15, Me.Size.Height)
            Return R.Contains(x, y)
        ElseIf Orientation = OrientationBarre.Cercle Then
            Dim RExt As New RectangleF(Me.Location.X - 15, Me.Location.Y - 15, Me.Size.Width + 30, Me.Size.Width + 30)
            Dim RInt As New RectangleF(Me.Location.X + Me.Size.Height, Me.Location.Y + Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height, Me.Size.Width - 2 * Me.Size.Height)
            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim FigExt As New Drawing2D.GraphicsPath
            FigExt.AddEllipse(RExt)
            Dim FigInt As New Drawing2D.GraphicsPath
            FigInt.AddEllipse(RInt)
            Reg.Union(FigExt)
            Reg.Exclude(FigInt)
            Dim b As Boolean = Reg.IsVisible(x, y)
            Reg.Dispose()
            FigExt.Dispose()
            FigInt.Dispose()
            Return b
        End If
        Return False
    End Function
    ''' <summary>
    ''' True while the pointer is on the close cross. onMouseMove sets it only when the pointer is
    ''' also on the band, and onMouseUp reads it to close the band.
    ''' </summary>
    Private mIsOnCroix As Boolean
    ''' <summary>
    ''' Converts to band-local coordinates and reports whether any button contains the point.
    ''' </summary>
    Private Function IsOnButton(ByVal x As Integer, ByVal y As Integer) As Boolean
        x = x - Me.Location.X
        y = y - Me.Location.Y
        For i As Integer = 0 To Me.Count - 1
            If Me.Item(i).IsOnButton(x, y) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sample bands serve as the catalogue other bands draw buttons from, so their button clicks
    ''' are not relayed.
    ''' </summary>
    Public Sub onClick(ByVal Value As Double)
        If mType = TypeBarres.Sample Then
            Exit Sub
        End If
        RaiseEvent Click(Me, Value)
    End Sub

    Public Sub onActionPersonnalise(ByVal Code As String)
        If mType = TypeBarres.Sample Then
            Exit Sub
        End If
        RaiseEvent ActionPersonnalise(Code)
    End Sub

    Public Sub onIndexClick(ByVal Index As Integer)
        If mType = TypeBarres.Sample Then
            Exit Sub
        End If
        RaiseEvent IndexClick(Index)
    End Sub

    ''' <summary>
    ''' Left and right are relayed only by Deplacement bands; up and down by Deplacement and Zoom
    ''' bands. This matches the subscriptions Add makes.
    ''' </summary>
    Public Sub onClickLeft(ByVal Value As Double)
        If mType <> TypeBarres.Deplacement Then Exit Sub
        RaiseEvent ClickLeft(Me, Value)
    End Sub

    Public Sub onClickRight(ByVal Value As Double)
        If mType <> TypeBarres.Deplacement Then Exit Sub
        RaiseEvent ClickRight(Me, Value)
    End Sub

    Public Sub onClickUp(ByVal Value As Double)
        If mType <> TypeBarres.Deplacement And mType <> TypeBarres.Zoom Then Exit Sub
        RaiseEvent ClickUp(Me, Value)
    End Sub

    Public Sub onClickDown(ByVal Value As Double)
        If mType <> TypeBarres.Deplacement And mType <> TypeBarres.Zoom Then Exit Sub
        RaiseEvent ClickDown(Me, Value)
    End Sub


    ''' <summary>
    ''' Builds a one-item context menu whose text comes from the language table, and gives it to the
    ''' parent to show.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim f As New EventHandler(AddressOf MenuProprietes_Click)
        Dim c As New ContextMenuStrip
        c.Items.Add(New MyToolStripMenuItem(Config.Déclarations.NEWLANG.GetItemByNumber("PROJET.2.11"), f, Keys.None))
        Parent.P_ContextMenu = c
    End Sub

    Public Sub MenuProprietes_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim t As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The clicked entry is identified by its position in the menu. Position 0, the only entry,
        ' opens the properties of this band through its array.
        Dim i As Integer = t.GetCurrentParent.Items.IndexOf(t)
        Select Case i
            Case 0
                Me.ParentArray.SetProprietes(Me)
        End Select
    End Sub


    Private Sub onMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' A left release on the cross hides the band and hands the mouse back to the parent.
            If Me.mIsOnCroix = True Then
                Me.Visible = False
                Me.RemoveHandlers()
                Me.Parent.RefreshBarres()
            End If
            ' A release ends a drag without clicking; otherwise it is a click on whichever button
            ' lies under the pointer.
            If Mode = ModeDeplacement.Aucun Then
                ItemClick(e.X, e.Y)
            Else
                Mode = ModeDeplacement.Aucun
            End If
        End If
    End Sub

    ''' <summary>
    ''' A drag keeps its state when the pointer leaves. Otherwise, hover is recomputed at the
    ''' picture origin, and the flags from the last mouse move decide whether the band releases the
    ''' mouse.
    ''' </summary>
    Private Sub onMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Mode <> ModeDeplacement.Barre Then
            Me.SetHover(0, 0)
        End If
    End Sub


#Region "Constructeurs"
    ''' <summary>
    ''' An empty band of type T shown by Parent: horizontal, Windows style, visible, 24-pixel
    ''' buttons 2 pixels apart, on the control colour.
    ''' </summary>
    Public Sub New(ByVal T As TypeBarres, ByVal Parent As IBarreSymboleControl)
        ' The type is set first because Add reads it for every button added later, including those
        ' the XML constructors add.
        mType = T
        mParent = Parent
        mOrientation = OrientationBarre.Horizontale
        mStyleBarre = StyleBarre.Windows
        mVisible = True
        mBackColor = SystemColors.Control
        mBack = New MyBackground
        mT = New MyTexte
        mText = ""
        mMargeXButton = 2
        mMargeYButton = 2
        mHauteurButton = 24
        mLargeurButton = 24
    End Sub

    ''' <summary>
    ''' A band read from its XML node: a Sample band reads its buttons (the Boutons list), any other
    ''' band its whole description.
    ''' </summary>
    Public Sub New(ByVal T As TypeBarres, ByVal Parent As IBarreSymboleControl, ByVal Node As System.Xml.XPath.XPathNavigator)
        Me.New(T, Parent)
        ' A sample band's node holds only full button descriptions, which the other bands refer to
        ' by Index.
        If T = TypeBarres.Sample Then
            SetXMLBoutons(Node)
        Else
            SetXML(Node)
        End If
    End Sub

    ''' <summary>
    ''' A band read from its XML node, under the title Titre.
    ''' </summary>
    Public Sub New(ByVal T As TypeBarres, ByVal Titre As String, ByVal Parent As IBarreSymboleControl, ByVal Node As System.Xml.XPath.XPathNavigator)
        Me.New(T, Parent, Node)
        ' The title is set after the XML has been read and goes straight to the field, so no
        ' parent refresh is triggered here.
        mText = Titre
    End Sub
#End Region

    ''' <summary>
    ''' Lays the buttons out from the margins: in a row (Horizontale), in a column (Verticale,
    ''' Liste) or around a ring (Cercle, where Size.Width is the outer diameter and Size.Height the
    ''' ring thickness, as IsOnBarre reads them), and sizes the band to hold them. Direction-pad and
    ''' zoom buttons keep their own size.
    ''' </summary>
    Public Sub ArrangeButton()
        Dim H As Integer = mHauteurButton
        ' A width of zero gives square buttons that use the height for both sides.
        Dim L As Integer = If(mLargeurButton > 0, mLargeurButton, mHauteurButton)
        Dim x As Integer = mMargeXButton
        Dim y As Integer = mMargeYButton
        Dim W As Integer = 0
        Dim Hmax As Integer = 0
        For Each btn As MySymboleButton In List
            ' Buttons of other band types are forced to the common size; W and Hmax then record
            ' the largest button, which sizes a column or a ring.
            If mType <> TypeBarres.Deplacement And mType <> TypeBarres.Zoom Then btn.Size = New Size(L, H)
            W = Math.Max(W, btn.Width)
            Hmax = Math.Max(Hmax, btn.Height)
        Next
        Select Case mOrientation
            Case OrientationBarre.Horizontale
                For Each btn As MySymboleButton In List
                    ' Row layout: each button goes one margin after the last. Three 24-pixel
                    ' buttons with margin 2 sit at x 2, 28 and 54, and the band becomes 80 by 28.
                    btn.Location = New Point(x, mMargeYButton)
                    x += btn.Width + mMargeXButton
                Next
                Size = New Size(x, Hmax + 2 * mMargeYButton)
            Case OrientationBarre.Verticale, OrientationBarre.Liste
                For Each btn As MySymboleButton In List
                    ' Column layout, the row rule turned: y advances by each height plus the
                    ' margin, and the width is the widest button plus both margins.
                    btn.Location = New Point(mMargeXButton, y)
                    y += btn.Height + mMargeYButton
                Next
                Size = New Size(W + 2 * mMargeXButton, y)
            Case OrientationBarre.Cercle
                ' The ring's thickness is the tallest button plus the margins. Its middle radius
                ' is the greater of that thickness and the radius needed to space all buttons with
                ' margin around the circle.
                Dim Epaisseur As Integer = Hmax + 2 * mMargeYButton
                Dim RMilieu As Double = Math.Max(Epaisseur, Count * (W + mMargeXButton) / (2 * Math.PI))
                Dim D As Integer = CInt(2 * RMilieu + Epaisseur)
                For i As Integer = 0 To Count - 1
                    ' Buttons are placed clockwise from the top, each centred on the middle
                    ' circle. With eight 24-pixel buttons and margins of 2, the thickness is 28,
                    ' the radius is 8*26/(2*pi), about 33.1, and D is CInt(94.2), 94. Button 0
                    ' lands at x 35, y 2.
                    Dim a As Double = -Math.PI / 2 + 2 * Math.PI * i / Count
                    Dim btn As MySymboleButton = Me.Item(i)
                    btn.Location = New Point(CInt(D / 2 + RMilieu * Math.Cos(a) - btn.Width / 2), CInt(D / 2 + RMilieu * Math.Sin(a) - btn.Height / 2))
                Next
                Size = New Size(D, Epaisseur)
        End Select
        ' Every layout pass ends with a parent redraw, so callers need not refresh after
        ' ArrangeButton.
        If Parent IsNot Nothing Then Parent.RefreshBarres()
    End Sub

    ''' <summary>
    ''' Dragging the title strip moves the band. Otherwise the band notes whether the pointer is on
    ''' its buttons (mIsOn), on the band with its strip (mIsOnBarre) and on the close cross, updates
    ''' the hovered button, and gives the mouse back to its parent once the pointer has left it.
    ''' </summary>
    Private Sub onMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Mode = ModeDeplacement.Barre Then
            ' Moves the band by the pointer's travel since the last step. Updating mPoint makes
            ' each step add only the new distance.
            Location = New Point(Location.X + e.X - mPoint.X, Location.Y + e.Y - mPoint.Y)
            mPoint = e.Location
            Parent.RefreshBarres()
            Exit Sub
        End If
        ' The previous states are kept so that a redraw happens only when one of the three
        ' actually changes.
        Dim WasOn As Boolean = mIsOn
        Dim WasOnBarre As Boolean = mIsOnBarre
        Dim WasOnCroix As Boolean = mIsOnCroix
        mIsOn = IsOnBarre(e.X, e.Y)
        mIsOnBarre = IsOnToolBar(e.X, e.Y)
        ' The cross only counts while the pointer is on the band, matching DrawBarre, which draws
        ' it only then.
        mIsOnCroix = mIsOnBarre AndAlso IsOnCroix(e.X, e.Y)
        SetHover(e.X, e.Y)
        ' Leaving the band is not redrawn here; SetHover has already released the mouse and
        ' refreshed in that case.
        If (mIsOn Or mIsOnBarre) AndAlso (WasOn <> mIsOn Or WasOnBarre <> mIsOnBarre Or WasOnCroix <> mIsOnCroix) Then Parent.RefreshBarres()
    End Sub

    ''' <summary>
    ''' A left press on the title strip (not on its cross) starts a drag that onMouseUp ends; a
    ''' right press gives the parent the band's context menu.
    ''' </summary>
    Private Sub onMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' Pressing the cross must not start a drag, so that its release can still close the
            ' band.
            If IsOnBarrePourDeplacement(e.X, e.Y) And Not IsOnCroix(e.X, e.Y) Then
                Mode = ModeDeplacement.Barre
                mPoint = e.Location
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ContexteMenu()
        End If
    End Sub

#Region "Xml"
    Public Sub SetXML(ByVal Node As System.Xml.XPath.XPathNavigator)

        Dim Iter As System.Xml.XPath.XPathNodeIterator
        ' Location is a public field, so its X and Y are set in place. Each X and Y child is
        ' required, and Integer.Parse throws if one is malformed.
        Iter = Node.Select("Location")
        While Iter.MoveNext()
            Dim Iter2 As System.Xml.XPath.XPathNodeIterator
            Iter2 = Iter.Current.Select("X")
            Iter2.MoveNext()
            Me.Location.X = Integer.Parse(Iter2.Current.Value)
            Iter2 = Iter.Current.Select("Y")
            Iter2.MoveNext()
            Me.Location.Y = Integer.Parse(Iter2.Current.Value)
        End While

        Try
            Iter = Node.Select("Visible")
            Iter.MoveNext()
            ' A missing or unreadable Visible value leaves the band hidden.
            mVisible = Boolean.Parse(Iter.Current.Value)
        Catch ex As Exception
            mVisible = False
        End Try


        Iter = Node.Select("Hauteur")
        Iter.MoveNext()
        ' The button height is required and goes through the property, so a negative value becomes
        ' 0.
        HauteurButton = Integer.Parse(Iter.Current.Value)

        ' EspaceBoutons and MargeBoutonsX both set the horizontal margin. MargeBoutonsX is read
        ' second, so it wins when both are present.
        Iter = Node.Select("EspaceBoutons")
        If Iter.MoveNext Then
            mMargeXButton = Integer.Parse(Iter.Current.Value)
        End If

        Iter = Node.Select("MargeBoutonsX")
        If Iter.MoveNext Then
            mMargeXButton = Integer.Parse(Iter.Current.Value)
        End If

        Iter = Node.Select("MargeBoutonsY")
        If Iter.MoveNext Then
            mMargeYButton = Integer.Parse(Iter.Current.Value)
        End If

        'Style
        Try
            ' An unknown name for Orientation or Style leaves the constructor defaults. A bad
            ' Orientation also skips reading Style, because both share one Try.
            Iter = Node.Select("Orientation")
            If Iter.MoveNext() Then
                Orientation = System.Enum.Parse(GetType(OrientationBarre), Iter.Current.Value)
            End If
            Iter = Node.Select("Style")
            If Iter.MoveNext() Then
                Style = System.Enum.Parse(GetType(StyleBarre), Iter.Current.Value)
            End If
        Catch ex As Exception

        End Try


        Iter = Node.Select("Background")
        If Iter.MoveNext() Then
            mBack.SetXMLAll(Iter)
        End If

        Iter = Node.Select("Texte")
        If Iter.MoveNext Then
            mT.SetXMLAll(Iter)
        End If

        ' Each BoutonIndex refers to a button of the parent's sample band by its Index. A clone of
        ' that button is added, and an index the sample band lacks is skipped silently.
        Iter = Node.Select("BoutonIndex")
        Dim btn As MySymboleButton
        While Iter.MoveNext()
            Dim n As Integer = Integer.Parse(Iter.Current.Value)
            Try
                btn = Me.Parent.SymbolesButtonBandXml.GetSampleBand().ItemByIndex(n).Clone
                Me.Add(btn, False)
            Catch ex As Exception

            End Try
        End While


        ' Each Bouton element carries a full button description. A button that fails to load is
        ' dropped and the rest still load.
        Iter = Node.Select("Bouton")
        While Iter.MoveNext()
            Dim au_cas_ou_ca_gene As New MySymboleButton
            Try
                au_cas_ou_ca_gene.SetXMLBouton(Iter.Current)
                Me.Add(au_cas_ou_ca_gene, False)
            Catch ex As Exception

            End Try
        End While

        ' Buttons are added without layout and arranged once here, so Size reflects every button
        ' read.
        Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Unlike SetXML, this has no error handling: a malformed button aborts the load and the
    ''' exception reaches the caller.
    ''' </summary>
    Public Sub SetXMLBoutons(ByVal Node As System.Xml.XPath.XPathNavigator)
        Dim Iter As System.Xml.XPath.XPathNodeIterator
        Iter = Node.Select("Bouton")
        While Iter.MoveNext()
            Dim au_cas_ou_ca_gene As New MySymboleButton
            au_cas_ou_ca_gene.SetXMLBouton(Iter.Current)
            Me.Add(au_cas_ou_ca_gene, False)
        End While
        Me.ArrangeButton()
    End Sub

    ''' <summary>
    ''' Writes the band as XML children, indented by Niveau tabs, with element names SetXML reads
    ''' back. The title and LargeurButton are not written.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String
        Dim MyTabulation As String = ""
        For i As Integer = 1 To Niveau
            MyTabulation &= vbTab
        Next
        Dim s As String = MyTabulation & "<Hauteur>" & mHauteurButton.ToString & "</Hauteur>" & vbCrLf
        s &= MyTabulation & "<Visible>" & mVisible.ToString & "</Visible>" & vbCrLf
        s &= MyTabulation & "<MargeBoutonsX>" & mMargeXButton.ToString & "</MargeBoutonsX>" & vbCrLf
        s &= MyTabulation & "<MargeBoutonsY>" & mMargeYButton.ToString & "</MargeBoutonsY>" & vbCrLf
        s &= MyTabulation & "<Orientation>" & Orientation.ToString & "</Orientation>" & vbCrLf
        s &= MyTabulation & "<Style>" & Style.ToString & "</Style>" & vbCrLf
        s &= MyTabulation & "<Location>" & vbCrLf
        ' The X and Y lines get the indent twice, so at level 2 they carry four tabs rather than
        ' three.
        s &= MyTabulation & MyTabulation & "<X>" & Me.Location.X.ToString & "</X>" & vbCrLf
        s &= MyTabulation & MyTabulation & "<Y>" & Me.Location.Y.ToString & "</Y>" & vbCrLf
        s &= MyTabulation & "</Location>" & vbCrLf
        s &= mBack.GetXML(False, Niveau + 1)
        s &= mT.GetXML(False, Niveau + 1, False)
        Dim btn As MySymboleButton, btnSample As MySymboleButton
        For i As Integer = 0 To Me.Count - 1
            btn = Me.Item(i)
            ' A button with an Index that the sample band still holds is written as a BoutonIndex
            ' reference alone. Any other button is written in full inside a Bouton element.
            If btn.Index > -1 Then
                btnSample = Me.Parent.SymbolesButtonBandXml.GetSampleBand.ItemByIndex(btn.Index)
                If btnSample IsNot Nothing Then
                    s &= MyTabulation & "<BoutonIndex>" & btn.Index.ToString & "</BoutonIndex>" & vbCrLf
                Else
                    s &= MyTabulation & "<Bouton>" & vbCrLf
                    s &= btn.GetXML(Niveau + 2)
                    s &= MyTabulation & "</Bouton>" & vbCrLf
                End If
            Else
                s &= MyTabulation & "<Bouton>" & vbCrLf
                s &= btn.GetXML(Niveau + 2)
                s &= MyTabulation & "</Bouton>" & vbCrLf
            End If
        Next
        Return s
    End Function
#End Region

    ''' <summary>
    ''' Returns the title, then the button count, then one line per button.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As String = Me.Text
        s &= ", " & Count.ToString & " boutons" & vbCrLf
        Dim btn As MySymboleButton
        For Each btn In Me
            s &= btn.ToString & vbCrLf
        Next
        Return s
    End Function

End Class
End Namespace
