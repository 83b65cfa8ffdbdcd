Imports System.Globalization

Namespace Formats.Externes
    ''' <summary>
    ''' The pieces of an SVG export of the map, in pixels of the map image: the document head and
    ''' end, translation and rotation groups, filled polygons and text. Numbers are written with a
    ''' dot whatever the culture.
    ''' </summary>
    Public Module MySVG

        Public Function Entete(ByVal Width As Integer, ByVal Height As Integer, ByVal Titre As String) As String
            Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf &
                   "<svg xmlns=""http://www.w3.org/2000/svg"" width=""" & Width & """ height=""" & Height & """ viewBox=""0 0 " & Width & " " & Height & """>" & vbCrLf &
                   "<title>" & Texte(Titre) & "</title>" & vbCrLf
        End Function

        Public Function EndSVG() As String
            Return "</svg>" & vbCrLf
        End Function

        Public Function BeginTranslate(ByVal x As Double, ByVal y As Double) As String
            Return "<g transform=""translate(" & Nombre(x) & "," & Nombre(y) & ")"">" & vbCrLf
        End Function

        Public Function EndTranslate() As String
            Return "</g>" & vbCrLf
        End Function

        Public Function BeginRotate(ByVal Angle As Double) As String
            Return "<g transform=""rotate(" & Nombre(Angle) & ")"">" & vbCrLf
        End Function

        Public Function EndRotate() As String
            Return "</g>" & vbCrLf
        End Function

        ''' <summary>
        ''' A closed polygon filled with BackColor and outlined with BorderColor; the alpha of each
        ''' colour becomes its opacity.
        ''' </summary>
        Public Function GetPOLY(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal Pts() As PointF) As String
            Dim P As New Text.StringBuilder
            For Each Pt As PointF In Pts
                P.Append(Nombre(Pt.X) & "," & Nombre(Pt.Y) & " ")
            Next
            Return "<polygon points=""" & P.ToString.TrimEnd & """ fill=""" & Couleur(BackColor) & """ fill-opacity=""" & Nombre(BackColor.A / 255) &
                   """ stroke=""" & Couleur(BorderColor) & """ stroke-opacity=""" & Nombre(BorderColor.A / 255) & """ stroke-width=""" & BorderWidth & """ />" & vbCrLf
        End Function

        ''' <summary>
        ''' The text with its top left corner at R's, in the font's family, size (points) and style.
        ''' </summary>
        Public Function GetTEXT(ByVal S As String, ByVal Col As Color, ByVal F As Font, ByVal R As RectangleF) As String
            Return "<text x=""" & Nombre(R.X) & """ y=""" & Nombre(R.Y + F.SizeInPoints) & """ font-family=""" & Texte(F.FontFamily.Name) & """ font-size=""" & Nombre(F.SizeInPoints) &
                   """" & If(F.Bold, " font-weight=""bold""", "") & If(F.Italic, " font-style=""italic""", "") & " fill=""" & Couleur(Col) & """>" & Texte(S) & "</text>" & vbCrLf
        End Function

        Private Function Nombre(ByVal V As Double) As String
            Return V.ToString("0.###", CultureInfo.InvariantCulture)
        End Function

        Private Function Couleur(ByVal C As Color) As String
            Return "#" & C.R.ToString("X2") & C.G.ToString("X2") & C.B.ToString("X2")
        End Function

        Private Function Texte(ByVal S As String) As String
            Return Security.SecurityElement.Escape(If(S, ""))
        End Function
    End Module
End Namespace
