' Draws a scatter of labelled points in the picture box P and lets the user inspect or exclude
' them. Init copies parallel arrays into a Coord, whose ReDraw scales the data to P's size and
' renders dots and a diagonal into a cached bitmap. P_Paint draws that bitmap, then the hover
' label, then the selection outline. Mouse moves hit-test the dots, a left click outlines the dot
' under the cursor, and a right click can raise VirerIndividu with that point's label. Init must
' run before the mouse and paint handlers do anything, because mCoord stays Nothing until then.
Imports Microsoft.VisualBasic
Imports Selrazo.Graph
Imports System.Drawing.Drawing2D

Public Class GRReg

    Private mCoord As Coord
    ''' <summary>
    ''' Clone of the point under the cursor, or Nothing; set by P_MouseMove and read by painting and
    ''' clicks.
    ''' </summary>
    Private PtTEMP As PtsReg
    Private mPoint As Point
    ''' <summary>
    ''' Selection outline in pixels; an empty rectangle means nothing is outlined.
    ''' </summary>
    Private RSel As New Drawing.Rectangle()
    Public Event VirerIndividu(ByVal Indiv As String)

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        ' P_MouseMove has no Handles clause, so this line is what wires hover tracking.
        AddHandler P.MouseMove, AddressOf P_MouseMove
    End Sub

    ''' <summary>
    ''' Indiv, X, Yhat and Ui are read by the same index, so X, Yhat and Ui need at least as many
    ''' entries as Indiv. Indiv needs at least one entry, because the range scans in Coord start
    ''' from item 0. Each call builds a fresh Coord, which discards earlier points.
    ''' </summary>
    Sub Init(ByVal Indiv() As String, ByVal X() As Single, ByVal Yhat() As Single, ByVal Ui() As Single)

        mCoord = New Coord
        mCoord.mP = P

        Dim I As Short

        For I = 0 To UBound(Indiv)
            Dim Pt As New PtsReg
            Pt.mX = X(I)
            Pt.mY = Yhat(I)
            Pt.mUi = Ui(I)
            Pt.mLibelle = Indiv(I)
            mCoord.mPts.Add(Pt)
        Next

        mCoord.ReDraw()

        ' Forces P_Paint to run, so the new bitmap shows at once.
        P.Invalidate()

    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mCoord Is Nothing Then Exit Sub
        mCoord.Draw(e.Graphics)
        ' Drawn after the bitmap so that the label lies on top of the dots.
        If Not PtTEMP Is Nothing Then PtTEMP.DrawLibelle(e.Graphics, CShort(mPoint.X), CShort(mPoint.Y), P.Width, P.Height)

        ' Only a rectangle with positive X and Y is drawn, so the empty rectangle set on clicks
        ' elsewhere hides the outline.
        If RSel.X > 0 And RSel.Y > 0 Then
            e.Graphics.DrawRectangle(Drawing.Pens.Red, RSel)
        End If


    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        If e.Button = MouseButtons.Left Then
            If Not Me.PtTEMP Is Nothing Then
                ' Outlines the same 6x6 square the dot occupies.
                Me.RSel = Me.PtTEMP.GetBounds
                P.Invalidate()
            Else
                Me.RSel = New Drawing.Rectangle()
            End If
        ElseIf e.Button = MouseButtons.Right Then
            If Not Me.PtTEMP Is Nothing Then
                ' PtTEMP is a clone, so only its label leaves this control. The point itself stays
                ' in mCoord until the event handler acts.
                Dim R As Integer = MsgBox("Voulez-vous exclure cette individu de la régression ?", MsgBoxStyle.OkCancel, "Régression")
                If R = MsgBoxResult.Ok Then RaiseEvent VirerIndividu(Me.PtTEMP.mLibelle)
                P.Invalidate()
            Else
                Me.RSel = New Drawing.Rectangle()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the point under the cursor, if any, and where the cursor is, so that P_Paint draws
    ''' its label there.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCoord Is Nothing Then Exit Sub
        PtTEMP = mCoord.IsOnObject(e.X, e.Y)
        mPoint = e.Location
        P.Invalidate()
    End Sub


#Region "Classe Map"

    ''' <summary>
    ''' Maps data values to pixels of mP and caches the rendered scatter in mBMP. InitCoordonnees
    ''' must run before any Coord* call, because it sets the ranges and the scale factors.
    ''' </summary>
    Friend Class Coord
        Friend mBMP As Bitmap
        Friend mPts As PtsRegs
        Friend mP As PictureBox
        Friend mMinX, mMinY, mMaxX, mMaxY As Single
        ''' <summary>
        ''' Pixels per data unit on each axis.
        ''' </summary>
        Friend UnitéX As Single, UnitéY As Single

        Sub New()
            mPts = New PtsRegs
        End Sub

        ''' <summary>
        ''' The X range comes from mX. The Y range covers both mY and mUi, so both series fit
        ''' vertically. For example, a width of 400 with X from 2 to 10 gives 50 pixels per unit.
        ''' </summary>
        Friend Sub InitCoordonnees()
            Dim MinY, MaxY, MinX, MaxX As Single
            MinX = Me.GetMinX
            MinY = Me.GetMinUi
            MaxX = Me.GetMaxX
            MaxY = Me.GetMaxUi
            mMaxX = MaxX
            mMinX = MinX
            mMinY = Me.GetMinY
            mMaxY = Me.GetMaxY
            If mMinY > MinY Then mMinY = MinY
            If mMaxY < MaxY Then mMaxY = MaxY
            UnitéX = Math.Abs(mP.Width) / (mMaxX - mMinX)
            UnitéY = Math.Abs(mP.Height) / (mMaxY - mMinY)
        End Sub

        Friend Sub ReDraw()
            Dim Pt As PtsReg
            Me.InitCoordonnees()
            ' Sized to P at the time of the call, so a resized P needs another ReDraw.
            mBMP = New Bitmap(Me.mP.Width, Me.mP.Height)

            Dim gg As Graphics
            gg = Graphics.FromImage(mBMP)
            gg.Clear(Color.Black)

            Dim r As RectangleF
            Dim P As New GraphicsPath
            For Each Pt In mPts
                ' Dots are placed at (mVraiX, mVraiUi), and IsOnPoint and GetBounds use these same
                ' two values.
                Pt.mVraiUi = Me.CoordY(Pt.mUi)
                Pt.mVraiX = Me.CoordX(Pt.mX)
                Pt.mVraiY = Me.CoordY(Pt.mY)
                ' A 6x6 square centred on the point, so the dot is centred on its coordinates.
                r = New RectangleF(Pt.mVraiX - 3, Pt.mVraiUi - 3, 6, 6)
                gg.FillEllipse(Brushes.Orange, r)
            Next
            Using LinePen As New Pen(Color.LightYellow, 2)
                ' CoordX(mMinX) is 0 and CoordY(mMinY) is the height, so this line always runs
                ' from the bottom-left corner to the top-right corner of the bitmap.
                gg.DrawLine(LinePen, Me.CoordX(mMinX), Me.CoordY(mMinY), Me.CoordX(mMaxX), Me.CoordY(mMaxY))
            End Using
            gg.Dispose()
        End Sub

        Friend Sub Draw(ByVal g As Graphics)
            g.DrawImage(mBMP, 0, 0)
        End Sub

        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As PtsReg
            Return Me.mPts.IsOnObject(x, y)
        End Function

        Function CoordX(ByRef V As Single) As Single
            CoordX = Me.UnitéX * (V - Me.mMinX)
        End Function

        Function CoordY(ByRef V As Single) As Single
            ' Y is flipped so that larger values sit higher: mMaxY maps to 0 and mMinY maps to the
            ' height.
            CoordY = Me.UnitéY * (Me.mMaxY - V)
        End Function

        ''' <summary>
        ''' Inverse of CoordX, turning a pixel back into a data value.
        ''' </summary>
        Function CoordInvX(ByRef V As Single) As Single
            CoordInvX = Me.mMinX + V / UnitéX
        End Function

        Function CoordInvY(ByRef V As Single) As Single
            CoordInvY = Me.mMaxY - V / UnitéY
        End Function

        ''' <summary>
        ''' Linear scan from item 0. On an empty list, Item returns Nothing, so the list must be
        ''' non-empty. The five other range scans below follow the same pattern.
        ''' </summary>
        Friend Function GetMinX() As Single
            Dim Res As Single = mPts.Item(0).mX
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mX < Res Then
                        Res = mPts.Item(I).mX
                    End If
                Next
            End If
            Return Res
        End Function

        Friend Function GetMaxX() As Single
            Dim Res As Single = mPts.Item(0).mX
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mX > Res Then
                        Res = mPts.Item(I).mX
                    End If
                Next
            End If
            Return Res
        End Function

        Friend Function GetMinY() As Single
            Dim Res As Single = mPts.Item(0).mY
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mY < Res Then
                        Res = mPts.Item(I).mY
                    End If
                Next
            End If
            Return Res
        End Function

        Friend Function GetMaxY() As Single
            Dim Res As Single = mPts.Item(0).mY
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mY > Res Then
                        Res = mPts.Item(I).mY
                    End If
                Next
            End If
            Return Res
        End Function

        Friend Function GetMinUi() As Single
            Dim Res As Single = mPts.Item(0).mUi
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mUi < Res Then
                        Res = mPts.Item(I).mUi
                    End If
                Next
            End If
            Return Res
        End Function

        Friend Function GetMaxUi() As Single
            Dim Res As Single = mPts.Item(0).mUi
            Dim I As Integer
            If mPts.Count > 1 Then
                For I = 1 To mPts.Count - 1
                    If mPts.Item(I).mUi > Res Then
                        Res = mPts.Item(I).mUi
                    End If
                Next
            End If
            Return Res
        End Function

    End Class
#End Region

#Region "Classe PtsRegs"

    ''' <summary>
    ''' Typed list of PtsReg, with lookups by index or by label.
    ''' </summary>
    Friend Class PtsRegs
        Inherits System.Collections.CollectionBase
        Implements System.ICloneable
        Public Sub New()
            MyBase.New()
        End Sub

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Resultat As New PtsRegs
            Dim I As PtsReg
            For Each I In Me.List
                ' Deep copy: each point is cloned, so edits to the copy do not reach the source.
                Resultat.Add(CType(I.Clone(), PtsReg))
            Next
            Return Resultat
        End Function


        Default Public Property Item(ByVal Index As Integer) As PtsReg
            Get
                Try
                    ' Any failure, such as an index out of range, is swallowed and gives Nothing.
                    Return CType(List.Item(Index), PtsReg)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
            Set(ByVal NEWVALUE As PtsReg)
                List.Item(Index) = NEWVALUE
            End Set
        End Property

        Default Public Property Item(ByVal Libelle As String) As PtsReg
            Get
                Dim P As PtsReg
                For Each P In Me.List
                    ' Returns the first point whose label matches; labels are not required to be
                    ' unique.
                    If P.mLibelle = Libelle Then Return P
                Next
                Return Nothing
            End Get
            Set(ByVal NEWVALUE As PtsReg)
                Dim P As PtsReg
                Dim I As Integer
                For I = 0 To List.Count - 1
                    P = CType(List.Item(I), PtsReg)
                    ' The setter replaces every point with a matching label, not just the first
                    ' one.
                    If P.mLibelle = Libelle Then List.Item(I) = NEWVALUE
                Next
            End Set
        End Property

        Public Sub Add(ByVal Lig As PtsReg)
            List.Add(Lig)
        End Sub

        Public Sub Remove(ByVal Index As Integer)
            ' An index out of range is silently ignored.
            If Index > Count - 1 Or Index < 0 Then
            Else
                Try
                    List.RemoveAt(Index)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Function LibExiste(ByVal Z As String) As Boolean
            Dim P As PtsReg
            For Each P In Me.List
                If P.mLibelle = Z Then Return True
            Next
            Return False
        End Function

        Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As PtsReg
            Dim P As PtsReg
            For Each P In Me.List
                If P.IsOnPoint(CShort(x), CShort(y)) Then
                    ' Returns a clone of the first hit, so the caller cannot modify the stored
                    ' point through it.
                    Return CType(P.Clone(), PtsReg)
                End If
            Next
            Return Nothing
        End Function

    End Class
#End Region

#Region "Classe PtsReg"

    ''' <summary>
    ''' One data point: mX, mY and mUi are data values, while the mVrai fields hold pixel positions
    ''' set by Coord.ReDraw.
    ''' </summary>
    Friend Class PtsReg
        Implements System.ICloneable

        Friend mX As Single
        Friend mY As Single
        Friend mUi As Single

        Friend mVraiX As Single
        Friend mVraiY As Single
        Friend mVraiUi As Single

        Friend mLibelle As String
        Friend mIsVisible As Boolean = True

        Sub New()
        End Sub

        Sub DrawLibelle(ByVal g As Graphics, ByVal x As Short, ByVal y As Short, ByVal W As Integer, ByVal H As Integer)

#Region "Version avec affichage multiligne"
            Dim R As Drawing.RectangleF
            Dim S As SizeF
            Dim Stemp As String
            Stemp = Me.mLibelle & ControlChars.CrLf
            ' The label shows the point's name and its mX and mY values, even though the dot is
            ' placed using mUi.
            Stemp &= "X" & ControlChars.Tab & "=" & Me.mX.ToString & ControlChars.CrLf
            Stemp &= "Y" & ControlChars.Tab & "=" & Me.mY.ToString

            Dim Fnt As New Font("Arial", 8, FontStyle.Regular)
            S = g.MeasureString(Stemp, Fnt)
            Dim Pt As New Point(CInt((x)), CInt((y)))
            ' The box is centred on x, pushed left when it would pass W and pinned at 0 when it
            ' would start before 0. For example, with W 400, a width of 100 and x 380, 380 + 50 >
            ' 400, so X becomes 300.
            If Pt.X + S.Width / 2 > W Then
                Pt.X = CInt((W - S.Width))
            ElseIf Pt.X - S.Width / 2 < 0 Then
                Pt.X = 0
            Else
                Pt.X = CInt((Pt.X - S.Width / 2))
            End If
            ' The box sits 30 pixels below the cursor, or above it when there is not enough room
            ' below.
            If Pt.Y + S.Height + 30 > H Then
                Pt.Y = CInt((Pt.Y - (S.Height + 30)))
            Else
                Pt.Y = Pt.Y + 30
            End If
            ' Four extra pixels of width leave room around the centred text.
            R = New Drawing.RectangleF(Pt.X, Pt.Y, S.Width + 4, S.Height)

            Dim SF As New StringFormat()
            SF.Alignment = StringAlignment.Center
            SF.LineAlignment = StringAlignment.Center
            g.FillRectangle(Brushes.LightYellow, Rectangle.Round(R))
            g.DrawRectangle(Pens.Gray, Rectangle.Round(R))
            g.DrawString(Stemp, Fnt, Brushes.Black, R, SF)
            Fnt.Dispose()
#End Region

        End Sub

        ''' <summary>
        ''' Hits within 3 pixels on each axis, inclusive, of the dot centre. A dot at (100,50)
        ''' matches a cursor at (103,47) but not one at (104,50).
        ''' </summary>
        Function IsOnPoint(ByVal x As Short, ByVal y As Short) As Boolean
            If x - 3 <= Me.mVraiX And Me.mVraiX <= x + 3 _
                And y - 3 <= Me.mVraiUi And Me.mVraiUi <= y + 3 Then
                Return True
            End If
            Return False
        End Function

        Function GetBounds() As Drawing.Rectangle
            Dim R As New Drawing.RectangleF(Me.mVraiX - 3, Me.mVraiUi - 3, 6, 6)
            Return Rectangle.Round(R)
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Result As New PtsReg()
            Result.mX = Me.mX
            Result.mY = Me.mY
            Result.mUi = Me.mUi
            Result.mVraiX = Me.mVraiX
            Result.mVraiY = Me.mVraiY
            Result.mVraiUi = Me.mVraiUi
            Result.mLibelle = Me.mLibelle
            Result.mIsVisible = Me.mIsVisible
            Return Result
        End Function

    End Class
#End Region

End Class
