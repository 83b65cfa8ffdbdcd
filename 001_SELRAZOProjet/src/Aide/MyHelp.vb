' Holds one tool help entry: a name, a title, a description and two link texts, all starting
' empty.
Namespace Aide
Public Class MyHelp
    Public mNom As String
    Public mTitre As String
    Public mDescription As String
    Public mLienIN As String
    Public mLienOUT As String

    Public Sub New()
        mNom = "" : mTitre = "" : mDescription = "" : mLienIN = "" : mLienOUT = ""
    End Sub

End Class
End Namespace
