' Gives each distinct string a sequential index in insertion order, starting at 0; Add returns the
' existing index for a duplicate, and the two properties look up either direction.
Option Strict On
Option Explicit On

Public Class MyClasses
    Inherits System.Collections.DictionaryBase

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public ReadOnly Property Indice(ByVal Classe As String) As Integer
        Get
            If Dictionary.Contains(Classe) Then Return CInt(Dictionary.Item(Classe))
            ' A missing string also yields 0, the same value as the index of the first string
            ' added.
            Return 0
        End Get
    End Property

    Public ReadOnly Property Classe(ByVal Index As Integer) As String
        Get
            For Each DictionaryElement As System.Collections.DictionaryEntry In Me
                If CInt(DictionaryElement.Value) = Index Then
                    Return CStr(DictionaryElement.Key)
                End If
            Next

            Return Nothing
        End Get
    End Property

    Public Function Add(ByVal Classe As String) As Integer
        If Dictionary.Contains(Classe) Then
            Return Indice(Classe)
        Else
            ' The count before insertion becomes the index: a third string gets 2, which Count - 1
            ' then returns.
            Dictionary.Add(Classe, Dictionary.Count)
            Return Dictionary.Count - 1
        End If
    End Function
End Class
