' Builds and parses the text forms used to store settings as XML. The SetBalise helpers append
' tab-indented elements to a shared StringBuilder, one per line, so callers must pair
' SetBaliseOuvre and SetBaliseFerme at the same level themselves. The GetXML functions turn
' points, sizes, rectangles, colors and fonts into delimited strings, and the matching FromXML
' functions read them back, falling back to fixed values on malformed input. Colors travel either
' as a known name or as four A=,R=,G=,B= fields, and font settings reuse that color form followed
' by a style.
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports System.Text
Public Class MyXML

    ''' <summary>
    ''' Matches an ampersand that does not start a letter entity of 2 to 6 characters or a numeric
    ''' reference of 2 to 4 digits ending in a semicolon.
    ''' </summary>
    Private Shared badAmpersand As New Regex("&(?![a-zA-Z]{2,6};|#[0-9]{2,4};)")
    ''' <summary>
    ''' Indents with one tab per level, then writes Text between the tags without escaping it; pass
    ''' it through GetXMLString first when it may hold markup characters.
    ''' </summary>
    Public Shared Sub SetBalise(ByRef Str As System.Text.StringBuilder, ByVal niveau As Integer, ByVal Balise As String, ByVal Text As String)
        Dim t As String = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next
        Str.Append(t)
        Str.Append("<" & Balise & ">")
        Str.Append(Text)
        Str.Append("</" & Balise & ">")
        Str.Append(vbNewLine)
    End Sub
    ''' <summary>
    ''' Named colors become a self-closing element with a Nom attribute, such as &lt;Tag Nom="Red"
    ''' /&gt;, while other colors carry ARGB text; GetColorFromXML reads both forms.
    ''' </summary>
    Public Shared Sub SetBaliseColor(ByRef Str As System.Text.StringBuilder, ByVal niveau As Integer, ByVal Balise As String, ByVal Col As Color)
        Dim t As String = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next
        Str.Append(t)
        Str.Append("<" & Balise)
        If Col.IsNamedColor Then
            Str.Append(" Nom=" & """" & Col.Name & """" & " />")
            Str.Append(vbNewLine)
        Else
            Str.Append(">" & "A=" & Col.A.ToString & ",R=" & Col.R.ToString & ",G=" & Col.G.ToString & ",B=" & Col.B.ToString)
            Str.Append("</" & Balise & ">")
            Str.Append(vbNewLine)
        End If
    End Sub
    Public Shared Sub SetBaliseOuvre(ByRef Str As System.Text.StringBuilder, ByVal niveau As Integer, ByVal Balise As String)
        Dim t As String = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next
        Str.Append(t)
        Str.Append("<" & Balise & ">")
        Str.Append(vbNewLine)
    End Sub
    Public Shared Sub SetBaliseFerme(ByRef Str As System.Text.StringBuilder, ByVal niveau As Integer, ByVal Balise As String)
        Dim t As String = ""
        For i As Integer = 1 To niveau
            t &= vbTab
        Next
        Str.Append(t)
        Str.Append("</" & Balise & ">")
        Str.Append(vbNewLine)
    End Sub
    ''' <summary>
    ''' Wraps non-empty text in a CDATA section so characters such as &lt; and &amp; need no
    ''' escaping; an empty string is returned without a section.
    ''' </summary>
    Public Shared Function GetXMLString(ByVal St As String) As String
        If St = "" Then
            Return St
        End If
        Dim sb As New StringBuilder
        sb.Append("<![CDATA[")
        sb.Append(St)
        sb.Append("]]>")
        Return sb.ToString()
    End Function
    Public Shared Function GetXMLPoint(ByVal Pt As Point) As String
        ' Fields are separated by ';' rather than ',', so a decimal comma from the current culture
        ' in the float variants cannot add a field.
        Return Pt.X.ToString & ";" & Pt.Y.ToString
    End Function
    Public Shared Function GetXMLRectangle(ByVal R As Rectangle) As String
        Return R.X.ToString & ";" & R.Y.ToString & ";" & R.Width.ToString & ";" & R.Height.ToString
    End Function
    ''' <summary>
    ''' Exactly four fields are required, or 0,0,100,100 is returned. TryParse writes 0 when a field
    ''' fails, so "10;20;abc;40" gives a width of 0, not 100.
    ''' </summary>
    Public Shared Function GetRectangleFromXML(ByVal St As String) As Rectangle
        Dim t() As String = St.Split(";")
        If t.Length = 4 Then
            Dim X As Integer = 0
            Dim Y As Integer = 0
            Dim W As Integer = 100
            Dim H As Integer = 100
            Integer.TryParse(t(0), X)
            Integer.TryParse(t(1), Y)
            Integer.TryParse(t(2), W)
            Integer.TryParse(t(3), H)
            Return New Rectangle(X, Y, W, H)
        Else
            Return New Rectangle(0, 0, 100, 100)
        End If
    End Function
    Public Shared Function GetXMLRectanglef(ByVal R As RectangleF) As String
        Return R.X.ToString & ";" & R.Y.ToString & ";" & R.Width.ToString & ";" & R.Height.ToString
    End Function
    ''' <summary>
    ''' Parses in the current culture, matching the culture ToString used when writing; a string
    ''' written under another culture may parse differently.
    ''' </summary>
    Public Shared Function GetRectangleFFromXML(ByVal St As String) As RectangleF
        Dim t() As String = St.Split(";")
        If t.Length = 4 Then
            Dim X As Double = 0
            Dim Y As Double = 0
            Dim W As Double = 100
            Dim H As Double = 100
            Double.TryParse(t(0), X)
            Double.TryParse(t(1), Y)
            Double.TryParse(t(2), W)
            Double.TryParse(t(3), H)
            Return New RectangleF(X, Y, W, H)
        Else
            Return New RectangleF(0, 0, 100, 100)
        End If
    End Function
    Public Shared Function GetXMLPointF(ByVal Pt As PointF) As String
        Return Pt.X.ToString & ";" & Pt.Y.ToString
    End Function
    ''' <summary>
    ''' Integer.Parse throws on a non-numeric field; only a wrong field count is turned into the
    ''' empty point.
    ''' </summary>
    Public Shared Function GetPointFromXML(ByVal St As String) As Point
        Dim t() As String = St.Split(";")
        If t.Length = 2 Then
            Return New Point(Integer.Parse(t(0)), Integer.Parse(t(1)))
        Else
            Return New Point
        End If
    End Function
    Public Shared Function GetPointFFromXML(ByVal St As String) As PointF
        Dim t() As String = St.Split(";")
        If t.Length = 2 Then
            Return New PointF(Double.Parse(t(0)), Double.Parse(t(1)))
        Else
            Return New PointF
        End If
    End Function
    Public Shared Function GetXMLSize(ByVal Pt As Size) As String
        Return Pt.Width.ToString & ";" & Pt.Height.ToString
    End Function
    Public Shared Function GetSizeFromXML(ByVal St As String) As Size
        Dim t() As String = St.Split(";")
        If t.Length = 2 Then
            Dim W As Double = 0
            Dim H As Double = 0
            Double.TryParse(t(0), W)
            Double.TryParse(t(1), H)
            ' W and H are parsed as Double and then narrowed by Visual Basic's round-half-to-even
            ' conversion, so "2.5;3.5" gives 2 by 4.
            Return New Size(W, H)
        Else
            Return New Size
        End If
    End Function
    Public Shared Function GetXMLSizeF(ByVal Pt As SizeF) As String
        Return Pt.Width.ToString & ";" & Pt.Height.ToString
    End Function
    Public Shared Function GetSizeFFromXML(ByVal St As String) As SizeF
        Dim t() As String = St.Split(";")
        If t.Length = 2 Then
            Dim W As Double = 0
            Dim H As Double = 0
            Double.TryParse(t(0), W)
            Double.TryParse(t(1), H)
            Return New SizeF(W, H)
        Else
            Return New SizeF
        End If
    End Function
    Public Shared Function GetXMLColor(ByVal Col As Color) As String
        If Col.IsNamedColor Then
            Return Col.Name
        Else
            Return "A=" & Col.A.ToString & ",R=" & Col.R.ToString & ",G=" & Col.G.ToString & ",B=" & Col.B.ToString
        End If
    End Function
    ''' <summary>
    ''' A non-empty Nom attribute takes precedence; otherwise the element's text is read as ARGB
    ''' fields.
    ''' </summary>
    Public Shared Function GetColorFromXML(ByVal It As XPathNodeIterator) As Color
        Dim t As String
        t = It.Current.GetAttribute("Nom", "")

        If t <> "" Then
            Return Color.FromName(t)
        Else
            Return GetColorFromXML2(It.Current.Value)
        End If
    End Function
    ''' <summary>
    ''' Fields are taken by position and their labels are not checked, so "X=255,Y=10,Z=20,W=30"
    ''' still gives A=255, R=10, G=20, B=30. A wrong count, a non-numeric value or a value outside 0
    ''' to 255 yields Color.Transparent.
    ''' </summary>
    Public Shared Function GetColorFromXML2(ByVal St As String) As Color
        Dim T() As String = St.Split(",")
        If T.Length = 4 Then
            Dim T1() As String = T(0).Split("=")
            Dim T2() As String = T(1).Split("=")
            Dim T3() As String = T(2).Split("=")
            Dim T4() As String = T(3).Split("=")
            If T1.Length = 2 And T2.Length = 2 And T3.Length = 2 And T4.Length = 2 Then
                If IsNumeric(T1(1)) And IsNumeric(T2(1)) And IsNumeric(T3(1)) And IsNumeric(T4(1)) Then
                    Dim A As Integer = Integer.Parse(T1(1))
                    Dim R As Integer = Integer.Parse(T2(1))
                    Dim G As Integer = Integer.Parse(T3(1))
                    Dim B As Integer = Integer.Parse(T4(1))
                    If A >= 0 And R >= 0 And G >= 0 And B >= 0 Then
                        If A < 256 And R < 256 And G < 256 And B < 256 Then
                            Return Color.FromArgb(A, R, G, B)
                        End If
                    End If
                End If
            End If
        End If
        Return Color.Transparent
    End Function
    Public Shared Function GetColorFromXML3(ByVal St As String) As Color
        Try
            ' Color.FromName does not fail on an unknown name but returns a color that is not a
            ' known color; that is how ARGB text is detected and sent to GetColorFromXML2.
            Dim c As Color = Color.FromName(St)
            If Not c.IsKnownColor Then
                Return GetColorFromXML2(St)
            End If
            Return c
        Catch ex As Exception
            Return GetColorFromXML2(St)
        End Try
    End Function
    ''' <summary>
    ''' The color is one name or the four ARGB fields, and the style is the rest, which holds a
    ''' comma when it combines flags. "A=255,R=10,G=20,B=30,Bold" splits into that ARGB color and
    ''' Bold; "Red,Bold, Italic" splits into Red and Bold, Italic.
    ''' </summary>
    Public Shared Function GetFontConfigFromXML(ByVal St As String) As FontCONFIG
        Try
            Dim T() As String = St.Split(",")
            ' An '=' in the first field marks the ARGB form, which spans four comma fields, while
            ' a name spans one.
            Dim n As Integer = If(T(0).Contains("="), 4, 1)
            Dim Col As String = String.Join(",", T, 0, n)
            Dim f As New FontCONFIG()
            f.mColor = GetColorFromXML3(Col)
            Dim t2 As String = String.Join(",", T, n, T.Length - n)
            ' Enum.TryParse accepts a comma-joined flag list; when parsing fails, it leaves
            ' f.Style at the enum's zero value.
            [Enum].TryParse(t2, f.Style)
            Return f
        Catch ex As Exception
            Return New FontCONFIG()
        End Try
    End Function
    Public Shared Function GetXMLFontConfig(ByVal f As FontCONFIG) As String
        ' Produces the comma form that GetFontConfigFromXML splits; Style.ToString writes combined
        ' flags as "Bold, Italic", which lands in the style part.
        If f.mColor.IsNamedColor Then
            Return f.mColor.Name & "," & f.Style.ToString
        Else
            Return "A=" & f.mColor.A.ToString & ",R=" & f.mColor.R.ToString & ",G=" & f.mColor.G.ToString & ",B=" & f.mColor.B.ToString & "," & f.Style.ToString
        End If
    End Function
    ''' <summary>
    ''' The size is written with '.' so that a decimal comma cannot add a field, e.g.
    ''' "Arial,8.25,Bold". GetFontFromXML reads it with the invariant culture.
    ''' </summary>
    Public Shared Function GetXMLFont(ByVal F As Font) As String
        Return F.Name.ToString & "," & F.Size.ToString.Replace(",", ".") & "," & F.Style.ToString
    End Function
    ''' <summary>
    ''' Input with fewer than three fields or no numeric size yields Arial 8 regular. An
    ''' unknown style name alone falls back to Regular and keeps the name and size.
    ''' </summary>
    Public Shared Function GetFontFromXML(ByVal St As String) As Font
        ' The split is limited to three parts, so a combined style such as "Bold, Italic" stays
        ' whole in T(2) for Enum.Parse.
        Dim T() As String = St.Split(New Char() {","c}, 3)
        If T.Length = 3 Then
            Dim S As Single
            If Single.TryParse(T(1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, S) Then
                Dim Fs As FontStyle
                Try
                    Fs = CInt([Enum].Parse(GetType(FontStyle), T(2)))
                Catch ex As Exception
                    Fs = FontStyle.Regular
                End Try
                Return New Font(T(0), S, Fs)
            End If
        End If
        Return New Font("Arial", 8, FontStyle.Regular)
    End Function
    
End Class
