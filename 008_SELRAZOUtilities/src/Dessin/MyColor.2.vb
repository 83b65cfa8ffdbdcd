' Color helpers for drawing: opacity, darkening, gradient steps, nearest named color, hex parsing
' and a cached list of the named colors with their swatch images. The gradient, distance and RGB
' equality helpers ignore the alpha channel. GetNearestNamedColor relies on GetDistance, and
' GetListe fills the two shared lists together so their indexes match.
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic

Namespace Dessin
Public Class MyColor
#Region "Variables"
    ''' <summary>
    ''' Filled only by GetListe and kept in the same order as ImageListeImages.
    ''' </summary>
    Public Shared Liste As ArrayList 'Liste des noms String statiques
    Public Shared ImageListeImages As ArrayList 'Liste des images qui ont la couleur de fond
#End Region

#Region "Couleurs"
    ''' <summary>
    ''' PctOpacity must stay within 0..100 so the alpha stays within 0..255; 40 gives CInt(102.0) =
    ''' 102. Color.Equals also compares named-color state, so only the named Transparent color is
    ''' returned unchanged.
    ''' </summary>
    Public Shared Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        If Col.Equals(Color.Transparent) Then
            Return Col
        Else
            Return Color.FromArgb(CInt(255 * PctOpacity / 100), Col)
        End If
    End Function

    ''' <summary>
    ''' Each channel is lowered by L and clamped at 0, so (100,50,10) with L=30 gives (70,20,0).
    ''' Alpha is dropped and the result is opaque.
    ''' </summary>
    Public Shared Function Assombrir(ByVal C As Color, ByVal L As Short) As Color
        Dim br, bg, bb As Integer
        br = IIf(C.R > L, (C.R - L), 0)
        bg = IIf(C.G > L, (C.G - L), 0)
        bb = IIf(C.B > L, (C.B - L), 0)

        Return Color.FromArgb(br, bg, bb)
    End Function

    'Retourne le tableau des couleurs organisées du dégradé
    'nombre de couleur >2
    Public Shared Function ArrayDegradeColor(ByVal C1 As Color, ByVal C2 As Color, ByVal Nb As Integer) As ArrayList
        ArrayDegradeColor = New ArrayList()
        Dim r1 As Integer
        Dim r3 As Integer
        Dim g1 As Integer
        Dim g3 As Integer
        Dim b1 As Integer
        Dim b3 As Integer
        Dim difR As Double
        Dim difG As Double
        Dim difB As Double
        Dim k As Integer
        r1 = C1.R
        g1 = C1.G
        b1 = C1.B
        r3 = C2.R
        g3 = C2.G
        b3 = C2.B
        ' When Nb is 2 or less, the steps stay 0 and the loop does not run, so the list is just C1
        ' and C2.
        If Nb > 2 Then
            difR = (r3 - r1) / (Nb - 1)
            difG = (g3 - g1) / (Nb - 1)
            difB = (b3 - b1) / (Nb - 1)
        End If
        ArrayDegradeColor.Add(C1)
        For k = 1 To Nb - 2
            ' Steps are floored from the start color. Red 0 to 10 with Nb=4 gives a step of 3.33,
            ' so the middle values are 3 and 6.
            ArrayDegradeColor.Add(Color.FromArgb(CInt(r1 + Math.Floor(k * difR)), CInt(g1 + Math.Floor(k * difG)), CInt(b1 + Math.Floor(k * difB))))
        Next
        ArrayDegradeColor.Add(C2)
    End Function


    Public Shared Function GetNearestNamedColor(ByVal C As Color) As Color
        Dim KC As Color
        Dim dist As Long = -1
        Dim nextDist As Long
        Dim nextColor As Color = Color.Black
        For Each KC In System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues
            ' The first known color seeds the minimum. The strict < below keeps the earliest color
            ' on a tie.
            If dist = -1 Then
                dist = GetDistance(C, KC)
                nextColor = KC
            Else
                nextDist = GetDistance(C, KC)
                If nextDist < dist Then
                    nextColor = KC
                    dist = nextDist
                End If
            End If
        Next
        Return nextColor
    End Function

    'Retourne la différence entre les valeurs RGB des 2 couleurs
    Public Shared Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Long
        ' CInt widens the Byte channels so the subtraction can go negative before Abs. For
        ' (10,20,30) and (40,20,0) the result is 30+0+30=60, within 0..765.
        Dim total As Double = Math.Abs(CInt(C1.R) - C2.R)
        total += Math.Abs(CInt(C1.G) - C2.G)
        total += Math.Abs(CInt(C1.B) - C2.B)
        Return CLng(total)
    End Function

    Public Shared Function GetFromHEX(ByVal St As String) As Color
        Try
            Dim C As Color = System.Drawing.ColorTranslator.FromHtml(St)
            Return C
        Catch ex As Exception
            Return Color.Black
        End Try
    End Function

    ''' <summary>
    ''' Compares RGB only, so colors differing only in alpha or name count as equal.
    ''' </summary>
    Public Overloads Shared Function Equals(ByVal C1 As Color, ByVal C2 As Color) As Boolean
        If C1.R = C2.R And C1.G = C2.G And C1.B = C2.B Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Shared Function GetListe(ByVal Reinit As Boolean) As ArrayList
        Dim KC As Color
        ' The lists are built on first use or when Reinit is True, and otherwise reused.
        If Reinit Or MyColor.Liste Is Nothing Then
            MyColor.Liste = New ArrayList()
            MyColor.ImageListeImages = New ArrayList()
            Dim Str As String
            For Each KC In System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues
                Str = KC.Name
                MyColor.Liste.Add(KC.Name)

                'Image de la couleur
                Dim BMP As New Bitmap(48, 16)
                Dim G As Graphics = Graphics.FromImage(BMP)
                Dim SB As SolidBrush = New SolidBrush(KC)
                G.FillRectangle(SB, New Rectangle(0, 0, 48, 16))
                MyColor.ImageListeImages.Add(BMP)
                SB.Dispose()
                G.Dispose()
            Next
        End If
        Return MyColor.Liste
    End Function
#End Region
End Class
End Namespace
