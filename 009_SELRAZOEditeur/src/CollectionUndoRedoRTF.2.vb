' Keeps a history of strings capped at 30, dropping the oldest on overflow; a read at a bad index
' returns Nothing instead of throwing.
Option Strict On

Imports System.Collections


Public Class CollectionUndoRedoRTF
    Inherits CollectionBase


    Default Public ReadOnly Property Item(ByVal Index As Integer) As String
        Get
            Try
                Return CType(List.Item(Index), String)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
    End Property


    Public Sub Add(ByVal mStr As String)
        List.Add(mStr)
        ' After a 31st add, index 0 is removed, so 30 entries remain.
        If List.Count > 30 Then
            Remove(0)
        End If
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        ' An out-of-range index is ignored silently.
        If (Index > Count - 1 Or Index < 0) Then
            Exit Sub
        End If
        Try
            List.RemoveAt(Index)
        Catch
            MsgBox("Element déjà supprimé")
        End Try
    End Sub

End Class
