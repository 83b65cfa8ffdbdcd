' Draws one map symbol, loaded from a bitmap or .ico file, centred on a point plus a fixed offset,
' at a set size and opacity. The Draw overload that takes a table and row first runs IsFiltreOK,
' which compares one attribute of that row with a filter value, and skips drawing if the test
' fails. The other Draw overload skips the filter, and DrawLegende stretches the symbol into a
' given legend rectangle. Each draw reloads the file from disk and disposes the GDI+ objects it
' creates before returning. Clone copies all public fields into a new instance.
#Region "Imports"
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath
Imports System.Drawing.Imaging
#End Region

Namespace Couches.Icones

    ''' <summary>
    ''' Classe d'une icone
    ''' </summary>
    Public Class MyIcone
        Implements ICloneable, IDisposable

        ' Si je change les noms de variable déplacer dans MyIcones la lecture xml
        ' Soucis : permet de lire
        Public Fichier As String
        ''' <summary>
        ''' FiltreVar names a table attribute, FiltreOp is one of =, &gt;=, &lt;=, &gt;, &lt;,
        ''' &lt;&gt;, and FiltreValue is the value compared against; when FiltreVar and FiltreValue
        ''' are both empty, every row passes.
        ''' </summary>
        Public FiltreVar As String
        Public FiltreOp As String
        Public FiltreValue As String

        ''' <summary>
        ''' Size in pixels the symbol is scaled to by both Draw methods; DrawLegende uses the legend
        ''' rectangle's size instead.
        ''' </summary>
        Public Width As Integer
        Public Height As Integer
        ''' <summary>
        ''' Offset in pixels added to the anchor point before the symbol is centred.
        ''' </summary>
        Public Relative As Point

        ''' <summary>
        ''' Used only when IsTransparent is set: pixels of this colour become fully transparent in
        ''' bitmap files, not in .ico files.
        ''' </summary>
        Public ColorTransparent As Color
        Public IsTransparent As Boolean
        ''' <summary>
        ''' Opacity in percent, used as the alpha scale of the colour matrix: 100 keeps the image's
        ''' alpha, 50 halves it and 0 hides the image.
        ''' </summary>
        Public Opacite As Short

        Public IconeDest As Fonctions.TypeDeParent
        Public NomGroupe As String

        ''' <summary>
        ''' Draws the symbol for one table row only if that row passes IsFiltreOK; a missing file or
        ''' a failed filter draws nothing and raises no error.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal TaSELRAZO As Data.MyTable, ByVal NumeroLigne As Integer, ByVal Pt As Point)
            If File.Exists(Fichier) Then
                If Not IsFiltreOK(TaSELRAZO, NumeroLigne) Then Exit Sub

                Dim oIn As New IO.FileInfo(Fichier)

                ' The extension is compared in upper case, so .ico and .ICO both take the icon
                ' path; every other extension is loaded as a Bitmap.
                If oIn.Extension.ToUpper = ".ICO" Then
                    Dim MyIco = New Icon(Fichier)
                    ' Picks the version of the icon closest to Width by Height.
                    Dim MyIcoSized = New Icon(MyIco, Width, Height)
                    ' Centring uses the size of the icon version actually picked, while the
                    ' rectangle takes the requested Width and Height. The Double result is rounded
                    ' to Integer: Width 31, Pt.X 100 and Relative.X 0 give 100 - 15.5 = 84.5,
                    ' which rounds to 84.
                    Dim R As Rectangle = New Rectangle(Relative.X + Pt.X - MyIcoSized.Width / 2, Relative.Y + Pt.Y - MyIcoSized.Height / 2, Width, Height)

                    ' IsVisible skips symbols that lie wholly outside the clip region, so no draw
                    ' call is made for points off the visible area.
                    If g.IsVisible(R) Then
                        g.DrawIcon(MyIcoSized, R)
                    End If
                    MyIcoSized.Dispose()
                    MyIco.Dispose()

                Else
                    Dim MyImg As New Bitmap(Fichier)
                    If IsTransparent Then
                        ' Transparency is applied to the full-size bitmap before scaling, so the
                        ' resized copy keeps those pixels as alpha.
                        MyImg.MakeTransparent(ColorTransparent)
                    End If

                    Dim MyImgSized As Bitmap
                    MyImgSized = New Bitmap(MyImg, Width, Height)


                    Dim myImageAttributes As New ImageAttributes()
                    Dim myColorMatrix As New ColorMatrix()

                    ' Identity matrix except for the alpha element, which multiplies each pixel's
                    ' alpha by Opacite/100; for example, Opacite 40 gives 0.4.
                    Dim myColorMatrixElements As Single(,) = { _
                        {1, 0, 0, 0, 0}, _
                        {0, 1, 0, 0, 0}, _
                        {0, 0, 1, 0, 0}, _
                        {0, 0, 0, CSng(Opacite / 100), 0}, _
                        {0, 0, 0, 0, 1} _
                    }

                    ' Copies the array into the ColorMatrix one element at a time through its
                    ' indexer.
                    For i As Short = 0 To 4
                        For j As Short = 0 To 4
                            myColorMatrix(i, j) = myColorMatrixElements(i, j)
                        Next j
                    Next i
                    myImageAttributes.SetColorMatrix(myColorMatrix)
                    ' Same centring as the icon path, using the resized bitmap's own size: Width
                    ' 40 and Height 20 at Pt (100,50) with no offset give a rectangle at (80,40).
                    Dim R As Rectangle = New Rectangle(Relative.X + Pt.X - MyImgSized.Width / 2, Relative.Y + Pt.Y - MyImgSized.Height / 2, MyImgSized.Width, MyImgSized.Height)
                    If g.IsVisible(R) Then
                        ' The source rectangle is the whole resized bitmap, so the image is drawn
                        ' at 1:1 scale with only the alpha matrix applied.
                        g.DrawImage(MyImgSized, R, 0, 0, MyImgSized.Width, MyImgSized.Height, GraphicsUnit.Pixel, myImageAttributes)
                    End If
                    ' Objects are disposed in reverse order of creation; the source Bitmap keeps
                    ' the file open until MyImg is disposed.
                    myImageAttributes.Dispose()
                    MyImgSized.Dispose()
                    MyImg.Dispose()
                End If
            End If
        End Sub


        ''' <summary>
        ''' Same drawing as the row-based Draw, but with no filter test, for callers that have no
        ''' table row.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal Pt As Point)
            If File.Exists(Fichier) Then

                Dim oIn As New IO.FileInfo(Fichier)

                If oIn.Extension.ToUpper = ".ICO" Then
                    Dim MyIco = New Icon(Fichier)
                    Dim MyIcoSized = New Icon(MyIco, Width, Height)
                    Dim R As Rectangle = New Rectangle(Relative.X + Pt.X - MyIcoSized.Width / 2, Relative.Y + Pt.Y - MyIcoSized.Height / 2, Width, Height)

                    If g.IsVisible(R) Then
                        g.DrawIcon(MyIcoSized, R)
                    End If
                    MyIcoSized.Dispose()
                    MyIco.Dispose()

                Else
                    Dim MyImg As New Bitmap(Fichier)
                    If IsTransparent Then
                        MyImg.MakeTransparent(ColorTransparent)
                    End If

                    Dim MyImgSized As Bitmap
                    MyImgSized = New Bitmap(MyImg, Width, Height)


                    Dim myImageAttributes As New ImageAttributes()
                    Dim myColorMatrix As New ColorMatrix()

                    Dim myColorMatrixElements As Single(,) = { _
                        {1, 0, 0, 0, 0}, _
                        {0, 1, 0, 0, 0}, _
                        {0, 0, 1, 0, 0}, _
                        {0, 0, 0, CSng(Opacite / 100), 0}, _
                        {0, 0, 0, 0, 1} _
                    }

                    For i As Short = 0 To 4
                        For j As Short = 0 To 4
                            myColorMatrix(i, j) = myColorMatrixElements(i, j)
                        Next j
                    Next i
                    myImageAttributes.SetColorMatrix(myColorMatrix)
                    Dim R As Rectangle = New Rectangle(Relative.X + Pt.X - MyImgSized.Width / 2, Relative.Y + Pt.Y - MyImgSized.Height / 2, MyImgSized.Width, MyImgSized.Height)
                    If g.IsVisible(R) Then
                        g.DrawImage(MyImgSized, R, 0, 0, MyImgSized.Width, MyImgSized.Height, GraphicsUnit.Pixel, myImageAttributes)
                    End If
                    myImageAttributes.Dispose()
                    MyImgSized.Dispose()
                    MyImg.Dispose()
                End If
            End If
        End Sub


        ''' <summary>
        ''' Draws the symbol stretched to the legend rectangle, with no visibility test and no
        ''' offset.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics, ByVal R As RectangleF)
            ' Sets the smoothing mode on the caller's Graphics, which keeps this setting after the
            ' method returns.
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            If File.Exists(Fichier) Then
                Dim oIn As New IO.FileInfo(Fichier)

                If oIn.Extension.ToUpper = ".ICO" Then
                    Dim MyIco = New Icon(Fichier)
                    ' The RectangleF size is converted to Integer for the icon size.
                    Dim MyIcoSized = New Icon(MyIco, R.Width, R.Height)
                    ' Rectangle.Round rounds position and size to whole pixels.
                    g.DrawIcon(MyIcoSized, Rectangle.Round(R))
                    MyIcoSized.Dispose()
                    MyIco.Dispose()
                Else

                    Dim MyImg As New Bitmap(Fichier)
                    If IsTransparent Then
                        MyImg.MakeTransparent(ColorTransparent)
                    End If

                    Dim MyImgSized As Bitmap
                    MyImgSized = New Bitmap(MyImg, R.Width, R.Height)
                    ' Ajout transparence
                    Dim myImageAttributes As New ImageAttributes()
                    Dim myColorMatrix As New ColorMatrix()

                    Dim myColorMatrixElements As Single(,) = { _
                        {1, 0, 0, 0, 0}, _
                        {0, 1, 0, 0, 0}, _
                        {0, 0, 1, 0, 0}, _
                        {0, 0, 0, CSng(Opacite / 100), 0}, _
                        {0, 0, 0, 0, 1} _
                    }

                    For i As Short = 0 To 4
                        For j As Short = 0 To 4
                            myColorMatrix(i, j) = myColorMatrixElements(i, j)
                        Next j
                    Next i
                    myImageAttributes.SetColorMatrix(myColorMatrix)

                    g.DrawImage(MyImgSized, Rectangle.Round(R), 0, 0, MyImgSized.Width, MyImgSized.Height, GraphicsUnit.Pixel, myImageAttributes)
                    myImageAttributes.Dispose()
                    MyImgSized.Dispose()
                    MyImg.Dispose()
                End If

            End If

        End Sub

        ''' <summary>
        ''' Returns True when the row passes the filter; returns False when the attribute named by
        ''' FiltreVar is not in the table, or when FiltreOp is not one of the six handled operators.
        ''' </summary>
        Public Function IsFiltreOK(ByVal TaSELRAZO As Data.MyTable, ByVal NumeroLigne As Integer) As Boolean
            ' In VB string comparison Nothing equals "", so filter fields that were never set also
            ' pass.
            If FiltreVar = "" And FiltreValue = "" Then Return True
            Dim v As Parseur.MyVariables

            Dim Indice As Integer
            Dim Vreel
            Dim Vfiltre
            Dim Valeurs As String()
            ' The variable list supplies both the test for the attribute's existence and its
            ' column index into the row's text values.
            v = TaSELRAZO.VariablesAttributs()
            If v.VariableExiste(FiltreVar) Then
                Valeurs = TaSELRAZO.RecupLigneTexte(NumeroLigne)
                v.SetValues(Valeurs)
                Indice = v.IndiceVariable(FiltreVar)
                ' Vreel and Vfiltre are Object, so the comparisons below are late-bound and depend
                ' on the runtime types assigned here.
                Vreel = CStr(Valeurs(Indice))
                ' Modif 4.5.5
                Select Case v.Variable(FiltreVar).mType
                    ' Date attributes compare the filter value and the row value as strings.
                    Case Parseur.MyVariable.TypeDeVariable.Datetime
                        Vfiltre = FiltreValue
                    Case Else
                        If IsNumeric(FiltreValue) Then
                            ' The dot is replaced by a comma before CDbl, so a value written with
                            ' a dot is read as a decimal under a culture that uses the comma
                            ' separator; for example, "2.5" becomes 2.5.
                            Vfiltre = CDbl(Replace(FiltreValue, ".", ","))
                        Else
                            Vfiltre = FiltreValue
                        End If
                        ' The row value becomes numeric only when both sides are numeric; for
                        ' example, FiltreOp ">=", FiltreValue "10" and row value "12.5" compare
                        ' 12.5 >= 10, and the row passes.
                        If IsNumeric(Vreel) And IsNumeric(Vfiltre) Then
                            Vreel = CDbl(Replace(Vreel, ".", ","))
                        End If
                End Select
                Select Case FiltreOp
                    Case "=" ' égalité
                        If Vreel = Vfiltre Then Return True
                    Case ">=" 'Supérieur ou égal
                        If Vreel >= Vfiltre Then Return True
                    Case "<="
                        If Vreel <= Vfiltre Then Return True
                    Case ">"
                        If Vreel > Vfiltre Then Return True
                    Case "<"
                        If Vreel < Vfiltre Then Return True
                    Case "<>"
                        If Vreel <> Vfiltre Then Return True
                End Select
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns a new MyIcone with every public field copied; Point and Color are structures, so
        ''' the copy's offset and colour are independent of the source.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim R As New MyIcone
            R.Fichier = Fichier
            R.FiltreVar = FiltreVar
            R.FiltreOp = FiltreOp
            R.FiltreValue = FiltreValue


            R.Width = Width
            R.Height = Height
            R.ColorTransparent = ColorTransparent
            R.IsTransparent = IsTransparent
            R.Opacite = Opacite
            R.Relative = Relative

            R.IconeDest = IconeDest
            R.NomGroupe = NomGroupe
            Return R
        End Function


        ''' <summary>
        ''' Holds no resources; each drawing method releases what it creates.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose

        End Sub
    End Class

End Namespace
