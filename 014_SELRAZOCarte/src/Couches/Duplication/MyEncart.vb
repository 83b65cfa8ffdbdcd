' Holds a map inset: a rectangle on screen that shows a magnified copy of the map around a chosen
' real-world centre, along with an optional frame marking the source area on the main map and an
' optional caption. Its settings are read from and written to XML. The dock manager also copies
' them between insets and groups. Drawing works in three steps. DrawBefore builds and renders a
' transformed clone of the parent map. DrawCalque or Draw_ paints frames, clipped clone tiles and
' text onto the target Graphics. DrawAfter disposes the clone. The serialisable settings are
' fields, while the screen-derived state marked NonSerialized is rebuilt on each draw.
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Text
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Config

Namespace Couches.Duplication
<Serializable()> _
Partial Public Class MyEncart
    Implements ICloneable
    Implements IDockable
    Implements Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Loads the full inset from an XML node: display flag, anchor, label, centre, ratio, screen
    ''' bounds, both backgrounds, caption and shape. An element that is absent leaves the current
    ''' value untouched, so defaults from New survive partial XML.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPath.XPathNodeIterator)
        Dim Its As Xml.XPath.XPathNodeIterator
        Its = It.Current.Select("IsAffiche")
        If Its.MoveNext Then
            ' TryParse writes False into the field when the text is not a boolean, so a present
            ' but unreadable value hides the inset rather than keeping the previous value.
            Boolean.TryParse(Its.Current.Value, mIsAffiche)
        End If

        Its = It.Current.Select("Ancre")
        If Its.MoveNext Then
            ' The anchor name is matched ignoring case. An unknown name sets the field to the
            ' enum's zero value.
            [Enum].TryParse(Of AncreEnum)(Its.Current.Value, True, mAncre)
        End If

        Its = It.Current.Select("Libelle")
        If Its.MoveNext Then
            mLibelle = Its.Current.Value
        End If

        Dim CentreX, CentreY As Double
        Its = It.Current.Select("CentreX")
        ' Double.Parse uses the current culture, as Double.ToString in GetXML does, so the file
        ' reads back only under the same decimal separator. Badly formed numbers throw.
        If Its.MoveNext Then CentreX = Double.Parse(Its.Current.Value)
        Its = It.Current.Select("CentreY")
        If Its.MoveNext Then CentreY = Double.Parse(Its.Current.Value)

        Its = It.Current.Select("Rapport")
        If Its.MoveNext Then mRapport = Double.Parse(Its.Current.Value)
        ' The centre is built here, before CentreX and CentreY are reused below to hold the bounds
        ' origin.
        Centre = New Parseur.GeoProjections.MyTriPoint(CentreX, CentreY)

        Dim BoundsWidth, BoundsHeight As Double
        Its = It.Current.Select("BoundsX")
        If Its.MoveNext Then CentreX = Double.Parse(Its.Current.Value)
        Its = It.Current.Select("BoundsY")
        If Its.MoveNext Then CentreY = Double.Parse(Its.Current.Value)
        Its = It.Current.Select("BoundsWidth")
        If Its.MoveNext Then BoundsWidth = Double.Parse(Its.Current.Value)
        Its = It.Current.Select("BoundsHeight")
        If Its.MoveNext Then BoundsHeight = Double.Parse(Its.Current.Value)

        ScreenBounds = New Parseur.GeoProjections.MyRectangleF(CentreX, CentreY, BoundsWidth, BoundsHeight)

        Its = It.Current.Select("Destination/IsVisible")
        If Its.MoveNext Then IsBackEncart = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Destination/Background")
        If Its.MoveNext Then Me.BackEncart.SetXMLAll(Its)

        Its = It.Current.Select("Origine/IsVisible")
        If Its.MoveNext Then IsBackOrigine = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Origine/Background")
        If Its.MoveNext Then Me.BackOrigine.SetXMLAll(Its)

        Its = It.Current.Select("Texte/IsTexte")
        If Its.MoveNext Then IsTexte = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Texte/TexteSimple")
        If Its.MoveNext Then mTexte.SetXMLAll(Its)

        Its = It.Current.Select("Texte/Position")
        ' Unlike the anchor, the text position name is matched case-sensitively.
        If Its.MoveNext Then [Enum].TryParse(Of MyTexte.TypePositionTexte)(Its.Current.Value, mPositionTexte)

        Its = It.Current.Select("Texte/Marge")
        If Its.MoveNext Then mMarge = MyXML.GetSizeFromXML(Its.Current.Value)

        Its = It.Current.Select("Texte/MacroTexte")
        If Its.MoveNext Then mTexte.MacroTexte = Its.Current.Value

        Its = It.Current.Select("Forme")
        ' Enum.Parse with ignoreCase accepts "ellipse" or "Rectangle" in any case and throws on
        ' any other name.
        If Its.MoveNext Then Forme = [Enum].Parse(GetType(TypeBackground), Its.Current.Value, True)
    End Sub

    ''' <summary>
    ''' Loads only the look of the inset: display flag, anchor, backgrounds, caption style and
    ''' shape. Label, centre, ratio and bounds stay as they are, so a style can be applied to an
    ''' inset already placed.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It As XPath.XPathNodeIterator)
        Dim Its As Xml.XPath.XPathNodeIterator
        Its = It.Current.Select("IsAffiche")
        If Its.MoveNext Then
            Boolean.TryParse(Its.Current.Value, mIsAffiche)
        End If

        Its = It.Current.Select("Ancre")
        If Its.MoveNext Then
            [Enum].TryParse(Of AncreEnum)(Its.Current.Value, True, mAncre)
        End If

        Its = It.Current.Select("Destination/IsVisible")
        If Its.MoveNext Then IsBackEncart = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Destination/Background")
        If Its.MoveNext Then Me.BackEncart.SetXMLAll(Its)

        Its = It.Current.Select("Origine/IsVisible")
        If Its.MoveNext Then IsBackOrigine = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Origine/Background")
        If Its.MoveNext Then Me.BackOrigine.SetXMLAll(Its)

        Its = It.Current.Select("Texte/IsTexte")
        If Its.MoveNext Then IsTexte = Boolean.Parse(Its.Current.Value)
        Its = It.Current.Select("Texte/TexteSimple")
        If Its.MoveNext Then mTexte.SetXMLAll(Its)

        Its = It.Current.Select("Texte/Position")
        If Its.MoveNext Then [Enum].TryParse(Of MyTexte.TypePositionTexte)(Its.Current.Value, mPositionTexte)

        Its = It.Current.Select("Texte/Marge")
        If Its.MoveNext Then mMarge = MyXML.GetSizeFromXML(Its.Current.Value)

        Its = It.Current.Select("Texte/MacroTexte")
        If Its.MoveNext Then mTexte.MacroTexte = Its.Current.Value


        Its = It.Current.Select("Forme")
        If Its.MoveNext Then Forme = [Enum].Parse(GetType(TypeBackground), Its.Current.Value, True)
    End Sub

    ''' <summary>
    ''' Builds the XML text that SetXML reads back. niveau is the tab depth of the Encart element,
    ''' and its children go one or two levels deeper.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim sb As New StringBuilder

        Dim s As String = ""
        For i = 1 To niveau
            s &= vbTab
        Next
        Dim t As String = s & vbTab
        ' The declaration goes first only when the inset is written as a standalone document
        ' rather than nested in a larger one.
        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            sb.Append(vbCrLf)
            sb.Append(vbCrLf)
        End If

        MyXML.SetBaliseOuvre(sb, niveau, "Encart")

        MyXML.SetBalise(sb, niveau + 1, "IsAffiche", mIsAffiche.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Ancre", Ancre.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Libelle", mLibelle.ToString)

        ' These four numbers are the inputs of GetScreenRectangleOrigine and DrawBefore. The
        ' centre is in real coordinates, and the ratio is the magnification factor.
        MyXML.SetBalise(sb, niveau + 1, "CentreX", Centre.X.ToString)
        MyXML.SetBalise(sb, niveau + 1, "CentreY", Centre.Y.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Rapport", mRapport.ToString)

        MyXML.SetBalise(sb, niveau + 1, "BoundsX", ScreenBounds.X.ToString)
        MyXML.SetBalise(sb, niveau + 1, "BoundsY", ScreenBounds.Y.ToString)
        MyXML.SetBalise(sb, niveau + 1, "BoundsWidth", ScreenBounds.Width.ToString)
        MyXML.SetBalise(sb, niveau + 1, "BoundsHeight", ScreenBounds.Height.ToString)

        ' Each background is written inside its own wrapper element, which matches the
        ' Destination/... and Origine/... paths SetXML selects.
        MyXML.SetBaliseOuvre(sb, niveau + 1, "Destination")
        MyXML.SetBalise(sb, niveau + 2, "IsVisible", IsBackEncart.ToString)
        sb.Append(BackEncart.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Destination")

        MyXML.SetBaliseOuvre(sb, niveau + 1, "Origine")
        MyXML.SetBalise(sb, niveau + 2, "IsVisible", IsBackOrigine.ToString)
        sb.Append(BackOrigine.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Origine")

        MyXML.SetBaliseOuvre(sb, niveau + 1, "Texte")
        MyXML.SetBalise(sb, niveau + 1, "IsTexte", IsTexte.ToString)
        sb.Append(mTexte.GetXML(False, niveau + 1, False))
        MyXML.SetBalise(sb, niveau + 1, "Position", mPositionTexte.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Marge", MyXML.GetXMLSize(mMarge))
        MyXML.SetBalise(sb, niveau + 1, "MacroTexte", MyXML.GetXMLString(mTexte.MacroTexte))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Texte")

        MyXML.SetBalise(sb, niveau + 1, "Forme", Forme.ToString)

        MyXML.SetBaliseFerme(sb, niveau, "Encart")

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Copies style only, the same set as SetXMLStyle minus display and anchor. Position, centre,
    ''' ratio and label of this inset are kept.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal Enc As MyEncart)
        IsBackEncart = Enc.IsBackEncart
        IsBackOrigine = Enc.IsBackOrigine
        Me.BackEncart.GetProprietesFrom(Enc.BackEncart)
        Me.BackOrigine.GetProprietesFrom(Enc.BackOrigine)
        mTexte.GetProprietesFromOpen(Enc.mTexte, False)
        mPositionTexte = Enc.mPositionTexte
        mMarge = Enc.mMarge
        Me.Forme = Enc.Forme
    End Sub

    ''' <summary>
    ''' Releases the clip region built by the parameterless SetClipRegion. A clone holds the same
    ''' Region object, so this disposes it for both.
    ''' </summary>
    Public Sub Clear()
        If Not RClip Is Nothing Then
            RClip.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Takes the anchor, the caption style and a cloned background from the dock group's legend.
    ''' Cloning keeps later edits of the group background from changing this inset.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
        mAncre = g.mAncre
        mTexte.GetProprietesFrom(g.mLeg.mT, False)
        BackEncart = g.mLeg.Back.Clone
    End Sub

    ''' <summary>
    ''' The old anchor is tested before being overwritten. Moving from a top or bottom edge to a
    ''' side divides the width by three, for example from 300 to 100 pixels. Moving from a side to
    ''' top or bottom divides the height by three instead.
    ''' </summary>
    Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage
        Select Case mAncre
            Case AncreEnum.Haut, AncreEnum.Bas
                If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                    ScreenBounds = New Parseur.GeoProjections.MyRectangleF(ScreenBounds.X, ScreenBounds.Y, ScreenBounds.Width / 3, ScreenBounds.Height)
                End If
            Case AncreEnum.Gauche, AncreEnum.Droite
                If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                    ScreenBounds = New Parseur.GeoProjections.MyRectangleF(ScreenBounds.X, ScreenBounds.Y, ScreenBounds.Width, ScreenBounds.Height / 3)
                End If
        End Select
        ' The dock manager must exist here. It recomputes positions after the anchor has changed.
        mAncre = A
        DockManager.RecalculAncrage()
    End Sub

    ''' <summary>
    ''' Name of this inset's layer in the map's bitmap list. Redraw removes the entry under this
    ''' name when the inset is hidden.
    ''' </summary>
    Public mCalque As String

    Public mManager As MyDockManager

    ''' <summary>
    ''' Parent map. Coordinate conversions, the clone source and the progress lock all go through
    ''' it, so it must be set before any drawing method runs.
    ''' </summary>
    Public oC As ICarte
    Public mAncre As AncreEnum
    Public mIsCadre As Boolean
    Private mCadreDispo As Rectangle
    ''' <summary>An inset is shown from its making: no window of the program sets it.</summary>
    Public mIsAffiche As Boolean = True

    Public mLibelle As String
    ''' <summary>
    ''' Real-world point shown at the middle of the inset. It is converted to screen coordinates
    ''' through the parent map.
    ''' </summary>
    Public Centre As Parseur.GeoProjections.MyTriPoint

    ''' <summary>
    ''' Magnification of the inset relative to the main map. A value of 2 shows the source area at
    ''' twice its size. It starts at 1 and is used as a divisor, so it must not be zero.
    ''' </summary>
    Public mRapport As Double
    ''' <summary>
    ''' Rectangle of the inset in screen pixels of the parent map. Clip, frames, caption placement
    ''' and the clone's drawing area all derive from it.
    ''' </summary>
    Public ScreenBounds As Parseur.GeoProjections.MyRectangleF

    ''' <summary>
    ''' Style of the inset's own frame. Its fill is painted under the map content and its border
    ''' over it.
    ''' </summary>
    Public BackEncart As New MyBackground

    ''' <summary>
    ''' Style of the frame drawn on the main map around the source area.
    ''' </summary>
    Public BackOrigine As New MyBackground

    Public mTexte As MyTexte
    Public mPositionTexte As MyTexte.TypePositionTexte
    Public mMarge As Size
    Public IsTexte As Boolean

    Public IsBackEncart As Boolean
    Public IsBackOrigine As Boolean
    Public Enum TypeBackground
        Rectangle
        Ellipse
    End Enum
    Public Forme As TypeBackground


    ''' <summary>
    ''' Screen-derived and runtime-only values are excluded from serialisation because each draw
    ''' recomputes them from the persisted settings.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public OrigineBounds As Parseur.GeoProjections.MyRectangleF
    <NonSerialized(), NonSerialisable()> _
    Public OrigineScreenBounds As Rectangle

    <NonSerialized(), NonSerialisable()> _
    Public RClip As Region

    ''' <summary>
    ''' Transformed copy of the parent map that renders the inset content. It exists only between
    ''' DrawBefore and DrawAfter.
    ''' </summary>
    <NonSerialized(), NonSerialisable()> _
    Public CsTransformed As ICarte
    <NonSerialized(), NonSerialisable()> _
    Private TranslateBack As PointF

    Private TempBounds As Parseur.GeoProjections.MyRectangleF

    Public Property IsAffiche() As Boolean Implements IDockable.IsAffiche
        Get
            Return mIsAffiche
        End Get
        Set(ByVal value As Boolean)
            mIsAffiche = value
        End Set
    End Property

    Public Property IsCadre() As Boolean Implements IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(ByVal value As Boolean)
            mIsCadre = value
        End Set
    End Property

    Public Property Carte() As ICarte Implements IDockable.Carte
        Get
            Return oC
        End Get
        Set(ByVal value As ICarte)
            oC = value
        End Set
    End Property

    Public Property CadreDispo() As Rectangle Implements IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As Rectangle)
            mCadreDispo = value
        End Set
    End Property

    Public Property DockManager() As MyDockManager Implements IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(ByVal value As MyDockManager)
            mManager = value
        End Set
    End Property

    Public Property Calque() As String Implements IDockable.Calque
        Get
            Return mCalque
        End Get
        Set(ByVal value As String)
            mCalque = value
        End Set
    End Property

    Public Property Ancre As AncreEnum Implements IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(ByVal value As AncreEnum)
            mAncre = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes the inset area to the dock manager as whole pixels taken from ScreenBounds.
    ''' </summary>
    Public Property Bounds As Rectangle Implements IDockable.Bounds
        Get
            Return ScreenBounds.ToRectangle
        End Get
        Set(ByVal value As Rectangle)
        End Set
    End Property

    Public Sub SetParentCarte(ByVal Cs As ICarte)
        oC = Cs
    End Sub

    ''' <summary>
    ''' Finds the source area on the main map. It is centred on Centre projected to screen and sized
    ''' as the inset divided by the ratio.
    ''' </summary>
    Public Function GetScreenRectangleOrigine() As Rectangle
        Dim cntr As PointF = oC.GetPTPBoxFromReelCoordonnees(Centre)
        ' With ScreenBounds 200 by 100, ratio 4 and the centre at screen point (500, 300), the
        ' result is x 475, y 287.5, width 50, height 25. These values are converted to whole
        ' pixels by the Rectangle constructor.
        Dim r As New Rectangle(cntr.X - (ScreenBounds.Width / 2) / mRapport, cntr.Y - (ScreenBounds.Height / 2) / mRapport, ScreenBounds.Width / mRapport, ScreenBounds.Height / mRapport)
        Return r
    End Function

    ''' <summary>
    ''' Paints the whole inset for every image tile of the map. It needs CsTransformed, so
    ''' DrawBefore must have run first. A hidden inset draws nothing.
    ''' </summary>
    Public Sub DrawCalque(ByVal g As Graphics)
        If Not mIsAffiche Then
            Exit Sub
        End If

        ' The progress lock stays on for the whole paint and is released at the end.
        oC.Picture.IsLockProgress = True

        OrigineScreenBounds = GetScreenRectangleOrigine()

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Interieur.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Interieur.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If
        End If
        ' Only the fill of the inset frame is drawn now. Its border waits until the map content is
        ' on top of the fill.
        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Interieur.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Interieur.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        Dim CR As Rectangle = ScreenBounds.ToRectangle
        ' The map's bitmap is split into numbered tiles. Only tiles that overlap the inset are
        ' drawn, each clipped to the inset shape.
        Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.GetWidth, oC.GetHeight)
        For i = 1 To NbImages
            Dim BoundsImageI As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.GetWidth, oC.GetHeight)
            If BoundsImageI.IntersectsWith(CR) Then
                Dim g_state_old As System.Drawing.Drawing2D.GraphicsState
                g_state_old = g.Save

                SetClipRegion(g)
                ' Tiles are numbered from 1 here, while DrawGROS takes a zero-based index, hence i
                ' - 1.
                CsTransformed.BmpListe.DrawGROS(g, i - 1, 0, 0)
                ' Restoring the saved state removes the clip before the next tile and before the
                ' border and caption are drawn.
                g.Restore(g_state_old)
            End If
        Next

        ' The border is drawn after the content so that clipped map edges never cover it.
        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Bord.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Bord.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If


        If IsTexte Then
            Dim old As Drawing2D.GraphicsState = g.Save()

            ' The measured size sets the caption offset. Half its height plus the margin keeps the
            ' text clear of the frame.
            Dim sz As SizeF = mTexte.GetSize(g)

            Select Case mPositionTexte
                Case MyTexte.TypePositionTexte.Bas
                    ' With Bottom 300, text height 20 and margin height 5, the caption is centred
                    ' at y 315 below the inset.
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Bottom + sz.Height / 2 + mMarge.Height)
                Case MyTexte.TypePositionTexte.Haut
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Top - sz.Height / 2 - mMarge.Height)
                Case MyTexte.TypePositionTexte.Gauche
                    ' For side captions the origin moves to the left of the frame and the text is
                    ' rotated to read upward. The height is used horizontally because the text is
                    ' turned a quarter turn.
                    g.TranslateTransform(ScreenBounds.X - sz.Height / 2 - mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(-90)
                    mTexte.Draw(g, 0, 0)

                Case MyTexte.TypePositionTexte.Droite
                    g.TranslateTransform(ScreenBounds.Right + sz.Height / 2 + mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(90)
                    mTexte.Draw(g, 0, 0)

                Case Else
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Centre.Y)
            End Select
            ' Restoring drops the translation and rotation so later drawing on g is not turned.
            g.Restore(old)
        End If

        oC.Picture.IsLockProgress = False
    End Sub

    Private Function GetCalqueObject() As Object
        Return Me
    End Function

    ''' <summary>
    ''' Registers the inset with the parent map's dock manager, together with its drawing callbacks,
    ''' when shown. When hidden it removes its layer instead. Without a parent map it does nothing.
    ''' </summary>
    Friend Sub Redraw()
        If oC Is Nothing Then Exit Sub

        Dim sCalque As String = Calque
        If IsAffiche Then

            oC.DockManager.Add(Me, AddressOf DrawCalque, AddressOf DrawBefore, AddressOf DrawAfter, AddressOf GetCalqueObject)
            oC.DockManager.Redraw(oC, Me)
        Else
            oC.BmpListe.Remove(sCalque)

        End If
    End Sub


    ''' <summary>
    ''' Builds the magnified map used by the drawing methods. Other callers may hold the parent
    ''' map's view, so the work is done on a clone.
    ''' </summary>
    Public Sub DrawBefore()
        oC.Picture.IsLockProgress = True
        CsTransformed = oC.Clone(False, False)
        CsTransformed.IsUndoRedoPossible = False
        CsTransformed.CadreDessin = ScreenBounds.ToRectangle

        Dim cntr As PointF = oC.GetPTPBoxFromReelCoordonnees(Centre)

        ' Moving the projected centre to the origin, scaling by the ratio, then moving to the
        ' inset centre maps Centre onto the middle of ScreenBounds. Swapping these steps would
        ' scale around the wrong point.
        CsTransformed.TranslateSansRedraw(-cntr.X, -cntr.Y)
        CsTransformed.ChangeRapportSansRedraw(mRapport, False, False)
        CsTransformed.TranslateSansRedraw(ScreenBounds.Centre.X, ScreenBounds.Centre.Y)
        CsTransformed.RectangleEncart = ScreenBounds
        CsTransformed.Picture = oC.Picture

        ' The clone's bitmap list is discarded and reattached to the clone, so rendering fills the
        ' clone's own bitmaps rather than those shared with the source map.
        CsTransformed.BmpListe.Dispose()
        CsTransformed.BmpListe.SetParent(CsTransformed)
        OrigineScreenBounds = GetScreenRectangleOrigine()
        Dim br As Parseur.GeoProjections.MyRectangleF = oC.GetReelBoundsFromPTPBox(OrigineScreenBounds)
        If TypeOf CsTransformed Is MyCartes Then CType(CsTransformed, MyCartes).GetTreeQuadIndex(oC)

        CsTransformed.ReDrawMovable(oC.GetWidth, oC.GetHeight, False, False)


        ' Layer order and visibility are copied from the parent map for every layer the clone also
        ' has. This makes the inset stack layers as the main map does.
        CsTransformed.BmpListe.OrderDraw.Clear()
        Dim nii As String
        For i = 0 To oC.BmpListe.OrderDraw.Count - 1
            nii = oC.BmpListe.OrderDraw(i)
            If CsTransformed.BmpListe.Contains(nii) Then
                CsTransformed.BmpListe.OrderDraw.Add(nii)
                CsTransformed.BmpListe(nii).IsVisible = oC.BmpListe(nii).IsVisible
            End If
        Next

        CsTransformed.RedrawBMPFinal()

        oC.Picture.IsLockProgress = False
    End Sub

    ''' <summary>
    ''' Ends a draw cycle started by DrawBefore. After this, CsTransformed must not be used until
    ''' DrawBefore runs again.
    ''' </summary>
    Public Sub DrawAfter()
        CsTransformed.Dispose()
    End Sub

    ''' <summary>
    ''' Same painting as DrawCalque, limited to the single tile nImages, which is numbered from 1.
    ''' It also relies on CsTransformed from DrawBefore, and it draws even when the inset is hidden.
    ''' </summary>
    Public Sub Draw_(ByVal g As Graphics, ByVal nImages As Integer)
        oC.Picture.IsLockProgress = True

        OrigineScreenBounds = GetScreenRectangleOrigine()

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Interieur.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Interieur.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If

        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Interieur.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Interieur.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If



        Dim BoundsImageI As Rectangle = MyBMPCalques.GetBoundsImage(nImages, oC.GetWidth, oC.GetHeight)
        Dim CR As Rectangle = ScreenBounds.ToRectangle
        If BoundsImageI.IntersectsWith(CR) Then
            Dim g_state_old As System.Drawing.Drawing2D.GraphicsState
            g_state_old = g.Save

            SetClipRegion(g)
            CsTransformed.BmpListe.DrawGROS(g, nImages - 1, 0, 0)
            g.Restore(g_state_old)
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Bord.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Bord.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        If IsTexte Then
            Dim old As Drawing2D.GraphicsState = g.Save()

            Dim sz As SizeF = mTexte.GetSize(g)

            Select Case mPositionTexte
                Case MyTexte.TypePositionTexte.Bas
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Bottom + sz.Height / 2 + mMarge.Height)
                Case MyTexte.TypePositionTexte.Haut
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Top - sz.Height / 2 - mMarge.Height)
                Case MyTexte.TypePositionTexte.Gauche
                    g.TranslateTransform(ScreenBounds.X - sz.Height / 2 - mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(-90)
                    mTexte.Draw(g, 0, 0)

                Case MyTexte.TypePositionTexte.Droite
                    g.TranslateTransform(ScreenBounds.Right + sz.Height / 2 + mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(90)
                    mTexte.Draw(g, 0, 0)

                Case Else
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Centre.Y)
            End Select
            g.Restore(old)
        End If
        oC.Picture.IsLockProgress = False

    End Sub


    ''' <summary>
    ''' Paints only the two frames, without map content or caption. It needs no clone and leaves the
    ''' smoothing mode of g as it is.
    ''' </summary>
    Public Sub DrawContour(ByVal g As Graphics)
        OrigineScreenBounds = GetScreenRectangleOrigine()

        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Interieur.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Interieur.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Interieur.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Interieur.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Bord.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Bord.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores a rectangular region of the inset in RClip. Clear is what disposes it.
    ''' </summary>
    Public Sub SetClipRegion()
        RClip = New Region(ScreenBounds.ToRectangle)
    End Sub

    ''' <summary>
    ''' Clips g to the inset shape, either the ellipse inscribed in ScreenBounds or the rectangle
    ''' itself, replacing any earlier clip. Callers save and restore the graphics state around it.
    ''' </summary>
    Public Sub SetClipRegion(ByRef g As Graphics)
        ' An exception raised while clipping is ignored, and g keeps whatever clip it had before.
        Try
            If Forme = TypeBackground.Ellipse Then
                Dim r As New Region
                Dim Rp As New Drawing2D.GraphicsPath
                Rp.AddEllipse(ScreenBounds.ToRectangle)
                r.MakeEmpty()
                r.Union(Rp)
                g.SetClip(r, Drawing2D.CombineMode.Replace)
                Rp.Dispose()
                r.Dispose()
            Else
                g.SetClip(ScreenBounds.ToRectangle, Drawing2D.CombineMode.Replace)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function Rapport() As Double
        Return mRapport
    End Function

#Region "ICloneable Members"

    ''' <summary>
    ''' Deep-copies the settings: centre, bounds, backgrounds and text are cloned so edits do not
    ''' leak between copies. The parent map and the clip region are shared. The dock manager, the
    ''' available frame and the clone map are not copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim a As New MyEncart
        a.mAncre = mAncre
        a.IsCadre = mIsCadre
        a.Calque = Calque
        a.mIsAffiche = mIsAffiche
        a.Centre = Centre.Clone
        a.mRapport = mRapport
        a.ScreenBounds = ScreenBounds.Clone
        a.IsBackEncart = IsBackEncart
        a.IsBackOrigine = IsBackOrigine
        a.BackEncart = BackEncart.Clone
        a.BackOrigine = BackOrigine.Clone
        a.mTexte = mTexte.Clone
        a.IsTexte = IsTexte
        a.mPositionTexte = mPositionTexte
        a.mMarge = mMarge
        a.mLibelle = mLibelle
        a.Forme = Forme
        a.oC = oC
        a.RClip = RClip

        Return a
    End Function

#End Region

    ''' <summary>
    ''' A new inset shows the map at its own scale around the origin, with the default text.
    ''' </summary>
    Public Sub New()
        Centre = New Parseur.GeoProjections.MyTriPoint(0, 0)
        ScreenBounds = New Parseur.GeoProjections.MyRectangleF(0, 0, 0, 0)
        mRapport = 1
        mTexte = New MyTexte
    End Sub

#Region "Sérialisation"
    ''' <summary>
    ''' Runs the default constructor first so the centre, bounds, ratio and text exist before
    ''' MySerialiseur fills the stored values.
    ''' </summary>
    Protected Sub New( _
      ByVal info As System.Runtime.Serialization.SerializationInfo, _
      ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
    Public Sub GetObjectData( _
      ByVal info As System.Runtime.Serialization.SerializationInfo, _
      ByVal context As System.Runtime.Serialization.StreamingContext) _
      Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
#End Region

End Class
End Namespace
