Imports System.Drawing
Namespace Interfaces
    Public Interface ISizable
        'Proprietes utiles dans l'Editeur
        Property TailleObjet() As Size
    End Interface
End Namespace
