' Shared colour helpers for GDI+ drawing: opacity, darkening, gradient steps, nearest standard
' colour, HTML colour parsing and an RGB-only comparison. GetNearestNamedColor ranks the Color
' type converter's standard values with GetDistance. GetListe fills two shared caches, the
' standard colour names and a matching list of 48x16 swatches. GetListeImages copies from the
' swatch cache, so GetListe must run first.
Imports System.Drawing
Imports System.ComponentModel
Imports System.BitConverter


Namespace Dessin
    Public Class MyColor
        ''' <summary>
        ''' Alpha is 255 * PctOpacity / 100, rounded to an Integer when passed to FromArgb, and the
        ''' RGB of Col is kept. For example, 50 gives 127.5, which becomes 128. Only the Transparent
        ''' colour itself comes back unchanged.
        ''' </summary>
        Public Shared Function OpacityColor(ByVal Col As color, ByVal PctOpacity As Short) As Color
            ' Voir la doc ".balise" pour les explications
            If Col.Equals(color.Transparent) Then
                Return Col
            Else
                Return color.FromArgb(255 * PctOpacity / 100, Col)
            End If
        End Function
        ''' <summary>
        ''' Each of R, G and B loses L, clamped at 0, and FromArgb(r, g, b) makes the result opaque.
        ''' For example, (100, 30, 200) with L = 50 gives (50, 0, 150).
        ''' </summary>
        Public Shared Function Assombrir(ByVal C As Color, ByVal L As Short) As Color
            'returne une couleur sombre elle même
            Dim red, green, blue As Integer
            red = CType(IIf(C.R > L, C.R - L, 0), Integer)
            green = CType(IIf(C.G > L, C.G - L, 0), Integer)
            blue = CType(IIf(C.B > L, C.B - L, 0), Integer)
            Assombrir = Color.FromArgb(red, green, blue)
        End Function
        ''' <summary>
        ''' Returns Nb colours: C1 first, C2 last, and Nb - 2 middle colours, with each middle
        ''' channel set to c1 + Floor(i * (c2 - c1) / (Nb - 1)). For example, reds 0 to 100 with Nb
        ''' = 5 give 0, 25, 50, 75, 100. The middle colours are opaque, while the two ends keep
        ''' their own alpha.
        ''' </summary>
        Public Shared Function ArrayDegradeColor(ByVal C1 As Color, ByVal C2 As Color, ByVal Nb As Integer) As ArrayList
            'retourne les couleurs du d¨¦grad¨¦ dans un ArrayList...
            'utilis¨¦ pour les textures !!!
            Dim red, green, blue As Integer
            Dim pas_red, pas_green, pas_blue As Double
            Dim c1_red, c1_green, c1_blue As Integer
            Dim c2_red, c2_green, c2_blue As Integer
            Dim i As Integer
            Dim al As New ArrayList
            c1_red = CType(C1.R, Integer)
            c1_green = CType(C1.G, Integer)
            c1_blue = CType(C1.B, Integer)
            c2_red = CType(C2.R, Integer)
            c2_green = CType(C2.G, Integer)
            c2_blue = CType(C2.B, Integer)
            ' Steps are needed only when there are middle colours. For Nb <= 2 the loop is
            ' skipped, nothing is divided by Nb - 1, and the list holds just C1 and C2.
            If Nb > 2 Then
                pas_red = (c2_red - c1_red) / (Nb - 1)
                pas_green = (c2_green - c1_green) / (Nb - 1)
                pas_blue = (c2_blue - c1_blue) / (Nb - 1)
            End If
            al.Add(C1)
            For i = 1 To Nb - 2
                red = CType(c1_red + Math.Floor(i * pas_red), Integer)
                green = CType(c1_green + Math.Floor(i * pas_green), Integer)
                blue = CType(c1_blue + Math.Floor(i * pas_blue), Integer)
                al.Add(Color.FromArgb(red, green, blue))
            Next
            al.Add(C2)
            Return al
        End Function
        ''' <summary>
        ''' Lowest = -1 means no candidate has been seen yet. The strict &lt; keeps the earliest
        ''' colour on a tie. Black is the fallback if the converter yields no values.
        ''' </summary>
        Public Shared Function GetNearestNamedColor(ByVal C As Color) As Color
            'retourne une couleur nomm¨¦e la plus proche de c
            'utilise getdistance
            Dim Lowest, tmp As Int64
            Dim c_, toReturn As Color
            Lowest = -1
            c_ = Color.Black
            For Each item As Object In TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues()
                toReturn = CType(item, Color)
                If Lowest = -1 Then
                    Lowest = GetDistance(C, toReturn)
                    c_ = toReturn 'memo
                Else
                    tmp = GetDistance(C, toReturn)
                    If tmp < Lowest Then
                        c_ = toReturn 'memo
                        Lowest = tmp
                    End If
                End If
            Next
            Return c_
        End Function
        ''' <summary>
        ''' Sums the absolute R, G and B differences, giving 0 to 765, and ignores alpha. For
        ''' example, (10, 20, 30) and (40, 20, 0) give 30 + 0 + 30 = 60.
        ''' </summary>
        Public Shared Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Int64
            Dim Dist As Double
            Dist = Math.Abs(CInt(C1.R) - CInt(C2.R))
            Dist += Math.Abs(CInt(C1.G) - CInt(C2.G))
            Dist += Math.Abs(CInt(C1.B) - CInt(C2.B))
            GetDistance = CLng(Dist)
        End Function
        ''' <summary>
        ''' Any exception from FromHtml yields Black, so an unreadable string cannot be told apart
        ''' from real black.
        ''' </summary>
        Public Shared Function GetFromHEX(ByVal St As String) As Color
            'don't forget the #
            Try
                GetFromHEX = ColorTranslator.FromHtml(St)
            Catch ex As Exception
                GetFromHEX = Color.Black
            End Try
        End Function
        ''' <summary>
        ''' Compares R, G and B only, so two colours that differ just in alpha or in name count as
        ''' equal.
        ''' </summary>
        Shared Function Equals(ByVal C1 As Color, ByVal C2 As Color) As Boolean
            If C1.R = C2.R And C1.G = C2.G And C1.B = C2.B Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Each name at index i matches the swatch at index i of ImageListeImages.
        ''' </summary>
        Public Shared Liste As List(Of String)
        Public Shared ImageListeImages As List(Of Bitmap)
        ''' <summary>
        ''' Rebuilds both caches on first use or when Reinit is True, and disposes the old swatches
        ''' before replacing them. The names are returned in a new list, so the caller cannot change
        ''' the cache through it.
        ''' </summary>
        Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            If Reinit Or Liste Is Nothing Then
                Liste = New List(Of String)
                If ImageListeImages IsNot Nothing Then
                    For Each OldImg As Bitmap In ImageListeImages
                        OldImg.Dispose()
                    Next
                End If
                ImageListeImages = New List(Of Bitmap)
                For Each item As Object In TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues()
                    Dim ColorSup As Color = CType(item, Color)
                    Dim Som As String = ColorSup.Name
                    Liste.Add(ColorSup.Name)
                    Dim img As New Bitmap(48, 16)
                    Dim g As Graphics = Graphics.FromImage(img)
                    Dim NouvBrush As New SolidBrush(ColorSup)
                    g.FillRectangle(NouvBrush, New Rectangle(0, 0, 48, 16))
                    ImageListeImages.Add(img)
                    ' Brush and Graphics are released for each swatch; only the bitmap is kept,
                    ' and the cache owns it until the next rebuild.
                    NouvBrush.Dispose()
                    g.Dispose()
                Next
            End If
            Dim L_ As New List(Of String)
            For i As Integer = 0 To Liste.Count - 1
                L_.Add(Liste(i))
            Next
            Return L_
        End Function
        ''' <summary>
        ''' Clones each cached swatch, so the caller may dispose them without affecting the cache.
        ''' ImageListeImages is Nothing until GetListe has run, and reading its Count before then
        ''' throws.
        ''' </summary>
        Public Shared Function GetListeImages() As List(Of Bitmap)
            Dim ImageListeImages_ As New List(Of Bitmap)
            For i As Integer = 0 To ImageListeImages.Count - 1
                ImageListeImages_.Add(CType(ImageListeImages(i).Clone, Bitmap))
            Next
            Return ImageListeImages_
        End Function
    End Class
End Namespace
