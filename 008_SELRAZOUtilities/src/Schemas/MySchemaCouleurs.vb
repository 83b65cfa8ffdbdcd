' Shared registry of MySchemaCouleur colour schemes, created and loaded on first access and stored
' in the SchemaCouleurs file under Schemas/Schema. GetListe returns the scheme names and can also
' rebuild one 80×24 preview bitmap per scheme in Images.
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin



Namespace Schemas

    Public Class MySchemaCouleurs
        Inherits MyInstanceFactory

        Shared mInstance As MySchemaCouleurs

        ''' <summary>
        ''' The first access creates the instance and calls Load, and later accesses return that
        ''' same object.
        ''' </summary>
        Shared ReadOnly Property Instance() As MyInstanceFactory
            Get
                If mInstance Is Nothing Then
                    mInstance = New MySchemaCouleurs
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property

        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.SchemaCouleurs
            End Get
        End Property

        Public Overrides ReadOnly Property Root() As String
            Get
                Return "Schemas"
            End Get
        End Property

        Public Overrides ReadOnly Property Navigation() As String
            Get
                Return "Schemas/Schema"
            End Get
        End Property

        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "SchemaCouleurs"
            End Get
        End Property

        ''' <summary>
        ''' Without Reinit the existing Images are kept and only the names are returned. With Reinit
        ''' a new bitmap is built for each scheme, in enumeration order, so Images lines up with the
        ''' entries the loop visits.
        ''' </summary>
        Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            With Me
                If Reinit Then
                    Images = New List(Of Drawing.Bitmap)
                    Dim sf As New Drawing.StringFormat
                    sf.LineAlignment = Drawing.StringAlignment.Center
                    sf.Alignment = Drawing.StringAlignment.Center
                    Dim font As New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)
                    Dim ph As Drawing.Bitmap
                    Dim g As Drawing.Graphics
                    Dim ow As MySchemaCouleur
                    For Each ke In Me
                        ph = New Drawing.Bitmap(80, 24)
                        g = Drawing.Graphics.FromImage(ph)
                        ow = CType(ke.Value, MySchemaCouleur)
                        Dim po As Integer = 1
                        ' Up to 78 items are drawn as side-by-side stripes across the 78-pixel
                        ' inner width, starting at x=1. An empty scheme draws no stripes, and
                        ' Math.Max avoids dividing by zero.
                        If ow.Count <= 78 Then
                            ' The width is rounded up, so stripes can overrun. For 5 items each
                            ' stripe is Ceiling(78/5)=16 pixels, and the last one ends at x=81,
                            ' beyond the 80-pixel bitmap, where it is clipped.
                            Dim larg As Integer = CInt(Math.Ceiling(78 / Math.Max(ow.Count, 1)))
                            For i As Integer = 0 To ow.Count - 1
                                ow.Item(i).Interieur.DrawRectangle(g, New Rectangle(po, 1, larg, 22))
                                po += larg
                            Next
                        Else
                            ' Above 78 items a stripe would be under one pixel wide, so only the
                            ' first item's fill is shown.
                            ow.Item(0).Interieur.DrawRectangle(g, New Rectangle(1, 1, 78, 22))
                        End If
                        ' The frame is drawn after the fills so it stays visible over them. The
                        ' centred "N items" label is drawn last.
                        g.DrawRectangle(Drawing.Pens.Gray, New Rectangle(1, 1, 78, 22))
                        Dim llib As String = ow.Count().ToString() & " items"
                        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                        g.DrawString(llib, font, Drawing.Brushes.Navy, New Drawing.RectangleF(1, 1, 78, 22), sf)

                        ' Each Graphics is disposed once its bitmap is finished, while the bitmap
                        ' itself is kept in Images.
                        g.Dispose()
                        Images.Add(ph)

                    Next
                    sf.Dispose()
                    font.Dispose()
                End If

                Return ToStrings()
            End With
        End Function

    End Class

End Namespace
