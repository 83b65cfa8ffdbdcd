' Keeps the map's titles as a list in which Add gives every item a unique layer name "TITRE n",
' and presents the list as a layer with one "Propriétés" option. Because Add always assigns the
' name, loading from XML and cloning both renumber items in order. Removal goes through
' Remove(Calque), which also drops the name from oC's DockManager when oC is set. SetXML,
' SetXMLStyle and SetStyle pair items by position, while Item, TitreExists and Remove(Calque)
' match by name.
Imports System.Windows.Forms
Imports System.Xml
Imports System.Text
Imports System.Xml.XPath
Imports System.Collections.Generic
Namespace Couches.Titres
	Public Class MyTitre2s
		Inherits List(Of Couches.Titres.MyTitre2)
		Implements Base.Divers.ICalque, ICloneable

		Public oC As Base.Divers.ICarte

		Sub New()
		End Sub


		Public Sub SetXML(It As XPathNodeIterator)
			' This is the shadowing Clear, so every existing item is also removed from the
			' DockManager.
			Clear()
			Dim It2 As XPathNodeIterator = It.Current.Select("Titre")
			While It2.MoveNext
				Dim Lig As New MyTitre2
				' Add then assigns a new name, whatever SetXML read.
				Lig.SetXML(It2)
				Add(Lig)
			End While
		End Sub

		Public Sub SetXMLStyle(It As XPathNodeIterator)
			Dim It2 As XPathNodeIterator = It.Current.Select("Titre")
			' The i-th "Titre" node styles the i-th item; surplus nodes are ignored, and items
			' past the last node keep their style.
			For i As Integer = 0 To Count - 1
				If It2.MoveNext Then
					Dim l As Titres.MyTitre2 = Item(i)
					l.SetXMLStyle(It2)
				End If
			Next
		End Sub

		Public Function GetXML(IsHeader As Boolean, niveau As Integer) As String
			''Sauvegarde de la couche Titres
			Dim Str As String = ""
			Dim Tab As String = ""
			Dim Tab2 As String = ""
			' niveau 1 indents the "<Titres>" tags by one tab, and each title is written at niveau
			' 2.
			For i As Integer = 1 To niveau
				Tab = Tab & vbTab
			Next
			Tab2 = Tab & vbTab
			If IsHeader Then Str = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
			Str = Str & Tab & "<Titres>" & vbCrLf

			For Each Titre As Titres.MyTitre2 In Me
				Str = Str & Titre.GetXML(False, niveau + 1)
			Next

			Str = Str & Tab & "</Titres>" & vbCrLf

			Return Str
		End Function

		''' <summary>
		''' The getter returns Nothing when no item has that name; the setter replaces every item
		''' carrying the name.
		''' </summary>
		Public Overloads Property Item(Calque As String) As Titres.MyTitre2
			Get
				For i As Integer = 0 To Count - 1
					If Item(i).Calque = Calque Then
						Return Item(i)
					End If
				Next
			End Get
			Set(value As Titres.MyTitre2)
				For i As Integer = 0 To Count - 1
					If Item(i).Calque = Calque Then
						Item(i) = value
					End If
				Next
			End Set
		End Property

		Public Shadows Sub Add(Lig As Couches.Titres.MyTitre2)
			' Any name already set on Lig is overwritten.
			Lig.Calque = GetFreeCalque()
			MyBase.Add(Lig)
		End Sub

		Public Function GetFreeCalque() As String
			' Takes the lowest free number: with "TITRE 1" and "TITRE 3" present, the result is
			' "TITRE 2".
			Dim n As Integer = 1
			While TitreExists("TITRE " + n.ToString)
				n = n + 1
			End While
			Return "TITRE " + n.ToString
		End Function

		Public Function TitreExists(Calque As String) As Boolean
			For i As Integer = 0 To Count - 1
				If Item(i).Calque = Calque Then Return True
			Next
			Return False
		End Function

		Public Shadows Sub Clear()
			' Walks backwards so that removing an item doesn't shift the indexes still to visit.
			For i As Integer = Count - 1 To 0 Step -1
				Remove(i)
			Next
		End Sub

		Public Shadows Sub Remove(Calque As String)
			If oC IsNot Nothing Then
				oC.DockManager.Remove(Calque)
			End If
			Dim Tit As Couches.Titres.MyTitre2 = Item(Calque)
			If Tit IsNot Nothing Then
				Dim index As Integer
				index = IndexOf(Tit)
				RemoveAt(index)
			End If
		End Sub

		''' <summary>
		''' Finds the item by position and removes it by name, so the DockManager is updated as
		''' well.
		''' </summary>
		Public Shadows Sub Remove(index As Integer)
			Dim Tit As Couches.Titres.MyTitre2 = Item(index)
			Dim Calque As String = Tit.Calque
			Remove(Calque)
		End Sub

		Public Sub SetParentCarte(Cs As Base.Divers.ICarte)
			oC = Cs
			For Each Il As Couches.Titres.MyTitre2 In Me
				Il.oC = Cs
			Next
		End Sub

		''' <summary>
		''' Returns False when no title contains the point; GetTitre returns Nothing in that case.
		''' </summary>
		Public Function IsOnTitre(x As Integer, y As Integer) As Boolean
			For Each T As MyTitre2 In Me
				If T.IsOnTitre(x, y) Then Return True
			Next
		End Function

		Public Function GetTitre(x As Integer, y As Integer) As MyTitre2
			For Each T As MyTitre2 In Me
				If T.IsOnTitre(x, y) Then Return T
			Next
		End Function

		Public Function SetStyle(Cl As Couches.Titres.MyTitre2s)
			If Cl.Count > 0 Then
				For i As Integer = 0 To Me.Count - 1
					Dim myLi As Couches.Titres.MyTitre2 = Item(i)
					Dim clLi As Couches.Titres.MyTitre2
					' Items beyond Cl's count take the style of Cl's first item; an empty Cl
					' changes nothing.
					If i < Cl.Count Then clLi = Cl.Item(i) Else clLi = Cl.Item(0)
					myLi.SetStyle(clLi)
				Next
			End If
		End Function

		Public Function Clone() As Object Implements System.ICloneable.Clone
			Dim tmp As New Couches.Titres.MyTitre2s
			tmp.oC = Me.oC
			For Each T As MyTitre2 In Me
				' Add gives each copy a fresh name, numbered in list order from "TITRE 1".
				tmp.Add(T.Clone)
			Next
			Return tmp
		End Function

#Region "CalqueIcalque"

		''' <summary>
		''' Retourne le nombre d'options
		''' </summary>
		Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
			Return 1
		End Function

		''' <summary>
		''' Retourne la phrase d'accroche
		''' </summary>
		''' <param name="Index">L'index de l'option</param>
		Public Function CalqueOptionName(Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
			Select Case Index
				Case 0
					Return "Propriétés"
			End Select
		End Function

		''' <summary>
		''' Applique l'option
		''' </summary>
		''' <param name="Index">L'index de l'option</param>
		Public Sub CalqueSetOption(Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
			Select Case Index
				Case 0
					If oC IsNot Nothing Then
						oC.Picture.Titres()
					End If
			End Select
		End Sub

		''' <summary>
		''' Retourne l'image de l'option Index
		''' </summary>
		''' <param name="Index">L'index de l'option</param>
		''' <param name="W">Largeur de l'image</param>
		''' <param name="H">Hauteur de l'image</param>
		Public Function CalqueOptionVignette(Index As Integer, W As Int16, H As Int16) As System.Drawing.Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
			Dim Bmp As New Bitmap(W, H)
			Dim Graph As Graphics = Graphics.FromImage(Bmp)
			Graph.Clear(Color.Transparent)
			Select Case Index
				Case 0

			End Select
			Graph.Dispose()
			Return Bmp
		End Function

		''' <summary>
		''' Retourne la hauteur du calque
		''' </summary>
		Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
			' With one option this is 36 + 16 = 52.
			Return 36 + 16 * CalqueNbOption
		End Function

		''' <summary>
		''' Retourne la hauteur d'une option
		''' </summary>
		Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
			Return 16
		End Function

		''' <summary>
		''' Retourne l'index de l'option en fonction de la position horizontale
		''' </summary>
		Public Function CalqueIndexFromX(x As Int16) As Int16 Implements Base.Divers.ICalque.CalqueIndexFromX
			' Subtracts the 36 offset and divides by the 16-pixel option size; Int rounds down, so
			' x 60 gives 1, x 40 gives 0 and x 20 gives -1.
			Return Int((x - 36) / 16)
		End Function

#End Region


	End Class
End Namespace
