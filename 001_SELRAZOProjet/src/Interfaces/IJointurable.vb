Namespace Interfaces
    Public Interface IJointurable
#Region "Proprietes"
        'Element utilisé dans le process Général pour définir la position de l'outil
        Property FichierSELRAZO() As String
#End Region
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region

    End Interface
End Namespace
