Imports Microsoft.VisualBasic
Imports System.Drawing
Imports System.ComponentModel

Namespace Symboles
Public Class MyColor

    Public Shared Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        ' Crée une mixture entre la couleur Col et la couleur de fond
        ' empeche un BUG lorsque Tansparent le conversion
        ' retourne à la couleur de départ
        If Col.Equals(Color.Transparent) Then Return Col

        ' Pct scales to an alpha of 0–255, e.g. 50 gives 127.5, rounded to 128. Values outside
        ' 0–100 make FromArgb throw, and Col's own alpha is replaced.
        Return Color.FromArgb((255 * PctOpacity / 100), Col)
    End Function
    Public Shared Function Assombrir(ByVal C As Color, ByVal L As Short) As Color
        Dim Ro, Go, Bo As Integer

        ' Each channel drops by L and stops at 0, e.g. (200, 50, 10) with L 60 gives (140, 0, 0).
        ' The result is always opaque.
        Ro = IIf(C.R > L, C.R - L, 0)
        Go = IIf(C.G > L, C.G - L, 0)
        Bo = IIf(C.B > L, C.B - L, 0)

        Return Color.FromArgb(Ro, Go, Bo)

    End Function
    Public Shared Function ArrayDegradeColor(ByVal C1 As Color, ByVal C2 As Color, ByVal Nb As Integer) As ArrayList
        Dim uneCouleur As ArrayList

        Dim Rs, Gs, Bs As Integer
        Dim Ri As Integer
        Dim Gi As Integer
        Dim Bi As Integer
        Dim Ecarta, Ecartb, Ecartc As Double
        Dim R, G, B As Integer

        uneCouleur = New ArrayList

        ' Affecte des couleurs foncés intermédiaires
        Rs = C1.R
        Gs = C1.G
        Bs = C1.B

        Ri = C2.R
        Gi = C2.G
        Bi = C2.B

        ' Calcul des ecarts
        If Nb > 2 Then
            ' Nb - 1 steps span C1 to C2, e.g. red 0 to 255 with Nb 4 steps by 85, giving 85 and
            ' 170 between.
            Ecarta = (Ri - Rs) / (Nb - 1)
            Ecartb = (Gi - Gs) / (Nb - 1)
            Ecartc = (Bi - Bs) / (Nb - 1)
        End If

        ' C1 and C2 are always added, so an Nb below 2 still returns two entries.
        uneCouleur.Add(C1)
        ' On ajoute les couleurs intermédiaires s'il y en de plus contraster (on prend les plus foncées comme d'hab)
        For i As Integer = 1 To Nb - 2
            R = Rs + Math.Floor(i * Ecarta)
            G = Gs + Math.Floor(i * Ecartb)
            B = Bs + Math.Floor(i * Ecartc)

            uneCouleur.Add(Color.FromArgb(R, G, B))

        Next
        uneCouleur.Add(C2)

        Return uneCouleur

    End Function
    ''' <summary>
    ''' Retourne la couleur la plus proche avec les couleurs NAMMED (Fond Menu, Bleu Primaire)
    ''' </summary>
    ''' <param name="C">Color</param>
    ''' <returns>Color</returns>
    Public Shared Function GetNearestNamedColor(ByVal C As Color) As Color

        Dim aColor As Color
        Dim anInt As Long = -1
        Dim retCol As Color = Color.Black

        Dim uneValeur As Long

        ' Ties keep the first match, and Black is returned only if the list is empty.
        For Each aColor In TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues
            If anInt = -1 Then
                anInt = GetDistance(C, aColor)
                retCol = aColor
            Else
                uneValeur = GetDistance(C, aColor)
                If uneValeur < anInt Then
                    retCol = aColor
                    anInt = uneValeur

                End If
            End If
        Next

        Return retCol

    End Function
    Public Shared Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Long

        Dim R As Double

        ' CInt makes this Integer arithmetic, because Byte minus Byte would overflow when
        ' negative. The sum runs 0 to 765 and ignores alpha.
        R = Math.Abs(CInt(C1.R) - C2.R)
        R += Math.Abs(CInt(C1.G) - C2.G)
        R += Math.Abs(CInt(C1.B) - C2.B)

        Return CLng(R)
    End Function
End Class
End Namespace
