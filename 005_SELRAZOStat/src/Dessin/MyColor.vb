' Static color helpers for drawing: alpha set from a percentage, uniform darkening, evenly spaced
' gradients between two colors, and a search for the closest predefined named color. The
' nearest-color search ranks candidates with GetDistance.
Namespace Dessin
Public Class MyColor
    Shared Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        If Col.Equals(Color.Transparent) Then Return Col
        ' Alpha is 255 times the percentage, rounded by CInt, so 50 gives 127.5, which rounds to
        ' 128; the RGB channels are kept.
        OpacityColor = Color.FromArgb(CInt(255 * PctOpacity / 100), Col)
    End Function

    'Assombrist une couleur en diminuant L à chacune des composantes RGB
    Shared Function Assombrir(ByVal C As Color, ByVal L As Short) As Color
        Dim N1, N2, N3 As Integer
        ' Each channel is clamped at 0, so R 50 with L 80 gives 0 rather than a negative value.
        N1 = IIf(C.R > L, C.R - L, 0)
        N2 = IIf(C.G > L, C.G - L, 0)
        N3 = IIf(C.B > L, C.B - L, 0)
        ' The three-component FromArgb builds an opaque color, so any alpha in C is dropped.
        Assombrir = Color.FromArgb(N1, N2, N3)
    End Function

    ''' <summary>
    ''' Returns C1, then Nb-2 intermediate steps, then C2; when Nb is 2 or less, only C1 and C2 are
    ''' returned. Steps are floored, so red going from 0 to 10 with Nb 4 gives 0, 3, 6, 10.
    ''' </summary>
    Shared Function ArrayDegradeColor(ByVal C1 As Color, ByVal C2 As Color, ByVal Nb As Integer) As ArrayList
        Dim Ta As New ArrayList()
        Dim UnR, UnG, UnB As Double
        Dim CR1, CR2, CG1, CG2, CB1, CB2 As Integer

        CR1 = C1.R
        CG1 = C1.G
        CB1 = C1.B
        CR2 = C2.R
        CG2 = C2.G
        CB2 = C2.B

        If Nb > 2 Then
            UnR = (CR2 - CR1) / (Nb - 1)
            UnG = (CG2 - CG1) / (Nb - 1)
            UnB = (CB2 - CB1) / (Nb - 1)
        End If

        Ta.Add(C1)

        Dim i As Integer

        For i = 1 To Nb - 2
            Ta.Add(Color.FromArgb(CInt(CR1 + Math.Floor(i * UnR)), CInt(CG1 + Math.Floor(i * UnG)), CInt(CB1 + Math.Floor(i * UnB))))
        Next
        Ta.Add(C2)

        Return Ta
    End Function

    Shared Function GetNearestNamedColor(ByVal C As Color) As Color
        Dim Col As Color
        Dim MinDist As Long = -1
        Dim S As Color = Color.Black
        ' Scans the standard values of the Color type converter. MinDist -1 means nothing has been
        ' seen yet, and on ties the first color found is kept.
        For Each Col_Loopvariable As Object In System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues()
            Col = CType(Col_Loopvariable, Color)
            If MinDist = -1 Then
                MinDist = GetDistance(C, Col)
                S = Col
            Else
                Dim d As Long = GetDistance(C, Col)
                If d < MinDist Then
                    S = Col
                    MinDist = d
                End If
            End If
        Next
        Return S
    End Function

    ''' <summary>
    ''' City-block distance on R, G and B, from 0 to 765; alpha is ignored.
    ''' </summary>
    Shared Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Long
        Dim d As Double = Math.Abs(CInt(C1.R) - CInt(C2.R))
        d += Math.Abs(CInt(C1.G) - CInt(C2.G))
        d += Math.Abs(CInt(C1.B) - CInt(C2.B))
        Return CLng(d)
    End Function

End Class
End Namespace
