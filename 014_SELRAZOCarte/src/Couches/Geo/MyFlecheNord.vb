' Draws a north arrow as a compass rose on a map, keeps it placed by a dock manager, and saves and
' loads its settings as XML. On the map, Draw finds true north in GetPosition2Tranformed: Position
' goes to real map coordinates and then to longitude/latitude, a point one Hauteur straight up is
' converted the same way, and the centre's longitude is joined with that point's latitude and
' projected back. East, west and south are rotations of that north vector. Bounds come from
' GetBounds, which depends on Position, Hauteur and the largest label measured through mTexte. The
' map reference oC must be set by Draw, Carte or Clone before GetPosition2Tranformed runs.
Option Explicit On
Imports System.Xml.XPath
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Parseur.GeoProjections
Imports System.Windows.Forms
Imports Selrazo.Config.Déclarations.LANGMESSAGES
Imports Selrazo.Carte.Base
Imports Selrazo.Config.MyXML
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin


Namespace Couches.Geo
Public Class MyFlecheNord

    Implements ICloneable, Base.Divers.ICalque, IDockable

    ''' <summary>
    ''' Stored by the Calque setter, but the Calque getter returns a constant instead.
    ''' </summary>
    Public mCalque As String
    Public mManager As MyDockManager
    ''' <summary>
    ''' Map used for every coordinate conversion in GetPosition2Tranformed and GetLongLat, and for
    ''' redraws after the properties dialog.
    ''' </summary>
    Public oC As ICarte

    ''' <summary>
    ''' Flottant lets the Bounds setter move the arrow freely; any other value makes the setter ask
    ''' mManager where to place it.
    ''' </summary>
    Public mAncre As AncreEnum

    'Cadres
    Public mIsCadre As Boolean
    Private mCadreDispo As Rectangle

    Public mIsAffiche As Boolean

    ''' <summary>
    ''' Centre of the rose, in the coordinates passed to GetReelCoordonneesFromPTPBox; the bounds
    ''' square is centred on it.
    ''' </summary>
    Public Position As PointF
    ''' <summary>
    ''' Distance from the centre to each cardinal tip, and part of the half-side of the bounds
    ''' square.
    ''' </summary>
    Public Hauteur As Integer
    ''' <summary>
    ''' Percentage that shapes the diagonal points: Facteur = 0.7071 × FacteurDiago / 100. With
    ''' Hauteur 10 and 100, GetPoint2 puts NordEst at (+7.07, −7.07), on the circle of radius 10;
    ''' with 50 the offsets are 3.54.
    ''' </summary>
    Public FacteurDiago As Integer

    ''' <summary>
    ''' Label font and style; its Back also fills and borders the frame when mIsCadre is set.
    ''' </summary>
    Public mTexte As MyTexte
    ''' <summary>
    ''' mCol1 fills the first set of triangles and gives the border for both sets; mCol2 fills only
    ''' the second set.
    ''' </summary>
    Public mCol1, mCol2 As MyBackground

    ''' <summary>
    ''' When False, DrawText draws nothing, but GetBounds still reserves room for the labels.
    ''' </summary>
    Public IsText As Boolean

    Public TypeFleche As FlecheEnum
    Public TypeText As TextEnum

    ''' <summary>
    ''' A map's north arrow starts hidden, as the compass rose (the kind Draw draws), with the height and diagonal
    ''' factor its dialog (FlecheNord) proposes.
    ''' </summary>
    Public Sub New()
        mTexte = New MyTexte
        mCol1 = New MyBackground
        mCol2 = New MyBackground
        Hauteur = 10
        FacteurDiago = 100
        TypeFleche = FlecheEnum.RoseDesVent
    End Sub

    ''' <summary>
    ''' Writes a FlecheNord element whose children sit one level deeper; IsHeader prepends the XML
    ''' declaration. SetXML reads the same child names back.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim St As New StringBuilder()
        Dim tabs As String
        Dim tabs2 As String
        tabs = ""
        tabs2 = ""
        For i As Integer = 1 To niveau
            tabs &= vbTab
        Next
        tabs2 = tabs & vbTab
        If IsHeader Then
            St.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
        End If

        SetBaliseOuvre(St, niveau, "FlecheNord")
        SetBalise(St, niveau + 1, "IsAffiche", mIsAffiche.ToString)
        SetBalise(St, niveau + 1, "Ancre", mAncre.ToString)
        SetBalise(St, niveau + 1, "Position", GetXMLPointF(Position))
        SetBalise(St, niveau + 1, "Hauteur", Hauteur.ToString())
        SetBalise(St, niveau + 1, "FacteurDiago", FacteurDiago.ToString())
        SetBalise(St, niveau + 1, "IsText", IsText.ToString())
        SetBalise(St, niveau + 1, "TypeFleche", TypeFleche.ToString())
        SetBalise(St, niveau + 1, "TypeText", TypeText.ToString())
        ' The text style writes its own element, which SetXML looks up as Texte.
        St.Append(mTexte.GetXML(False, niveau + 1, False))

        'Couleur1
        SetBaliseOuvre(St, niveau + 1, "Couleur1")
        ' Each colour is nested one level below its wrapper, and SetXML reads it through the
        ' Couleur1/Background and Couleur2/Background paths.
        St.Append(mCol1.GetXML(False, niveau + 2))
        SetBaliseFerme(St, niveau + 1, "Couleur1")

        SetBaliseOuvre(St, niveau + 1, "Couleur2")
        St.Append(mCol2.GetXML(False, niveau + 2))
        SetBaliseFerme(St, niveau + 1, "Couleur2")

        SetBaliseFerme(St, niveau, "FlecheNord")

        Return St.ToString
    End Function

    ''' <summary>
    ''' Loading a style runs the full load, so Position and visibility are read as well.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        SetXML(It)
    End Sub

    ''' <summary>
    ''' Each child element is optional: a missing one leaves the current value. A present but
    ''' unparseable one resets the field, because TryParse writes False, 0 or the enum's default
    ''' value on failure.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator)
        Dim Inc As XPathNodeIterator

        ' It.Current is the FlecheNord element, so each Select looks for a direct child.
        Inc = It.Current.Select("IsAffiche")
        If Inc.MoveNext Then
            Boolean.TryParse(Inc.Current.Value, mIsAffiche)
        End If

        Inc = It.Current.Select("IsText")
        If Inc.MoveNext Then
            Boolean.TryParse(Inc.Current.Value, IsText)
        End If

        Inc = It.Current.Select("Ancre")
        If Inc.MoveNext Then
            [Enum].TryParse(Inc.Current.Value, True, mAncre)
        End If

        Inc = It.Current.Select("TypeFleche")
        If Inc.MoveNext Then
            [Enum].TryParse(Inc.Current.Value, True, TypeFleche)
        End If

        Inc = It.Current.Select("TypeText")
        If Inc.MoveNext Then
            [Enum].TryParse(Inc.Current.Value, True, TypeText)
        End If

        Inc = It.Current.Select("Hauteur")
        If Inc.MoveNext Then
            Integer.TryParse(Inc.Current.Value, Hauteur)
        End If

        Inc = It.Current.Select("FacteurDiago")
        If Inc.MoveNext Then
            Integer.TryParse(Inc.Current.Value, FacteurDiago)
        End If

        Inc = It.Current.Select("Position")
        If Inc.MoveNext Then
            Position = GetPointFFromXML(Inc.Current.Value)
        End If

        Inc = It.Current.Select("Texte")
        If Inc.MoveNext Then
            ' After MoveNext, the iterator is positioned on the matched node and is passed to the
            ' object so it can load itself.
            CType(mTexte, MyXMLObjectFactory).SetXMLAll(Inc)
        End If

        Inc = It.Current.Select("Couleur1/Background")
        If Inc.MoveNext Then
            CType(mCol1, MyXMLObjectFactory).SetXMLAll(Inc)
        End If

        Inc = It.Current.Select("Couleur2/Background")
        If Inc.MoveNext Then
            CType(mCol2, MyXMLObjectFactory).SetXMLAll(Inc)
        End If

    End Sub

    ''' <summary>
    ''' Joins a dock group: takes the group's anchor and its own clone of the group legend's text
    ''' style.
    ''' </summary>
    Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
        mAncre = g.mAncre
        mTexte = CType(g.mLeg.mT.Clone, Dessin.MyTexte)
    End Sub

    ''' <summary>
    ''' Leaving the top or bottom edge for another anchor assigns bounds one third as wide; leaving
    ''' a side edge assigns bounds one third as tall. The assignment goes through the Bounds setter
    ''' while mAncre still holds the old anchor.
    ''' </summary>
    Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage

        Select Case mAncre
            Case AncreEnum.Haut, AncreEnum.Bas
                If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                    Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, Me.Bounds.Width / 3, Me.Bounds.Height)
                End If

            Case AncreEnum.Gauche, AncreEnum.Droite
                If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                    Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, Me.Bounds.Width, Me.Bounds.Height / 3)
                End If
        End Select


        ' The new anchor is stored only after the resize, and then the manager recomputes the
        ' whole layout.
        mAncre = A

        Me.DockManager.RecalculAncrage()
    End Sub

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

    Public Property CadreDispo() As System.Drawing.Rectangle Implements IDockable.CadreDispo
        Get
            Return mCadreDispo
        End Get
        Set(ByVal value As System.Drawing.Rectangle)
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

    ''' <summary>
    ''' The layer name shown is always the fixed label, whatever was set.
    ''' </summary>
    Public Property Calque() As String Implements IDockable.Calque
        Get
            Return "FLECHE NORD"
        End Get
        Set(ByVal value As String)
            mCalque = value
        End Set
    End Property

    Public Property Ancre() As AncreEnum Implements IDockable.Ancre
        Get
            Return mAncre
        End Get
        Set(ByVal value As AncreEnum)
            mAncre = value
        End Set
    End Property


    ''' <summary>
    ''' Computed from Position, Hauteur and label size. Set, it moves the arrow: anchored, where
    ''' the dock manager places it; floating, where it is put (a drag).
    ''' </summary>
    Public Property Bounds As Rectangle Implements IDockable.Bounds
        Get
            Return GetBounds()
        End Get
        Set(ByVal value As Rectangle)
            Dim B As Rectangle = GetBounds()
            ' When anchored, the manager chooses the location from the current size, and the
            ' requested rectangle is ignored.
            If mAncre <> AncreEnum.Flottant AndAlso mManager IsNot Nothing Then value = mManager.GetBoundsAncre(Me, B.Size)
            ' Shifts Position by the same amount as the top-left corner, since the bounds stay
            ' centred on it. For example, B.X = 40 and value.X = 55 moves Position.X by +15.
            Position = New PointF(Position.X + value.X - B.X, Position.Y + value.Y - B.Y)
        End Set
    End Property

    ''' <summary>
    ''' Map entry point: it remembers the map for later conversions and draws nothing without a
    ''' projection, since north cannot be found, or when hidden.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal oC As ICarte)

        Me.oC = oC

        If oC.Projection Is Nothing Then Exit Sub

        If mIsAffiche = False Then
            Exit Sub
        End If

        Draw(g, Position, False)

    End Sub

    ''' <summary>
    ''' In preview, the cardinal tips are fixed screen offsets from Pt. On the map they come from
    ''' GetPosition2Tranformed, which works from Position, so Pt is expected to equal Position, as
    ''' Draw(ICarte) passes it.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal Pt As PointF, ByVal IsApercu As Boolean)

        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim R As Rectangle = GetBounds()
        Dim Facteur As Single

        Dim v As PointF
        Dim H As PointF
        Dim vFacteur As PointF
        Dim HFacteur As PointF

        Dim PEst, PNord, PCentre, PSud, POuest, PTemp As PointF

        Dim La, Lb, Lc, Ld As PointF

        Dim p As PointF 'Variables diverses

        If mIsCadre Then
            mTexte.Back.Interieur.DrawRectangle(g, R)
        End If

        ' Same diagonal factor as GetPoint2, applied here to the actual N/E/S/W vectors so the
        ' diagonals follow a rotated north.
        Facteur = Math.Sqrt(2) / 2 * FacteurDiago / 100


        If IsApercu Then
            PEst = GetPoint2(Pt, FlecheEnum.Est)
            PNord = GetPoint2(Pt, FlecheEnum.Nord)
            PSud = GetPoint2(Pt, FlecheEnum.Sud)
            POuest = GetPoint2(Pt, FlecheEnum.Ouest)
        Else
            PEst = GetPosition2Tranformed(FlecheEnum.Est)
            PNord = GetPosition2Tranformed(FlecheEnum.Nord)
            PSud = GetPosition2Tranformed(FlecheEnum.Sud)
            POuest = GetPosition2Tranformed(FlecheEnum.Ouest)
        End If

        ' Vectors from the centre to the north, south, east and west tips.
        v = New PointF(PNord.X - Pt.X, PNord.Y - Pt.Y)
        vFacteur = New PointF(PSud.X - Pt.X, PSud.Y - Pt.Y)
        H = New PointF(PEst.X - Pt.X, PEst.Y - Pt.Y)
        HFacteur = New PointF(POuest.X - Pt.X, POuest.Y - Pt.Y)

        ' Each label is centred 10 units beyond its tip, outward along the screen axes.
        Dim pTexteE As New PointF(PEst.X + 10, PEst.Y)
        Dim pTexteO As New PointF(POuest.X - 10, POuest.Y)
        Dim pTexteN As New PointF(PNord.X, PNord.Y - 10)
        Dim pTexteS As New PointF(PSud.X, PSud.Y + 10)

        ' Each diagonal point lies between two cardinal directions, scaled by Facteur. Upright
        ' with Hauteur 10 and FacteurDiago 100: v = (0, −10) and H = (10, 0), so La = Pt + (7.07,
        ' −7.07), the north-east. Lb is north-west, Lc south-east and Ld south-west.
        La = New PointF(Pt.X + (v.X + H.X) * Facteur, Pt.Y + (v.Y + H.Y) * Facteur)
        Lb = New PointF(Pt.X + (v.X + HFacteur.X) * Facteur, Pt.Y + (v.Y + HFacteur.Y) * Facteur)
        Lc = New PointF(Pt.X + (vFacteur.X + H.X) * Facteur, Pt.Y + (vFacteur.Y + H.Y) * Facteur)
        Ld = New PointF(Pt.X + (vFacteur.X + HFacteur.X) * Facteur, Pt.Y + (vFacteur.Y + HFacteur.Y) * Facteur)

        ' Only RoseDesVent draws a figure; every other type leaves just the optional frame.
        Select Case TypeFleche
            Case FlecheEnum.Est

            Case FlecheEnum.Ouest

            Case FlecheEnum.Nord

            Case FlecheEnum.Sud

            Case FlecheEnum.EstOuest

            Case FlecheEnum.NordSud

            Case FlecheEnum.NSEO

            Case FlecheEnum.RoseDesVent

                'Rose des vents

                Dim myGraphicsPath As New Drawing2D.GraphicsPath
                Dim myGraphicsPath2 As New Drawing2D.GraphicsPath
                Dim myInvPoint As New Drawing2D.Matrix

                ' Paths are built in absolute coordinates and then moved so Pt is the origin,
                ' which lets the graphics transforms rotate and scale around the centre.
                myInvPoint.Translate(-Pt.X, -Pt.Y)

                Dim tP(2) As PointF   ' Create an array of three PointF structures.

                ' Each triangle joins the centre, one diagonal and one tip. The first set uses one
                ' side of each point and the second set the other, so the two fills give each
                ' point a two-tone look.
                tP(0) = Pt
                tP(1) = Lb
                tP(2) = PNord
                myGraphicsPath.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = La
                tP(2) = PEst
                myGraphicsPath.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = Lc
                tP(2) = PSud
                myGraphicsPath.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = Ld
                tP(2) = POuest
                myGraphicsPath.AddPolygon(tP)


                tP(0) = Pt
                tP(1) = La
                tP(2) = PNord
                myGraphicsPath2.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = Lc
                tP(2) = PEst
                myGraphicsPath2.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = Ld
                tP(2) = PSud
                myGraphicsPath2.AddPolygon(tP)

                tP(0) = Pt
                tP(1) = Lb
                tP(2) = POuest
                myGraphicsPath2.AddPolygon(tP)


                myGraphicsPath.Transform(myInvPoint)
                myGraphicsPath2.Transform(myInvPoint)

                Dim oState As Drawing2D.GraphicsState

                ' The first copy, turned 45° and scaled to 0.75, forms the smaller intercardinal
                ' star; it is drawn first so the upright rose covers it.
                oState = g.Save()
                g.TranslateTransform(Pt.X, Pt.Y)
                g.RotateTransform(45)
                g.ScaleTransform(0.75, 0.75)

                mCol1.Interieur.Draw(g, myGraphicsPath)
                mCol2.Interieur.Draw(g, myGraphicsPath2)
                mCol1.Bord.Draw(g, myGraphicsPath, True)
                mCol1.Bord.Draw(g, myGraphicsPath2, True)

                ' Restoring the state keeps the transforms from affecting the second copy, the
                ' labels and the frame.
                g.Restore(oState)

                oState = g.Save()

                g.TranslateTransform(Pt.X, Pt.Y)

                mCol1.Interieur.Draw(g, myGraphicsPath)
                mCol2.Interieur.Draw(g, myGraphicsPath2)
                mCol1.Bord.Draw(g, myGraphicsPath, True)
                mCol1.Bord.Draw(g, myGraphicsPath2, True)

                g.Restore(oState)

                myGraphicsPath.Dispose()
                myGraphicsPath2.Dispose()
                myInvPoint.Dispose()

                ' The labels use untransformed positions, so they stay upright.
                Me.DrawText(g, GetText(FlecheEnum.Est), pTexteE)
                Me.DrawText(g, GetText(FlecheEnum.Ouest), pTexteO)
                Me.DrawText(g, GetText(FlecheEnum.Nord), pTexteN)
                Me.DrawText(g, GetText(FlecheEnum.Sud), pTexteS)

            Case FlecheEnum.NordEst

            Case FlecheEnum.NordOuest

            Case FlecheEnum.SudOuest

        End Select

        ' The frame border is drawn last, on top of the rose.
        If mIsCadre Then
            mTexte.Back.Bord.DrawRectangle(g, R)
        End If

    End Sub

    ''' <summary>
    ''' Centres the label on Pt: the label is measured with mTexte's font, a rectangle of that size
    ''' is centred on Pt, and centred alignment is used. It overwrites mTexte.Texte as a side
    ''' effect.
    ''' </summary>
    Private Sub DrawText(ByVal g As Graphics, ByVal Text As String, ByVal Pt As PointF)
        If IsText = True Then

            Dim P As PointF

            Dim S As SizeF

            S = g.MeasureString(Text, mTexte.F)

            P = New PointF(Pt.X - S.Width / 2, Pt.Y - S.Height / 2)

            mTexte.Texte = Text

            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center

            mTexte.DrawTexte(g, Rectangle.Round(New RectangleF(P, S)), sf)

            sf.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Preview at any point, with screen-aligned geometry; it still needs no map, because the
    ''' preview path never converts coordinates.
    ''' </summary>
    Public Sub DrawApercu(ByVal g As System.Drawing.Graphics, ByVal Pt As System.Drawing.PointF)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Draw(g, Pt, True)
    End Sub

    ''' <summary>
    ''' Rescales the vector from Position to Pt to length Hauteur. For Position (100, 100), Pt (100,
    ''' 60) and Hauteur 10: dist 40, ratio 4, offset (0, −10), result (100, 90). When Pt equals
    ''' Position, the ratio is zero and the result is not a finite point.
    ''' </summary>
    Private Function NormePointHauteur(ByVal Pt As PointF) As PointF
        Dim Ratio As Double
        Dim dist As Double

        Dim P As PointF

        dist = Base.MyIntersection.Distance(Position, Pt)

        Ratio = dist / Hauteur

        P = New PointF((Pt.X - Position.X) / Ratio, (Pt.Y - Position.Y) / Ratio)

        Return New PointF(Position.X + P.X, Position.Y + P.Y)
    End Function

    ''' <summary>
    ''' The other directions are 90° turns of the north vector, with y growing downward. With v =
    ''' (0, −10): Est gives Position + (10, 0), Ouest gives (−10, 0) and Sud gives (0, 10). Each
    ''' non-north call recomputes north.
    ''' </summary>
    Private Function GetPosition2Tranformed(ByVal TF As FlecheEnum) As PointF

        If TF <> FlecheEnum.Nord Then

            Dim PNord As PointF = GetPosition2Tranformed(FlecheEnum.Nord)
            Dim v As New PointF(PNord.X - Position.X, PNord.Y - Position.Y)
            Select Case TF

                Case FlecheEnum.Est
                    Return New PointF(Position.X - v.Y, Position.Y + v.X)

                Case FlecheEnum.Ouest
                    Return New PointF(Position.X + v.Y, Position.Y - v.X)

                Case FlecheEnum.Sud
                    Return New PointF(Position.X - v.X, Position.Y - v.Y)

            End Select

        Else
            Dim LL As MyTriPoint
            Dim P As PointF
            Dim LL2 As MyTriPoint

            ' Centre of the arrow, converted to real map coordinates and then to
            ' longitude/latitude.
            LL = Me.oC.GetReelCoordonneesFromPTPBox(Position)
            LL = Me.GetLongLat(LL)

            'Detection du nord reel
            P = Me.GetPoint2(Position, TF)

            LL2 = Me.oC.GetReelCoordonneesFromPTPBox(P)

            LL2 = Me.GetLongLat(LL2)

            Dim MPT As New MyProjectionTransform
            Dim tp As MyTriPoint
            Dim oProjC, oProjDest As IProjection

            oProjC = Me.oC.Projection.Clone

            ' The source matches the long/lat form that GetLongLat produces: projection 1000 in
            ' longitudes and latitudes, with the map's unit and angle unit.
            oProjC = Declarations.Projections.ProjByID(1000).Clone
            oProjC.TypeCoord = Me.oC.Projection.TypeCoord
            oProjC.Unite = Me.oC.Projection.Unite
            oProjC.AngleUnite = Me.oC.Projection.AngleUnite
            oProjC.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            oProjDest = oC.Projection.Clone

            MPT.ProjectionSource = oProjC
            MPT.ProjectionDestination = oProjDest

            ' Keeping the centre's longitude with the other point's latitude places the result on
            ' the centre's meridian, so once projected back it lies along true north from the
            ' centre.
            tp = New MyTriPoint(LL.X, LL2.Y)
            tp = MPT.Transform(tp)

            ' A projection that yields infinity makes the method return the origin point (0, 0).
            If Double.IsInfinity(tp.X) = False And Double.IsInfinity(tp.Y) = False Then

                ' Back to box coordinates, then shortened or stretched to exactly Hauteur from
                ' Position.
                P = NormePointHauteur(Me.oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(tp.X, tp.Y)))
                Return P
            Else
                Return New PointF(0, 0)
            End If


        End If


    End Function

    ''' <summary>
    ''' Converts a point from the map's projection to the longitude/latitude form that
    ''' GetPosition2Tranformed uses as its source.
    ''' </summary>
    Private Function GetLongLat(ByVal Pt As MyTriPoint) As MyTriPoint

        Dim mProjSrc, mProjDest As IProjection
        Dim mPT As New MyProjectionTransform
        mProjSrc = Me.Carte.Projection
        mProjDest = Declarations.Projections.ProjByID(1000)
        mProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

        Return Pt.GetTransfromProjection(mProjSrc, mProjDest)
    End Function

    ''' <summary>
    ''' Screen-aligned offsets with y growing downward, so north is Pt.Y − Hauteur. Any type not
    ''' listed leaves P at (0, 0).
    ''' </summary>
    Private Function GetPoint2(ByVal Pt As PointF, ByVal T As FlecheEnum) As PointF

        Dim Facteur As Single = Math.Sqrt(2) / 2 * FacteurDiago / 100

        Dim P As PointF

        Select Case T

            Case FlecheEnum.Est
                P = New PointF(Pt.X + Hauteur, Pt.Y)

            Case FlecheEnum.Nord
                P = New PointF(Pt.X, Pt.Y - Hauteur)

            Case FlecheEnum.Ouest
                P = New PointF(Pt.X - Hauteur, Pt.Y)

            Case FlecheEnum.Sud
                P = New PointF(Pt.X, Pt.Y + Hauteur)

            Case FlecheEnum.NordEst
                P = New PointF(Pt.X + Hauteur * Facteur, Pt.Y - Hauteur * Facteur)

            Case FlecheEnum.SudEst
                P = New PointF(Pt.X + Hauteur * Facteur, Pt.Y + Hauteur * Facteur)

            Case FlecheEnum.NordOuest
                P = New PointF(Pt.X - Hauteur * Facteur, Pt.Y - Hauteur * Facteur)

            Case FlecheEnum.SudOuest
                P = New PointF(Pt.X - Hauteur * Facteur, Pt.Y + Hauteur * Facteur)

        End Select

        Return P
    End Function

    ''' <summary>
    ''' Hit test against the full bounds, labels included. It returns False when there is no map, no
    ''' projection, or the arrow is hidden.
    ''' </summary>
    Public Function IsOnFleche(ByVal x As Integer, ByVal y As Integer) As Boolean

        If oC IsNot Nothing AndAlso oC.Projection IsNot Nothing AndAlso mIsAffiche = True Then
            Return GetBounds.Contains(x, y)
        End If

    End Function

    ''' <summary>
    ''' Returns the largest width or height among the four labels. It measures on a throwaway
    ''' 100×100 bitmap so it can run without a drawing surface, sets mTexte.MacroTexte as it goes,
    ''' and measures even when IsText is False.
    ''' </summary>
    Public Function GetDimensionTexte() As Single

        Dim T As Single = 0 'Dimension du texte
        Dim p As PointF 'Variables diverses
        'Creation d'un objet graphic

        Dim bm As New Bitmap(100, 100)

        Dim g As Graphics = Graphics.FromImage(bm)

        'Dimension texte
        mTexte.MacroTexte = Me.GetText(FlecheEnum.Est)
        Dim S As SizeF = mTexte.GetSize(g)

        T = Math.Max(S.Width, S.Height)

        mTexte.MacroTexte = Me.GetText(FlecheEnum.Ouest)
        S = mTexte.GetSize(g)
        T = Math.Max(T, S.Width)
        T = Math.Max(T, S.Height)

        mTexte.MacroTexte = Me.GetText(FlecheEnum.Nord)
        S = mTexte.GetSize(g)
        T = Math.Max(T, S.Width)
        T = Math.Max(T, S.Height)

        mTexte.MacroTexte = Me.GetText(FlecheEnum.Sud)
        S = mTexte.GetSize(g)
        T = Math.Max(T, S.Width)
        T = Math.Max(T, S.Height)

        g.Dispose()
        bm.Dispose()

        Return T

    End Function


    Public Function GetBounds() As Rectangle
        Dim Extension As Single

        Extension = GetDimensionTexte()

        ' Square centred on Position with half-side Hauteur + Extension, rounded to integers. For
        ' Position (200, 150), Hauteur 10 and a largest label of 12, the result is (178, 128, 44,
        ' 44).
        Return New Rectangle(Position.X - Hauteur - Extension, Position.Y - Hauteur - Extension, 2 * (Hauteur + Extension), 2 * (Hauteur + Extension))
    End Function

    ''' <summary>
    ''' Initiale takes the first letter of the enum name (E, N, O, S); InitialeAnglais swaps O for
    ''' W. Complet uses the whole name and CompletAnglais the English word. Any other text type
    ''' gives an empty string.
    ''' </summary>
    Private Function GetText(ByVal T As FlecheEnum) As String

        Select Case TypeText
            Case TextEnum.Initiale, TextEnum.InitialeAnglais
                Dim St As String
                St = T.ToString
                St = St.Substring(0, 1)
                If T = FlecheEnum.Ouest And TypeText = TextEnum.InitialeAnglais Then
                    St = "W"
                End If
                Return St
        End Select

        Select Case TypeText
            Case TextEnum.Complet
                Return T.ToString

            Case TextEnum.CompletAnglais
                Select Case T
                    Case FlecheEnum.Est
                        Return "East"

                    Case FlecheEnum.Nord
                        Return "North"

                    Case FlecheEnum.Ouest
                        Return "West"

                    Case FlecheEnum.Sud
                        Return "South"
                End Select
        End Select
        Return ""

    End Function

    ''' <summary>
    ''' Opens the dialog on this arrow. On OK, it copies the dialog's edited arrow back and returns
    ''' True. Without a projection, it shows a warning and returns False.
    ''' </summary>
    Public Function SetProprietes(ByVal oC As ICarte) As Boolean

        If Not oC.Projection Is Nothing Then
            Dim F As New Formes.Transformations.FlecheNord(Me)
            If F.ShowDialog = DialogResult.OK Then
                GetProprietesFrom(F.mFlecheNord)
                F.Dispose()
                Return True
            Else
                F.Dispose()
                Return False
            End If

        Else
            Config.LANGMESSAGES.GetAvertissement("Carte.150")
        End If

        Return False

    End Function

    ''' <summary>
    ''' Copies the settings field by field, with cloned text and colours; the frame flag and map
    ''' reference are left unchanged.
    ''' </summary>
    Private Sub GetProprietesFrom(ByVal F As MyFlecheNord)
        mIsAffiche = F.mIsAffiche
        mTexte = CType(F.mTexte.Clone, Dessin.MyTexte)
        mCol1 = CType(F.mCol1.Clone, Dessin.MyBackground)
        mCol2 = CType(F.mCol2.Clone, Dessin.MyBackground)
        Position = F.Position
        TypeFleche = F.TypeFleche
        Hauteur = F.Hauteur
        FacteurDiago = F.FacteurDiago
        IsText = F.IsText
        TypeText = F.TypeText
        mAncre = F.mAncre
    End Sub

    ''' <summary>
    ''' Text and colours are cloned, but the map reference is shared with the copy.
    ''' </summary>
    ''' <summary>
    ''' Scales the arrow's place, height and text by R, as the map does for its placed objects
    ''' when its scale changes.
    ''' </summary>
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
        Position = New PointF(CSng(Position.X * R), CSng(Position.Y * R))
        ' CInt rounds halves to even, so Hauteur 10 scaled by 1.25 becomes 12.
        Hauteur = CInt(Hauteur * R)
        If mTexte IsNot Nothing Then mTexte.ChangeRapportObjects(R)
    End Sub

    ''' <summary>
    ''' The copy also keeps the frame flag and shares the map, but starts with no dock manager or
    ''' frame area.
    ''' </summary>
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim F As New MyFlecheNord
        F.mIsAffiche = mIsAffiche
        F.mTexte = CType(mTexte.Clone, Dessin.MyTexte)
        F.mCol1 = CType(mCol1.Clone, Dessin.MyBackground)
        F.mCol2 = CType(mCol2.Clone, Dessin.MyBackground)
        F.Position = Position
        F.TypeFleche = TypeFleche
        F.Hauteur = Hauteur
        F.FacteurDiago = FacteurDiago
        F.IsText = IsText
        F.TypeText = TypeText
        F.mAncre = mAncre
        F.IsCadre = Me.mIsCadre
        F.mIsAffiche = mIsAffiche
        F.oC = oC

        Return F
    End Function

    ''' <summary>
    ''' One layer option, index 0, named by CalqueOptionName.
    ''' </summary>
    Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
        Return 1
    End Function

    Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                Return "Générales"
        End Select
        Return ""
    End Function

    Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
        Select Case Index
            Case 0
                ' The order matters: after the dialog succeeds, the manager redraws its layout,
                ' the map rebuilds its final bitmap, and then it repaints.
                If Me.SetProprietes(oC) Then

                    mManager.Redraw(oC, Me)

                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
        End Select

    End Sub

    Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
        ' Returns a blank bitmap of the requested size for every index.
        Dim BM As New Bitmap(W, H)

        Select Case Index
            Case 0

        End Select

        Return BM
    End Function

    Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
        Return 52
    End Function

    Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
        Return 52
    End Function

    Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
        ' Int floors, so x from 36 to 51 gives 0, x = 52 gives 1, and x = 20 gives −1.
        Return Int((x - 36) / 16)
    End Function

End Class
End Namespace
