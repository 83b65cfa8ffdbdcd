' Plain containers that hold the map configuration as text while it is read from or written to
' XML. MyCarteXMLHelper groups one sequence per section, and each element of a sequence is one of
' the small classes here: background, selection and hover styles, defaults, schemas, bounds, size,
' service keys and tool-window placement. Every value, including flags, sizes and coordinates, is
' a String, so any conversion to numbers, booleans or colors is left to the code that uses these
' objects.
Namespace Configuration
'On laisse les choses simples pour ce container
Friend Class MyCarteFondXMLHelper
    Public FondCarte As String
    Public OpenRaster As String
    Public IsRaster As String
    Public IsFond As String
End Class
Friend Class MyCarteSelectionXMLHelper
    Public SelectionBack As String
    Public SelectionPuce As String
    Public SelectionBord As String
    Public SurvolBack As String
    Public SurvolBord As String
    Public SurvolPuce As String
End Class
Friend Class MyCarteDefautXMLHelper
    Public DefautZone As String
    Public DefautPolygone As String
    Public DefautBord As String
    Public DefautPuce As String
    Public ArrierePlan As String
    Public Cadre As String
    Public Legende As String
    Public Etiquette As String
    Public Rapport As String
    Public Manquant As String
    Public TexteManquant As String
    Public Fiches As String
End Class
Friend Class MyCarteSchemaXMLHelper
    Public SchemaCouleur As String
    Public SchemaPuce As String
    Public SchemaBordure As String
    Public SchemaReseau As String
    Public SchemaFlux As String
End Class

Friend Class MyCarteBoundsXMLHelper
    Public Property X As String
    Public Property Y As String
    Public Property Width As String
    Public Property Height As String
    ''' <summary>
    ''' ZoomLevel is a plain field while X, Y, Width and Height are properties; all five are public
    ''' and hold text.
    ''' </summary>
    Public ZoomLevel As String
End Class
Friend Class MyCarteSizeXMLHelper
    Public Property X As String
    Public Property Y As String
End Class
Friend Class MyCarteKeysXMLHelper
    ''' <summary>
    ''' Access keys and identifiers for map services, kept as plain text properties.
    ''' </summary>
    Public Property HereApiCode As String
    Public Property HereApiID As String
    Public Property GoogleApiKey As String
    Public Property MapQuestApiKey As String
End Class
''' <summary>
''' Tool window placement with a size; the class below drops Width and Height for tools that only
''' have a position.
''' </summary>
Friend Class MyCarteToolXMLHelper
    Public Property X As String
    Public Property Y As String
    Public Property Width As String
    Public Property Height As String
    Public Visible As String
End Class
Friend Class MyCarteToolLocationXMLHelper
    Public Property X As String
    Public Property Y As String
    Public Visible As String
End Class
''' <summary>
''' Classe d'aide pour sérialiser la configuration de la carte
''' </summary>
''' <remarks></remarks>
Friend Class MyCarteXMLHelper
    ''' <summary>
    ''' Each section is typed as a sequence rather than as a single object, even Size or Keys, so a
    ''' consumer has to handle zero or several elements.
    ''' </summary>
    Public Fond As IEnumerable(Of MyCarteFondXMLHelper)
    Public Selections As IEnumerable(Of MyCarteSelectionXMLHelper)
    Public Defauts As IEnumerable(Of MyCarteDefautXMLHelper)
    Public Schemas As IEnumerable(Of MyCarteSchemaXMLHelper)
    Public Bounds As IEnumerable(Of MyCarteBoundsXMLHelper)
    ''' <summary>
    ''' LL reuses the bounds shape, so it carries X, Y, Width, Height and ZoomLevel too.
    ''' </summary>
    Public LL As IEnumerable(Of MyCarteBoundsXMLHelper)
    Public Size As IEnumerable(Of MyCarteSizeXMLHelper)
    Public Keys As IEnumerable(Of MyCarteKeysXMLHelper)
    ''' <summary>
    ''' The six tool sections from here to ToolsRechercheDonnees carry only position and visibility;
    ''' the four after them also carry Width and Height.
    ''' </summary>
    Public ToolsSelection As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsDiagrammes As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsZoom As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsDistance As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsStats As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsRechercheDonnees As IEnumerable(Of MyCarteToolLocationXMLHelper)
    Public ToolsCalques As IEnumerable(Of MyCarteToolXMLHelper)
    Public ToolsDonnees As IEnumerable(Of MyCarteToolXMLHelper)
    Public ToolsDonneesPanel As IEnumerable(Of MyCarteToolXMLHelper)
    Public ToolsDonneesEditeurLigne As IEnumerable(Of MyCarteToolXMLHelper)
End Class
End Namespace
