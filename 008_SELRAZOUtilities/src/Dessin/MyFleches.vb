' Registry of arrow presets, created and loaded once on first use of Instance. It reads the
' "Fleches" file under the "Fleches/Fleche" path. GetListe can redraw a preview bitmap for each
' preset through MyFleche's two-point Draw.
Namespace Dessin
    Public Class MyFleches
        Inherits MyInstanceFactory
        Private Shared mInstance As MyFleches
        Public Shared Shadows ReadOnly Property Instance() As MyInstanceFactory
            Get
                ' The first access creates the registry and loads it; later accesses return that
                ' same object.
                If mInstance Is Nothing Then
                    mInstance = New MyFleches
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property
        Public Overrides Sub ReloadDependencies()
            ' Reloads the Texte and SchemaFleches registries through MyInstanceFactory.Instance.
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Texte).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.SchemaFleches).Load()
        End Sub
        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Fleche
            End Get
        End Property
        Public Overrides ReadOnly Property Root() As String
            Get
                Return "Fleches"
            End Get
        End Property
        Public Overrides ReadOnly Property Navigation() As String
            Get
                Return "Fleches/Fleche"
            End Get
        End Property
        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "Fleches"
            End Get
        End Property
        ''' <summary>
        ''' One 48x24 preview per arrow, drawn left to right across the middle; rebuilt only when Reinit is True.
        ''' </summary>
        Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            If Reinit Then
                ' When Reinit is False, Images keeps whatever was built before.
                Images = New List(Of Bitmap)
                For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                    Dim img As New Bitmap(48, 24)
                    Dim g As Graphics = Graphics.FromImage(img)
                    ' Draws from (4, 12) to (44, 12): a 40-pixel arrow pointing right along the
                    ' middle row, 4 pixels in from each edge.
                    kvp.Value.ToFleche.Draw(g, New PointF(4, 12), New PointF(44, 12))
                    g.Dispose()
                    Images.Add(img)
                Next
            End If
            Return ToStrings()
        End Function
    End Class
End Namespace
