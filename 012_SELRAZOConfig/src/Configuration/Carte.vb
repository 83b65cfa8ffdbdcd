' Holds the map settings of the configuration. These cover which base map and tile source to open,
' named style presets for backgrounds, defaults, hover and selection, colour schemes, map and
' frame geometry, the start position and zoom, service keys and where each floating tool window
' sits. GetXElement turns these fields into one "Carte" element, and Load reads the matching
' element of a configuration document back into the same fields through per-section helper
' queries, so both must use the same element names. Many drawing fields (scale bar, legend,
' report, chart, flux) are plain public state that neither method touches. GetDefautFondDeCarte
' resolves the base-map name to a .msh path and may rewrite that name, which the next save then
' stores.
Imports System
Imports System.Drawing
Imports System.IO
Imports System.Xml.Linq

Namespace Configuration
''' <summary>
''' Other code reads and writes the public fields directly; only the fields GetXElement lists are
''' kept from one session to the next.
''' </summary>
Public Class Carte
    'Ces paramétres server a donner des couleurs par defaut au "Ajout" de nouveau VectorElement
    ' "Ajout" car pour le chargement des Vectors, on charge et les elements, et leur couleur pour chacun

    Public IsFond As Boolean  'carte vectorielle
    ''' <summary>
    ''' IsRaster and the IsFond flag above are saved as the text "True" or "False" inside the Fond
    ''' section, the same section that holds the base-map name and the raster name.
    ''' </summary>
    Public IsRaster As Boolean  'image de fond
    ' A new install opens the tiles, place and zoom level the options dialog (ConfigOPTIONS) proposes: the first
    ' tile type, 2.3 E 48.9 N, level 7.
    ''' <summary>
    ''' Saved as the "Raster" child of "Fond", next to the IsFond and IsRaster flags.
    ''' </summary>
    Public OpenRaster As String = "OpenStreetMap"  'nom du fichier image

    ''' <summary>
    ''' Lon1, Lat1 and zLevel are saved under LL as Longitude1, Latitude1 and ZoomLevel with
    ''' Single.ToString, and read back with Single.TryParse.
    ''' </summary>
    Public Lon1 As Single = 2.3
    Public Lat1 As Single = 48.9
    Public zLevel As Single = 7

    ''' <summary>
    ''' The four key strings start as Nothing; GetXElement then writes an empty element for each,
    ''' and Load reads that back as an empty string, not Nothing.
    ''' </summary>
    Public HereApiID As String
    Public HereApiCode As String
    Public GoogleApiKey As String
    Public MapQuestApiKey As String

    ' A new install draws with the built-in presets of these names (Utilities' and Graph's catalogues); a name the
    ' catalogue lacks gives an empty style, and Nothing failed.
    Public BackArrierePlan As String = "Defaut"
    Public BackCadre As String = "Defaut"
    Public BackMissing As String = "Vierge"
    Public BackRapport As String = "Defaut"

    ''' <summary>
    ''' Legende, Etiquette and Fiches are saved in the Defaut section beside the Back* and Defaut*
    ''' presets, so a rename must change GetXElement and Load together; Titre is handled by neither.
    ''' </summary>
    Public Legende As String = "Defaut"
    Public Etiquette As String = "Etiquette"
    Public Titre As String = ""

    Public DefautZone As String = "DefautCarte"
    Public DefautPolygone As String = "DefautPolygone"
    Public DefautBord As String = "Defaut"
    Public DefautPuce As String = "Defaut"

    ''' <summary>
    ''' Hover and selection presets share the saved "Selection" section, with the hover names
    ''' written after the selection ones; Load finds each by name, so their order in the file
    ''' carries no meaning.
    ''' </summary>
    Public SurvolBack As String = "Survol"
    Public SurvolPuce As String = "Survol"
    Public SurvolBord As String = "Survol"

    Public SelectionBack As String = "Selection"
    Public SelectionPuce As String = "Selection"
    Public SelectionBord As String = "Selection"
    Public Fiches As String = ""

    ''' <summary>
    ''' These five start as Nothing and are saved under Schemas with their own field names as
    ''' element names; Load carries them through shorter helper names (SchemaCouleur, SchemaPuce,
    ''' SchemaBordure, SchemaFlux, SchemaReseau).
    ''' </summary>
    Public SchemaCouleurDefaut As String
    Public SchemaPuceDefaut As String
    Public SchemaBordureDefaut As String
    Public SchemaCouleurDefautFlux As String
    Public SchemaCouleurDefautReseaux As String

    Public ModeExport As Boolean
    Public ImageResolution As Integer = 96 '96 ;72 ; 120


    'Cette variable et celles qui suivent sont reprises depuis le Theme lors de la creation de la Carte
    'Il est mis a jour lors des modification de ces variables via  MetaCarte_TraitementPropListChanged 
    'Ou quand ce n'est pas sauvé
    ' A new install starts with the frame and map sizes the options dialog (ConfigOPTIONS) proposes.
    Public CadreWidth As Integer = 1140
    Public CadreHeight As Integer = 860
    ''' <summary>
    ''' CarteLeft and CarteTop start at 0, so a new install puts the 1140 by 860 map at 0, 0; the
    ''' four map values are saved under Bounds as X, Y, Width and Height, while the frame size goes
    ''' under Size.
    ''' </summary>
    Public CarteTop As Integer
    Public CarteLeft As Integer
    Public CarteWidth As Integer = 1140
    Public CarteHeight As Integer = 860

    ''' <summary>
    ''' Saved as the Carte child of Fond; GetDefautFondDeCarte may prefix it with "SOURCES." when
    ''' the .msh file is only found under that name.
    ''' </summary>
    Public FondCarteDefaut As String
    ''' <summary>
    ''' Saved in the Defaut section as TexteManquant, next to the Manquant preset name held in
    ''' BackMissing.
    ''' </summary>
    Public mAPTEXTManquant As String
    Public IsAssistantDemarrage As Boolean
    Public IsGenereCodePGM As Boolean

    ''' <summary>
    ''' The IGN*, ECH*, Leg*, Rapp*, GR*, FLUX* and FLeg* fields that follow are neither written by
    ''' GetXElement nor read by Load; Color fields start as Color.Empty, Font fields as Nothing and
    ''' numbers at 0, unless a value is given at the declaration.
    ''' </summary>
    Public IGNIsOK As Boolean
    Public IGNTexte As String
    Public IGNColor As Color
    Public IGNPolice As Font
    Public IGNAligne As Integer

    Public ECHPctWidth As Single
    Public ECHVInter As Single
    Public ECHVFinal As Single
    Public ECHEpaisseur As Integer
    Public ECHColRect As Color
    Public ECHColText As Color
    Public ECHF As Font
    Public ECHVFormat As String
    Public ECHUnite As String
    Public ECHIsAffiche As Boolean
    Public ECHPosX As Integer
    Public ECHPosY As Integer

    Public LegIsGraphVisible As Boolean
    Public LegHauteurDegrade As Integer
    Public LegOrientation As Integer
    Public LegIsAfficheLabel As Boolean
    Public LegTexteGlobal As String
    ' A new install's class legends show each class's bounds, the interval macros that a switch to categories
    ' replaces with "&categorie &n" (MyCoucheFactory.AppliquerCategoriesSansRedraw).
    Public LegMacroTexte As String = "&borneinf - &bornesup"
    Public LegFirstMacroTexte As String
    Public LegLastMacroTexte As String
    Public LegGraphTop As Integer
    Public LegGraphLeft As Integer
    Public LegGraphWidth As Integer
    Public LegGraphHeight As Integer


    Public RappPosition As Point
    ' A new install's statistics report holds its seven default lines (MyCoucheFactory.SetRapportStatistique).
    Public RappSize As Size = New Size(160, 125)
    Public RappIsPlein As Boolean
    Public RappIsBord As Boolean
    Public RappColBack As Color
    Public RappIsRepart As Boolean
    Public RappIsHisto As Boolean
    Public RappIsMoustache As Boolean

    Public GRF As Font
    Public GRCouleurPolice As Color
    Public GRFormatValeur As String
    Public GRIsBordCadre As Boolean
    Public GRIsText As Boolean
    Public GRIsVerticaleBox As Boolean
    Public GRIsDensite As Boolean

    Public GRLoi As Integer
    Public GRCouleurLoi As Color
    Public GRParamLoi1 As Double
    Public GRParamLoi2 As Double
    Public GRNbClasses As Integer = 20 ' as the report chart dialog starts (DessinRapportGraph)

    Public GRCouleurTransparent As Color
    Public GRIsCouleurTransparent As Boolean

    Public GRListeHRef As String

    'Schema
    Public TexteTitre As String
    Public FLUXCouleur As Color
    Public FLUXLargeurMax As Integer
    Public FLUXLargeurMin As Integer
    Public FLUXStartCap As Integer
    Public FLUXEndCap As Integer
    Public FLUXTypeDeLigne As Integer

    'Legende Flux


    Public FLegF As Font
    Public FLegColTextTitre As Color
    Public FLegColText As Color
    Public FLegFormatValeur As String
    Public FLegHeightPuce As Integer
    Public FLegWidthPuce As Integer
    Public FLegEspacePuces As Integer
    Public FLegOrientation As Integer
    Public FLegIsAfficheBord As Boolean
    Public FLegIsNomGroupe As Boolean
    Public FLegX As Integer
    Public FLegY As Integer
    Public FLegWLine As Integer

    ''' <summary>
    ''' Tool positions typed Point are saved with X, Y and Visible; those typed Rectangle are also
    ''' saved with Width and Height. GetToolLocation/SetToolLocation serve the first kind and
    ''' GetTool/SetTool the second, so changing a field's type means switching its helper pair in
    ''' Load as well.
    ''' </summary>
    Public ToolSelectionLocation As Point
    Public ToolDiagrammesLocation As Point
    Public ToolZoomLocation As Point
    Public ToolDistanceLocation As Point
    Public ToolStatsLocation As Point
    Public ToolCalquesLocation As Rectangle
    Public ToolDonneesLocation As Rectangle
    Public ToolDonneesPanelLocation As Rectangle
    Public ToolRechercheDonneesLocation As Point
    Public ToolDonneesEditeurLigneLocation As Rectangle

    ''' <summary>
    ''' Each flag starts False and is set on load from its section's Visible text, saved beside the
    ''' matching position.
    ''' </summary>
    Public ToolSelectionVisible As Boolean
    Public ToolDiagrammesVisible As Boolean
    Public ToolZoomVisible As Boolean
    Public ToolDistanceVisible As Boolean
    Public ToolStatsVisible As Boolean
    Public ToolCalquesVisible As Boolean
    Public ToolDonneesVisible As Boolean
    Public ToolDonneesPanelVisible As Boolean
    Public ToolDonneesEditeurLigneVisible As Boolean
    Public ToolRechercheDonneesVisible As Boolean

    ''' <summary>
    ''' Scale factor from the export resolution back to 96 dpi: 96 gives 1, 72 gives about 1.333 and
    ''' 120 gives 0.8. The "/" operator divides as Double, so an ImageResolution of 0 yields
    ''' infinity instead of throwing.
    ''' </summary>
    Public Function GetRapportResolution96() As Single
        Return 96 / (ImageResolution)
    End Function
    ''' <summary>
    ''' Both font getters return the very Font object they receive, so disposing the result disposes
    ''' the caller's font.
    ''' </summary>
    Public Function GetFontExport(ByVal F As Font) As Font
        Return F

    End Function
    Public Function GetFontDessin(ByVal F As Font) As Font
        Return F
    End Function

    ''' <summary>
    ''' Tries the configured base-map name, then that name with "SOURCES." in front, then a fixed
    ''' name, each through RenvoiFichier with the .msh extension. Only the first two results are
    ''' checked with File.Exists, so the third path is returned whether or not it exists.
    ''' </summary>
    Public Function GetDefautFondDeCarte() As String
        'Cherche le fichier msh
        Dim mshfichier As String = RenvoiFichier(Me.FondCarteDefaut, ".msh", False)
        If System.IO.File.Exists(mshfichier) Then Return mshfichier

        ' Example: with FondCarteDefaut "Monde", when the first path does not exist but the one
        ' for "SOURCES.Monde" does, the field becomes "SOURCES.Monde". Later calls then succeed on
        ' the first try, and GetXElement saves the prefixed name.
        mshfichier = RenvoiFichier("SOURCES." & Me.FondCarteDefaut, ".msh", False)
        If System.IO.File.Exists(mshfichier) Then
            Me.FondCarteDefaut = "SOURCES." & Me.FondCarteDefaut
            Return mshfichier
        End If

        ' Reached only when neither name resolves; FondCarteDefaut is left as it was, so the saved
        ' name still refers to the map that was not found.
        Return RenvoiFichier("SOURCES.FranceDepIGN_GEOREF", ".msh", False)
    End Function



    ''' <summary>
    ''' Builds the whole section in one expression, with one child per settings group, each holding
    ''' text. Numbers and flags go through ToString, so integers, singles and booleans
    ''' ("True"/"False") come out in forms that Load's TryParse calls accept; string fields that are
    ''' Nothing give empty elements. The base-map name sits in Fond/Carte, an element named like the
    ''' root; Load does not mistake it for the root because it only reads Carte elements that are
    ''' direct children of Configuration. Every element uses ns, so Load must be given the same
    ''' namespace or it finds nothing.
    ''' </summary>
    Public Function GetXElement(ns As XNamespace) As XElement

        Dim X = New XElement(ns + "Carte", _
                            New XElement(ns + "Fond",
                                         New XElement(ns + "Carte", Me.FondCarteDefaut),
                                         New XElement(ns + "Raster", Me.OpenRaster),
                                         New XElement(ns + "IsFond", Me.IsFond.ToString),
                                         New XElement(ns + "IsRaster", Me.IsRaster.ToString)),
                           New XElement(ns + "Defaut",
                                        New XElement(ns + "ArrierePlan", Me.BackArrierePlan),
                                         New XElement(ns + "Cadre", Me.BackCadre),
                                         New XElement(ns + "Legende", Me.Legende),
                                         New XElement(ns + "Fiches", Me.Fiches),
                                         New XElement(ns + "Etiquette", Me.Etiquette),
                                         New XElement(ns + "Rapport", Me.BackRapport),
                                         New XElement(ns + "Manquant", Me.BackMissing),
                                         New XElement(ns + "TexteManquant", Me.mAPTEXTManquant),
                                         New XElement(ns + "DefautZone", Me.DefautZone),
                                         New XElement(ns + "DefautPolygone", Me.DefautPolygone),
                                         New XElement(ns + "DefautBord", Me.DefautBord),
                                         New XElement(ns + "DefautPuce", Me.DefautPuce)),
                           New XElement(ns + "Selection",
                                        New XElement(ns + "SelectionBack", Me.SelectionBack),
                                         New XElement(ns + "SelectionPuce", Me.SelectionPuce),
                                         New XElement(ns + "SelectionBord", Me.SelectionBord),
                                         New XElement(ns + "SurvolBack", Me.SurvolBack),
                                         New XElement(ns + "SurvolPuce", Me.SurvolPuce),
                                         New XElement(ns + "SurvolBord", Me.SurvolBord)),
                           New XElement(ns + "Schemas",
                                        New XElement(ns + "SchemaCouleurDefaut", Me.SchemaCouleurDefaut),
                                         New XElement(ns + "SchemaPuceDefaut", Me.SchemaPuceDefaut),
                                         New XElement(ns + "SchemaBordureDefaut", Me.SchemaBordureDefaut),
                                         New XElement(ns + "SchemaCouleurDefautFlux", Me.SchemaCouleurDefautFlux),
                                         New XElement(ns + "SchemaCouleurDefautReseaux", Me.SchemaCouleurDefautReseaux)),
                           New XElement(ns + "Bounds",
                                        New XElement(ns + "X", Me.CarteLeft.ToString),
                                         New XElement(ns + "Y", Me.CarteTop.ToString),
                                         New XElement(ns + "Width", Me.CarteWidth.ToString),
                                         New XElement(ns + "Height", Me.CarteHeight.ToString)),
                           New XElement(ns + "LL",
                                        New XElement(ns + "Longitude1", Me.Lon1.ToString),
                                         New XElement(ns + "Longitude2", "0"),
                                         New XElement(ns + "Latitude1", Me.Lat1.ToString),
                                         New XElement(ns + "Latitude2", "0"),
                                         New XElement(ns + "ZoomLevel", Me.zLevel.ToString)),
                           New XElement(ns + "Size",
                                        New XElement(ns + "Width", Me.CadreWidth.ToString),
                                         New XElement(ns + "Height", Me.CadreHeight.ToString)),
                           New XElement(ns + "Keys",
                                        New XElement(ns + "HereApiCode", Me.HereApiCode),
                                         New XElement(ns + "HereApiID", Me.HereApiID),
                                         New XElement(ns + "GoogleApiKey", Me.GoogleApiKey),
                                         New XElement(ns + "MapQuestApiKey", Me.MapQuestApiKey)),
                           New XElement(ns + "ToolsSelection",
                                          New XElement(ns + "X", Me.ToolSelectionLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolSelectionLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolSelectionVisible.ToString)),
                           New XElement(ns + "ToolsDiagrammes",
                                          New XElement(ns + "X", Me.ToolDiagrammesLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolDiagrammesLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolDiagrammesVisible.ToString)),
                           New XElement(ns + "ToolsZoom",
                                          New XElement(ns + "X", Me.ToolZoomLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolZoomLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolZoomVisible.ToString)),
                           New XElement(ns + "ToolsDistance",
                                          New XElement(ns + "X", Me.ToolDistanceLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolDistanceLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolDistanceVisible.ToString)),
                           New XElement(ns + "ToolsStats",
                                          New XElement(ns + "X", Me.ToolStatsLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolStatsLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolStatsVisible.ToString)),
                           New XElement(ns + "ToolsRechercheDonnees",
                                          New XElement(ns + "X", Me.ToolRechercheDonneesLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolRechercheDonneesLocation.Y.ToString),
                                         New XElement(ns + "Visible", Me.ToolRechercheDonneesVisible.ToString)),
                           New XElement(ns + "ToolsCalques",
                                          New XElement(ns + "X", Me.ToolCalquesLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolCalquesLocation.Y.ToString),
                                         New XElement(ns + "Width", Me.ToolCalquesLocation.Width.ToString),
                                         New XElement(ns + "Height", Me.ToolCalquesLocation.Height.ToString),
                                         New XElement(ns + "Visible", Me.ToolCalquesVisible.ToString)),
                           New XElement(ns + "ToolsDonnees",
                                          New XElement(ns + "X", Me.ToolDonneesLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolDonneesLocation.Y.ToString),
                                         New XElement(ns + "Width", Me.ToolDonneesLocation.Width.ToString),
                                         New XElement(ns + "Height", Me.ToolDonneesLocation.Height.ToString),
                                         New XElement(ns + "Visible", Me.ToolDonneesVisible.ToString)),
                           New XElement(ns + "ToolsDonneesPanel",
                                          New XElement(ns + "X", Me.ToolDonneesPanelLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolDonneesPanelLocation.Y.ToString),
                                         New XElement(ns + "Width", Me.ToolDonneesPanelLocation.Width.ToString),
                                         New XElement(ns + "Height", Me.ToolDonneesPanelLocation.Height.ToString),
                                         New XElement(ns + "Visible", Me.ToolDonneesPanelVisible.ToString)),
                           New XElement(ns + "ToolsDonneesEditeurLigne",
                                          New XElement(ns + "X", Me.ToolDonneesEditeurLigneLocation.X.ToString),
                                         New XElement(ns + "Y", Me.ToolDonneesEditeurLigneLocation.Y.ToString),
                                         New XElement(ns + "Width", Me.ToolDonneesEditeurLigneLocation.Width.ToString),
                                         New XElement(ns + "Height", Me.ToolDonneesEditeurLigneLocation.Height.ToString),
                                         New XElement(ns + "Visible", Me.ToolDonneesEditeurLigneVisible.ToString))
                           )
        ' The caller places this element; Load looks for it as a direct child of a Configuration
        ' element anywhere in the document, so it must be added there for the settings to come
        ' back.
        Return X

    End Function

    ''' <summary>
    ''' Reads back the "Carte" element that GetXElement writes. As in the other sections, every
    ''' element read must be present, save SchemaBordureDefaut, which older files lack; with no Carte
    ''' element, the fields keep their values.
    ''' </summary>
    Public Sub Load(gpxDoc As XDocument, fTcx As XNamespace)
        ' The query runs only when the For Each below walks it; each section is reached through
        ' c.Elements, so an absent section simply yields nothing, while an absent child read with
        ' .Value throws.
        Dim lstCarte = From c In gpxDoc.Descendants(fTcx + "Configuration").Elements(fTcx + "Carte")
                       Select New MyCarteXMLHelper With {
                           .Fond = (From f In c.Elements(fTcx + "Fond") Select New MyCarteFondXMLHelper With {
                                .FondCarte = f.Element(fTcx + "Carte").Value,
                                .OpenRaster = f.Element(fTcx + "Raster").Value,
                                .IsFond = f.Element(fTcx + "IsFond").Value,
                                .IsRaster = f.Element(fTcx + "IsRaster").Value}),
                           .Defauts = (From d In c.Elements(fTcx + "Defaut") Select New MyCarteDefautXMLHelper With {
                                .ArrierePlan = d.Element(fTcx + "ArrierePlan").Value,
                                .Cadre = d.Element(fTcx + "Cadre").Value,
                                .Legende = d.Element(fTcx + "Legende").Value,
                                .Fiches = d.Element(fTcx + "Fiches").Value,
                                .Etiquette = d.Element(fTcx + "Etiquette").Value,
                                .Rapport = d.Element(fTcx + "Rapport").Value,
                                .Manquant = d.Element(fTcx + "Manquant").Value,
                                .TexteManquant = d.Element(fTcx + "TexteManquant").Value,
                                .DefautZone = d.Element(fTcx + "DefautZone").Value,
                                .DefautPolygone = d.Element(fTcx + "DefautPolygone").Value,
                                .DefautBord = d.Element(fTcx + "DefautBord").Value,
                                .DefautPuce = d.Element(fTcx + "DefautPuce").Value}),
                           .Selections = (From s In c.Elements(fTcx + "Selection") Select New MyCarteSelectionXMLHelper With {
                                .SelectionBack = s.Element(fTcx + "SelectionBack").Value,
                                .SelectionPuce = s.Element(fTcx + "SelectionPuce").Value,
                                .SelectionBord = s.Element(fTcx + "SelectionBord").Value,
                                .SurvolBack = s.Element(fTcx + "SurvolBack").Value,
                                .SurvolPuce = s.Element(fTcx + "SurvolPuce").Value,
                                .SurvolBord = s.Element(fTcx + "SurvolBord").Value}),
                           .Schemas = (From s In c.Elements(fTcx + "Schemas") Select New MyCarteSchemaXMLHelper With {
                                .SchemaCouleur = s.Element(fTcx + "SchemaCouleurDefaut").Value,
                                .SchemaPuce = s.Element(fTcx + "SchemaPuceDefaut").Value,
                                .SchemaBordure = CStr(s.Element(fTcx + "SchemaBordureDefaut")),
                                .SchemaFlux = s.Element(fTcx + "SchemaCouleurDefautFlux").Value,
                                .SchemaReseau = s.Element(fTcx + "SchemaCouleurDefautReseaux").Value}),
                           .Bounds = (From b In c.Elements(fTcx + "Bounds") Select New MyCarteBoundsXMLHelper With {
                                .X = b.Element(fTcx + "X").Value, .Y = b.Element(fTcx + "Y").Value,
                                .Width = b.Element(fTcx + "Width").Value, .Height = b.Element(fTcx + "Height").Value}),
                           .LL = (From l In c.Elements(fTcx + "LL") Select New MyCarteBoundsXMLHelper With {
                                .X = l.Element(fTcx + "Longitude1").Value, .Y = l.Element(fTcx + "Latitude1").Value,
                                .ZoomLevel = l.Element(fTcx + "ZoomLevel").Value}),
                           .Size = (From s In c.Elements(fTcx + "Size") Select New MyCarteSizeXMLHelper With {
                                .X = s.Element(fTcx + "Width").Value, .Y = s.Element(fTcx + "Height").Value}),
                           .Keys = (From k In c.Elements(fTcx + "Keys") Select New MyCarteKeysXMLHelper With {
                                .HereApiCode = k.Element(fTcx + "HereApiCode").Value,
                                .HereApiID = k.Element(fTcx + "HereApiID").Value,
                                .GoogleApiKey = k.Element(fTcx + "GoogleApiKey").Value,
                                .MapQuestApiKey = k.Element(fTcx + "MapQuestApiKey").Value}),
                           .ToolsSelection = GetToolLocation(c, fTcx, "ToolsSelection"),
                           .ToolsDiagrammes = GetToolLocation(c, fTcx, "ToolsDiagrammes"),
                           .ToolsZoom = GetToolLocation(c, fTcx, "ToolsZoom"),
                           .ToolsDistance = GetToolLocation(c, fTcx, "ToolsDistance"),
                           .ToolsStats = GetToolLocation(c, fTcx, "ToolsStats"),
                           .ToolsRechercheDonnees = GetToolLocation(c, fTcx, "ToolsRechercheDonnees"),
                           .ToolsCalques = GetTool(c, fTcx, "ToolsCalques"),
                           .ToolsDonnees = GetTool(c, fTcx, "ToolsDonnees"),
                           .ToolsDonneesPanel = GetTool(c, fTcx, "ToolsDonneesPanel"),
                           .ToolsDonneesEditeurLigne = GetTool(c, fTcx, "ToolsDonneesEditeurLigne")}

        ' Each Carte found is applied in document order, so when there are several, the last one's
        ' values win for every section it contains, and a section it lacks leaves the earlier
        ' values in place.
        For Each h As MyCarteXMLHelper In lstCarte
            For Each f In h.Fond
                FondCarteDefaut = f.FondCarte
                OpenRaster = f.OpenRaster
                ' Boolean.TryParse sets the flag to False on text it cannot read, such as "" or
                ' "1", rather than keeping the previous value.
                Boolean.TryParse(f.IsFond, IsFond)
                Boolean.TryParse(f.IsRaster, IsRaster)
            Next
            For Each d In h.Defauts
                ' Unlike the numeric and flag fields, these strings are copied as read, so an
                ' empty element gives an empty preset name, not the declared default such as
                ' "Defaut".
                BackArrierePlan = d.ArrierePlan : BackCadre = d.Cadre : Legende = d.Legende : Fiches = d.Fiches
                Etiquette = d.Etiquette : BackRapport = d.Rapport : BackMissing = d.Manquant : mAPTEXTManquant = d.TexteManquant
                DefautZone = d.DefautZone : DefautPolygone = d.DefautPolygone : DefautBord = d.DefautBord : DefautPuce = d.DefautPuce
            Next
            For Each s In h.Selections
                SelectionBack = s.SelectionBack : SelectionPuce = s.SelectionPuce : SelectionBord = s.SelectionBord
                SurvolBack = s.SurvolBack : SurvolPuce = s.SurvolPuce : SurvolBord = s.SurvolBord
            Next
            For Each s In h.Schemas
                SchemaCouleurDefaut = s.SchemaCouleur : SchemaPuceDefaut = s.SchemaPuce
                ' CStr on a missing XElement gives Nothing instead of throwing, which is what
                ' allows this one setting to be absent; an element that is present but empty still
                ' overwrites the field with "".
                If s.SchemaBordure IsNot Nothing Then SchemaBordureDefaut = s.SchemaBordure
                SchemaCouleurDefautFlux = s.SchemaFlux : SchemaCouleurDefautReseaux = s.SchemaReseau
            Next
            For Each b In h.Bounds
                ' Integer.TryParse writes 0 into the field when the text is not a whole number,
                ' for example "12.5" or "". A damaged Bounds section can therefore leave a map 0
                ' wide instead of the 1140 default.
                Integer.TryParse(b.X, CarteLeft) : Integer.TryParse(b.Y, CarteTop)
                Integer.TryParse(b.Width, CarteWidth) : Integer.TryParse(b.Height, CarteHeight)
            Next
            For Each l In h.LL
                ' LL is read through the same helper type as Bounds, with X holding Longitude1 and
                ' Y holding Latitude1. An unreadable value sets Lon1, Lat1 or zLevel to 0; for
                ' example, "abc" for ZoomLevel gives level 0 instead of 7.
                Single.TryParse(l.X, Lon1) : Single.TryParse(l.Y, Lat1) : Single.TryParse(l.ZoomLevel, zLevel)
            Next
            For Each s In h.Size
                ' The Width and Height of Size fill the frame fields, not the map, whose size
                ' comes from Bounds.
                Integer.TryParse(s.X, CadreWidth) : Integer.TryParse(s.Y, CadreHeight)
            Next
            For Each k In h.Keys
                ' The keys are copied without any check, so an empty element clears a key that was
                ' set before.
                HereApiCode = k.HereApiCode : HereApiID = k.HereApiID : GoogleApiKey = k.GoogleApiKey : MapQuestApiKey = k.MapQuestApiKey
            Next
            ' The tool queries from GetToolLocation and GetTool are evaluated inside these calls,
            ' so a section missing X, Y, Width, Height or Visible throws only here, after every
            ' other section of this Carte has been copied into the fields.
            SetToolLocation(h.ToolsSelection, ToolSelectionLocation, ToolSelectionVisible)
            SetToolLocation(h.ToolsDiagrammes, ToolDiagrammesLocation, ToolDiagrammesVisible)
            SetToolLocation(h.ToolsZoom, ToolZoomLocation, ToolZoomVisible)
            SetToolLocation(h.ToolsDistance, ToolDistanceLocation, ToolDistanceVisible)
            SetToolLocation(h.ToolsStats, ToolStatsLocation, ToolStatsVisible)
            SetToolLocation(h.ToolsRechercheDonnees, ToolRechercheDonneesLocation, ToolRechercheDonneesVisible)
            SetTool(h.ToolsCalques, ToolCalquesLocation, ToolCalquesVisible)
            SetTool(h.ToolsDonnees, ToolDonneesLocation, ToolDonneesVisible)
            SetTool(h.ToolsDonneesPanel, ToolDonneesPanelLocation, ToolDonneesPanelVisible)
            SetTool(h.ToolsDonneesEditeurLigne, ToolDonneesEditeurLigneLocation, ToolDonneesEditeurLigneVisible)
        Next
    End Sub

    ''' <summary>
    ''' Returns one helper per child named Nom, holding the raw X, Y and Visible text. The query is
    ''' deferred, so c is only read when SetToolLocation walks the result.
    ''' </summary>
    Private Shared Function GetToolLocation(c As XElement, fTcx As XNamespace, Nom As String) As IEnumerable(Of MyCarteToolLocationXMLHelper)
        Return From t In c.Elements(fTcx + Nom) Select New MyCarteToolLocationXMLHelper With {
                   .X = t.Element(fTcx + "X").Value, .Y = t.Element(fTcx + "Y").Value, .Visible = t.Element(fTcx + "Visible").Value}
    End Function

    ''' <summary>
    ''' Same as GetToolLocation, but also takes Width and Height, for tool windows whose saved
    ''' location is a Rectangle.
    ''' </summary>
    Private Shared Function GetTool(c As XElement, fTcx As XNamespace, Nom As String) As IEnumerable(Of MyCarteToolXMLHelper)
        Return From t In c.Elements(fTcx + Nom) Select New MyCarteToolXMLHelper With {
                   .X = t.Element(fTcx + "X").Value, .Y = t.Element(fTcx + "Y").Value,
                   .Width = t.Element(fTcx + "Width").Value, .Height = t.Element(fTcx + "Height").Value,
                   .Visible = t.Element(fTcx + "Visible").Value}
    End Function

    ''' <summary>
    ''' Location and Visible are the Carte fields themselves, passed ByRef, so they change only when
    ''' a matching section exists, and with several sections the last one wins. Example: X "40" and
    ''' Y "abc" give Point(40, 0), because TryParse leaves 0 on failure.
    ''' </summary>
    Private Shared Sub SetToolLocation(Tools As IEnumerable(Of MyCarteToolLocationXMLHelper), ByRef Location As Point, ByRef Visible As Boolean)
        For Each t In Tools
            Dim x, y As Integer
            Integer.TryParse(t.X, x) : Integer.TryParse(t.Y, y)
            Location = New Point(x, y)
            Boolean.TryParse(t.Visible, Visible)
        Next
    End Sub

    ''' <summary>
    ''' Works like SetToolLocation, but for Rectangle fields. Example: X "10", Y "20", Width "300"
    ''' and Height "" give Rectangle(10, 20, 300, 0), a window with zero height.
    ''' </summary>
    Private Shared Sub SetTool(Tools As IEnumerable(Of MyCarteToolXMLHelper), ByRef Location As Rectangle, ByRef Visible As Boolean)
        For Each t In Tools
            Dim x, y, w, h As Integer
            Integer.TryParse(t.X, x) : Integer.TryParse(t.Y, y) : Integer.TryParse(t.Width, w) : Integer.TryParse(t.Height, h)
            Location = New Rectangle(x, y, w, h)
            Boolean.TryParse(t.Visible, Visible)
        Next
    End Sub


End Class
End Namespace
