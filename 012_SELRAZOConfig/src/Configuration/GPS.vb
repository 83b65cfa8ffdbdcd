' Builds a GPS element for the configuration document that wraps a single empty child element of
' the same name.
Imports System.Xml.Linq
Namespace Configuration
Public Class GPS

    Public Function GetXElement(ns As XNamespace) As XElement
        Dim gpx As XElement

        gpx = New XElement(ns + "GPS", New XElement(ns + "GPS"))


        Return gpx
    End Function


    Public Sub Load(gpxDoc As XDocument, fTcx As XNamespace)

    End Sub
End Class
End Namespace
