' Renders each variable of a collection as a 256×16 list-row bitmap and returns the variable names
' in the same order, so image i and name i describe the same variable. Each row has a gray 1-pixel
' border, a 16×16 symbol at the left, and Arial 8 text from x = 16 to the right edge.
Imports Selrazo.Utilities.Symboles
Namespace Dessin
    Public Class MyListeVariables

        Public Shared Function GetListeImages(ByVal Vs As Selrazo.Parseur.MyVariables) As List(Of Bitmap)
            GetListeImages = New List(Of Bitmap)

            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            Dim i As Integer
            For i = 0 To Vs.Count - 1
                Dim Var As Selrazo.Parseur.MyVariable
                Var = Vs.Item(i)
                Dim b As Bitmap
                Dim g As Graphics

                b = New Bitmap(256, 16)
                g = Graphics.FromImage(b)
                Using p As New Pen(Color.Gray)
                    ' The rectangle is 255×15 because DrawRectangle paints one pixel beyond its
                    ' width and height, which keeps the right and bottom lines inside the 256×16
                    ' bitmap.
                    g.DrawRectangle(p, New Rectangle(0, 0, 255, 15))
                End Using
                Dim Symbole As MySymbole
                ' The symbol depends only on whether the variable's type is numeric. Every other
                ' type gets the character symbol.
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                    Symbole = MySymbole.Open("Numerique", True)
                Else
                    Symbole = MySymbole.Open("Caractere", True)
                End If
                Symbole.Draw(g, New RectangleF(0, 0, 16, 16), Drawing2D.SmoothingMode.AntiAlias)

                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                Dim Fe As Font

                Fe = New Font("Arial", 8, FontStyle.Regular)
                Dim str As String

                ' An unlabelled variable shows its database string. A labelled one shows the
                ' label, a comma, then its type string.
                If Var.Label = "" Then
                    str = Var.ToDatabaseString
                Else
                    str = Var.Label & ", " & Var.ToTypeDatabaseString
                End If
                g.DrawString(str, Fe, Brushes.Black, New RectangleF(16, 0, 256 - 16, 16), sf)
                Fe.Dispose()
                g.Dispose()

                GetListeImages.Add(b)

            Next
        End Function
        Public Shared Function GetListe(ByVal Vs As Selrazo.Parseur.MyVariables) As List(Of String)
            Dim i As Integer

            GetListe = New List(Of String)
            For i = 0 To Vs.Count - 1
                GetListe.Add(Vs.Item(i).Nom)
            Next
        End Function
    End Class
End Namespace
