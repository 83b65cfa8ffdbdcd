' Declares a bitmap layer: background, name, label, Int32 opacity, several visibility flags, a
' thumbnail, an oB object, and a PropertyChanged event that carries a RedrawChanged flag.
Imports Selrazo.Utilities.Dessin
Imports System
Namespace Tableaux
Public Interface IBmpCalque
    Property Back() As MyBackground
    Property Nom() As String
    Property Label() As String
    Property Opacite() As Int32
    Property IsVisible() As Boolean
    Property IsExpended() As Boolean
    Property Handled() As Boolean
    Property Visible() As Boolean
    Property RedrawChanged() As Boolean
    Property oB() As Object
    Property Thumb() As Bitmap
    Function SetProprietes() As Boolean
    Event PropertyChanged(ByVal RedrawChanged As Boolean)
End Interface

End Namespace
