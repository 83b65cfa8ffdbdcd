' Wraps a symbol name in Nom, as the value that MySymboleUITypeEditor edits and MySymboleConverter
' turns into text.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Windows.Forms
Imports System.Windows.Forms.Design
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports Selrazo.Windows.Forms.MyControl
Imports Selrazo.Config.Symboles


Namespace TypeConverters
Public Class MySymboleChoice
    Public Nom As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal Nom As String)
        Me.Nom = Nom
    End Sub
End Class
End Namespace
