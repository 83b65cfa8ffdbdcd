' Builds two shared caches, index for index: the name of each installed font family wrapped in
' single quotes, and a 150×24 preview bitmap of that name drawn in its own font. GetListe fills
' both caches on first use or when a rebuild is requested, then returns a fresh copy of the names.
' GetListeImages returns clones of the bitmaps and reads the cache that only GetListe creates, so
' GetListe must run first. Equals compares two fonts by name, ignoring case, and by size and
' style.
Imports System.Drawing.Text
Namespace Dessin
    Public Class MyFont
        Public Shared Liste As List(Of String)
        Public Shared ImageListeImages As List(Of Bitmap)

        Public Shared Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            Dim i As Integer
            ' A rebuild disposes the previous preview bitmaps before it replaces the list, so
            ' clones already handed out by GetListeImages are not affected.
            If Reinit = True Or Liste Is Nothing Then
                Liste = New List(Of String)
                If ImageListeImages IsNot Nothing Then
                    For Each old As Bitmap In ImageListeImages
                        old.Dispose()
                    Next
                End If
                ImageListeImages = New List(Of Bitmap)
                For i = 0 To FontFamily.Families.Length - 1
                    Dim s As String
                    s = "'" & FontFamily.Families(i).Name & "'"
                    Liste.Add(s)
                    Dim Fe As Font
                    ' Some families cannot be created in Regular style. The nested tries fall back
                    ' to Bold, then Italic, then Arial 8, so each family still gets a preview
                    ' image at the same index as its name.
                    Try
                        Fe = New Font(FontFamily.Families(i).Name, 8, FontStyle.Regular)
                    Catch ex As Exception
                        Try
                            Fe = New Font(FontFamily.Families(i).Name, 8, FontStyle.Bold)
                        Catch ex2 As Exception
                            Try
                                Fe = New Font(FontFamily.Families(i).Name, 8, FontStyle.Italic)
                            Catch ex3 As Exception
                                Fe = New Font("Arial", 8, FontStyle.Regular)
                            End Try
                        End Try
                    End Try
                    Dim sf As New StringFormat
                    sf.Alignment = StringAlignment.Center
                    sf.LineAlignment = StringAlignment.Center
                    Dim b As Bitmap
                    Dim g As Graphics

                    b = New Bitmap(150, 24)
                    g = Graphics.FromImage(b)
                    Dim stringbrush As Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)

                    ' The name is centred both ways in the 150×24 rectangle, so long names are
                    ' clipped at both ends rather than on one side.
                    g.DrawString(FontFamily.Families(i).Name, Fe, stringbrush, New RectangleF(0, 0, 150, 24), sf)
                    ImageListeImages.Add(b)
                    stringbrush.Dispose()
                    sf.Dispose()
                    g.Dispose()
                    Fe.Dispose()
                Next
            End If
            ' Callers get a new list, so adding to it or removing from it leaves the cached names
            ' intact.
            GetListe = New List(Of String)
            For i = 0 To Liste.Count - 1
                GetListe.Add(Liste(i))
            Next
        End Function
        Public Shared Function GetListeImages() As List(Of Bitmap)
            Dim i As Integer
            GetListeImages = New List(Of Bitmap)
            For i = 0 To ImageListeImages.Count - 1
                ' Each bitmap is cloned so a caller can dispose what it receives without breaking
                ' the cache or a later rebuild.
                GetListeImages.Add(ImageListeImages(i).Clone)
            Next
        End Function
        Public Shared Function Equals(ByVal F1 As Font, ByVal F2 As Font) As Boolean
            ' Names must match apart from case, and Size and Style must match exactly. The
            ' non-short-circuit And evaluates all three tests.
            If F1.Name.ToUpper = F2.Name.ToUpper And F1.Size = F2.Size And F1.Style = F2.Style Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
End Namespace
