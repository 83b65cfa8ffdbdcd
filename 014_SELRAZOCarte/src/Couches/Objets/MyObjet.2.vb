' Holds one map shape (its kind, its rectangle or point list, its curve tension and a
' MyPathBackground for fill and border) and turns it into drawing and hit-testing. Rectangle and
' Ellipse work from Rect, while Polygone, Ligne and Courbe work from the mOp points. GetPath turns
' those points into a cardinal-spline GraphicsPath used for bounds and drawing. Draw dispatches on
' mType to one routine per kind, and each routine paints the background before the border. Clone
' copies the shape data and the background, and binary serialization goes through MySerialiseur in
' both directions.
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Parseur
Imports System.Runtime.Serialization
Imports SELRAZO.Utilities.Dessin
Imports System.Drawing.Drawing2D
Imports SELRAZO.Config

Namespace Couches.Objets
''' <summary>
''' Cela définit un objet ramassant un ensemble de propriétés. Par exemple couleur 1, couleur2,width,dash,cap...
''' Il existe aussi un élément de sérialisation propre, car il y a un clone récursif dans MyPathBackground. Donc, il faut le serialiser àla main.
''' Pour ne pas avoir un objet difficile à éditer et  à lire, il ne peut rien dessiner.
''' </summary>
''' <remarks></remarks>
<Serializable(), VBA(False)> Partial Public Class MyObjet
    Implements ICloneable, ISerializable
    ''' <summary>
    ''' Par défaut les valeurs sont Rectangle
    ''' </summary>
    ''' <remarks></remarks>
    Public mType As TypeObjet = TypeObjet.Rectangle
    ''' <summary>
    ''' Supplies the fill (Back) and the outline (Bord) used by every Draw routine; each part is
    ''' painted only when its IsBack or IsBord flag is set.
    ''' </summary>
    Public mBack As New MyPathBackground

    <NonSerialized(), NonSerialisable()> Public oC As MyCartes
    ''' <summary>
    ''' les propriétés à déserialiser qui rende la couche intéressante et modifiable sous forme de fichier ses fichiers et gérable dans une liste de couches
    ''' </summary>
    ''' <remarks></remarks>
    'on pourra redimensionner par rapport à certaines propriétés
    Public DashStyle As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    ''' <summary>
    ''' Along with DashStyle above, these pen settings are not assigned in Clone, so a cloned object
    ''' starts with these defaults.
    ''' </summary>
    Public LineJoin As Drawing2D.LineJoin = Drawing2D.LineJoin.Round
    Public DashCap As Drawing2D.DashCap = Drawing2D.DashCap.Round
    '-------------------------------------------------------------------------------------------------
    Public Enum TypeObjet
        ''' <summary>
        ''' Rectangle and Ellipse are sized by Rect, and the other three kinds by the mOp points.
        ''' </summary>
        Rectangle = 0
        Ellipse = 1
        Polygone = 2
        Ligne = 3
        Courbe = 4
    End Enum
    '-------------------------------------------------------------------------------------------------
    Public Sub New()
    End Sub
    '-------------------------------------------------------------------------------------------------
    Public Function GetPath(ByVal Pts() As PointF) As GraphicsPath
        ' AddCurve needs at least two points, so a null or single-point array yields an empty path
        ' instead of an exception; a Tension of 0 gives straight segments.
        Dim P As New GraphicsPath
        If Pts IsNot Nothing Then
            If Pts.Length > 1 Then P.AddCurve(Pts, Tension)
        End If
        Return P
    End Function
    '----------------------------------------------------------------------------------- 
    Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Example: bounds (100,100,50,20) become (96,96,50,20) after Offset and (88,88,66,36)
        ' after Inflate, so the hit zone reaches 12 pixels past the left and top edges and 4 past
        ' the right and bottom; outside it the function returns the default False.
        Dim Rect As Rectangle = GetBounds()
        Rect.Offset(-4, -4)
        Rect.Inflate(8, 8)
        If Rect.Contains(x, y) Then Return True
    End Function
    '-----------------------------------------------------------------------------------
    Public Function GetBounds() As Rectangle
        ' Any other mType falls through and returns an empty Rectangle; for point shapes the box
        ' is the rounded extent of the spline, which can bulge past the points when Tension is not
        ' zero.
        Select Case mType
            Case TypeObjet.Rectangle, TypeObjet.Ellipse
                Return Rect
            Case TypeObjet.Polygone, TypeObjet.Ligne, TypeObjet.Courbe
                Using P As GraphicsPath = GetPath(mOp)
                    If P IsNot Nothing Then Return Rectangle.Round(P.GetBounds)
                End Using
        End Select
    End Function
    '-----------------------------------------------------------------------------------
    Public Sub SetBounds(ByVal R As Rectangle)
        Select Case mType
            Case TypeObjet.Rectangle, TypeObjet.Ellipse
                Rect = R
            Case TypeObjet.Polygone, TypeObjet.Ligne, TypeObjet.Courbe
                Dim P As GraphicsPath = GetPath(mOp)
                If P IsNot Nothing Then
                    Dim R1 As Rectangle = Rectangle.Round(P.GetBounds)
                    ' Example: a 100 by 50 shape fitted into a 200 by 200 box gives Rx 0.5 and Ry
                    ' 0.25, so Rap is 1/0.5 = 2; the larger ratio governs, so the scaled extent of
                    ' 200 by 100 fits inside R with its aspect ratio kept.
                    Dim Rx As Double = CDbl(R1.Width) / R.Width
                    Dim Ry As Double = CDbl(R1.Height) / R.Height
                    Dim Rap As Double
                    If Rx > 1 Or Ry > 1 Then
                        Rap = 1 / Math.Max(Rx, Ry)
                    Else
                        Rap = 1 / Math.Max(Rx, Ry)
                    End If
                    ' Moving the box corner to the origin first means ChangeRapport works on
                    ' coordinates relative to that corner, and the last shift places the corner at
                    ' R's position, so the three calls must stay in this order.
                    Translate(-R1.X, -R1.Y)
                    ChangeRapport(Rap)
                    Translate(R.X, R.Y)
                End If
        End Select
    End Sub
    '-----------------------------------------------------------------------------------
    Public Sub AddPoint(ByVal x As Short, ByVal y As Short)
        ' Each overload converts its input to PointF and forwards to the PointF overload.
        AddPoint(New PointF(x, y))
    End Sub
    '-----------------------------------------------------------------------------------
    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        ' CSng narrows each coordinate to single precision, so Double values are rounded.
        AddPoint(New PointF(CSng(x), CSng(y)))
    End Sub
    '-----------------------------------------------------------------------------------
    Public Sub AddPoint(ByVal Pt As Point)
        AddPoint(New PointF(Pt.X, Pt.Y))
    End Sub
    '-----------------------------------------------------------------------------------
    Public Sub AddPath(ByVal P As GraphicsPath)
        Dim ptf() As PointF
        Dim i As Integer
        ' P must not be Nothing; its PathPoints either seed a new mOp or are appended after the
        ' existing points.
        If IsNothing(mOp) Then
            ptf = P.PathPoints
            ReDim mOp(ptf.Length - 1)
            For i = 0 To mOp.Length - 1
                mOp(i) = ptf(i)
            Next
        Else
            ' Example: with 3 existing points and a 2-point path, K is 2, mOp grows to 5, and
            ' slots 3 and 4 receive Pts(0) and Pts(1).
            Dim K As Integer = mOp.Length - 1
            Dim Pts() As PointF = P.PathPoints
            ReDim Preserve mOp(mOp.Length + Pts.Length - 1)
            For i = K + 1 To mOp.Length - 1
                mOp(i) = Pts(i - K - 1)
            Next
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    Public Sub RemovePoint(ByVal Index As Integer)
        If IsNothing(mOp) Then Exit Sub
        ' An index at or past the end is ignored. Example: removing index 1 from 4 points moves
        ' points 2 and 3 down to slots 1 and 2, then ReDim Preserve drops the last slot; removing
        ' the only point leaves an empty array, not Nothing.
        If Index < mOp.Length Then
            Dim i As Integer
            For i = Index To mOp.Length - 2
                mOp(i) = mOp(i + 1)
            Next
            ReDim Preserve mOp(mOp.Length - 2)
        End If
    End Sub
    '------------------------------------------------------------------------------------
    Public Sub Draw(ByVal g As Graphics)
        ' The smoothing mode is set on the caller's Graphics and stays set after drawing; an mType
        ' outside the five cases draws nothing.
        g.SmoothingMode = SmoothingMode.HighQuality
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
    '--------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub DrawRectangle(ByVal g As Graphics)
        ' Zero or negative width or height skips drawing, and the background goes first so the
        ' border stays on top.
        If Rect.Width > 0 And Rect.Height > 0 Then
            If mBack.Back.IsBack Then mBack.Back.DrawRectangle(g, Rect)
            If mBack.Bord.IsBord Then mBack.Bord.DrawRectangle(g, Rect)
        End If
    End Sub
    '--------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub DrawEllipse(ByVal g As Graphics)
        If Rect.Width > 0 And Rect.Height > 0 Then
            If mBack.Back.IsBack Then mBack.Back.DrawDisque(g, Rect)
            If mBack.Bord.IsBord Then mBack.Bord.DrawDisque(g, Rect)
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    Sub DrawPolygone(ByVal g As Graphics)
        If Not mOp Is Nothing Then
            Dim P As GraphicsPath = GetPath(mOp)
            ' CloseFigure joins the last point back to the first, which turns the open spline from
            ' GetPath into a closed outline that can be filled; the path is disposed once both
            ' parts are drawn.
            P.CloseFigure()
            If mBack.Back.IsBack Then mBack.Back.Draw(g, P)
            If mBack.Bord.IsBord Then mBack.Bord.Draw(g, P, True)
            P.Dispose()
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    Sub DrawCourbe(ByVal g As Graphics)
        If Not mOp Is Nothing Then
            ' Curves get a border only, with no fill, and the tension is passed as a whole
            ' percentage (0.5 becomes 50).
            If mBack.Bord.IsBord Then mBack.Bord.Draw(g, mOp, CInt(Tension * 100), False)
        End If
    End Sub
    '----------------------------------------------------------------------------------------------------------------------
    Sub DrawLigne(ByVal g As Graphics)
        If Not mOp Is Nothing Then
            ' Only the first two points are used; any further points in mOp are ignored for a
            ' line.
            If mOp.Length > 1 Then
                If mBack.Bord.IsBord Then mBack.Bord.DrawLine(g, mOp(0).X, mOp(0).Y, mOp(1).X, mOp(1).Y)
            End If
        End If
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim P As New MyObjet
        ' The copy starts from the parameterless constructor, so only the fields assigned here
        ' carry over; mBack is replaced by the result of its own Clone instead of being shared by
        ' reference.
        P.ID = ID
        P.mBack = CType(mBack.Clone, MyPathBackground)
        P.Tension = Tension
        P.mType = mType
        P.Rect = Rect
        ' The point array is copied, so each object has its own points.
        If Not IsNothing(mOp) Then P.mOp = CType(mOp.Clone, PointF())
        Return P
    End Function
    '-------------------------------------------------------------------------------------------------------------------------
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Me.New() runs first so field initializers, such as the default mType and a fresh mBack,
        ' are in place before MySerialiseur.SetValues fills the object from info.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
    '-------------------------------------------------------------------------------------------------------------------------
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Writing is delegated to MySerialiseur.GetValues, which has to stay the counterpart of
        ' SetValues in the deserialization constructor so saved data can be read back.
        MySerialiseur.GetValues(Me, info)
    End Sub
End Class
End Namespace
