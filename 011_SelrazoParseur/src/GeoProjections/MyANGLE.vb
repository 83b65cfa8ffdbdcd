' Converts angles between radians, decimal degrees, grads and a packed form in which 12.3045 means
' 12° 30' 45"; packed values pass through decimal degrees. It also writes decimal degrees as a DMS
' string and parses that string back. For a MyTriPoint it converts X and Y to or from radians in a
' given IProjection.UniteAngle and leaves Z as it is.
Namespace GeoProjections
Public Class MyANGLE
    Public Const DgToRdCTE As Double = (Math.PI / 180)
    Public Const DgToGrCTE As Double = (200 / 180.0)

#Region "Angles"
    Public Shared Function DegresToRadians(ByVal x As Double) As Double
        Return x * DgToRdCTE
    End Function

    Public Shared Function RadiansToDegres(ByVal x As Double) As Double
        Return x / DgToRdCTE
    End Function

    Public Shared Function DegresToGrades(ByVal x As Double) As Double
        Return x * DgToGrCTE
    End Function

    Public Shared Function GradesToDegres(ByVal x As Double) As Double
        Return x / DgToGrCTE
    End Function

    Public Shared Function GradesToRadians(ByVal x As Double) As Double
        Return (x / DgToGrCTE) * DgToRdCTE
    End Function

    Public Shared Function RadiansToGrades(ByVal x As Double) As Double
        Return (x * DgToGrCTE) / DgToRdCTE
    End Function

#End Region

    ''' <summary>
    ''' Example: 12.3045 gives deg 12, min 30, sec 45, so the result is 12 + 30/60 + 45/3600 =
    ''' 12.5125. The sign is set aside and applied at the end, so negative values unpack the same
    ''' way.
    ''' </summary>
    Public Shared Function DMSToDegres(ByVal x As Double) As Double
        Dim deg As Integer
        Dim min As Integer
        Dim sec As Double
        Dim sgn As Short
        If (x <> 0.0#) Then
            sgn = x / Math.Abs(x)
        Else
            sgn = 1
        End If
        deg = Int(Math.Abs(x))
        ' Subtracting and scaling in Decimal avoids Double's binary fractions, which could make
        ' Int drop a unit from a minute field.
        min = Int((CDec(Math.Abs(x)) - deg) * 100D)
        sec = CDbl((CDec(Math.Abs(x)) - deg - min / 100D) * 10000D)
        Return sgn * (deg + min / 60.0# + sec / 3600.0#)
    End Function

    ''' <summary>
    ''' Example: 12.5125 gives min = Int(30.75) = 30 and sec = 45045 - 45000 = 45, packed as
    ''' 12.3045.
    ''' </summary>
    Public Shared Function DegresToDMS(ByVal x As Double) As Double
        Dim deg As Integer
        Dim min As Integer
        Dim sec As Double
        Dim sgn As Short
        If (x <> 0.0#) Then
            sgn = x / Math.Abs(x)
        Else
            sgn = 1
        End If
        deg = Int(Math.Abs(x))
        min = Int((Math.Abs(x) - deg) * 60.0#)
        sec = Math.Abs(x) * 3600.0# - (deg * 3600 + min * 60)
        Return sgn * (deg + min / 100.0# + sec / 10000.0#)
    End Function

    Public Shared Function DMSToRadians(ByVal x As Double) As Double
        x = DMSToDegres(x)
        Return DegresToRadians(x)
    End Function

    Public Shared Function RadiansToDMS(ByVal x As Double) As Double
        x = RadiansToDegres(x)
        Return DegresToDMS(x)
    End Function

    Public Shared Function DMSToGrades(ByVal x As Double) As Double
        x = DMSToDegres(x)
        Return DegresToGrades(x)
    End Function

    Public Shared Function GradesToDMS(ByVal x As Double) As Double
        x = GradesToDegres(x)
        Return DegresToDMS(x)
    End Function

    ''' <summary>
    ''' Seconds are rounded, then carried: 10.99999999 gives 59.99996 s, which rounds to 60.00,
    ''' carries to 60 min and then to 11° 0' 00.00".
    ''' </summary>
    Public Shared Function GetStringDMSFromDegres(ByVal x As Double) As String
        Dim deg As Integer
        Dim min As Integer
        Dim sec As Double
        Dim sgn As Short
        If (x <> 0.0#) Then
            sgn = x / Math.Abs(x)
        Else
            sgn = 1
        End If
        deg = Int(Math.Abs(x))
        min = Int((Math.Abs(x) - deg) * 60.0#)
        sec = Math.Abs(x) * 3600.0# - (deg * 3600 + min * 60)
        sec = Math.Round(sec, 2, MidpointRounding.AwayFromZero)
        If sec >= 60.0# Then
            sec -= 60.0#
            min += 1
        End If
        If min >= 60 Then
            min -= 60
            deg += 1
        End If
        Return If(sgn < 0, "-", "") & deg & "° " & min & "' " & Format(sec, "00.00") & """"

    End Function

    ''' <summary>
    ''' Expects the layout GetStringDMSFromDegres writes, with one space after ° and after '.
    ''' Minutes and seconds take the sign of the string.
    ''' </summary>
    Public Shared Function GetDegresFromDMSString(ByVal Degree_Deg As String) As Double
        Dim deg As Double
        Dim min As Double
        Dim sec As Double

        ' Val reads each field between its markers and stops at the closing ", so the quote needs
        ' no removal.
        deg = Val(Left(Degree_Deg, InStr(1, Degree_Deg, "°") - 1))
        min = Val(Mid(Degree_Deg, InStr(1, Degree_Deg, "°") + 2, InStr(1, Degree_Deg, "'") - InStr(1, Degree_Deg, "°") - 2)) / 60.0#
        sec = Val(Mid(Degree_Deg, InStr(1, Degree_Deg, "'") + 2, Len(Degree_Deg) - InStr(1, Degree_Deg, "'") - 2)) / 3600.0#

        ' Testing the string instead of deg keeps the sign when degrees are 0: "-0° 30' 00.00""
        ' returns -0.5.
        If Degree_Deg.TrimStart().StartsWith("-") Then Return deg - min - sec
        Return deg + min + sec
    End Function


    ''' <summary>
    ''' A UniteAngle value not listed below leaves X and Y unchanged.
    ''' </summary>
    Public Shared Function ConversionAnglesEntree(ByVal LongLat As MyTriPoint, ByVal Unite As IProjection.UniteAngle) As MyTriPoint
        Dim y As Double
        Dim x As Double
        Dim h As Double

        x = LongLat.X
        y = LongLat.Y
        h = LongLat.Z

        Select Case Unite
            Case IProjection.UniteAngle.DEGRESDECIMAUX

                y = DegresToRadians(y)
                x = DegresToRadians(x)

            Case IProjection.UniteAngle.GRADES

                y = GradesToRadians(y)
                x = GradesToRadians(x)

            Case IProjection.UniteAngle.DEGRESDMS

                y = DMSToRadians(y)
                x = DMSToRadians(x)
        End Select

        Return New MyTriPoint(x, y, h)
    End Function

    Public Shared Function ConversionAnglesSortie(ByVal LongLat As MyTriPoint, ByVal Unite As IProjection.UniteAngle) As MyTriPoint
        Dim y As Double
        Dim x As Double
        Dim h As Double

        x = LongLat.X
        y = LongLat.Y
        h = LongLat.Z

        Select Case Unite
            Case IProjection.UniteAngle.DEGRESDECIMAUX
                y = RadiansToDegres(y)
                x = RadiansToDegres(x)
            Case IProjection.UniteAngle.GRADES
                y = RadiansToGrades(y)
                x = RadiansToGrades(x)
            Case IProjection.UniteAngle.DEGRESDMS
                y = RadiansToDMS(y)
                x = RadiansToDMS(x)

        End Select

        Return New MyTriPoint(x, y, h)
    End Function

End Class
End Namespace
