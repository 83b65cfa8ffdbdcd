Imports System.Drawing

Namespace Formats.Externes
  ''' <summary>
  ''' Définit les outil de manipulation d'un fichier XML formaté au format SVG
  ''' </summary>
  Public Class MySVG

#Region "Constantes et variables privées"

#End Region

#Region "Méthodes partagées"

    ''' <summary>
    ''' Retourne l'entête du fichier XML SVG
    ''' </summary>
    ''' <param name="W">Largeur de l'image</param>
    ''' <param name="H">Hauteur de l'image</param>
    ''' <param name="Titre">Titre de l'image</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function Entete(ByVal W As Integer, ByVal H As Integer, ByVal Titre As String) As String
      ' With Titre = Nothing, only the XML declaration, the DOCTYPE and the opening svg tag are
      ' written; the caller appends shapes and then EndSVG.
      Dim ChaineSVG As String = ""

      ChaineSVG &= "<?xml version=""1.0"" standalone=""no""?>" & vbNewLine
      ChaineSVG &= "<!DOCTYPE svg SYSTEM ""svg-19991203.dtd"" >" & vbNewLine
      ' The viewBox equals the pixel size, so one user unit is one pixel and shape coordinates can
      ' be passed through unchanged.
      ChaineSVG &= "<svg width=""" & W.ToString & "px"" height=""" & H.ToString & "px"" viewBox=""0 0 " & W.ToString & " " & H.ToString & """" & vbNewLine
      ChaineSVG &= "xmlns=""http://www.w3.org/2000/svg"" version=""1.1"">" & vbNewLine
      ' VB compares a Nothing string as if it were empty, so both Nothing and "" leave out the
      ' desc element.
      If Titre <> Nothing Then
        ChaineSVG &= "<desc>" & Titre.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;") & "</desc>" & vbNewLine & vbNewLine
      End If

      Return ChaineSVG
    End Function

    ''' <summary>
    ''' Retourne la fême de fermeture du fichier XML SVG
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function EndSVG() As String
      Return "</svg>"
    End Function

    ''' <summary>
    ''' Retourne la définition d'un texte à partir d'un object Drawing.Graphics
    ''' </summary>
    ''' <param name="Text">Texte</param>
    ''' <param name="C">Couleur de PEN</param>
    ''' <param name="F">Police</param>
    ''' <param name="R">Rectangle</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetTEXT(ByVal Text As String, ByVal C As Color, ByVal F As Font, ByVal R As RectangleF) As String
      Dim M As String = ""
      ' Only font-weight ends with a semicolon; the later parts add their own leading semicolon so
      ' the declarations stay separated.
      Dim St As String = ""
      If F.Bold Then
        St &= "font-weight:bold;"
      Else
        St &= "font-weight:normal;"
      End If
      If F.Italic Then
        St &= "font-style:italic"
      Else
        St &= "font-style:normal"
      End If
      If F.Underline Then
        St &= ";text-decoration:underline"
      End If
      If F.Strikeout Then
        St &= If(F.Underline, " line-through", ";text-decoration:line-through")
      End If

      'C'est dégueu, mais c'est provisoire
      Dim Sl As String() = Text.Split(New Char() {Chr(10)})
      Dim q As Integer

      ' ToString follows the current culture, which may use a comma as decimal separator; SVG
      ' numbers need a dot.
      M &= "<g style=""text-align:left;font-family:" & F.FontFamily.Name & "; font-size:" & F.Size.ToString.Replace(",", ".") & "pt;" & St & """ fill=""" & GetColorSTR(C) & """>" & vbNewLine
      M &= "<text x=""" & (R.X + 3).ToString.Replace(",", ".") & """ y=""" & R.Y.ToString.Replace(",", ".") & """>" & vbNewLine
      For q = 0 To Sl.Length - 1
        ' The top 80% of the height is shared evenly between the lines. For example, Height 100
        ' with 4 lines gives dy = 20, so the baselines fall at Y+20, Y+40, Y+60 and Y+80.
        M &= "<tspan x=""" & (R.X + (R.Width * 0.05)).ToString.Replace(",", ".") & """ dy=""" & ((1 / Sl.Length * (R.Height - (R.Height * 0.2)))).ToString.Replace(",", ".") & """ >"
        M &= Sl(q).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        M &= "</tspan>" & vbNewLine
      Next q
      M &= "</text>" & vbNewLine
      M &= "</g>" & vbNewLine

      Return M
    End Function

    ''' <summary>
    ''' Retourne la définition d'un texte à partir d'un object Drawing.Graphics
    ''' </summary>
    ''' <param name="Text">Texte</param>
    ''' <param name="C">Couleur de PEN</param>
    ''' <param name="F">Police</param>
    ''' <param name="R">Rectangle</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetTEXT(ByVal Text As String, ByVal C As Color, ByVal F As Font, ByVal R As Rectangle) As String
      Dim M As String = ""
      Dim St As String = ""
      If F.Bold Then
        St &= "font-weight:bold;"
      Else
        St &= "font-weight:normal;"
      End If
      If F.Italic Then
        St &= "font-style:italic"
      Else
        St &= "font-style:normal"
      End If
      If F.Underline Then
        St &= ";text-decoration:underline"
      End If
      If F.Strikeout Then
        St &= If(F.Underline, " line-through", ";text-decoration:line-through")
      End If

      'C'est dégueu, mais c'est provisoire
      Dim Sl As String() = Text.Split(New Char() {Chr(10)})
      Dim q As Integer

      M &= "<g style=""text-align:left;font-family:" & F.FontFamily.Name & "; font-size:" & F.Size.ToString.Replace(",", ".") & "pt;" & St & """ fill=""" & GetColorSTR(C) & """>" & vbNewLine
      ' R.X is an integer here, so R.X + 3 stays whole, but R.Width * 0.05 and the dy value are
      ' Doubles.
      M &= "<text x=""" & (R.X + 3).ToString.Replace(",", ".") & """ y=""" & R.Y.ToString.Replace(",", ".") & """>" & vbNewLine
      For q = 0 To Sl.Length - 1
        M &= "<tspan x=""" & (R.X + (R.Width * 0.05)).ToString.Replace(",", ".") & """ dy=""" & ((1 / Sl.Length * (R.Height - (R.Height * 0.2)))).ToString.Replace(",", ".") & """ >"
        M &= Sl(q).Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        M &= "</tspan>" & vbNewLine
      Next q
      M &= "</text>" & vbNewLine
      M &= "</g>" & vbNewLine

      Return M
    End Function

    ''' <summary>
    ''' Retourne la définition d'un rectangle à partir d'un object Drawing.Graphics
    ''' </summary>
    ''' <param name="BackColor">Couleur de front</param>
    ''' <param name="BorderColor">Couleur de bordure (PEN)</param>
    ''' <param name="BorderWidth">Epaisseur de la bordure (PEN)</param>
    ''' <param name="R">Rectangle</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetRECT(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal R As Rectangle) As String
      Dim M As String = ""
      M &= "<rect x=""" & R.X.ToString.Replace(",", ".") & """ y=""" & R.Y.ToString.Replace(",", ".") & """ width=""" & R.Width.ToString.Replace(",", ".") & """ height=""" & R.Height.ToString.Replace(",", ".") & """ stroke=""" & GetColorSTR(BorderColor) & """ stroke-width=""" & BorderWidth.ToString & """ fill=""" & GetColorSTR(BackColor) & """/>" & vbNewLine
      Return M
    End Function

    ''' <summary>
    ''' Retourne la définition d'un cercle à partir d'un object Drawing.Graphics
    ''' </summary>
    ''' <param name="BackColor">Couleur de front</param>
    ''' <param name="BorderColor">Couleur de bordure (PEN)</param>
    ''' <param name="BorderWidth">Epaisseur de la bordure (PEN)</param>
    ''' <param name="R">Rectangle</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetCIRCLE(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal R As Rectangle) As String
      Dim M As String = ""
      ' VB "/" is a floating division, so odd sizes give halves. For example, a width of 41 gives
      ' r = 20.5.
      Dim Cx As Double = R.X + R.Width / 2
      Dim Cy As Double = R.Y + R.Height / 2
      ' The radius comes from the width only. For example, a 40x20 rectangle at (10,10) gives cx
      ' 30, cy 20, r 20, so the circle overflows the rectangle vertically.
      Dim Ra As Double = R.Width / 2

      M &= "<circle cx=""" & Cx.ToString.Replace(",", ".") & """ cy=""" & Cy.ToString.Replace(",", ".") & """ r=""" & Ra.ToString.Replace(",", ".") & """ stroke=""" & GetColorSTR(BorderColor) & """ stroke-width=""" & BorderWidth.ToString & """ fill=""" & GetColorSTR(BackColor) & """/>" & vbNewLine

      Return M
    End Function

    Public Shared Function GetCIRCLE(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal R As RectangleF) As String
      Dim M As String = ""
      Dim Cx As Single = R.X + R.Width / 2
      Dim Cy As Single = R.Y + R.Height / 2
      Dim Ra As Single = R.Width / 2

      M &= "<circle cx=""" & Cx.ToString.Replace(",", ".") & """ cy=""" & Cy.ToString.Replace(",", ".") & """ r=""" & Ra.ToString.Replace(",", ".") & """ stroke=""" & GetColorSTR(BorderColor) & """ stroke-width=""" & BorderWidth.ToString & """ fill=""" & GetColorSTR(BackColor) & """/>" & vbNewLine

      Return M
    End Function

    Public Shared Function GetPOLY(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal Pts() As PointF) As String
      Dim M As String = ""

      M &= "<polygon"
      M &= " fill=""" & GetColorSTR(BackColor) & """"
      M &= " stroke=""" & GetColorSTR(BorderColor) & """"
      M &= " stroke-width = """ & BorderWidth.ToString() & """"
      M &= " points = """
      Dim i As Integer
      ' An empty array gives points="".
      For i = 0 To Pts.Length - 1
        M &= Pts(i).X.ToString.Replace(",", ".") & "," & Pts(i).Y.ToString.Replace(",", ".") & " "
        ' A newline is added once the current line exceeds 50 characters. Before the first
        ' newline, LastIndexOf returns -1, so the polygon prefix counts toward that first line.
        ' SVG reads the newlines as list whitespace.
        If M.Length - M.LastIndexOf(vbNewLine) > 50 Then
          M &= vbNewLine
        End If
      Next
      M &= """/>" & vbNewLine

      Return M
    End Function

    ''' <summary>
    ''' Retourne la définition d'un rectangle à partir d'un object Drawing.Graphics
    ''' </summary>
    ''' <param name="BackColor">Couleur de front</param>
    ''' <param name="BorderColor">Couleur de bordure (PEN)</param>
    ''' <param name="BorderWidth">Epaisseur de la bordure (PEN)</param>
    ''' <param name="R">Rectangle</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetRECT(ByVal BackColor As Color, ByVal BorderColor As Color, ByVal BorderWidth As Integer, ByVal R As RectangleF) As String
      Dim M As String = ""
      M &= "<rect x=""" & R.X.ToString.Replace(",", ".") & """ y=""" & R.Y.ToString.Replace(",", ".") & """ width=""" & R.Width.ToString.Replace(",", ".") & """ height=""" & R.Height.ToString.Replace(",", ".") & """ stroke=""" & GetColorSTR(BorderColor) & """ stroke-width=""" & BorderWidth.ToString & """ fill=""" & GetColorSTR(BackColor) & """/>" & vbNewLine
      Return M
    End Function

    ''' <summary>
    ''' Retourne le début d'une translation d'éléments
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <returns></returns>
    Public Shared Function BeginTranslate(ByVal x As Single, ByVal y As Single) As String
      Dim M As String = ""
      ' Each Begin call opens a g element that the matching End call must close. EndTranslate and
      ' EndRotate both write "</g>", so calls must nest in strict last-opened, first-closed order.
      M &= "<g transform=""translate(" & x.ToString.Replace(",", ".") & "," & y.ToString.Replace(",", ".") & ")"">" & vbNewLine
      Return M
    End Function

    ''' <summary>
    ''' Retourne la fin d'une translation d'éléments
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function EndTranslate() As String
      Dim M As String = ""
      M &= "</g>" & vbNewLine
      Return M
    End Function
    ''' <summary>
    ''' retourne le début d'une rotation
    ''' </summary>
    ''' <param name="Angle">Angle en degrés</param>
    ''' <returns></returns>
    Public Shared Function BeginRotate(ByVal Angle As Integer) As String
      Dim M As String = ""

      ' SVG rotates about the origin of the current user space. To turn about another point, wrap
      ' the rotation in BeginTranslate to that point.
      M &= "<g transform=""rotate(" & Angle.ToString & ")"">" & vbNewLine

      Return M
    End Function

    ''' <summary>
    ''' Retourne la fin d'une rotation
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function EndRotate() As String
      Dim M As String = ""

      M &= "</g>" & vbNewLine

      Return M
    End Function
    ''' <summary>
    ''' Retourne la définition d'une couleur
    ''' </summary>
    ''' <param name="C">Couleur</param>
    ''' <returns>Chaine XML</returns>
    Public Shared Function GetColorSTR(ByVal C As Color) As String
      ' Alpha is dropped, so a transparent colour is written as opaque.
      Return "rgb(" & C.R.ToString & "," & C.G.ToString & "," & C.B.ToString & ")"
    End Function

#End Region

  End Class
End Namespace
