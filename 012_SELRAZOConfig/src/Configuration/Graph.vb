' Holds 21 string settings for the graph, with defaults such as "Defaut", "Courbe" or "Pastels".
' GetXElement writes each field as a child of a Graph element, and Load reads the same child names
' back from every Graph element under Configuration. Load first builds a temporary Graph for each
' element, then copies that Graph's fields onto this object, so the last element found wins.
Imports System.Xml.Linq
Namespace Configuration
Public Class Graph

    Public Function GetXElement(ns As XNamespace) As XElement
        ' The ArrierePlan element maps to the BackArrierePlan field; every other element has the
        ' same name as its field, and Load relies on these names.
        Dim gpx = New XElement(ns + "Graph",
                                  New XElement(ns + "ArrierePlan", Me.BackArrierePlan),
                                  New XElement(ns + "Cadre", Me.Cadre),
                                  New XElement(ns + "Barres", Me.Barres),
                                  New XElement(ns + "Spline", Me.Spline),
                                  New XElement(ns + "Cercle", Me.Cercle),
                                  New XElement(ns + "Radar", Me.Radar),
                                  New XElement(ns + "Puce", Me.Puce),
                                  New XElement(ns + "Pie", Me.Pie),
                                  New XElement(ns + "Slice", Me.Slice),
                                  New XElement(ns + "Ligne", Me.Ligne),
                                  New XElement(ns + "Point", Me.Point),
                                  New XElement(ns + "LabelTitre", Me.LabelTitre),
                                  New XElement(ns + "Label", Me.Label),
                                  New XElement(ns + "LabelAxe", Me.LabelAxe),
                                  New XElement(ns + "Densite", Me.Densite),
                                  New XElement(ns + "Noyau", Me.Noyau),
                                  New XElement(ns + "Repartition", Me.Repartition),
                                  New XElement(ns + "Axe", Me.Axe),
                                  New XElement(ns + "Courbe", Me.Courbe),
                                  New XElement(ns + "HRef", Me.HRef),
                                  New XElement(ns + "SchemaDefaut", Me.SchemaDefaut)
                              )
        Return gpx
    End Function

    ''' <summary>
    ''' A Graph element missing any of the 21 children makes .Value fail with a
    ''' NullReferenceException when the deferred query is enumerated in the For Each below.
    ''' </summary>
    Public Sub Load(gpxDoc As XDocument, fTcx As XNamespace)
        Dim lstGraph = From gp In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Graph")
                    Select New Graph With {
                        .BackArrierePlan = gp.Element(fTcx + "ArrierePlan").Value,
                        .Axe = gp.Element(fTcx + "Axe").Value,
                        .Barres = gp.Element(fTcx + "Barres").Value,
                        .Cadre = gp.Element(fTcx + "Cadre").Value,
                        .Cercle = gp.Element(fTcx + "Cercle").Value,
                        .Courbe = gp.Element(fTcx + "Courbe").Value,
                        .Densite = gp.Element(fTcx + "Densite").Value,
                        .HRef = gp.Element(fTcx + "HRef").Value,
                        .Label = gp.Element(fTcx + "Label").Value,
                        .LabelAxe = gp.Element(fTcx + "LabelAxe").Value,
                        .LabelTitre = gp.Element(fTcx + "LabelTitre").Value,
                        .Ligne = gp.Element(fTcx + "Ligne").Value,
                        .Noyau = gp.Element(fTcx + "Noyau").Value,
                        .Pie = gp.Element(fTcx + "Pie").Value,
                        .Point = gp.Element(fTcx + "Point").Value,
                        .Puce = gp.Element(fTcx + "Puce").Value,
                        .Radar = gp.Element(fTcx + "Radar").Value,
                        .Repartition = gp.Element(fTcx + "Repartition").Value,
                        .SchemaDefaut = gp.Element(fTcx + "SchemaDefaut").Value,
                        .Slice = gp.Element(fTcx + "Slice").Value,
                        .Spline = gp.Element(fTcx + "Spline").Value
                    }
        Dim g As Graph
        ' With no Graph element the loop does nothing and the current values stay; with several,
        ' each one overwrites the previous one, so the final element wins.
        For Each g In lstGraph
            Me.BackArrierePlan = g.BackArrierePlan
            Me.Axe = g.Axe
            Me.Barres = g.Barres
            Me.Cadre = g.Cadre
            Me.Cercle = g.Cercle
            Me.Courbe = g.Courbe
            Me.Densite = g.Densite
            Me.HRef = g.HRef
            Me.Label = g.Label
            Me.LabelAxe = g.LabelAxe
            Me.LabelTitre = g.LabelTitre
            Me.Ligne = g.Ligne
            Me.Noyau = g.Noyau
            Me.Pie = g.Pie
            Me.Point = g.Point
            Me.Puce = g.Puce
            Me.Radar = g.Radar
            Me.Repartition = g.Repartition
            Me.SchemaDefaut = g.SchemaDefaut
            Me.Slice = g.Slice
            Me.Spline = g.Spline
        Next
    End Sub
#Region "General"

#End Region


#Region "Names"

    ''' <summary>
    ''' These defaults are used until Load finds a Graph element. A field set to Nothing is written
    ''' as an empty element and reads back as an empty string.
    ''' </summary>
    Public BackArrierePlan As String = "ArrierePlan"
    Public Cadre As String = "Defaut"
    Public Barres As String = "Defaut"
    Public Spline As String = "Defaut"
    Public Cercle As String = "Defaut"
    Public Radar As String = "Defaut"
    Public Puce As String = "Defaut"
    Public Pie As String = "Defaut"
    Public Slice As String = "Defaut"
    Public Ligne As String = "Defaut"
    Public Point As String = "Defaut"
    Public LabelTitre As String = "Defaut"
    Public Label As String = "Defaut"
    Public LabelAxe As String = "Defaut"
    Public Densite As String = "Densite"
    Public Noyau As String = "Noyau"
    Public Repartition As String = "Repartition"
    Public Axe As String = "Defaut"
    Public Courbe As String = "Courbe"
    Public HRef As String = "Defaut"

    Public SchemaDefaut As String = "Pastels"

#End Region

End Class
End Namespace
