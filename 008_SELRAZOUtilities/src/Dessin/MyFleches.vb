Namespace Dessin
    Public Class MyFleches
        Inherits MyInstanceFactory
        Private Shared mInstance As MyFleches
        ''' <summary>
        ''' Built and loaded on first access, then shared by every later call.
        ''' </summary>
        Public Shared Shadows ReadOnly Property Instance() As MyInstanceFactory
            Get
                If mInstance Is Nothing Then
                    mInstance = New MyFleches
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property
        ''' <summary>
        ''' Reloads the Texte and SchemaFleches catalogues, in that order.
        ''' </summary>
        Public Overrides Sub ReloadDependencies()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Texte).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.SchemaFleches).Load()
        End Sub
        ''' <summary>
        ''' Same type that MyFleche reports, which pairs this catalogue with its entries.
        ''' </summary>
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
        ''' <summary>
        ''' Entries are read from Fleche elements under the Fleches root.
        ''' </summary>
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
    End Class
End Namespace
