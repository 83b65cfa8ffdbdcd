Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Control
Imports SELRAZO.Config

''' <summary>
''' A collapsible panel with a title bar and a list of items. OnPaint resizes the control
''' itself: the title alone when closed, or the title plus all items when open.
''' </summary>
<System.ComponentModel.DefaultProperty("Items")> _
<ComponentModel.DefaultEvent("ItemClick")> _
<ToolboxBitmap(GetType(XPGroup), "XPGroup.bmp")> _
<Serializable()> _
Public Class XPGroup
    Inherits Control
    Implements ICloneable


    Private _iHauteurTitre As Integer = 25
    Private _iRayonCoin As Integer = 2
    Private _iMarge As Integer = 12
    Private _oTitleHoverColor As Color = System.Drawing.SystemColors.InactiveCaption
    Private _oTitleLeftColor As Color = Color.White
    Private _oTitleRightColor As Color = Color.FromArgb(200, 210, 250)

    Private _bOuvert As Boolean = True
    Private _bMoving As Boolean = False
    Private _iHauteurItem As Integer = 16
    Private _oBackItemsColor As Color = Color.FromArgb(220, 230, 255)
    Private _oImageList As ImageList
    Private _iMargeItem As Integer = 4

    'Les Events
    Public Event ItemClick(ByVal sender As Object, ByVal e As XPItemEventArgs)
    Public Event BeforeCollapse(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Event AfterCollapse(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BeforeExpand(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    Public Event AfterExpand(ByVal sender As Object, ByVal e As EventArgs)

    Private _bHoverTitre As Boolean = False
    Private _oRegionItem As Region
    ''' <summary>
    ''' The index of the item under the mouse, or -1 for none. DrawXPItem ignores -1, so this
    ''' value can be passed to it directly.
    ''' </summary>
    Private _iCurrentHoverItem As Integer = -1
    Private _oCol As XPItemCollection

    Public Sub New()
        ' With UserPaint and AllPaintingInWmPaint, the background is not erased separately and
        ' all drawing happens here. ResizeRedraw repaints the whole control whenever its size
        ' changes.
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.ResizeRedraw Or _
                    ControlStyles.UserPaint, True)
        _oCol = New XPItemCollection(Me)
    End Sub

    Public Sub New(ByVal sText As String, ByVal bOuvert As Boolean)
        Me.New()
        Me.Text = sText
        Ouvert = bOuvert
    End Sub


    ''' <summary>
    ''' The converter finds this constructor by its exact signature (String, Boolean, XPItem()).
    ''' Changing the parameter types breaks designer serialization. A Nothing array gives an
    ''' empty group.
    ''' </summary>
    Public Sub New(ByVal sTitre As String, ByVal bOuvert As Boolean, ByVal XPItems As XPItem())
        Me.New(sTitre, bOuvert)
        If XPItems Is Nothing Then Return
        For Each oItem As XPItem In XPItems
            Me.Items.Add(oItem)
        Next
    End Sub

    Public Function Clone() As Object Implements ICloneable.Clone
        ' Only Text, Ouvert and the ImageList are copied, plus each item's Text, TextColor and ImageIndex.
        ' Colours and sizes are not copied.
        Dim oNew As XPGroup = New XPGroup(Me.Text, Ouvert)
        For Each oOld As XPItem In _oCol
            oNew.Items.Add(oOld.Text, oOld.TextColor, oOld.ImageIndex)
        Next
        oNew.ImageList = _oImageList
        Return oNew
    End Function

    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal sText As String)
            'Affectation du Text et rafraîchissement de l'affichage
            MyBase.Text = sText
            Me.Invalidate()
        End Set
    End Property

    <DefaultValue(True)> _
    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("Définit si le groupe est ouvert ou non")> Public Property Ouvert() As Boolean
        Get
            Return _bOuvert
        End Get
        Set(ByVal bOuvert As Boolean)
            Dim oldVal As Boolean = _bOuvert
            _bOuvert = bOuvert
            ' This only repaints, and only on a real change. It does not raise Before/After
            ' events, which come only from a title click. The new height is applied on the
            ' next paint.
            If _bOuvert <> oldVal Then
                Me.Invalidate()
            End If
        End Set
    End Property

    <DefaultValue(25)> _
    <Category("GroupApparence")> _
    <Description("Hauteur du titre d'un groupe")> Public Property HauteurTitre() As Integer
        Get
            Return _iHauteurTitre
        End Get
        Set(ByVal iHauteurTitre As Integer)
            ' Zero or below is rejected, and the stored value stays unchanged.
            If iHauteurTitre <= 0 Then Throw New OverflowException("La Hauteur doit être supérieure à 0")
            _iHauteurTitre = iHauteurTitre
            Invalidate()
        End Set
    End Property

    <DefaultValue(2)> _
    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("Le rayon du chanfrein des titres")> Public Property RayonCoin() As Integer
        Get
            Return _iRayonCoin
        End Get
        Set(ByVal iRayonCoin As Integer)
            ' Zero is allowed and gives square title corners.
            If iRayonCoin < 0 Then Throw New OverflowException("Le rayon doit être positif")
            _iRayonCoin = iRayonCoin
            Invalidate()
        End Set
    End Property

    <DefaultValue(12)> _
    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("La marge gauche, droite et haute entre bord et les Items")> Public Property Marge() As Integer
        Get
            Return _iMarge
        End Get
        Set(ByVal iMarge As Integer)
            If iMarge <= 0 Then Throw New OverflowException("La marge ne peut être inférieure ou égale à 0")
            _iMarge = iMarge
            ' With ResizeRedraw set, OnResize causes a repaint.
            OnResize(System.EventArgs.Empty)
        End Set
    End Property

    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("La couleur d'un titre quand on passe dessus")> Public Property TitleHoverColor() As Color
        Get
            Return _oTitleHoverColor
        End Get
        Set(ByVal oTitleOverColor As Color)
            ' There is no repaint here. The new colour shows at the next hover redraw.
            _oTitleHoverColor = oTitleOverColor
        End Set
    End Property

    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("La couleur du dégradé à gauche. Sert aussi pour le bord des Item et du rond")> Public Property TitleLeftColor() As Color
        Get
            Return _oTitleLeftColor
        End Get
        Set(ByVal c As Color)
            _oTitleLeftColor = c
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("GroupApparence")> _
    <System.ComponentModel.Description("La couleur du dégradé à droite")> Public Property TitleRightColor() As Color
        Get
            Return _oTitleRightColor
        End Get
        Set(ByVal c As Color)
            _oTitleRightColor = c
            Invalidate()
        End Set
    End Property

    <DefaultValue(GetType(Integer), "16")> _
     <System.ComponentModel.Category("ItemApparence")> _
    <System.ComponentModel.Description("La hauteur des Items")> Public Property HauteurItem() As Integer
        Get
            Return _iHauteurItem
        End Get
        Set(ByVal iHauteur As Integer)
            ' There is no range check. getHoverItem divides by HauteurItem + MargeItem, so
            ' that sum must stay above zero.
            _iHauteurItem = iHauteur
            Invalidate()
        End Set
    End Property

    <System.ComponentModel.Category("ItemApparence")> _
    <System.ComponentModel.Description("la couleur du fond des Items")> Public Property BackItemsColor() As Color
        Get
            Return _oBackItemsColor
        End Get
        Set(ByVal c As Color)
            _oBackItemsColor = c
            Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' L'Imagelist des Items
    ''' </summary>
    <System.ComponentModel.Category("ItemApparence")> _
    <System.ComponentModel.Description("L'ImageList pour les Items")> Public Property ImageList() As ImageList
        Get
            Return _oImageList
        End Get
        Set(ByVal oImageList As ImageList)
            ' The list is pushed to every existing item. When it is Nothing, the indexes are
            ' reset to -1 so DrawXPItem does not throw for a missing ImageList.
            _oImageList = oImageList
            'Donner la bonne ImageList à tous les Items
            Dim oItem As XPItem
            For Each oItem In _oCol
                oItem.setImageList(oImageList)
                'Si il est nothing, supprimer les imageIndex
                If oImageList Is Nothing Then
                    oItem.ImageIndex = -1
                End If
            Next
        End Set
    End Property

    <DefaultValue(GetType(Integer), "4")> _
     <System.ComponentModel.Category("ItemApparence")> _
    <System.ComponentModel.Description("La marge verticale entre Items")> Public Property MargeItem() As Integer
        Get
            Return _iMargeItem
        End Get
        Set(ByVal iMargeItem As Integer)
            _iMargeItem = iMargeItem
            Invalidate()
        End Set
    End Property


    'Dessine les titres
    'Assigne la qualité de dessin pour dessiner rapidement les rectangle
    Protected Sub DrawTitre(ByVal g As Graphics)
        ' The title's straight edges are drawn fast. Only the circle needs antialiasing.
        g.SmoothingMode = SmoothingMode.HighSpeed
        DrawXPGroupTitre(g)
        g.SmoothingMode = SmoothingMode.AntiAlias
        DrawXPGroupRond(g)
    End Sub

    ''' <summary>
    ''' The title shape cuts the two top corners diagonally by RayonCoin and has a flat bottom
    ''' at HauteurTitre. With Width 200 and RayonCoin 2, the top edge runs from (2,0) to
    ''' (198,0). FillPath closes the open figure.
    ''' </summary>
    Private Sub DrawXPGroupTitre(ByVal g As Graphics)
        'Le GraphicPath qui permettra de dessiner le titre
        Dim oRoundedRect As New GraphicsPath

        'Tracer la forme bords gauche et bords droit sans les bords bas
        Dim PointTitre() As Point = { _
            New Point(RayonCoin, 0), _
            New Point(Width - RayonCoin, 0), _
            New Point(Width, RayonCoin), _
            New Point(Width, HauteurTitre), _
            New Point(0, HauteurTitre), _
            New Point(0, RayonCoin)}

        'Ajouter la forme
        oRoundedRect.AddLines(PointTitre)

        'Créer le dégradé
        Dim oLGB As LinearGradientBrush
        Dim oPtHautGauche As PointF = New PointF(0, 0)
        Dim oPtHautDroit As PointF = New PointF(Width, 0)
        oLGB = New LinearGradientBrush(oPtHautGauche, oPtHautDroit, TitleLeftColor, TitleRightColor)
        ' The middle factor 0.5 sits at position 0.7, so the half-mix colour falls at 70% of
        ' the width. For a width of 200 that is x = 140, not 100.
        Dim blendPercent As Single() = New Single(2) {0.0F, 0.5F, 1.0F}
        Dim blendPosition As Single() = New Single(2) {0.0F, 0.7F, 1.0F}
        Dim oBlend As Blend = New Blend()
        oBlend.Factors = blendPercent
        oBlend.Positions = blendPosition
        oLGB.Blend = oBlend

        'Remplir l'interieur du titre avec le dégradé
        g.FillPath(oLGB, oRoundedRect)
        oRoundedRect.Dispose()
        oLGB.Dispose()

        'Créer le StringFormat
        Dim oSF As New StringFormat
        oSF.LineAlignment = StringAlignment.Center

        'Créer le Bound du texte
        Dim TextBound As RectangleF
        TextBound.X = Me.Marge
        TextBound.Y = 0
        TextBound.Width = Me.Width - Me.Marge - 4
        TextBound.Height = Me.HauteurTitre

        'Créer le SolidBrush
        Dim oBrush As SolidBrush
        If Me._bHoverTitre Then
            oBrush = New SolidBrush(Me.TitleHoverColor)
        Else
            oBrush = New SolidBrush(Me.ForeColor)
        End If
        'Créer le ForntBrush
        Dim oFontB As Font = New Font(Me.Font, FontStyle.Bold)

        'Dessiner le texte
        g.DrawString(Me.Text, oFontB, oBrush, TextBound, oSF)

        'On dispose
        oFontB.Dispose()
        oBrush.Dispose()
    End Sub

    Private Sub DrawXPGroupRond(ByVal g As Graphics)
        'Tracer la forme

        Dim oRectRond As Rectangle
        oRectRond.X = Width - 4 - 17
        oRectRond.Y = 4
        oRectRond.Width = 17
        oRectRond.Height = 17

        'Ajouter cette forme au chemin
        Dim OGP As GraphicsPath = New GraphicsPath
        OGP.AddEllipse(oRectRond)

        'DrawExtru
        DrawShadow(g, OGP, BackColor)

        'Disposer les objets
        OGP.Dispose()

        'Créer le Brush de la Forme depuis la couleur de fond
        Dim oSB As SolidBrush = New SolidBrush(Me.TitleLeftColor)

        'Dessiner
        g.FillEllipse(oSB, oRectRond)
        oSB.Dispose()

        'Créer le Stroke de la forme
        Dim oBloc As Pen = New Pen(Me.BackColor)

        'Dessiner le bord
        g.DrawEllipse(oBloc, oRectRond)
        oBloc.Dispose()

        'Mettre le SmoothMode en performance pour la flèche
        g.SmoothingMode = SmoothingMode.HighSpeed

        Dim oFleche As Pen
        If Me._bHoverTitre Then
            oFleche = New Pen(Me.TitleHoverColor)
        Else
            oFleche = New Pen(Me.ForeColor)
        End If


        Dim gs As GraphicsState = g.Save
        g.TranslateTransform(Width - 13, 13)

        ' Inverser la flèche si le panel est fermé
        If Not Me.Ouvert Then
            ' Rotating about the circle centre turns the chevrons to point down while closed.
            g.RotateTransform(180)
        End If

        'Dessine ^
        Dim pointsArr() As Point = {New Point(-3, 3), New Point(0, 0), New Point(3, 3)}
        Dim myGP As New GraphicsPath
        myGP.AddLines(pointsArr)
        ' StartFigure keeps each chevron separate, so no line joins the end of one to the
        ' start of the next.
        myGP.StartFigure()

        'd'abord la trace noire en bas
        pointsArr(0).X += 1
        pointsArr(1).Y += 1
        pointsArr(2).X -= 1

        myGP.AddLines(pointsArr)

        'Puis le trait Blanc en haut
        myGP.Transform(New Matrix(1, 0, 0, 1, 0, -4))
        myGP.StartFigure()
        myGP.AddLines(pointsArr)
        pointsArr(0).X -= 1
        pointsArr(1).Y -= 1
        pointsArr(2).X += 1
        myGP.StartFigure()
        myGP.AddLines(pointsArr)

        'Dessiner
        g.DrawPath(oFleche, myGP)

        myGP.Dispose()
        oFleche.Dispose()

        g.Restore(gs)

    End Sub

    ''' <summary>
    ''' The clone is shifted cumulatively. The fills are at +1 px with alpha 190, +2 px with
    ''' alpha 125 and +3 px with alpha 60. The loop stops when alpha falls to -5.
    ''' </summary>
    Private Sub DrawShadow(ByVal g As System.Drawing.Graphics, ByVal oGP As System.Drawing.Drawing2D.GraphicsPath, ByVal oColor As System.Drawing.Color)
        Dim oWorkGP As GraphicsPath = oGP.Clone
        Dim OMatrix As Matrix = New Matrix(1, 0, 0, 1, 1, 1)

        Dim iAlpha As Integer = 190

        Do
            oWorkGP.Transform(OMatrix)
            Dim oNewColor As Color = Color.FromArgb(iAlpha, oColor.R, oColor.G, oColor.B)
            Dim oSB As New SolidBrush(oNewColor)
            g.FillPath(oSB, oWorkGP)
            oSB.Dispose()

            iAlpha -= 65
        Loop While iAlpha >= 60
        OMatrix.Dispose()
        oWorkGP.Dispose()

    End Sub

    ''' <summary>
    ''' The item area has 10 px above the first item and 9 px below the last. With 3 items,
    ''' HauteurItem 16 and MargeItem 4, that is 10 + 60 + 9 = 79 px. getHeightDevelopped uses
    ''' the same sum.
    ''' </summary>
    Protected Sub DrawXPItems(ByVal g As Graphics)
        If Me.Items.Count = 0 Then Return
        If Not Me.Ouvert Then Return
        'Déplacer le repère pour être sous le titre
        Dim oGS As GraphicsState = g.Save
        g.TranslateTransform(0, HauteurTitre)

        'Remplir le lieu de dessin
        Dim iHauteurTotale As Integer = 10 + (HauteurItem + MargeItem) * Items.Count + 9
        'Dessiner contours
        Dim pointsArr() As Point = {New Point(0, 0), New Point(0, iHauteurTotale), New Point(Width - 1, iHauteurTotale), New Point(Width - 1, 0)}

        Dim oSB As New SolidBrush(Me.BackItemsColor)
        g.FillRectangle(oSB, 1, 0, Width - 2, iHauteurTotale)
        oSB.Dispose()

        Dim oBloc As New Pen(Me.TitleLeftColor)
        g.DrawLines(oBloc, pointsArr)
        oBloc.Dispose()

        ' The state is restored before drawing the items, because DrawXPItem computes absolute
        ' coordinates that already include HauteurTitre.
        g.Restore(oGS)

        'Dessiner les Items
        For i As Integer = 0 To Items.Count - 1
            DrawXPItem(g, i)
        Next

    End Sub

    ''' <summary>
    ''' Dessiner le nième Item du groupe
    ''' Ne dessiner que cet Item, ne pas effacer le reste
    ''' </summary>
    ''' <param name="g">Le graphics où dessiner</param>
    ''' <param name="iIndex">l'index de l'Item dans la collection </param>
    Protected Sub DrawXPItem(ByVal g As Graphics, ByVal iIndex As Integer)

        'Vérifier que l'item existe
        If iIndex < 0 Then Return
        If iIndex > Items.Count - 1 Then Return

        'Mettre de côté l'Item en cours de dessin
        Dim oItem As XPItem = Items.Item(iIndex)

        'Définir une rectangle d'Item
        Dim oRectItem As RectangleF
        oRectItem.X = Marge
        ' For example, item 2 with HauteurTitre 25, HauteurItem 16 and MargeItem 4 starts at y
        ' = 25 + 10 + 40 = 75 and ends at 91.
        oRectItem.Y = HauteurTitre + 10 + (HauteurItem + MargeItem) * iIndex
        oRectItem.Width = Width - Marge * 2
        oRectItem.Height = HauteurItem

        'Remplir le rectangle d'un fond
        Dim oBrushItemBack As New SolidBrush(BackItemsColor)
        ' The item's background is refilled first, so redrawing one item on hover change
        ' overwrites its previous text.
        g.FillRectangle(oBrushItemBack, oRectItem)
        oBrushItemBack.Dispose()

        'Dessiner l'icone s'il y en a une
        If oItem.IsMis Then
            Dim oMS As Config.Symboles.MySymbole = Symboles.MySymbole.Open(oItem.ImageString, True)
            If oMS IsNot Nothing Then
                Dim iRayonIcone As Integer = 16
                Dim oSize As New Size(iRayonIcone, iRayonIcone)
                Dim oIconeRect As New RectangleF(oRectItem.X, oRectItem.Y + (oRectItem.Height - iRayonIcone) / 2, iRayonIcone, iRayonIcone)
                oMS.Draw(g, oIconeRect)
                ' The text moves right by the icon width plus Marge.
                oRectItem.X += iRayonIcone + Marge
                oRectItem.Width -= iRayonIcone + Marge
            End If
        Else
            If oItem.ImageIndex <> -1 Then
                ' Any ImageIndex other than -1 requires the ImageList to be set.
                If _oImageList Is Nothing Then Throw New NullReferenceException("L'imageList n'a pas été initialisée")
                Dim oIconeImage As Image = _oImageList.Images(oItem.ImageIndex)
                g.DrawImage(oIconeImage, oRectItem.X, oRectItem.Y + (oRectItem.Height - oIconeImage.Height) / 2)
                oRectItem.X += oIconeImage.Width + Marge
                oRectItem.Width -= oIconeImage.Width + Marge
                oIconeImage.Dispose()
            End If
        End If



        'Créer le StringFormat
        Dim oSF As New StringFormat
        oSF.LineAlignment = StringAlignment.Center

        ' Créer les Brush et les fonts du texte, en Hover ou pas
        Dim oBrush As SolidBrush
        Dim oFont As Font
        ' The hovered item is drawn underlined in TextHoverColor. All other items use
        ' TextColor.
        If iIndex = _iCurrentHoverItem Then
            oBrush = New SolidBrush(oItem.TextHoverColor)
            oFont = New Font(Font, FontStyle.Underline)
        Else
            oBrush = New SolidBrush(oItem.TextColor)
            oFont = Font.Clone
        End If

        'Ecrire le texte de l'Item
        g.DrawString(oItem.Text, oFont, oBrush, oRectItem, oSF)

        'Disposer du Brush
        oBrush.Dispose()
        oFont.Dispose()

    End Sub

    'Evènements
    '----------

    Protected Sub OnItemClick(ByVal e As XPItemEventArgs)
        RaiseEvent ItemClick(Me, e)
    End Sub
    Protected Sub OnBeforeCollapse(ByVal e As CancelEventArgs)
        RaiseEvent BeforeCollapse(Me, e)
    End Sub
    Protected Sub OnAfterCollapse(ByVal e As EventArgs)
        RaiseEvent AfterCollapse(Me, e)
    End Sub
    ''' <summary>
    ''' This only raises the event and does not change Ouvert.
    ''' </summary>
    Public Sub OnBeforeExpand(ByVal e As CancelEventArgs)
        RaiseEvent BeforeExpand(Me, e)
    End Sub
    Public Sub OnAfterExpand(ByVal e As EventArgs)
        RaiseEvent AfterExpand(Me, e)
    End Sub

    <System.ComponentModel.MergableProperty(False)> _
    <Category("GroupApparence")> _
    <System.ComponentModel.Description("La collection des Items contenus dans le groupe")> _
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Items() As XPItemCollection
        Get
            Return _oCol
        End Get
    End Property


    'Events
    'On calcule la hauteur à développer uniquement si besoin
    Private Function getHeightDevelopped() As Integer
        ' The extra 1 px keeps the bottom border row inside the control.
        If Items.Count = 0 Then Return HauteurTitre + 1
        Return HauteurTitre + 10 + (HauteurItem + MargeItem) * Items.Count + 9 + 1
    End Function
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        If Ouvert Then
            ' Setting Height inside paint triggers a resize and a repaint. The next pass sets
            ' the same height, so it settles.
            Height = getHeightDevelopped()
        Else : Height = HauteurTitre + 1
        End If

        MyBase.OnPaint(e)

        'Si la taille est trop petite, partir
        If Width <= Marge * 2 Then Return

        DrawTitre(e.Graphics)

        DrawXPItems(e.Graphics)
    End Sub

    'Passe la souris dessus un item ou le titre
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' The title band includes y = HauteurTitre. getHoverItem returns -1 at that y, so no
        ' item competes with the title there.
        If e.Y <= HauteurTitre Then
            'La souris est sur le titre
            Cursor.Current = Cursors.Hand
            If Not Me._bHoverTitre Then
                _bHoverTitre = True
                ' Only the title is redrawn in place, not the whole control, and only when the
                ' hover state flips.
                Dim oG As Graphics = Me.CreateGraphics
                DrawTitre(oG)
                oG.Dispose()
            End If
        Else
            'La souris est sous le titre
            If Me._bHoverTitre Then
                _bHoverTitre = False
                Dim oG As Graphics = Me.CreateGraphics
                DrawTitre(oG)
                oG.Dispose()
            End If

            'Déterminer sur qu'elle Item est la souris
            Dim iHoverItem As Integer = getHoverItem(e.Y)
            ' The old index is kept so both the newly hovered and the previously hovered items
            ' get redrawn.
            Dim iCurrentHoverItem As Integer = Me._iCurrentHoverItem

            'Si elle n'est toujours sur le même Item, répandre le Hover
            If Not iHoverItem = _iCurrentHoverItem Then
                _iCurrentHoverItem = iHoverItem
                Dim oG As Graphics = Me.CreateGraphics
                DrawXPItem(oG, iHoverItem)
                ' This runs after _iCurrentHoverItem has changed, so the old item is drawn in
                ' its normal style.
                DrawXPItem(oG, iCurrentHoverItem)
                oG.Dispose()
            End If

            'Modifier le curseur
            If _iCurrentHoverItem = -1 Then
                Cursor.Current = Cursors.Default
            Else
                Cursor.Current = Cursors.Hand
            End If
        End If
    End Sub

    'Click sur un Item ou un titre
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)


        'Click titre
        If e.Button = MouseButtons.Left AndAlso e.Y <= HauteurTitre Then
            Dim ev As New CancelEventArgs
            ' The Before event can cancel the toggle. The After event fires only once Ouvert
            ' has changed.
            If Ouvert Then OnBeforeCollapse(ev) Else OnBeforeExpand(ev)
            If ev.Cancel = True Then Return
            Ouvert = Not Ouvert
            If Ouvert Then OnAfterExpand(EventArgs.Empty) Else OnAfterCollapse(EventArgs.Empty)
        End If


        ' A title click never also fires ItemClick, because getHoverItem returns -1 for y at
        ' or above HauteurTitre.
        If e.Button = MouseButtons.Left Then
            'Click sur un Item
            If getHoverItem(e.Y) <> -1 Then
                OnItemClick(New XPItemEventArgs(Items(getHoverItem(e.Y))))
            End If
        End If


    End Sub

    'Lorsque la souris sort du Control
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        MyBase.OnMouseLeave(e)

        'Modifier le curseur
        Cursor.Current = Cursors.Default

        'Le redessin dépend du dernier endroit ou elle été
        If Me._bHoverTitre Then
            _bHoverTitre = False
            Dim oG As Graphics = Me.CreateGraphics
            DrawTitre(oG)
            oG.Dispose()

        Else
            Dim iCurrentHoverItem As Integer = Me._iCurrentHoverItem
            _iCurrentHoverItem = -1
            Dim oG As Graphics = Me.CreateGraphics
            DrawXPItem(oG, iCurrentHoverItem)
            oG.Dispose()
        End If
    End Sub

    'Retourne l'index de l'Item dans lequel se trouve la souris,
    'ou -1 si la souris est en dehors des bords
    'Fonctionne en utilisant -1 que si c'est hors Item, Hors Control
    Private Function getHoverItem(ByVal iY As Integer) As Integer
        Dim iItemHover As Integer = -1

        'Passer si le Y est sur le titre
        If iY < HauteurTitre Then Return -1

        'Si le groupe est fermé, partir
        If Me.Ouvert = False Then Return -1

        'Calculer approximativement sur quel index on est
        iItemHover = CInt(Int((iY - Me.HauteurTitre - 10) / (Me.HauteurItem + Me.MargeItem)))

        'Si le y est au-delà de la fin de l'Item, renvoyer -1
        If iY >= HauteurTitre + 10 + (HauteurItem + MargeItem) * iItemHover + HauteurItem Then iItemHover = -1

        'Si la valeur est superieur à l'index max, renvoyer -1
        If iItemHover > Items.Count - 1 Then iItemHover = -1
        Return iItemHover

    End Function

End Class
