Imports System.Collections

Namespace Interfaces
    Public Interface IDiscretisable
        Inherits IOutil
#Region "Proprietes"
        'Element utilisé dans le process Général pour définir la position de l'outil
        Property TP() As Carte.Fonctions.TypeDeParent
        Property NomCouche() As String
        Property FichierMSH() As String
        Property Identifiant() As String
        Property TableauCarteItems() As ArrayList
        Property Variables() As Parseur.MyVariables
#End Region
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region
    End Interface
End Namespace
