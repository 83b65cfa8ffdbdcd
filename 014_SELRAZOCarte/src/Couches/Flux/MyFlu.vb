' Models one flow of a flow layer: a link from an origin to a destination object, which may be a
' map, a point, a polygon or a network, described by one row of the parent layer's data table and
' drawn as an arrowed line or arc. Nearly every method reaches through oFs for the table, the
' value column index, the analysis type and the map, so oFs must be set before values are read or
' anything is drawn. SetValeur or SetCategorie fill the value from the row, GetEpaisseur turns it
' into a width, and Draw resolves the ends through GetPtOri and GetPtDest, or uses PtsChemin,
' before handing off to DrawCourbe or DrawChemin. Labels are expanded, filtered through
' Etiquette_ResFiltre and anchored on the path, and state persists through GetXML/SetXML and
' ISerializable.
Imports SELRAZO.Carte.Base
Imports System.Drawing.Drawing2D

Namespace Couches.Flux
    <Serializable()> _
    Partial Public Class MyFlu : Implements System.ICloneable, IDisposable, System.Runtime.Serialization.ISerializable : Implements Base.Divers.IItemDiscretisable, ICoucheItemMSH
        ''' <summary>
        ''' Row of this flow in oFs.TaSELRAZO. Cells are read at column index + 1 relative to
        ''' oFs.Vars, and Row reports this value minus one.
        ''' </summary>
        Public IndexPostionDansFichier As Integer
        ''' <summary>
        ''' Both attributes keep the parent layer out of serialization. It has to be assigned, for
        ''' example through Parent, before the many members that dereference it run.
        ''' </summary>
        <NonSerialized()> <NonSerialisable> _
        Public oFs As MyFlux
        ''' <summary>
        ''' When True, IsDrawable never culls, RecalculBounds does nothing, and OpenPTS/ClosePTS
        ''' return right after updating the flag.
        ''' </summary>
        Public IsDessine As Boolean = False
        Public ID As String
        Public IDOri As String
        Public IDDest As String
        ''' <summary>
        ''' Starts True and stays True until a valid value or category is read. GetEpaisseur then
        ''' falls back to DWidth1 for missing items.
        ''' </summary>
        Public mIsMissing As Boolean = True
        Public mValeur As Double = 0.0
        Public mCategorie As String = ""
        ''' <summary>
        ''' Labels keyed by their Nom. SetXML updates an existing key in place rather than adding a
        ''' duplicate.
        ''' </summary>
        Public mEtiquettes As New MyEtiquettes
        ''' <summary>
        ''' Fill colours and the width range. The constructor loads DWidth1 from the maximum-width
        ''' setting and DWidth2 from the minimum-width setting.
        ''' </summary>
        Public mBack As New Utilities.Dessin.MyPathBackground
        Public DashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public StartCap As LineCap = Config.Déclarations.CONFIG.CARTE.FLUXStartCap
        Public EndCap As LineCap = Config.Déclarations.CONFIG.CARTE.FLUXEndCap
        Public DashCap As DashCap = DashCap.Round
        Public LineJoin As LineJoin = LineJoin.Round
        ''' <summary>
        ''' Used twice: as the curve tension in GetPolyBizaute, and as the factor that pushes the
        ''' arc control point sideways in GetPointMilieu.
        ''' </summary>
        Public Tension As Single = 0.5
        ''' <summary>
        ''' Divisor for the bevelled outline. With the default 3, the first point is offset by the
        ''' full width, inner points by width/3 and the last point by width/9.
        ''' </summary>
        Public VitesseRetrecissement As Integer = 3
        Public TypeDeLigne As TypeLigneEnum = Config.Déclarations.CONFIG.CARTE.FLUXTypeDeLigne
        Public mIsVisibleEtiquette As Boolean = True
        Public Stat As New Variables.MyStat
        ''' <summary>
        ''' Explicit polyline in real coordinates. When set, it replaces origin/destination
        ''' resolution in GetPath, GetTriPointArray and both bounds methods. Draw uses it only when
        ''' both parent types are Aucun.
        ''' </summary>
        Public PtsChemin As Parseur.GeoProjections.MyTriPointArray
        <NonSerialized()> <NonSerialisable> _
        Public mIsOpenPTS As Boolean
        <NonSerialized()> <NonSerialisable> _
        Public mBoundsForme As New Parseur.GeoProjections.MyRectangleF
        <NonSerialized()> <NonSerialisable> _
        Public mOp() As System.Drawing.PointF
        <NonSerialized()> <NonSerialisable> _
        Public mOp1() As System.Drawing.PointF
        <NonSerialized()> <NonSerialisable> _
        Public mOp2() As System.Drawing.PointF
        ''' <summary>
        ''' Loads layer defaults from configuration. Col1 and Col2 get the same colour, so a new
        ''' flow starts with a uniform fill.
        ''' </summary>
        Public Sub New()
            mBack.Back.Col1 = Config.Déclarations.CONFIG.CARTE.FLUXCouleur
            mBack.Back.Col2 = Config.Déclarations.CONFIG.CARTE.FLUXCouleur
            mBack.Bord.DWidth1 = Config.Déclarations.CONFIG.CARTE.FLUXLargeurMax
            mBack.Bord.DWidth2 = Config.Déclarations.CONFIG.CARTE.FLUXLargeurMin
            mBack.Bord.Espace1 = 20
            mBack.Bord.Espace2 = 20
            mBack.Bord.EspaceDot = 10
        End Sub

#Region "GESTION XML"
        ''' <summary>
        ''' Reads only the first Background node into mBack and the first Etiquettes node. Each
        ''' Etiquette is matched by its Nom attribute: a known name updates that label in place, an
        ''' unknown one creates a new label and adds it. Repeated names therefore end up in one
        ''' label, with later nodes applied on top of earlier ones.
        ''' </summary>
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim ItB As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Background")
            If ItB.MoveNext() Then
                mBack.SetXML(ItB)
            End If
            Dim ItE As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Etiquettes")
            If ItE.MoveNext Then
                Dim It2 As System.Xml.XPath.XPathNodeIterator = ItE.Current.Select("Etiquette")
                Do While It2.MoveNext
                    Dim S As String = It2.Current.GetAttribute("Nom", "")
                    If Me.mEtiquettes.CleExiste(S) Then
                        CType(mEtiquettes(S), MyEtiquette).SetXML(It2)
                    Else
                        Dim Et As New MyEtiquette
                        Et.mNom = S
                        Et.SetXML(It2)
                        mEtiquettes.Add(S, Et)
                    End If
                Loop
            End If
        End Sub
        ''' <summary>
        ''' Writes a Flu element indented by niveau tabs. The background is written only when the
        ''' layer reports it differs from its own. Each label is written in full only when changed,
        ''' otherwise as a name-only stub that SetXML matches back by name. With niveau 1, the Flu
        ''' tag gets one tab, background and label content use level 2 or 3, and a stub line gets
        ''' three tabs.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer, ByVal Indice As Integer) As String
            Dim st As New System.Text.StringBuilder
            Dim s1 As String = "", s2 As String
            For i As Integer = 1 To niveau
                s1 &= vbTab
            Next
            s2 = s1 & vbTab
            If IsHeader Then
                st.Append("<?xml version='1.0' encoding='UTF-8'?>")
                st.Append(vbNewLine)
                st.Append(vbNewLine)
            End If
            st.Append(s1 & "<Flu Index='" & Indice.ToString & "'>" & vbNewLine)
            If oFs.HasBackgroundChanged(Me) Then
                st.Append(mBack.GetXML(False, niveau + 1))
            End If
            If mEtiquettes.Count > 0 Then
                Config.MyXML.SetBaliseOuvre(st, niveau + 1, "Etiquettes")
                Dim Et As DictionaryEntry
                For Each Et In mEtiquettes
                    Dim Etiq As MyEtiquette = CType(Et.Value, MyEtiquette)
                    If oFs.HasEtiquetteChanged(CStr(Et.Key), Etiq) Then
                        st.Append(Etiq.GetXML(False, niveau + 2))
                    Else
                        ' The stub carries just the escaped name; SetXML still creates or reuses
                        ' the label under that key.
                        st.Append(s2 & vbTab & "<Etiquette Nom='" & System.Security.SecurityElement.Escape(Etiq.mNom) & "' />" & vbNewLine)
                    End If
                Next
                Config.MyXML.SetBaliseFerme(st, niveau + 1, "Etiquettes")
            End If
            Config.MyXML.SetBaliseFerme(st, niveau, "Flu")
            Return st.ToString
        End Function

#End Region

        ''' <summary>
        ''' One flag serves every label, so the getter ignores ID. The setter changes the flag only
        ''' when ID names an existing label. Hiding also clears that label's REtiquette so no stale
        ''' label rectangle remains.
        ''' </summary>
        Public Property IsVisibleEtiquette(ByVal ID As String) As Boolean
            Get
                Return mIsVisibleEtiquette
            End Get
            Set(ByVal value As Boolean)
                If mEtiquettes.CleExiste(ID) Then
                    If Not value Then
                        mEtiquettes(ID).REtiquette = Nothing
                    End If
                    mIsVisibleEtiquette = value
                End If
            End Set
        End Property

#Region "GECAD"
        Public Property Identifiant() As String
            Get
                Return ID
            End Get
            Set(ByVal Value As String)
                ID = Value
            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the map held by the parent layer, so setting it affects every flow of
        ''' that layer.
        ''' </summary>
        Public Property ParentCarte() As Base.MyCartes
            Get
                Return oFs.oC
            End Get
            Set(ByVal Value As Base.MyCartes)
                oFs.oC = Value
            End Set
        End Property
        ''' <summary>
        ''' The setter assigns an ICoucheMSH to a MyFlux field through an implicit narrowing
        ''' conversion. Any value that is not a MyFlux raises an InvalidCastException.
        ''' </summary>
        Public Property Parent() As ICoucheMSH
            Get
                Return oFs
            End Get
            Set(ByVal Value As ICoucheMSH)
                oFs = Value
            End Set
        End Property
        Public Property IsOpenPTS() As Boolean
            Get
                Return mIsOpenPTS
            End Get
            Set(ByVal Value As Boolean)
                mIsOpenPTS = Value
            End Set
        End Property
        Public Property Categorie() As String
            Get
                Return mCategorie
            End Get
            Set(ByVal Value As String)
                mCategorie = Value
            End Set
        End Property
        Public Property Etiquettes() As MyEtiquettes
            Get
                Return mEtiquettes
            End Get
            Set(ByVal Value As MyEtiquettes)
                mEtiquettes = Value
            End Set
        End Property

#End Region

#Region "FORME DE LIGNE"
        ''' <summary>
        ''' Only the two bevelled line types compute edge arrays. For the other types mOp1 and mOp2
        ''' are left as they were.
        ''' </summary>
        Public Sub CalculBordures(ByVal Largeur As Single)
            Select Case TypeDeLigne
                Case TypeLigneEnum.DroiteBizaute, TypeLigneEnum.CourbeBizaute
                    CalculBorduresBizaute(Largeur)
            End Select
        End Sub
        ''' <summary>
        ''' Needs at least two control points in mOp and sizes both edge arrays to match it. Each
        ''' point gets a normal offset whose length shrinks along the line. For example, Largeur 9
        ''' with VitesseRetrecissement 3 gives 9 at the start, 3 at inner points and 1 at the end.
        ''' End points use their segment direction; inner points use the bisector of the two
        ''' segments meeting there.
        ''' </summary>
        Public Sub CalculBorduresBizaute(ByVal Largeur As Single)
            If Not IsNothing(mOp) AndAlso mOp.Length > 1 Then
                ReDim mOp1(mOp.Length - 1)
                ReDim mOp2(mOp.Length - 1)
                Dim a As Double = GetAngleBiPoint(mOp(0), mOp(1))
                Dim Pt As System.Drawing.PointF = GetPtToAdd(a, Largeur)
                SetPointsFromAdd(0, Pt)
                ' Point i-1 sits between segments (i-2, i-1) and (i-1, i), so its offset follows
                ' the average of their directions.
                For i As Integer = 2 To mOp.Length - 1
                    a = GetAngleTriPoint(mOp(i - 2), mOp(i - 1), mOp(i))
                    Pt = GetPtToAdd(a, Largeur / VitesseRetrecissement)
                    SetPointsFromAdd(i - 1, Pt)
                Next
                a = GetAngleBiPoint(mOp(mOp.Length - 2), mOp(mOp.Length - 1))
                Pt = GetPtToAdd(a, Largeur / (VitesseRetrecissement * VitesseRetrecissement))
                SetPointsFromAdd(mOp.Length - 1, Pt)
            End If
        End Sub
        ''' <summary>
        ''' Returns (-sin, cos) scaled by Largeur, the left-hand normal of direction Angle. Angle 0,
        ''' pointing along +X, gives (0, Largeur).
        ''' </summary>
        Private Function GetPtToAdd(ByVal Angle As Double, ByVal Largeur As Single) As System.Drawing.PointF
            Dim Pt As New System.Drawing.PointF(-Largeur * Math.Sin(Angle), Largeur * Math.Cos(Angle))
            Return Pt
        End Function
        ''' <summary>
        ''' Direction of pt1 to pt2 in radians, built from the arctangent of the slope. Half π is
        ''' added when the segment points toward negative X. For example, (0,0) to (-1,-1) has slope
        ''' 1, so π/4 + π = 5π/4. Results therefore lie between -π/2 and 3π/2 before any wrapping.
        ''' </summary>
        Private Function GetAngleBiPoint(ByVal pt1 As System.Drawing.PointF, ByVal pt2 As System.Drawing.PointF) As Double
            Dim a As Double
            If pt2.X - pt1.X > 0 Then
                Dim b As Double = (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
                a = Math.Atan(b)
                If pt2.Y - pt1.Y > 0 Then
                    Return a
                Else
                    Return a
                End If
            ElseIf pt2.X - pt1.X < 0 Then
                Dim b As Double = (pt2.Y - pt1.Y) / (pt2.X - pt1.X)
                a = Math.Atan(b)
                If pt2.Y - pt1.Y > 0 Then
                    Return a + Math.PI
                Else
                    Return a + Math.PI
                End If
            Else
                ' Vertical segments skip the slope to avoid dividing by zero. Identical points
                ' fall into the else branch and give -π/2.
                If pt2.Y > pt1.Y Then
                    Return Math.PI / 2
                Else
                    Return -Math.PI / 2
                End If
            End If
        End Function
        ''' <summary>
        ''' Bisector direction at pt2. Both segment angles are first wrapped to [-π, π]. When one is
        ''' below -π/2 and the other above π/2, one is shifted by 2π so the average follows the
        ''' short way round. For example, -170° and 170° become -170° and -190°, averaging to -180°
        ''' instead of 0°.
        ''' </summary>
        Private Function GetAngleTriPoint(ByVal pt1 As System.Drawing.PointF, ByVal pt2 As System.Drawing.PointF, ByVal pt3 As System.Drawing.PointF) As Double
            Dim a As Double = GetAngle02PI(GetAngleBiPoint(pt1, pt2))
            Dim b As Double = GetAngle02PI(GetAngleBiPoint(pt2, pt3))
            If a < -Math.PI / 2 And b > Math.PI / 2 Then
                b -= 2 * Math.PI
            ElseIf a > Math.PI / 2 And b < -Math.PI / 2 Then
                a -= 2 * Math.PI
            End If
            Dim c As Double = (a + b) / 2.0
            Return c
        End Function
        ''' <summary>
        ''' Wraps any angle into the range [-π, π] by adding or subtracting 2π. For example, 3π/2
        ''' becomes -π/2. An input of exactly -π is left unchanged.
        ''' </summary>
        Public Function GetAngle02PI(ByVal a As Double) As Double
            If a < 0 Then
                Do While a < -Math.PI
                    a += 2 * Math.PI
                Loop
            ElseIf a > Math.PI Then
                Do While a > Math.PI
                    a -= 2 * Math.PI
                Loop
            End If
            Return a
        End Function
        ''' <summary>
        ''' Builds a closed outline: a curve along the truncated first edge, a line across to the
        ''' end of the second edge, that edge traced backwards as a curve, then a line back to the
        ''' start. Both arrays must still hold points after Truncate, or the index arithmetic fails.
        ''' </summary>
        Public Function GetPolyBizaute(ByVal Pts1() As System.Drawing.PointF, ByVal Pts2() As System.Drawing.PointF, ByVal Epaisseur As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim Gr As New Drawing2D.GraphicsPath
            Pts1 = Truncate(Pts1, Epaisseur)
            Pts2 = Truncate(Pts2, Epaisseur)
            Gr.AddCurve(Pts1, Tension)
            Gr.AddLine(Pts1(Pts1.Length - 1), Pts2(Pts2.Length - 1))
            ' Reversing Pts2 lets the outline run out along one edge and back along the other
            ' without crossing itself.
            Dim Pts22(Pts2.Length - 1) As System.Drawing.PointF
            For i As Integer = 0 To Pts2.Length - 1
                Pts22(i) = Pts2(Pts2.Length - 1 - i)
            Next
            Gr.AddCurve(Pts22, Tension)
            Gr.AddLine(Pts2(0), Pts1(0))
            Return Gr
        End Function
        ''' <summary>
        ''' Unit direction of the last segment scaled to Epaisseur / VitesseRetrecissement. For
        ''' example, a last step of (3,4), Epaisseur 15 and the default divisor 3 give norm 5 and a
        ''' result of (3,4). A zero-length last step divides by zero and yields NaN components.
        ''' </summary>
        Private Function GetBoutFinToAdd(ByVal Pts() As System.Drawing.PointF, ByVal Epaisseur As Integer) As System.Drawing.PointF
            Dim Pt As New System.Drawing.PointF(Pts(Pts.Length - 1).X - Pts(Pts.Length - 2).X, Pts(Pts.Length - 1).Y - Pts(Pts.Length - 2).Y)
            Dim Norme As Double = Math.Sqrt(Pt.X ^ 2 + Pt.Y ^ 2)
            Pt = New System.Drawing.PointF(Pt.X / Norme * Epaisseur / VitesseRetrecissement, Pt.Y / Norme * Epaisseur / VitesseRetrecissement)
            Return Pt
        End Function
#End Region

        ''' <summary>
        ''' Converts the cursor to real coordinates and uses the real width of a 2x2-pixel square
        ''' around it as the hit tolerance. This makes the tolerance follow the current zoom. The
        ''' Bounds check runs first and rejects far points before the border test; each call also
        ''' refreshes mBoundsForme.
        ''' </summary>
        Public Function IsOnObject(ByVal x As Single, ByVal y As Single) As Boolean Implements ICoucheItemMSH.IsOnObject
            Dim Pt As Parseur.GeoProjections.MyTriPoint = oFs.oC.GetReelCoordonneesFromPTPBox(x, y)
            IsOnObject = False
            Dim R As New System.Drawing.RectangleF(x - 1, y - 1, 2, 2)
            Dim RReel As Parseur.GeoProjections.MyRectangleF = oFs.oC.GetReelBoundsFromPTPBox(R)
            If Me.Bounds.Contains(Pt) Then
                If GetTriPointArray.IsOnBorder(Pt, 0.3, RReel.Width) Then
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' Bounds of GetPath. Returns RectangleF.Empty when GetPath yields Nothing, that is, when
        ''' fewer than two points resolve.
        ''' </summary>
        Public Function GetBounds() As System.Drawing.RectangleF
            Dim P As System.Drawing.Drawing2D.GraphicsPath = GetPath()
            If Not P Is Nothing Then
                Return P.GetBounds
            Else
                Return System.Drawing.RectangleF.Empty
            End If
        End Function
        Public Overloads Sub GetProprietesFrom(ByVal R As Utilities.Dessin.MyPathBackground)
            mBack.GetProprietesFromBackground(R)
        End Sub
        ''' <summary>
        ''' Uses the stored polyline if present, otherwise a single segment added from origin to
        ''' destination, so the path runs in flow direction. Returns Nothing when fewer than two
        ''' points were added, for example when either end cannot be resolved.
        ''' </summary>
        Public Function GetPath() As System.Drawing.Drawing2D.GraphicsPath
            Dim P As New Drawing2D.GraphicsPath
            If PtsChemin IsNot Nothing Then
                P.AddLines(PtsChemin.ToTableauPointf)
            Else
                Dim TriDest As Parseur.GeoProjections.MyTriPoint = GetPtDest()
                Dim TriOri As Parseur.GeoProjections.MyTriPoint = GetPtOri()
                If TriDest IsNot Nothing AndAlso TriOri IsNot Nothing Then
                    Dim Pt1 As System.Drawing.PointF = TriDest.ToPointF
                    Dim Pt2 As System.Drawing.PointF = TriOri.ToPointF
                    P.AddLine(Pt2, Pt1)
                End If
            End If
            If P.PointCount > 1 Then
                Return P
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Midpoint of the chord pushed sideways by Tension times the half-chord. Example: Pt1
        ''' (0,0), Pt2 (10,0) and Tension 0.5 give midpoint (5,0), v (-5,0) and a result of (5 +
        ''' 0.5·0, 0 - 0.5·(-5)) = (5, 2.5). This third point makes DrawCourbe produce an arc
        ''' instead of a straight line.
        ''' </summary>
        Public Function GetPointMilieu(ByVal Pt1 As System.Drawing.PointF, ByVal Pt2 As System.Drawing.PointF) As Parseur.GeoProjections.MyTriPoint
            Dim Pt3 As New System.Drawing.PointF((Pt1.X + Pt2.X) / 2.0, (Pt1.Y + Pt2.Y) / 2.0)
            Dim v As New System.Drawing.PointF(Pt1.X - Pt3.X, Pt1.Y - Pt3.Y)
            Dim Pt As New Parseur.GeoProjections.MyTriPoint(Pt3.X + Me.Tension * v.Y, Pt3.Y - Me.Tension * v.X)
            Return Pt
        End Function
        ''' <summary>
        ''' Middle vertex of GetTriPointArray, or Nothing when no point resolved. For a plain link
        ''' the array holds origin then destination, so the destination is returned.
        ''' </summary>
        Public Function GetPointMilieu() As Parseur.GeoProjections.MyTriPoint
            Dim Pts As Parseur.GeoProjections.MyTriPointArray = GetTriPointArray()
            If Pts.Length > 0 Then
                ' Length \ 2 is an integer division, so the index is truncated.
                ' Length 2 gives index 1, 3 gives 1, and 5 gives 2.
                Return Pts(Pts.Length \ 2)
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns PtsChemin itself when set, so changes made by a caller alter this flow.
        ''' Otherwise it builds a fresh array of origin then destination, skipping any end that did
        ''' not resolve, so it can hold zero, one or two points.
        ''' </summary>
        Public Function GetTriPointArray() As Parseur.GeoProjections.MyTriPointArray
            If PtsChemin IsNot Nothing Then
                Return PtsChemin
            Else
                Dim UnTriPointArray As New Parseur.GeoProjections.MyTriPointArray
                Dim Pt1 As Parseur.GeoProjections.MyTriPoint = GetPtDest()
                Dim Pt2 As Parseur.GeoProjections.MyTriPoint = GetPtOri()
                If Pt2 IsNot Nothing Then
                    UnTriPointArray.Add(Pt2)
                End If
                If Pt1 IsNot Nothing Then
                    UnTriPointArray.Add(Pt1)
                End If
                Return UnTriPointArray
            End If
        End Function
        ''' <summary>
        ''' Real-coordinate bounds: those of the stored polyline, or a rectangle grown from the two
        ''' resolved ends.
        ''' </summary>
        Public Function GetReelBounds() As Parseur.GeoProjections.MyRectangleF
            If PtsChemin IsNot Nothing Then
                Return PtsChemin.Bounds
            Else
                Dim Pt1 As Parseur.GeoProjections.MyTriPoint = GetPtDest()
                Dim Pt2 As Parseur.GeoProjections.MyTriPoint = GetPtOri()
                Dim UneRect As New Parseur.GeoProjections.MyRectangleF
                UneRect.AddPoint(Pt1)
                UneRect.AddPoint(Pt2)
                Return UneRect
            End If
        End Function
        ''' <summary>
        ''' Same rectangle as GetReelBounds, converted by the map into picture-box coordinates.
        ''' </summary>
        Public Function GetCarteBounds() As Parseur.GeoProjections.MyRectangleF
            If PtsChemin IsNot Nothing Then
                Dim R As System.Drawing.RectangleF = oFs.oC.GetBoundsPBoxFromReelCoordonnees(PtsChemin.Bounds)
                Return New Parseur.GeoProjections.MyRectangleF(R.X, R.Y, R.Width, R.Height)
            Else
                Dim Pt1 As Parseur.GeoProjections.MyTriPoint = GetPtDest()
                Dim Pt2 As Parseur.GeoProjections.MyTriPoint = GetPtOri()
                Dim UneRect As New Parseur.GeoProjections.MyRectangleF
                UneRect.AddPoint(Pt1)
                UneRect.AddPoint(Pt2)
                Dim R As System.Drawing.RectangleF = oFs.oC.GetBoundsPBoxFromReelCoordonnees(UneRect)
                Return New Parseur.GeoProjections.MyRectangleF(R.X, R.Y, R.Width, R.Height)
            End If
        End Function
        ''' <summary>
        ''' Runs SetValeur and discards any exception, for example a missing table or an
        ''' out-of-range column. Fields already set before the failure keep their new values.
        ''' </summary>
        Public Sub SetValeurIndex()
            Try
                SetValeur()
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Reads this row's cell in the layer's value column. mValeurIndex -1 means no variable is
        ''' chosen, so the value resets to missing. Numeric variables fill mValeur and categorical
        ''' (type C) ones fill mCategorie; other types leave every field unchanged. The column is
        ''' mValeurIndex + 1 because table columns are shifted by one from Vars.
        ''' </summary>
        Public Sub SetValeur()
            If oFs.mValeurIndex = -1 Then
                mValeur = 0.0
                mIsMissing = True
            Else
                If Parseur.MyVariable.IsTypeNumeric(oFs.Vars(oFs.mValeurIndex).mType) Then
                    Dim s As String = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, oFs.mValeurIndex + 1)
                    ' In VB, comparing a string to Nothing is true for an empty string as well, so
                    ' blank cells and cells holding only a comma are both stored as 0 and missing.
                    If s = Nothing Or s = "," Then
                        Me.mValeur = 0
                        mIsMissing = True
                    Else
                        Try
                            ' CDbl parses with the current culture. Text it cannot convert becomes
                            ' 0 and missing instead of raising an exception.
                            Me.mValeur = CDbl(s)
                            mIsMissing = False
                        Catch ex As Exception
                            Me.mValeur = 0
                            mIsMissing = True
                        End Try
                    End If
                ElseIf oFs.Vars(oFs.mValeurIndex).mType = Parseur.MyVariable.TypeDeVariable.C Then
                    Dim s As String = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, oFs.mValeurIndex + 1)
                    ' The <> Nothing test is also false for an empty string, so blank cells go to
                    ' the missing branch.
                    If s <> Nothing Then
                        Try
                            Me.mCategorie = s
                            mIsMissing = False
                            If mCategorie = "" Then
                                mIsMissing = True
                            End If
                        Catch ex As Exception
                            mIsMissing = True
                        End Try
                    Else
                        mIsMissing = True
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the cell at column Index + 1 of this row into ID. Read errors are swallowed and
        ''' the previous ID is kept; nothing happens when the layer has no table.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheItemMSH.SetIDIndex
            If oFs.TaSELRAZO IsNot Nothing Then
                Try
                    Me.ID = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Same cell read as SetIDIndex, stored as the origin key later looked up by GetPtOri.
        ''' </summary>
        Public Sub SetIDOriIndex(ByVal Index As Integer)
            If oFs.TaSELRAZO IsNot Nothing Then
                Try
                    Me.IDOri = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Same cell read, stored as the destination key later looked up by GetPtDest.
        ''' </summary>
        Public Sub SetIDDestIndex(ByVal Index As Integer)
            If oFs.TaSELRAZO IsNot Nothing Then
                Try
                    IDDest = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, Index + 1)
                Catch ex As Exception

                End Try
            End If
        End Sub
        ''' <summary>
        ''' Loads this row's text into the layer's shared Vars and returns that same object. A later
        ''' call for another flow overwrites the values. Returns Nothing when the layer, table or
        ''' variables are absent, or when the row index exceeds the table's N.
        ''' </summary>
        Public Function GetVars() As Variables.MyVariables Implements ICoucheItemMSH.GetVars
            If oFs IsNot Nothing AndAlso oFs.TaSELRAZO IsNot Nothing AndAlso oFs.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oFs.Vars IsNot Nothing Then
                Dim T() As String = oFs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                Dim Vars As Variables.MyVariables = oFs.Vars
                Vars.SetValues(T, oFs.TaSELRAZO.mVariables)
                Return Vars
            End If
            Return Nothing
        End Function
        Public Function GetVarsSup() As Variables.MyVariables Implements ICoucheItemMSH.GetVarsSup
            Dim V As Variables.MyVariables = GetVars()
            If V IsNot Nothing Then
                Return V.GetVarsSup
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Expands macros in a label text. &amp;idori and &amp;iddest are replaced first, then
        ''' &amp;id, then each variable in the layer. Variable tokens must be lower case because
        ''' Replace is case-sensitive. Numeric values get a dot as decimal separator. An empty
        ''' intermediate text counts as Nothing and ends the expansion early.
        ''' </summary>
        Public Overloads Function GetTexte(ByVal St As String) As String Implements ICoucheItemMSH.GetTexte
            If St Is Nothing Then
                Return St
            End If
            Dim Str As String = St
            Str = Str.Replace("&idori", IDOri)
            Str = Str.Replace("&iddest", IDDest)
            ' "&id" is only matched when no letter, digit or underscore follows it, so longer
            ' tokens such as "&idori", "&iddest" or variable names starting with "id" stay intact.
            Str = System.Text.RegularExpressions.Regex.Replace(Str, "&id(?!\w)", Function(m As System.Text.RegularExpressions.Match) If(Me.ID, ""))
            ' Row values are loaded into the shared Vars first, so the replacements below use this
            ' flow's row.
            If oFs IsNot Nothing AndAlso oFs.TaSELRAZO IsNot Nothing AndAlso oFs.TaSELRAZO.N >= IndexPostionDansFichier AndAlso oFs.Vars IsNot Nothing Then
                Dim T() As String = oFs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                oFs.Vars.SetValues(T, oFs.TaSELRAZO.mVariables)
                Dim Ordre As New System.Collections.Generic.List(Of DictionaryEntry)
                For Each e As DictionaryEntry In oFs.Vars
                    Ordre.Add(e)
                Next
                ' Sorted by descending name length so a long name is replaced before any shorter
                ' name it starts with. For example, &pop2 is replaced before &pop, which would
                ' otherwise turn "&pop2" into the value of pop followed by "2".
                Ordre.Sort(Function(a As DictionaryEntry, b As DictionaryEntry) CType(b.Value, Variables.MyVariable).Nom.Length.CompareTo(CType(a.Value, Variables.MyVariable).Nom.Length))
                For Each v As DictionaryEntry In Ordre
                    If Str = Nothing Then
                        Return Nothing
                    End If
                    Dim obj As Variables.MyVariable = CType(v.Value, Variables.MyVariable)
                    If Parseur.MyVariable.IsTypeNumeric(obj.mType) Then
                        If obj.Valeur <> Nothing Then
                            Str = Str.Replace("&" & obj.Nom.ToLower, obj.Valeur.ToString.Replace(",", "."))
                        Else
                            Str = Str.Replace("&" & obj.Nom.ToLower, "")
                            If Str = Nothing Then
                                Return Nothing
                            End If
                        End If
                        ' Runs after the plain token, which cannot touch "&label_" forms because
                        ' the "&" there is followed by "label_", not the variable name.
                        Str = Str.Replace("&label_" & obj.Nom.ToLower, obj.Label)
                    Else
                        Str = Str.Replace("&" & obj.Nom.ToLower, obj.Valeur)
                        If Str = Nothing Then
                            Return Nothing
                        End If
                        Str = Str.Replace("&label_" & obj.Nom.ToLower, obj.Label)
                    End If
                Next
            End If
            Str = RemplaceFormat(Str)
            Return Str
        End Function
        ''' <summary>
        ''' Handler attached to a label's filter event. It evaluates the filter expression against
        ''' this flow's row. A numeric result is negated and converted to Boolean, so 0 gives False
        ''' and any other integer, such as 1 or -1, gives True. A non-numeric result gives False.
        ''' Without a layer or table, Resultat keeps whatever the caller passed.
        ''' </summary>
        Public Sub Etiquette_ResFiltre(ByVal Filtre As String, ByRef Resultat As Boolean)
            If oFs IsNot Nothing AndAlso oFs.TaSELRAZO IsNot Nothing Then
                Dim P As New Parseur.ClasseParseur
                Dim V As Parseur.MyVariables = oFs.TaSELRAZO.VariablesAttributs
                Dim T() As String = oFs.TaSELRAZO.RecupLigneTexte(IndexPostionDansFichier)
                V.SetValues(T)
                P.PasseVariables(V, oFs.TaSELRAZO.EncodeIN)
                P.Phrase = Filtre
                P.Calcule()
                If IsNumeric(P.Resultat) Then
                    Resultat = -CInt(P.Resultat)
                Else
                    Resultat = False
                End If
            End If
        End Sub
        ''' <summary>
        ''' Runs SetCategorie and ignores any exception, keeping whatever had been assigned before
        ''' the failure.
        ''' </summary>
        Public Sub SetCategorieIndex()
            Try
                SetCategorie()
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Like SetValeur, but always stores the cell text as a category, whatever the variable
        ''' type. Blank cells are missing. A lone comma counts as missing only for numeric
        ''' variables. With no chosen variable it resets mValeur, not mCategorie.
        ''' </summary>
        Public Sub SetCategorie()
            If oFs.mValeurIndex = -1 Then
                mValeur = 0.0
                mIsMissing = True
            Else
                Dim s As String = oFs.TaSELRAZO.Cell(IndexPostionDansFichier, oFs.mValeurIndex + 1)
                If s <> Nothing Then
                    Try
                        Me.mCategorie = s
                        mIsMissing = False
                        If mCategorie = "" Then
                            mIsMissing = True
                            Exit Sub
                        End If
                        If mCategorie = "," And Parseur.MyVariable.IsTypeNumeric(oFs.Vars(oFs.mValeurIndex).mType) Then
                            mIsMissing = True
                        End If
                    Catch ex As Exception
                        mIsMissing = True
                    End Try
                Else
                    mIsMissing = True
                End If
            End If
        End Sub

        ''' <summary>
        ''' Resolves the origin by the layer's origin parent type. A map gives the centre of its
        ''' major bounds. A point gives the city coordinate within group GRORI. A polygon or network
        ''' gives the centre of its bounds. Geometry is opened and closed around each read. Returns
        ''' Nothing for an unknown key or group, or for any other parent type such as Aucun.
        ''' </summary>
        Friend Function GetPtOri() As Parseur.GeoProjections.MyTriPoint
            Select Case oFs.TypeDeFluORI
                Case Fonctions.TypeDeParent.Carte
                    ' The map case looks the key up directly in the map collection; no group name
                    ' is involved.
                    Dim oC As Base.MyCarte = oFs.oC.mCartes.Item(IDOri)
                    If oC IsNot Nothing Then
                        oC.OpenPTS()
                        Dim Pt As Parseur.GeoProjections.MyTriPoint = oC.GetBoundsMajeur(oC.GetPath).Centre
                        oC.ClosePTS()
                        Return Pt
                    End If
                Case Fonctions.TypeDeParent.Point
                    If oFs.oC.mVilles.CleExiste(oFs.GRORI) Then
                        Dim oVille As Points.MyVille = oFs.oC.mVilles(oFs.GRORI).Item(IDOri)
                        If oVille IsNot Nothing Then
                            Return oVille.Coord
                        End If
                    End If
                Case Fonctions.TypeDeParent.Polygone
                    If oFs.oC.mPolygones.CleExiste(oFs.GRORI) Then
                        Dim oPoly As Polygones.MyPolygone = oFs.oC.mPolygones(oFs.GRORI).Item(IDOri)
                        If oPoly IsNot Nothing Then
                            oPoly.OpenPTS()
                            Dim Bounds As Parseur.GeoProjections.MyRectangleF = oPoly.GetBounds
                            oPoly.ClosePTS()
                            Return Bounds.Centre
                        End If
                    End If
                Case Fonctions.TypeDeParent.Reseau
                    If oFs.oC.mReseaux.CleExiste(oFs.GRORI) Then
                        Dim oRes As Reseaux.MyReseau = oFs.oC.mReseaux(oFs.GRORI).Item(IDOri)
                        If oRes IsNot Nothing Then
                            oRes.OpenPTS()
                            Dim Bounds As Parseur.GeoProjections.MyRectangleF = oRes.GetBounds
                            oRes.ClosePTS()
                            Return Bounds.Centre
                        End If
                    End If
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Mirror of GetPtOri using the destination parent type, group GRDEST and IDDest.
        ''' </summary>
        Friend Function GetPtDest() As Parseur.GeoProjections.MyTriPoint
            Select Case oFs.TypeDeFluDEST
                Case Fonctions.TypeDeParent.Carte
                    Dim oC As Base.MyCarte = oFs.oC.mCartes.Item(IDDest)
                    If oC IsNot Nothing Then
                        oC.OpenPTS()
                        Dim Pt As Parseur.GeoProjections.MyTriPoint = oC.GetBoundsMajeur(oC.GetPath).Centre
                        oC.ClosePTS()
                        Return Pt
                    End If
                Case Fonctions.TypeDeParent.Point
                    If oFs.oC.mVilles.CleExiste(oFs.GRDEST) Then
                        Dim oVille As Points.MyVille = oFs.oC.mVilles(oFs.GRDEST).Item(IDDest)
                        If oVille IsNot Nothing Then
                            Return oVille.Coord
                        End If
                    End If
                Case Fonctions.TypeDeParent.Polygone
                    If oFs.oC.mPolygones.CleExiste(oFs.GRDEST) Then
                        Dim oPoly As Polygones.MyPolygone = oFs.oC.mPolygones(oFs.GRDEST).Item(IDDest)
                        If oPoly IsNot Nothing Then
                            oPoly.OpenPTS()
                            Dim Bounds As Parseur.GeoProjections.MyRectangleF = oPoly.GetBounds
                            oPoly.ClosePTS()
                            Return Bounds.Centre
                        End If
                    End If
                Case Fonctions.TypeDeParent.Reseau
                    If oFs.oC.mReseaux.CleExiste(oFs.GRDEST) Then
                        Dim oRes As Reseaux.MyReseau = oFs.oC.mReseaux(oFs.GRDEST).Item(IDDest)
                        If oRes IsNot Nothing Then
                            oRes.OpenPTS()
                            Dim Bounds As Parseur.GeoProjections.MyRectangleF = oRes.GetBounds
                            oRes.ClosePTS()
                            Return Bounds.Centre
                        End If
                    End If
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Line width in drawing units. Pure discretisation uses this flow's DWidth1. Otherwise a
        ''' present value is interpolated linearly from DWidth2 at Stat.Min to DWidth1 at Stat.Max;
        ''' missing values and flat statistics use DWidth1. The result is then multiplied by the
        ''' map's stroke ratio TR. Example: DWidth2 2, DWidth1 10, Min 0, Max 100 and value 25 give
        ''' 2 + 8·0.25 = 4, and TR 1.5 makes it 6.
        ''' </summary>
        Public Function GetEpaisseur() As Double
            Dim Epaisseur As Integer
            Dim TR As Double = 1
            If Me.Stat IsNot Nothing Then
                If oFs IsNot Nothing Then
                    If oFs.oC IsNot Nothing Then
                        TR = oFs.oC.GetTransformRapportTrait
                    End If
                    If oFs.mTypeAnalyse = MyFlux.TypeAnalyse.Discretisation Then
                        Epaisseur = mBack.Bord.DWidth1
                    ElseIf oFs.mTypeAnalyse = MyFlux.TypeAnalyse.Discret_et_Proportionnelle Then
                        If Me.mIsMissing Then
                            Epaisseur = mBack.Bord.DWidth1
                        Else
                            If Me.Stat.Max > Me.Stat.Min Then
                                ' CInt rounds halves to even, and values outside [Min, Max]
                                ' extrapolate beyond the width range.
                                Epaisseur = CInt(oFs.mBack.Bord.DWidth2 + (oFs.mBack.Bord.DWidth1 - oFs.mBack.Bord.DWidth2) * (mValeur - Stat.Min) / (Stat.Max - Stat.Min))
                            Else
                                Epaisseur = CInt(oFs.mBack.Bord.DWidth1)
                            End If
                        End If
                    Else
                        If Me.mIsMissing Then
                            Epaisseur = mBack.Bord.DWidth1
                        Else
                            If Me.Stat.Max > Me.Stat.Min Then
                                Epaisseur = CInt(mBack.Bord.DWidth2 + (mBack.Bord.DWidth1 - mBack.Bord.DWidth2) * (mValeur - Stat.Min) / (Stat.Max - Stat.Min))
                            Else
                                Epaisseur = CInt(mBack.Bord.DWidth1)
                            End If
                        End If
                    End If
                Else
                    If Me.mIsMissing Then
                        Epaisseur = mBack.Bord.DWidth1
                    Else
                        If Me.Stat.Max > Me.Stat.Min Then
                            Epaisseur = CInt(mBack.Bord.DWidth2 + (mBack.Bord.DWidth1 - mBack.Bord.DWidth2) * (mValeur - Stat.Min) / (Stat.Max - Stat.Min))
                        Else
                            Epaisseur = CInt(mBack.Bord.DWidth1)
                        End If
                    End If
                End If
            Else
                Epaisseur = mBack.Bord.DWidth1
            End If
            Return Epaisseur * TR
        End Function
        ''' <summary>
        ''' Skips drawing when the cached bounds lie fully outside the visible real rectangle.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF)
            If IsDrawable(RealScreenBounds) Then
                Draw(g)
            End If
        End Sub
        ''' <summary>
        ''' A flow whose two parent types are both Aucun draws its stored polyline. Otherwise both
        ''' keys must be present and both ends must resolve before an arrow is drawn. The Double
        ''' from GetEpaisseur is rounded to the Integer parameter of the drawing methods.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics) Implements ICoucheItemMSH.Draw
            OpenPTS()
            If oFs.oC Is Nothing Then
                Exit Sub
            End If
            If oFs.TypeDeFluORI = Fonctions.TypeDeParent.Aucun And oFs.TypeDeFluDEST = Fonctions.TypeDeParent.Aucun Then
                If PtsChemin IsNot Nothing Then
                    DrawChemin(g, GetEpaisseur)
                    ClosePTS()
                    Exit Sub
                End If
            End If
            If IDOri = Nothing Or IDDest = Nothing Then Exit Sub
            Dim TriOri As Parseur.GeoProjections.MyTriPoint = GetPtOri()
            Dim TriDest As Parseur.GeoProjections.MyTriPoint = GetPtDest()
            If Not (IsNothing(TriOri) Or IsNothing(TriDest)) Then
                Dim Pt2 As System.Drawing.PointF
                Dim Pt1 As System.Drawing.PointF = TriOri.ToPointF
                Pt2 = TriDest.ToPointF
                DrawCourbe(g, GetEpaisseur, Pt1, Pt2)
            End If
            ClosePTS()
        End Sub
        ''' <summary>
        ''' Rebuilds mOp for the chosen line type. Curved types add the offset point from
        ''' GetPointMilieu and sample an arc through the three points; straight types use the two
        ''' ends. The bevelled cases call DrawFleche with the same arguments as their plain
        ''' counterparts. The arrow cap is an IDisposable GDI+ object, so it is released after
        ''' drawing.
        ''' </summary>
        Public Sub DrawCourbe(ByVal g As Graphics, ByVal Epaisseur As Integer, ByVal PtOri As System.Drawing.PointF, ByVal PtDest As System.Drawing.PointF)
            g.SmoothingMode = SmoothingMode.HighQuality
            Dim Arrow As Drawing2D.AdjustableArrowCap = Me.mBack.Bord.GetAdjustableArrowCap
            Select Case TypeDeLigne
                Case TypeLigneEnum.CourbeNormale
                    ReDim mOp(2)
                    mOp(0) = PtOri
                    mOp(1) = GetPointMilieu(PtOri, PtDest).ToPointF
                    mOp(2) = PtDest
                    Dim Arc As New Geometrie.MyArc(mOp(0), mOp(1), mOp(2))
                    Dim Pts() As System.Drawing.PointF = Arc.GetPointsArc(100)
                    mBack.Back.DrawFleche(g, Epaisseur, Pts, Arrow)
                Case TypeLigneEnum.DroiteNormale
                    ReDim mOp(1)
                    mOp(0) = PtOri
                    mOp(1) = PtDest
                    mBack.Back.DrawFleche(g, Epaisseur, mOp, Arrow)
                Case TypeLigneEnum.CourbeBizaute
                    ReDim mOp(2)
                    mOp(0) = PtOri
                    mOp(1) = GetPointMilieu(PtOri, PtDest).ToPointF
                    mOp(2) = PtDest
                    Dim Arc As New Geometrie.MyArc(mOp(0), mOp(1), mOp(2))
                    Dim Pts() As System.Drawing.PointF = Arc.GetPointsArc(100)
                    mBack.Back.DrawFleche(g, Epaisseur, Pts, Arrow)
                Case TypeLigneEnum.DroiteBizaute
                    ReDim mOp(1)
                    mOp(0) = PtOri
                    mOp(1) = PtDest
                    mBack.Back.DrawFleche(g, Epaisseur, mOp, Arrow)
            End Select
            Arrow.Dispose()
        End Sub
        ''' <summary>
        ''' Draws the stored polyline as one arrow at the given width. Smoothing is still switched
        ''' to high quality on g when there is no polyline.
        ''' </summary>
        Public Sub DrawChemin(ByVal g As Graphics, ByVal Epaisseur As Integer)
            g.SmoothingMode = SmoothingMode.HighQuality
            If PtsChemin Is Nothing Then
                Exit Sub
            End If
            Dim Arrow As Drawing2D.AdjustableArrowCap = Me.mBack.Bord.GetAdjustableArrowCap
            mBack.Back.DrawFleche(g, Epaisseur, PtsChemin.ToTableauPointf, Arrow)
            Arrow.Dispose()
        End Sub

        ''' <summary>
        ''' Region a label would cover, anchored at the screen centre of the flow's real bounds. An
        ''' empty region is returned when there is no layer or text, when the label is hidden, or
        ''' when the anchor falls outside the clip. The label's text object receives the table and
        ''' row before expansion so its macros read this flow's data.
        ''' </summary>
        Public Function GetRegionEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String) As System.Drawing.Region
            If oFs Is Nothing Then
                Return New System.Drawing.Region
            End If
            Dim LimiteClip As System.Drawing.RectangleF = g.ClipBounds
            Dim Et As MyEtiquette = CType(mEtiquettes(ID), MyEtiquette)
            If Et IsNot Nothing Then
                If Et.MacroTexte = "" And Et.Texte = "" Then
                    Return New System.Drawing.Region
                End If
                If Not Et.IsAffiche Then
                    Return New System.Drawing.Region
                End If
                OpenPTS()
                Dim UnPt As System.Drawing.Point
                Dim RReel As System.Drawing.RectangleF = oFs.oC.GetBoundsPBoxFromReelCoordonnees(GetReelBounds)
                ClosePTS()
                UnPt = New System.Drawing.Point(CInt(RReel.Left + RReel.Width / 2), CInt(RReel.Top + RReel.Height / 2))
                Et.PositionTemporaire = UnPt
                Et.mT.TaSELRAZO = oFs.TaSELRAZO
                Et.mT.IndexPositionDansFichier = IndexPostionDansFichier
                Et.Texte = Et.mT.GetTexte(Et.MacroTexte)
                If Et.Texte <> "" Then
                    If LimiteClip.Contains(UnPt.X, UnPt.Y) Then
                        Et.SetRetiquette(g, Et.Texte)
                    Else
                        Return New System.Drawing.Region
                    End If
                    Return Et.mT.GetRegion(g, UnPt.X, UnPt.Y)
                End If
            End If
            Return New System.Drawing.Region
        End Function
        ''' <summary>
        ''' Draws one label. Its old rectangle is cleared first, and the filter runs unless the
        ''' caller already applied it. The handler is attached only for that call, so the filter
        ''' sees this flow's row. The anchor is the midpoint of the two middle path points. The font
        ''' is switched to its export form for drawing and then restored. Curvilinear labels follow
        ''' the whole path instead of the anchor.
        ''' </summary>
        Public Overloads Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal IsFiltreApplied As Boolean) Implements ICoucheItemMSH.DrawEtiquette
            If oFs.oC Is Nothing Then
                Exit Sub
            End If
            Dim Et As MyEtiquette = CType(mEtiquettes(ID), MyEtiquette)
            If Et IsNot Nothing Then
                Et.REtiquette = Nothing
                If Et.MacroTexte = "" And Et.Texte = "" Then
                    Exit Sub
                End If
                If Not IsFiltreApplied Then
                    AddHandler Et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    Et.mT.AppliquerFiltre()
                    RemoveHandler Et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                End If
                If Not Et.IsAffiche Then
                    Exit Sub
                End If
                OpenPTS()
                Dim path As System.Drawing.Drawing2D.GraphicsPath = Me.GetPath
                ClosePTS()
                If path Is Nothing Then
                    Exit Sub
                End If
                If Not IsNothing(path.PathPoints) Then
                    Dim Pt As System.Drawing.PointF, PtA1, PtA2 As System.Drawing.PointF
                    Dim RReel As System.Drawing.RectangleF = path.GetBounds
                    ' For an even count, such as 2 points, indexes 0 and 1 are averaged, giving
                    ' the middle of a straight link. For 3 points, floor 1 and ceiling 2 are
                    ' averaged. The Double indexes convert implicitly to Integer.
                    If path.PathPoints.Length / 2 = Int(path.PathPoints.Length / 2) Then
                        PtA1 = path.PathPoints(path.PathPoints.Length / 2 - 1)
                        PtA2 = path.PathPoints(path.PathPoints.Length / 2)
                        Pt = New System.Drawing.PointF((PtA1.X + PtA2.X) / 2.0F, (PtA1.Y + PtA2.Y) / 2.0F)
                    Else
                        PtA1 = path.PathPoints(Math.Floor(path.PathPoints.Length / 2))
                        PtA2 = path.PathPoints(Math.Ceiling(path.PathPoints.Length / 2))
                        Pt = New System.Drawing.PointF((PtA1.X + PtA2.X) / 2.0F, (PtA1.Y + PtA2.Y) / 2.0F)
                    End If
                    Et.mT.TaSELRAZO = oFs.TaSELRAZO
                    Et.mT.IndexPositionDansFichier = IndexPostionDansFichier
                    Et.Texte = Et.mT.GetTexte(Et.MacroTexte)
                    Et.PositionTemporaire = Point.Round(Pt)
                    If Et.Texte <> "" Then
                        Et.F = Config.Déclarations.CONFIG.CARTE.GetFontExport(Et.F)
                        Et.EpObjet = 0
                        If Et.PosText = Utilities.Dessin.MyTexte.TypePositionTexte.Curviligne Then
                            Et.Draw(g, path)
                        Else
                            Et.Draw(g, CInt(Pt.X), CInt(Pt.Y))
                        End If
                        Et.F = Config.Déclarations.CONFIG.CARTE.GetFontDessin(Et.F)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Culls against the visible real rectangle, runs the filter once, then calls the other
        ''' overload with IsFiltreApplied True so the filter is not evaluated twice.
        ''' </summary>
        Public Overloads Sub DrawEtiquette(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheItemMSH.DrawEtiquette
            Dim Et As MyEtiquette = CType(mEtiquettes(ID), MyEtiquette)
            If Et IsNot Nothing Then
                Et.REtiquette = Nothing
                If Et.MacroTexte = "" And Et.Texte = "" Then
                    Exit Sub
                End If
                If IsDrawable(RealScreenBounds) Then
                    AddHandler Et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    Et.mT.AppliquerFiltre()
                    RemoveHandler Et.mT.ResFiltre, AddressOf Etiquette_ResFiltre
                    If Not Et.IsAffiche Then
                        Exit Sub
                    End If
                    DrawEtiquette(g, ID, True)
                End If
            End If
        End Sub
        ''' <summary>
        ''' True as soon as any label of this flow is under the mouse, checked in dictionary order.
        ''' </summary>
        Public Overloads Function IsOnEtiquette(ByVal PositionSouris As System.Drawing.Point) As Boolean Implements ICoucheItemMSH.IsOnEtiquette
            Dim E As DictionaryEntry
            For Each E In mEtiquettes
                If IsOnEtiquette(CStr(E.Key), PositionSouris) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' A hit needs the label to be displayed, the shared visibility flag set, a macro text
        ''' present, a visible bitmap entry for the label in the map, and the label's own hit test
        ''' to pass.
        ''' </summary>
        Public Overloads Function IsOnEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As Boolean
            Dim Et As IEtiquettes = CType(mEtiquettes.Item(ID), IEtiquettes)
            If Et.IsAffiche AndAlso Me.IsVisibleEtiquette(Et.ID) AndAlso Et.MacroTexte IsNot Nothing AndAlso oFs.oC.ListeBMP(Et.ID) IsNot Nothing AndAlso oFs.oC.ListeBMP(Et.ID).IsVisible AndAlso Et.IsOnEtiquette(PositionSouris) Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns the first label under the mouse, in dictionary order, or Nothing.
        ''' </summary>
        Public Overloads Function GetEtiquette(ByVal PositionSouris As System.Drawing.Point) As IEtiquettes Implements ICoucheItemMSH.GetEtiquette
            Dim E As DictionaryEntry, Et As IEtiquettes
            For Each E In mEtiquettes
                Et = CType(E.Value, IEtiquettes)
                If IsOnEtiquette(CStr(E.Key), PositionSouris) Then
                    Return GetEtiquette(CStr(E.Key), PositionSouris)
                End If
            Next
            Return Nothing
        End Function
        Public Overloads Function GetEtiquette(ByVal ID As String, ByVal PositionSouris As System.Drawing.Point) As IEtiquettes
            Dim Et As IEtiquettes = CType(mEtiquettes.Item(ID), IEtiquettes)
            If Et.IsAffiche AndAlso Me.IsVisibleEtiquette(Et.ID) AndAlso Et.MacroTexte IsNot Nothing AndAlso oFs.oC.ListeBMP(Et.ID) IsNot Nothing AndAlso oFs.oC.ListeBMP(Et.ID).IsVisible AndAlso Et.IsOnEtiquette(PositionSouris) Then
                Return Et
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Culls only when IsDessine is False and the cached bounds have positive width and height.
        ''' A flow whose bounds are a horizontal or vertical line is therefore always drawn. It is
        ''' rejected only when the intersection has both sides zero, which is what Intersect returns
        ''' for rectangles that do not overlap.
        ''' </summary>
        Private Function IsDrawable(ByVal RealScreenBounds As System.Drawing.RectangleF) As Boolean
            If Not IsDessine Then
                If mBoundsForme.Width > 0 And mBoundsForme.Height > 0 Then
                    Dim R As System.Drawing.RectangleF = System.Drawing.RectangleF.Intersect(mBoundsForme.ToRectangleF, RealScreenBounds)
                    If R.Width = 0 And R.Height = 0 Then
                        Return False
                    End If
                End If
            End If
            Return True
        End Function
        ''' <summary>
        ''' Refreshes the cached bounds only when the layer's source file exists, and never when
        ''' IsDessine is True.
        ''' </summary>
        Public Sub RecalculBounds()
            If IsDessine Then
                Exit Sub
            End If
            If oFs IsNot Nothing AndAlso IO.File.Exists(oFs.FichierSourceMSH) Then
                mBoundsForme = GetReelBounds()
            End If
        End Sub
        Public Sub OpenPTS() Implements ICoucheItemMSH.OpenPTS
            mIsOpenPTS = True
            If IsDessine Then Exit Sub
            If mBoundsForme.Width = 0 And mBoundsForme.Height = 0 Then
            End If

        End Sub
        Public Sub ClosePTS() Implements ICoucheItemMSH.ClosePTS
            mIsOpenPTS = False
            If IsDessine Then Exit Sub
        End Sub
        Public Sub OpenPath() Implements ICoucheItemMSH.OpenPath


        End Sub

        ''' <summary>
        ''' Copies style, keys, value, category and cached bounds, and deep-clones the labels,
        ''' background, polyline and statistics. oFs is not copied, so the clone needs a parent
        ''' before use, and mOp arrays are rebuilt on the next draw. If Stat is Nothing, the clone
        ''' keeps the fresh Stat from its field initializer.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone, ICoucheItemMSH.Clone
            Dim Flu As New MyFlu
            Flu.IndexPostionDansFichier = Me.IndexPostionDansFichier
            Flu.IsDessine = Me.IsDessine
            Flu.mEtiquettes = CType(mEtiquettes.Clone, MyEtiquettes)
            Flu.ID = Me.ID
            Flu.VitesseRetrecissement = Me.VitesseRetrecissement
            Flu.mBack = CType(mBack.Clone, Utilities.Dessin.MyPathBackground)
            Flu.DashCap = DashCap
            Flu.DashStyle = DashStyle
            Flu.LineJoin = LineJoin
            Flu.StartCap = StartCap
            Flu.EndCap = EndCap
            Flu.TypeDeLigne = TypeDeLigne
            Flu.Tension = Tension
            Flu.IDOri = IDOri
            Flu.IDDest = IDDest
            Flu.mIsMissing = mIsMissing
            Flu.mValeur = mValeur
            Flu.mCategorie = mCategorie
            If PtsChemin IsNot Nothing Then
                Flu.PtsChemin = PtsChemin.Clone
            End If
            Flu.mBoundsForme = mBoundsForme
            Flu.mIsOpenPTS = mIsOpenPTS
            If Stat IsNot Nothing Then
                Flu.Stat = CType(Stat.Clone, Variables.MyStat)
            End If
            Return Flu
        End Function

        ''' <summary>
        ''' Only the temporary point arrays are released; labels, background and polyline stay in
        ''' place.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose, ICoucheItemMSH.Dispose
            mOp = Nothing
            mOp1 = Nothing
            mOp2 = Nothing
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first so configuration defaults exist, then lets the
        ''' serializer overwrite the stored fields.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyClass.New()
            Serialisation.MySerialiseur.SetValues(Me, info)
        End Sub

        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Lets the discretisation code assign a category and its missing flag directly, without
        ''' reading the table.
        ''' </summary>
        Public Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean) Implements Base.Divers.IItemDiscretisable.SetCategorie
            mCategorie = Value
            mIsMissing = IsMissing
        End Sub
        ''' <summary>
        ''' Each read recomputes and caches the real bounds without raising BoundsChanged. Only an
        ''' explicit assignment raises the event.
        ''' </summary>
        Public Property Bounds() As Parseur.GeoProjections.MyRectangleF
            Get
                mBoundsForme = GetReelBounds()
                Return mBoundsForme
            End Get
            Set(ByVal Value As Parseur.GeoProjections.MyRectangleF)
                mBoundsForme = Value
                RaiseEvent BoundsChanged(Me, New System.EventArgs)
            End Set
        End Property

        Public Event BoundsChanged As System.EventHandler Implements Divers.IItemDiscretisable.BoundsChanged
#Region "IItemDiscretisable"

        ''' <summary>
        ''' Zero-based row, one less than IndexPostionDansFichier.
        ''' </summary>
        Public ReadOnly Property Row() As Integer Implements Divers.IItemDiscretisable.Row
            Get
                Return IndexPostionDansFichier - 1
            End Get
        End Property

#End Region
        ''' <summary>
        ''' Straight and arc shapes, each with a plain and a bevelled form. Only the bevelled ones
        ''' trigger edge computation in CalculBordures.
        ''' </summary>
        Public Enum TypeLigneEnum
            DroiteNormale
            CourbeNormale
            DroiteBizaute
            CourbeBizaute
        End Enum

    End Class
End Namespace
