' Handles mouse work on the drawing surface P of the symbol properties form: selecting items and
' groups by click or rubber band, resizing or moving them through nine handles, fitting an opened
' symbol into a dragged rectangle, and editing the point list mSelPoints in the point modes. Mode
' picks the broad tool. In Normal mode, ModeEffet records what is selected and ModeDeplace records
' which handle the press landed on. P_MouseDown records PtDeb and picks a handle or starts a band,
' P_MouseMove applies drags live, and P_MouseUp commits clicks, closes bands and advances the
' two-step point modes. P_MouseMove and P_MouseUp end by invalidating P so it repaints.
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Symboles.MyBasicSymboles
Imports Selrazo.Utilities.Symboles.MySymboleBasicFactory
Imports Selrazo.Config.Déclarations
Imports Selrazo.Editeur.ObjetsPropriétés
Imports Selrazo.Parseur.Fonctions
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Proprietes
Partial Public Class SymboleProprietes
    Inherits Global.Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Déclarations"
#End Region

#Region "RectangleSelection"
#End Region

#Region "Listes"
    ''' <summary>
    ''' Fills the item list and the quality combo once the form has loaded; the group list is filled
    ''' separately through ListeSymbolGroupes.
    ''' </summary>
    Private Sub SetOrder_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ListeSymbolItems()
    End Sub
    ''' <summary>
    ''' Rebuilds both the Qualite combo and the ListItem view from scratch, so it can be called
    ''' again whenever the symbol's items change, as RectangleOuvertureSymboleFin does after adding
    ''' a symbol.
    ''' </summary>
    Private Sub ListeSymbolItems()
        Qualite.Items.Clear()
        ' One entry per name of the GDI+ SmoothingMode enumeration, in the order Enum.GetNames
        ' returns them.
        For Each nomQualite As String In [Enum].GetNames(GetType(SmoothingMode))
            Qualite.Items.Add(nomQualite)
        Next
        ' Shows the first name, so the combo never starts with blank text.
        Qualite.Text = CStr(Qualite.Items(0))
        ListItem.Columns.Clear()
        ' BeginUpdate and EndUpdate suppress repainting of the list view while rows are added one
        ' by one.
        ListItem.BeginUpdate()
        ListItem.Items.Clear()
        ListItem.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Items"), 100, HorizontalAlignment.Left)
        Dim i As Integer
        ' Walks positions 0 to Count-1 of mS. Positions that return Nothing get no row, so a row's
        ' index can be smaller than the position it came from.
        For i = 0 To mS.Count - 1
            Dim iSI As Symboles.ISymboleItem = mS.ItemByPosition(i)
            If iSI IsNot Nothing Then
                Dim lvi As New ListViewItem(iSI.ID)
                ListItem.Items.Add(lvi)
            End If
        Next
        ListItem.EndUpdate()
    End Sub
    ''' <summary>
    ''' One row per group name from mS.GetListeGroupes, under a localised column header, built with
    ''' the same update bracket as the item list.
    ''' </summary>
    Private Sub ListeSymbolGroupes()
        ListGroupes.Columns.Clear()
        ListGroupes.BeginUpdate()
        ListGroupes.Items.Clear()
        ListGroupes.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Groupes"), 100, HorizontalAlignment.Left)
        Dim groupes As ArrayList = mS.GetListeGroupes()
        Dim i As Integer
        For i = 0 To groupes.Count - 1
            Dim lvi As New ListViewItem(CStr(groupes(i)))
            ListGroupes.Items.Add(lvi)
        Next
        ListGroupes.EndUpdate()
    End Sub
#End Region

#Region "Sélections"
    '############# DEBUT REGION SELECTION ############################
    Private Sub ClearSelections()
        ' Resets every piece of selection state to "nothing selected" and clears HasChanges. The
        ' two lists are emptied in place rather than replaced, so they must already exist.
        mSelOutil = Nothing
        mSelOutilSurvol = Nothing
        mSelOutilOver = Nothing
        HasChanges = False
        mSelGroupes.Clear()
        mSelGroupe = ""
        mSelItems.Clear()
        ModeEffet = ModeEffetEnum.Aucun

    End Sub
    ''' <summary>
    ''' Ends a rubber band on mouse up. Any item or group caught by the band switches to the
    ''' multiple-selection state, which the next press tests with IsOnMultipleOutils. An empty catch
    ''' returns to Aucun.
    ''' </summary>
    Private Sub RectangleSelectionFin()
        If (mSelItems.Count > 0 Or mSelGroupes.Count > 0) Then
            ModeEffet = ModeEffetEnum.MultipleOutilSelected
        Else
            ModeEffet = ModeEffetEnum.Aucun
        End If

        ' Resets the band rectangle, so a finished band does not linger in mTempRectSelection.
        mTempRectSelection = New Rectangle()

        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Drags the whole multiple selection so that the centre of its bounding box lands on the
    ''' pointer. Bounds are recomputed on every call, so the shift is pointer minus current centre.
    ''' Example: bounds (10,20) size 40x30 give centre (30,35); a pointer at (50,40) shifts
    ''' everything by (20,5).
    ''' </summary>
    Private Sub DeplacementSelection(x As Integer, y As Integer)
        Dim rectSelection As Rectangle = GetBoundsSelection()
        ' Half sizes are fractional and are converted to Integer for the Point.
        Dim centre As New Point(rectSelection.X + rectSelection.Width / 2, rectSelection.Y + rectSelection.Height / 2)
        Dim i As Integer
        'DIMENSION//////////////////////////////////////////////////
        For i = 0 To mSelGroupes.Count - 1
            ' Groups are moved through mS by name; loose items are moved directly below.
            mS.Translate(mSelGroupes(i), x - centre.X, y - centre.Y)
        Next
        'DIMENSION//////////////////////////////////////////////////
        For i = 0 To mSelItems.Count - 1
            Dim iSI As Symboles.ISymboleItem = mSelItems(i)
            iSI.Translate(x - centre.X, y - centre.Y)
        Next
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Unions the bounds of every selected item, then every selected group. isFirst makes the first
    ''' rectangle found, from either list, the seed instead of a union with the empty starting
    ''' value.
    ''' </summary>
    Private Function GetBoundsSelection() As Rectangle
        Dim r As New MyRectangleF
        Dim isFirst As Boolean = False
        Dim i As Integer
        For i = 0 To mSelItems.Count - 1
            Dim iSI As Symboles.ISymboleItem = mSelItems(i)
            ' Setting isFirst here tells the group loop to union onto the item bounds rather than
            ' replace them.
            If i = 0 Then
                isFirst = True
                r = iSI.Bounds
            Else
                r = MyRectangleF.Union(r, iSI.Bounds)
            End If
        Next
        For i = 0 To mSelGroupes.Count - 1
            If Not isFirst Then
                r = mS.GetBounds(mSelGroupes(i))
                isFirst = True
            Else
                r = MyRectangleF.Union(r, mS.GetBounds(mSelGroupes(i)))
            End If
        Next
        ' With nothing selected, the result is whatever a new MyRectangleF converts to.
        Return r.ToRectangle
    End Function
    ''' <summary>
    ''' Tests the union rectangle, not each item. A press in a gap between selected items still
    ''' counts as being on the selection, so the drag moves it.
    ''' </summary>
    Private Function IsOnMultipleOutils(x As Integer, y As Integer) As Boolean
        Dim rectSel As Rectangle = GetBoundsSelection()
        If rectSel.Contains(x, y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Places the symbol chosen for opening (mSToAdd) into the rectangle dragged in OuvreSymbole
    ''' mode, then returns to Normal mode and refreshes the item list.
    ''' </summary>
    Private Sub RectangleOuvertureSymboleFin()
        ModeEffet = ModeEffetEnum.Aucun
        Dim mBounds As Parseur.GeoProjections.MyRectangleF = mSToAdd.GetBounds()
        Dim ratio As Double = 1
        ' The scale is the smaller of the two ratios, which keeps the aspect ratio. Example: a
        ' 200x100 symbol dropped into a 100x80 rectangle gives min(0.5, 0.8) = 0.5, so it becomes
        ' 100x50. A symbol with zero width or height is added unscaled and unmoved.
        If mBounds.Width > 0 And mBounds.Height > 0 Then
            ratio = Math.Min(mTempRectSelection.Width / mBounds.Width, mTempRectSelection.Height / mBounds.Height)
            mSToAdd.Inflate(ratio)
            ' Bounds are read again after scaling, so the translation aligns the scaled top-left
            ' corner with the rectangle's top-left corner.
            mBounds = mSToAdd.GetBounds()
            mSToAdd.Translate(mTempRectSelection.X - mBounds.X, mTempRectSelection.Y - mBounds.Y)
        End If

        OuvertureSymboleFin()

        mTempRectSelection = New Rectangle()
        Mode = ModeEnum.Normal
        ModeEffet = ModeEffetEnum.Aucun
        ListeSymbolItems()
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Builds the target bounds of the selected group from the handle held (ModeDeplace) and the
    ''' pointer, then rescales the group to them. Any exception is swallowed, so a failed step
    ''' simply leaves the group as it was.
    ''' </summary>
    Private Sub DeplacementGroupeEnCours(x As Integer, y As Integer)
        Try
            Dim mBounds As MyRectangleF = mS.GetBounds(mSelGroupe)
            Select Case ModeDeplace
                ' Corner handles keep the opposite corner fixed and take absolute values, so
                ' crossing over flips into a positive size.
                Case ModeDeplacementObjet.CoinBasDroit
                    mBounds.Height = Math.Abs(y - mBounds.Top)
                    mBounds.Width = Math.Abs(x - mBounds.Left)
                Case ModeDeplacementObjet.CoinBasGauche
                    mBounds.Height = Math.Abs(y - mBounds.Top)
                    mBounds.Width = Math.Abs(mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                Case ModeDeplacementObjet.CoinHautDroit
                    mBounds.Width = Math.Abs(x - mBounds.Left)
                    mBounds.Height = Math.Abs(mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                Case ModeDeplacementObjet.CoinHautGauche
                    mBounds.Height = Math.Abs(mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                    mBounds.Width = Math.Abs(mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                ' Edge handles keep the opposite edge fixed without Abs. Example: X=10 and
                ' Width=50 (right edge 60); MilieuGauche dragged to x=20 gives Width 50-(20-10)=40
                ' and X=20, so the right edge stays at 60. Dragging past the far edge makes the
                ' size negative.
                Case ModeDeplacementObjet.MilieuBas
                    mBounds.Height = (y - mBounds.Top)
                Case ModeDeplacementObjet.MilieuDroit
                    mBounds.Width = (x - mBounds.Left)
                Case ModeDeplacementObjet.MilieuGauche
                    mBounds.Width = (mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                Case ModeDeplacementObjet.MilieuHaut
                    mBounds.Height = (mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                Case ModeDeplacementObjet.Milieu
                    ' The centre handle only moves: the group's centre is translated onto the
                    ' pointer and no rescale follows.
                    mS.Translate(mSelGroupe, x - (mBounds.X + (mBounds.Width / 2)), y - (mBounds.Y + (mBounds.Height / 2)))
            End Select
            If ModeDeplace <> ModeDeplacementObjet.Milieu Then
                ' Sizes below one pixel, including the negative ones edge handles can produce, are
                ' ignored, so the group keeps its last valid shape.
                If mBounds.Width >= 1 And mBounds.Height >= 1 Then
                    mS.Inflate(mSelGroupe, mBounds)
                End If
            End If
            P.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same handle geometry as the group version, applied to the single selected item (mSelOutil).
    ''' Exceptions are swallowed here too.
    ''' </summary>
    Private Sub DeplacementBoundableEnCours(x As Integer, y As Integer)
        Try
            Dim mBounds As MyRectangleF = CType(mSelOutil.Bounds.Clone(), MyRectangleF)
            Select Case ModeDeplace
                Case ModeDeplacementObjet.CoinBasDroit
                    mBounds.Height = Math.Abs(y - mBounds.Top)
                    mBounds.Width = Math.Abs(x - mBounds.Left)
                Case ModeDeplacementObjet.CoinBasGauche
                    mBounds.Height = Math.Abs(y - mBounds.Top)
                    mBounds.Width = Math.Abs(mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                Case ModeDeplacementObjet.CoinHautDroit
                    mBounds.Width = Math.Abs(x - mBounds.Left)
                    mBounds.Height = Math.Abs(mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                Case ModeDeplacementObjet.CoinHautGauche
                    mBounds.Height = Math.Abs(mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                    mBounds.Width = Math.Abs(mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                Case ModeDeplacementObjet.MilieuBas
                    mBounds.Height = (y - mBounds.Top)
                Case ModeDeplacementObjet.MilieuDroit
                    mBounds.Width = (x - mBounds.Left)
                Case ModeDeplacementObjet.MilieuGauche
                    mBounds.Width = (mBounds.Width - (x - mBounds.Left))
                    mBounds.X = x
                Case ModeDeplacementObjet.MilieuHaut
                    mBounds.Height = (mBounds.Height - (y - mBounds.Top))
                    mBounds.Y = y
                Case ModeDeplacementObjet.Milieu
                    mBounds.Y = y - (mBounds.Height / 2)
                    mBounds.X = x - (mBounds.Width / 2)
            End Select

            ' With the centre handle the item's Position is set to the pointer instead of
            ' rescaling it.
            If ModeDeplace = ModeDeplacementObjet.Milieu Then
                mSelOutil.Position = New MyTriPoint(x, y)
            Else
                ' Unlike the group path, the computed bounds reach Inflate with no one-pixel
                ' minimum check.
                mSelOutil.Inflate(mBounds)

            End If

            P.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Tests the pointer against nine handles of R (four corners, centre, four edge midpoints),
    ''' each an 8x8 box from IsOnCoin with radius 4. Tests run in that order and the first hit wins,
    ''' so on a rectangle only a few pixels wide, where boxes overlap, a corner beats the centre and
    ''' the centre beats an edge. Returns NullePart when no handle is hit.
    ''' </summary>
    Private Function IsOnPuce(R As MyRectangleF, x As Integer, y As Integer) As ModeDeplacementObjetEnum
        Dim PtsSouris As Point = New Point(x, y)

        'Coins
        Dim PtCoinHautGauche As Point = New Point(R.Left, R.Top)
        Dim PtCoinHautDroit As Point = New Point(R.Left + R.Width, R.Top)
        Dim PtCoinBasGauche As Point = New Point(R.Left, R.Top + R.Height)
        Dim PtCoinBasDroit As Point = New Point(R.Left + R.Width, R.Top + R.Height)

        'Milieux
        Dim PtMilieuBas As Point = New Point(R.Left + (R.Width / 2), R.Top + R.Height)
        Dim PtMilieuHaut As Point = New Point(R.Left + (R.Width / 2), R.Top)
        Dim PtMilieuGauche As Point = New Point(R.Left, R.Top + (R.Height / 2))
        Dim PtMilieuDroit As Point = New Point(R.Left + R.Width, R.Top + (R.Height / 2))


        Dim PtMilieu As Point = New Point(R.Left + (R.Width / 2), R.Top + (R.Height / 2))


        If IsOnCoin(PtCoinHautGauche, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.CoinHautGauche
        End If

        If IsOnCoin(PtCoinHautDroit, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.CoinHautDroit
        End If

        If IsOnCoin(PtCoinBasGauche, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.CoinBasGauche
        End If

        If IsOnCoin(PtCoinBasDroit, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.CoinBasDroit
        End If

        If IsOnCoin(PtMilieu, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.Milieu
        End If

        If IsOnCoin(PtMilieuBas, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.MilieuBas
        End If

        If IsOnCoin(PtMilieuHaut, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.MilieuHaut
        End If

        If IsOnCoin(PtMilieuGauche, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.MilieuGauche
        End If

        If IsOnCoin(PtMilieuDroit, PtsSouris, 4) Then
            Return ModeDeplacementObjetEnum.MilieuDroit
        End If
        Return ModeDeplacementObjetEnum.NullePart
    End Function
    ''' <summary>
    ''' Handle hit-test for the selected item. It answers NullePart when there is no selected item
    ''' or its Points.mOp is Nothing.
    ''' </summary>
    Private Function IsOnPuceBoundable(x As Integer, y As Integer) As ModeDeplacementObjetEnum
        If mSelOutil Is Nothing OrElse mSelOutil.Points.mOp Is Nothing Then
            Return ModeDeplacementObjetEnum.NullePart
        End If
        Dim mBounds As MyRectangleF = mSelOutil.Bounds
        Return IsOnPuce(mBounds, x, y)
    End Function
    ''' <summary>
    ''' Handle hit-test for the selected group. It answers NullePart when mS is missing or
    ''' mSelGroupe names no existing group.
    ''' </summary>
    Private Function IsOnPuceGroupe(x As Integer, y As Integer) As ModeDeplacementObjetEnum
        If mS Is Nothing OrElse Not mS.GroupeExiste(mSelGroupe) Then
            Return ModeDeplacementObjetEnum.NullePart
        End If
        Dim mBounds As MyRectangleF = mS.GetBounds(mSelGroupe)
        Return IsOnPuce(mBounds, x, y)
    End Function
    ''' <summary>
    ''' Square of side 2*Rayon centred on PtCoin. Rectangle.Contains includes the left and top edges
    ''' but not the right and bottom ones. With corner (10,10) and radius 4, x from 6 to 13 hits. A
    ''' miss reaches End Function without a Return, so Visual Basic returns the default False.
    ''' </summary>
    Friend Function IsOnCoin(PtCoin As Point, PtSouris As Point, Rayon As Integer) As Boolean
        Dim RectCoin As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If RectCoin.Contains(PtSouris.X, PtSouris.Y) Then
            Return True
        End If
    End Function
    '############# FIN REGION SELECTION ############################
#End Region

#Region "Souris"
    ''' <summary>
    ''' Left press on the drawing: notes where the drag starts (PtDeb) for the rubber bands, moves
    ''' and scalings that P_MouseMove carries on. In Normal mode it picks what the drag acts on: the
    ''' handle of the selected item or group under the pointer (ModeDeplace, NullePart when none),
    ''' the multiple selection when the press is inside it, or else a new selection rectangle when
    ''' nothing lies under the pointer.
    ''' </summary>
    Private Sub P_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        ' Only the left button starts drags and selections; other buttons leave all state
        ' untouched.
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' PtDeb anchors both the band rectangles and the incremental moves in Translater,
        ' TranslaterTout and Inflate, which update it as they go.
        PtDeb = New PointF(e.X, e.Y)
        PtFin = PtDeb
        If Mode = ModeEnum.OuvreSymbole Then
            mTempRectSelection = New Rectangle(e.X, e.Y, 0, 0)
        ElseIf Mode = ModeEnum.Normal Then
            Select Case ModeEffet
                Case ModeEffetEnum.GroupeSelected
                    ' Converts between the two handle enumerations by underlying value, so their
                    ' members must keep matching values.
                    ModeDeplace = CType(IsOnPuceGroupe(e.X, e.Y), ModeDeplacementObjet)
                Case ModeEffetEnum.OutilSelected, ModeEffetEnum.OutilBoundable
                    ModeDeplace = CType(IsOnPuceBoundable(e.X, e.Y), ModeDeplacementObjet)
                Case ModeEffetEnum.MultipleOutilSelected
                    ' A press inside the selection's bounds keeps it, so the following moves drag
                    ' it. A press outside drops it and starts a fresh band at the pointer.
                    If Not IsOnMultipleOutils(e.X, e.Y) Then
                        ClearSelections()
                        ModeEffet = ModeEffetEnum.SelectionEnCours
                        mTempRectSelection = New Rectangle(e.X, e.Y, 0, 0)
                    End If
                Case ModeEffetEnum.Aucun
                    ' A band starts only on empty space. A press on a group or item leaves
                    ' ModeEffet at Aucun, so the release selects it instead.
                    If mS.IsOnGroupe(e.X, e.Y) = "" AndAlso Not mS.IsOnItem(e.X, e.Y) Then
                        ModeEffet = ModeEffetEnum.SelectionEnCours
                        mTempRectSelection = New Rectangle(e.X, e.Y, 0, 0)
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The rectangle from the press point to (x, y), whichever way it is dragged.
    ''' </summary>
    Private Function RectangleDepuisPtDeb(x As Integer, y As Integer) As Rectangle
        ' Min and Max make the rectangle right for any drag direction. Example: PtDeb (50,40) and
        ' pointer (20,60) give left 20, top 40, right 50, bottom 60, so 30x20.
        Return Rectangle.FromLTRB(CInt(Math.Min(PtDeb.X, x)), CInt(Math.Min(PtDeb.Y, y)), CInt(Math.Max(PtDeb.X, x)), CInt(Math.Max(PtDeb.Y, y)))
    End Function

    ''' <summary>
    ''' Rubber band from the press point to (x, y); the ungrouped items and the groups lying wholly
    ''' inside it become the selection.
    ''' </summary>
    Private Sub RectangleSelectionEnCours(x As Integer, y As Integer)
        ' The selection is recomputed from the whole band on each move, so shrinking the band
        ' drops what falls outside it again.
        mTempRectSelection = RectangleDepuisPtDeb(x, y)
        mSelItems = mS.GetSelectionFromRectangle(mTempRectSelection)
        mSelGroupes = mS.GetSelectionGroupesFromRectangle(mTempRectSelection)
    End Sub

    ''' <summary>
    ''' The rectangle the opened symbol will fill, from the press point to (x, y).
    ''' </summary>
    Private Sub RectangleOuvertureSymboleEnCours(x As Integer, y As Integer)
        mTempRectSelection = RectangleDepuisPtDeb(x, y)
    End Sub

    ''' <summary>
    ''' Moves the selected item, or else the selected group, by the mouse move since the last call.
    ''' </summary>
    Private Sub Translater(x As Integer, y As Integer)
        ' CInt rounds the fractional Single difference. PtDeb then moves to the pointer, so the
        ' next call applies only the new movement.
        Dim dx As Integer = CInt(x - PtDeb.X)
        Dim dy As Integer = CInt(y - PtDeb.Y)
        If mSelOutil IsNot Nothing Then
            mSelOutil.Translate(dx, dy)
        ElseIf mSelGroupe <> "" Then
            mS.Translate(mSelGroupe, dx, dy)
        End If
        PtDeb = New PointF(x, y)
    End Sub

    ''' <summary>
    ''' Moves every item of the symbol by the mouse move since the last call.
    ''' </summary>
    Private Sub TranslaterTout(x As Integer, y As Integer)
        ' The Single differences are passed on as they are, with no rounding.
        mS.Translate(x - PtDeb.X, y - PtDeb.Y)
        PtDeb = New PointF(x, y)
    End Sub

    ''' <summary>
    ''' Scales the selected item about its centre, or else the selected group: 1 % per pixel the
    ''' mouse moved up since the last call (down shrinks).
    ''' </summary>
    Private Sub Inflate(x As Integer, y As Integer)
        ' Example: PtDeb.Y=100 and y=90 give R=1.1 (10 % larger); y=105 gives 0.95.
        Dim R As Double = 1 + (PtDeb.Y - y) / 100
        ' A single downward move of 100 pixels or more gives R ≤ 0, and that step is skipped.
        ' PtDeb still advances, so the scale does not jump on the next move.
        If R > 0 Then
            If mSelOutil IsNot Nothing AndAlso mSelOutil.Bounds IsNot Nothing Then
                mSelOutil.Inflate(R, mSelOutil.Bounds.Centre)
            ElseIf mSelGroupe <> "" Then
                mS.Inflate(mSelGroupe, R)
            End If
        End If
        PtDeb = New PointF(x, y)
    End Sub

    ''' <summary>
    ''' Commits on left release. In Normal mode it finishes clicks, resizes and bands. In
    ''' OuvreSymbole mode it places the symbol. In the point modes it adds, deletes, moves or
    ''' inserts a point in mSelPoints.
    ''' </summary>
    Private Sub P_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.Normal Then
                Select Case ModeEffet
                    Case ModeEffetEnum.Aucun
                        ' A group under the pointer takes precedence over an item. Selecting it
                        ' makes it the only entry of mSelGroupes and empties mSelItems.
                        Dim NomGroupe As String = mS.IsOnGroupe(e.X, e.Y)
                        If NomGroupe <> "" Then
                            mSelGroupe = NomGroupe
                            mSelOutil = Nothing
                            mSelGroupes.Clear()
                            mSelGroupes.Add(NomGroupe)
                            mSelItems.Clear()
                            ModeEffet = ModeEffetEnum.GroupeSelected

                        ElseIf mS.IsOnItem(e.X, e.Y) Then

                            ' Picks the item at the pointer and drops any group selection.
                            mSelOutil = mS.GetItem(e.X, e.Y)
                            mSelGroupe = ""
                            mSelGroupes.Clear()
                            ModeEffet = ModeEffetEnum.OutilSelected
                        End If
                    Case ModeEffetEnum.GroupeSelected
                        ' For any ModeDeplace other than 10, the last resize is applied at the
                        ' release point. Otherwise a release outside the group's bounds deselects
                        ' it.
                        If ModeDeplace <> 10 Then
                            DeplacementGroupeEnCours(e.X, e.Y)
                        Else
                            If Not mS.GetBounds(mSelGroupe).Contains(e.X, e.Y) Then

                                mSelOutil = Nothing
                                mSelGroupe = ""
                                mSelGroupes.Clear()
                                ModeEffet = ModeEffetEnum.Aucun

                            End If

                        End If
                    ' Same rule for a selected item: apply the handle drag, or deselect on a
                    ' release outside its bounds.
                    Case ModeEffetEnum.OutilSelected, ModeEffetEnum.OutilBoundable
                        If mSelOutil IsNot Nothing Then
                            If ModeDeplace <> 10 Then
                                DeplacementBoundableEnCours(e.X, e.Y)
                            Else
                                If Not mSelOutil.Bounds.Contains(e.X, e.Y) Then


                                    mSelGroupe = ""
                                    mSelGroupes.Clear()
                                    mSelOutil = Nothing
                                    ModeEffet = ModeEffetEnum.Aucun

                                End If

                            End If
                        End If
                    ' A multiple selection stays as it is on release; only the next press outside
                    ' it clears it.
                    Case ModeEffetEnum.MultipleOutilSelected

                    Case ModeEffetEnum.SelectionEnCours
                        RectangleSelectionFin()
                End Select
            ElseIf Mode = ModeEnum.OuvreSymbole Then
                If e.Button = MouseButtons.Left Then
                    RectangleOuvertureSymboleFin()
                End If
            Else
                If Mode = ModeEnum.DessinEnCours Then

                    ' The rubber segment is dropped on click; the next move in DessinEnCours
                    ' rebuilds it.
                    mPointMove = Nothing

                    ' Snap order for the new point: an existing point of mSelPoints under the
                    ' pointer, then a point from GetSymbolsPoint, then the raw pointer. A
                    ' GetSymbolsPoint result of exactly (0,0) means no snap target.
                    If IsOnSelPoint(e.X, e.Y) Then
                        Dim I As PointF = GetSelPoint(e.X, e.Y)
                        Dim newPoint As New MyTriPoint(I)
                        mSelPoints.Add(newPoint)
                    Else
                        Dim pt2 As PointF = GetSymbolsPoint(e.X, e.Y)

                        If Not (pt2.X = 0 And pt2.Y = 0) Then
                            Dim newPoint2 As New MyTriPoint(pt2)

                            mSelPoints.Add(newPoint2)
                        Else
                            Dim pt As New PointF(e.X, e.Y)

                            Dim NewPoint As New MyTriPoint(pt)

                            mSelPoints.Add(NewPoint)
                        End If
                    End If
                ElseIf Mode = ModeEnum.SupprimePoint Then
                    ' Deletes the point under the pointer, if any.
                    If IsOnSelPoint(e.X, e.Y) Then
                        RemoveSelPoint(e.X, e.Y)
                    End If
                ElseIf Mode = ModeEnum.Deplacer1 Then
                    ' First step of a two-click move: remember the clicked point's index in
                    ' IndexPointBefore and wait for the destination.
                    If IsOnSelPoint(e.X, e.Y) Then
                        IndexPointBefore = GetSelPointIndex(e.X, e.Y)
                        Mode = ModeEnum.Deplacer2
                        P.Cursor = Cursors.Cross
                    End If
                ElseIf Mode = ModeEnum.Deplacer2 Then
                    ' Second step: the point at IndexPointBefore takes the snapped or raw
                    ' position. Landing on an existing point returns to Deplacer1 for another
                    ' move; landing elsewhere resumes drawing.
                    If IsOnSelPoint(e.X, e.Y) Then
                        Dim I As PointF = GetSelPoint(e.X, e.Y)
                        Dim NewPoint As New MyTriPoint(I)
                        mSelPoints(IndexPointBefore) = NewPoint
                        Mode = ModeEnum.Deplacer1
                        P.Cursor = Cursors.Cross
                    Else
                        Dim pt As PointF = GetSymbolsPoint(e.X, e.Y)
                        If Not (pt.X = 0 And pt.Y = 0) Then
                            Dim NewPoint As New MyTriPoint(pt)
                            mSelPoints(IndexPointBefore) = NewPoint
                            Mode = ModeEnum.DessinEnCours
                            P.Cursor = Cursors.Cross
                        Else
                            Dim mPointf As New PointF(e.X, e.Y)
                            Dim NewPoint As New MyTriPoint(mPointf)
                            mSelPoints(IndexPointBefore) = NewPoint
                            Mode = ModeEnum.DessinEnCours
                            P.Cursor = Cursors.Cross
                        End If
                    End If
                Else
                    ' Second step of an insertion: the snapped or raw position goes to Insert,
                    ' using the indices chosen in the first step, and drawing resumes.
                    If (Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2) Then
                        If IsOnSelPoint(e.X, e.Y) Then
                            Dim I As PointF = GetSelPoint(e.X, e.Y)
                            Dim NewPoint As New MyTriPoint(I)
                            Insert(NewPoint)
                            Mode = ModeEnum.DessinEnCours
                        Else
                            Dim pt As PointF = GetSymbolsPoint(e.X, e.Y)
                            If Not (pt.X = 0 And pt.Y = 0) Then
                                Dim NewPoint As New MyTriPoint(pt)
                                Insert(NewPoint)
                                Mode = ModeEnum.DessinEnCours
                            Else
                                Dim mPointf As New PointF(e.X, e.Y)
                                Dim NewPoint As New MyTriPoint(mPointf)
                                Insert(NewPoint)
                                Mode = ModeEnum.DessinEnCours
                            End If
                        End If
                    ElseIf Mode = ModeEnum.InsererPointAfter1 Then
                        ' Inserting after the clicked point needs a following point. Example with
                        ' 5 points: clicking index 4 gives 5 = Count, so a warning is shown and
                        ' the mode stays. Clicking index 2 gives After=3 and Before=2.
                        If IsOnSelPoint(e.X, e.Y) Then
                            IndexPointAfter = GetSelPointIndex(e.X, e.Y) + 1
                            If IndexPointAfter = mSelPoints.Count Then
                                IndexPointAfter = -1
                                LANGMESSAGES.GetAvertissement("Carte.151")
                            Else
                                IndexPointBefore = IndexPointAfter - 1
                                Mode = ModeEnum.InsererPointAfter2
                            End If
                        End If
                    ElseIf Mode = ModeEnum.InsererPointBefore1 Then
                        ' Mirror case: clicking index 0 gives -1, so a warning is shown. Clicking
                        ' index 3 gives Before=2 and After=3.
                        If IsOnSelPoint(e.X, e.Y) Then
                            IndexPointBefore = GetSelPointIndex(e.X, e.Y) - 1
                            If IndexPointBefore < 0 Then
                                IndexPointBefore = -1
                                LANGMESSAGES.GetAvertissement("Carte.152")
                            Else
                                IndexPointAfter = IndexPointBefore + 1
                                Mode = ModeEnum.InsererPointBefore2
                            End If
                        End If
                    End If

                End If
            End If

        End If
        P.Invalidate()
    End Sub
    Private Sub P_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        AfficheMode()
        ' The snap highlight is cleared on each move, so it persists only while a snap target
        ' stays under the pointer.
        mSelPoint = New PointF()
        If Mode = ModeEnum.Normal Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                Select Case ModeEffet
                    Case ModeEffetEnum.MultipleOutilSelected
                        DeplacementSelection(e.X, e.Y)

                    Case ModeEffetEnum.OutilSelected, ModeEffetEnum.OutilBoundable
                        If mSelOutil IsNot Nothing Then
                            ' With a handle held other than 10, the item is resized live.
                            ' Otherwise its Position follows the pointer.
                            If ModeDeplace <> 10 Then
                                DeplacementBoundableEnCours(e.X, e.Y)
                            Else
                                mSelOutil.Position = New MyTriPoint(e.X, e.Y)
                            End If

                        End If

                        Exit Select
                    Case ModeEffetEnum.GroupeSelected
                        ' A group changes only through a held handle; there is no plain
                        ' follow-the-pointer move here.
                        If ModeDeplace <> 10 Then
                            DeplacementGroupeEnCours(e.X, e.Y)
                        End If

                    ' Visual Basic cases do not fall through, so OutilSurvol does nothing here.
                    Case ModeEffetEnum.OutilSurvol
                    Case ModeEffetEnum.Selection
                        Exit Select
                    Case ModeEffetEnum.SelectionEnCours
                        RectangleSelectionEnCours(e.X, e.Y)

                        Exit Select
                End Select
            ElseIf e.Button = System.Windows.Forms.MouseButtons.None Then
                ' With no button held and no item selected, the item under the pointer is tracked
                ' in mSelOutilSurvol. A group under the pointer takes precedence and clears it.
                If mSelOutil Is Nothing Then

                    If mS.IsOnGroupe(e.X, e.Y) <> "" Then
                        mSelOutilSurvol = Nothing

                    Else
                        If mS.IsOnItem(e.X, e.Y) Then
                            mSelOutilSurvol = mS.GetItem(e.X, e.Y)

                        Else
                            mSelOutilSurvol = Nothing
                        End If
                    End If
                    Me.Cursor = Cursors.Default
                Else

                    ' With an item selected, the form's cursor turns to SizeAll over it; it is not
                    ' reset when the pointer leaves.
                    If mSelOutil.IsOnItem(e.X, e.Y) Then
                        Me.Cursor = Cursors.SizeAll
                    End If

                End If
            End If

        ElseIf Mode = ModeEnum.OuvreSymbole Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                RectangleOuvertureSymboleEnCours(e.X, e.Y)

            End If

        ElseIf Mode = ModeEnum.DessinEnCours Or Mode = ModeEnum.InsererPointAfter1 _
           Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 _
           Or Mode = ModeEnum.InsererPointBefore2 Then
            ' Any snap target under the pointer becomes the highlighted mSelPoint, and the handler
            ' returns early after repainting, skipping the rubber-segment update below.
            If IsOnSelPoint(e.X, e.Y) Then
                mSelPoint = GetSelPoint(e.X, e.Y)


                P.Invalidate()
                Exit Sub
            Else
                Dim pt As PointF = GetSymbolsPoint(e.X, e.Y)
                If Not (pt.X = 0 And pt.Y = 0) Then

                    mSelPoint = GetSymbolsPoint(e.X, e.Y)
                    P.Invalidate()
                    Exit Sub
                End If
            End If
            ' Reached only when no snap target is under the pointer. mPointMove is the provisional
            ' next point, set only once at least one point exists.
            If Mode = ModeEnum.DessinEnCours Then
                If mSelPoints.Count > 0 Then
                    mSelPointsTemp = mSelPoints.Clone
                    If IsOnSelPoint(e.X, e.Y) Then

                        Dim I As PointF = GetSelPoint(e.X, e.Y)
                        Dim NewPoint As New MyTriPoint(I)
                        mPointMove = NewPoint

                    Else
                        Dim pt2 As PointF = GetSymbolsPoint(e.X, e.Y)

                        If Not (pt2.X = 0 And pt2.Y = 0) Then
                            Dim NewPoint As New MyTriPoint(pt2)
                            mPointMove = NewPoint
                        Else
                            Dim pt As New PointF(e.X, e.Y)

                            Dim NewPoint As New MyTriPoint(pt)
                            mPointMove = NewPoint
                        End If
                    End If
                End If
            End If
        ElseIf Mode = ModeEnum.Deplacer2 Then
            ' In the second step of a move, the chosen point follows the pointer live with the
            ' same snap order; the release fixes it.
            If IsOnSelPoint(e.X, e.Y) Then

                Dim I As PointF = GetSelPoint(e.X, e.Y)
                Dim NewPoint As New MyTriPoint(I)

                mSelPoints(IndexPointBefore) = NewPoint
            Else
                Dim pt As PointF = GetSymbolsPoint(e.X, e.Y)
                If Not (pt.X = 0 And pt.Y = 0) Then
                    Dim NewPoint As New MyTriPoint(pt)
                    mSelPoints(IndexPointBefore) = NewPoint
                Else

                    Dim NewPoint As New MyTriPoint(e.X, e.Y)
                    mSelPoints(IndexPointBefore) = NewPoint
                End If
            End If
        ElseIf Mode = ModeEnum.Translater Then
            ' Translater, TranslaterTout and Inflate run only while the left button is held, each
            ' stepping from PtDeb.
            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                Translater(e.X, e.Y)
            End If
        ElseIf Mode = ModeEnum.Main Then
            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                TranslaterTout(e.X, e.Y)
            End If
        ElseIf Mode = ModeEnum.Inflate Then

            If e.Button = MouseButtons.Left Then
                Inflate(e.X, e.Y)
            End If
        End If


        ' Repaints after every move, including plain hovering.
        P.Invalidate()
    End Sub
#End Region

End Class
End Namespace
