' Draws a map inset: a rectangular or elliptical panel at ScreenBounds that shows the map around
' the real-world point Centre at the ratio mRapport, with an optional frame around that source
' area on the main map and an optional caption. DrawBefore clones the parent map oC into
' CsTransformed, shifts and rescales the clone so the source area lands in the panel, and renders
' its layers. DrawCalque or Draw_ then paint the frames, the clone's tiles clipped to the panel
' shape, and the text, and DrawAfter disposes the clone. DrawCalque and Draw_ read CsTransformed,
' which only DrawBefore assigns, so DrawBefore has to run before them. Redraw registers these
' callbacks with the parent's dock manager, while SetXML/GetXML, Clone and the ISerializable
' members persist or copy the settings.
Imports System.Xml.XPath
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers

Namespace Couches.Duplication
''' <summary>
''' Serialization goes through ISerializable: GetObjectData and the protected constructor pass the
''' whole object to MySerialiseur instead of relying on default field-by-field handling.
''' </summary>
<Serializable()>
Public Class MyEncart
    Implements ICloneable
    Implements Runtime.Serialization.ISerializable
    Implements IDockable


    Public mCalque As String
    ''' <summary>
    ''' Backing field of DockManager; SetAncrage calls RecalculAncrage on it, so it must be assigned
    ''' before the anchor is changed through that method.
    ''' </summary>
    Public mManager As MyDockManager
    ''' <summary>
    ''' Parent map. Every drawing method and GetScreenRectangleOrigine dereference it, and Redraw
    ''' exits early while it is Nothing.
    ''' </summary>
    Public oC As ICarte
    Public mAncre As AncreEnum
    Public mIsCadre As Boolean

    Dim mCadreDispo As Rectangle

    Public mIsAffiche As Boolean
    Public mLibelle As String
    ''' <summary>
    ''' Centre of the source area in real map coordinates. It is converted to screen pixels on every
    ''' draw, so the source frame follows pans and zooms of the parent map.
    ''' </summary>
    Public Centre As SELRAZO.Parseur.GeoProjections.MyTriPoint
    ''' <summary>
    ''' Scale between panel and source area: the source rectangle is ScreenBounds divided by this
    ''' value, so 2 shows a source half the panel's size, magnified twice. It is a divisor in
    ''' GetScreenRectangleOrigine, so zero cannot be used.
    ''' </summary>
    Public mRapport As Double
    ''' <summary>
    ''' Panel rectangle in screen pixels; it also serves as the clip shape and as the drawing frame
    ''' of the cloned map.
    ''' </summary>
    Public ScreenBounds As SELRAZO.Parseur.GeoProjections.MyRectangleF

    ''' <summary>
    ''' The fill of BackEncart is painted under the map tiles and its border over them; BackOrigine
    ''' frames the source area on the main map.
    ''' </summary>
    Public BackEncart As Utilities.Dessin.MyPathBackground
    Public BackOrigine As Utilities.Dessin.MyPathBackground
    Public mTexte As Utilities.Dessin.MyTexteSimple
    ''' <summary>
    ''' mPositionTexte picks the caption side. mMarge.Height is the gap used above or below the
    ''' panel, and mMarge.Width the gap used left or right of it.
    ''' </summary>
    Public mPositionTexte As Utilities.Dessin.MyTexte.TypePositionTexte
    Public mMarge As Size

    Public IsTexte As Boolean
    Public IsBackEncart As Boolean
    Public IsBackOrigine As Boolean
    ''' <summary>
    ''' Forme sets the shape of both frames and of the clip applied to the tiles.
    ''' </summary>
    Public Forme As TypeBackground
    Enum TypeBackground
        Rectangle
        Ellipse
    End Enum

    ''' <summary>
    ''' These fields are runtime drawing state and are excluded from serialization.
    ''' OrigineScreenBounds is recomputed on each draw, and CsTransformed is rebuilt by DrawBefore.
    ''' </summary>
    <NonSerialized()>
    <NonSerialisable()>
    Public OrigineBounds As Parseur.GeoProjections.MyRectangleF

    <NonSerialized()>
    <NonSerialisable()>
    Public OrigineScreenBounds As Rectangle

    <NonSerialized()>
    <NonSerialisable()>
    Public RClip As Region

    <NonSerialized()>
    <NonSerialisable()>
    Public CsTransformed As ICarte

    <NonSerialized()>
    <NonSerialisable()>
    Dim TranslateBack As PointF

    Dim TempBounds As Parseur.GeoProjections.MyRectangleF

    ''' <summary>
    ''' Each element is optional, and a missing one keeps the field's current value. Centre and
    ''' ScreenBounds, however, are always rebuilt. Boolean.TryParse resets a bad value to False,
    ''' while Double.Parse and Boolean.Parse throw on malformed text. BackEncart and mTexte must
    ''' already exist, since their own SetXML is called.
    ''' </summary>
    Public Sub SetXML(It As XPathNodeIterator)
        Dim ItBis As XPathNodeIterator
        ItBis = It.Current.Select("IsAffiche") : If ItBis.MoveNext Then Boolean.TryParse(ItBis.Current.Value, mIsAffiche)
        ' Enum.TryParse ignores case here; on failure it leaves the enum's zero value in mAncre.
        ItBis = It.Current.Select("Ancre") : If ItBis.MoveNext Then [Enum].TryParse(ItBis.Current.Value, True, mAncre)
        ItBis = It.Current.Select("Libelle") : If ItBis.MoveNext Then mLibelle = ItBis.Current.Value

        Dim w As Double
        Dim h As Double
        Dim cx As Double
        Dim cy As Double

        ItBis = It.Current.Select("CentreX") : If ItBis.MoveNext Then cx = Double.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("CentreY") : If ItBis.MoveNext Then cy = Double.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Rapport") : If ItBis.MoveNext Then mRapport = Double.Parse(ItBis.Current.Value)
        ' Centre is replaced even when CentreX/CentreY are absent; a missing coordinate stays 0.
        Centre = New SELRAZO.Parseur.GeoProjections.MyTriPoint(cx, cy)

        ' cx and cy are reused to hold the panel origin.
        ItBis = It.Current.Select("BoundsX") : If ItBis.MoveNext Then cx = Double.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("BoundsY") : If ItBis.MoveNext Then cy = Double.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("BoundsWidth") : If ItBis.MoveNext Then w = Double.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("BoundsHeight") : If ItBis.MoveNext Then h = Double.Parse(ItBis.Current.Value)
        ScreenBounds = New SELRAZO.Parseur.GeoProjections.MyRectangleF(cx, cy, w, h)

        ItBis = It.Current.Select("Destination/IsVisible") : If ItBis.MoveNext Then IsBackEncart = Boolean.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Destination/Background") : If ItBis.MoveNext Then BackEncart.SetXML(ItBis)

        ItBis = It.Current.Select("Origine/IsVisible") : If ItBis.MoveNext Then IsBackOrigine = Boolean.Parse(ItBis.Current.Value)

        ItBis = It.Current.Select("Texte/IsTexte") : If ItBis.MoveNext Then IsTexte = Boolean.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Texte/TexteSimple") : If ItBis.MoveNext Then mTexte.SetXML(ItBis)
        ItBis = It.Current.Select("Texte/Position") : If ItBis.MoveNext Then [Enum].TryParse(ItBis.Current.Value, mPositionTexte)
        ItBis = It.Current.Select("Texte/Marge") : If ItBis.MoveNext Then mMarge = Config.MyXML.GetSizeFromXML(ItBis.Current.Value)
        ItBis = It.Current.Select("Texte/MacroTexte") : If ItBis.MoveNext Then mTexte.MacroTexte = ItBis.Current.Value

        ' Unlike the TryParse calls above, Enum.Parse throws when the name is not Rectangle or
        ' Ellipse (case ignored).
        ItBis = It.Current.Select("Forme") : If ItBis.MoveNext Then Forme = [Enum].Parse(GetType(TypeBackground), ItBis.Current.Value, True)
    End Sub

    ''' <summary>
    ''' Reads appearance only: Libelle, Centre, Rapport and ScreenBounds are left as they are.
    ''' Unlike SetXML, it also loads the Origine/Background style.
    ''' </summary>
    Public Sub SetXMLStyle(It As XPathNodeIterator)
        Dim ItBis As XPathNodeIterator
        ItBis = It.Current.Select("IsAffiche") : If ItBis.MoveNext Then Boolean.TryParse(ItBis.Current.Value, mIsAffiche)
        ItBis = It.Current.Select("Ancre") : If ItBis.MoveNext Then [Enum].TryParse(ItBis.Current.Value, True, mAncre)

        ItBis = It.Current.Select("Destination/IsVisible") : If ItBis.MoveNext Then IsBackEncart = Boolean.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Destination/Background") : If ItBis.MoveNext Then BackEncart.SetXML(ItBis)

        ItBis = It.Current.Select("Origine/IsVisible") : If ItBis.MoveNext Then IsBackOrigine = Boolean.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Origine/Background") : If ItBis.MoveNext Then BackOrigine.SetXML(ItBis)

        ItBis = It.Current.Select("Texte/IsTexte") : If ItBis.MoveNext Then IsTexte = Boolean.Parse(ItBis.Current.Value)
        ItBis = It.Current.Select("Texte/TexteSimple") : If ItBis.MoveNext Then mTexte.SetXML(ItBis)
        ItBis = It.Current.Select("Texte/Position") : If ItBis.MoveNext Then [Enum].TryParse(ItBis.Current.Value, mPositionTexte)
        ItBis = It.Current.Select("Texte/Marge") : If ItBis.MoveNext Then mMarge = Config.MyXML.GetSizeFromXML(ItBis.Current.Value)
        ItBis = It.Current.Select("Texte/MacroTexte") : If ItBis.MoveNext Then mTexte.MacroTexte = ItBis.Current.Value

        ItBis = It.Current.Select("Forme") : If ItBis.MoveNext Then Forme = [Enum].Parse(GetType(TypeBackground), ItBis.Current.Value, True)
    End Sub

    ''' <summary>
    ''' IsHeader prepends the XML declaration, and niveau sets the indent depth. Element names match
    ''' the paths read by SetXML and SetXMLStyle, so the output can be read back.
    ''' </summary>
    Public Function GetXML(IsHeader As Boolean, niveau As Integer) As String
        Dim classe As New Text.StringBuilder
        Dim br As String = ""
        For i = 1 To niveau
            br += vbTab
        Next
        Dim Br2 As String = br & vbTab
        If IsHeader Then
            classe.Append("<?xml version='1.0' encoding='UTF-8'?>")
            classe.Append(vbNewLine)
            classe.Append(vbNewLine)
        End If

        Config.MyXML.SetBaliseOuvre(classe, niveau, "Encart")

        Config.MyXML.SetBalise(classe, niveau + 1, "IsAffiche", mIsAffiche.ToString)

        Config.MyXML.SetBalise(classe, niveau + 1, "Ancre", Ancre.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "Libelle", mLibelle.ToString)

        ' Numbers are written with ToString in the current culture, and SetXML reads them with
        ' Double.Parse, which uses the current culture too. A file therefore reads back correctly
        ' under the same culture settings.
        Config.MyXML.SetBalise(classe, niveau + 1, "CentreX", Centre.X.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "CentreY", Centre.Y.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "Rapport", mRapport.ToString)


        Config.MyXML.SetBalise(classe, niveau + 1, "BoundsX", ScreenBounds.X.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "BoundsY", ScreenBounds.Y.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "BoundsWidth", ScreenBounds.Width.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "BoundsHeight", ScreenBounds.Height.ToString)

        Config.MyXML.SetBaliseOuvre(classe, niveau + 1, "Destination")
        Config.MyXML.SetBalise(classe, niveau + 2, "IsVisible", IsBackEncart.ToString)
        ' Nested backgrounds are written one level deeper, inside their Destination or Origine
        ' element.
        classe.Append(BackEncart.GetXML(False, niveau + 2))
        Config.MyXML.SetBaliseFerme(classe, niveau + 1, "Destination")

        Config.MyXML.SetBaliseOuvre(classe, niveau + 1, "Origine")
        Config.MyXML.SetBalise(classe, niveau + 2, "IsVisible", IsBackOrigine.ToString)
        classe.Append(BackOrigine.GetXML(False, niveau + 2))
        Config.MyXML.SetBaliseFerme(classe, niveau + 1, "Origine")

        Config.MyXML.SetBaliseOuvre(classe, niveau + 1, "Texte")
        Config.MyXML.SetBalise(classe, niveau + 1, "IsTexte", IsTexte.ToString)
        classe.Append(mTexte.GetXML(False, niveau + 1, False))
        Config.MyXML.SetBalise(classe, niveau + 1, "Position", mPositionTexte.ToString)
        Config.MyXML.SetBalise(classe, niveau + 1, "Marge", Config.MyXML.GetXMLSize(mMarge))
        Config.MyXML.SetBalise(classe, niveau + 1, "MacroTexte", Config.MyXML.GetXMLString(mTexte.MacroTexte))
        Config.MyXML.SetBaliseFerme(classe, niveau + 1, "Texte")

        Config.MyXML.SetBalise(classe, niveau + 1, "Forme", Forme.ToString)

        Config.MyXML.SetBaliseFerme(classe, niveau, "Encart")

        Return classe.ToString

    End Function

    ''' <summary>
    ''' Copies appearance only. Centre, mRapport, ScreenBounds, mAncre, mIsAffiche, IsTexte and
    ''' mLibelle keep their own values.
    ''' </summary>
    Public Sub GetProprietesFrom(Enc As MyEncart)
        IsBackEncart = Enc.IsBackEncart
        IsBackOrigine = Enc.IsBackOrigine
        BackEncart.GetProprietesFrom(Enc.BackEncart)
        BackOrigine.GetProprietesFrom(Enc.BackOrigine)
        mTexte.GetProprietesFromOpen(Enc.mTexte)
        mPositionTexte = Enc.mPositionTexte
        mMarge = Enc.mMarge
        Forme = Enc.Forme
    End Sub

    ''' <summary>
    ''' Only RClip is released. Clone hands the same Region object to the copy, so calling Clear on
    ''' either one disposes it for both.
    ''' </summary>
    Public Sub Clear()
        If RClip IsNot Nothing Then RClip.Dispose()
    End Sub

#Region "Dockable"

    ''' <summary>
    ''' Takes the group's anchor, its legend text style and a clone of its legend background, so
    ''' later edits to this panel's background do not touch the group's object.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
        mAncre = g.mAncre
        mTexte.GetProprietesFrom(g.mLeg.mT)
        BackEncart = g.mLeg.mBack.Clone
    End Sub

    ''' <summary>
    ''' When the panel moves between a horizontal edge (Haut/Bas) and a vertical one
    ''' (Gauche/Droite), the long side is cut to a third. For example, a 900x150 panel anchored at
    ''' Haut and set to Gauche becomes 300x150. Moving between Haut and Bas, or between Gauche and
    ''' Droite, keeps the size.
    ''' </summary>
    Public Sub SetAncrage(A As AncreEnum) Implements IDockable.SetAncrage
        Select Case mAncre
            Case AncreEnum.Haut, AncreEnum.Bas
                Select Case A
                    Case AncreEnum.Bas, AncreEnum.Haut
                    Case Else
                        ScreenBounds = New Parseur.GeoProjections.MyRectangleF(ScreenBounds.X, ScreenBounds.Y, ScreenBounds.Width / 3, ScreenBounds.Height)
                End Select
            Case AncreEnum.Gauche, AncreEnum.Droite
                Select Case A
                    Case AncreEnum.Gauche, AncreEnum.Droite
                    Case Else
                        ScreenBounds = New Parseur.GeoProjections.MyRectangleF(ScreenBounds.X, ScreenBounds.Y, ScreenBounds.Width, ScreenBounds.Height / 3)
                End Select
        End Select
        mAncre = A
        ' Runs after mAncre is updated so that the layout is recomputed with the new anchor.
        DockManager.RecalculAncrage()
    End Sub


    Public Property IsAffiche As Boolean Implements IDockable.IsAffiche
        Get
            Return mIsAffiche
        End Get
        Set(value As Boolean)
            mIsAffiche = value
        End Set
    End Property

    Public Property IsCadre As Boolean Implements IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(value As Boolean)
            mIsCadre = value
        End Set
    End Property

    Public Property Carte As ICarte Implements IDockable.Carte
        Get
            Return oC
        End Get
        Set(value As ICarte)
            oC = value
        End Set
    End Property

    Public Property CadreDispo As Rectangle Implements IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(value As Rectangle)
            mCadreDispo = value
        End Set
    End Property

    Public Property DockManager As MyDockManager Implements IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(value As MyDockManager)
            mManager = value
        End Set
    End Property

    Public Property Calque As String Implements IDockable.Calque
        Get
            Return mCalque
        End Get
        Set(value As String)
            mCalque = value
        End Set
    End Property

    Public Property Ancre As AncreEnum Implements IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(value As AncreEnum)
            mAncre = value
        End Set
    End Property

    Public Property Bounds As Rectangle Implements IDockable.Bounds
        Get
            ' The dock manager sees ScreenBounds as an integer Rectangle.
            Return ScreenBounds.ToRectangle
        End Get
        Set(value As Rectangle)
        End Set
    End Property

    Public Sub SetParentCarte(Cs As ICarte)
        oC = Cs
    End Sub

    ''' <summary>
    ''' Centres a rectangle of ScreenBounds/mRapport on the screen position of Centre. For example,
    ''' a 300x200 panel, mRapport 2 and Centre at (500,400) give (425,350,150,100); values are
    ''' converted to whole pixels.
    ''' </summary>
    Public Function GetScreenRectangleOrigine() As Rectangle
        Dim CentreScreen As PointF

        CentreScreen = oC.GetPTPBoxFromReelCoordonnees(Centre)
        Dim PtG As New Rectangle(CentreScreen.X - ScreenBounds.Width / 2 / mRapport, CentreScreen.Y - ScreenBounds.Height / 2 / mRapport, ScreenBounds.Width / mRapport, ScreenBounds.Height / mRapport)
        Return PtG
    End Function

    ''' <summary>
    ''' Layer order: source frame, panel fill, map tiles clipped to the panel shape, panel border,
    ''' caption. Nothing is drawn while mIsAffiche is False.
    ''' </summary>
    Public Sub DrawCalque(g As Graphics)
        If Not mIsAffiche Then Exit Sub
        ' The shared Picture's progress lock is held for the whole draw and released at the end.
        oC.Picture.IsLockProgress = True

        ' Recomputed on every draw because the parent map's view may have changed since the last
        ' one.
        OrigineScreenBounds = GetScreenRectangleOrigine()
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Back.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Back.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Back.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Back.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If
        Dim NImages As Integer

        Dim BoundsScreenEncart As Rectangle = ScreenBounds.ToRectangle
        Dim BoundsScreenImage As Rectangle

        ' The parent picture is split into tiles; only tiles that overlap the panel are copied
        ' from the clone.
        NImages = MyBMPCalques.GetNbImages(oC.GetWidth, oC.GetHeight)

        For i = 1 To NImages
            BoundsScreenImage = MyBMPCalques.GetBoundsImage(i, oC.GetWidth, oC.GetHeight)
            If BoundsScreenImage.IntersectsWith(BoundsScreenEncart) Then
                Dim State = g.Save
                ' The clip is set per tile inside a saved state, and the restore keeps the clip
                ' from cutting off the border and caption drawn later.
                SetClipRegion(g)
                ' Tiles are counted from 1 for GetBoundsImage but from 0 for DrawGROS, hence i -
                ' 1.
                CsTransformed.BmpListe.DrawGROS(g, i - 1, 0, 0)
                g.Restore(State)
            End If
        Next

        ' The border comes after the tiles so it lies on top of the map image.
        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Bord.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Bord.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        If IsTexte Then
            Dim State = g.Save
            Dim TailleTexte As SizeF
            TailleTexte = mTexte.GetSize(g)

            Select Case mPositionTexte
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Bas
                    ' The caption is centred on the point given. For example, Bottom 300, text
                    ' height 20 and margin 5 place its centre at y = 315, leaving a 5-pixel gap
                    ' below the panel.
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Bottom + TailleTexte.Height / 2 + mMarge.Height)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Haut
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Top - TailleTexte.Height / 2 - mMarge.Height)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Gauche
                    ' Translating first makes the rotation pivot on the caption's anchor point,
                    ' left of the panel at mid-height. After -90° the text reads bottom to top and
                    ' is drawn at the new origin (0,0).
                    g.TranslateTransform(ScreenBounds.X - TailleTexte.Height / 2 - mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(-90)
                    mTexte.Draw(g, 0, 0)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Droit
                    g.TranslateTransform(ScreenBounds.Right + TailleTexte.Height / 2 + mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(90)
                    mTexte.Draw(g, 0, 0)
                Case Else
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Centre.Y)
            End Select
            ' Restoring undoes the translate and rotate so later drawing on g is unaffected.
            g.Restore(State)
        End If
        oC.Picture.IsLockProgress = False
    End Sub

    Private Function GetCalqueObject() As Object
        Return Me
    End Function

    ''' <summary>
    ''' When shown, the panel registers its draw, before, after and object callbacks with the
    ''' parent's dock manager, then asks for a redraw. When hidden, its layer is removed from the
    ''' parent's bitmap list under the name held in Calque.
    ''' </summary>
    Friend Sub Redraw()
        If oC Is Nothing Then Exit Sub
        Dim Cl As String = Calque

        If IsAffiche Then
            oC.DockManager.Add(Me, AddressOf DrawCalque, AddressOf DrawBefore, AddressOf DrawAfter, AddressOf GetCalqueObject)
            oC.DockManager.Redraw(oC, Me)
        Else
            oC.BmpListe.Remove(Cl)
        End If
    End Sub

    Public Sub DrawBefore()
        oC.Picture.IsLockProgress = True


        ' The clone renders the panel content; undo/redo is turned off on it, and its drawing
        ' frame becomes the panel rectangle.
        CsTransformed = oC.Clone
        CsTransformed.IsUndoRedoPossible = False
        CsTransformed.CadreDessin = ScreenBounds.ToRectangle


        Dim CentreScreen As PointF
        CentreScreen = oC.GetPTPBoxFromReelCoordonnees(Centre)

        ' The order matters: the first translation moves Centre's screen point to the origin, the
        ' ratio is applied there, and the second translation moves it to the panel centre.
        CsTransformed.TranslateSansRedraw(-CentreScreen.X, -CentreScreen.Y)
        CsTransformed.ChangeRapportSansRedraw(mRapport, False, False)
        CsTransformed.TranslateSansRedraw(ScreenBounds.Centre.X, ScreenBounds.Centre.Y)

        CsTransformed.RectangleEncart = ScreenBounds
        ' The clone shares the parent's Picture, so the progress lock set above also covers its
        ' rendering.
        CsTransformed.Picture = oC.Picture

        ' The clone's bitmap list is disposed and re-parented to the clone, so its layers are
        ' redrawn for the clone rather than reused from the parent.
        CsTransformed.BmpListe.Dispose()
        CsTransformed.BmpListe.SetParent(CsTransformed)

        OrigineScreenBounds = GetScreenRectangleOrigine()

        Dim b As Parseur.GeoProjections.MyRectangleF

        ' The spatial index is rebuilt over the real-world bounds of the source rectangle on the
        ' main map.
        b = oC.GetReelBoundsFromPTPBox(OrigineScreenBounds)
        CsTransformed.ReBuildSpatialIndex(CsTransformed, b)
        CsTransformed.ReDrawMovable(oC.GetWidth, oC.GetHeight, False, False)

        ' The draw order is rebuilt in the parent's sequence, keeping only layers the clone holds
        ' and copying each one's visibility, so the panel stacks and hides layers like the main
        ' map.
        CsTransformed.BmpListe.OrderDraw.Clear()


        Dim s As String
        For i = 0 To oC.BmpListe.OrderDraw.Count - 1
            s = oC.BmpListe.OrderDraw(i)
            If CsTransformed.BmpListe.Contains(s) Then
                CsTransformed.BmpListe.OrderDraw.Add(s)
                CsTransformed.BmpListe.Item(s).IsVisible = oC.BmpListe.Item(s).IsVisible
            End If
        Next

        CsTransformed.RedrawBMPFinal()
        oC.Picture.IsLockProgress = False
    End Sub

    ''' <summary>
    ''' Releases the clone made by DrawBefore; CsTransformed must not be drawn again until
    ''' DrawBefore runs once more.
    ''' </summary>
    Public Sub DrawAfter()
        CsTransformed.Dispose()
    End Sub


    ''' <summary>
    ''' Same layering as DrawCalque, but only for tile number nImages, counted from 1.
    ''' </summary>
    Public Sub Draw_(ByVal g As Graphics, ByVal nImages As Integer)
        oC.Picture.IsLockProgress = True

        OrigineScreenBounds = GetScreenRectangleOrigine()
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias


        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Back.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Back.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Back.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Back.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        Dim BoundsScreenImage As Rectangle
        Dim BoundsScreenEncart As Rectangle

        BoundsScreenImage = MyBMPCalques.GetBoundsImage(nImages, oC.GetWidth, oC.GetHeight)

        BoundsScreenEncart = ScreenBounds.ToRectangle

        If BoundsScreenImage.IntersectsWith(BoundsScreenEncart) Then
            Dim State = g.Save
            SetClipRegion(g)
            CsTransformed.BmpListe.DrawGROS(g, nImages - 1, 0, 0)
            g.Restore(State)

        End If


        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Bord.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Bord.DrawRectangle(g, ScreenBounds.ToRectangle)
            End If
        End If

        If IsTexte Then
            Dim State = g.Save
            Dim TailleTexte As SizeF
            TailleTexte = mTexte.GetSize(g)

            Select Case mPositionTexte
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Bas
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Bottom + TailleTexte.Height / 2 + mMarge.Height)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Haut
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Top - TailleTexte.Height / 2 - mMarge.Height)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Gauche
                    g.TranslateTransform(ScreenBounds.X - TailleTexte.Height / 2 - mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(-90)
                    mTexte.Draw(g, 0, 0)
                Case Utilities.Dessin.MyTexte.TypePositionTexte.Droit
                    g.TranslateTransform(ScreenBounds.Right + TailleTexte.Height / 2 + mMarge.Width, ScreenBounds.Centre.Y)
                    g.RotateTransform(90)
                    mTexte.Draw(g, 0, 0)
                Case Else
                    mTexte.Draw(g, ScreenBounds.Centre.X, ScreenBounds.Centre.Y)
            End Select
            g.Restore(State)
        End If
        oC.Picture.IsLockProgress = False
    End Sub

    ''' <summary>
    ''' Draws the two frames only, with no map content or caption, so it does not need
    ''' CsTransformed.
    ''' </summary>
    Public Sub DrawContour(g As Graphics)
        OrigineScreenBounds = GetScreenRectangleOrigine()

        If IsBackOrigine Then
            If Forme = TypeBackground.Ellipse Then
                BackOrigine.Back.DrawDisque(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawDisque(g, OrigineScreenBounds)
            Else
                BackOrigine.Back.DrawRectangle(g, OrigineScreenBounds)
                BackOrigine.Bord.DrawRectangle(g, OrigineScreenBounds)
            End If
        End If

        If IsBackEncart Then
            If Forme = TypeBackground.Ellipse Then
                BackEncart.Back.DrawDisque(g, ScreenBounds.ToRectangle)
            Else
                BackEncart.Back.DrawRectangle(g, ScreenBounds.ToRectangle)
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
    ''' Stores a rectangular Region of the panel in RClip; Clear disposes it.
    ''' </summary>
    Public Sub SetClipRegion()
        RClip = New Region(Me.ScreenBounds.ToRectangle)
    End Sub

    ''' <summary>
    ''' Clips g to the panel shape, replacing any earlier clip.
    ''' </summary>
    Public Sub SetClipRegion(ByRef g As Graphics)
        Try
            If Forme = TypeBackground.Ellipse Then
                Dim Ra As New Region
                Dim p As New Drawing2D.GraphicsPath
                p.AddEllipse(Me.ScreenBounds.ToRectangle)
                ' A new Region covers everything, so it is emptied first; after the union, the
                ' region equals the ellipse alone.
                Ra.MakeEmpty()
                Ra.Union(p)
                g.SetClip(Ra, Drawing2D.CombineMode.Replace)
                ' SetClip keeps its own clip, so the path and region can be disposed right away.
                p.Dispose()
                Ra.Dispose()
            Else
                g.SetClip(Me.ScreenBounds.ToRectangle, Drawing2D.CombineMode.Replace)
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

    Private Function Rapport() As Double
        Return mRapport
    End Function

    ''' <summary>
    ''' Copies settings, frames and caption through their own Clone methods. The parent map oC and
    ''' RClip are shared with the copy, not duplicated. mManager, mCadreDispo and CsTransformed are
    ''' not copied.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim Encart As New MyEncart

        Encart.mAncre = mAncre
        Encart.IsCadre = mIsCadre
        Encart.Calque = Calque

        Encart.mIsAffiche = mIsAffiche
        Encart.Centre = Centre.Clone
        Encart.mRapport = mRapport
        Encart.ScreenBounds = ScreenBounds.Clone

        Encart.IsBackEncart = IsBackEncart
        Encart.IsBackOrigine = IsBackOrigine
        Encart.BackEncart = BackEncart.Clone
        Encart.BackOrigine = BackOrigine.Clone

        Encart.mTexte = mTexte.Clone
        Encart.IsTexte = IsTexte
        Encart.mPositionTexte = mPositionTexte
        Encart.mMarge = mMarge
        Encart.mLibelle = mLibelle

        Encart.Forme = Forme

        Encart.oC = oC
        Encart.RClip = RClip

        Clone = Encart
    End Function

    Public Sub New()

    End Sub


    ''' <summary>
    ''' Serialization constructor: it runs the default constructor, then lets MySerialiseur fill the
    ''' fields from info.
    ''' </summary>
    Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
        Me.New()
        Serialisation.MySerialiseur.SetValues(Me, info)
    End Sub

    Public Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info)
    End Sub
End Class

End Namespace
