' Keeps one shared, lazily created collection of text styles that is loaded on first access
' through Instance. Its overridden properties give the base factory the "Textes" root, navigation
' path and file name, and GetListe draws a small preview bitmap for each entry.
Namespace Dessin
  Partial Public Class MyTextes
    Inherits MyInstanceFactory

#Region "Constructeurs"
    Public Sub New()
      MyBase.New()
    End Sub
#End Region

#Region "Variables Privées"
    ''' <summary>
    ''' Shared by every caller of Instance and set only once, when it is first needed.
    ''' </summary>
    Private Shared mInstance As MyTextes
#End Region

#Region "Propietés Partagées"
    Public Shared ReadOnly Property Instance() As MyInstanceFactory
      Get
        If mInstance Is Nothing Then
          mInstance = New MyTextes
          ' Load runs once, right after construction and before the first return.
          mInstance.Load()
        End If
        Return mInstance
      End Get
    End Property
#End Region

#Region "Propriétés Surchargées"
    Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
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
        Return "Textes/Texte"
      End Get
    End Property
    Public Overrides ReadOnly Property Fichier() As String
      Get
        Return "Textes"
      End Get
    End Property
#End Region

    ''' <summary>
    ''' One 48x24 preview per text style, "Abc" drawn at the centre; rebuilt only when Reinit is True.
    ''' </summary>
    Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
      ' When Reinit is False, Images keeps the previews from the last rebuild.
      If Reinit Then
        Images = New List(Of Bitmap)
        For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
          Dim img As New Bitmap(48, 24)
          Dim g As Graphics = Graphics.FromImage(img)
          ' Each value must be a MyTexte, or the CType cast throws InvalidCastException.
          CType(kvp.Value, MyTexte).Draw(g, "Abc", 24, 12)
          ' Only the Graphics is released each pass; the bitmap stays in Images.
          g.Dispose()
          Images.Add(img)
        Next
      End If
      ' The names come from ToStrings whether or not the previews were rebuilt.
      Return ToStrings()
    End Function

  End Class
End Namespace
