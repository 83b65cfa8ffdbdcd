' Interactive polygon test form: left clicks on panel P collect points into one of two lists,
' chosen by the mode that Button1 or Button2 sets, and Button3 or Button4 remove the last point of
' each list. Every change invalidates P. Its Paint handler then redraws both polygons with their
' area, centroid and bounding box, followed by whatever MyIntersection.Intersect returns for the
' pair. The stored lists stay open; each drawing works on a clone with the first point appended to
' close the ring.
Imports SELRAZO.Parseur.GeoProjections

Public Class TestPolys

#Region " Variables "

#Region " Modes "

    Private Enum ModeEnum
        Aucun
        DessinPts1
        DessinPts2
    End Enum

#End Region

    ''' <summary>
    ''' Starts as Aucun, in which clicks add no points.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.Aucun

    ''' <summary>
    ''' Clicked vertices, kept without a repeated first point so undo removes the last real click.
    ''' </summary>
    Private Pts1 As New MyTriPointArray
    Private Pts2 As New MyTriPointArray
    Private Inter As New MyTriPointArray

#End Region


#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

    ''' <summary>
    ''' Starts a new polygon 1: clears it and routes later clicks to Pts1; Button2 does the same for
    ''' Pts2.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Pts1.Clear()
        Mode = ModeEnum.DessinPts1
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Undo leaves the mode unchanged, so further clicks still go to the active list; an empty list
    ''' is left as is.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Pts1.Count > 0 Then
            Pts1.RemoveAt(Pts1.Count - 1)
        End If
        P.Invalidate()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Pts2.Clear()
        Mode = ModeEnum.DessinPts2
        P.Invalidate()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Pts2.Count > 0 Then
            Pts2.RemoveAt(Pts2.Count - 1)
        End If
        P.Invalidate()
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Me.DrawPts1(e.Graphics)
        Me.DrawPts2(e.Graphics)
        ' Any exception from the intersection drawing is discarded, and both polygons drawn above
        ' stay on screen.
        Try
            Me.DrawIntersection(e.Graphics)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DrawPts1(ByVal g As Drawing.Graphics)

        ' Fewer than three points cannot enclose an area, so only the dots are drawn. With clicks
        ' A, B, C the clone S becomes A, B, C, A, the closed ring that Area, Centroid and GetPath
        ' read.
        If Pts1.Count > 2 Then
            Dim S As MyTriPointArray
            S = Pts1.Clone()
            S.Add(Pts1(0).Clone)
            Dim F As New Font("Arial", 8, FontStyle.Regular)
            ' Text rows: polygon 1 uses y 0 and 50 and polygon 2 uses y 20 and 70, so the four
            ' lines never overlap.
            g.DrawString("Aire polygone 1 = " & Format(S.Area, "0"), F, Brushes.Black, 0, 0)
            g.DrawString("Centroid polygone 1 = (" & Format(S.Centroid.X, "0") & "," & Format(S.Centroid.Y, "0") & ")", F, Brushes.Black, 0, 50)
            F.Dispose()
            ' Alpha 50 of 255 keeps the fill translucent, so the other polygon stays visible
            ' beneath it.
            Me.DrawInterieur(g, S.GetPath, Color.Blue, 50)
            g.DrawRectangle(Pens.OrangeRed, S.Bounds.ToRectangle)
            Me.DrawPoint(g, S.Centroid, Color.Chartreuse)
        End If
        ' Drawn after the fill so dots and coordinates sit on top.
        Me.DrawPoints(g, Pts1, Color.Orange, False, True) 'affichage souhaite pour polygone 1

    End Sub

    Private Sub DrawPts2(ByVal g As Drawing.Graphics)

        If Pts2.Count > 2 Then
            Dim S As MyTriPointArray
            S = Pts2.Clone()
            S.Add(Pts2(0).Clone)
            Dim F As New Font("Arial", 8, FontStyle.Regular)
            g.DrawString("Aire polygone 2 = " & Format(S.Area, "0"), F, Brushes.Black, 0, 20)
            g.DrawString("Centroid polygone 2 = (" & Format(S.Centroid.X, "0") & "," & Format(S.Centroid.Y, "0") & ")", F, Brushes.Black, 0, 70)
            F.Dispose()
            Me.DrawInterieur(g, S.GetPath, Color.Green, 50)
            g.DrawRectangle(Pens.Green, S.Bounds.ToRectangle)
            Me.DrawPoint(g, S.Centroid, Color.Brown)
        End If
        Me.DrawPoints(g, Pts2, Color.Green, False, True) 'affichage souhaite pour polygone 2

    End Sub

    Public Sub DrawIntersection(ByVal g As Drawing.Graphics)

        ' Both inputs are closed the same way as in DrawPts1; a Nothing result draws nothing.
        If Pts1.Count > 2 And Pts2.Count > 2 Then
            Dim PA1 As MyTriPointArray = Pts1.Clone()
            PA1.Add(Pts1(0).Clone)
            Dim PA2 As MyTriPointArray = Pts2.Clone()
            PA2.Add(Pts2(0).Clone)
            Dim I As MyTriPointArray = MyIntersection.Intersect(PA1, PA2)
            If I IsNot Nothing Then
                ' Opaque fill (alpha 255) hides the translucent fills of both polygons where this
                ' shape lies.
                Me.DrawInterieur(g, I.GetPath, Color.Yellow, 255)
                Me.DrawPoints(g, I, Color.MidnightBlue, True, True)
                Me.DrawSegmentIndicateur(g, I)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Labels segment C, from point C-1 to point C, at its midpoint shifted 10 pixels up and left;
    ''' for (10,20) and (30,40) the label "/1/" is drawn at (10,20).
    ''' </summary>
    Private Sub DrawSegmentIndicateur(ByVal g As Drawing.Graphics, ByVal Pts As MyTriPointArray)

        Dim F As New Font("Arial", 8, FontStyle.Bold)
        For C As Integer = 1 To Pts.Count - 1
            Dim Pt1 As MyTriPoint = Pts(C - 1)
            Dim Pt2 As MyTriPoint = Pts(C)
            ' The / operator yields a Double, which is rounded when stored in the Integer.
            Dim X As Integer = (Pt1.X + Pt2.X) / 2
            Dim Y As Integer = (Pt1.Y + Pt2.Y) / 2
            g.DrawString("/" & C.ToString & "/", F, Brushes.Red, X - 10, Y - 10)
        Next
        F.Dispose()

    End Sub

    ''' <summary>
    ''' With IsNumber False and IsCoord True (polygons 1 and 2) each exact coordinate is written at
    ''' its point; with IsNumber True, rounded grey coordinates go 20 pixels above and a red index
    ''' 10 pixels below.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Drawing.Graphics, ByVal Pts As MyTriPointArray, ByVal C As Color, ByVal IsNumber As Boolean, ByVal IsCoord As Boolean)

        Dim F8 As New Font("Arial", 8, FontStyle.Regular)
        Dim F12 As New Font("Arial", 12, FontStyle.Bold)
        For I As Integer = 0 To Pts.Count - 1
            Me.DrawPoint(g, Pts(I), C)
            If IsCoord And Not IsNumber Then
                g.DrawString("(" & Pts(I).X.ToString & "," & Pts(I).Y.ToString & ")", F8, Brushes.Black, Pts(I).X, Pts(I).Y)
            ElseIf IsCoord And IsNumber Then
                Dim sX As String = Format(Pts(I).X, "0")
                Dim sY As String = Format(Pts(I).Y, "0")
                ' In numbered mode the last point gets neither coordinates nor an index.
                If I < Pts.Count - 1 Then
                    g.DrawString("(" & sX & "," & sY & ")", F8, Brushes.Gray, Pts(I).X, Pts(I).Y - 20)
                End If
            End If
            If I < Pts.Count - 1 Then
                If IsNumber Then g.DrawString(I.ToString, F12, Brushes.Red, Pts(I).X, Pts(I).Y + 10)
            End If
        Next
        F8.Dispose()
        F12.Dispose()

    End Sub

    Private Sub DrawPoint(ByVal g As Drawing.Graphics, ByVal Pt As MyTriPoint, ByVal C As Color)

        Dim SB As New SolidBrush(C)
        Dim PF As PointF = Pt.ToPointF
        ' 6 by 6 box centred on the point; fractional corner coordinates are converted to
        ' integers.
        Dim Rec As New Rectangle(PF.X - 3, PF.Y - 3, 6, 6)
        g.FillEllipse(SB, Rec)
        g.DrawEllipse(Pens.Red, Rec)
        SB.Dispose()

    End Sub

    ''' <summary>
    ''' Disposes the path it receives, so callers pass a fresh GetPath result and must not use it
    ''' afterwards.
    ''' </summary>
    Private Sub DrawInterieur(ByVal g As Drawing.Graphics, ByVal Pa As Drawing2D.GraphicsPath, ByVal C As Color, ByVal Opacite As Byte)

        Dim Clr As Color = Color.FromArgb(Opacite, C)
        Dim SB As New SolidBrush(Clr)
        Dim P As New Pen(C)
        g.FillPath(SB, Pa)
        g.DrawPath(P, Pa)
        Pa.Dispose()
        SB.Dispose()
        P.Dispose()

    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        ' Only left clicks count; in Aucun mode both tests fail and the click is ignored.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.DessinPts1 Then
                Pts1.Add(New MyTriPoint(e.X, e.Y))
                P.Invalidate()
            End If
            If Mode = ModeEnum.DessinPts2 Then
                Pts2.Add(New MyTriPoint(e.X, e.Y))
                P.Invalidate()
            End If
        End If
    End Sub

End Class
