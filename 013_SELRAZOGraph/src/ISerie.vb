' Declares what every graph series exposes beyond IGraphItem: its data, its colour, border and
' bullet schemes, its fonts, label switches and legend, its first point and its XML description,
' with the series kinds listed in TypeSerie.
Imports System.Drawing
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin

Public Interface ISerie
    Inherits IGraphItem
    Overloads Property Series As MyGraphSerie
    Overloads Property DataSource As MyDataSource
    Overloads Property Schema As MySchemaCouleur
    Overloads Property SchemaBordure As MySchemaBord
    Overloads Property SchemaPuce As MySchemaPuce
    Overloads Property PoliceAbscisses As MyTexte
    Overloads Property PoliceValeurs As MyTexte
    Overloads Property IsAbscisseLabel As Boolean
    Overloads Property IsValuesLabel As Boolean
    Overloads Property IsSchema As Boolean
    Overloads Property Legende As MyLegend

    Function GetFirstPoint() As PointF

    ''' <summary>
    ''' Obtenir la description XML d'une série
    ''' </summary>
    Function GetSyntaxeSerie() As String

    ''' <summary>
    ''' Values are explicit and non-contiguous (3, 4, 9 and 14 are unused), so any code that stores
    ''' or compares these numbers depends on these exact assignments.
    ''' </summary>
    Enum TypeSerie
        Ligne = 0
        Abscisse = 1
        Ordonnee = 2
        Spline = 5
        Label = 6
        LabelAbscisse = 7
        LabelOrdonnee = 8
        Barre = 10
        Cercle = 11
        Point = 12
        Slice = 13
        Radar = 15
        Pie = 16
    End Enum
End Interface
