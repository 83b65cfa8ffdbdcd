Namespace Dessin
  Partial Public Class MyTextes
    Inherits Formats.MyInstanceFactory

#Region "Constructeurs"
    Public Sub New()
      MyBase.New()
    End Sub
#End Region

#Region "Variables Privées"
    Private Shared mInstance As MyTextes
#End Region

#Region "Propietés Partagées"
    ''' <summary>
    ''' The single shared instance is built and loaded on first access; later calls return that same
    ''' object without loading again.
    ''' </summary>
    Public Shared ReadOnly Property Instance() As Formats.MyInstanceFactory
      Get
        If mInstance Is Nothing Then
          mInstance = New MyTextes
          mInstance.Load()
        End If
        Return mInstance
      End Get
    End Property
#End Region

#Region "Propriétés Surchargées"
    Public Overrides ReadOnly Property TypeObject() As Formats.MyInstanceFactory.TypeXMLObject
      Get
        Return TypeXMLObject.Texte
      End Get
    End Property
    Public Overrides ReadOnly Property Root() As String
      Get
        Return "Textes"
      End Get
    End Property
    Public Overrides ReadOnly Property Navigation() As String
      Get
        ' This is the Root element followed by its Texte children.
        Return "Textes/Texte"
      End Get
    End Property
    Public Overrides ReadOnly Property Fichier() As String
      Get
        Return "Textes"
      End Get
    End Property
#End Region

  End Class
End Namespace
