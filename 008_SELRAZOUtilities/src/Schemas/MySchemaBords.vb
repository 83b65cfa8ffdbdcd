Imports System.Xml.XPath
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Namespace Schemas
Public Class MySchemaBords
    Inherits MyInstanceFactory

    Private Shared mInstance As MySchemaBords
    ''' <summary>
    ''' Created and loaded on first access, which may read or create Config\SchemaBords.xml.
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
            ' Must start from Root, or entries written by save would not be found when the file is
            ' reopened.
            Return "Schemas/SchemaBord"
        End Get
    End Property

    Public Overrides ReadOnly Property Fichier() As String
        Get
            Return "SchemaBords"
        End Get
    End Property

End Class
End Namespace
