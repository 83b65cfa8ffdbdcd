Namespace Interfaces
    Public Interface IJointurable
        Inherits IOutil
#Region "Proprietes"
        'Element utilisé dans le process Général pour définir la position de l'outil
        Property FichierSELRAZO() As String
        Property Variables() As Parseur.MyVariables
#End Region
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region

    End Interface
End Namespace
