' Draws and saves a map scale bar. The bar is split into nValues segments that alternate between
' two styles, with a value label above each segment boundary and the unit name to the right. Its
' length in pixels comes from three steps: project the map centre into the chosen unit, shift it
' by VFinal, and measure the screen distance between the two points. GetXML and SetXML write and
' read the settings as nested XML elements, and Clone, GetProprietesFrom and the ISerializable
' members copy them between instances. As an IDockable, it gives its anchor, frame and bounds to a
' dock manager, and it computes those bounds from Center and Size.
Imports System.Xml
Imports System.Xml.XPath
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Serialisation

Namespace Couches.Echelle
    <Serializable()>
    Partial Public Class MyEchelle
        Implements ICloneable
        Implements Runtime.Serialization.ISerializable
        Implements Base.Divers.IDockable
        Public mCalque As String
        Public mManager As Base.Divers.MyDockManager
        Public oC As Base.Divers.ICarte
        Public mAncre As Base.Divers.AncreEnum
        Public mIsCadre As Boolean
        Dim mCadreDispo As Rectangle

        Public mIsAffiche As Boolean

        ''' <summary>
        ''' Bar width as a fraction of the map width, worked out by SetWidthAndUnite. Draw measures
        ''' the pixel width again through GetWidth and does not read this field.
        ''' </summary>
        Public PctWidth As Single
        ''' <summary>
        ''' Map distance shown at the right end of the bar, in the unit held in Unit. For example,
        ''' 10 with kilometres gives labels up to 10.
        ''' </summary>
        Public VFinal As Single
        ''' <summary>
        ''' Number of segments. The bar gets nValues + 1 labels, so it must be at least 1 for the
        ''' divisions in Draw.
        ''' </summary>
        Public nValues As Integer
        ''' <summary>
        ''' Bar thickness in pixels. The bar runs from -Epaisseur/2 to +Epaisseur/2 around the
        ''' vertical centre.
        ''' </summary>
        Public Epaisseur As Integer
        ''' <summary>
        ''' Format string passed to the VB Format function for labels. When it is Nothing or empty,
        ''' plain ToString is used instead.
        ''' </summary>
        Public VFormat As String
        Public mTexte As MyTexteSimple
        Public mBack As MyPathBackground
        ''' <summary>
        ''' mCol1 and mCol2 fill alternate segments. The tick marks are always drawn with
        ''' mCol1.Bord.
        ''' </summary>
        Public mCol1 As MyPathBackground
        Public mCol2 As MyPathBackground

        Public Unit As IProjection.UniteLongueur

        ''' <summary>
        ''' Centre of the bar in the Graphics coordinates used by Draw. Center and Size also give
        ''' the hit-test and dock bounds.
        ''' </summary>
        Public Center As Point
        Public Size As Size

        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim sb As New Text.StringBuilder
            Dim s As String
            Dim es As String
            s = ""
            es = ""
            ' Builds one tab per nesting level. The strings s and es are not used in the output;
            ' MyXML does the indentation from niveau.
            For i As Integer = 1 To niveau
                s = s & vbTab
            Next
            es = s & vbTab
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
            End If
            MyXML.SetBaliseOuvre(sb, niveau, "Echelle")
            MyXML.SetBalise(sb, niveau + 1, "IsAffiche", Me.mIsAffiche.ToString)
            MyXML.SetBalise(sb, niveau + 1, "Ancre", Me.Ancre.ToString)
            MyXML.SetBalise(sb, niveau + 1, "Centre", MyXML.GetXMLPoint(Me.Center))
            MyXML.SetBalise(sb, niveau + 1, "Size", MyXML.GetXMLPoint(Me.Size))
            MyXML.SetBalise(sb, niveau + 1, "Epaisseur", Me.Epaisseur.ToString)
            MyXML.SetBalise(sb, niveau + 1, "NbValeurs", Me.nValues.ToString)
            MyXML.SetBalise(sb, niveau + 1, "Unite", Me.Unit.ToString)
            MyXML.SetBalise(sb, niveau + 1, "ValeurMax", Me.VFinal.ToString)
            MyXML.SetBalise(sb, niveau + 1, "Format", Me.VFormat.ToString)
            ' The text style writes its own element at the same depth. Each background style is
            ' wrapped in a named element so SetXML can tell the three apart.
            sb.Append(mTexte.GetXML(False, niveau + 1, False))

            MyXML.SetBaliseOuvre(sb, niveau + 1, "ArrierePlan")
            sb.Append(Me.mBack.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(sb, niveau + 1, "ArrierePlan")

            MyXML.SetBaliseOuvre(sb, niveau + 1, "Couleur1")
            sb.Append(Me.mCol1.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(sb, niveau + 1, "Couleur1")

            MyXML.SetBaliseOuvre(sb, niveau + 1, "Couleur2")
            sb.Append(Me.mCol2.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(sb, niveau + 1, "Couleur2")
            MyXML.SetBaliseFerme(sb, niveau, "Echelle")
            Return sb.ToString
        End Function

        Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
            Me.SetXML(It)
        End Sub

        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim t As XPathNodeIterator

            ' Each element is optional, so an absent one leaves the field as it was. A present but
            ' unparsable value makes TryParse write the type's default (False, 0 or the first enum
            ' value) into the field.
            t = It.Current.Select("IsAffiche")
            If t.MoveNext Then
                Boolean.TryParse(t.Current.Value, Me.mIsAffiche)
            End If

            t = It.Current.Select("Ancre")
            If t.MoveNext Then
                System.Enum.TryParse(t.Current.Value, True, Me.mAncre)
            End If

            t = It.Current.Select("Centre")
            If t.MoveNext Then
                Me.Center = MyXML.GetPointFromXML(t.Current.Value)
            End If

            t = It.Current.Select("Size")
            If t.MoveNext Then
                Me.Size = MyXML.GetSizeFromXML(t.Current.Value)
            End If

            t = It.Current.Select("NbValeurs")
            If t.MoveNext Then
                Integer.TryParse(t.Current.Value, Me.nValues)
            End If

            t = It.Current.Select("Unite")
            If t.MoveNext Then
                System.Enum.TryParse(t.Current.Value, True, Me.Unit)
            End If

            t = It.Current.Select("ValeurMax")
            If t.MoveNext Then
                Single.TryParse(t.Current.Value, Me.VFinal)
            End If

            t = It.Current.Select("Epaisseur")
            If t.MoveNext Then
                Integer.TryParse(t.Current.Value, Me.Epaisseur)
            End If

            t = It.Current.Select("Format")
            If t.MoveNext Then
                Me.VFormat = t.Current.Value
            End If

            t = It.Current.Select("TexteSimple")
            If t.MoveNext Then
                Me.mTexte.SetXML(t)
            End If

            ' The background styles are read from the Background child inside each wrapper
            ' element, matching the wrappers GetXML writes.
            t = It.Current.Select("ArrierePlan/Background")
            If t.MoveNext Then
                Me.mBack.SetXML(t)
            End If

            t = It.Current.Select("Couleur1/Background")
            If t.MoveNext Then
                Me.mCol1.SetXML(t)
            End If

            t = It.Current.Select("Couleur2/Background")
            If t.MoveNext Then
                Me.mCol2.SetXML(t)
            End If
        End Sub

        Public Sub SetWidthAndUnite()
            If Me.oC.Projection IsNot Nothing Then
                Dim mP As IProjection
                ' Unite is set on a clone so the map's own projection keeps its unit. Both
                ' directions of the transform go between the map projection and this unit-based
                ' copy.
                mP = Me.oC.Projection.Clone
                mP.Unite = Me.Unit
                Dim triC As MyTriPoint = oC.OrigineBounds.Centre.GetTransfromProjection(Me.oC.Projection, mP)


                ' Moves the centre VFinal units east in the unit projection and converts the
                ' result back. For example, with VFinal = 10 km, ll is the map point 10 km east of
                ' the centre.
                Dim triC2 As New MyTriPoint(triC.X + Me.VFinal, triC.Y)


                Dim ll As MyTriPoint = triC2.GetTransfromProjection(mP, Me.oC.Projection)

                Dim ptp As PointF = Me.oC.GetPTPBoxFromReelCoordonnees(Me.oC.OrigineBounds.Centre)
                Dim ptp2 As PointF = Me.oC.GetPTPBoxFromReelCoordonnees(ll)
                ' Example: if the two points are 150 px apart on a 600 px wide map, PctWidth is
                ' 0.25.
                Me.PctWidth = Stats.Distance(ptp, ptp2) / Me.oC.Bounds.Width
            End If
        End Sub

        ''' <summary>
        ''' Same projection round trip as SetWidthAndUnite, but returns the bar length in pixels,
        ''' rounded to Integer. It falls back to 10 px when the map has no projection.
        ''' </summary>
        Public Function GetWidth() As Integer
            If Me.oC.Projection IsNot Nothing Then
                Dim mP As IProjection
                mP = Me.oC.Projection.Clone
                mP.Unite = Me.Unit
                Dim triC As MyTriPoint = oC.OrigineBounds.Centre.GetTransfromProjection(Me.oC.Projection, mP)
                Dim triC2 As New MyTriPoint(triC.X + Me.VFinal, triC.Y)
                Dim ll As MyTriPoint = triC2.GetTransfromProjection(mP, Me.oC.Projection)
                Dim ptp As PointF = Me.oC.GetPTPBoxFromReelCoordonnees(Me.oC.OrigineBounds.Centre)
                Dim ptp2 As PointF = Me.oC.GetPTPBoxFromReelCoordonnees(ll)
                Return Stats.Distance(ptp, ptp2)
            Else
                Return 10
            End If
        End Function

        Public Sub Draw(ByVal g As Graphics)
            If oC Is Nothing Then
                Exit Sub
            End If
            If Not Me.IsAffiche Then
                Exit Sub
            End If

            ' Refreshes PctWidth for other users of the field; the drawing below uses wEchelle
            ' only.
            Me.SetWidthAndUnite()


            Dim wEchelle As Integer = Me.GetWidth

            If Me.mIsCadre Then
                ' The frame background is filled before the translation, so Bounds is used in the
                ' caller's coordinates. Its border is drawn last so it sits on top of the bar.
                mBack.Back.DrawRectangle(g, Me.Bounds)
            End If

            Dim o As Drawing2D.GraphicsState = g.Save()
            ' From here on, the bar is drawn centred on the origin, which is Center.
            g.TranslateTransform(Me.Center.X, Me.Center.Y)
            For i As Integer = 1 To nValues

                Dim x1, x2, l As Integer
                ' Both ends come from the same formula and are converted to Integer, so
                ' neighbouring segments share exact edges with no gaps. Example: width 100 and 4
                ' segments give x1 = -50, x2 = -25 for i = 1, and x1 = 25, x2 = 50 for i = 4.
                x1 = -wEchelle / 2 + wEchelle * (i - 1) / Me.nValues
                x2 = -wEchelle / 2 + wEchelle * i / Me.nValues
                l = x2 - x1
                Dim r1 As New RectangleF(x1, -Me.Epaisseur / 2, l, Me.Epaisseur)
                If i = 1 Then
                    ' Ticks run from the bar's middle line upward. The segment rectangle drawn
                    ' afterwards covers the part inside the bar, so only 2 px show above the bar
                    ' at the outer ends and 1 px at inner boundaries.
                    mCol1.Bord.DrawLine(g, x1, 0, x1, CInt(-Me.Epaisseur / 2 - 2))
                End If
                If i = Me.nValues Then
                    mCol1.Bord.DrawLine(g, x2, 0, x2, CInt(-Me.Epaisseur / 2 - 2))
                Else
                    mCol1.Bord.DrawLine(g, x2, 0, x2, CInt(-Me.Epaisseur / 2 - 1))
                End If
                ' Int(i / 2) = i / 2 is true for even i, because / is floating division. So
                ' segments 2, 4, … use mCol1, and the first segment uses mCol2.
                If Int(i / 2) = i / 2 Then
                    mCol1.Back.DrawRectangle(g, r1)
                    mCol1.Bord.DrawRectangle(g, r1)
                Else
                    mCol2.Back.DrawRectangle(g, r1)
                    mCol2.Bord.DrawRectangle(g, r1)
                End If
            Next

            Dim [aS] As New ArrayList
            ' In VB, comparing a String to Nothing with = treats Nothing as the empty string, so
            ' an empty format also takes this branch. Example: VFinal = 10 and nValues = 4 give 0,
            ' 2.5, 5, 7.5 and 10 (decimal sign depends on culture).
            If Me.VFormat = Nothing Then
                For i As Integer = 0 To Me.nValues
                    [aS].Add((VFinal * i / nValues).ToString)
                Next
            Else
                For i As Integer = 0 To Me.nValues
                    [aS].Add(Format((VFinal * i / nValues), Me.VFormat))
                Next
            End If

            For i As Integer = 0 To [aS].Count - 1
                Dim SizeText As SizeF = g.MeasureString([aS](i), mTexte.F)
                ' Each label is centred on boundary i and set 4 px above the top of the bar. With
                ' width 100 and 4 segments, label 2 is centred on x = 0.
                Dim r2 As New Rectangle(-wEchelle / 2 - SizeText.Width / 2 + wEchelle * (i) / Me.nValues, _
                                        -Me.Epaisseur / 2 - 4 - SizeText.Height, _
                                        SizeText.Width, _
                                        SizeText.Height)
                mTexte.DrawLegende(g, [aS](i), r2)
            Next

            Dim U As String = MyProjectionFactory.ToStringUnite(Me.Unit)
            Dim s As SizeF = g.MeasureString(U, Me.mTexte.F)
            ' The unit name sits just past the right end of the bar, offset by the thickness, and
            ' is centred vertically on the bar.
            Dim r3 As New Rectangle(wEchelle / 2 + Me.Epaisseur - 1, -s.Height / 2, s.Width + 2, s.Height)
            mTexte.DrawLegende(g, U, r3)

            ' Restores the untranslated transform before the frame border is drawn in the caller's
            ' coordinates.
            g.Restore(o)

            If Me.mIsCadre Then
                Me.mBack.Bord.DrawRectangle(g, Me.Bounds)
            End If
        End Sub
        Private Function GetShortUnite(ByVal U As IProjection.UniteLongueur) As String
            Return MyProjectionFactory.ToStringUnite(U)
        End Function

        ''' <summary>
        ''' Hit test against the Center/Size rectangle. A hidden bar never reports a hit.
        ''' </summary>
        Public Function IsOnEchelle(ByVal x As Integer, ByVal y As Integer) As Boolean
            If Me.mIsAffiche Then
                Dim r As New Rectangle(Me.Center.X - Me.Size.Width / 2, Me.Center.Y - Me.Size.Height / 2, Me.Size.Width, Me.Size.Height)
                Return r.Contains(x, y)
            Else
                Return False
            End If
        End Function

        Public Function GetBounds() As Rectangle
            ' Halving Size gives a Double that is rounded back to Integer. Example: Center (100,
            ' 50) and Size (80, 20) give Rectangle(60, 40, 80, 20).
            Dim r As New Rectangle(Me.Center.X - Me.Size.Width / 2, Me.Center.Y - Me.Size.Height / 2, Me.Size.Width, Me.Size.Height)
            Return r
        End Function

        Public Sub GetProprietesFromGroupe(ByVal g As Base.Divers.MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe
            Me.mAncre = g.mAncre
            ' Takes the anchor and the legend's text and background styles from the group. The
            ' styles are cloned so later edits to the group do not change this bar.
            Me.mTexte = g.mLeg.mT.Clone
            Me.mBack = g.mLeg.mBack.Clone
        End Sub

        Public Sub SetAncrage(ByVal A As Base.Divers.AncreEnum) Implements Base.Divers.IDockable.SetAncrage
            ' The select looks at the old anchor before mAncre is overwritten, so it can compare
            ' old against new. Afterwards the dock manager recomputes the layout of its docked
            ' items.
            Select Case Me.mAncre
                Case Base.Divers.AncreEnum.Haut, Base.Divers.AncreEnum.Bas
                    If Not (A = Base.Divers.AncreEnum.Bas Or A = Base.Divers.AncreEnum.Haut) Then
                        Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
                    End If
                Case Base.Divers.AncreEnum.Gauche, Base.Divers.AncreEnum.Droite
                    If Not (A = Base.Divers.AncreEnum.Gauche Or A = Base.Divers.AncreEnum.Droite) Then
                        Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
                    End If
            End Select
            Me.mAncre = A
            DockManager.RecalculAncrage()
        End Sub

#Region "Interface"


        Public Property IsAffiche As Boolean Implements Base.Divers.IDockable.IsAffiche
            Get
                Return mIsAffiche
            End Get
            Set(value As Boolean)
                mIsAffiche = value
            End Set
        End Property

        Public Property IsCadre As Boolean Implements Base.Divers.IDockable.IsCadre
            Get
                Return Me.mIsCadre
            End Get
            Set(ByVal value As Boolean)
                Me.mIsCadre = value
            End Set
        End Property

        Public Property Carte As Base.Divers.ICarte Implements Base.Divers.IDockable.Carte
            Get
                Return Me.oC
            End Get
            Set(ByVal value As Base.Divers.ICarte)
                Me.oC = value
            End Set
        End Property
        Public Property CadreDispo As System.Drawing.Rectangle Implements Base.Divers.IDockable.CadreDispo
            Get
                Return mCadreDispo
            End Get
            Set(ByVal value As System.Drawing.Rectangle)
                mCadreDispo = value
            End Set
        End Property

        Public Property DockManager As Base.Divers.MyDockManager Implements Base.Divers.IDockable.DockManager
            Get
                Return Me.mManager
            End Get
            Set(ByVal value As Base.Divers.MyDockManager)
                Me.mManager = value
            End Set
        End Property

        Public Property Calque As String Implements Base.Divers.IDockable.Calque
            Get
                ' The getter returns the fixed layer name "ECHELLE"; a value set is stored in
                ' mCalque only.
                Return "ECHELLE"
            End Get
            Set(ByVal value As String)
                Me.mCalque = value
            End Set
        End Property

        Public Property Ancre As Base.Divers.AncreEnum Implements Base.Divers.IDockable.Ancre
            Get
                Return Me.mAncre
            End Get
            Set(ByVal value As Base.Divers.AncreEnum)
                Me.mAncre = value
            End Set
        End Property

        Public Property Bounds As Rectangle Implements Base.Divers.IDockable.Bounds
            Get
                ' Computed from Center and Size on every read.
                Return GetBounds()
            End Get
            Set(ByVal value As Rectangle)
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Copies geometry and style from another scale bar, cloning the drawing styles so the two
        ''' bars do not share them. The map, dock manager and IsCadre are not copied.
        ''' </summary>
        Public Sub GetProprietesFrom(ByVal It As MyEchelle)
            Me.PctWidth = It.PctWidth
            Me.nValues = It.nValues
            Me.VFinal = It.VFinal
            Me.Unit = It.Unit
            Me.Center = It.Center
            Me.Size = It.Size
            Me.Epaisseur = It.Epaisseur
            Me.nValues = It.nValues
            Me.mTexte = It.mTexte.Clone
            Me.mBack = It.mBack.Clone
            Me.mCol1 = It.mCol1.Clone
            Me.mCol2 = It.mCol2.Clone
            Me.VFormat = It.VFormat

            Me.mAncre = It.mAncre
            Me.mIsAffiche = It.mIsAffiche

        End Sub
        ''' <summary>
        ''' Unlike GetProprietesFrom, this also copies IsCadre and the map reference. The map is
        ''' shared, not cloned, so the copy draws against the same map.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim g As New MyEchelle
            g.PctWidth = Me.PctWidth
            g.nValues = Me.nValues
            g.VFinal = Me.VFinal
            g.Unit = Me.Unit
            g.Center = Me.Center
            g.Size = Me.Size
            g.Epaisseur = Me.Epaisseur
            g.nValues = Me.nValues
            g.mTexte = Me.mTexte.Clone
            g.mBack = Me.mBack.Clone
            g.mCol1 = Me.mCol1.Clone
            g.mCol2 = Me.mCol2.Clone
            g.VFormat = Me.VFormat

            g.mAncre = Me.mAncre
            g.IsCadre = mIsCadre
            g.mIsAffiche = Me.mIsAffiche

            g.oC = Me.oC
            Return g
        End Function
#Region "Serialize"


        Protected Sub New( _
            ByVal info As Runtime.Serialization.SerializationInfo, _
            ByVal context As Runtime.Serialization.StreamingContext)
            ' The parameterless constructor runs first, so defaults are in place before
            ' MySerialiseur fills in the stored values.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
            ' Serialization of the fields is left to MySerialiseur, matching the constructor
            ' above.
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region

    End Class

End Namespace
