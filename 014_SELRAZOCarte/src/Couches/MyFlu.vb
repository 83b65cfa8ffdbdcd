' Draws and hit-tests one flow of a flow layer as an arrow, either along its own polyline
' PtsChemin or between an origin item and a destination item found by IDOri and IDDest in the map
' itself or in a named layer. Draw takes the polyline when both end types of the parent MyFlux are
' Aucun, and otherwise resolves both end positions through GetPtOri and GetPtDest before
' DrawCourbe fills mOp with two or three points. CalculBorduresBizaute reads the mOp left by
' DrawCourbe to build the offset outlines mOp1 and mOp2, and GetPolyBizaute joins two such
' outlines into one closed path. Bounds is recomputed from the same point source on every read, so
' IsDrawable, IsOnObject and the position methods follow the current ends. GetTexte expands label
' tokens from the IDs and from this item's row in the parent table.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Geometrie
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables

Namespace Couches

Partial Public Class MyFlu
    Inherits MyCoucheItemFactory

    ''' <summary>
    ''' Key of the origin item, looked up in the map itself or in the layer named by
    ''' Parent.ToFlux.GRORI, depending on Parent.ToFlux.TypeDeFluORI; an empty string counts as no
    ''' origin.
    ''' </summary>
    Public IDOri As String
    ''' <summary>
    ''' Key of the destination item, resolved the same way through GRDEST and TypeDeFluDEST.
    ''' </summary>
    Public IDDest As String

    ''' <summary>
    ''' Pen settings; Clone copies each of them to the new flow.
    ''' </summary>
    Public DashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    Public StartCap As Drawing2D.LineCap = Global.Selrazo.Config.Déclarations.CONFIG.CARTE.FLUXStartCap
    Public EndCap As Drawing2D.LineCap = Global.Selrazo.Config.Déclarations.CONFIG.CARTE.FLUXEndCap
    Public DashCap As Drawing2D.DashCap = Drawing2D.DashCap.Round
    Public LineJoin As Drawing2D.LineJoin = Drawing2D.LineJoin.Round
    ''' <summary>
    ''' Divisor for the narrowing outline and for the tip length: with Largeur 9 and the default 3,
    ''' the first node is offset by 9, inner nodes by 3 and the last node by 1, and GetBoutFinToAdd
    ''' pulls the end back by Epaisseur / 3.
    ''' </summary>
    Public VitesseRetrecissement As Integer = 3

    ''' <summary>
    ''' Chemin pour le dessin Polyligne
    ''' </summary>
    Public PtsChemin As MyTriPointArray

    ''' <summary>
    ''' Control points set by DrawCourbe: origin, arc control point and destination for curved
    ''' arrows, or origin and destination for straight ones.
    ''' </summary>
    Public mOp() As PointF
    ''' <summary>
    ''' Side outlines built by CalculBorduresBizaute, one entry per point of mOp.
    ''' </summary>
    Public mOp1() As PointF
    Public mOp2() As PointF

    ''' <summary>
    ''' Fleche must be a MyFleche, since CalculBordures reads it through DirectCast.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Fleche = New MyFleche(False)
        Back = New MyBackground(False)
    End Sub

    Public Sub CalculBordures(ByVal Largeur As Single)
        ' Reads this item's own Fleche, not Parent.Fleche, which DrawCourbe may use instead under
        ' proportional analysis; mOp must already hold the points from DrawCourbe.
        Select Case DirectCast(Fleche, MyFleche).TypeFleche
            Case TypeLigneEnum.DroiteBizaute, TypeLigneEnum.CourbeBizaute
                CalculBorduresBizaute(Largeur)
        End Select
    End Sub
    ''' <summary>
    ''' Only DroiteBizaute and CourbeBizaute arrows get side outlines. With fewer than two points in mOp,
    ''' mOp1 and mOp2 stay as they were.
    ''' </summary>
    Public Sub CalculBorduresBizaute(ByVal Largeur As Single)
        Dim Angle As Double
        Dim PtToAdd As PointF

        If Not IsNothing(mOp) Then
            If mOp.Length > 1 Then
                ' Both outlines are reallocated on each call to the length of mOp, so values from
                ' an earlier shape never mix with the new one.
                ReDim mOp1(mOp.Length - 1)
                ReDim mOp2(mOp.Length - 1)

                'Premier noeud de journal
                Angle = GetAngleBiPoint(mOp(0), mOp(1))
                ' The first node is shifted by the full width, perpendicular to the first segment.
                PtToAdd = GetPtToAdd(Angle, Largeur)
                SetPointsFromAdd(0, PtToAdd)

                'Ajoute les points mitoyens des journaux
                For kI As Integer = 2 To mOp.Length - 1
                    ' An inner node kI - 1 uses the mean direction of its two neighbouring
                    ' segments, so the offset follows the bend; with only two points this loop
                    ' does not run.
                    Angle = GetAngleTriPoint(mOp(kI - 2), mOp(kI - 1), mOp(kI))
                    PtToAdd = GetPtToAdd(Angle, Largeur / VitesseRetrecissement)
                    SetPointsFromAdd(kI - 1, PtToAdd)
                Next

                'Dernier noeud de journal
                Angle = GetAngleBiPoint(mOp(mOp.Length - 2), mOp(mOp.Length - 1))
                ' The last node uses the direction of the last segment and the narrowest width;
                ' for three points the offsets are Largeur, Largeur / 3 and Largeur / 9.
                PtToAdd = GetPtToAdd(Angle, Largeur / (VitesseRetrecissement * VitesseRetrecissement))
                SetPointsFromAdd(mOp.Length - 1, PtToAdd)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Node Index of the two side outlines: mOp shifted by PtToAdd on one side (mOp1) and by its
    ''' opposite on the other (mOp2).
    ''' </summary>
    Private Sub SetPointsFromAdd(ByVal Index As Integer, ByVal PtToAdd As PointF)
        ' mOp1 and mOp2 must already have Index + 1 slots; CalculBorduresBizaute resizes them
        ' before its first call.
        mOp1(Index) = New PointF(mOp(Index).X + PtToAdd.X, mOp(Index).Y + PtToAdd.Y)
        mOp2(Index) = New PointF(mOp(Index).X - PtToAdd.X, mOp(Index).Y - PtToAdd.Y)
    End Sub
    ''' <summary>
    ''' A copy of Pts whose last point is pulled back along the last segment by the arrow tip
    ''' (GetBoutFinToAdd), so the outline stops where the tip begins.
    ''' </summary>
    Private Function Truncate(ByVal Pts() As PointF, ByVal Epaisseur As Integer) As PointF()
        ' PointF is a structure, so the cloned array holds separate values and the caller's array
        ' is left unchanged.
        Dim R() As PointF = CType(Pts.Clone, PointF())
        ' Pts needs at least two points, since GetBoutFinToAdd reads the last two.
        Dim Bout As PointF = GetBoutFinToAdd(Pts, Epaisseur)
        ' Example: last segment (0,0) to (10,0), Epaisseur 6, VitesseRetrecissement 3 give Bout
        ' (2,0), and the last point becomes (8,0).
        R(R.Length - 1) = New PointF(R(R.Length - 1).X - Bout.X, R(R.Length - 1).Y - Bout.Y)
        Return R
    End Function
    Private Function GetPtToAdd(ByVal Angle As Double, ByVal Largeur As Single) As PointF
        ' Rotates the direction by +90 degrees and scales it to Largeur: Angle 0 gives (0,
        ' Largeur), so for a segment along +X, mOp1 moves toward +Y and mOp2 toward -Y.
        Dim PtToAdd As New PointF(-Largeur * Math.Sin(Angle), Largeur * Math.Cos(Angle))
        Return PtToAdd
    End Function
    ''' <summary>
    ''' Direction of the vector pt1 to pt2 in radians; the result is not normalised and can range
    ''' from -PI/2 to 3PI/2.
    ''' </summary>
    Private Function GetAngleBiPoint(ByVal pt1 As PointF, ByVal pt2 As PointF) As Double
        Dim TangenteAngle, Angle As Double

        ' For rightward vectors, Atan of the slope already falls between -PI/2 and PI/2.
        If (pt2.X - pt1.X > 0) Then
            TangenteAngle = (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
            Angle = Math.Atan(TangenteAngle)

            If pt2.Y - pt1.Y > 0 Then
            Else
            End If
        ElseIf (pt2.X - pt1.X < 0) Then
            ' For leftward vectors, Atan alone would point the wrong way, so PI is added: (0,0) to
            ' (-1,1) gives -PI/4 + PI = 3PI/4, and (0,0) to (-1,-1) gives 5PI/4.
            TangenteAngle = (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
            Angle = Math.Atan(TangenteAngle)

            If pt2.Y - pt1.Y > 0 Then
                Angle = Angle + Math.PI
            Else
                Angle = Angle + Math.PI
            End If
        Else
            ' Vertical vectors give +PI/2 or -PI/2; two equal points also fall here and give
            ' -PI/2.
            If pt2.Y > pt1.Y Then
                Angle = Math.PI / 2
            Else
                Angle = -Math.PI / 2
            End If
        End If

        Return Angle
    End Function
    Private Function GetAngleTriPoint(ByVal pt1 As PointF, ByVal pt2 As PointF, ByVal pt3 As PointF) As Double
        Dim Angle1, Angle2, Result As Double

        ' Both directions are first brought into -PI..PI so the wrap test below can compare them.
        Angle1 = GetAngle02PI(GetAngleBiPoint(pt1, pt2))
        Angle2 = GetAngle02PI(GetAngleBiPoint(pt2, pt3))

        ' When one direction is near +PI and the other near -PI, the plain mean would point the
        ' opposite way: 170 and -170 degrees average to 0. Shifting one of them by 2PI gives -190
        ' and -170, whose mean is -180, the true bisector.
        If Angle1 < -Math.PI / 2 And Angle2 > Math.PI / 2 Then
            Angle2 = Angle2 - (2 * Math.PI)
        ElseIf Angle1 > Math.PI / 2 And Angle2 < -Math.PI / 2 Then
            Angle1 = Angle1 - (2 * Math.PI)
        End If

        Result = (Angle1 + Angle2) / 2

        Return Result
    End Function
    ''' <summary>
    ''' Despite the name, the result lies in -PI..PI: 5PI/4 becomes -3PI/4, and values already in
    ''' range come back unchanged.
    ''' </summary>
    Public Function GetAngle02PI(ByVal a As Double) As Double
        If a < 0 Then
            Do While a < -Math.PI
                a = a + (2 * Math.PI)
            Loop
        ElseIf a > Math.PI Then
            Do While a > Math.PI
                a = a - (2 * Math.PI)
            Loop
        End If
        Return a
    End Function
    ''' <summary>
    ''' Builds a closed outline from two side polylines such as mOp1 and mOp2; each needs at least
    ''' two points, and Fleche.Tension is given in hundredths.
    ''' </summary>
    Public Function GetPolyBizaute(ByVal Pts1() As PointF, ByVal Pts2() As PointF, ByVal Epaisseur As Integer) As Drawing2D.GraphicsPath
        Dim Path As New Drawing2D.GraphicsPath

        ' Both sides stop short of the end by the tip length, so the outline ends where the arrow
        ' tip starts.
        Pts1 = Truncate(Pts1, Epaisseur)
        Pts2 = Truncate(Pts2, Epaisseur)
        Path.AddCurve(Pts1, Fleche.Tension / 100)
        ' Crosses from the end of the first side to the end of the second.
        Path.AddLine(Pts1(Pts1.Length - 1), Pts2(Pts2.Length - 1))
        ' The second side is reversed so the path continues from its end back to its start without
        ' a jump.
        Dim PtTemp(Pts2.Length - 1) As PointF
        For kI As Integer = 0 To Pts2.Length - 1
            PtTemp(kI) = Pts2(Pts2.Length - 1 - kI)
        Next
        Path.AddCurve(PtTemp, Fleche.Tension / 100)
        ' Truncate leaves the first points unchanged, so this segment returns to the very first
        ' point of the outline.
        Path.AddLine(Pts2(0), Pts1(0))
        Return Path
    End Function
    Private Function GetBoutFinToAdd(ByVal Pts() As PointF, ByVal Epaisseur As Integer) As PointF
        Dim Longueur As Double
        Dim PtToAdd As PointF
        'Dernier bout
        PtToAdd = New PointF(Pts(Pts.Length - 1).X - Pts(Pts.Length - 2).X, Pts(Pts.Length - 1).Y - Pts(Pts.Length - 2).Y)
        ' Length of the last segment; if its two points coincide this is zero and the result
        ' components are NaN.
        Longueur = Math.Sqrt(Math.Pow(PtToAdd.X, 2) + Math.Pow(PtToAdd.Y, 2))
        ' Unit direction of the last segment times Epaisseur / VitesseRetrecissement.
        PtToAdd = New PointF(PtToAdd.X / Longueur * Epaisseur / VitesseRetrecissement, PtToAdd.Y / Longueur * Epaisseur / VitesseRetrecissement)
        Return PtToAdd
    End Function
    Public Overrides Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean
        Dim Res As Boolean
        Dim TriPt As MyTriPoint
        Dim RectFind As RectangleF
        Dim MyRectF As MyRectangleF

        ' The click is converted from picture-box pixels to real coordinates before it is compared
        ' with the real-world bounds.
        TriPt = ParentCarte.GetReelCoordonneesFromPTPBox(x, y)
        Res = False
        ' A 2 by 2 pixel square around the click, converted to real units, gives a margin that
        ' follows the zoom level, passed as the width argument of IsOnBorder.
        RectFind = New RectangleF(x - 1, y - 1, 2, 2)
        MyRectF = ParentCarte.GetReelBoundsFromPTPBox(RectFind)
        ' Bounds is checked first as a cheap rejection before testing the border of the point
        ' list.
        If Bounds.Contains(TriPt) Then
            If Me.GetTriPointArrayBounds.IsOnBorder(TriPt, 0.3, MyRectF.Width) Then
                Return True
            End If
        End If
        Return Res
    End Function
    ''' <summary>
    ''' Returns Nothing unless the path gets at least two points; for origin and destination ends it
    ''' is a straight segment even when the arrow is drawn curved, and DrawEtiquette places labels
    ''' on it.
    ''' </summary>
    Public Function GetPath() As Drawing2D.GraphicsPath
        Dim PtOri As PointF, PtDest As PointF
        Dim Path As New Drawing2D.GraphicsPath
        If PtsChemin IsNot Nothing Then
            'Dessin polyligne
            Path.AddLines(PtsChemin.ToTableauPointf)
        ElseIf IDOriExiste() And IDDestExiste() Then
            'Dessin courbe
            PtDest = GetPtDest.ToPointF
            PtOri = GetPtOri.ToPointF
            Path.AddLine(PtOri, PtDest)
        End If
        If Path.PointCount > 1 Then
            Return Path
        Else
            Return Nothing
        End If
    End Function
    Public Function GetPointMilieu(ByVal FlecheCalc As MyFleche, ByVal Pt1 As PointF, ByVal Pt2 As PointF) As MyTriPoint
        Dim PtMil As PointF
        Dim PtD1 As PointF
        Dim tension As Single
        Dim PtReturn As MyTriPoint

        ' The control point lies on the perpendicular bisector of the chord, at Tension / 100
        ' times half the chord length: Pt1 (0,0), Pt2 (10,0), Tension 50 give (5, 2.5); Tension 0
        ' gives the plain midpoint.
        PtMil = New PointF((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)
        PtD1 = New PointF(Pt1.X - PtMil.X, Pt1.Y - PtMil.Y)
        tension = FlecheCalc.Tension / 100
        PtReturn = New MyTriPoint(PtMil.X + tension * PtD1.Y, PtMil.Y - tension * PtD1.X)
        Return PtReturn
    End Function
    Public Function GetPointMilieu() As MyTriPoint
        Dim Pts As MyTriPointArray

        Pts = GetTriPointArray()
        ' With only origin and destination, Length / 2 is 1 and the destination is returned; an
        ' empty list gives Nothing.
        If Pts.Length() > 0 Then
            Return (Pts(Pts.Length / 2))
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same point source as GetTriPointArrayBounds, but without the arc control point.
    ''' </summary>
    Public Function GetTriPointArray() As MyTriPointArray
        Dim Pts As MyTriPointArray
        Dim PtOri As MyTriPoint, PtDest As MyTriPoint

        If PtsChemin IsNot Nothing Then
            'Dessin polyligne
            Return PtsChemin
        ElseIf IDOriExiste() And IDDestExiste() Then
            'Dessin courbe
            Pts = New MyTriPointArray
            PtDest = GetPtDest()
            PtOri = GetPtOri()
            ' Either end may be missing, so the array can hold zero, one or two points.
            If PtOri IsNot Nothing Then Pts.Add(PtOri)
            If PtDest IsNot Nothing Then Pts.Add(PtDest)
            Return Pts
        End If
        Return New MyTriPointArray()
    End Function
    Public Sub SetIDOriIndex(ByVal Index As Integer)
        If Parent.TableSELRAZO IsNot Nothing Then
            Try
                ' The column read is Index + 1, on the row at IndexPostionDansFichier; any
                ' exception leaves IDOri as it was.
                IDOri = Parent.TableSELRAZO.Cell(Me.IndexPostionDansFichier, Index + 1)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Sub SetIDDestIndex(ByVal Index As Integer)
        If Parent.TableSELRAZO IsNot Nothing Then
            Try
                ' Same reading as SetIDOriIndex, for the destination; a failure leaves IDDest as
                ' it was.
                IDDest = Parent.TableSELRAZO.Cell(Me.IndexPostionDansFichier, Index + 1)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Overrides Function GetTexte(ByVal St As String) As String
        Dim Struct As DictionaryEntry
        Dim Vari As MyVariable
        Dim mR() As String

        If St IsNot Nothing Then
            Dim Txt As String = St
            ' "&idori" and "&iddest" must be replaced before "&id". "&id" is only matched when no
            ' letter, digit or underscore follows it, so a variable whose name starts with "id"
            ' keeps its token.
            Txt = Txt.Replace("&idori", IDOri)
            Txt = Txt.Replace("&iddest", IDDest)
            ' The evaluator turns a Nothing Identifiant into an empty string.
            Txt = System.Text.RegularExpressions.Regex.Replace(Txt, "&id(?!\w)", Function(m As System.Text.RegularExpressions.Match) If(Me.Identifiant, ""))

            If Parent IsNot Nothing Then
                If Parent.TableSELRAZO IsNot Nothing Then
                    ' Variables are loaded only when the table has a row at this item's position.
                    If Parent.TableSELRAZO.N >= Me.IndexPostionDansFichier Then
                        If Parent.Variables IsNot Nothing Then
                            mR = Parent.TableSELRAZO.RecupLigneTexte(Me.IndexPostionDansFichier)
                            ' Loads this row's values into Parent.Variables before substitution,
                            ' so each item sees its own values.
                            Parent.Variables.SetValues(mR, Parent.TableSELRAZO.mVariables)
                            ' Longer names are replaced first, so "&pop" does not eat the start of
                            ' "&pop2010".
                            Dim Ordre As New List(Of DictionaryEntry)
                            For Each Struct In Parent.Variables
                                Ordre.Add(Struct)
                            Next
                            ' Sorts by name length, longest first.
                            Ordre.Sort(Function(a As DictionaryEntry, b As DictionaryEntry) CType(b.Value, MyVariable).Nom.Length.CompareTo(CType(a.Value, MyVariable).Nom.Length))
                            For Each Struct In Ordre
                                ' In Visual Basic a String compared with Nothing is also equal
                                ' when empty, so the method returns Nothing as soon as the text
                                ' has become empty.
                                If Txt = Nothing Then Return Nothing
                                Vari = Struct.Value
                                If Global.Selrazo.Parseur.MyVariable.IsTypeNumeric(Vari.mType) Then
                                    If Vari.Valeur <> Nothing Then
                                        ' Tokens are matched in lower case, since Replace is case
                                        ' sensitive; commas become points so numbers always show a
                                        ' point as decimal separator.
                                        Txt = Txt.Replace("&" & Vari.Nom.ToLower, CType(Vari.Valeur, Object).ToString.Replace(",", "."))
                                    Else
                                        Txt = Txt.Replace("&" & Vari.Nom.ToLower, "")
                                        If Txt = Nothing Then Return Nothing
                                    End If
                                    ' "&label_name" is handled after "&name"; it is not consumed
                                    ' first, because the text after the ampersand differs.
                                    Txt = Txt.Replace("&label_" & Vari.Nom.ToLower, Vari.Label)
                                Else
                                    Txt = Txt.Replace("&" & Vari.Nom.ToLower, Vari.Valeur)
                                    If Txt = Nothing Then Return Nothing
                                    Txt = Txt.Replace("&label_" & Vari.Nom.ToLower, Vari.Label)
                                End If
                            Next
                        End If
                    End If
                End If
            End If
            ' St of Nothing skips all of this and is returned as is.
            Return Fonctions.RemplaceFormat(Txt)
        End If
        Return St
    End Function
    Friend Function GetPtOri() As MyTriPoint
        Dim CA As MyCoucheFactory
        Dim OriGRP As String
        Dim mI As Boolean

        ' An empty string also equals Nothing here, so an empty IDOri means no origin point.
        If IDOri = Nothing = True Then Return Nothing
        OriGRP = Parent.ToFlux.GRORI
        Select Case Parent.ToFlux.TypeDeFluORI
            ' With the Carte type the item is looked up in the map itself; otherwise in the layer
            ' keyed by GRORI, and a missing layer gives Nothing.
            Case Fonctions.TypeDeParent.Carte
                CA = Me.ParentCarte
            Case Else
                If Me.ParentCarte.mListeCouches.CleExiste(OriGRP) Then
                    CA = Me.ParentCarte.mListeCouches(OriGRP)
                Else
                    Return Nothing
                End If
        End Select
        If CA.Item(IDOri) IsNot Nothing Then
            ' Records whether the layer was already open, so only the state found on entry is
            ' restored.
            mI = CA.IsOpenPTS
            If Not mI Then CA.OpenPTS()
            If Not CA.Item(IDOri).IsOpenPTS Then CA.Item(IDOri).OpenPTS()
            Dim toRet = CA.Item(IDOri).GetPosition
            ' Both close calls run only when the layer was closed on entry; when it was already
            ' open, the item is left as it is after GetPosition.
            If Not mI Then CA.Item(IDOri).ClosePTS()
            If Not mI Then CA.ClosePTS()
            Return toRet
        End If
        Return Nothing
    End Function
    Public Function IDDestExiste() As Boolean
        Dim CA As MyCoucheFactory
        Dim DestGRP As String

        ' Same layer choice as GetPtDest, but it only checks that the item exists and opens
        ' nothing.
        If Me.IDDest = Nothing = True Then Return False
        DestGRP = Me.Parent.ToFlux.GRDEST
        Select Case Me.Parent.ToFlux.TypeDeFluDEST
            Case Fonctions.TypeDeParent.Carte
                CA = Me.ParentCarte
            Case Else
                If Me.ParentCarte.mListeCouches.CleExiste(DestGRP) Then
                    CA = Me.ParentCarte.mListeCouches(DestGRP)
                Else
                    Return False
                End If
        End Select
        Return CA.ItemExiste(IDDest)
    End Function
    Public Function IDOriExiste() As Boolean
        Dim CA As MyCoucheFactory
        Dim OriGRP As String

        ' Same layer choice as GetPtOri, but it only checks that the item exists and opens
        ' nothing.
        If Me.IDOri = Nothing = True Then Return False
        OriGRP = Me.Parent.ToFlux.GRORI
        Select Case Me.Parent.ToFlux.TypeDeFluORI
            Case Fonctions.TypeDeParent.Carte
                CA = Me.ParentCarte
            Case Else
                If Me.ParentCarte.mListeCouches.CleExiste(OriGRP) Then
                    CA = Me.ParentCarte.mListeCouches(OriGRP)
                Else
                    Return False
                End If
        End Select
        Return CA.ItemExiste(IDOri)
    End Function
    Friend Function GetPtDest() As MyTriPoint
        Dim CA As MyCoucheFactory
        Dim DestGRP As String
        Dim mI As Boolean

        If Me.IDDest = Nothing = True Then Return Nothing
        DestGRP = Me.Parent.ToFlux.GRDEST
        Select Case Me.Parent.ToFlux.TypeDeFluDEST
            Case Fonctions.TypeDeParent.Carte
                CA = Me.ParentCarte
            Case Else
                If Me.ParentCarte.mListeCouches.CleExiste(DestGRP) Then
                    CA = Me.ParentCarte.mListeCouches(DestGRP)
                Else
                    Return Nothing
                End If
        End Select

        ' Unlike GetPtOri, existence is tested with ItemExiste before Item is read.
        If CA.ItemExiste(Me.IDDest) Then
            mI = CA.IsOpenPTS
            If Not mI Then CA.OpenPTS()
            If Not CA.Item(Me.IDDest).IsOpenPTS Then CA.Item(Me.IDDest).OpenPTS()
            Dim toRet = CA.Item(Me.IDDest).GetPosition
            If Not mI Then CA.Item(Me.IDDest).ClosePTS()
            If Not mI Then CA.ClosePTS()
            Return toRet
        End If
        Return Nothing
    End Function
#Region "Dessin"
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF)
        ' Items outside the visible real-world rectangle are skipped before any end lookup.
        If IsDrawable(RealScreenBounds) = True Then
            Draw(g)
        End If
    End Sub
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics)
        ' Draws without rescaling the arrow widths.
        Draw(g, False)
    End Sub
    Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal IsInflate As Boolean)
        Dim PtOri As MyTriPoint, PtDest As MyTriPoint
        Dim Scale As Single

        If Me.ParentCarte Is Nothing Then Return

        OpenPTS()

        ' Ratio between real and drawn line widths for the current view.
        Scale = Me.ParentCarte.GetTransformRapportTrait
        'Rafraichir les paramètres de dessin
        If IsInflate Then
            ' Widths are inflated by Scale before drawing and by 1 / Scale after; for Scale 2 the
            ' second call gets 0.5.
            If Parent IsNot Nothing Then Parent.Inflate(Scale)
            Me.Fleche.Inflate(Scale)
            Parent.ToFlux.Fleche.Inflate(Scale)
        End If

        ' Parent must be a MyFlux; when neither end type is set, only the polyline can be drawn.
        If CType(Parent, MyFlux).TypeDeFluORI = Fonctions.TypeDeParent.Aucun And CType(Parent, MyFlux).TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
            If Me.PtsChemin IsNot Nothing Then
                DrawChemin(g, GetEpaisseur(Fleche.Width))
            End If
        ElseIf Me.IDOriExiste() And Me.IDDestExiste() Then
            PtOri = GetPtOri()
            PtDest = GetPtDest()
            If Not (PtOri Is Nothing) And Not (PtDest Is Nothing) Then
                DrawCourbe(g, GetEpaisseur(Fleche.Width), PtOri.ToPointF, PtDest.ToPointF)
            End If
        End If

        ' Pairs with the OpenPTS above; both only set the IsOpenPTS flag of this item.
        ClosePTS()

        'Rafraichir les paramètres de dessin
        If IsInflate Then
            If Parent IsNot Nothing Then Parent.Inflate(1 / Scale)
            Me.Fleche.Inflate(1 / Scale)
            Parent.ToFlux.Fleche.Inflate(1 / Scale)
        End If
    End Sub
    ''' <summary>
    ''' The legend cell shows the flow's arrow across the middle of R, no thicker than the cell.
    ''' </summary>
    Public Overrides Sub DrawLegende(ByVal g As System.Drawing.Graphics, ByVal R As System.Drawing.RectangleF)
        Dim Cap As Drawing2D.AdjustableArrowCap = Fleche.GetAdjustableArrowCap
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality
        Dim Pts() As PointF = {New PointF(R.Left, R.Top + R.Height / 2), New PointF(R.Right, R.Top + R.Height / 2)}
        ' CInt rounds the capped width to a whole pixel count.
        Fleche.DrawFleche(g, CInt(Math.Min(GetEpaisseur(Fleche.Width), R.Height)), Pts, Cap)
        ' AdjustableArrowCap is a GDI+ object, so it is disposed once the arrow is drawn.
        Cap.Dispose()
    End Sub
    Sub DrawCourbe(ByVal g As Drawing.Graphics, ByVal Epaisseur As Single, ByVal PtOri As PointF, ByVal PtDest As PointF)
        Dim Cap As Drawing2D.AdjustableArrowCap
        Dim Fle As MyFleche, Arc As MyArc, Pts() As PointF

        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        Fle = Fleche
        ' Under proportional analysis the parent's arrow style replaces the item's own, unless the
        ' item is flagged missing.
        If Not Me.IsMissing And Not Me.Parent Is Nothing Then
            If Me.Parent.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle Then
                Fle = Me.Parent.Fleche
            End If
        End If
        Cap = Fle.GetAdjustableArrowCap
        Select Case Fle.TypeFleche
            Case TypeLigneEnum.CourbeNormale
                'Simple
                ReDim mOp(2)
                mOp(0) = PtOri
                mOp(1) = GetPointMilieu(Fle, PtOri, PtDest).ToPointF
                mOp(2) = PtDest
                Arc = New MyArc(mOp(0), mOp(1), mOp(2))
                Pts = Arc.GetPointsArc(100)
                Fle.DrawFleche(g, Epaisseur, Pts, Cap)
            Case TypeLigneEnum.DroiteNormale
                ' Straight arrows draw directly from the two end points.
                ReDim mOp(1)
                mOp(0) = PtOri
                mOp(1) = PtDest
                Fle.DrawFleche(g, Epaisseur, mOp, Cap)
            Case TypeLigneEnum.CourbeBizaute
                ' The bevelled types draw the same way as the plain ones here; they still fill
                ' mOp, which CalculBordures reads.
                ReDim mOp(2)
                mOp(0) = PtOri
                mOp(1) = GetPointMilieu(Fle, PtOri, PtDest).ToPointF
                mOp(2) = PtDest
                Arc = New MyArc(mOp(0), mOp(1), mOp(2))
                Pts = Arc.GetPointsArc(100)
                Fle.DrawFleche(g, Epaisseur, Pts, Cap)
            Case TypeLigneEnum.DroiteBizaute
                ReDim mOp(1)
                mOp(0) = PtOri
                mOp(1) = PtDest
                Fle.DrawFleche(g, Epaisseur, mOp, Cap)
        End Select
        Cap.Dispose()
    End Sub
    Sub DrawChemin(ByVal g As System.Drawing.Graphics, ByVal Epaisseur As Single)
        Dim Cap As Drawing2D.AdjustableArrowCap
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.HighQuality

        If Me.PtsChemin Is Nothing Then Return
        ' Under proportional analysis the arrow comes from Parent.ToFlux.Fleche, not Parent.Fleche
        ' as in DrawCourbe, and the early return stops the item's own arrow from being drawn as
        ' well.
        If Not Me.IsMissing Then
            If Parent IsNot Nothing Then
                If Parent.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle Then
                    Cap = Parent.ToFlux.Fleche.GetAdjustableArrowCap

                    Parent.ToFlux.Fleche.DrawFleche(g, Epaisseur, Me.PtsChemin.ToTableauPointf(), Cap)
                    Cap.Dispose()
                    Return
                End If
            End If
        End If
        ' Otherwise the item's own arrow is used.
        Cap = Fleche.GetAdjustableArrowCap
        Fleche.DrawFleche(g, Epaisseur, Me.PtsChemin.ToTableauPointf(), Cap)
        Cap.Dispose()
    End Sub

    Public Overrides Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean)
        Dim Eti As MyEtiquette, Path As Drawing2D.GraphicsPath

        If Me.ParentCarte Is Nothing Then Exit Sub

        Eti = Etiquettes.Item(ID)
        If Not Eti Is Nothing Then
            'Actualisation de la taille lors des zooms
            Eti.REtiquette = Nothing
            If Eti.MacroTexte = "" And Eti.Texte = "" Then Return
            If IsFiltreApplied = False Then
                ' The handler is attached only while AppliquerFiltre runs, so its ResFiltre result
                ' is handled for this call alone.
                AddHandler Eti.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                Eti.mT.AppliquerFiltre()
                RemoveHandler Eti.mT.ResFiltre, AddressOf Etiquette_ResFiltre
            End If
            If Not Eti.IsAffiche Then Exit Sub

            ' The path is built between OpenPTS and ClosePTS, the same way Draw brackets its end
            ' lookups.
            OpenPTS()
            Path = GetPath()
            ClosePTS()
            If Path Is Nothing Then Exit Sub
            If IsNothing(Path.PathPoints) = True Then Return

            Dim Rajout As PointF, BoundsPath As RectangleF, PtMilPos As PointF
            BoundsPath = Path.GetBounds
            ' The anchor is halfway between the two middle path points: 2 points give indices 0
            ' and 1, 4 points give 1 and 2, and 3 points give Floor(1.5) = 1 and Ceiling(1.5) = 2.
            If Path.PathPoints.Length / 2 = Int(Path.PathPoints.Length / 2) Then
                'Case paire
                Rajout = Path.PathPoints(Path.PathPoints.Length / 2 - 1)
                PtMilPos = Path.PathPoints(Path.PathPoints.Length / 2)
            Else
                'Case impaire
                Rajout = Path.PathPoints(Math.Floor(Path.PathPoints.Length / 2))
                PtMilPos = Path.PathPoints(Math.Ceiling(Path.PathPoints.Length / 2))
            End If
            ' The anchor is converted from real coordinates to picture-box pixels for drawing and
            ' for PositionTemporaire.
            Dim PtBouton As PointF = Me.ParentCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint((Rajout.X + PtMilPos.X) / 2, (Rajout.Y + PtMilPos.Y) / 2))
            ' The text template is expanded against this item's row of the parent table.
            Eti.mT.TaSELRAZO = Me.Parent.TableSELRAZO
            Eti.mT.IndexPositionDansFichier = Me.IndexPostionDansFichier
            Eti.Texte = Eti.mT.GetTexte(Eti.MacroTexte)
            Eti.PositionTemporaire = Point.Round(PtBouton)
            If Eti.Texte <> "" Then
                ' Eti.F goes through GetFontExport for the draw call and through GetFontDessin
                ' afterwards.
                Eti.F = Global.Selrazo.Config.Déclarations.CONFIG.CARTE.GetFontExport(Eti.F)
                Eti.EpObjet = 0
                ' Reseaux labels follow the path itself; other positions draw at the anchor pixel.
                If Eti.PosText = MyTexte.TypePositionTexte.Reseaux Then
                    Eti.Draw(g, Path)
                Else
                    Eti.Draw(g, CInt(PtBouton.X), CInt(PtBouton.Y))
                End If

                Eti.F = Global.Selrazo.Config.Déclarations.CONFIG.CARTE.GetFontDessin(Eti.F)
            End If
        End If
    End Sub
#End Region

#Region "IsDrawable"
    Public Overrides Function IsDrawable(ByVal RealScreenBounds As System.Drawing.RectangleF) As Boolean
        Dim RectInter As RectangleF

        If IsDessine = False Then
            'Test si visible dans cadre
            If Bounds.Width > 0 And Bounds.Height > 0 Then
                RectInter = RectangleF.Intersect(Bounds.ToRectangleF, RealScreenBounds)
                If RectInter.Width = 0 And RectInter.Height = 0 Then
                    Return False
                End If
            Else
                Return True
            End If
        End If
        Return True
    End Function
#End Region

#Region "Position et taille"
    Public Overrides Function GetPosition() As MyTriPoint
        ' Centre of the real-world bounds, which are taken from the current end points.
        Return Me.Bounds.Centre
    End Function
    Public Overrides Function GetPositionCarte() As Point
        Return GetCarteBounds.Centre.ToPoint
    End Function

    Public Overrides Function GetCarteBounds() As MyRectangleF
        Dim Rect As RectangleF
        ' Converts the real-world bounds to picture-box pixels.
        Rect = ParentCarte.GetBoundsPBoxFromReelCoordonnees(Me.Bounds)
        Return New MyRectangleF(Rect.X, Rect.Y, Rect.Width, Rect.Height)
    End Function

    Public Overrides Sub RecalculBounds()
        If IsDessine = False Then
            If Parent Is Nothing Then Exit Sub
            If Not IO.File.Exists(Parent.FichierSourceMSH) = True Then
            End If
        End If
    End Sub
#End Region

#Region "OpenClosePTS"
    Public Overrides Sub OpenPTS()
        ' Only sets IsOpenPTS, which GetPtOri and GetPtDest check on items of other layers.
        IsOpenPTS = True
        If Bounds.Width = 0 And Bounds.Height = 0 Then
        End If
    End Sub

    Public Overrides Sub ClosePTS()
        IsOpenPTS = False
        If IsDessine Then Exit Sub

    End Sub
#End Region

#Region "Path"
    Public Overrides Sub OpenPath()
    End Sub
#End Region

#Region "Clone"
    Public Overrides Function Clone() As MyCoucheItemFactory
        Dim ClonedFlu As MyFlu
        ' MyBase.Clone must return a MyFlu for this assignment to work.
        ClonedFlu = MyBase.Clone
        ClonedFlu.VitesseRetrecissement = Me.VitesseRetrecissement
        ClonedFlu.DashCap = Me.DashCap
        ClonedFlu.DashStyle = Me.DashStyle
        ClonedFlu.LineJoin = Me.LineJoin
        ClonedFlu.StartCap = Me.StartCap
        ClonedFlu.EndCap = Me.EndCap
        ClonedFlu.IDOri = Me.IDOri
        ClonedFlu.IDDest = Me.IDDest

        If Me.PtsChemin IsNot Nothing Then
            ' PtsChemin goes through its own Clone rather than being assigned; mOp, mOp1 and mOp2
            ' are not copied here.
            ClonedFlu.PtsChemin = Me.PtsChemin.Clone
        End If
        Return ClonedFlu
    End Function
#End Region

    Public Overrides Sub Dispose()
        ' Drops the three point arrays; CalculBordures would need a new DrawCourbe call before it
        ' can run again.
        Me.mOp = Nothing
        Me.mOp1 = Nothing
        Me.mOp2 = Nothing
    End Sub
    Public Function GetTriPointArrayBounds() As MyTriPointArray
        Dim Pts As MyTriPointArray
        Dim PtOri As MyTriPoint, PtDest As MyTriPoint
        If PtsChemin IsNot Nothing Then
            'Dessin polyligne
            Return PtsChemin
        ElseIf IDOriExiste() And IDDestExiste() Then
            'Dessin courbe
            Pts = New MyTriPointArray
            PtDest = GetPtDest()
            PtOri = GetPtOri()
            If PtOri IsNot Nothing Then Pts.Add(PtOri)
            ' For curved arrow types the arc control point is inserted between origin and
            ' destination, so the bounds include the bulge of the curve.
            If (PtOri IsNot Nothing) And (PtDest IsNot Nothing) Then
                Dim FL As MyFleche
                FL = Fleche
                ' Same arrow choice as DrawCourbe, so the bounds match the shape that is drawn.
                If Not Me.IsMissing And Not Me.Parent Is Nothing Then
                    If Me.Parent.TypeAnalyse = MyCoucheFactory.TypeAnalyseEnum.Proportionnelle Then
                        FL = Me.Parent.Fleche
                    End If
                End If

                If (FL.TypeFleche = TypeLigneEnum.CourbeBizaute) Or (FL.TypeFleche = TypeLigneEnum.CourbeNormale) Then
                    Pts.Add(GetPointMilieu(FL, PtOri.ToPointF(), PtDest.ToPointF()))
                End If
            End If
            If PtDest IsNot Nothing Then Pts.Add(PtDest)
            Return Pts
        End If
        Return New MyTriPointArray()
    End Function
    Public Overrides Property Bounds() As MyRectangleF
        Get
            Dim Pts As MyTriPointArray
            ' Each read looks up the ends again, so the bounds follow moved items; assigned values
            ' are ignored.
            Pts = GetTriPointArrayBounds()
            Return Pts.Bounds
        End Get
        Set(ByVal value As MyRectangleF)

        End Set
    End Property
End Class
End Namespace
