' Provides the event data for one arrow at a given index, and the shared store of arrow schemes
' together with its preview images. The store is created and loaded on first access to Instance.
' Root, Navigation and Fichier give the names the base factory works with. GetListe can rebuild a
' bitmap for each stored scheme and then returns the entries as strings.
Imports Selrazo.Utilities.Dessin

Namespace Schemas
Public Class MySchemaFlecheEventArgs
    Inherits System.EventArgs

    ''' <summary>
    ''' Setters are protected, so once constructed only derived classes can change Index or Fleche.
    ''' </summary>
    Public Sub New(ByVal index As Integer, ByVal fleche As MyFleche)
        Me.Index = index
        Me.Fleche = fleche
    End Sub
    Protected Sub New()

    End Sub
    Property Fleche As MyFleche
        Get
            Return m_Fleche
        End Get
        Protected Set(ByVal value As MyFleche)
            m_Fleche = value
        End Set
    End Property
    Private m_Fleche As MyFleche

    Property Index As Integer
        Get
            Return m_Index
        End Get
        Protected Set(ByVal value As Integer)
            m_Index = value
        End Set
    End Property
    Private m_Index As Integer

End Class

Public Class MySchemaFleches
    Inherits MyInstanceFactory

    Private Shared mInstance As MySchemaFleches

    Public Shared ReadOnly Property Instance As MyInstanceFactory
        Get
            ' The first read creates the store and loads it. Later reads return the same instance
            ' without reloading.
            If mInstance Is Nothing Then
                mInstance = New MySchemaFleches
                mInstance.Load()
            End If

            Return mInstance
        End Get
    End Property

    Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
        Get
            Return MyInstanceFactory.TypeXMLObject.SchemaFleches
        End Get
    End Property
    Public Overrides ReadOnly Property Root() As String
        Get
            Return "Schemas"
        End Get
    End Property

    Public Overrides ReadOnly Property Navigation() As String
        Get
            Return "Schemas/SchemaFleche"
        End Get
    End Property


    Public Overrides ReadOnly Property Fichier() As String
        Get
            Return "SchemaFleches"
        End Get
    End Property

    ''' <summary>
    ''' One 80x24 preview per scheme: an arrow per item (six at most) stacked in the frame, with the
    ''' item count over them. Rebuilt only when Reinit is True.
    ''' </summary>
    Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        If Reinit Then
            Images = New List(Of Bitmap)
            Dim sf As New StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            Dim font As New Font("Arial", 8, FontStyle.Bold)
            For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                Dim ph As New Bitmap(80, 24)
                Dim g As Graphics = Graphics.FromImage(ph)
                Dim ow As MySchemaFleche = CType(kvp.Value, MySchemaFleche)
                ' At most six arrows are drawn. The 20-pixel band is split into n rows and each
                ' arrow sits at a row centre. For example, with n = 4 the rows are 5 pixels tall,
                ' giving y = 4.5, 9.5, 14.5 and 19.5.
                Dim n As Integer = Math.Min(ow.Count, 6)
                For i As Integer = 0 To n - 1
                    Dim y As Single = 2 + (i + 0.5F) * 20 / n
                    ow.Item(i).Draw(g, New PointF(3, y), New PointF(77, y))
                Next
                ' The frame and the count text are drawn after the arrows, so they appear on top.
                ' The label always shows the full count, even when fewer than all arrows are
                ' drawn.
                g.DrawRectangle(Pens.Gray, New Rectangle(1, 1, 78, 22))
                g.DrawString(ow.Count().ToString() & " items", font, Brushes.Navy, New RectangleF(1, 1, 78, 22), sf)
                g.Dispose()
                Images.Add(ph)
            Next
            sf.Dispose()
            font.Dispose()
        End If
        ' The strings are returned whether or not the images were rebuilt.
        Return ToStrings()
    End Function
End Class
End Namespace
