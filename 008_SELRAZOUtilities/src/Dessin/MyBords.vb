Imports Selrazo.Parseur
Imports Selrazo.Config
Imports System.Xml.XPath
Namespace Dessin
    Public Class MyBords
        Inherits MyInstanceFactory

#Region "Properties"

        ''' <summary>
        ''' One border catalogue is shared by the whole application.
        ''' </summary>
        Private Shared mInstance As MyBords

#End Region

        ''' <summary>
        ''' Created and loaded on first access only. Later reads return the same instance without
        ''' reloading it.
        ''' </summary>
        Public Shared Shadows ReadOnly Property Instance As MyInstanceFactory
            Get
                If mInstance Is Nothing Then
                    mInstance = New MyBords
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property


        ''' <summary>
        ''' Reloads each of the six catalogues listed, in this order.
        ''' </summary>
        Public Overrides Sub ReloadDependencies()
            MyInstanceFactory.Instance(TypeXMLObject.Background).Load()
            MyInstanceFactory.Instance(TypeXMLObject.Puce).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaCouleurs).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaPuces).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaBords).Load()
            MyInstanceFactory.Instance(TypeXMLObject.Texte).Load()
        End Sub


        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return TypeXMLObject.Bords
            End Get
        End Property

        Public Overrides ReadOnly Property Root As String
            Get
                Return "Bords"
            End Get
        End Property

        Public Overrides ReadOnly Property Navigation As String
            Get
                ' XPath to the entries: each Bord element under the Bords root.
                Return "Bords/Bord"
            End Get
        End Property


        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "Bords"
            End Get
        End Property
    End Class
End Namespace
