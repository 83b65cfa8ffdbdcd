' Contract for a form exposing ImageString, Texte and a read-only TypeDeFenetre value.
Imports System
Imports System.ComponentModel

Public Interface IMyForm

    Property ImageString As String
    Property Texte As String
    ReadOnly Property TypeFenetre() As [ToolStrip].TypeDeFenetre

End Interface
