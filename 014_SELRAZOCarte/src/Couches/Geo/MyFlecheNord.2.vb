' Draws a north-arrow map overlay and saves and restores its settings. On the live map it finds
' where north points at the arrow's position through the map projection, derives east, south and
' west by rotating that direction, builds a two-tone compass rose from triangles and labels the
' four cardinal points. Drawing runs Draw, then GetPosition2Tranformed (map) or GetPoint2
' (preview), then the polygon build, then DrawText. GetBounds sizes a square from Hauteur plus the
' largest label, and that square serves hit testing, the optional frame and docking.
' GetXML/SetXML, Clone, GetProprietesFrom and the serialization constructor each copy the same
' state.
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.DProjection.MyProjectionsCollection
Imports SELRAZO.Carte.Base.MyIntersection
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.MyUtilities
Imports SELRAZO.Graph
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Serialisation

Namespace Couches.Geo
    <Serializable()> _
Partial Public Class MyFlecheNord
        Implements ICloneable
        Implements Runtime.Serialization.ISerializable
        Implements SELRAZO.Carte.Base.Divers.ICalque
        Implements Base.Divers.IDockable

        Public mBack As MyPathBackground

        ''' <summary>
        ''' Writes the settings as nested elements indented by niveau: scalar values one level below
        ''' FlecheNord, and each style object two levels below inside a container element
        ''' (ArrierePlan, Couleur1, Couleur2). SetXML selects these same container paths. With
        ''' niveau = 1, FlecheNord sits at level 1, Hauteur at level 2 and the background's own
        ''' content at level 3. IsHeader prefixes the XML declaration and a blank line.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim str As New Text.StringBuilder
            Dim rBalise1, rBalise2 As String
            rBalise1 = ""
            rBalise2 = ""
            For i As Integer = 1 To niveau
                rBalise1 &= vbTab
            Next
            rBalise2 = rBalise1 & vbTab
            If IsHeader Then str.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)
            MyXML.SetBaliseOuvre(str, niveau, "FlecheNord")
            MyXML.SetBalise(str, niveau + 1, "IsAffiche", mIsAffiche.ToString)
            MyXML.SetBalise(str, niveau + 1, "Ancre", Ancre.ToString)
            MyXML.SetBalise(str, niveau + 1, "Position", MyXML.GetXMLPointF(Position))
            MyXML.SetBalise(str, niveau + 1, "Hauteur", Hauteur.ToString)
            MyXML.SetBalise(str, niveau + 1, "FacteurDiago", FacteurDiago.ToString)
            MyXML.SetBalise(str, niveau + 1, "IsText", IsText.ToString)
            MyXML.SetBalise(str, niveau + 1, "TypeFleche", TypeFleche.ToString)
            MyXML.SetBalise(str, niveau + 1, "TypeText", TypeText.ToString)

            ' The text style is written without a container element; SetXML reads it back from a
            ' TexteSimple element.
            str.Append(mTexte.GetXML(False, niveau + 1, False))
            MyXML.SetBaliseOuvre(str, niveau + 1, "ArrierePlan")
            str.Append(mBack.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(str, niveau + 1, "ArrierePlan")
            MyXML.SetBaliseOuvre(str, niveau + 1, "Couleur1")
            str.Append(mCol1.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(str, niveau + 1, "Couleur1")
            MyXML.SetBaliseOuvre(str, niveau + 1, "Couleur2")
            str.Append(mCol2.GetXML(False, niveau + 2))
            MyXML.SetBaliseFerme(str, niveau + 1, "Couleur2")

            MyXML.SetBaliseFerme(str, niveau, "FlecheNord")
            Return str.ToString
        End Function
        ''' <summary>
        ''' Delegates to SetXML, so loading a style also restores the position and display flags.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As Xml.XPath.XPathNodeIterator)
            SetXML(It)
        End Sub

        ''' <summary>
        ''' Every element is optional: a missing one leaves the current field unchanged. A present
        ''' but unreadable value is still handed to TryParse, which sets the field to False, 0 or
        ''' the enum's zero value. Enum names are matched case-insensitively.
        ''' </summary>
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            Dim ItChild As Xml.XPath.XPathNodeIterator
            ItChild = It.Current.Select("IsAffiche")
            If ItChild.MoveNext Then Boolean.TryParse(ItChild.Current.Value, mIsAffiche)
            ItChild = It.Current.Select("IsText")
            If ItChild.MoveNext Then Boolean.TryParse(ItChild.Current.Value, IsText)
            ItChild = It.Current.Select("Ancre")
            If ItChild.MoveNext Then [Enum].TryParse(Of AncreEnum)(ItChild.Current.Value, True, mAncre)
            ItChild = It.Current.Select("TypeFleche")
            If ItChild.MoveNext Then [Enum].TryParse(Of FlecheEnum)(ItChild.Current.Value, True, TypeFleche)
            ItChild = It.Current.Select("TypeText")
            If ItChild.MoveNext Then [Enum].TryParse(Of TextEnum)(ItChild.Current.Value, True, TypeText)
            ItChild = It.Current.Select("Hauteur")
            If ItChild.MoveNext Then Integer.TryParse(ItChild.Current.Value, Hauteur)
            ItChild = It.Current.Select("FacteurDiago")
            If ItChild.MoveNext Then Integer.TryParse(ItChild.Current.Value, FacteurDiago)
            ItChild = It.Current.Select("Position")
            If ItChild.MoveNext Then Position = MyXML.GetPointFFromXML(ItChild.Current.Value)

            ItChild = It.Current.Select("TexteSimple")
            If ItChild.MoveNext Then mTexte.SetXML(ItChild)
            ' The paths include the container elements written by GetXML, so both methods must be
            ' changed together.
            ItChild = It.Current.Select("ArrierePlan/Background")
            If ItChild.MoveNext Then mBack.SetXML(ItChild)
            ItChild = It.Current.Select("Couleur1/Background")
            If ItChild.MoveNext Then mCol1.SetXML(ItChild)
            ItChild = It.Current.Select("Couleur2/Background")
            If ItChild.MoveNext Then mCol2.SetXML(ItChild)

        End Sub
        ''' <summary>
        ''' Takes the anchor, text style and background from the group's legend. The style objects
        ''' are cloned, so later edits to the group do not change this arrow.
        ''' </summary>
        Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements Base.Divers.IDockable.GetProprietesFromGroupe
            mAncre = g.mAncre
            mTexte = g.mLeg.mT.Clone
            mBack = g.mLeg.mBack.Clone
        End Sub
        ''' <summary>
        ''' When the anchor moves from the top/bottom pair to a side, or the reverse, a rectangle
        ''' with width or height divided by three is passed to Bounds. For example, a width of 90
        ''' becomes 30. The new anchor is stored before RecalculAncrage so the manager lays out with
        ''' the new side. DockManager must already be set.
        ''' </summary>
        Public Sub SetAncrage(ByVal A As AncreEnum) Implements Base.Divers.IDockable.SetAncrage
            Select Case mAncre
                Case AncreEnum.Haut, AncreEnum.Bas
                    If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                        Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width / 3, Bounds.Height)
                    End If
                Case AncreEnum.Gauche, AncreEnum.Droite
                    If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                        Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, Bounds.Height / 3)
                    End If
            End Select

            mAncre = A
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
        Public Property Carte() As ICarte Implements Base.Divers.IDockable.Carte
            Get
                Return oC
            End Get
            Set(ByVal value As ICarte)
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
        Public Property DockManager() As MyDockManager Implements Base.Divers.IDockable.DockManager
            Get
                Return mManager
            End Get
            Set(ByVal value As MyDockManager)
                mManager = value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns a fixed layer name whatever was last assigned.
        ''' </summary>
        Public Property Calque() As String Implements Base.Divers.IDockable.Calque
            Get
                Return "FLECHE NORD"
            End Get
            Set(ByVal value As String)
                mCalque = value
            End Set
        End Property
        Public Property Ancre() As AncreEnum Implements Base.Divers.IDockable.Ancre
            Get
                Return mAncre
            End Get
            Set(ByVal value As AncreEnum)
                mAncre = value
            End Set
        End Property
        ''' <summary>
        ''' Recomputed on each read through GetBounds, which measures the labels every time.
        ''' </summary>
        Public Property Bounds() As Rectangle Implements Base.Divers.IDockable.Bounds
            Get
                Return GetBounds()
            End Get
            Set(ByVal value As Rectangle)
            End Set
        End Property
        ''' <summary>
        ''' The map reference is stored before the checks, so GetPosition2Tranformed and GetLongLat
        ''' use the latest map even if this call draws nothing. Without a projection or when hidden,
        ''' nothing is drawn.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal oC As ICarte)
            Me.oC = oC
            If oC.Projection Is Nothing Then Exit Sub
            If mIsAffiche = False Then Exit Sub
            Draw(g, Position, False)
        End Sub
        ''' <summary>
        ''' IsApercu selects fixed screen directions instead of projected ones. The frame fill is
        ''' painted first and its border last, so the rose sits between them.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pt As PointF, ByVal IsApercu As Boolean)
            g.SmoothingMode = SmoothingMode.HighQuality
            Dim Diago As Single
            Dim vN As PointF, vS As PointF, vE As PointF, vO As PointF
            Dim pN As PointF, pS As PointF, pE As PointF, pO As PointF

            ' The frame is built around Position, not Pt, so in a preview it stays where the
            ' stored position would place it.
            Dim P As Rectangle = GetBounds()

            If mIsCadre Then mBack.Back.DrawRectangle(g, P)

            ' With FacteurDiago = 50, Diago ≈ 0.354. For vN = (0,-40) and vE = (40,0), ptNE = Pt +
            ' (14.1,-14.1), which is 20 px from the centre: half the arm length. FacteurDiago is
            ' thus the inner vertex distance as a percent of Hauteur when the arms are equal and
            ' perpendicular.
            Diago = Math.Sqrt(2) / 2 * FacteurDiago / 100


            ' The preview needs no projection and points north straight up. The map case follows
            ' the meridian through Position.
            If IsApercu Then
                pE = GetPoint2(Pt, FlecheEnum.Est)
                pN = GetPoint2(Pt, FlecheEnum.Nord)
                pS = GetPoint2(Pt, FlecheEnum.Sud)
                pO = GetPoint2(Pt, FlecheEnum.Ouest)
            Else
                pE = GetPosition2Tranformed(FlecheEnum.Est)
                pN = GetPosition2Tranformed(FlecheEnum.Nord)
                pS = GetPosition2Tranformed(FlecheEnum.Sud)
                pO = GetPosition2Tranformed(FlecheEnum.Ouest)
            End If

            '1= Origine => Sommet de la fleche
            'Fleche Nord:
            vN = New PointF(pN.X - Pt.X, pN.Y - Pt.Y)

            'Fleche Sud:
            vS = New PointF(pS.X - Pt.X, pS.Y - Pt.Y)

            'Fleche Est:
            vE = New PointF(pE.X - Pt.X, pE.Y - Pt.Y)

            'Fleche Ouest:
            vO = New PointF(pO.X - Pt.X, pO.Y - Pt.Y)

            Dim ptE2, ptO2, ptS2, ptN2 As PointF, ptNE, ptNO, ptSE, ptSO As PointF

            'Positionnement des Textes
            ptE2 = New PointF(pE.X + 10, pE.Y)
            ptO2 = New PointF(pO.X - 10, pO.Y)
            ptN2 = New PointF(pN.X, pN.Y - 10)
            ptS2 = New PointF(pS.X, pS.Y + 10)

            ' Inner vertices between neighbouring arms: the sum of two tip vectors scaled by
            ' Diago, measured from the centre.
            ptNE = New PointF(Pt.X + (vN.X + vE.X) * Diago, Pt.Y + (vN.Y + vE.Y) * Diago)
            ptNO = New PointF(Pt.X + (vN.X + vO.X) * Diago, Pt.Y + (vN.Y + vO.Y) * Diago)
            ptSE = New PointF(Pt.X + (vS.X + vE.X) * Diago, Pt.Y + (vS.Y + vE.Y) * Diago)
            ptSO = New PointF(Pt.X + (vS.X + vO.X) * Diago, Pt.Y + (vS.Y + vO.Y) * Diago)


            Select Case TypeFleche
                Case FlecheEnum.Est

                Case FlecheEnum.Ouest

                Case FlecheEnum.Nord

                Case FlecheEnum.Sud

                Case FlecheEnum.EstOuest

                Case FlecheEnum.NordSud

                Case FlecheEnum.NSEO

                ' Each arm is split into two triangles (centre, side vertex, tip). GP1 takes the
                ' counter-clockwise half of every arm (the north arm's west half, the east arm's
                ' north half, and so on) and GP2 the other half. Filling them with mCol1 and mCol2
                ' gives the two-tone shading.
                Case FlecheEnum.RoseDesVent
                    'Fleches Part 1
                    Dim GP1, GP2 As GraphicsPath
                    Dim myMatr As Matrix
                    GP1 = New GraphicsPath : GP2 = New GraphicsPath
                    myMatr = New Matrix
                    ' The paths are moved so the centre sits at the origin, and the graphics
                    ' transform moves them back. This lets RotateTransform turn the rose about its
                    ' own centre rather than the surface origin.
                    myMatr.Translate(-Pt.X, -Pt.Y)
                    Dim tPts(2) As PointF
                    'Path1
                    tPts(0) = Pt : tPts(1) = ptNO : tPts(2) = pN
                    GP1.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptNE : tPts(2) = pE
                    GP1.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptSE : tPts(2) = pS
                    GP1.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptSO : tPts(2) = pO
                    GP1.AddPolygon(tPts)


                    tPts(0) = Pt : tPts(1) = ptNE : tPts(2) = pN
                    GP2.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptSE : tPts(2) = pE
                    GP2.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptSO : tPts(2) = pS
                    GP2.AddPolygon(tPts) : tPts(0) = Pt : tPts(1) = ptNO : tPts(2) = pO
                    GP2.AddPolygon(tPts)

                    GP1.Transform(myMatr)
                    GP2.Transform(myMatr)


                    'Diag
                    Dim gS As Drawing2D.GraphicsState
                    'On dessine la fleche Diagonale
                    gS = g.Save
                    g.TranslateTransform(Pt.X, Pt.Y)
                    g.RotateTransform(45)
                    g.ScaleTransform(0.75, 0.75)
                    mCol1.Back.Draw(g, GP1)
                    mCol2.Back.Draw(g, GP2)
                    ' Both halves are outlined with mCol1's border, so the outline colour does not
                    ' depend on mCol2.
                    mCol1.Bord.Draw(g, GP1, True)
                    mCol1.Bord.Draw(g, GP2, True)
                    g.Restore(gS)

                    ' The second pass draws the full-size, unrotated rose over the diagonal one.
                    gS = g.Save
                    g.TranslateTransform(Pt.X, Pt.Y)
                    mCol1.Back.Draw(g, GP1)
                    mCol2.Back.Draw(g, GP2)
                    mCol1.Bord.Draw(g, GP1, True)
                    mCol1.Bord.Draw(g, GP2, True)
                    g.Restore(gS)
                    GP1.Dispose() : GP2.Dispose() : myMatr.Dispose()

                    ' Labels are drawn after the shapes so they stay on top; DrawText returns at
                    ' once when IsText is off.
                    DrawText(g, GetText(FlecheEnum.Est), ptE2)
                    DrawText(g, GetText(FlecheEnum.Ouest), ptO2)
                    DrawText(g, GetText(FlecheEnum.Nord), ptN2)
                    DrawText(g, GetText(FlecheEnum.Sud), ptS2)

                Case FlecheEnum.NordEst

                Case FlecheEnum.NordOuest

                Case FlecheEnum.SudOuest

            End Select

            If mIsCadre Then mBack.Bord.DrawRectangle(g, P)

        End Sub
        ''' <summary>
        ''' Writes the label into the shared mTexte before drawing, so mTexte keeps the last label
        ''' drawn.
        ''' </summary>
        Private Sub DrawText(ByVal g As Graphics, ByVal Text As String, ByVal Pt As PointF)
            If IsText = False Then Return
            mTexte.MacroTexte = Text
            mTexte.Draw(g, Pt.X, Pt.Y)
        End Sub
        ''' <summary>
        ''' Entry point for dialogs: draws at any point with screen axes and never reads the map
        ''' projection.
        ''' </summary>
        Public Sub DrawApercu(ByVal g As Graphics, ByVal Pt As PointF)
            g.SmoothingMode = SmoothingMode.HighQuality
            Draw(g, Pt, True)
        End Sub
        ''' <summary>
        ''' Rescales the vector from Position to Pt to length Hauteur, keeping its direction.
        ''' Example: Position (100,100), Pt (100,40): dist 60, Hauteur 30, tte 2, v = (0,-30),
        ''' result (100,70). If Pt equals Position, dist is 0 and the coordinates become NaN.
        ''' </summary>
        Private Function NormePointHauteur(ByVal Pt As PointF) As PointF
            'Mesure la distantce du point courant par rapport a l'origine
            Dim dist As Double = Distance(Position, Pt)
            Dim v As PointF
            'Calcule la TTE en fonction de cette distance
            Dim tte As Double = dist / Hauteur
            'Calcule le vecteur cartésien en 2 dim, positionné a 
            'distance Hauteur du point diagonal... cool ! 
            v.X = (Pt.X - Position.X) / tte
            v.Y = (Pt.Y - Position.Y) / tte

            'Retourne le point final
            Dim p As New PointF(Position.X + v.X, Position.Y + v.Y)

            Return p
        End Function
        ''' <summary>
        ''' Only north is found through the projection; the other three directions rotate the north
        ''' vector by quarter turns in screen axes, where y grows downward. With vnord = (0,-30):
        ''' east (30,0), west (-30,0), south (0,30).
        ''' </summary>
        Private Function GetPosition2Tranformed(ByVal TF As FlecheEnum) As PointF
            If TF <> FlecheEnum.Nord Then
                Dim dndp As PointF
                dndp = GetPosition2Tranformed(FlecheEnum.Nord)
                Dim vnord As New PointF(dndp.X - Position.X, dndp.Y - Position.Y)

                Select Case TF
                    Case FlecheEnum.Est
                        Return New PointF(Position.X - vnord.Y, Position.Y + vnord.X)
                    Case FlecheEnum.Ouest
                        Return New PointF(Position.X + vnord.Y, Position.Y - vnord.X)
                    Case FlecheEnum.Sud
                        Return New PointF(Position.X - vnord.X, Position.Y - vnord.Y)
                End Select

                ' Any other arrow type, including the diagonals, gets the default point (0,0).
                Return Nothing
            Else
                'Calcul du Nord
                Dim bdpP, dndp, dxdp, bdxdp As MyTriPoint
                bdpP = oC.GetReelCoordonneesFromPTPBox(Position)
                dndp = GetLongLat(bdpP)
                'Fin calcul du nord

                Dim ptdx As PointF
                ptdx = GetPoint2(Position, TF)
                'Debut calcul X
                bdxdp = oC.GetReelCoordonneesFromPTPBox(ptdx)
                dxdp = GetLongLat(bdxdp)

                Dim TT As New MyProjectionTransform
                Dim PS, projO As IProjection
                projO = oC.Projection.Clone
                PS = Projections.ProjByID(1000).Clone
                ' The geographic projection copies the map's unit settings but always works in
                ' degrees, matching GetLongLat's output.
                PS.TypeCoord = oC.Projection.TypeCoord : PS.Unite = oC.Projection.Unite : PS.AngleUnite = oC.Projection.AngleUnite
                PS.TypeCoord = IProjection.TypeCoordonnees.Degree
                TT.ProjectionSource = PS : TT.ProjectionDestination = oC.Projection.Clone
                Dim mtp As New MyTriPoint(dndp.X, dxdp.Y)
                Dim btp As MyTriPoint

                btp = TT.Transform(mtp)
                ' An infinite result means the point could not be projected back onto the map; the
                ' tip then falls back to (0,0). Otherwise the screen point is rescaled to exactly
                ' Hauteur from the centre.
                If Not (Double.IsInfinity(btp.X) Or Double.IsInfinity(btp.Y)) Then
                    ptdx = NormePointHauteur(oC.GetPTPBoxFromReelCoordonnees(New MyTriPoint(btp.X, btp.Y)))
                    Return ptdx
                Else
                    Return New PointF(0, 0)
                End If
            End If
        End Function
        ''' <summary>
        ''' Converts a point in map coordinates to the geographic projection 1000 expressed in
        ''' degrees. It reads the projection through Carte, so a map must already be assigned.
        ''' </summary>
        Private Function GetLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
            Dim TT As New MyProjectionTransform
            Dim PS, PD As IProjection
            PS = Carte.Projection
            PD = Projections.ProjByID(1000)
            PD.TypeCoord = IProjection.TypeCoordonnees.Degree

            Return Pt.GetTransfromProjection(PS, PD)
        End Function
        ''' <summary>
        ''' Tip positions in screen axes with y growing downward, so north subtracts Hauteur.
        ''' Diagonal tips are Hauteur scaled by the same factor as Diago in Draw. Values not listed
        ''' return the default point.
        ''' </summary>
        Private Function GetPoint2(ByVal Pt As PointF, ByVal T As FlecheEnum) As PointF
            Dim Diag As Single
            Diag = Math.Sqrt(2) / 2 * FacteurDiago / 100

            Select Case T
                Case FlecheEnum.Est
                    Return New PointF(Pt.X + Hauteur, Pt.Y)
                Case FlecheEnum.Nord
                    Return New PointF(Pt.X, Pt.Y - Hauteur)
                Case FlecheEnum.Ouest
                    Return New PointF(Pt.X - Hauteur, Pt.Y)
                Case FlecheEnum.Sud
                    Return New PointF(Pt.X, Pt.Y + Hauteur)
                Case FlecheEnum.NordEst
                    Return New PointF(Pt.X + Hauteur * Diag, Pt.Y - Hauteur * Diag)
                Case FlecheEnum.SudEst
                    Return New PointF(Pt.X + Hauteur * Diag, Pt.Y + Hauteur * Diag)
                Case FlecheEnum.NordOuest
                    Return New PointF(Pt.X - Hauteur * Diag, Pt.Y - Hauteur * Diag)
                Case FlecheEnum.SudOuest
                    Return New PointF(Pt.X - Hauteur * Diag, Pt.Y + Hauteur * Diag)
            End Select

        End Function
        ''' <summary>
        ''' Nothing in a Boolean function yields False, so an arrow with no map, no projection or
        ''' hidden is never hit. The test uses the square bounds, not the rose's shape.
        ''' </summary>
        Public Function IsOnFleche(ByVal x As Integer, ByVal y As Integer) As Boolean
            If oC Is Nothing OrElse oC.Projection Is Nothing OrElse mIsAffiche = False Then Return Nothing
            Return GetBounds().Contains(x, y)
        End Function
        ''' <summary>
        ''' Measures the four labels with the current text style on a scratch bitmap and returns the
        ''' largest width or height. It ignores IsText, so label space is reserved even when labels
        ''' are hidden. It also leaves the south label in mTexte.
        ''' </summary>
        Public Function GetDimensionTexte() As Single
            Dim Bmp As New Bitmap(100, 100), g As Graphics
            Dim R As Single = 0, s As SizeF

            g = Graphics.FromImage(Bmp)
            mTexte.MacroTexte = GetText(FlecheEnum.Est)
            s = mTexte.GetSize(g)
            R = Math.Max(s.Width, s.Height)
            mTexte.MacroTexte = GetText(FlecheEnum.Ouest)
            s = mTexte.GetSize(g)
            R = Math.Max(R, s.Width)
            R = Math.Max(R, s.Height)
            mTexte.MacroTexte = GetText(FlecheEnum.Nord)
            s = mTexte.GetSize(g)
            R = Math.Max(R, s.Width)
            R = Math.Max(R, s.Height)
            mTexte.MacroTexte = GetText(FlecheEnum.Sud)
            s = mTexte.GetSize(g)
            R = Math.Max(R, s.Width)
            R = Math.Max(R, s.Height)
            g.Dispose()
            Bmp.Dispose()

            Return R
        End Function
        ''' <summary>
        ''' A square centred on Position with half-side Hauteur + DT. Example: Position (200,150),
        ''' Hauteur 40, DT 12 gives (148, 98, 104, 104).
        ''' </summary>
        Public Function GetBounds() As System.Drawing.Rectangle
            Dim DT As Single = GetDimensionTexte()
            Dim R As New Rectangle(Position.X - Hauteur - DT, Position.Y - Hauteur - DT, 2 * (Hauteur + DT), 2 * (Hauteur + DT))
            Return R
        End Function
        ''' <summary>
        ''' Initials take the first letter of the enum name (E, O, N, S); the English variant only
        ''' replaces O with W. Complet uses the enum names as they stand. Arrow types missing from
        ''' the English list, and unknown text types, give an empty string.
        ''' </summary>
        Private Function GetText(ByVal T As FlecheEnum) As String
            Select Case TypeText
                Case TextEnum.Initiale, TextEnum.InitialeAnglais
                    GetText = T.ToString.Substring(0, 1)
                    If T = FlecheEnum.Ouest And TypeText = TextEnum.InitialeAnglais Then GetText = "W"
                    Return GetText
                Case TextEnum.Complet
                    Return T.ToString
                Case TextEnum.CompletAnglais
                    Select Case T
                        Case FlecheEnum.Est : Return "East"
                        Case FlecheEnum.Ouest : Return "West"
                        Case FlecheEnum.Nord : Return "North"
                        Case FlecheEnum.Sud : Return "South"
                    End Select
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Needs a projection, or it shows a message and returns False. The dialog edits its own
        ''' copy, and values are copied back only on OK. The return value tells CalqueSetOption
        ''' whether to redraw.
        ''' </summary>
        Public Function SetProprietes(ByVal oC As Base.Divers.ICarte) As Boolean
            If oC.Projection Is Nothing = False Then
                Dim GPF As New Formes.Transformations.FlecheNord(Me)
                If GPF.ShowDialog = Windows.Forms.DialogResult.OK Then
                    GetProprietesFrom(GPF.mFlecheNord)
                    GPF.Close()
                    GPF.Dispose()

                    Return True
                Else
                    GPF.Close()
                    GPF.Dispose()
                    Return False
                End If
            Else
                MsgBox("Vous devez d'abord définir une projection pour la carte avant de dessiner des flèches d'orientation.", MsgBoxStyle.Information, "Méridiens")
                Return False
            End If
        End Function
        ''' <summary>
        ''' Clones the style objects so the dialog's copy can be released. Unlike Clone, it leaves
        ''' mIsCadre and the map reference unchanged.
        ''' </summary>
        Private Sub GetProprietesFrom(ByVal F As MyFlecheNord)
            mIsAffiche = F.mIsAffiche
            mTexte = F.mTexte.Clone : mBack = F.mBack.Clone : mCol1 = F.mCol1.Clone : mCol2 = F.mCol2.Clone
            Position = F.Position : TypeFleche = F.TypeFleche : Hauteur = F.Hauteur : FacteurDiago = F.FacteurDiago
            IsText = F.IsText : TypeText = F.TypeText : mAncre = F.mAncre
        End Sub
        ''' <summary>
        ''' Style objects are cloned, value fields copied, and the map reference oC is shared with
        ''' the clone.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim MB As New MyFlecheNord

            MB.mIsAffiche = mIsAffiche
            MB.mTexte = mTexte.Clone
            MB.mBack = mBack.Clone : MB.mCol1 = mCol1.Clone : MB.mCol2 = mCol2.Clone

            MB.Position = Position : MB.TypeFleche = TypeFleche : MB.Hauteur = Hauteur : MB.FacteurDiago = FacteurDiago
            MB.IsText = IsText : MB.TypeText = TypeText : MB.mAncre = mAncre
            MB.IsCadre = mIsCadre : MB.mIsAffiche = mIsAffiche : MB.oC = oC
            Return MB
        End Function
        ''' <summary>
        ''' The parameterless constructor runs first so every field has its default before
        ''' MySerialiseur fills the stored values. GetObjectData performs the matching write.
        ''' </summary>
        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

#Region "Arbre"
        ''' <summary>
        ''' The layer tree shows a single option (index 0).
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
            Return 1
        End Function

        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Générales"
            End Select
            Return ""
        End Function

        ''' <summary>
        ''' Option 0 opens the property dialog. Only after OK does it redraw through the manager,
        ''' rebuild the final map bitmap and invalidate the control, in that order.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If SetProprietes(oC) Then
                        mManager.Redraw(oC, Me)
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Returns a blank bitmap of the requested size for every index.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
            Dim Bmp As New System.Drawing.Bitmap(W, H)
            Select Case Index
                Case 0
            End Select
            Return Bmp
        End Function

        Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
            Return 52
        End Function

        Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
            Return 52
        End Function

        ''' <summary>
        ''' Option icons are 16 px wide starting at x = 36. x = 60 gives Int(1.5) = 1, x = 40 gives
        ''' 0, and x = 20 gives -1.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
            Return Int((x - 36) / 16)
        End Function
#End Region

    End Class
End Namespace
