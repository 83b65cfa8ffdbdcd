' Manages temporary undo/redo files. Each MyUndoFile reserves a free path in the configured TEMP
' folder when created, and MyUndoFiles keeps these entries in order and deletes an entry's file
' when it is removed.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions

Public Class MyUndoFile
    Private mPath As String

    Public Sub New()
        mPath = GetFreeFile(Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "TEMP_", "MMGundoredo")

    End Sub
    Public ReadOnly Property Path() As String
        Get
            Return mPath
        End Get
    End Property


End Class

Public Class MyUndoFiles
    Inherits System.Collections.CollectionBase

    Default Public Property Item(ByVal Index As Integer) As MyUndoFile
        Get
            Try
                ' The getter is 1-based, so Item(1) is the first entry, and it returns Nothing
                ' when out of range; the setter and Remove take 0-based indexes.
                Return List.Item(Index - 1)
            Catch ex As Exception

            End Try

            Return Nothing

        End Get
        Set(ByVal value As MyUndoFile)
            List(Index) = value
        End Set
    End Property

    Public Sub Add(ByVal UF As MyUndoFile)
        List.Add(UF)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then
        Else
            Try
                ' A failed delete is ignored, and the entry is removed anyway.
                IO.File.Delete(CType(List.Item(Index), MyUndoFile).Path)
            Catch ex As Exception

            End Try

            List.RemoveAt(Index)

        End If
    End Sub
End Class
