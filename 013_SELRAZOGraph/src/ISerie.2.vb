' Declares what every graph series exposes beyond IGraphItem: its series and data source, colour,
' border and bullet schemas, fonts for abscissa and value labels, display flags and a legend, plus
' a series-kind enumeration and two queries each implementer must supply.
Imports System.Drawing
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

Public Interface ISerie
    Inherits IGraphItem

#Region " Proprietes "
    Property Series() As MyGraphSerie
    Property DataSource() As SELRAZO.Utilities.MyDataSource
    Property Schema() As MySchemaCouleurs
    Property SchemaBordure() As MySchemaBordures
    Property SchemaPuce() As MySchemaPuces
    Property PoliceAbscisses() As MyTexte
    Property PoliceValeurs() As MyTexte
    Property IsAbscisseLabel() As Boolean
    Property IsValuesLabel() As Boolean
    Property IsSchema() As Boolean
    Property Legende() As MyLegend
#End Region

#Region " Types "
    ''' <summary>
    ''' Each value is set explicitly, with gaps at 3, 4, 9 and 14, so casting an integer such as 4
    ''' yields a TypeSerie that matches no named member.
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
#End Region
#Region " Méthodes Abstraites "
    Function GetFirstPoint() As PointF
    Function GetSyntaxeSerie() As String
#End Region
End Interface
