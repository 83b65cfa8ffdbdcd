' Lays out and paints titles. On each Draw, MyTitre2 expands date, time and environment macros
' from MacroTexte into Texte and switches its font between export and drawing sizes through
' CONFIG.CARTE. It then either draws straight, rotated text with an optional background and 3D
' halo, or hands itself to its MyTexteArc. MyTexteArc builds an arc over the text width from two
' end points and a raised middle point, measures its length, and passes each line with its
' vertical offset to a per-line Draw overload. SetStyle copies style only, GetProprietesFrom adds
' the texts, and Clone also copies position and layout rectangles.
Imports System.Drawing.Drawing2D
Imports Selrazo.Config.Geometrie
Namespace Symboles
Partial Public Class MyTexteArc
    Implements ICloneable
    Public Structure AnglePosition
        Public Position As PointF
        Public Angle As Double
    End Structure
    ''' <summary>
    ''' Filled by Draw from the current arc: its polyline length here, and its point count in
    ''' NbPoints.
    ''' </summary>
    Private mLongueurPath As Double
    Private NbPoints As Integer = 0
    Private HOffset As Double
    ''' <summary>
    ''' Spacing added per gap between characters: a line of n characters widens the arc by (n-1)
    ''' times Espace.
    ''' </summary>
    Public Espace As Double = 2
    ''' <summary>
    ''' Tension scales how far the arc's middle point leaves the chord, and the sign of Signe picks
    ''' the side (see GetPointMilieu).
    ''' </summary>
    Public Tension As Single = 0.5
    Public Signe As Integer = 1
    Public Sub Draw(ByVal g As Graphics, ByVal T As MyTitre2)
        ' The smoothing mode is set before the state is saved, so it stays on g after Restore.
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim SdtState As System.Drawing.Drawing2D.GraphicsState = g.Save()

        Dim Texte As String = T.Texte
        ' Splits on CR and on LF separately, so a CRLF break yields an empty entry. A, CR, LF, B
        ' gives "A", "" and "B", and that empty entry counts in the line total used for spacing.
        Dim Lignes() As String = T.Texte.Split(Chr(13), Chr(10))
        Dim _Size As SizeF = g.MeasureString(Texte, T.F)
        ' MaxLg is the largest (length-1)*Espace over all lines. Lines AB and CDEF with Espace 2
        ' give 2 and 6, so 6 is added to the measured width.
        Dim MaxLg As Double = (Lignes(0).Length - 1) * Espace
        For i As Integer = 1 To Lignes.Length - 1 Step 1
            If (Lignes(i).Length - 1) * Espace > MaxLg Then
                MaxLg = (Lignes(i).Length - 1) * Espace
            End If
        Next
        ' The end points sit symmetrically on the x axis, which centres the arc horizontally on
        ' the origin.
        Dim Pt1 As New PointF((-(_Size.Width + MaxLg) / 2), 0) ' gauche
        Dim Pt3 As New PointF((_Size.Width + MaxLg) / 2, 0) ' droite

        Dim Pt2 As PointF
        Pt2 = GetPointMilieu(Pt1, Pt3)
        Dim Arc As New MyArc(Pt1, Pt2, Pt3) ' les 2 points de depart, le point de tension et le dernier point
        Dim Pts() As PointF = Arc.GetPointsArc(100)
        ' je cree le path
        Dim Pan As New Drawing2D.GraphicsPath
        Pan.AddLines(Pts)
        Dim PathRect As RectangleF = Pan.GetBounds()
        ' The length is summed over the sampled points, so it is the length of the polyline
        ' through them.
        Me.mLongueurPath = Distance(Pts)
        Me.NbPoints = Pts.Length
        For L As Integer = 0 To Lignes.Length - 1 Step 1
            ' la hauteur des lignes est constante
            Me.Draw(g, T, Lignes(L), CInt(CInt(L * _Size.Height / Lignes.Length) - Pt2.Y), PathRect, Pts)
        Next
        g.Restore(SdtState)
    End Sub
    ''' <summary>
    ''' Offsets the chord midpoint by Tension times the half-chord vector with its components
    ''' swapped. With Pt1 (-50,0), Pt2 (50,0), Tension 0.5 and Signe 1: the midpoint is (0,0), the
    ''' vector is (-50,0), and the result is (0,-25), above the chord on screen. Signe -1 gives
    ''' (0,25).
    ''' </summary>
    Public Function GetPointMilieu(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As PointF
        Dim Milieu As New PointF(0.5F * (Pt1.X + Pt2.X), 0.5F * (Pt1.Y + Pt2.Y))
        ' c'est vecteur 1 qui est tourné de PI/2 ou 90°
        Dim Vecteur1 As New PointF(Pt1.X - Milieu.X, Pt1.Y - Milieu.Y)
        Dim Pt As New PointF(Milieu.X + (Me.Tension * Vecteur1.Y), Milieu.Y + Me.Signe * Me.Tension * Vecteur1.X)
        Return Pt
    End Function
    ''' <summary>
    ''' Sum of consecutive segment lengths; 0 with fewer than two points.
    ''' </summary>
    Public Function Distance(ByVal Pts() As PointF) As Double
        Dim R As Double = 0
        For i As Integer = 1 To Pts.Length - 1 Step 1
            R += Distance(Pts(i), Pts(i - 1))
        Next
        Return R
    End Function
    Public Function Distance(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As Double
        Dim R As Single

        R = CSng(Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(R)
    End Function
    Public Function Distance(ByVal Pt1 As Point, ByVal Pt2 As Point) As Double
        Dim R As Single

        R = CSng(Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(R)
    End Function
    ''' <summary>
    ''' Only the settings are copied; the length and point count are rebuilt by the next Draw.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Temp As New MyTexteArc
        Temp.Espace = Me.Espace
        Temp.Tension = Me.Tension
        Temp.Signe = Me.Signe
        Return Temp
    End Function
End Class
Partial Public Class MyTitre2
    Implements ICloneable
    Public Automatique As TextePosition = TextePosition.Libre
    Public Angle As Integer = 0
    Public MacroTexte As String
    Public Align As StringAlignment = StringAlignment.Center
    Public Texte As String
    Public IsTitre As Boolean = True
    Public Back As New MyRectangleBackground
    Public F As New Font("Arial", 10, FontStyle.Bold)
    Public ForeColor As Color = Color.Black
    Public Position As New Point
    Public PosTemp As New Point
    ''' <summary>
    ''' REtiq serves hit-testing and GetBounds. RText is where the background and text are drawn, in
    ''' the frame translated to PosTemp and rotated by Angle.
    ''' </summary>
    Public REtiq As New RectangleF
    Public RText As New RectangleF
    Public IsDrawable As Boolean = True
    Public ParentBounds As Rectangle
    Public Opacite As Integer = 100
    Public Color3D As Color = Color.White
    Public Is3D As Boolean = False
    Public Epaisseur3D As Integer = 1
    Public IsArc As Boolean = False
    Public Arc As New MyTexteArc
    ''' <summary>
    ''' Copies the texts and style, but not position, layout rectangles, IsDrawable or ParentBounds.
    ''' Back, F and Arc are cloned.
    ''' </summary>
    Public Sub GetProprietesFrom(ByVal T As MyTitre2)
        Me.MacroTexte = T.MacroTexte
        Me.Texte = T.Texte
        Me.IsTitre = T.IsTitre
        Me.Back = CType(T.Back.Clone, MyRectangleBackground)
        Me.F = CType(T.F.Clone, Font)
        Me.ForeColor = T.ForeColor
        Me.Automatique = T.Automatique
        Me.Align = T.Align
        Me.Angle = T.Angle
        Me.Opacite = T.Opacite
        Me.Color3D = T.Color3D
        Me.Is3D = T.Is3D
        Me.Epaisseur3D = T.Epaisseur3D
        Me.IsArc = T.IsArc
        Me.Arc = CType(T.Arc.Clone, MyTexteArc)
    End Sub

    ''' <summary>
    ''' Replaces each &amp;macro with the current local value. Nothing or an empty string gives an
    ''' empty string, because VB compares Nothing equal to an empty string. Numbers get no zero
    ''' padding: &amp;heure:&amp;minute at 9:05 gives 9:5.
    ''' </summary>
    Public Function GetTexte(ByVal St As String) As String
        If St = Nothing Then Return ""
        Dim TexteRetour As String = St
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&longdate", Now.ToLongDateString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&longtime", Now.ToLongTimeString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&shortdate", Now.ToShortDateString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&shorttime", Now.ToShortTimeString)

        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&mois", Now.Month.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&jour", Now.Day.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&annee", Now.Year.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&heure", Now.Hour.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&minute", Now.Minute.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&seconde", Now.Second.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&milliseconde", Now.Millisecond.ToString)

        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&version", System.Environment.Version.Major.ToString & "." & System.Environment.Version.Minor.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&os", System.Environment.OSVersion.Platform.ToString & " " & System.Environment.OSVersion.Version.Major.ToString)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&user", System.Environment.UserName)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&domaine", System.Environment.UserDomainName)
        If TexteRetour <> Nothing Then TexteRetour = TexteRetour.Replace("&computer", System.Environment.MachineName)

        If TexteRetour = Nothing Then TexteRetour = ""
        Return TexteRetour
    End Function
    ''' <summary>
    ''' Each name matches a token that GetTexte replaces when it is prefixed with &amp;.
    ''' </summary>
    Public Enum ListeMacrosVariables
        longdate
        longtime
        shortdate
        shorttime
        mois
        jour
        annee
        heure
        minute
        seconde
        milliseconde
        version
        os
        user
        domaine
        computer
    End Enum
    ''' <summary>
    ''' Texte is regenerated from MacroTexte on every call, so a value written directly to Texte is
    ''' overwritten. Text is measured with the export font before GetRectangle. The arc branch draws
    ''' with the drawing font, while the straight branch switches back to the export font to draw.
    ''' Both branches leave F set to the drawing font.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        If Me.IsDrawable = False Then Exit Sub
        Me.Texte = Me.GetTexte(Me.MacroTexte)
        If Me.Texte = "" Then Exit Sub
        Me.F = Déclarations.CONFIG.CARTE.GetFontExport(Me.F) ' calcul de la taille d'éxport
        Dim S As SizeF = g.MeasureString(Me.Texte, Me.F)
        Me.GetRectangle(S)
        Me.F = Déclarations.CONFIG.CARTE.GetFontDessin(Me.F)
        If Me.IsArc Then
            Me.Arc.Draw(g, Me)
            Exit Sub
        End If
        Me.F = Déclarations.CONFIG.CARTE.GetFontExport(Me.F)

        Dim SdtState As System.Drawing.Drawing2D.GraphicsState = g.Save()
        ' Translation comes before rotation, so Angle turns the text, in degrees, around PosTemp.
        g.TranslateTransform(Me.PosTemp.X, Me.PosTemp.Y)
        g.RotateTransform(Me.Angle)
        Me.Back.Draw(g, Rectangle.Round(Me.RText))
        Dim StAli As New StringFormat
        StAli.Alignment = Me.Align
        StAli.LineAlignment = StringAlignment.Center
        g.SmoothingMode = SmoothingMode.AntiAlias
        ' Draws the 3D colour behind the face. For each step i from 1 to Epaisseur3D, the
        ' rectangle visits the eight neighbours at distance i: from (-i,-i) down the left side,
        ' across the bottom, up the right side and back along the top to (0,-i). An Epaisseur3D of
        ' 2 gives 16 halo draws.
        If Me.Is3D Then
            Dim B As New SolidBrush(MyColor.OpacityColor(Me.Color3D, Me.Opacite))
            For i As Integer = 1 To Me.Epaisseur3D
                Dim RText2 As RectangleF = Me.RText
                RText2.Offset(-i, -i)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(0, i)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(0, i)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(+i, 0)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(+i, 0)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(0, -i)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(0, -i)
                g.DrawString(Texte, F, B, RText2, StAli)
                RText2.Offset(-i, 0)
                g.DrawString(Texte, F, B, RText2, StAli)
            Next
            B.Dispose()
        End If

        ' The face is drawn last so it covers the halo.
        Dim BFace As New SolidBrush(MyColor.OpacityColor(Me.ForeColor, Me.Opacite))
        g.DrawString(Me.Texte, Me.F, BFace, Me.RText, StAli)
        BFace.Dispose()
        Me.F = Déclarations.CONFIG.CARTE.GetFontDessin(Me.F)
        StAli.Dispose()
        g.Restore(SdtState)
    End Sub

    Public Function IsOnTitre(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return Me.REtiq.Contains(x, y)
    End Function
    Public Function GetBounds() As Rectangle
        Return Rectangle.Round(Me.REtiq)
    End Function
    ''' <summary>
    ''' Copies style only; the text, macro, position and layout rectangles stay as they are.
    ''' </summary>
    Public Sub SetStyle(ByVal T As MyTitre2)
        Me.IsTitre = T.IsTitre
        Me.Back = CType(T.Back.Clone, MyRectangleBackground)
        Me.F = CType(T.F.Clone, Font)
        Me.ForeColor = T.ForeColor
        Me.Automatique = T.Automatique
        Me.Align = T.Align
        Me.Angle = T.Angle
        Me.Opacite = T.Opacite
        Me.Color3D = T.Color3D
        Me.Is3D = T.Is3D
        Me.Epaisseur3D = T.Epaisseur3D
        Me.IsArc = T.IsArc
        Me.Arc = CType(T.Arc.Clone, MyTexteArc)
    End Sub
    ''' <summary>
    ''' Full copy, including position, layout rectangles and ParentBounds. Back, F and Arc are
    ''' cloned.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Temp As New MyTitre2
        Temp.MacroTexte = Me.MacroTexte
        Temp.Texte = Me.Texte
        Temp.IsTitre = Me.IsTitre
        Temp.Back = CType(Me.Back.Clone, MyRectangleBackground)
        Temp.F = CType(Me.F.Clone, Font)
        Temp.ForeColor = Me.ForeColor
        Temp.Position = Me.Position
        Temp.REtiq = Me.REtiq
        Temp.RText = Me.RText
        Temp.PosTemp = Me.PosTemp
        Temp.IsDrawable = Me.IsDrawable
        Temp.Automatique = Me.Automatique
        Temp.Align = Me.Align
        Temp.ParentBounds = Me.ParentBounds
        Temp.Angle = Me.Angle
        Temp.Opacite = Me.Opacite
        Temp.Color3D = Me.Color3D
        Temp.Is3D = Me.Is3D
        Temp.Epaisseur3D = Me.Epaisseur3D
        Temp.IsArc = Me.IsArc
        Temp.Arc = CType(Me.Arc.Clone, MyTexteArc)
        Return Temp
    End Function

    Public Enum TextePosition
        Libre
        GaucheHaut
        CentreHaut
        DroiteHaut
        GaucheBas
        CentreBas
        DroiteBas
    End Enum
End Class
End Namespace
