' Draws a map scale bar: a row of alternately coloured segments whose pixel length matches a
' chosen ground distance, with value labels above it and the unit name to its right.
' SetWidthAndUnite and GetWidth get that length by offsetting the map's centre by VFinal in the
' bar's projection and measuring the pixel gap, so the bar follows the map's zoom. GetBounds
' derives Size from that length and the label text. The Bounds property, IsOnEchelle and the dock
' manager all work from Center and Size. GetXML and SetXML use the same element names, and Clone
' and GetProprietesFrom copy settings between instances. A map must be set through Carte (oC)
' before the width is computed, and Draw returns early without one.
Imports Selrazo.Carte.Base
Imports Selrazo.Config
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections

Namespace Couches.Geo
Public Class MyEchelle
    Implements ICloneable
    Implements Selrazo.Carte.Base.Divers.IDockable

    Public mCalque As String

    Public mManager As Selrazo.Carte.Base.Divers.MyDockManager
    Public oC As Selrazo.Carte.Base.Divers.ICarte

    Public mAncre As Selrazo.Carte.Base.Divers.AncreEnum
    Public mIsCadre As Boolean

    Private mCadreDispo As Rectangle

    Public mIsAffiche As Boolean
    ''' <summary>
    ''' Optional projection the bar is measured in; when Nothing, the map's own projection is used.
    ''' Either way a clone is taken, so the unit override never touches the original.
    ''' </summary>
    Public mProjection As Selrazo.Parseur.GeoProjections.IProjection
    ''' <summary>
    ''' Bar length divided by the map's Bounds width, set by SetWidthAndUnite; for example, 200 px
    ''' on an 800 px map gives 0.25.
    ''' </summary>
    Public PctWidth As Single
    ''' <summary>
    ''' Value shown at the bar's right end, in Unit; it is also the ground distance the whole bar
    ''' spans.
    ''' </summary>
    Public VFinal As Single
    ''' <summary>
    ''' Number of segments; the labels number one more, from 0 to VFinal.
    ''' </summary>
    Public nValues As Integer
    ''' <summary>
    ''' Bar thickness in pixels; it also sets the tick heights and the gaps between the bar and its
    ''' labels.
    ''' </summary>
    Public Epaisseur As Integer
    ''' <summary>
    ''' Format string for the labels; when it is Nothing or empty, plain ToString is used.
    ''' </summary>
    Public VFormat As String

    Public mTexte As Selrazo.Utilities.Dessin.MyTexte
    ''' <summary>
    ''' Style of the even-numbered segments; its border pen also draws every tick.
    ''' </summary>
    Public mCol1 As Selrazo.Utilities.Dessin.MyBackground
    Public mCol2 As Selrazo.Utilities.Dessin.MyBackground

    ''' <summary>
    ''' A map's scale bar starts hidden, with the divisions and thickness its dialog (DefEchelle) proposes.
    ''' </summary>
    Public Sub New()
        mTexte = New Selrazo.Utilities.Dessin.MyTexte
        mCol1 = New Selrazo.Utilities.Dessin.MyBackground
        mCol2 = New Selrazo.Utilities.Dessin.MyBackground
        nValues = 4
        Epaisseur = 4
    End Sub

    ''' <summary>
    ''' Reads and writes the text style's Background, so the background travels with mTexte when
    ''' mTexte is cloned or replaced.
    ''' </summary>
    Public Property Back() As MyBackground
        Get
            Return mTexte.Background
        End Get
        Set(ByVal value As MyBackground)
            mTexte.Background = value
        End Set
    End Property

    ''' <summary>
    ''' Length unit of VFinal, applied to the projection clone before measuring and shown as the
    ''' unit label.
    ''' </summary>
    Public Unit As Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur

    ''' <summary>
    ''' Middle of the bar in drawing coordinates; Draw translates the origin here.
    ''' </summary>
    Public Center As Point
    Public Size As Size

    ''' <summary>
    ''' Writes the same element names that SetXML reads. IsHeader adds an XML declaration, and
    ''' niveau sets the nesting depth passed to the MyXML helpers.
    ''' </summary>
    Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

        Dim ES As String
        Dim ES2 As String

        Dim sb As New Text.StringBuilder

        ES = ""
        ES2 = ""
        For j As Integer = 1 To niveau
            ES &= vbTab
        Next
        ES2 = ES & vbTab

        If IsHeader Then
            sb.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbNewLine & vbNewLine)
        End If

        MyXML.SetBaliseOuvre(sb, niveau, "Echelle")

        MyXML.SetBalise(sb, niveau + 1, "IsAffiche", mIsAffiche.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Ancre", Ancre.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Centre", MyXML.GetXMLPoint(Center))
        MyXML.SetBalise(sb, niveau + 1, "Size", MyXML.GetXMLPoint(Size))
        MyXML.SetBalise(sb, niveau + 1, "Epaisseur", Epaisseur.ToString)
        MyXML.SetBalise(sb, niveau + 1, "NbValeurs", nValues.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Unite", Unit.ToString)
        MyXML.SetBalise(sb, niveau + 1, "ValeurMax", VFinal.ToString)
        MyXML.SetBalise(sb, niveau + 1, "Format", VFormat)
        ' The projection is written as its ID plus its unit settings; SetXML rebuilds it from the
        ' shared registry by that ID.
        If Not mProjection Is Nothing Then
            MyXML.SetBaliseOuvre(sb, niveau + 1, "Projection")
            MyXML.SetBalise(sb, niveau + 2, "ProjID", mProjection.ProjID.ToString)
            MyXML.SetBalise(sb, niveau + 2, "Coordonnees", mProjection.TypeCoord.ToString)
            MyXML.SetBalise(sb, niveau + 2, "Unite", mProjection.Unite.ToString)
            MyXML.SetBalise(sb, niveau + 2, "Angle", mProjection.AngleUnite.ToString)
            MyXML.SetBaliseFerme(sb, niveau + 1, "Projection")
        End If

        sb.Append(mTexte.GetXML(False, niveau + 1, False))

        ' SetXML reads these back as Couleur1/Background and Couleur2/Background, so the nested
        ' element is expected to be named Background.
        MyXML.SetBaliseOuvre(sb, niveau + 1, "Couleur1")
        sb.Append(mCol1.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Couleur1")

        MyXML.SetBaliseOuvre(sb, niveau + 1, "Couleur2")
        sb.Append(mCol2.GetXML(False, niveau + 2))
        MyXML.SetBaliseFerme(sb, niveau + 1, "Couleur2")

        MyXML.SetBaliseFerme(sb, niveau, "Echelle")

        Return sb.ToString

    End Function

    ''' <summary>
    ''' Style loading and full loading are the same here: every setting goes through SetXML.
    ''' </summary>
    Sub SetXMLStyle(ByVal It As System.Xml.XPath.XPathNodeIterator)
        SetXML(It)

    End Sub

    ''' <summary>
    ''' Every element is optional, and a missing one leaves its field unchanged. When an element is
    ''' present but unparsable, TryParse still writes the type's default (False, 0 or the first enum
    ''' value) into the field.
    ''' </summary>
    Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)

        Dim Its As Xml.XPath.XPathNodeIterator

        Its = It.Current.Select("IsAffiche")
        If Its.MoveNext Then
            Boolean.TryParse(Its.Current.Value, mIsAffiche)
        End If

        Its = It.Current.Select("Ancre")
        If Its.MoveNext Then
            [Enum].TryParse(Of Selrazo.Carte.Base.Divers.AncreEnum)(Its.Current.Value, True, mAncre)
        End If

        Its = It.Current.Select("Centre")
        If Its.MoveNext Then
            Center = MyXML.GetPointFromXML(Its.Current.Value)
        End If

        Its = It.Current.Select("Size")
        If Its.MoveNext Then
            Size = MyXML.GetSizeFromXML(Its.Current.Value)
        End If

        Its = It.Current.Select("NbValeurs")
        If Its.MoveNext Then
            Integer.TryParse(Its.Current.Value, nValues)
        End If

        Its = It.Current.Select("Unite")
        If Its.MoveNext Then
            [Enum].TryParse(Of Selrazo.Parseur.GeoProjections.IProjection.UniteLongueur)(Its.Current.Value, True, Unit)
        End If

        Its = It.Current.Select("ValeurMax")
        If Its.MoveNext Then
            Single.TryParse(Its.Current.Value, VFinal)
        End If

        Its = It.Current.Select("Epaisseur")
        If Its.MoveNext Then
            Integer.TryParse(Its.Current.Value, Epaisseur)
        End If

        Its = It.Current.Select("Format")
        If Its.MoveNext Then
            VFormat = Its.Current.Value
        End If

        ' Inside this block, Unit is a local holding the projection's unit, not the bar's Unit
        ' field. Its four child elements use Parse, so an invalid value throws instead of being
        ' skipped.
        Its = It.Current.Select("Projection")
        If Its.MoveNext Then
            Dim Its2 As System.Xml.XPath.XPathNodeIterator
            Dim ID As Integer = -1
            Dim Unit As IProjection.UniteLongueur = IProjection.UniteLongueur.METRES
            Dim AngleUnit As IProjection.UniteAngle = IProjection.UniteAngle.DEGRESDECIMAUX
            Dim TypeCoord As IProjection.TypeCoordonnees = IProjection.TypeCoordonnees.CARTESIENNES

            Its2 = Its.Current.Select("ProjID")
            Its2.MoveNext()
            ID = Integer.Parse(Its2.Current.Value)

            Its2 = Its.Current.Select("Coordonnees")
            Its2.MoveNext()
            TypeCoord = System.Enum.Parse(GetType(IProjection.TypeCoordonnees), Its2.Current.Value)

            Its2 = Its.Current.Select("Unite")
            Its2.MoveNext()
            Unit = System.Enum.Parse(GetType(IProjection.UniteLongueur), Its2.Current.Value)

            Its2 = Its.Current.Select("Angle")
            Its2.MoveNext()
            AngleUnit = System.Enum.Parse(GetType(IProjection.UniteAngle), Its2.Current.Value)


            ' The registry entry is cloned before its units are overridden, so other users of that
            ' projection are not affected. An unknown ID keeps the current mProjection.
            If Not Projections.ProjByID(ID) Is Nothing Then
                Dim t As IProjection = Projections.ProjByID(ID).Clone
                t.AngleUnite = AngleUnit
                t.Unite = Unit
                t.TypeCoord = TypeCoord
                mProjection = t
            End If

        End If

        Its = It.Current.Select("Texte")
        If Its.MoveNext Then
            mTexte.SetXMLAll(Its)
        End If

        Its = It.Current.Select("Couleur1/Background")
        If Its.MoveNext Then
            mCol1.SetXMLAll(Its)
        End If

        Its = It.Current.Select("Couleur2/Background")
        If Its.MoveNext Then
            mCol2.SetXMLAll(Its)
        End If

    End Sub

    ''' <summary>
    ''' Worked case: with VFinal 5 and Unit kilometres, the map centre is moved 5 km along the X
    ''' axis of P, projected back, and turned into pixels. A 200 px gap on a map 800 px wide gives
    ''' PctWidth 0.25. Without a map projection nothing changes.
    ''' </summary>
    Public Sub SetWidthAndUnite()

        If Not oC.Projection Is Nothing Then
            Dim p1 As PointF
            Dim p2 As PointF

            Dim P As IProjection
            P = oC.Projection.Clone()

            If Not mProjection Is Nothing Then
                P = mProjection.Clone()
            End If

            ' The unit is set on the clone, so adding VFinal to X below is in that unit.
            P.Unite = Unit

            Dim pR1 As MyTriPoint
            Dim pR2 As MyTriPoint


            pR1 = oC.OrigineBounds.Centre.GetTransfromProjection(oC.Projection, P)
            pR2 = New MyTriPoint(pR1.X + VFinal, pR1.Y)
            pR2 = pR2.GetTransfromProjection(P, oC.Projection)

            p1 = oC.GetPTPBoxFromReelCoordonnees(oC.OrigineBounds.Centre())
            p2 = oC.GetPTPBoxFromReelCoordonnees(pR2)

            PctWidth = Stats.Distance(p1, p2) / oC.Bounds.Width

        End If

    End Sub

    ''' <summary>
    ''' Same computation as SetWidthAndUnite, but it returns the pixel distance, converted to
    ''' Integer. It returns 10 when the map has no projection.
    ''' </summary>
    Public Function GetWidth() As Integer

        If Not oC.Projection Is Nothing Then
            Dim p1 As PointF
            Dim p2 As PointF

            Dim P As IProjection
            P = oC.Projection.Clone()

            If Not mProjection Is Nothing Then
                P = mProjection.Clone()
            End If

            P.Unite = Unit

            Dim pR1 As MyTriPoint
            Dim pR2 As MyTriPoint


            pR1 = oC.OrigineBounds.Centre.GetTransfromProjection(oC.Projection, P)
            pR2 = New MyTriPoint(pR1.X + VFinal, pR1.Y)
            pR2 = pR2.GetTransfromProjection(P, oC.Projection)

            p1 = oC.GetPTPBoxFromReelCoordonnees(oC.OrigineBounds.Centre())
            p2 = oC.GetPTPBoxFromReelCoordonnees(pR2)

            Return Stats.Distance(p1, p2)

        End If

        Return 10
    End Function

    Sub Draw(ByVal g As Graphics)

        If oC Is Nothing Then Exit Sub

        If Not IsAffiche Then Exit Sub

        Dim mX1 As Integer
        Dim mX2 As Integer
        Dim Itor As Integer
        Dim RectImg As Rectangle

        Dim sl As List(Of String)
        Dim FullLegend As String
        Dim MyFontSize As SizeF

        ' The width is computed twice (here and in GetWidth) from the same state, so PctWidth
        ' stays in step with what is drawn.
        SetWidthAndUnite()

        Dim MyEchelleWidth As Integer = GetWidth()

        ' The frame is filled before the bar and outlined after g.Restore. Both use Bounds, which
        ' calls GetBounds and so refreshes Size first.
        If mIsCadre Then
            mTexte.Back.Interieur.DrawRectangle(g, Bounds)
        End If

        Dim State As Drawing2D.GraphicsState

        State = g.Save

        g.TranslateTransform(Center.X, Center.Y)

        For dx As Integer = 1 To nValues

            ' Segment dx covers from -W/2 + W*(dx-1)/n to -W/2 + W*dx/n, rounded to integers. With
            ' W 200 and n 4 that gives -100..-50, -50..0, 0..50 and 50..100.
            mX1 = -MyEchelleWidth / 2 + MyEchelleWidth * (dx - 1) / nValues
            mX2 = -MyEchelleWidth / 2 + MyEchelleWidth * (dx) / nValues
            Itor = mX2 - mX1


            Dim r As New RectangleF(mX1, -Epaisseur / 2, Itor, Epaisseur)

            ' The outer ticks rise 2 px above the bar's top edge and the inner ones 1 px.
            If dx = 1 Then
                mCol1.Bord.DrawLine(g, mX1, 0, mX1, CInt(-Epaisseur / 2 - 2))
            End If
            If dx = nValues Then
                mCol1.Bord.DrawLine(g, mX2, 0, mX2, CInt(-Epaisseur / 2 - 2))
            Else
                mCol1.Bord.DrawLine(g, mX2, 0, mX2, CInt(-Epaisseur / 2 - 1))
            End If

            ' True for even dx, so segment 1 uses mCol2 and the colours then alternate: with 4
            ' segments, 1 and 3 use mCol2, 2 and 4 use mCol1.
            If Int(dx / 2) = dx / 2 Then
                mCol1.Interieur.DrawRectangle(g, r)
                mCol1.Bord.DrawRectangle(g, r)
            Else
                mCol2.Interieur.DrawRectangle(g, r)
                mCol2.Bord.DrawRectangle(g, r)
            End If

        Next
        ' One label per tick, 0 to VFinal in equal steps: VFinal 10 with 4 segments gives 0, 2.5,
        ' 5, 7.5 and 10.
        sl = New List(Of String)

        If VFormat = Nothing Then
            For dx As Integer = 0 To nValues

                sl.Add((VFinal * dx / nValues).ToString)

            Next
        Else
            For dx As Integer = 0 To nValues

                sl.Add(Format(VFinal * dx / nValues, VFormat))

            Next
        End If

        For dx As Integer = 0 To sl.Count - 1

            MyFontSize = g.MeasureString(sl.Item(dx), mTexte.F)
            ' Each label is centred on its tick, and its bottom sits 4 px above the bar's top
            ' edge.
            RectImg = New Rectangle(-MyEchelleWidth / 2 - MyFontSize.Width / 2 + MyEchelleWidth * dx / nValues, -Epaisseur / 2 - 4 - MyFontSize.Height, MyFontSize.Width, MyFontSize.Height)

            mTexte.DrawLegende(g, sl.Item(dx), RectImg)

        Next

        FullLegend = MyProjectionFactory.ToStringUnite(Unit)

        MyFontSize = g.MeasureString(FullLegend, mTexte.F)
        ' The unit name goes right of the bar's end, offset by the thickness and centred on the
        ' bar's axis.
        RectImg = New Rectangle(MyEchelleWidth / 2 + Epaisseur - 1, -MyFontSize.Height / 2, MyFontSize.Width + 2, MyFontSize.Height)

        mTexte.DrawLegende(g, FullLegend, RectImg)

        g.Restore(State)

        If mIsCadre Then
            mTexte.Back.Bord.DrawRectangle(g, Bounds)
        End If

    End Sub


    Private Function GetShortUnite(ByVal U As IProjection.UniteLongueur) As String

        Return MyProjectionFactory.ToStringUnite(U)

    End Function


    ''' <summary>
    ''' Hit test against Center and the stored Size, which it does not recompute. A hidden bar is
    ''' never hit.
    ''' </summary>
    Public Function IsOnEchelle(ByVal x As Integer, ByVal y As Integer) As Boolean

        If mIsAffiche Then
            Dim Rect As New Rectangle(Center.X - Size.Width / 2, Center.Y - Size.Height / 2, Size.Width, Size.Height)
            Return Rect.Contains(x, y)
        Else
            Return False
        End If

    End Function

    Public Function GetBounds() As Rectangle

        ' Size is the room Draw takes around Center: the bar, the labels above it, the last label and
        ' the unit past its ends.
        If oC IsNot Nothing Then
            ' A 1x1 bitmap supplies a Graphics for measuring outside painting. The text measured
            ' is the widest label (VFinal) followed by the unit name. With a 200 px bar, 60x14
            ' text and Epaisseur 4, Size becomes 328x44. Without a map, Size keeps its last value.
            Using B As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(B)
                Dim T As SizeF = g.MeasureString(Format(VFinal, VFormat) & MyProjectionFactory.ToStringUnite(Unit), mTexte.F)
                Size = New Size(GetWidth() + 2 * (CInt(T.Width) + Epaisseur), 2 * (CInt(T.Height) + Epaisseur + 4))
            End Using
        End If
        Dim Bounds As Rectangle
        Bounds = New Rectangle(Center.X - Size.Width / 2, Center.Y - Size.Height / 2, Size.Width, Size.Height)
        Return Bounds

    End Function

    ''' <summary>
    ''' Takes the group's anchor and a copy of its legend text style, so later changes to the
    ''' group's style do not reach this bar.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(ByVal g As Selrazo.Carte.Base.Divers.MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe

        mAncre = g.mAncre

        mTexte = g.mLeg.mT.Clone

    End Sub


    Public Sub SetAncrage(ByVal A As Selrazo.Carte.Base.Divers.AncreEnum) Implements Base.Divers.IDockable.SetAncrage

        ' This checks the previous anchor, since mAncre still holds the old edge here. A move
        ' between a horizontal edge and a vertical one passes a rectangle with a third of the
        ' width or height to the Bounds setter, which at that point still sees the old anchor.
        Select Case mAncre
            Case Base.Divers.AncreEnum.Haut, Base.Divers.AncreEnum.Bas

                If Not (A = Base.Divers.AncreEnum.Bas Or A = Base.Divers.AncreEnum.Haut) Then
                    Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
                End If

            Case Base.Divers.AncreEnum.Gauche, Base.Divers.AncreEnum.Droite

                If Not (A = Base.Divers.AncreEnum.Gauche Or A = Base.Divers.AncreEnum.Droite) Then
                    Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
                End If


        End Select

        mAncre = A

        ' Runs after the new anchor is stored, so the manager lays out with it.
        DockManager.RecalculAncrage()

    End Sub

    Public Property IsAffiche() As Boolean Implements Base.Divers.IDockable.IsAffiche
        Get
            Return mIsAffiche
        End Get
        Set(ByVal value As Boolean)
            mIsAffiche = value
        End Set
    End Property

    Public Property IsCadre() As Boolean Implements Base.Divers.IDockable.IsCadre
        Get
            Return mIsCadre
        End Get
        Set(ByVal value As Boolean)
            mIsCadre = value
        End Set
    End Property

    Public Property Carte() As Base.Divers.ICarte Implements Base.Divers.IDockable.Carte
        Get
            Return oC
        End Get
        Set(ByVal value As Base.Divers.ICarte)
            oC = value
        End Set
    End Property

    Public Property CadreDispo() As Rectangle Implements Base.Divers.IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As Rectangle)
            mCadreDispo = value
        End Set
    End Property

    Public Property DockManager() As Base.Divers.MyDockManager Implements Base.Divers.IDockable.DockManager
        Get
            Return mManager
        End Get
        Set(ByVal value As Base.Divers.MyDockManager)
            mManager = value
        End Set
    End Property

    Public Property Calque() As String Implements Base.Divers.IDockable.Calque
        Get
            ' Reads always return the fixed layer name; a value that is set is only stored in
            ' mCalque.
            Return "ECHELLE"
        End Get
        Set(ByVal value As String)
            mCalque = value
        End Set
    End Property

    Public Property Ancre() As Base.Divers.AncreEnum Implements Base.Divers.IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(ByVal value As Base.Divers.AncreEnum)
            mAncre = value
        End Set
    End Property

    Public Property Bounds() As System.Drawing.Rectangle Implements Base.Divers.IDockable.Bounds
        Get
            Return GetBounds()
        End Get
        Set(ByVal value As System.Drawing.Rectangle)
            ' Anchored, the bar goes where the dock manager places it; floating, where it is put (a
            ' drag). Its size stays the one its values give.
            Dim B As Rectangle = GetBounds()
            If mAncre <> Base.Divers.AncreEnum.Flottant AndAlso mManager IsNot Nothing Then value = mManager.GetBoundsAncre(Me, B.Size)
            ' The bar is shifted by the gap between the target and its current corner: with B.X
            ' 100 and a target X of 130, Center.X grows by 30.
            Center = New Point(Center.X + value.X - B.X, Center.Y + value.Y - B.Y)
        End Set
    End Property

    ''' <summary>
    ''' Copies the settings and placement of another bar, deep-copying the text, colours and
    ''' projection. The map, dock manager and frame flag stay as they are, and when the source has
    ''' no projection this bar keeps its own.
    ''' </summary>
    Sub GetProprietesFrom(ByVal It As MyEchelle)

        PctWidth = It.PctWidth
        nValues = It.nValues
        VFinal = It.VFinal
        Unit = It.Unit
        Center = It.Center
        Size = It.Size
        Epaisseur = It.Epaisseur
        nValues = It.nValues

        mTexte = It.mTexte.Clone
        mCol1 = It.mCol1.Clone
        mCol2 = It.mCol2.Clone

        VFormat = It.VFormat

        If Not It.mProjection Is Nothing Then
            mProjection = It.mProjection.Clone
        End If


        mAncre = It.mAncre
        mIsAffiche = It.mIsAffiche

    End Sub

    ''' <summary>
    ''' Scales the scale bar's place, size and text by R, as the map does for its placed objects
    ''' when its scale changes.
    ''' </summary>
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        ' CInt rounds each product: with R 2, a Center of (100, 50) becomes (200, 100).
        Center = New Point(CInt(Center.X * R), CInt(Center.Y * R))
        Size = New Size(CInt(Size.Width * R), CInt(Size.Height * R))
        If mTexte IsNot Nothing Then mTexte.ChangeRapportObjects(R)
    End Sub

    ''' <summary>
    ''' Copy with its own text, colours and projection, sharing the same map reference oC. The dock
    ''' manager is not copied.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim os As New MyEchelle

        os.PctWidth = PctWidth
        os.nValues = nValues
        os.VFinal = VFinal
        os.Unit = Unit
        os.Center = Center
        os.Size = Size
        os.Epaisseur = Epaisseur
        os.nValues = nValues

        os.mTexte = mTexte.Clone
        os.mCol1 = mCol1.Clone
        os.mCol2 = mCol2.Clone

        os.VFormat = VFormat

        If Not mProjection Is Nothing Then
            os.mProjection = mProjection.Clone
        End If

        os.mAncre = mAncre
        os.IsCadre = mIsCadre
        os.mIsAffiche = mIsAffiche

        os.oC = oC

        Return os

    End Function

End Class
End Namespace
