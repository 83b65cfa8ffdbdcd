' Keeps the open Donnees windows and an active index that follows each added window and stays on
' the same window across removals. Reading an index that is not held creates a Donnees window as
' an MDI child of Champs.Maman, shows it, adds it and returns it, so callers always get a window.
Option Strict Off
Option Explicit On

Imports Selrazo.Config

Public Class DonCollec
	Inherits CollectionBase
	
    Private mIndex As Short = 0
	
	Public ReadOnly Property ActiveIndex() As Short
		Get
			ActiveIndex = mIndex
		End Get
	End Property
	
    Public Property SelectDonnees() As Donnees
		Get
			
			SelectDonnees = List.Item(mIndex)
			
		End Get
        Set(ByVal value As Donnees)

            mIndex = CShort(List.IndexOf(Value))

        End Set
	End Property
	
    Default Public ReadOnly Property Item(ByVal Index As Integer) As Donnees
		Get
			Try
				Item = List.Item(Index)
			Catch ex As Exception
				
				Dim mGr As Donnees
				
				mGr = New Donnees
                mGr.MdiParent = Champs.Maman
                mGr.Show()

				Add(mGr)
				' Add has just made this new window the active one.
				Item = mGr
				
			End Try
		End Get
	End Property
	
	Public Sub Add(ByVal mGr As Donnees)
		
		
		List.Add(mGr)
		mIndex = CShort(List.IndexOf(mGr))
		
	End Sub
	
	Public Sub Remove(ByVal Index As Integer)
		
        If Index > Count - 1 Or Index < 0 Then Exit Sub
		
		Try
			List.RemoveAt(Index)
			' Example: three windows with mIndex 2; removing 0 gives mIndex 1, the same window.
			If Index < mIndex Then mIndex = CShort(mIndex - 1)
			
			'Put cursor on next item
            If mIndex > List.Count - 1 Then
                mIndex = CShort(List.Count - 1)
            End If
			
		Catch
			LANGMESSAGES.GetAvertissement("Mother.9")
		End Try
		
	End Sub
	
End Class
