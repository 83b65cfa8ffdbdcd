' Singleton catalogue of border schemes stored in Config/SchemaBords.xml, with a Schemas root and
' one SchemaBord element per scheme. The first read of Instance builds it and runs the inherited
' Load, which ends by calling GetListe(True) to draw the previews kept in Images.
Imports System.Xml.XPath
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Namespace Schemas
Public Class MySchemaBords
    Inherits MyInstanceFactory

    Private Shared mInstance As MySchemaBords
    ''' <summary>
    ''' Typed as the base class, so callers cast the result to reach members of MySchemaBords.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As MyInstanceFactory
        Get
            If mInstance Is Nothing Then
                mInstance = New MySchemaBords
                mInstance.Load()
            End If
            Return mInstance
        End Get
    End Property
    Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.SchemaBords
        End Get
    End Property
    Public Overrides ReadOnly Property Root() As String
        Get
            Return "Schemas"
        End Get
    End Property
    Public Overrides ReadOnly Property Navigation() As String
        Get
            Return "Schemas/SchemaBord"
        End Get
    End Property

    Public Overrides ReadOnly Property Fichier() As String
        Get
            Return "SchemaBords"
        End Get
    End Property

    ''' <summary>
    ''' One 80x24 preview per scheme: a line per border (six at most) stacked in the frame, with the
    ''' item count over them, as the colour schemes show theirs. Rebuilt only when Reinit is True.
    ''' </summary>
    Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Then
            Images = New List(Of Drawing.Bitmap)
            Dim sf As New Drawing.StringFormat
            sf.LineAlignment = Drawing.StringAlignment.Center
            sf.Alignment = Drawing.StringAlignment.Center
            Dim font As New Drawing.Font("Arial", 8, Drawing.FontStyle.Bold)
            For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                Dim ph As New Drawing.Bitmap(80, 24)
                Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(ph)
                Dim ow As MySchemaBord = CType(kvp.Value, MySchemaBord)
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' At most six borders are drawn; a scheme with no borders gets only the frame and
                ' the count.
                Dim n As Integer = Math.Min(ow.Count, 6)
                For i As Integer = 0 To n - 1
                    ' Lines are centred in equal bands of a 20-pixel height starting at y=2; for
                    ' n=3, y is about 5.33, 12 and 18.67.
                    Dim y As Single = 2 + (i + 0.5F) * 20 / n
                    ow.Item(i).DrawLine(g, 3, y, 77, y)
                Next
                g.DrawRectangle(Drawing.Pens.Gray, New Drawing.Rectangle(1, 1, 78, 22))
                ' The count is drawn last so it sits over the lines, centred in the frame by sf.
                g.DrawString(ow.Count().ToString() & " items", font, Drawing.Brushes.Navy, New Drawing.RectangleF(1, 1, 78, 22), sf)
                ' Only the Graphics is released; the bitmap stays owned by Images.
                g.Dispose()
                Images.Add(ph)
            Next
            sf.Dispose()
            font.Dispose()
        End If
        ' Returns the upper-cased keys whether or not the previews were rebuilt.
        Return ToStrings()
    End Function
End Class
End Namespace
