Imports System.Drawing
Imports SELRAZO.Parseur.GeoProjections

Namespace Base.Divers
''' <summary>
''' Implementers must also provide the IQuadObject members.
''' </summary>
Public Interface IItemDiscretisable
    Inherits IQuadObject
    'les items discrétisés sont ceux de:  COUCHE MSH
    'car ils contiennent:
    '   les couleurs / puces / bordures / image / angles
    '  + bounds + graphicspath
    'mais aussi: les variables discrétisables
    'donc contiennent aussi: Vars(VARIABLE ASSOCIEE) + IsMissing (pour rester en dehors des intervalles)


    Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean)


End Interface
End Namespace
