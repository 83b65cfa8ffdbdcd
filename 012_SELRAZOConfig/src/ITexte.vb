' Declares text drawn at x, y over an IBackground, from its macro text or a given string.
#Region "Imports"
Imports System.Drawing.Drawing2D
#End Region

Public Interface ITexte

    Property Background() As IBackground
    Property MacroTexte() As String

    Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
    Sub Draw(ByVal g As Graphics, ByVal Texte As String, ByVal x As Integer, ByVal y As Integer)
End Interface
