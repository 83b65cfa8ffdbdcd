' Draws multi-line text along a curve, placing each letter on its own at its own point and angle.
' It also stores the curve settings Espace, Tension and Signe in a fixed binary block or through
' ISerializable. Each public Draw measures the text and builds a polyline, either from a
' three-point MyArc or from a given GraphicsPath. The MyArc spans the text's straight width and is
' bent by GetPointMilieu. Draw then records the polyline's length and hands each line to a private
' Draw, which picks the origin and brush and calls DrawLigne. DrawLigne reads mLongueurPath, so it
' only works right after a public Draw has set it, and it uses GetPosition to find each letter's
' point and direction.
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization

Imports Selrazo.Config.Geometrie
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Serialisation
Imports System.Text
Imports Selrazo.Config.Serialisation


Namespace Titres

<Serializable()> Partial Public Class MyTexteArc

    Implements ICloneable
    Implements ISerializable

    ''' <summary>
    ''' Total length of the current polyline, set by each public Draw before any line is drawn;
    ''' DrawLigne centres every line on this value.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Private mLongueurPath As Double
    ''' <summary>
    ''' Number of points in the current polyline, recorded together with mLongueurPath.
    ''' </summary>
    <NonSerialized()> <NonSerialisable()> Private NbPoints As Integer = 0


    <NonSerialized()> <NonSerialisable()> Private HOffset As Double
    ''' <summary>
    ''' Extra gap between letters, in drawing units; it widens the straight baseline and is added
    ''' between letters in DrawLigne.
    ''' </summary>
    Public Espace As Double = 2
    ''' <summary>
    ''' Fraction of half the baseline by which GetPointMilieu pushes the arc's middle point off the
    ''' baseline; 0 leaves the baseline flat.
    ''' </summary>
    Public Tension As Single = 0.5
    ''' <summary>
    ''' Multiplies only the vertical push in GetPointMilieu; on a left-to-right horizontal baseline,
    ''' 1 bends the middle toward negative Y and -1 toward positive Y.
    ''' </summary>
    Public Signe As Short = 1

    ''' <summary>
    ''' Result of GetPosition: a point on the polyline and the segment direction there, in degrees.
    ''' </summary>
    Structure AnglePosition
        Public Position As PointF
        Public Angle As Double
    End Structure

    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTexte, ByVal x As Integer, ByVal y As Integer)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim gs As GraphicsState = g.Save
        Dim tmppth As GraphicsPath

        Dim PtDep As New PointF
        Dim PtMilieu As New PointF
        Dim PtFin As New PointF

        Dim ArOld As MyArc

        Dim MyRG As RectangleF
        Dim TblP() As PointF
        Dim MaSize As SizeF

        Dim MTab() As String
        Dim MStr As String

        MStr = T.Texte
        ' Splitting on CR and LF separately leaves an empty entry between a CR LF pair; DrawLigne
        ' skips empty entries, but they still count in MTab.Length for line spacing.
        MTab = T.Texte.Split(Chr(13), Chr(10))

        MaSize = g.MeasureString(MStr, T.F)

        Dim longueur As Double

        ' Extra width that Espace adds to the line with the most characters: a 10-character line
        ' with Espace 2 adds 9 * 2 = 18.
        longueur = (MTab(0).Length - 1) * Me.Espace
        Dim ii As Integer = 0
        For ii = 1 To MTab.Length - 1
            If (MTab(ii).Length - 1) * Me.Espace > longueur Then
                longueur = (MTab(ii).Length - 1) * Me.Espace
            End If
        Next


        'Point de dessin du texte en ligne droit
        PtDep = New PointF(-(MaSize.Width + longueur) / 2, 0)
        PtFin = New PointF((MaSize.Width + longueur) / 2, 0)
        ' The baseline is centred on the origin; a total width of 100 with Tension 0.5 and Signe 1
        ' gives PtDep (-50,0), PtFin (50,0) and PtMilieu (0,-25).
        PtMilieu = Me.GetPointMilieu(PtDep, PtFin)


        ArOld = New MyArc(PtDep, PtMilieu, PtFin)

        ' The points returned for the arc through the three points form the polyline that the
        ' letters follow.
        TblP = ArOld.GetPointsArc(100)

        tmppth = New GraphicsPath
        tmppth.AddLines(TblP)

        ' The bounds feed the brush and the vertical centring in DrawLigne; the temporary path
        ' exists only to get them.
        MyRG = tmppth.GetBounds
        tmppth.Dispose()
        mLongueurPath = Distance(TblP)
        NbPoints = TblP.Length

        For ii = 0 To MTab.Length - 1
            Me.Draw(g, T, x, y, MTab(ii), CInt(MaSize.Height * ii / MTab.Length) - PtMilieu.Y, MyRG, TblP)
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Same steps as the MyTexte overload, but every line is drawn at the title's PosTemp with a
    ''' solid brush built from ForeColor and Opacite.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTitre)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim gs As GraphicsState = g.Save
        Dim tmppth As GraphicsPath

        Dim PtDep As New PointF
        Dim PtMilieu As New PointF
        Dim PtFin As New PointF

        Dim ArOld As MyArc

        Dim MyRG As RectangleF
        Dim TblP() As PointF
        Dim MaSize As SizeF

        Dim MTab() As String
        Dim MStr As String

        MStr = T.Texte
        MTab = T.Texte.Split(Chr(13), Chr(10))

        MaSize = g.MeasureString(MStr, T.F)
        Dim longueur As Double
        longueur = (MTab(0).Length - 1) * Espace
        Dim ii As Integer = 0
        For ii = 1 To MTab.Length - 1
            If (MTab(ii).Length - 1) * Espace > longueur Then
                longueur = (MTab(ii).Length - 1) * Espace
            End If
        Next


        'Point de dessin du texte en ligne droit
        PtDep = New PointF(-(MaSize.Width + longueur) / 2, 0)
        PtFin = New PointF((MaSize.Width + longueur) / 2, 0)
        PtMilieu = GetPointMilieu(PtDep, PtFin)


        ArOld = New MyArc(PtDep, PtMilieu, PtFin)

        TblP = ArOld.GetPointsArc(100)

        tmppth = New GraphicsPath
        tmppth.AddLines(TblP)

        MyRG = tmppth.GetBounds
        tmppth.Dispose()

        mLongueurPath = Distance(TblP)
        NbPoints = TblP.Length


        For ii = 0 To MTab.Length - 1
            Me.Draw(g, T, MTab(ii), CInt(MaSize.Height * ii / MTab.Length) - PtMilieu.Y, MyRG, TblP)
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Same steps as the first overload, with the text placed at PositionTemporaire instead of (x,
    ''' y).
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTexte, ByVal PositionTemporaire As Point)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim gs As GraphicsState = g.Save
        Dim tmppth As GraphicsPath

        Dim PtDep As New PointF
        Dim PtMilieu As New PointF
        Dim PtFin As New PointF

        Dim ArOld As MyArc

        Dim MyRG As RectangleF
        Dim TblP() As PointF
        Dim MaSize As SizeF

        Dim MTab() As String
        Dim MStr As String

        MStr = T.Texte
        MTab = T.Texte.Split(Chr(13), Chr(10))

        MaSize = g.MeasureString(MStr, T.F)

        Dim longueur As Double
        longueur = (MTab(0).Length - 1) * Espace
        Dim ii As Integer = 0
        For ii = 1 To MTab.Length - 1
            If (MTab(ii).Length - 1) * Espace > longueur Then
                longueur = (MTab(ii).Length - 1) * Espace
            End If
        Next

        'Point de dessin du texte en ligne droit
        PtDep = New PointF(-(MaSize.Width + longueur) / 2, 0)
        PtFin = New PointF((MaSize.Width + longueur) / 2, 0)
        PtMilieu = GetPointMilieu(PtDep, PtFin)


        ArOld = New MyArc(PtDep, PtMilieu, PtFin)

        TblP = ArOld.GetPointsArc(100)

        tmppth = New GraphicsPath
        tmppth.AddLines(TblP)

        MyRG = tmppth.GetBounds
        tmppth.Dispose()

        mLongueurPath = Distance(TblP)
        NbPoints = TblP.Length


        For ii = 0 To MTab.Length - 1
            Me.Draw(g, T, PositionTemporaire, MTab(ii), CInt(MaSize.Height * ii / MTab.Length) - PtMilieu.Y, MyRG, TblP)
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Follows the points of Pa instead of a built arc, so the line offset is only the height step,
    ''' with no PtMilieu term.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTexte, ByVal PositionTemporaire As Point, ByVal Pa As GraphicsPath)
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim gs As GraphicsState = g.Save


        Dim MyRG As RectangleF
        Dim TblP() As PointF
        Dim MaSize As SizeF

        Dim MTab() As String
        Dim MStr As String

        MStr = T.Texte
        MTab = T.Texte.Split(Chr(13), Chr(10))

        MaSize = g.MeasureString(MStr, T.F)

        Dim longueur As Double
        longueur = (MTab(0).Length - 1) * Espace
        Dim ii As Integer = 0
        For ii = 1 To MTab.Length - 1
            If (MTab(ii).Length - 1) * Espace > longueur Then
                longueur = (MTab(ii).Length - 1) * Espace
            End If
        Next

        MyRG = Pa.GetBounds

        TblP = Pa.PathPoints

        ' The length used for centring comes from Pa's own points here.
        mLongueurPath = Distance(TblP)
        NbPoints = TblP.Length


        For ii = 0 To MTab.Length - 1
            Me.Draw(g, T, PositionTemporaire, MTab(ii), MaSize.Height * ii / MTab.Length, MyRG, TblP)
        Next
        g.Restore(gs)
    End Sub

    ''' <summary>
    ''' Writes a fixed 122-byte block: a 4-byte 255 marker, Espace (8 bytes), Tension (4), Signe
    ''' (2), 100 zero bytes and a closing 4-byte marker; GetFromBytes must follow the same layout.
    ''' </summary>
    Public Sub WriteBytes(ByVal FW As IO.BinaryWriter)
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))


        FW.Write(BitConverter.GetBytes(CDbl(Me.Espace)))
        FW.Write(BitConverter.GetBytes(CSng(Me.Tension)))
        FW.Write(BitConverter.GetBytes(CShort(Me.Signe)))

        ' The 100 zero bytes are never read back; they keep the block at its fixed size.
        Dim tblb(0 To 99) As Byte
        FW.Write(tblb)

        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
        FW.Write(CByte(255))
    End Sub


    ''' <summary>
    ''' Skips the opening marker without checking it, reads the three settings in WriteBytes' order
    ''' and returns the index just past the block (Index + 122); BitConverter throws if B lacks the
    ''' 18 bytes read.
    ''' </summary>
    Public Function GetFromBytes(ByVal B() As Byte, ByVal Index As Integer) As Integer

        Index += 4

        Me.Espace = BitConverter.ToDouble(B, Index)
        Index += 8
        Me.Tension = BitConverter.ToSingle(B, Index)
        Index += 4
        Me.Signe = BitConverter.ToInt16(B, Index)
        Index += 2
        Index += 100
        Index += 4
        Return Index

    End Function

    ''' <summary>
    ''' Offsets the midpoint of Pt1 and Pt2 by Tension times half the segment. Signe applies only to
    ''' the Y part. Example: Pt1 (-50,0), Pt2 (0,0), Tension 0.5, Signe 1 gives (-25,-12.5). Tension
    ''' 0 gives the plain midpoint.
    ''' </summary>
    ''' <summary>
    ''' One line of a text at (x, y), turned by its angle, in the text's fill.
    ''' </summary>
    Private Sub Draw(ByVal g As Graphics, ByVal T As MyTexte, ByVal x As Integer, ByVal y As Integer, ByVal Ligne As String, ByVal Offset As Integer, ByVal PathRect As RectangleF, ByVal Pts() As PointF)
        DrawLigne(g, New PointF(x, y), T.Angle, T.F, T.BackTexte.Interieur.GetBrush(PathRect), Ligne, Offset, PathRect, Pts)
    End Sub

    ''' <summary>
    ''' One line of a title at its placed position (PosTemp), in its colour and opacity.
    ''' </summary>
    Private Sub Draw(ByVal g As Graphics, ByVal T As MyTitre, ByVal Ligne As String, ByVal Offset As Integer, ByVal PathRect As RectangleF, ByVal Pts() As PointF)
        DrawLigne(g, T.PosTemp, T.Angle, T.F, New SolidBrush(MyColor.OpacityColor(T.ForeColor, CShort(T.Opacite))), Ligne, Offset, PathRect, Pts)
    End Sub

    ''' <summary>
    ''' One line of a text at PositionTemporaire, turned by its angle, in the text's fill.
    ''' </summary>
    Private Sub Draw(ByVal g As Graphics, ByVal T As MyTexte, ByVal PositionTemporaire As Point, ByVal Ligne As String, ByVal Offset As Integer, ByVal PathRect As RectangleF, ByVal Pts() As PointF)
        DrawLigne(g, PositionTemporaire, T.Angle, T.F, T.BackTexte.Interieur.GetBrush(PathRect), Ligne, Offset, PathRect, Pts)
    End Sub

    ''' <summary>
    ''' Draws Ligne letter by letter along the arc Pts (drawn about Origine and turned by Angle),
    ''' centred on the arc's length and spaced by Espace, each letter turned to the arc's direction.
    ''' Offset moves the line down across the arc. The brush is disposed.
    ''' </summary>
    Private Sub DrawLigne(ByVal g As Graphics, ByVal Origine As PointF, ByVal Angle As Single, ByVal F As Font, ByVal Brosse As Brush, ByVal Ligne As String, ByVal Offset As Integer, ByVal PathRect As RectangleF, ByVal Pts() As PointF)
        ' The guard also protects GetPosition, which needs at least two points; the brush is
        ' disposed on this early exit as well.
        If Ligne = "" OrElse Pts.Length < 2 Then Brosse.Dispose() : Exit Sub
        Dim Etat As GraphicsState = g.Save()
        g.TranslateTransform(Origine.X, Origine.Y)
        g.RotateTransform(Angle)
        Dim Largeurs(Ligne.Length - 1) As Single
        ' Total is the line's full length along the path, the letter widths plus the gaps: three
        ' letters of width 10 with Espace 2 give 30 + 4 = 34.
        Dim Total As Double = (Ligne.Length - 1) * Espace
        For i As Integer = 0 To Ligne.Length - 1
            ' GenericTypographic measures without GDI+'s default padding, so the single-letter
            ' widths add up tightly.
            Largeurs(i) = g.MeasureString(Ligne.Substring(i, 1), F, PointF.Empty, StringFormat.GenericTypographic).Width
            Total += Largeurs(i)
        Next
        Dim StAli As New StringFormat(StringFormat.GenericTypographic)
        StAli.Alignment = StringAlignment.Center
        StAli.LineAlignment = StringAlignment.Center
        ' Starting at half the spare length centres the line on the path: with path length 200 and
        ' Total 34, d = 83, and the letter centres fall at 88, 100 and 112.
        Dim d As Double = (mLongueurPath - Total) / 2
        For i As Integer = 0 To Ligne.Length - 1
            ' Each letter is placed by its centre, so half its width is added to d.
            Dim P As AnglePosition = GetPosition(Pts, d + Largeurs(i) / 2)
            Dim EtatLettre As GraphicsState = g.Save()
            ' Offset moves the letter down across the path, and subtracting half of PathRect's
            ' height centres the arc's bounds vertically; with Offset 25 and height 25, the letter
            ' shifts by 12.5.
            g.TranslateTransform(P.Position.X, P.Position.Y + Offset - PathRect.Height / 2)
            g.RotateTransform(CSng(P.Angle))
            g.DrawString(Ligne.Substring(i, 1), F, Brosse, 0, 0, StAli)
            g.Restore(EtatLettre)
            d += Largeurs(i) + Espace
        Next
        Brosse.Dispose()
        StAli.Dispose()
        g.Restore(Etat)
    End Sub

    ''' <summary>
    ''' Point at distance D along the polyline and its direction in degrees; D past either end is
    ''' taken on the prolonged first or last segment.
    ''' </summary>
    Private Function GetPosition(ByVal Pts() As PointF, ByVal D As Double) As AnglePosition
        ' Walks the segments, subtracting each length from D until D fits in a segment or the last
        ' segment is reached. For (0,0),(10,0),(10,10) and D = 15, it stops on the second segment
        ' with D = 5, giving (10,5) at 90 degrees.
        Dim i As Integer = 0
        Dim Lg As Double = Distance(Pts(0), Pts(1))
        Do While D > Lg AndAlso i < Pts.Length - 2
            D -= Lg
            i += 1
            Lg = Distance(Pts(i), Pts(i + 1))
        Loop
        Dim R As AnglePosition
        ' k below 0 or above 1 extrapolates along the first or last segment; a zero-length segment
        ' yields its start point.
        Dim k As Double = If(Lg = 0, 0, D / Lg)
        R.Position = New PointF(CSng(Pts(i).X + k * (Pts(i + 1).X - Pts(i).X)), CSng(Pts(i).Y + k * (Pts(i + 1).Y - Pts(i).Y)))
        ' Atan2 on GDI+'s downward Y axis gives the clockwise angle in degrees that
        ' RotateTransform expects.
        R.Angle = Math.Atan2(Pts(i + 1).Y - Pts(i).Y, Pts(i + 1).X - Pts(i).X) * 180 / Math.PI
        Return R
    End Function

    Public Function GetPointMilieu(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As PointF

        Dim ptMi As PointF

        ptMi = New PointF((Pt1.X + Pt2.X) / 2, (Pt1.Y + Pt2.Y) / 2)
        Dim VecNor As New PointF(Pt1.X - ptMi.X, Pt1.Y - ptMi.Y)
        ' VecNor runs from the midpoint to Pt1; swapping its components makes a perpendicular of
        ' half the segment's length, scaled by Tension.
        Dim ResPTMilieu As PointF = New PointF(ptMi.X + Tension * VecNor.Y, ptMi.Y + Signe * Tension * VecNor.X)
        Return ResPTMilieu

    End Function

    ''' <summary>
    ''' Sum of the segment lengths; 0 when there are fewer than two points.
    ''' </summary>
    Function Distance(ByVal Pts() As PointF) As Double
        Dim toto As Double = 0
        Dim ii As Integer
        For ii = 1 To Pts.Length - 1
            toto += Distance(Pts(ii), Pts(ii - 1))
        Next
        Return toto
    End Function

    Function Distance(ByVal Pt1 As PointF, ByVal pt2 As PointF) As Double
        Dim toto As Single
        ' The squared distance is held as a Single before the square root.
        toto = (Math.Pow(Pt1.X - pt2.X, 2) + Math.Pow(Pt1.Y - pt2.Y, 2))
        Distance = Math.Sqrt(toto)
    End Function
    Function Distance(ByVal Pt1 As Point, ByVal pt2 As Point) As Double
        Dim toto As Single
        toto = Math.Pow(Pt1.X - pt2.X, 2) + Math.Pow(Pt1.Y - pt2.Y, 2)
        Distance = Math.Sqrt(toto)
    End Function

    ''' <summary>
    ''' Copies only the three settings; the path measurements in the copy start empty and are filled
    ''' on its next Draw.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim NewText As New MyTexteArc
        NewText.Espace = Me.Espace
        NewText.Tension = Me.Tension
        NewText.Signe = Me.Signe
        Return NewText
    End Function

#Region "Serialisation"

#Region "Constructeur"

    Public Sub New()
    End Sub

#End Region

    ''' <summary>
    ''' Deserialization runs the empty constructor, then lets MySerialiseur fill the fields from
    ''' info; the fields marked NonSerialized hold per-draw values that Draw recomputes.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        Dim MyNewMe As Object
        MyNewMe = Me
        MySerialiseur.SetValues(MyNewMe, info)
    End Sub

    ''' <summary>
    ''' Field values are written into info by MySerialiseur, matching the deserialization
    ''' constructor.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

#End Region

End Class

End Namespace
