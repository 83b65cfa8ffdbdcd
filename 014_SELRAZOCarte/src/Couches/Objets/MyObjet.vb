' Keeps a list of drawable map shapes (rectangles, ellipses, polygons, lines and curves) and
' applies geometry, hit testing, drawing and cloning to them as a group. MyObjets holds the
' collection plus default style values. Add, Clone and GetProprietesFromObjets push its
' background, tension and shape type onto items through SetProprietesTo, so items take the
' collection's style rather than keeping their own. Each MyObjet stores either a box (Rect) or a
' point array (mOp) depending on mType, and its scale, move and rotate steps update both. Hit
' tests and drawing walk the list in stored order, and MySerialiseur does the work of both
' ISerializable implementations.
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Imaging
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base.Divers

Namespace Couches.Objets

    ''' <summary>
    ''' Collection of MyObjet keyed by ID with case ignored; Add refuses an ID already present, so
    ''' items added that way have distinct IDs.
    ''' </summary>
    <Serializable()> _
    Public Class MyObjets
        Inherits CollectionBase
        Implements ICloneable
        Implements ISerializable

        ''' <summary>
        ''' Of the style fields here, only mBack, Tension and mType are used by this class's
        ''' methods; the rest keep their defaults unless set from outside.
        ''' </summary>
        Public Width As Integer = 1
        Public BorderWidth As Integer = 2
        Public Couleur1 As Color = Color.Black
        Public Couleur2 As Color = Color.Red
        Public Opacite As Integer = 100
        Public Tension As Single = 0.5
        Public IsPlein As Boolean = False
        Public IsBord As Boolean = True
        Public DashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public StartCap As Drawing2D.LineCap = Drawing2D.LineCap.NoAnchor
        Public EndCap As Drawing2D.LineCap = Drawing2D.LineCap.NoAnchor
        Public DashCap As System.Drawing.Drawing2D.DashCap = System.Drawing.Drawing2D.DashCap.Round
        Public LineJoin As System.Drawing.Drawing2D.LineJoin = System.Drawing.Drawing2D.LineJoin.Round
        Public mBack As New MyBackground

        ''' <summary>
        ''' Shape type given to each item that passes through Add or ChangeProprietesItems, so those
        ''' items all share it.
        ''' </summary>
        Public mType As MyObjet.TypeObjet = MyObjet.TypeObjet.Rectangle

        Public Sub New()
        End Sub

        Default Public Overloads Property Item(ByVal Index As Integer) As MyObjet
            Get
                ' An index out of range raises inside the list; the exception is swallowed and
                ' Nothing is returned instead.
                Try
                    Return DirectCast(Me.List(Index), MyObjet)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
            Set(ByVal value As MyObjet)
                ' No range check, and no style copy or duplicate-ID check, unlike Add.
                Me.List(Index) = value
            End Set
        End Property

        Default Public Overloads Property Item(ByVal ID As String) As MyObjet
            Get
                ' IDs are upper-cased on both sides so case is ignored; the first match in list
                ' order wins, and Nothing is returned if none matches.
                For Each Lay As MyObjet In Me.List
                    If Lay.ID.ToUpper = ID.ToUpper Then
                        Return Lay
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal value As MyObjet)
                Dim Lay As MyObjet
                ' Every item whose ID matches is replaced, not just the first, and the new value
                ' keeps its own style.
                For i As Integer = 0 To List.Count - 1
                    Lay = DirectCast(List(i), MyObjet)
                    If UCase(Lay.ID) = ID.ToUpper Then
                        List(i) = value
                    End If
                Next
            End Set
        End Property

        Public Overloads Sub Add(ByVal Lig As MyObjet)
            ' An object whose ID is already present (ignoring case) is silently dropped; otherwise
            ' its background, tension and shape type are overwritten with the collection's before
            ' it is stored.
            If ObjetExiste(Lig.ID) = False Then
                SetProprietesTo(Lig)
                Me.List.Add(Lig)
            End If
        End Sub

        ''' <summary>
        ''' Copies the three shared properties onto one item; used by Add and ChangeProprietesItems.
        ''' </summary>
        Sub SetProprietesTo(ByRef R As MyObjet)
            R.mBack = mBack.Clone
            R.Tension = Tension
            R.mType = mType
        End Sub

        ''' <summary>
        ''' Takes the shared properties from another collection first, then reapplies them to every
        ''' item held here, so existing items follow the new values.
        ''' </summary>
        Sub GetProprietesFromObjets(ByRef R As MyObjets)
            mBack = R.mBack.Clone
            Tension = R.Tension
            mType = R.mType
            ChangeProprietesItems()
        End Sub

        Sub ChangeProprietesItems()
            For i As Integer = 0 To List.Count - 1
                SetProprietesTo(Me(i))
            Next
        End Sub

        Public Overloads Sub Remove(ByVal Index As Integer)
            ' Out-of-range indexes, including any index on an empty list, return without doing
            ' anything.
            If Index > Count - 1 Or Index < 0 Then
                Exit Sub
            End If
            Try
                Me.List.RemoveAt(Index)
            Catch ex As Exception
            End Try

        End Sub

        Public Overloads Sub Remove(ByVal Nom As String)
            Dim R As MyObjet
            ' The loop bound is fixed on entry, so Exit For is needed after a removal; going on
            ' would read past the shortened list. Only the first ID match (ignoring case) is
            ' removed.
            For i As Integer = 0 To List.Count - 1
                R = DirectCast(List(i), MyObjet)
                If Nom.ToUpper = R.ID.ToUpper Then
                    Remove(i)
                    Exit For
                End If
            Next
        End Sub

        Public Function ObjetExiste(ByVal ID As String) As Boolean
            For Each Lay As MyObjet In Me.List
                If Lay.ID.ToUpper = ID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Sets the parent map reference oC on each item; nothing else in this file assigns it.
        ''' </summary>
        Sub SetParentCarte(ByVal C As MyCartes)
            For Each F As MyObjet In List
                F.oC = C
            Next
        End Sub

        ''' <summary>
        ''' Mirrors each point's Y inside a height H, so y becomes H - y (with H = 100, y = 30 gives
        ''' 70). W is not used, and X coordinates and each item's Rect stay as they are.
        ''' </summary>
        Sub RetourneCarte(ByVal W As Integer, ByVal H As Integer)
            Dim Pt As PointF
            For Each F As MyObjet In List
                For i As Integer = 0 To F.mOp.Length - 1
                    Pt = New PointF(F.mOp(i).X, F.mOp(i).Y)
                    F.mOp(i).Y = H - Pt.Y
                Next
            Next
        End Sub

        ''' <summary>
        ''' Scale, move, rotate and draw all forward to each item in list order; because drawing
        ''' follows that order, later items paint over earlier ones.
        ''' </summary>
        Sub ChangeRapport(ByVal R As Single)
            For Each F As MyObjet In List
                F.ChangeRapport(R)
            Next
        End Sub

        Sub Translate(ByVal x As Single, ByVal y As Single)
            For Each F As MyObjet In List
                F.Translate(x, y)
            Next
        End Sub

        Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal W As Integer, ByVal H As Integer)
            For Each F As MyObjet In List
                F.Rotate(R, W, H)
            Next
        End Sub

        Sub Draw(ByVal g As Graphics)
            For Each F As MyObjet In List
                F.Draw(g)
            Next
        End Sub

        ''' <summary>
        ''' As soon as any item's enlarged bounds contain the point, returns a clone of the whole
        ''' collection, not just the hit item; returns Nothing when no item is hit.
        ''' </summary>
        Function IsOnObjects(ByVal x As Integer, ByVal y As Integer) As MyObjets
            For Each F As MyObjet In List
                If F.IsOnObject(x, y) = True Then
                    Return DirectCast(Clone(), MyObjets)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' With no hit the loop ends without Return, so the function yields the Boolean default
        ''' False.
        ''' </summary>
        Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
            For Each F As MyObjet In List
                If F.IsOnObject(x, y) = True Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Returns the first item in list order whose enlarged bounds contain the point, which is
        ''' the one drawn under any later overlapping item; with no hit the default Nothing is
        ''' returned.
        ''' </summary>
        Function GetObject(ByVal x As Integer, ByVal y As Integer) As MyObjet
            For Each F As MyObjet In List
                If F.IsOnObject(x, y) = True Then
                    Return F
                End If
            Next
        End Function

        ''' <summary>
        ''' Matches by reference identity, not by ID, and gives -1 when the object is not in the
        ''' list.
        ''' </summary>
        Function IndexOf(ByVal R As MyObjet) As Integer
            For i As Integer = 0 To List.Count - 1
                If Me(i) Is R Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Items go through Add, so each cloned item has its background, tension and type reset to
        ''' the collection's values, and a clone whose ID repeats an earlier one is dropped.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements ICloneable.Clone
            Dim R As New MyObjets
            With R
                .Tension = Tension
                .mType = mType
                .mBack = mBack.Clone
            End With
            For Each F As MyObjet In List
                R.Add(DirectCast(F.Clone(), MyObjet))
            Next
            Return R
        End Function

        ''' <summary>
        ''' MySerialiseur fills the fields after the default constructor has set initial values,
        ''' with GetType(MyObjet) passed as the item type.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Dim Obj As Object = Me
            MySerialiseur.SetValues(Obj, info, GetType(MyObjet), True, False)
        End Sub

        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyObjet), True, False)
        End Sub

    End Class

    <VBA(False), Serializable()> _
    Partial Public Class MyObjet
        Implements ISerializable
        Implements ICloneable

        Public ID As String
        ''' <summary>
        ''' 0 is TypeObjet.Rectangle.
        ''' </summary>
        Public mType As TypeObjet = 0
        Public mBack As New MyBackground
        Public Tension As Single = 0.5
        ''' <summary>
        ''' Point list used by Polygone, Ligne and Courbe; it is Nothing until the first AddPoint or
        ''' AddPath.
        ''' </summary>
        Public mOp() As PointF
        ''' <summary>
        ''' Box used by Rectangle and Ellipse; point shapes take their bounds from mOp instead.
        ''' </summary>
        Public Rect As New Rectangle

        ''' <summary>
        ''' Drawing goes through mBack and does not read the fields from Selected down, and Clone
        ''' does not copy them.
        ''' </summary>
        Public Selected As Boolean = False
        Public Width As Integer = 1
        Public BorderWidth As Integer = 2
        Public Couleur1 As Color = Color.Black
        Public Couleur2 As Color = Color.Red
        Public Opacite As Integer = 100
        Public IsPlein As Boolean = False
        Public IsBord As Boolean = True
        Public DashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public StartCap As Drawing2D.LineCap = Drawing2D.LineCap.NoAnchor
        Public EndCap As Drawing2D.LineCap = Drawing2D.LineCap.NoAnchor
        Public LineJoin As System.Drawing.Drawing2D.LineJoin = System.Drawing.Drawing2D.LineJoin.Round
        Public DashCap As System.Drawing.Drawing2D.DashCap = System.Drawing.Drawing2D.DashCap.Round
        ''' <summary>
        ''' Parent map, set by MyObjets.SetParentCarte.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public oC As MyCartes

        Enum TypeObjet
            Rectangle = 0
            Ellipse = 1
            Polygone = 2
            Ligne = 3
            Courbe = 4
        End Enum

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds a closed cardinal curve through the points using the object's Tension; Nothing or
        ''' fewer than two points give an empty path. The caller owns the returned path.
        ''' </summary>
        Function GetPath(ByVal Pts() As PointF) As Drawing2D.GraphicsPath
            Dim P As New Drawing2D.GraphicsPath
            If Pts IsNot Nothing Then
                If Pts.Length > 1 Then
                    P.AddClosedCurve(Pts, Tension)
                End If
            End If
            Return P
        End Function

        ''' <summary>
        ''' The bounds are moved 4 up and left, then grown by 8 on every side, so the hit area
        ''' reaches 12 past the left and top edges and 4 past the right and bottom. Bounds
        ''' (10,10,20,20) become (-2,-2,36,36). Without a hit the default False is returned.
        ''' </summary>
        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As Rectangle = GetBounds()
            R.Offset(-4, -4)
            R.Inflate(8, 8)
            If R.Contains(x, y) Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' Rectangle and Ellipse use Rect. Point shapes use the rounded bounds of the closed curve,
        ''' which can reach past the raw points where the curve bulges. An unknown type gives an
        ''' empty Rectangle.
        ''' </summary>
        Function GetBounds() As Rectangle
            Select Case mType
                Case TypeObjet.Rectangle, TypeObjet.Ellipse
                    Return Rect
                Case TypeObjet.Polygone, TypeObjet.Ligne, TypeObjet.Courbe
                    Using P As Drawing2D.GraphicsPath = GetPath(mOp)
                        If P IsNot Nothing Then
                            Return Rectangle.Round(P.GetBounds)
                        End If
                    End Using
                Case Else
                    Return Nothing
            End Select

        End Function

        ''' <summary>
        ''' Rectangle and Ellipse simply take R. A point shape is fitted into R with its proportions
        ''' kept: the scale is the smaller of the target/current ratios. For bounds 40x20 into
        ''' 20x20, Rx = 2 and Ry = 1, so Rapport = 0.5 and the result is 20x10.
        ''' </summary>
        Sub SetBounds(ByVal R As Rectangle)
            Dim Rapport As Double
            Select Case mType
                Case TypeObjet.Rectangle, TypeObjet.Ellipse
                    Rect = R
                Case TypeObjet.Polygone, TypeObjet.Ligne, TypeObjet.Courbe
                    Dim P As Drawing2D.GraphicsPath = GetPath(mOp)
                    If P IsNot Nothing Then
                        Dim RB As Rectangle = Rectangle.Round(P.GetBounds)
                        Dim Rx As Double = RB.Width / R.Width
                        Dim Ry As Double = RB.Height / R.Height
                        If Rx > 1 Or Ry > 1 Then
                            Rapport = 1 / Math.Max(Rx, Ry)
                        Else
                            Rapport = 1 / Math.Max(Rx, Ry)
                        End If
                        ' Scaling is about the origin, so the bounds' corner is first moved to
                        ' (0,0) and only moved to R's corner after scaling; scaling in place would
                        ' also shift the shape.
                        Translate(-RB.X, -RB.Y)
                        ChangeRapport(Rapport)
                        Translate(R.X, R.Y)

                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The Short and Double overloads go through PointF, so values become Single and Doubles
        ''' lose precision beyond that.
        ''' </summary>
        Public Sub AddPoint(ByVal x As Short, ByVal y As Short)
            AddPoint(New PointF(x, y))
        End Sub

        Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
            AddPoint(New PointF(x, y))
        End Sub

        Public Sub AddPoint(ByVal Pt As Point)
            AddPoint(New PointF(Pt.X, Pt.Y))
        End Sub

        ''' <summary>
        ''' Each call grows the array by one, copying it, and writes the new point last; the first
        ''' call creates a one-element array.
        ''' </summary>
        Public Sub AddPoint(ByVal Pt As PointF)
            If IsNothing(mOp) Then
                ReDim mOp(0)
            Else
                ReDim Preserve mOp(mOp.Length)
            End If
            mOp(mOp.Length - 1) = Pt
        End Sub

        ''' <summary>
        ''' Scales the points and the box about the origin.
        ''' </summary>
        Sub ChangeRapport(ByVal R As Single)
            ' CInt rounds halves to even, so with R = 0.5 an X of 5 becomes 2.5 and then 2, while
            ' the points keep the exact 2.5.
            Rect = New Rectangle(CInt(Rect.X * R), CInt(Rect.Y * R), CInt(Rect.Width * R), CInt(Rect.Height * R))
            If IsNothing(mOp) Then Exit Sub
            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = New PointF(mOp(i).X * R, mOp(i).Y * R)
            Next
        End Sub

        Sub Translate(ByVal x As Single, ByVal y As Single)
            ' Rect moves by the rounded offset while points move by the exact one, so a fractional
            ' move leaves the two up to half a unit apart.
            Rect.Offset(CInt(x), CInt(y))
            If IsNothing(mOp) Then Exit Sub
            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = New PointF(mOp(i).X + x, mOp(i).Y + y)
            Next
        End Sub

        ''' <summary>
        ''' The turns and mirrors of MyPoint.Rotate within a W x H area, applied to the points and
        ''' to the two corners of the box.
        ''' </summary>
        Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal W As Integer, ByVal H As Integer)
            ' Both corners are mapped and then reordered with Min and Max, because a mirror or
            ' turn can swap which corner is top-left. Flip180 in a 100 x 50 area maps box
            ' (10,10,20,10) to corners (90,40) and (70,30), giving (70,30,20,10).
            Dim A As PointF = Tourne(Rect.Location, R, W, H)
            Dim B As PointF = Tourne(New PointF(Rect.Right, Rect.Bottom), R, W, H)
            Rect = Rectangle.Round(RectangleF.FromLTRB(Math.Min(A.X, B.X), Math.Min(A.Y, B.Y), Math.Max(A.X, B.X), Math.Max(A.Y, B.Y)))
            If IsNothing(mOp) Then Exit Sub
            For i As Integer = 0 To mOp.Length - 1
                mOp(i) = Tourne(mOp(i), R, W, H)
            Next
        End Sub

        ''' <summary>
        ''' Flip90 swaps the point's offsets from the area's centre between the axes: in 100 x 50,
        ''' (0,0) becomes (25,-25). RetourneY is handled as a vertical reflection, and any other
        ''' value returns the point unchanged.
        ''' </summary>
        Private Shared Function Tourne(ByVal P As PointF, ByVal R As Fonctions.TypeRotation, ByVal W As Integer, ByVal H As Integer) As PointF
            Select Case R
                Case Fonctions.TypeRotation.Flip90
                    Return New PointF(CSng(W / 2 + (P.Y - H / 2)), CSng(H / 2 + (P.X - W / 2)))
                Case Fonctions.TypeRotation.Flip180
                    Return New PointF(W - P.X, H - P.Y)
                Case Fonctions.TypeRotation.ReflectionVerticale, Fonctions.TypeRotation.RetourneY
                    Return New PointF(P.X, H - P.Y)
                Case Fonctions.TypeRotation.ReflectionHorizontale
                    Return New PointF(W - P.X, P.Y)
            End Select
            Return P
        End Function


        ''' <summary>
        ''' Appends the path's points after any existing ones; point types are discarded, so curve
        ''' segments become plain vertices. With 3 points and a 2-point path, max is 2, the array
        ''' grows to 5 and slots 3 and 4 take F(0) and F(1).
        ''' </summary>
        Sub AddPath(ByVal P As System.Drawing.Drawing2D.GraphicsPath)
            If IsNothing(mOp) Then
                Dim F() As PointF = P.PathPoints
                ReDim mOp(F.Length - 1)
                For i As Integer = 0 To mOp.Length - 1
                    mOp(i) = F(i)
                Next
            Else
                Dim max As Integer = mOp.Length - 1
                Dim F() As PointF = P.PathPoints
                ReDim Preserve mOp(mOp.Length + F.Length - 1)
                For i As Integer = max + 1 To mOp.Length - 1
                    mOp(i) = F(i - max - 1)
                Next
            End If

        End Sub

        ''' <summary>
        ''' Shifts later points down by one and drops the last slot; an index at or past the end is
        ''' ignored, and removing the only point leaves an empty array rather than Nothing.
        ''' </summary>
        Public Sub RemovePoint(ByVal Index As Integer)
            If IsNothing(mOp) Then Exit Sub
            If Index < mOp.Length Then
                For i As Integer = Index To mOp.Length - 2
                    mOp(i) = mOp(i + 1)
                Next
                ReDim Preserve mOp(mOp.Length - 2)
            End If
        End Sub

        Sub Draw(ByVal g As Graphics)

            ' SmoothingMode is set on the caller's Graphics and stays set after this call.
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Select Case mType
                Case TypeObjet.Rectangle
                    DrawRectangle(g)
                Case TypeObjet.Ellipse
                    DrawEllipse(g)
                Case TypeObjet.Polygone
                    DrawPolygone(g)
                Case TypeObjet.Courbe
                    DrawCourbe(g)
                Case TypeObjet.Ligne
                    DrawLigne(g)
            End Select

        End Sub

        Sub DrawRectangle(ByVal g As Graphics)
            ' Zero or negative size draws nothing; the fill is drawn before the border so the
            ' border stays on top.
            If Rect.Width > 0 And Rect.Height > 0 Then
                If mBack.Interieur.IsBack Then
                    mBack.Interieur.DrawRectangle(g, Rect)
                End If
                If mBack.Bord.IsBord Then
                    mBack.Bord.DrawRectangle(g, Rect)
                End If
            End If
        End Sub
        Sub DrawEllipse(ByVal g As Graphics)
            If Rect.Width > 0 And Rect.Height > 0 Then
                If mBack.Interieur.IsBack Then
                    mBack.Interieur.DrawDisque(g, Rect)
                End If
                If mBack.Bord.IsBord Then
                    mBack.Bord.DrawDisque(g, Rect)
                End If
            End If
        End Sub
        Sub DrawPolygone(ByVal g As Graphics)
            If mOp IsNot Nothing Then
                Dim P As Drawing2D.GraphicsPath = GetPath(mOp)
                ' The fill goes before the border so the border stays visible, and the path is
                ' disposed here because GetPath leaves it to the caller.
                P.CloseFigure()
                If mBack.Interieur.IsBack Then
                    mBack.Interieur.Draw(g, P)
                End If
                If mBack.Bord.IsBord Then
                    mBack.Bord.Draw(g, P, True)
                End If
                P.Dispose()
            End If
        End Sub
        Sub DrawCourbe(ByVal g As Graphics)
            If mOp IsNot Nothing Then
                If mBack.Bord.IsBord Then
                    ' Curves are outlined only, never filled; Tension is passed as a whole
                    ' percentage, so 0.5 becomes 50.
                    mBack.Bord.Draw(g, mOp, CInt(Tension * 100), False)
                End If
            End If
        End Sub
        Sub DrawLigne(ByVal g As Graphics)
            If mOp IsNot Nothing Then
                ' Only the first two points are drawn; any further points are ignored.
                If mOp.Length > 1 Then
                    If mBack.Bord.IsBord Then
                        mBack.Bord.DrawLine(g, mOp(0).X, mOp(0).Y, mOp(1).X, mOp(1).Y)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies ID, background, tension, type, box and a separate point array (PointF is a
        ''' structure, so the copied array is independent); the style fields, Selected and oC take
        ''' their defaults in the copy.
        ''' </summary>
        Public Overloads Function Clone() As Object Implements ICloneable.Clone
            Dim R As New MyObjet
            R.ID = ID
            R.mBack = mBack.Clone
            R.Tension = Tension
            R.mType = mType
            R.Rect = Rect
            If Not IsNothing(mOp) Then
                R.mOp = DirectCast(mOp.Clone(), PointF())
            End If
            Return R
        End Function

        ''' <summary>
        ''' MySerialiseur fills the fields after the default constructor has run.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Dim Obj As Object = Me
            MySerialiseur.SetValues(Obj, info)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class
End Namespace
