' Tracks temporary XML files, each UndoFile taking a free name in the configured TEMP folder when
' constructed. UndoFiles keeps them in a list and deletes the file on disk when an entry is
' removed.
Imports Selrazo.Config.Déclarations

Namespace Base
Public Class UndoFile
	Dim mPath As String

	Public Sub New()
		mPath = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "TEMP_Carte", "xml")
	End Sub

	ReadOnly Property Path() As String
		Get
			Return mPath
		End Get
	End Property


End Class
Public Class UndoFiles
	Inherits CollectionBase

	Public Sub New()
	End Sub

	Default Public Property Item(ByVal Index As Integer) As UndoFile
		Get
			Try
				Return CType(List.Item(Index - 1), UndoFile)
			Catch ex As Exception
			End Try
			Return Nothing
		End Get
		Set(ByVal Value As UndoFile)
			List.Item(Index) = Value
		End Set
	End Property

	Public Sub Add(ByVal UF As UndoFile)
		List.Add(UF)
	End Sub

	Public Sub Remove(ByVal Index As Integer)
		If Index > Count - 1 Or Index < 0 Then Exit Sub
		Try
			' A failed delete is ignored, so the entry is still dropped from the list.
			System.IO.File.Delete(CType(List.Item(Index), UndoFile).Path)
		Catch ex As Exception
		End Try
		List.RemoveAt(Index)
	End Sub
End Class
End Namespace
