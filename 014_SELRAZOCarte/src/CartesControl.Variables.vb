' Holds part of the CartesControl user control's state: the zoom and distance tool objects, a
' selection statistics object, Win32 declarations for reading and writing a window's extended
' style, public references to layer and legend objects, and the Rechercher event.
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Reseaux
Imports SELRAZO.Utilities.Evenements
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Images
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Formes.Dessin.Reseaux
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Dessin.Flux
Imports SELRAZO.Carte.Formes.Dessin.Objets
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Dessin.Cercles
Imports SELRAZO.Carte.Formes.Dessin.Rasters
Imports SELRAZO.Carte.Formes.Dessin.Icones
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Formes.Zoom
Imports SELRAZO.Carte.Formes.Geocodage
Imports SELRAZO.Carte.Formes.Distances
Imports SELRAZO.Carte.Formes.Annotations
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Config
Imports SELRAZO.Config.Operateurs
Imports SELRAZO.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports SELRAZO.Carte.Formes.Couches.Graphiques
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Formes.Couches.Rapports
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Data
Imports SELRAZO.Carte.Couches.Legendes
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Layout

Imports SELRAZO.Geocodage

Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Points

Imports SELRAZO.Editeur


Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "VARIABLES"




    ''' <summary>
    ''' Friend rather than Private, so other code in the same assembly can reach the zoom tool
    ''' directly.
    ''' </summary>
    Friend DZoom As Formes.Tools.Zoom
    Private DDist As Formes.Tools.Distance

    Private DStatSelection As StatsSelection
    ''' <summary>
    ''' In the Win32 API, index -20 selects the extended window style and &amp;H20 is the
    ''' extended-style bit that makes a window transparent to mouse hit-testing.
    ''' </summary>
    Private Const GWL_EXSTYLE As Integer = (-20)
    Private Const WS_EX_TRANSPARENT As Integer = &H20
    ''' <summary>
    ''' Both calls use the ANSI entry points and a 32-bit Integer value; SetWindowLong returns the
    ''' previous value at that index, and zero on failure.
    ''' </summary>
    Private Declare Function GetWindowLong Lib "user32.dll" Alias "GetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer) As Integer
    Private Declare Function SetWindowLong Lib "user32.dll" Alias "SetWindowLongA" (ByVal hwnd As IntPtr, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer




    ''' <summary>
    ''' These public fields have no initializer, so each stays Nothing until some code assigns it.
    ''' </summary>
    Public onCercle As Couches.MyCercle
    Public onFlu As Couches.MyFlu
    Public onLegendeGraphVilles As MyVilles
    Public onLegendeGraphPolys As MyPolygones
    Public onLegendeGraphCercles As Couches.MyCercles
    Public onLegendeGraphReseaux As MyReseaux
    Public onLegendeDiscretFlux As Couches.MyFlux
    Public CsToAdd As MyCartes




#End Region
#Region "Events"

    ''' <summary>
    ''' The event passes its argument as Object, so handlers must check or cast its type before
    ''' using it.
    ''' </summary>
    Public Event Rechercher(ByVal aObj As Object)

#End Region

#Region "Variables Générales"

#End Region

End Class
