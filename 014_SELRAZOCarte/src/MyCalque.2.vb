' Paints one row of a layer list for a bound layer object (BMPCalque) and turns mouse input on
' that row into events for its container. The row has a 36-pixel header showing the number, the
' name, a thumbnail, up/down buttons and a plus/minus toggle. When the layer is one of the types
' accepted by IsICalque and is expanded, 16-pixel option rows are drawn below the header. Clicks
' are hit-tested against RUp, RDown, RPlus and RVisible: presses are ignored and releases act,
' raising ClickUp/ClickDown or toggling expansion. Visibility is kept in step in both directions
' between mVisible, the VisibleCheck2 check box and the layer's PropertyChanged notifications. The
' right-click menu is rebuilt on every press, and MenuCALQUE_Click dispatches on item position, so
' the two must list items in the same order.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Windows.Forms

Partial Public Class MyCalque

    ' ESPACE VISIBLE


    Public Sub New()
        InitializeComponent()

        ' Drawing is owner-painted and double-buffered to avoid flicker; ResizeRedraw repaints the
        ' whole row on resize, which matters because option rows stretch to Me.Width and Paint
        ' itself may change the height.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint, True)
        AddHandler Load, AddressOf MyCalque_Load
        AddHandler SizeChanged, AddressOf MyCalque_SizeChanged
    End Sub

    ' Propriétés des calques
    <DefaultValue(True)> _
    Public Property IsVisible() As Boolean
        Get
            Return mVisible
        End Get
        Set(ByVal value As Boolean)
            mVisible = value
            ' Assigning Checked raises CheckedChanged when the value differs, which repeats the
            ' colour change and may raise Click unless IsLockedChanged is set.
            VisibleCheck2.Checked = mVisible
            If mVisible Then
                VisibleCheck2.ForeColor = Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
            Else
                VisibleCheck2.ForeColor = Color.Gray
            End If
            Me.Invalidate()
        End Set
    End Property
    <DefaultValue("Numéro du calque dans l'ordre de génération")> _
         Public Property Numero() As Int32
        Get
            Return mNum
        End Get
        Set(ByVal value As Int32)
            mNum = value
        End Set
    End Property
    <DefaultValue("Nom du calque")> _
         Public Property BMPCalque() As IBmpCalque
        Get
            Return mBMPCalque
        End Get
        Set(ByVal value As IBmpCalque)
            ' The Handled flag lives on the layer object, so a layer already flagged by another
            ' subscriber is not subscribed again here, and only a flagged layer is unsubscribed
            ' when it is replaced.
            If mBMPCalque IsNot Nothing Then
                If mBMPCalque.Handled Then
                    RemoveHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
                    mBMPCalque.Handled = False
                End If
            End If
            mBMPCalque = value
            If mBMPCalque IsNot Nothing Then
                If Not mBMPCalque.Handled Then
                    AddHandler mBMPCalque.PropertyChanged, AddressOf PropertyChanged
                    mBMPCalque.Handled = True
                End If
                ' The check box caption always uses Nom, while DrawText shows Label when Label is
                ' not empty.
                VisibleCheck2.Text = mBMPCalque.Nom()
            End If
        End Set
    End Property
    Private Sub MyCalque_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        mBMPCalque.SetProprietes()
        Me.Invalidate()
    End Sub
    Private Sub MyCalque_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Button actions fire on release; the MouseDown handler deliberately does nothing in these
        ' regions, so each click acts once.
        If RUp.Contains(e.X, e.Y) Then
            RaiseEvent ClickUp(Me)
        ElseIf RDown.Contains(e.X, e.Y) Then
            RaiseEvent ClickDown(Me)
        ElseIf RPlus.Contains(e.X, e.Y) Then
            'inversion
            IsExpended = Not (IsExpended)
            ' Copying the flag onto the layer keeps the expanded state with the layer; the
            ' Invalidate leads to Paint, where SetHeightFromObject grows or shrinks the row.
            mBMPCalque.IsExpended = IsExpended
            Me.Invalidate()
        Else
            ' Releases outside the three buttons are passed on to the container only while
            ' IsLocked is set.
            If IsLocked Then
                RaiseEvent MouseUp(sender, e)
            End If
        End If
    End Sub
    Private Sub MyCalque_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' The menu is cleared on every press so that left clicks never show a stale menu; a right
        ' press rebuilds it from the current layer type before the button is released.
        Me.ContextMenu = Nothing
        If e.Button = MouseButtons.Left Then
            If RUp.Contains(e.X, e.Y) Then

            ElseIf RDown.Contains(e.X, e.Y) Then

            ElseIf RPlus.Contains(e.X, e.Y) Then

            ElseIf RVisible.Contains(e.X, e.Y) Then
                RaiseEvent MouseDown(sender, e)
            ElseIf e.Y > 36 Then 'Options
                ClickOnOption(e)
            End If
        ElseIf e.Button = MouseButtons.Right Then
            ContextMenuIA()
        End If
    End Sub
    Private Sub MyCalque_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If RUp.Contains(e.X, e.Y) Then
            ' Current only changes the cursor until the next mouse message, while the default
            ' branch sets the control's own Cursor.
            Cursor.Current = Cursors.Hand
        ElseIf RDown.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        ElseIf RPlus.Contains(e.X, e.Y) Then
            Cursor.Current = Cursors.Hand
        Else
            Me.Cursor = Cursors.Default
        End If
    End Sub
#Region "Options"
    Private Sub ClickOnOption(ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsICalque() Then
            Dim O As ICalque = DirectCast(mBMPCalque.oB, ICalque)
            ' The vertical click position is passed as the argument; the layer turns it into the
            ' option number handed to CalqueSetOption.
            Dim n As Short = O.CalqueIndexFromX(CShort(e.Y))
            O.CalqueSetOption(n)
            Me.Invalidate()
        End If
    End Sub
    Private Sub VisibleCheck2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VisibleCheck2.CheckedChanged
        ' This runs both for user clicks and for the IsVisible setter, so mVisible is re-read from
        ' the check box in either case.
        mVisible = VisibleCheck2.Checked
        If mVisible Then
            VisibleCheck2.ForeColor = Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            VisibleCheck2.ForeColor = Color.Gray
        End If
        Me.Invalidate()
        ' When PropertyChanged has set IsLockedChanged, the container is not notified through
        ' Click.
        If IsLockedChanged Then
        Else
            RaiseEvent Click(Me)
        End If
    End Sub
    Private Sub MyCalque_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' The height is fixed before drawing, because it depends on the expanded state and on the
        ' layer's CalqueHeight.
        SetHeightFromObject()
        ' A temporary row is filled flat with Col2; otherwise the layer's background is drawn over
        ' the clip rectangle, and the check box takes Col1 so it blends into the gradient's start.
        If IsTemp Then
            e.Graphics.Clear(mBMPCalque.Back.Back.Col2)
            VisibleCheck2.BackColor = mBMPCalque.Back.Back.Col2
        Else
            Dim p As New GraphicsPath
            p.AddRectangle(e.ClipRectangle)
            mBMPCalque.Back.Back.Draw(e.Graphics, p)
            p.Dispose()
            VisibleCheck2.BackColor = mBMPCalque.Back.Back.Col1
        End If
        ' Order matters: the background first, then the text and options, the thumbnail, the
        ' arrows, and finally a black line on the last pixel row that separates stacked rows.
        DrawVisible(e.Graphics)
        DrawThumb(e.Graphics)
        DrawUpDown(e.Graphics)
        Dim P2 As System.Drawing.Pen = New System.Drawing.Pen(Color.Black)
        e.Graphics.DrawLine(P2, 0, Me.Height - 1, Me.Width, Me.Height - 1)
        P2.Dispose()

    End Sub
    ''' <summary>
    ''' The thumbnail is squeezed into 30x30 at (3,3) inside the 36-pixel header; exceptions from
    ''' DrawImage are swallowed so that a bad image does not stop the rest of the painting.
    ''' </summary>
    Public Sub DrawThumb(ByVal g As Graphics)
        If mThumb IsNot Nothing Then
            Try
                g.DrawImage(mThumb, 3, 3, 30, 30)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Sub DrawVisible(ByVal g As Graphics)
        DrawNumber(g)
        DrawText(g)
        ' GetNbOption is above zero only for ICalque types, so other layers never show the
        ' plus/minus box or option rows.
        If GetNbOption() > 0 Then
            DrawMinusPlus(g)
            DrawOptions(g)
        End If
    End Sub
    Private Sub DrawText(ByVal g As Graphics)
        Dim T As Color
        ' A hidden layer shows its text in the system grey; a visible one uses the configured
        ' tool-window colour.
        If mVisible Then
            T = Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            T = SystemColors.GrayText
        End If

        Dim S As New StringFormat
        S.LineAlignment = StringAlignment.Center
        S.Alignment = StringAlignment.Near
        Dim B As New SolidBrush(T)
        If mBMPCalque.Label <> "" Then
            g.DrawString(mBMPCalque.Label, Déclarations.CONFIG.GENERAL.ToolWindowsFont, B, RText, S)
        Else
            g.DrawString(mBMPCalque.Nom, Déclarations.CONFIG.GENERAL.ToolWindowsFont, B, RText, S)
        End If
        B.Dispose()
        S.Dispose()
    End Sub
    Private Sub DrawPoint_old(ByVal g As Graphics)
        If mVisible Then
            Dim BUTTONPATH As GraphicsPath
            Dim BUTTONGRADIENT As PathGradientBrush
            Dim DescBut As Color() = New Color() {}
            BUTTONPATH = New GraphicsPath
            BUTTONPATH.AddEllipse(RPoint)
            BUTTONGRADIENT = New PathGradientBrush(BUTTONPATH)
            BUTTONGRADIENT.CenterColor = Color.OrangeRed
            ReDim DescBut(0)
            DescBut(0) = MyColor.OpacityColor(Color.Yellow, 30)
            BUTTONGRADIENT.SurroundColors = DescBut
            g.FillEllipse(BUTTONGRADIENT, RPoint)
            BUTTONGRADIENT.Dispose()
            BUTTONPATH.Dispose()
        Else
            Dim BUTTONPATH As GraphicsPath
            Dim BUTTONGRADIENT As PathGradientBrush
            Dim DescBut As Color() = New Color() {}
            BUTTONPATH = New GraphicsPath
            BUTTONPATH.AddEllipse(RPoint)
            BUTTONGRADIENT = New PathGradientBrush(BUTTONPATH)
            BUTTONGRADIENT.CenterColor = Color.LightGray
            ReDim DescBut(0)
            DescBut(0) = MyColor.OpacityColor(Color.Gray, 30)
            BUTTONGRADIENT.SurroundColors = DescBut
            g.FillEllipse(BUTTONGRADIENT, RPoint)
            BUTTONGRADIENT.Dispose()
            BUTTONPATH.Dispose()
        End If
    End Sub
    Private Sub DrawNumber(ByVal g As Graphics)
        Dim T As Color
        Dim S As New StringFormat
        S.LineAlignment = StringAlignment.Center
        S.Alignment = StringAlignment.Near
        If mVisible Then
            T = Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Else
            T = SystemColors.GrayText
        End If
        ' A number of zero or less is not drawn, which leaves the number area empty.
        If mNum > 0 Then
            Dim B As New SolidBrush(T)
            g.DrawString(mNum.ToString, Déclarations.CONFIG.GENERAL.ToolWindowsFont, B, RNum, S)
            B.Dispose()
        End If
        S.Dispose()
    End Sub
    ''' <summary>
    ''' Option row j covers Y from 36 + (j - 1) * 16 over 16 pixels; for example j = 3 gives 68 to
    ''' 84. Even rows (j / 2 equals Int(j / 2)) get a diagonal Col1-to-Col2 gradient and odd rows
    ''' stay plain Col1, which gives a striped list.
    ''' </summary>
    Private Sub DrawOptions(ByVal g As Graphics)
        If IsExpended Then
            Dim S As New StringFormat
            S.LineAlignment = StringAlignment.Center
            S.Alignment = StringAlignment.Near
            Dim T As Color
            If mVisible Then
                T = Color.Black
            Else
                T = SystemColors.GrayText
            End If
            For j As Short = 1 To GetNbOption()
                Dim p As New MyPathBackground
                p.Bord.Color1 = MyColor.OpacityColor(Color.LightGray, 60)
                p.Back.Col1 = mBMPCalque.Back.Back.Col1
                If j / 2 = Int(j / 2) Then
                    p.Back.Col2 = mBMPCalque.Back.Back.Col2
                    p.Back.IsDegrade = True
                    p.Back.BackDegrade = IBack.TypeDegrade.Diagonale
                End If
                Dim RIT As New RectangleF(65, 36 + (j - 1) * 16, Me.Width - 65, 16)
                Dim PIT As New GraphicsPath
                PIT.AddRectangle(RIT)
                p.Draw(g, PIT, True)
                PIT.Dispose()
                Dim RP As New RectangleF(70, 36 + (j - 1) * 16 + 2, 25, 12)
                Dim rT As RectangleF = New RectangleF(100, 36 + (j - 1) * 16, Me.Width - 100, 16)
                If IsICalque() Then
                    Dim O As ICalque = DirectCast(mBMPCalque.oB, ICalque)
                    ' The layer is asked for a 20x16 option image with a zero-based index, which
                    ' is drawn scaled into the 25x12 RP box; the bitmap is disposed once drawn.
                    Dim Bmp As Bitmap = O.CalqueOptionVignette(j - 1, 20, 16)
                    g.DrawImage(Bmp, RP)
                    Bmp.Dispose()
                    Dim F As Font = New Font(Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8, FontStyle.Regular)
                    Dim B As New SolidBrush(Déclarations.CONFIG.GENERAL.ToolWindowsCPolice)
                    g.DrawString(O.CalqueOptionName(j - 1), F, B, rT, S)
                    B.Dispose()
                    F.Dispose()
                Else
                    Dim F As Font = New Font(Déclarations.CONFIG.GENERAL.ToolWindowsFont.Name, 8, FontStyle.Regular)
                    Dim B As New SolidBrush(T)
                    g.DrawString("Option " + j.ToString, F, B, rT, S)
                    B.Dispose()
                    F.Dispose()
                End If

            Next

        End If
    End Sub
    Private Sub DrawMinusPlus(ByVal g As Graphics)
        ' P1-P2 is the horizontal midline and P3-P4 the vertical one, so an expanded row shows a
        ' minus and a collapsed row shows a plus.
        Dim P1 As New Point(RPlus.X, RPlus.Y + (RPlus.Height) / 2)
        Dim P2 As New Point(RPlus.X + RPlus.Width, RPlus.Y + (RPlus.Height) / 2)
        Dim P3 As New Point(RPlus.X + RPlus.Width / 2, RPlus.Y)
        Dim P4 As New Point(RPlus.X + RPlus.Width / 2, RPlus.Y + RPlus.Height)
        g.FillRectangle(Brushes.LightGoldenrodYellow, Rectangle.Round(RPlus))
        Dim p As New Pen(Déclarations.CONFIG.GENERAL.ToolWindowsCPolice)
        g.DrawRectangle(p, Rectangle.Round(RPlus))
        If IsExpended Then
            g.DrawLine(p, P1, P2)
        Else
            g.DrawLine(p, P1, P2)
            g.DrawLine(p, P3, P4)
        End If
        p.Dispose()
    End Sub
    Private Sub SetHeightFromObject()
        ' 36 is the collapsed header height, which is also the Y threshold for option clicks in
        ' MouseDown and the start of the rows in DrawOptions.
        Dim H As Short = 36
        If IsExpended AndAlso BMPCalque.oB IsNot Nothing AndAlso IsICalque() Then
            Dim o As ICalque = DirectCast(mBMPCalque.oB, ICalque)
            H = o.CalqueHeight()
        End If
        ' Setting Height inside Paint triggers a resize and, with ResizeRedraw, another paint;
        ' comparing first stops that from repeating once the height is stable.
        If H <> Me.Height Then
            Me.Height = H
        End If
    End Sub
    Private Function GetNbOption() As Int16
        ' Returns 0 when the layer has no object or its object is not one of the ICalque types, so
        ' callers can use the count to decide whether options exist.
        If BMPCalque.oB IsNot Nothing AndAlso IsICalque() Then
            Dim o As ICalque = DirectCast(mBMPCalque.oB, ICalque)
            Return CShort(o.CalqueNbOption())
        End If
        Return 0
    End Function
    Private Function IsICalque() As Boolean
        ' This is an explicit list of concrete types, not an interface test, so a new layer type
        ' gets options, expansion height and option clicks only once it is added here; the
        ' non-short-circuit Or evaluates every test.
        If TypeOf BMPCalque.oB Is MyCartes Or TypeOf BMPCalque.oB Is MyCadreBackground _
        Or TypeOf BMPCalque.oB Is Legendes.MyGraphs Or TypeOf BMPCalque.oB Is Legendes.MyLegends _
        Or TypeOf BMPCalque.oB Is Couches.Polygones.MyPolygones Or TypeOf BMPCalque.oB Is Couches.Reseaux.MyReseaux _
        Or TypeOf BMPCalque.oB Is Couches.Points.MyVilles Or TypeOf BMPCalque.oB Is Couches.Cercles.MyCercles _
        Or TypeOf BMPCalque.oB Is Couches.Geo.MyGlobe Or TypeOf BMPCalque.oB Is Couches.Geo.MyMeridiens Or _
        TypeOf BMPCalque.oB Is Couches.Geo.MyParalleles Or TypeOf BMPCalque.oB Is Couches.Flux.MyFlux Then
            Return True
        End If
        Return False
    End Function
    Private Function IsIAttributable() As Boolean

        ' These types must implement IAttributable, because MenuCALQUE_Click casts to it whenever
        ' this returns True.
        If TypeOf BMPCalque.oB Is MyCartes Or TypeOf BMPCalque.oB Is Couches.Polygones.MyPolygones _
        Or TypeOf BMPCalque.oB Is Couches.Cercles.MyCercles Or TypeOf BMPCalque.oB Is Couches.Reseaux.MyReseaux _
    Or TypeOf BMPCalque.oB Is Couches.Points.MyVilles Or TypeOf BMPCalque.oB Is Couches.Flux.MyFlux Then
            Return True
        End If
        Return False
    End Function
    Public Sub ContextMenuIA()

        Dim MenuOBJ As EventHandler
        Dim c As New ContextMenu
        MenuOBJ = AddressOf MenuCALQUE_Click
        ' Separators take up item positions, so the first menu has Monter at 3, Descendre at 4,
        ' Développer at 6, Réduire at 7 and Renommer at 8, and the other two menus have 0, 1, 3, 4
        ' and 5; MenuCALQUE_Click depends on these positions.
        If IsIAttributable() Then


            'IAttributable
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Activer le calque", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Rechercher ...", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Monter", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Descendre", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Développer", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Réduire", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer", MenuOBJ, Shortcut.None))

        ElseIf IsICalque() Then


            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Monter", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Descendre", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Développer", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Réduire", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer", MenuOBJ, Shortcut.None))
        Else

            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Monter", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Descendre", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Développer", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Réduire", MenuOBJ, Shortcut.None))
            c.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer", MenuOBJ, Shortcut.None))

        End If
        ' Assigning the menu here, during the right-button press, lets the context menu that
        ' follows the release show the freshly built items.
        Me.ContextMenu = c
    End Sub
    Private Sub MenuCALQUE_Click(ByVal sender As Object, ByVal e As EventArgs)

        If IsIAttributable() Then
            Dim o As IAttributable = DirectCast(mBMPCalque.oB, IAttributable)
            ' Index is the item's position in its parent menu, including separators, so it follows
            ' the order used in ContextMenuIA.
            Select Case DirectCast(sender, MenuItem).Index
                Case 0

                    o.ActiverCouche()

                Case 1 'Rechercher

                    o.Rechercher()
                Case 3
                    RaiseEvent ClickUp(Me)
                Case 4
                    RaiseEvent ClickDown(Me)

                Case 6
                    Me.IsExpended = True
                    mBMPCalque.IsExpended = True
                    ' The parent is assumed to be a CalqueControl; repainting it with its children
                    ' redraws every row after the height change.
                    DirectCast(Me.Parent, Formes.Calques.CalqueControl).Invalidate(True)
                Case 7
                    Me.IsExpended = False
                    mBMPCalque.IsExpended = False
                    DirectCast(Me.Parent, Formes.Calques.CalqueControl).Invalidate(True)
                Case 8
                    ' Renommer opens the layer's property editor through SetProprietes.
                    mBMPCalque.SetProprietes()
            End Select
        Else
            Select Case DirectCast(sender, MenuItem).Index
                Case 0
                    RaiseEvent ClickUp(Me)
                Case 1
                    RaiseEvent ClickDown(Me)


                Case 3
                    Me.IsExpended = True
                    mBMPCalque.IsExpended = True
                    DirectCast(Me.Parent, Formes.Calques.CalqueControl).Invalidate(True)
                Case 4
                    Me.IsExpended = False
                    mBMPCalque.IsExpended = False
                    DirectCast(Me.Parent, Formes.Calques.CalqueControl).Invalidate(True)
                Case 5
                    mBMPCalque.SetProprietes()
            End Select
        End If
        ' Every menu action, even one with no matching case, ends with a full repaint of the
        ' parent.
        Me.Parent.Invalidate(True)
    End Sub
#End Region
    ''' <summary>
    ''' When RedrawChanged is False, IsLockedChanged is True while IsVisible is assigned, so
    ''' CheckedChanged updates the colours without raising Click; when it is True, Click is raised
    ''' if the check state actually changes. The flag is cleared afterwards so later user clicks
    ''' notify the container again.
    ''' </summary>
    Private Sub PropertyChanged(ByVal RedrawChanged As Boolean)
        IsLockedChanged = Not (RedrawChanged)
        IsVisible = mBMPCalque.IsVisible()
        Me.Invalidate()
        IsLockedChanged = False
    End Sub
End Class
