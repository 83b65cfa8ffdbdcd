' Lets the user re-reference a map by pairing points clicked on it with coordinates typed in for
' them. While the window is open, it takes the map picture's mouse and paint events from the map
' control and draws its own markers over the map. It gives those events back when the window is
' closed or paused. Each click sets a pending point, and adding it stores that point and the typed
' coordinates in two parallel lists. The list view, the bounds preview and the final apply all
' read those lists by index. Applying rescales the map's origin bounds from the extents of both
' lists, and it can re-save polygon and network layers under the new coordinates.
Imports Selrazo.Carte.Couches
Imports System.ComponentModel
Imports Selrazo.Carte.Base

Namespace Formes.Transformations
Public Class DessinCoordonnees
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle


    ''' <summary>
    ''' The map control whose picture, map and event handlers this window borrows.
    ''' </summary>
    Private mCC As Base.Divers.ICarteControl
    ''' <summary>
    ''' Clicked points, in the map's current real coordinates, as returned by
    ''' GetReelCoordonneesFromPTPBox.
    ''' </summary>
    Private mPts As New ArrayList
    ''' <summary>
    ''' Typed target coordinates; entry i pairs with mPts(i), so both lists must grow and shrink
    ''' together.
    ''' </summary>
    Private mPtsRef As New ArrayList

    ''' <summary>
    ''' Last clicked point, not yet added; a value with X or Y equal to zero is treated as no point
    ''' both when adding and when drawing.
    ''' </summary>
    Private PtEnCours As New Parseur.GeoProjections.MyTriPoint

    Sub New(ByVal Appliform As Object, ByVal CC As Base.Divers.ICarteControl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        ' Keeps the tool window above the map while the user clicks on the picture behind it.
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub DessinCoordonnees_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        SetHandlers()
    End Sub

    Private Sub DessinCoordonnees_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        RemoveHandlers()

    End Sub

    ''' <summary>
    ''' Removes before adding so that repeated calls, from Load and from Button7, never attach a
    ''' handler twice; the control's own RemoveHandlers runs first, and RemoveHandlers below calls
    ''' its SetHandlers back, so the two take turns on the picture's events.
    ''' </summary>
    Private Sub SetHandlers()
        mCC.RemoveHandlers()

        RemoveHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
        RemoveHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
        RemoveHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
        RemoveHandler mCC.Picture.Paint, AddressOf P_Paint
        AddHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
        AddHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
        AddHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
        AddHandler mCC.Picture.Paint, AddressOf P_Paint


        ' The cross cursor shows that clicks now pick points; the repaint brings in P_Paint's
        ' markers at once.
        mCC.Picture.Cursor = Cursors.Cross
        mCC.Picture.Invalidate()
    End Sub

    ''' <summary>
    ''' Gives the picture back to the map control; used on closing and by Button2, which lets the
    ''' user work the map normally and resume picking with Button7.
    ''' </summary>
    Private Sub RemoveHandlers()
        RemoveHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
        RemoveHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
        RemoveHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
        RemoveHandler mCC.Picture.Paint, AddressOf P_Paint

        mCC.SetHandlers()
        mCC.Picture.Cursor = Cursors.Default
        mCC.Picture.Invalidate()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds columns and rows from scratch on each change, each column taking half the list
    ''' width; it relies on mPts and mPtsRef having equal counts.
    ''' </summary>
    Private Sub ListePoints()
        ListePTS.Columns.Clear()


        ListePTS.BeginUpdate()
        ListePTS.Items.Clear()

        ListePTS.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Origine"), CInt(ListePTS.Width / 2), HorizontalAlignment.Left)
        ListePTS.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Destination"), CInt(ListePTS.Width / 2), HorizontalAlignment.Left)


        For i As Integer = 0 To mPts.Count - 1
            Dim Pt As Parseur.GeoProjections.MyTriPoint = CType(mPts(i), Parseur.GeoProjections.MyTriPoint)
            Dim PtRef As Parseur.GeoProjections.MyTriPoint = CType(mPtsRef(i), Parseur.GeoProjections.MyTriPoint)

            Dim itemx As New System.Windows.Forms.ListViewItem(Me.GetLigne(Pt))
            itemx.SubItems.Add(Me.GetLigne(PtRef))
            ListePTS.Items.Add(itemx)
        Next
        ListePTS.EndUpdate()
    End Sub

    Private Function GetLigne(ByVal Pt As Parseur.GeoProjections.MyTriPoint) As String
        ' Commas become dots, so a value shows as "(12.5 ; 40.25)" whatever the culture, matching
        ' the dot form the input boxes accept.
        Return "(" & Pt.X.ToString.Replace(",", ".") & " ; " & Pt.Y.ToString.Replace(",", ".").ToString() & ")"

    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mPts.Count > 0 Then
            ' The last pair is dropped from both lists together to keep index pairing intact.
            mPts.RemoveAt(mPts.Count - 1)
            mPtsRef.RemoveAt(mPtsRef.Count - 1)
            AfficheNewBounds()
            ListePoints()
            mCC.Picture.Invalidate()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Nothing is added until a point has been clicked. PtEnCours is not reset afterwards, so
        ' clicking Add again stores the same map point a second time.
        If PtEnCours.X <> 0 And PtEnCours.Y <> 0 Then
            If IsValide() Then
                ' Dots are turned into the current culture's decimal separator before parsing.
                ' IsValide checks the same transformed text, so validation and parsing agree.
                Dim X As Double = CDbl(APPX.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                Dim Y As Double = CDbl(APPY.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                Dim PtRef As New Parseur.GeoProjections.MyTriPoint(X, Y)

                mPts.Add(PtEnCours)
                mPtsRef.Add(PtRef)

                AfficheNewBounds()
                ListePoints()
                mCC.Picture.Invalidate()
            End If
        End If
    End Sub

    Private Function IsValide() As Boolean
        ' Empty fields are caught first so the user gets the "enter coordinates" message rather
        ' than the "not numeric" one.
        If APPX.Text = "" Then
            MsgBox("Vous devez saisir les nouvelles coordonnées correspondant au point de la carte, réessayez.", MsgBoxStyle.Information, "Référencement du fond de carte")
            Return False
        ElseIf APPY.Text = "" Then
            MsgBox("Vous devez saisir les nouvelles coordonnées correspondant au point de la carte, réessayez.", MsgBoxStyle.Information, "Référencement du fond de carte")
            Return False
        ElseIf Not IsNumeric(APPX.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
            MsgBox("Les nouvelles coordonnées saisies ne sont pas numériques, réessayez.", MsgBoxStyle.Information, "Référencement du fond de carte")
            Return False
        ElseIf Not IsNumeric(APPY.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
            MsgBox("Les nouvelles coordonnées saisies ne sont pas numériques, réessayez.", MsgBoxStyle.Information, "Référencement du fond de carte")
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Two points are the least GetNewBounds accepts, but points that share an X or a Y still
        ' give no bounds, and the apply then does nothing.
        If mPts.Count < 2 Then
            MsgBox("Vous devez définir au minimum 2 points avant d'appliquer le référencement.", MsgBoxStyle.Information, "Référencement du fond de carte")
            Exit Sub
        End If
        SetNewBounds()
    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ' Turns the pixel position into map coordinates, and the result becomes the pending
            ' point shown in green by DrawPoints.
            Dim Pt As Parseur.GeoProjections.MyTriPoint = mCC.Carte.GetReelCoordonneesFromPTPBox(e.X, e.Y)

            XOri.Text = Format(Pt.X, "# ### ###.0")
            YOri.Text = Format(Pt.Y, "# ### ###.0")

            PtEnCours = Pt

            ' The reminder appears only while the checkbox is ticked.
            If msg.Checked Then
                MsgBox("Vous devez maintenant définir des nouvelles coordonnées pour ce point avant de l'ajouter à la liste des points.", MsgBoxStyle.Information, "Référencement du fond de carte")
            End If
            mCC.Picture.Invalidate()
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The pointer position is still passed to the map control while this window holds the
        ' mouse events.
        mCC.AfficheDonnesPanel(mCC.Carte, e.X, e.Y)
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Since the control's own paint handler is detached, the map is drawn here first and the
        ' markers go on top.
        mCC.Carte.Draw(e.Graphics)
        Me.DrawPoints(e.Graphics)
    End Sub

    Private Sub DrawPoints(ByVal g As Graphics)
        Dim p As New Pen(Color.Red)
        Dim p2 As New Pen(Color.Green, 2)

        For i As Integer = 0 To mPts.Count - 1
            Dim Pt As Parseur.GeoProjections.MyTriPoint = CType(mPts(i), Parseur.GeoProjections.MyTriPoint)

            ' Converting from real coordinates on every paint keeps the markers on their map spots
            ' after zoom or pan.
            Dim ptptb As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(Pt)
            g.DrawLine(p, ptptb.X - 4, ptptb.Y, ptptb.X + 4, ptptb.Y)
            g.DrawLine(p, ptptb.X, ptptb.Y - 4, ptptb.X, ptptb.Y + 4)


        Next

        ' Pending point gets a larger, thicker green cross, arms of 8 pixels, against 4-pixel red
        ' crosses for stored points.
        If (PtEnCours.X <> 0 And PtEnCours.Y <> 0) Then
            Dim ptptb As PointF = mCC.Carte.GetPTPBoxFromReelCoordonnees(PtEnCours)
            g.DrawLine(p2, ptptb.X - 8, ptptb.Y, ptptb.X + 8, ptptb.Y)
            g.DrawLine(p2, ptptb.X, ptptb.Y - 8, ptptb.X, ptptb.Y + 8)

        End If
        p.Dispose()
        p2.Dispose()
    End Sub

    ''' <summary>
    ''' Previews the bounds that applying would set; the fields are cleared whenever GetNewBounds
    ''' gives Nothing (fewer than two pairs, or a zero span).
    ''' </summary>
    Private Sub AfficheNewBounds()
        Dim b As Parseur.GeoProjections.MyRectangleF = GetNewBounds()
        If Not IsNothing(b) Then
            Me.X.Text = Format(b.X, "# ### ###.0")
            Me.Y.Text = Format(b.Y, "# ### ###.0")
            Me.W.Text = Format(b.Width, "# ### ###.0")
            Me.H.Text = Format(b.Height, "# ### ###.0")

        Else
            Me.X.Text = ""
            Me.Y.Text = ""
            Me.W.Text = ""
            Me.H.Text = ""

        End If
    End Sub


    Public Sub SetNewBounds()
        Dim b As Parseur.GeoProjections.MyRectangleF = GetNewBounds()
        If Not IsNothing(b) Then
            ' Only a MyCartes map is changed; any other map kind leaves this method without
            ' effect.
            If TypeOf mCC.Carte Is Base.MyCartes Then
                Dim cartes As Base.MyCartes = CType(mCC.Carte, Base.MyCartes)
                Dim keepTranstypage As Boolean
                Dim keepTranstypageReseaux As Boolean
                Dim Pold As MyPolygones

                Dim Rold As MyReseaux


                ' For each chosen layer kind, the points of the layer and of each item are opened
                ' before OrigineBounds changes. SaveAs runs only after the new bounds and centres
                ' are set. ClosePTS follows the save.
                If cartes.Polygones.Count > 0 Then
                    If MsgBox("Votre carte comporte une ou plusieurs couches de polygones, souhaitez-vous les sauvegarder avec les nouvelles coordonnées ?", MsgBoxStyle.OkCancel, "Sauvegarde") = MsgBoxResult.Ok Then
                        keepTranstypage = True
                        For Each o As DictionaryEntry In cartes.Polygones
                            Pold = cartes.mListeCouches.item(CStr(o.Key))
                            Pold.OpenPTS()
                            For i As Integer = 0 To Pold.Count - 1
                                Pold.item(i).OpenPTS()
                                If i = 0 Then
                                    Pold.item(i).IsDessine = True
                                End If
                            Next
                        Next
                    End If
                End If

                If cartes.Reseaux.Count > 0 Then
                    If MsgBox("Votre carte comporte une ou plusieurs couches de réseaux, souhaitez-vous les sauvegarder avec les nouvelles coordonnées ?", MsgBoxStyle.OkCancel, "Sauvegarde") = MsgBoxResult.Ok Then
                        keepTranstypageReseaux = True
                        For Each o As DictionaryEntry In cartes.Reseaux
                            Rold = cartes.mListeCouches.item(CStr(o.Key))
                            Rold.OpenPTS()
                            For i As Integer = 0 To Rold.Count - 1
                                Rold.item(i).OpenPTS()
                                If i = 0 Then
                                    Rold.item(i).IsDessine = True
                                End If
                            Next
                        Next
                    End If
                End If

                cartes.OrigineBounds = b
                cartes.CalculeCentres()
                ' Resets the reflection flag along with the new bounds and centres.
                cartes.IsReflected = 0

                If keepTranstypageReseaux Then

                    Dim Rnew As MyReseaux
                    ' If both layer kinds were kept, SaveAs runs once here and again in the
                    ' polygon block below.
                    cartes.mListeCouches.SaveAs(mCC.Carte, True, False)


                    For Each o As DictionaryEntry In cartes.Reseaux
                        Rnew = cartes.Reseaux.item(o.Key)
                        For i As Integer = 0 To Rnew.Count - 1
                            Rnew.Item(i).ClosePTS()
                        Next
                        Rnew.ClosePTS()
                    Next
                End If

                If keepTranstypage Then

                    Dim Pnew As MyPolygones
                    cartes.mListeCouches.SaveAs(mCC.Carte, True, False)


                    For Each o As DictionaryEntry In cartes.Polygones
                        Pnew = cartes.mListeCouches.item(CStr(o.Key))
                        For i As Integer = 0 To Pnew.Count - 1
                            Pnew.Item(i).ClosePTS()
                        Next
                        Pnew.ClosePTS()
                    Next
                End If

                ' Redraws the map under the new bounds, then repaints so the markers follow.
                mCC.Carte.ReDraw()
                mCC.Picture.Invalidate()

            End If
        End If
    End Sub

    Public Function GetNewBounds() As Parseur.GeoProjections.MyRectangleF
        ' Returns Nothing unless there are at least two pairs and both lists have equal counts.
        If mPtsRef.Count > 1 AndAlso mPts.Count = mPtsRef.Count Then
            Dim minX, maxX, minY, maxY As Double
            Dim Pt, PtRef As Parseur.GeoProjections.MyTriPoint
            Pt = CType(mPts(0), Parseur.GeoProjections.MyTriPoint)
            PtRef = CType(mPtsRef(0), Parseur.GeoProjections.MyTriPoint)
            minX = Pt.X
            maxX = Pt.X
            minY = Pt.Y
            maxY = Pt.Y

            Dim minRefX, maxRefX, minRefY, maxRefY As Double

            minRefX = PtRef.X
            maxRefX = PtRef.X
            minRefY = PtRef.Y
            maxRefY = PtRef.Y


            For i As Integer = 1 To mPts.Count - 1
                Pt = CType(mPts(i), Parseur.GeoProjections.MyTriPoint)
                PtRef = CType(mPtsRef(i), Parseur.GeoProjections.MyTriPoint)

                If Pt.X < minX Then minX = Pt.X
                If Pt.X > maxX Then maxX = Pt.X
                If Pt.Y < minY Then minY = Pt.Y
                If Pt.Y > maxY Then maxY = Pt.Y

                If PtRef.X < minRefX Then minRefX = PtRef.X
                If PtRef.X > maxRefX Then maxRefX = PtRef.X
                If PtRef.Y < minRefY Then minRefY = PtRef.Y
                If PtRef.Y > maxRefY Then maxRefY = PtRef.Y
            Next
            Dim rFicTxt As New Parseur.GeoProjections.MyRectangleF( _
                               minX, minY, maxX - minX, maxY - minY _
                          )
            Dim rBounds As Parseur.GeoProjections.MyRectangleF = mCC.Carte.OrigineBounds
            ' The offsets dh and dv place the clicked box inside the map's current origin bounds.
            Dim dh As Double = (rFicTxt.X - rBounds.X)
            Dim dv As Double = (rFicTxt.Y - rBounds.Y)
            ' If every clicked point shares the same X (or Y), the width (or height) here is zero.
            ' No extent can be computed then, so Nothing is returned.
            If rFicTxt.Width = 0 OrElse rFicTxt.Height = 0 Then Return Nothing
            ' The scale rarIMG (and radIMG for Y) tells how many clicked spans fit across the
            ' whole map. NewrarIMG gives the typed units per current unit. The result depends only
            ' on the min and max of each list.
            Dim rarIMG As Double = rBounds.Width / rFicTxt.Width
            Dim radIMG As Double = rBounds.Height / rFicTxt.Height
            Dim rImgRef As New Parseur.GeoProjections.MyRectangleF( _
                              minRefX, minRefY, maxRefX - minRefX, maxRefY - minRefY _
                         )
            Dim NewrarIMG As Double = rImgRef.Width / rFicTxt.Width
            Dim NewradIMG As Double = rImgRef.Height / rFicTxt.Height

            ' Example: with bounds X=0 and W=1000, clicks at X 100 and 300, and typed X 5000 and
            ' 5400, we get dh=100, rarIMG=5 and NewrarIMG=2. The new X is 5000-200=4800 and the
            ' new width is 400*5=2000, so old X 100 lands on 5000.
            Dim newRect As New Parseur.GeoProjections.MyRectangleF(rImgRef.X - (dh * NewrarIMG), rImgRef.Y - (dv * NewradIMG), rImgRef.Width * rarIMG, rImgRef.Height * radIMG)
            Return newRect
        End If
        Return Nothing
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RemoveHandlers()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        SetHandlers()
    End Sub

End Class
End Namespace
