' Holds one geocoded point: latitude and longitude as doubles, the postal address parts as text,
' an optional radius in Rayon and an IsFound flag. The text constructor parses coordinates
' received as strings, the numeric one builds a point from known values, and Equals treats two
' positions as equal when both coordinates match exactly.
Imports System
Imports System.Globalization

Public Class MyGeoPosition
    Public Latitude As Double
    Public Longitude As Double
    Public Address As String
    Public City As String
    Public State As String
    Public County As String
    Public CountyCode As String
    Public Country As String
    Public CountryCode As String
    Public CP As String
    Public Rayon As Double = 0
    Public IsFound As Boolean
    ''' <summary>
    ''' Leaves the coordinates at 0 and IsFound False; the geocoding factory returns such an
    ''' instance from BestPosition when it has no result.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal Longi As String, ByVal Lat As String _
          , ByVal Address As String _
          , ByVal City As String _
          , ByVal State As String _
          , ByVal country As String _
          , ByVal countrycode As String _
          , ByVal county As String _
          , ByVal countycode As String _
          , ByVal Zip As String)
        Dim la As Boolean
        Dim lg As Boolean
        Dim Str As String
        ' The text gets a dot instead of a comma and is parsed with the invariant culture,
        ' whatever the current culture. For example, "48,85" becomes "48.85". If
        ' either coordinate fails to parse, it stays 0 and IsFound is False.
        Str = Lat.Replace(",", ".")
        If Double.TryParse(Str, NumberStyles.Float, CultureInfo.InvariantCulture, Latitude) Then la = True
        Str = Longi.Replace(",", ".")
        If Double.TryParse(Str, NumberStyles.Float, CultureInfo.InvariantCulture, Longitude) Then lg = True
        Me.City = City : Me.Address = Address : Me.State = State
        CP = Zip
        Me.Country = country
        Me.CountryCode = countrycode
        Me.County = county
        Me.CountyCode = countycode
        IsFound = lg And la
    End Sub
    ''' <summary>
    ''' Used when the coordinates are already numbers: the point is marked found without any check,
    ''' and the address fields stay Nothing.
    ''' </summary>
    Public Sub New(ByVal Lng As Double, ByVal Lat As Double, ByVal Rayon As Double)
        Latitude = Lat
        Longitude = Lng
        Me.Rayon = Rayon
        IsFound = True
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim MyGP As MyGeoPosition = TryCast(obj, MyGeoPosition)
        ' Only the two coordinates are compared, so positions with different addresses but
        ' identical coordinates are equal; Nothing or another type gives False.
        If MyGP IsNot Nothing AndAlso Latitude = MyGP.Latitude AndAlso Longitude = MyGP.Longitude Then
            Equals = True
        Else
            Equals = False
        End If
    End Function
End Class
