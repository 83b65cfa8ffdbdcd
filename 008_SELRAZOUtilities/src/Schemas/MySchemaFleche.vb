Imports Selrazo.Utilities.Dessin

Namespace Schemas
''' <summary>
''' Event data holding an arrow and its index. The setters are protected, so values are fixed at
''' construction except in derived classes.
''' </summary>
Public Class MySchemaFlecheEventArgs
    Inherits System.EventArgs

    Public Sub New(ByVal index As Integer, ByVal fleche As MyFleche)
        Me.Index = index
        Me.Fleche = fleche
    End Sub
    ''' <summary>
    ''' For derived classes only. It leaves Index at 0 and Fleche as Nothing.
    ''' </summary>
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

    ''' <summary>
    ''' The first access creates the registry and loads it. Later accesses return the same instance.
    ''' </summary>
    Public Shared ReadOnly Property Instance As MyInstanceFactory
        Get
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
            ' This path starts with Root, so it must change along with Root.
            Return "Schemas/SchemaFleche"
        End Get
    End Property


    Public Overrides ReadOnly Property Fichier() As String
        Get
            Return "SchemaFleches"
        End Get
    End Property

End Class
End Namespace
