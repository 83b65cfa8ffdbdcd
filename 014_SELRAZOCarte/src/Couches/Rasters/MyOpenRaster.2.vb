' Keeps one MyOpenStreetMap tile layer for each TileTypeEnum value and works on the set as a
' whole. It can activate a single layer, look one up by type, pass the parent map and redraw
' requests down to the layers, and load or save their XML. Lookups scan mListe linearly by
' mTileType, and the constructor builds that list with one entry per type. SetXML and SetXMLStyle
' route each named child element to the layer of the matching type, and GetXML wraps every layer's
' own XML in an OpenRasters element. Clone starts from a freshly built set and swaps in clones of
' this set's layers.
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config
Imports System.Xml.XPath

Namespace Couches.Rasters
''' <summary>
''' Contient la liste de tous les rasters possibles. Pour le moment OpenStreetMap, MapQuestRoads, MapQuestSatellite, VirtualEarthRoads, VirtualEarthHybrid.
''' </summary>
Public Class MyOpenRaster
    Implements ICloneable
    ''' <summary>
    ''' Filled by the constructor with one entry per tile type; the lookups below scan this list by
    ''' mTileType.
    ''' </summary>
    Public mListe As New List(Of MyOpenStreetMap)

    '----------------------------------------------------------------------------------
    Sub New()
        Dim i As Integer
        ' Enum.GetValues returns the values sorted by their numeric value, so the list order
        ' follows the values rather than the names; each value is converted to Integer for the
        ' loop.
        For Each i In [Enum].GetValues(GetType(MyOpenStreetMap.TileTypeEnum))
            mListe.Add(New MyOpenStreetMap(CType(i, MyOpenStreetMap.TileTypeEnum)))
        Next
    End Sub
    '----------------------------------------------------------------------------------
    Function ActiveUnique(ByVal T As MyOpenStreetMap.TileTypeEnum) As MyOpenStreetMap
        ' Makes T the only active layer by switching every other entry off in the same pass; if no
        ' entry has type T, every layer ends up inactive and Nothing is returned.
        Dim i As Integer
        Dim OSM As MyOpenStreetMap = Nothing
        For i = 0 To mListe.Count - 1
            If mListe.Item(i).mTileType = T Then
                mListe.Item(i).mIsActive = True
                OSM = mListe.Item(i)
            Else
                mListe.Item(i).mIsActive = False
            End If
        Next
        Return OSM
    End Function
    '----------------------------------------------------------------------------------
    Function GetIndice(ByVal T As MyOpenStreetMap.TileTypeEnum) As Integer
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            If mListe.Item(i).mTileType = T Then Return i
        Next
        ' Returns 0 when T is absent, which cannot be told apart from a match at the first
        ' position.
        Return 0
    End Function
    '----------------------------------------------------------------------------------
    Function GetRaster(ByVal T As MyOpenStreetMap.TileTypeEnum) As MyOpenStreetMap
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            If mListe.Item(i).mTileType = T Then Return mListe.Item(i)
        Next
        ' Nothing when no entry has type T.
        Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    Function GetFirstActiveRaster() As MyOpenStreetMap
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            ' Returns the active layer with the lowest index; after ActiveUnique, only entries of
            ' the chosen type remain active.
            If mListe.Item(i).mIsActive = True Then Return mListe.Item(i)
        Next
        Return Nothing
    End Function
    '----------------------------------------------------------------------------------
    Function IsActive() As Boolean
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            If mListe.Item(i).mIsActive = True Then Return True
        Next
        Return False
    End Function
    '----------------------------------------------------------------------------------
    ''' <summary>
    '''définir la carte parente car elle cache le chargement des images
    ''' </summary>
    ''' <param name="Cs"></param>
    ''' <remarks></remarks>
    Public Sub SetParentCarte(ByVal Cs As SELRAZO.Carte.Base.Divers.ICarte)
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            ' The same ICarte reference is handed to every layer, whether active or not.
            mListe.Item(i).SetParentCarte(Cs)
        Next
    End Sub
    '----------------------------------------------------------------------------------
    ''' <summary>
    ''' Redessine tous les rasters actifs
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Redraw()
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            ' Redraw is called on every entry whatever its mIsActive flag.
            mListe.Item(i).Redraw()
        Next
    End Sub
    '----------------------------------------------------------------------------------
    ''' <summary>
    ''' Redessine un raster particulier
    ''' </summary>
    ''' <param name="T">Type de raster</param>
    ''' <remarks></remarks>
    Public Sub Redraw(ByVal T As MyOpenStreetMap.TileTypeEnum)
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            ' Every entry of type T is redrawn, not only the first.
            If mListe.Item(i).mTileType = T Then mListe.Item(i).Redraw()
        Next
    End Sub
    '----------------------------------------------------------------------------------
    Sub SetXML(ByVal It As XPathNodeIterator)
        ' Each tile type is read from a child element of the current node named after it; only the
        ' first match is used, a missing element leaves that layer unchanged, and the element
        ' order in the file does not matter.
        Dim I As XPathNodeIterator = It.Current.Select("OpenStreetMap")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.OpenStreetMap).SetXML(I)
        I = It.Current.Select("MapQuestRoads")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.MapQuestRoads).SetXML(I)
        I = It.Current.Select("MapQuestSatellite")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.MapQuestSatellite).SetXML(I)
        I = It.Current.Select("VirtualEarthRoads")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads).SetXML(I)
        I = It.Current.Select("VirtualEarthAerial")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial).SetXML(I)
        I = It.Current.Select("VirtualEarthHybrid")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid).SetXML(I)
    End Sub
    '----------------------------------------------------------------------------------
    Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        ' Uses the same element names and first-match rule as SetXML but forwards to SetXMLStyle,
        ' so style data is read separately from layer settings.
        Dim I As XPathNodeIterator = It.Current.Select("OpenStreetMap")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.OpenStreetMap).SetXMLStyle(I)
        I = It.Current.Select("MapQuestRoads")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.MapQuestRoads).SetXMLStyle(I)
        I = It.Current.Select("MapQuestSatellite")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.MapQuestSatellite).SetXMLStyle(I)
        I = It.Current.Select("VirtualEarthRoads")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthRoads).SetXMLStyle(I)
        I = It.Current.Select("VirtualEarthAerial")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthAerial).SetXMLStyle(I)
        I = It.Current.Select("VirtualEarthHybrid")
        If I.MoveNext Then GetRaster(MyOpenStreetMap.TileTypeEnum.VirtualEarthHybrid).SetXMLStyle(I)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim s As New Text.StringBuilder
        Dim ch As String = ""
        Dim i As Integer
        For i = 1 To niveau
            ch &= vbTab
        Next
        Dim st As String = ch & vbTab
        ' With IsHeader set, an XML declaration and a blank line precede the root element so the
        ' output can stand alone; the layers are always asked for their XML without a header.
        If IsHeader = True Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(vbCrLf)
            s.Append(vbCrLf)
        End If
        ' Each layer is written one level deeper than the OpenRasters element, so niveau controls
        ' the nesting depth of the whole block.
        MyXML.SetBaliseOuvre(s, niveau, "OpenRasters")
        For i = 0 To mListe.Count - 1
            s.Append(mListe.Item(i).GetXML(False, niveau + 1))
        Next
        MyXML.SetBaliseFerme(s, niveau, "OpenRasters")
        Return s.ToString
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' The constructor already fills OR1 with default layers, so the loop only replaces
        ' entries.
        Dim OR1 As New MyOpenRaster
        Dim OSM As MyOpenStreetMap
        Dim i As Integer
        For i = 0 To mListe.Count - 1
            OSM = OR1.GetRaster(mListe.Item(i).mTileType)
            If OSM IsNot Nothing Then
                ' The index comes from GetIndice on this object and is applied to OR1's list; the
                ' two line up because both were filled in the same enum order, as long as neither
                ' list has been reordered since.
                OR1.mListe.Item(GetIndice(mListe.Item(i).mTileType)) = CType(mListe.Item(i).Clone, MyOpenStreetMap)
            End If
        Next
        Return OR1
    End Function
End Class
End Namespace
