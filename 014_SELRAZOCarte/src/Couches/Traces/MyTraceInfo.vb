' Draws a trace's information box on the map as three columns: right-aligned labels, a column of
' colons and left-aligned formatted values, with one row per label. Route labels give rows when
' IsParcours is set. Time labels give rows when IsVitesse is set and the parent trace has speed
' data. The row pitch divides the box height by that row count. Values come from matching each
' label against a fixed set of French names and reading the parent trace's InfosParcours, so oP
' must be set through SetParent before Draw. MyTraceUser holds the user details attached to a
' trace and copies them field by field.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Dessin.Fonctions
Imports Selrazo.Stat

Namespace Couches.Traces

    Partial Public Class MyTraceInfo
        Implements ICloneable

        Public mBounds As Rectangle
        Public mTexte As String

        Public IsParcours As Boolean
        Public IsVitesse As Boolean
        Public IsAffiche As Boolean

        Public mRapportPolice As Double = 1
        ''' <summary>
        ''' Parent trace. Draw and the sizing helpers read it even when IsVitesse is False, because
        ''' the And tests evaluate both sides, so it must not be Nothing when drawing.
        ''' </summary>
        Public oP As MyTraceGPS

        ''' <summary>
        ''' A copy of the box (same bounds, text, flags, font ratio and trace), used while it is
        ''' dragged on the map.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' The copy is shallow: the label lists and oP are shared with the original, while
            ' bounds, flags, text and font ratio become independent values.
            Return Me.MemberwiseClone()
        End Function

        ''' <summary>
        ''' Labels of the route rows, in display order. Each must be one of the names GetTexteItem
        ''' recognises, or its value cell gets Nothing.
        ''' </summary>
        Private mListeParcours As List(Of String)
        ''' <summary>
        ''' Labels of the time and speed rows, shown after the route rows only when the parent trace
        ''' has speed data.
        ''' </summary>
        Private mListeTemps As List(Of String)

        ''' <summary>
        ''' Moves or resizes the box to R; Redessine redraws the trace's information layer.
        ''' </summary>
        Public Sub ChangeBounds(ByVal R As Rectangle, ByVal Redessine As Boolean)
            mBounds = R
            If Redessine AndAlso oP IsNot Nothing Then oP.RedrawInfo()
        End Sub

        ''' <summary>
        ''' Scales the box (position and size) and its font by R, as the map does for its placed
        ''' objects when its scale changes.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            ' Each coordinate is rounded on its own: at R = 1.5 a width of 7 becomes 10, since
            ' 10.5 rounds to the even integer.
            mBounds = New Rectangle(CInt(mBounds.X * R), CInt(mBounds.Y * R), CInt(mBounds.Width * R), CInt(mBounds.Height * R))
            ' The font ratio accumulates by multiplication and is applied in Draw through
            ' ChangeRapportObjects.
            mRapportPolice *= R
        End Sub

        Public Sub SetParent(ByVal T As MyTraceGPS)
            Me.oP = T
        End Sub

        Public Sub Draw(ByVal g As Graphics)

            Dim Texte2 As MyTexte
            Dim state As Drawing2D.GraphicsState
            Dim i As Integer

            Texte2 = New MyTexte(Me.mTexte)
            ' The fill and border are drawn once over the whole of mBounds, before the flags are
            ' cleared and the row texts are drawn.
            Texte2.Back.Interieur.DrawRectangle(g, mBounds)
            Texte2.Back.Bord.DrawRectangle(g, mBounds)
            Texte2.Back.Interieur.IsBack = False
            Texte2.Back.Bord.IsBord = False
            ' The font is scaled before any measuring, so the column widths computed below follow
            ' the current map scale.
            Texte2.ChangeRapportObjects(Me.mRapportPolice)

            ' Each column starts from a saved state and restores it afterwards, because the row
            ' loops move the origin down by PasItem per row and the next column must start back at
            ' the top.
            state = g.Save

            'définition du nouveau point 0,0
            g.TranslateTransform(Me.mBounds.X + 5, Me.mBounds.Y + 5)

            Dim PasItem As Integer = Me.GetPasItem
            ' The label column is as wide as the widest label of both lists, hidden ones included,
            ' so toggling IsParcours does not move the colons.
            Dim TailleMax As Size = Me.GetMaxSize(g, Texte2.F)
            Dim LargRefValeur As Integer = 0
            Dim LocalFormat As New StringFormat
            ' Labels are right-aligned within that width so they end flush against the colon
            ' column.
            LocalFormat.Alignment = StringAlignment.Far

            'libellés des parcours
            If Me.IsParcours Then
                For i = 0 To Me.mListeParcours.Count - 1
                    Dim LocalRect = New Rectangle(0, 0, TailleMax.Width, TailleMax.Height)
                    Texte2.Texte = Me.mListeParcours(i)
                    Texte2.DrawTexte(g, LocalRect, LocalFormat)
                    g.TranslateTransform(0, PasItem)
                Next
            End If

            'libellés des vitesses
            If Me.IsVitesse And Me.oP.InfosParcours.HasVitesse Then
                For i = 0 To Me.mListeTemps.Count - 1
                    Dim LocalRect = New Rectangle(0, 0, TailleMax.Width, TailleMax.Height)
                    Texte2.Texte = Me.mListeTemps(i)
                    Texte2.DrawTexte(g, LocalRect, LocalFormat)
                    g.TranslateTransform(0, PasItem)
                Next
            End If

            g.Restore(state)
            state = g.Save()

            'définition du nouveau point 0,0
            g.TranslateTransform(Me.mBounds.X + 5 + TailleMax.Width + 5, Me.mBounds.Y + 5)

            'aligement des :
            Texte2.Texte = ":"
            ' The colon count comes from GetNbItem, which is 0 when the box is 10 pixels tall or
            ' less, while the label and value loops do not check the height.
            For i = 0 To Me.GetNbItem - 1
                Dim LocalRect = New Rectangle(0, 0, 5, TailleMax.Height)
                Texte2.DrawTexte(g, LocalRect, LocalFormat)
                g.TranslateTransform(0, PasItem)
            Next
            g.Restore(state)
            state = g.Save()

            'définition du nouveau point 0,0
            g.TranslateTransform(Me.mBounds.X + 5 + TailleMax.Width + 5 + 5 + 5, Me.mBounds.Y + 5)

            'valeurs
            LocalFormat.Alignment = StringAlignment.Near
            ' Values start after the 5-pixel colon cell and 5 more pixels: for a box at X = 100
            ' with 60-pixel labels the origin is 100 + 5 + 60 + 5 + 5 + 5 = 180.
            Dim TailleMax2 As Size = Me.GetMaxSizeValues(g, Texte2.F)
            If Me.IsParcours Then
                For i = 0 To Me.mListeParcours.Count - 1
                    ' Value cells reuse the label row height so all three columns keep the same
                    ' rows.
                    Dim LocalRect = New Rectangle(0, 0, TailleMax2.Width, TailleMax.Height)
                    Texte2.Texte = Me.GetTexteItem(Me.mListeParcours(i))
                    Texte2.DrawTexte(g, LocalRect, LocalFormat)
                    g.TranslateTransform(0, PasItem)
                Next
            End If

            If Me.IsVitesse And Me.oP.InfosParcours.HasVitesse Then
                For i = 0 To Me.mListeTemps.Count - 1
                    Dim LocalRect = New Rectangle(0, 0, TailleMax2.Width, TailleMax.Height)
                    Texte2.Texte = Me.GetTexteItem(Me.mListeTemps(i))
                    Texte2.DrawTexte(g, LocalRect, LocalFormat)
                    g.TranslateTransform(0, PasItem)
                Next
            End If
            g.Restore(state)
            LocalFormat.Dispose()
        End Sub

        Private Function GetPasItem() As Integer
            If Me.mBounds.Height > 10 AndAlso Me.GetNbItem > 0 Then
                ' The 10 pixels are the 5-pixel margins above and below. A 110-pixel box with 4
                ' rows gives a pitch of 25; with 3 rows, 100 / 3 rounds to 33.
                Return CInt((Me.mBounds.Height - 10) / Me.GetNbItem)
            Else
                ' With no rows, or a box 10 pixels tall or less, every row is drawn at the same
                ' origin.
                Return 0
            End If
        End Function

        ''' <summary>
        ''' Counts rows by the same rules Draw uses to choose which lists to show. With both flags
        ''' set but no speed data, only route rows count.
        ''' </summary>
        Private Function GetNbItem() As Integer
            If Me.mBounds.Height > 10 Then
                If Me.IsParcours And Me.IsVitesse Then
                    If Me.oP.InfosParcours.HasVitesse Then
                        Return Me.mListeParcours.Count + Me.mListeTemps.Count
                    Else
                        Return Me.mListeParcours.Count
                    End If
                Else
                    If Me.IsParcours Then
                        Return Me.mListeParcours.Count
                    ElseIf Me.IsVitesse And Me.oP.InfosParcours.HasVitesse Then
                        Return Me.mListeTemps.Count
                    Else
                        Return 0
                    End If
                End If
            Else
                Return 0
            End If
        End Function

        Private Function GetTexteItem(ByVal libelle As String) As String
            ' Distance and speed both use the trace's own unit text. Only the per-time suffix
            ' depends on the projection: /h for miles, /s otherwise.
            Dim UniteDist As String = Me.oP.InfosParcours.Unite
            Dim UniteVit As String = Me.oP.InfosParcours.Unite
            If Me.oP.mProjection.Unite = Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur.Miles Then
                UniteVit &= "/h"
            Else
                UniteVit &= "/s"
            End If

            Select Case libelle
                Case "Distance"
                    ' The unit text is appended to the format string itself, so it prints after
                    ' the number. The decimal separator follows the current culture.
                    Return Me.oP.InfosParcours.DistTot.ToString("# ##0.00" & UniteDist)
                Case "Dénivelé positif"
                    Return Me.oP.InfosParcours.DenivelePositif.ToString("# ##0 m")
                Case "Dénivelé négatif"
                    Return Me.oP.InfosParcours.DeniveleNegatif.ToString("# ##0 m")
                Case "Altitude min."
                    Return Me.oP.InfosParcours.AltitudeMin.ToString("# ##0 m")
                Case "Altitude max."
                    Return Me.oP.InfosParcours.AltitudeMax.ToString("# ##0 m")
                Case "Temps"
                    ' TempsTot is a duration in OLE Automation days, shown in hours: 0.5 shows as
                    ' 12:00:00 and 1.25 as 30:00:00.
                    Return Fonctions.FormatDuree(Me.oP.InfosParcours.TempsTot)
                Case "Vitesse moyenne"
                    Return Me.oP.InfosParcours.Vitesse.ToString("0.00 " & UniteVit)
                Case "Vitesse min."
                    Return Me.oP.InfosParcours.VitesseMin.ToString("0.00 " & UniteVit)
                Case "Vitesse max."
                    Return Me.oP.InfosParcours.VitesseMax.ToString("0.00 " & UniteVit)
                Case Else
                    ' Any other label yields Nothing, so the labels in the lists must match these
                    ' names exactly, accents included.
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Route labels are always measured, and time labels whenever the trace has speed data,
        ''' whatever IsParcours and IsVitesse say. Sizes are rounded to whole pixels.
        ''' </summary>
        Private Function GetMaxSize(ByVal g As Graphics, ByVal F As Font) As Size
            Dim w As Integer = 0
            Dim h As Integer = 0
            Dim i As Integer
            For i = 0 To Me.mListeParcours.Count - 1
                Dim s As SizeF = g.MeasureString(Me.mListeParcours(i), F)
                If w < s.Width Then
                    w = CInt(s.Width)
                End If
                If h < s.Height Then
                    h = CInt(s.Height)
                End If
            Next
            If Me.oP.InfosParcours.HasVitesse Then
                For i = 0 To Me.mListeTemps.Count - 1
                    Dim s As SizeF = g.MeasureString(Me.mListeTemps(i), F)
                    If w < s.Width Then
                        w = CInt(s.Width)
                    End If
                    If h < s.Height Then
                        h = CInt(s.Height)
                    End If
                Next
            End If
            Return New Size(w, h)
        End Function

        ''' <summary>
        ''' Works like GetMaxSize but on the formatted values, so each row's value is formatted once
        ''' here and again in Draw.
        ''' </summary>
        Private Function GetMaxSizeValues(ByVal g As Graphics, ByVal F As Font) As Size
            Dim w As Integer = 0
            Dim h As Integer = 0
            Dim i As Integer
            For i = 0 To Me.mListeParcours.Count - 1
                Dim s As SizeF = g.MeasureString(Me.GetTexteItem(Me.mListeParcours(i)), F)
                If w < s.Width Then
                    w = CInt(s.Width)
                End If
                If h < s.Height Then
                    h = CInt(s.Height)
                End If
            Next
            If Me.oP.InfosParcours.HasVitesse Then
                For i = 0 To Me.mListeTemps.Count - 1
                    Dim s As SizeF = g.MeasureString(Me.GetTexteItem(Me.mListeTemps(i)), F)
                    If w < s.Width Then
                        w = CInt(s.Width)
                    End If
                    If h < s.Height Then
                        h = CInt(s.Height)
                    End If
                Next
            End If
            Return New Size(w, h)
        End Function

    End Class

    Public Class MyTraceUser
        Implements ICloneable

        Public mObservation As String
        Public mLibelle As String
        Public mDate As Date
        Public mUser As String
        Public mPoids As Single
        Public mTaille As Integer
        Public mActivite As TypeActiviteEnum

        Public Sub New()
            ' New user records default to the current date and time and to
            ' TypeActiviteEnum.Course.
            Me.mDate = Date.Now
            Me.mActivite = TypeActiviteEnum.Course
        End Sub

        ''' <summary>
        ''' Copies every field. All are strings or value types, so the copy shares nothing mutable
        ''' with the original.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim tmp As New MyTraceUser
            tmp.mObservation = Me.mObservation
            tmp.mLibelle = Me.mLibelle
            tmp.mDate = Me.mDate
            tmp.mUser = Me.mUser
            tmp.mPoids = Me.mPoids
            tmp.mTaille = Me.mTaille
            tmp.mActivite = Me.mActivite
            Return tmp
        End Function
    End Class

End Namespace
