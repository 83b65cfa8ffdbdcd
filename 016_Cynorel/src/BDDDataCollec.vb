' Holds DatabaseDonnees items in order, with an active position that Add moves to each new item.
' Remove keeps that position on the same item when an earlier one goes, and pulls it back when it
' falls past the end. The indexer never creates items.
Option Strict Off
Option Explicit On

Imports Selrazo.Config

Public Class BDDDataCollec
    Inherits CollectionBase
	
    Private mIndex As Short = 0
	
	Public ReadOnly Property ActiveIndex() As Short
		Get
			ActiveIndex = mIndex
		End Get
	End Property
	
	Public Property SelectBDD() As DatabaseDonnees
		Get
			
			SelectBDD = List.Item(mIndex)
			
		End Get
		Set(ByVal Value As DatabaseDonnees)
			
			mIndex = CShort(List.IndexOf(Value))
			
		End Set
	End Property
	
	Default Public ReadOnly Property Item(ByVal Index As Integer) As DatabaseDonnees
		Get
			Try
				' The exception is swallowed, so an out-of-range index returns Nothing.
				Item = List.Item(Index)
			Catch ex As Exception
			End Try
		End Get
	End Property
	
	Public Sub Add(ByVal mGr As DatabaseDonnees)
		
		
		List.Add(mGr)
		mIndex = CShort(List.IndexOf(mGr))
		
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		
		If Index > Count - 1 Or Index < 0 Then Exit Sub
		
		Try
			List.RemoveAt(Index)
			' Example: three items with mIndex 2; removing index 0 sets mIndex to 1, the same
			' item.
			If Index < mIndex Then mIndex = CShort(mIndex - 1)
			
			'Put cursor on next item
			If mIndex > List.Count - 1 Then
				mIndex = CShort(List.Count - 1)
			End If
			
		Catch
			LANGMESSAGES.GetAvertissement("Mother.9")
		End Try
		
	End Sub
	
    Public Sub CacheFenetres(ByVal Except As Selrazo.Windows.Forms.IMyForm)
    End Sub
	
	Public Sub AfficheFenetres()
	End Sub
End Class
