' Static helpers that fade, darken, blend and match System.Drawing colors. Channels are handled as
' integers from 0 to 255, and the gradient and darkening results are fully opaque.
Imports System.Drawing.Drawing2D

Namespace Base
Public Class MyColor

    ''' <summary>
    ''' PctOpacity is a percentage from 0 to 100; 50 gives alpha 127.5, which rounds to 128.
    ''' Transparent is returned unchanged.
    ''' </summary>
    Public Shared Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
        If Col.Equals(Color.Transparent) Then Return Col
        Return Color.FromArgb(255 * PctOpacity / 100, Col)
    End Function
    ''' <summary>
    ''' Subtracts L from each channel with a floor of 0, and the result's alpha is reset to 255.
    ''' </summary>
    Public Shared Function Assombrir(ByVal C As Color, ByVal L As Short) As Color
        Dim R As Integer
        Dim G As Integer
        Dim B As Integer
        R = IIf(C.R > L, C.R - L, 0)
        G = IIf(C.G > L, C.G - L, 0)
        B = IIf(C.B > L, C.B - L, 0)
        Return Color.FromArgb(R, G, B)
    End Function

    ''' <summary>
    ''' Returns Nb colors from C1 to C2 with floored linear steps. With red 0 to 10 and Nb = 4 the
    ''' step is 3.33, giving 0, 3, 6, 10. When Nb is 2 or less, only C1 and C2 are returned.
    ''' </summary>
    Public Shared Function ArrayDegradeColor(ByVal C1 As Color, ByVal C2 As Color, ByVal Nb As Integer) As Collections.ArrayList
        Dim Cm As New Collections.ArrayList
        Dim R1, G1, B1, R2, G2, B2 As Integer
        Dim dB, dG, dR As Double
        R1 = C1.R : G1 = C1.G : B1 = C1.B
        R2 = C2.R : G2 = C2.G : B2 = C2.B
        If Nb > 2 Then
            dR = (R2 - R1) / (Nb - 1)
            dG = (G2 - G1) / (Nb - 1)
            dB = (B2 - B1) / (Nb - 1)
        End If
        Cm.Add(C1)
        For i As Integer = 1 To Nb - 2
            Cm.Add(Color.FromArgb(R1 + Math.Floor(i * dR), G1 + Math.Floor(i * dG), B1 + Math.Floor(i * dB)))
        Next
        Cm.Add(C2)
        Return Cm
    End Function

    ''' <summary>
    ''' Searches every standard named color, system colors included, by RGB distance. Alpha is
    ''' ignored, and on a tie the first color found wins.
    ''' </summary>
    Public Shared Function GetNearestNamedColor(ByVal C As Color) As System.Drawing.Color

        Dim ReturnColor As Color = Color.Black

        Dim Target As Long = -1
        Dim CurrentColor As Color

        For Each oColor As Object In System.ComponentModel.TypeDescriptor.GetConverter(GetType(Color)).GetStandardValues()

            CurrentColor = DirectCast(oColor, Color)

            If Target = -1 Then
                Target = GetDistance(C, CurrentColor)
                ReturnColor = CurrentColor
            Else
                Dim MyDistance As Long = GetDistance(C, CurrentColor)

                If MyDistance < Target Then
                    ReturnColor = CurrentColor
                    Target = MyDistance
                End If
            End If

        Next

        Return ReturnColor

    End Function
    ''' <summary>
    ''' Sum of the absolute channel differences, from 0 to 765.
    ''' </summary>
    Public Shared Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Long
        Dim Temp As Double = Math.Abs(CInt(C1.R) - CInt(C2.R))
        Temp = Temp + Math.Abs(CInt(C1.G) - CInt(C2.G))
        Temp = Temp + Math.Abs(CInt(C1.B) - CInt(C2.B))
        Return CLng(Temp)
    End Function

End Class

End Namespace
