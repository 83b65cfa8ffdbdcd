' Holds one MyOpenStreetMap tile source for each value of MyOpenStreetMap.TileTypeEnum, created by
' the constructor in enum order, and routes lookups, activation, redraws and XML load and save to
' them by tile type. Lookups are linear searches on mTileType. SetXML and SetXMLStyle read one
' child element per tile type, named after the enum value, and GetXML writes all entries inside an
' OpenRasters element.
Imports System.Text
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config

Namespace Couches.Rasters
    Public Class MyOpenRaster
        Implements ICloneable

        Public mListe As New List(Of MyOpenStreetMap)

        ''' <summary>
        ''' Enum values are read as Integers and converted back, giving one entry per value in
        ''' declaration order; Clone and GetIndice rely on that one-per-type layout.
        ''' </summary>
        Sub New()
            Dim Val As Integer
            For Each Val In [Enum].GetValues(GetType(MyOpenStreetMap.TileTypeEnum))
                mListe.Add(New MyOpenStreetMap(CType(Val, MyOpenStreetMap.TileTypeEnum)))
            Next
        End Sub

        ''' <summary>
        ''' Marks the matching entry active and every other entry inactive, and returns the match
        ''' through the function name; it returns Nothing when no entry has that type.
        ''' </summary>
        Public Function ActiveUnique(ByVal T As MyOpenStreetMap.TileTypeEnum) As MyOpenStreetMap
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mTileType = T Then
                    mListe(i).mIsActive = True
                    ActiveUnique = mListe(i)
                Else
                    mListe(i).mIsActive = False
                End If
            Next
        End Function

        ''' <summary>
        ''' Returns 0 when the type is absent, which is the same value as the first entry's
        ''' position.
        ''' </summary>
        Public Function GetIndice(ByVal T As MyOpenStreetMap.TileTypeEnum) As Integer
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mTileType = T Then
                    Return i
                End If
            Next
            Return 0
        End Function

        Public Function GetRaster(ByVal T As MyOpenStreetMap.TileTypeEnum) As MyOpenStreetMap
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mTileType = T Then
                    Return mListe(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the first active entry in list order; after ActiveUnique this is the entry it
        ''' selected.
        ''' </summary>
        Public Function GetFirstActiveRaster() As MyOpenStreetMap
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mIsActive = True Then
                    Return mListe(i)
                End If
            Next
            Return Nothing
        End Function

        Function IsActive() As Boolean
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mIsActive Then
                    Return True
                End If
            Next
            Return False
        End Function

        Sub SetParentCarte(ByVal Cs As ICarte)
            For i As Integer = 0 To mListe.Count - 1
                mListe(i).SetParentCarte(Cs)
            Next
        End Sub

        Public Sub Redraw()
            For i As Integer = 0 To mListe.Count - 1
                mListe(i).Redraw()
            Next
        End Sub

        Public Sub Redraw(ByVal T As MyOpenStreetMap.TileTypeEnum)
            For i As Integer = 0 To mListe.Count - 1
                If mListe(i).mTileType = T Then
                    mListe(i).Redraw()
                End If
            Next
        End Sub

        ''' <summary>
        ''' For each tile type, looks for a child element named after the enum value under the
        ''' current node; types without such a child are left untouched.
        ''' </summary>
        Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            Dim Val As MyOpenStreetMap.TileTypeEnum
            Dim Ir As Xml.XPath.XPathNodeIterator
            For Each Val In [Enum].GetValues(GetType(MyOpenStreetMap.TileTypeEnum))
                Ir = It.Current.Select(Val.ToString)
                If Ir.MoveNext Then
                    GetRaster(Val).SetXML(Ir)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same per-type child lookup as SetXML, but each found element goes to the entry's style
        ''' loader.
        ''' </summary>
        Sub SetXMLStyle(ByVal It As Xml.XPath.XPathNodeIterator)
            Dim Val As MyOpenStreetMap.TileTypeEnum
            Dim Ir As Xml.XPath.XPathNodeIterator
            For Each Val In [Enum].GetValues(GetType(MyOpenStreetMap.TileTypeEnum))
                Ir = It.Current.Select(Val.ToString)
                If Ir.MoveNext Then
                    GetRaster(Val).SetXMLStyle(Ir)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The OpenRasters element is written at depth niveau and each entry writes itself one
        ''' level deeper; the UTF-8 declaration is added only when IsHeader is True.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

            Dim sF As New StringBuilder
            Dim s As String = ""
            For i As Integer = 1 To niveau
                s += ControlChars.Tab
            Next
            Dim s1 As String = s & ControlChars.Tab
            If IsHeader = True Then
                sF.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sF.Append(ControlChars.NewLine)
                sF.Append(ControlChars.NewLine)
            End If

            MyXML.SetBaliseOuvre(sF, niveau, "OpenRasters")

            For i As Integer = 0 To mListe.Count - 1
                sF.Append(mListe(i).GetXML(False, niveau + 1))
            Next

            MyXML.SetBaliseFerme(sF, niveau, "OpenRasters")

            Return sF.ToString

        End Function

        ''' <summary>
        ''' The new instance already has a fresh entry for each type. Each is replaced by a clone of
        ''' this instance's entry of the same type, at the index GetIndice finds in this list; the
        ''' positions line up because both lists follow enum order.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim R As New MyOpenRaster
            Dim O As MyOpenStreetMap
            For i As Integer = 0 To mListe.Count - 1
                O = R.GetRaster(mListe(i).mTileType)
                If O IsNot Nothing Then
                    R.mListe(GetIndice(mListe(i).mTileType)) = DirectCast(mListe(i).Clone, MyOpenStreetMap)
                End If
            Next
            Return R
        End Function
    End Class
End Namespace
