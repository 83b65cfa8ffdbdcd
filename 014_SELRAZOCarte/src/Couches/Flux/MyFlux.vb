' Keeps a serializable collection of MyFlu items as one map layer, with its style, discretisation,
' graph and label settings, and saves and restores that layer as XML. GetXML writes the layer
' settings and the map labels owned by the layer. It then writes only the items whose background
' or labels differ from what the layer itself would give them. SetXML rebuilds the layer from such
' a node: it loads the geometry file through MyMSH and copies its items, projection, table and
' spatial index. It then restores the ID and value variables, the intervals, the graphs, the
' labels and the per-item overrides. SetXMLStyle reapplies the same style settings to items
' already loaded. Items can be found by list position, by ID or by their position in the source
' file.
#Region "Imports"
Imports SELRAZO.Carte.Outils
Imports SELRAZO.Config
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.Structures
Imports SELRAZO.Data
Imports SELRAZO.Geocodage
Imports SELRAZO.Geocodage.Fonctions
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Couches.Symbole
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Utilities.String
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Formats.XMLAPP
Imports SELRAZO.Utilities.Kernel
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Outils.String
Imports System.IO
Imports SELRAZO.Config.MyXML
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
#End Region

Namespace Couches.Flux

#Region "Declarations"
<Serializable()> Partial Public Class MyFlux
    Inherits System.Collections.CollectionBase
    Implements System.ICloneable, Divers.ICalque, System.IDisposable, Divers.IDiscretisable, Divers.IAttributable, Divers.ILegendable, Divers.IEtiquettable, Base.Divers.IRapportable, ICoucheMSH, Divers.IProjectable, Divers.IRequetable, System.Runtime.Serialization.ISerializable

#Region "Declarations Additionelles Thèmes"
    ''' <summary>
    ''' Variables known to the layer; SetXML fills it from the table's attribute variables, and it
    ''' is handed to mGraphs before graph settings are read.
    ''' </summary>
    Public Vars As New MyVariables
#End Region

#Region "Declarations Calque"
    'Nom du calque
    Public mNom As String

    'LabelCouche de la couche
    Public mLabelCouche As String

    'Affichage de la couche
    Public mIsCoucheVisible As Boolean = True
#End Region

#Region "Declarations ICoucheMSH"
    Public PathTaSELRAZO As String
    Public LibTaSELRAZO As String
    Public NomFicTaSELRAZO As String

    'Objet Table Flux
    <NonSerializedAttribute()> <NonSerialisable()> Public mIsOpenPTS As Boolean = False
    <NonSerializedAttribute()> <NonSerialisable()> Public TaSELRAZO As MyTable

    'Objet carte parent
    <NonSerializedAttribute()> <NonSerialisable()> Public oC As MyCartes

    'Fichier de la couche Flux
    Public FichierSourceMSH As String

    'Objet MSH
    <NonSerializedAttribute()> <NonSerialisable()> Public MSH As MyMSH
#End Region

#Region "Declaration Divers.IDiscretisable"
    'Variable graph en cours
    Public mGraphs As New MyGraphs
#End Region

#Region "Geoprojection"
    ''' <summary>
    ''' Copied from the layer loaded by MyMSH in SetXML.
    ''' </summary>
    Public mProjection As GeoProjections.IProjection
#End Region

#Region "IDIndex"
    ''' <summary>
    ''' An index of -1 means no variable is chosen; mValeurIndex above -1 enables theme restoration
    ''' in SetXML and SetXMLStyle and class lookup in HasBackgroundChanged. Values are written with
    ''' ToString and read back with Integer.Parse.
    ''' </summary>
    Public mIDIndex As Single = -1
    Public mIDOriIndex As Single = -1
    Public mIDDestIndex As Single = -1
    Public mValeurIndex As Single = -1
    ''' <summary>
    ''' Chooses between numeric interval matching and categorical matching, both when restoring and
    ''' in HasBackgroundChanged.
    ''' </summary>
    Public mValueType As Fonctions.TypeValeur = TypeValeur.Numerique
#End Region

#Region "Discretisation Branches"
    ''' <summary>
    ''' Classes and their legends; the Legende property exposes mInterval.mLegends directly, and
    ''' both XML readers clear it first.
    ''' </summary>
    Public mInterval As New MyIntervals
    ''' <summary>
    ''' Default schemes come from the map configuration; SetXML and SetXMLStyle overwrite them from
    ''' saved values.
    ''' </summary>
    Public mSchemaCouleur As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefautFlux
    Public mSchemaPuce As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaPuceDefaut
    Public mSchemaBordure As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaBordureDefaut
    Public mTypeDeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Couleurs
#End Region

#Region "Analyse"
    'Declarations des variables Analyse Flux
    Public Enum TypeAnalyse
        Proportionnelle = 1
        Uniforme = 2
    End Enum
    ''' <summary>
    ''' Starts as proportional analysis.
    ''' </summary>
    Public mTypeAnalyse As MyFlux.TypeAnalyse = MyFlux.TypeAnalyse.Proportionnelle
#End Region

#Region "Remplissage"

    ''' <summary>
    ''' Layer-wide default background; it is used whenever no class applies or the matching legend
    ''' is a symbol.
    ''' </summary>
    Public mBack As New MyPathBackground
#End Region

#Region "Trait"
    ''' <summary>
    ''' Line drawing defaults; the start cap, end cap and line type are taken from the map
    ''' configuration.
    ''' </summary>
    Public Tension As Single = 0.5
    Public VitesseRetrecissement As Integer = 3
    Public DashStyle As System.Drawing.Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
    Public StartCap As System.Drawing.Drawing2D.LineCap = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXStartCap
    Public EndCap As System.Drawing.Drawing2D.LineCap = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXEndCap
    Public DashCap As System.Drawing.Drawing2D.DashCap = Drawing2D.DashCap.Round
    Public LineJoin As System.Drawing.Drawing2D.LineJoin = Drawing2D.LineJoin.Round
    Public TypeDeLigne As MyFlu.TypeLigneEnum = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXTypeDeLigne
#End Region

#Region "Liens Vers Vecteurs"
    'Declaration De la variable Type De Liaison FluxORI
    Public TypeDeFluORI As TypeDeParent = TypeDeParent.Carte
    'Declaration De la variable Type De Liaison FluxDEST
    Public TypeDeFluDEST As TypeDeParent = TypeDeParent.Carte
#End Region

#Region "GROUP"

    ''Declaration De la variable Groupe Origine
    Public GRORI As String
    ''Declaration De la variable Groupe Destination
    Public GRDEST As String
#End Region

#Region "Stats"
    'Declaration des variables Stats
    Public Stat As New MyStat
#End Region

#Region "InformationsBulles"
    Public IsValeur As Boolean = False
    Public mBulle As New MyCarte.MyInfoBulle
#End Region

#Region "Rapports"
    Public mRapportStat As New MyRapportStatistiques
#End Region

#Region "DistanceBorneDessin"
    Public CBounds As MyRectangleF
    Public OrigineBounds As MyRectangleF
    ''' <summary>
    ''' Zoom range defaults to 0 through 100000000.
    ''' </summary>
    Public mZoomLimiteSup As Double = 100000000
    Public mZoomLimiteInf As Double = 0
#End Region

#Region "DataView"
    <NonSerialized()>
    <NonSerialisable()> Private mDV As DatabaseDonneeView = Nothing
#End Region

#Region "TreeQuadIndex"
    ''' <summary>
    ''' Spatial index taken over from the layer loaded in SetXML rather than rebuilt.
    ''' </summary>
    Private mTreeQuad As MyQuadTripointIndex(Of Parseur.GeoProjections.IQuadObject)
#End Region

#Region "VSimples"
    Private LQE As New Hashtable
    Private LTE As New Hashtable
#End Region

#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Gives the background the configured flow colour as both colours, the configured maximum and
    ''' minimum widths, and spacings of 30, 30 and 15, then sets the legend type.
    ''' </summary>
    Public Sub New()
        mBack.Back.Col1 = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXCouleur
        mBack.Back.Col2 = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXCouleur
        mBack.Bord.DWidth1 = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMax
        mBack.Bord.DWidth2 = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMin
        mBack.Bord.Espace1 = 30
        mBack.Bord.Espace2 = 30
        mBack.Bord.EspaceDot = 15
        SetLegendeType()
    End Sub

#End Region

#Region "Sauvegarde MyXML"


    'Get XML
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

        ' ch holds one tab per level for the Flux tags; ch1 is one tab deeper for an empty
        ' Intervalles element, e.g. niveau 2 gives two tabs and three tabs.
        Dim ch As String
        Dim s As New StringBuilder
        ch = ""
        For i = 1 To niveau
            ch = ch & vbTab
        Next
        Dim ch1 As String = ch & vbTab

        ' The XML declaration is only written for a top-level document.
        If IsHeader Then
            s.Append("<?xml version='1.0' encoding='UTF-8'?>")
            s.Append(vbCrLf)
            s.Append(vbCrLf)
        End If
        ' The name attribute is written as is, while the label goes through GetXMLString.
        s.Append(ch + "<Flux Nom='" & mNom & "'>")
        s.Append(vbCrLf)
        SetBalise(s, niveau + 1, "Libelle", GetXMLString(mLabelCouche))
        ' The background is written at a fixed indent level of 2, whatever niveau is.
        s.Append(mBack.GetXML(False, 2))
        SetBalise(s, niveau + 1, "SchemaCouleur", mSchemaCouleur)
        SetBalise(s, niveau + 1, "SchemaPuce", mSchemaPuce)
        SetBalise(s, niveau + 1, "SchemaBordure", mSchemaBordure)
        SetBalise(s, niveau + 1, "TypeSchema", mTypeDeSchema.ToString)
        ' The source file is stored in library-dot-name form; SetXML turns it back into a path
        ' with RenvoiFichier and ".msh".
        If TableSELRAZO IsNot Nothing Then
            SetBalise(s, niveau + 1, "Fichier", Get_Librairie_Dot_Nom_FromFile(FichierSourceMSH))
        End If
        SetBalise(s, niveau + 1, "IDIndex", mIDIndex.ToString)
        SetBalise(s, niveau + 1, "ValeurType", mValueType.ToString)
        SetBalise(s, niveau + 1, "ValeurIndex", mValeurIndex.ToString)

        ' An empty Intervalles element is written when there are no classes, so the saved node
        ' still has that element.
        If mInterval IsNot Nothing Then
            If mInterval.Count > 0 Then
                s.Append(mInterval.GetXML(False, niveau + 1))
            Else
                s.Append(ch1 & "<Intervalles />")
                s.Append(vbCrLf)
            End If
        Else
            s.Append(ch1 & "<Intervalles />")
            s.Append(vbCrLf)
        End If

        s.Append(mGraphs.GetXML(False, niveau + 1))

        'Sauvegarde des étiquettes atachés à l'objet Bch
        SetBaliseOuvre(s, niveau + 1, "Etiquettes")
        ' Scans every label of the map and keeps those whose parent layer name equals this layer's
        ' name.
        Dim D As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator
        While D.MoveNext()
            Dim Debut As DictionaryEntry = D.Current
            Dim Et As MyEtiquette = Debut.Value
            Dim oP As Divers.IEtiquettable = Et.ParentObjet
            If oP.NomCouche = NomCouche Then
                s.Append(Et.GetXML(False, niveau + 2))
            End If
        End While
        SetBaliseFerme(s, niveau + 1, "Etiquettes")

        ' Items matching the layer default in both background and labels are skipped; j is passed
        ' so a saved item can be matched back by position on reload.
        Dim Fx As MyFlu
        For j As Integer = 0 To Count - 1
            Fx = Item(j)
            If HasBackgroundChanged(Fx) Or HasEtiquetteChanged(Fx) Then
                s.Append(Fx.GetXML(False, niveau + 1, j))
            End If
        Next

        SetBaliseFerme(s, niveau, "Flux")

        Return s.ToString
    End Function

    ''' <summary>
    ''' Reapplies saved style to a layer whose items are already loaded. Unlike SetXML it keeps the
    ''' items and reads no Fichier, IDIndex or ValeurType, so the current mIDIndex, mValeurIndex and
    ''' mValueType drive the theme.
    ''' </summary>
    Public Sub SetXMLStyle(ByVal It2 As XPathNodeIterator)
        mInterval.Clear()
        'Lecture Background
        Dim It As XPathNodeIterator = It2.Current.Select("Background")
        ' Background, SchemaCouleur and SchemaBordure are read without checking MoveNext, whereas
        ' SchemaPuce and TypeSchema keep their current values when absent.
        It.MoveNext()
        mBack.SetXML(It)
        'Lecture Schemas
        It = It2.Current.Select("SchemaCouleur")
        It.MoveNext()
        mSchemaCouleur = It.Current.Value

        It = It2.Current.Select("SchemaPuce")
        If It.MoveNext Then
            mSchemaPuce = It.Current.Value
        End If

        It = It2.Current.Select("SchemaBordure")
        It.MoveNext()
        mSchemaBordure = It.Current.Value

        It = It2.Current.Select("TypeSchema")
        If It.MoveNext Then
            ' The schema type name is matched case-insensitively.
            mTypeDeSchema = [Enum].Parse(GetType(TypeDeSchemaEnum), It.Current.Value, True)
        End If
        ' Pushes the layer style to every item before the theme is reapplied on top.
        ChangeProprietesItems()

        If TableSELRAZO IsNot Nothing Then

            ' The ID variable is set by name when the table knows the index, otherwise by raw
            ' index.
            Dim Vms As MyVariable = TableSELRAZO.VariablesAttributs(mIDIndex)
            If Vms IsNot Nothing Then
                SetIDVar(Vms.Nom)
            Else
                SetIDIndex(mIDIndex)
            End If
            If mValeurIndex > -1 Then
                Vms = TableSELRAZO.VariablesAttributs(mValeurIndex)
                If Vms IsNot Nothing Then
                    If mValueType = TypeValeur.Categorielle Then
                        SetCategorieVar(Vms.Nom, False, False)
                    Else
                        SetValeurVar(Vms.Nom, False, False)
                    End If
                    ' Saved intervals are loaded twice around a second Set...Var call: first with
                    ' False, then with True, after which the classes are applied to the items
                    ' without redrawing.
                    It = It2.Current.Select("Intervalles")
                    'DISCRETISATION SANS REDRAW
                    If It.MoveNext Then
                        mInterval.SetXML(It, False)
                        If mValueType = TypeValeur.Categorielle Then
                            SetCategorieVar(Vms.Nom, False, False)
                        Else
                            SetValeurVar(Vms.Nom, False, False)

                        End If

                        mInterval.SetXML(It, True)
                        If mValueType = TypeValeur.Categorielle Then
                            AppliquerCategoriesSansRedraw()
                        Else
                            AppliquerIntervallesSansRedraw()
                        End If
                    End If
                Else
                    If mValueType = TypeValeur.Categorielle Then
                        SetCategorieIndex(mValeurIndex)
                    Else
                        SetValeurIndex(mValeurIndex)
                    End If

                End If
            End If

            ' mGraphs needs Vars before reading its settings; statistics are recomputed
            ' afterwards.
            It = It2.Current.Select("Graphs")
            If It.MoveNext Then
                mGraphs.Vars = Vars
                mGraphs.SetXMLStyle(It)
                CalculeSTATS()
            End If

            ' Saved labels are matched by order: the nth Etiquette node goes to the nth map label
            ' whose parent is this layer, in dictionary enumeration order.
            It = It2.Current.Select("Etiquettes")
            If It.MoveNext Then
                Dim IEt As XPathNodeIterator = It.Current.Select("Etiquette")
                Dim Enu As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator
                While Enu.MoveNext()
                    Dim Deb As DictionaryEntry = Enu.Current
                    Dim Et As MyEtiquette = Deb.Value
                    If Et.ParentObjet Is Me Then
                        If IEt.MoveNext Then
                            Dim NE As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                            NE.SetXML(IEt)
                            ' Properties are copied from a temporary label built from the XML, but
                            ' the existing macro text is put back so it survives the restyle.
                            Dim Macro As String = Et.MacroTexte
                            Et.GetProprietesFrom(NE)
                            Et.MacroTexte = Macro
                            ' The label's new properties and relative position are copied to every
                            ' item's label with the same ID.
                            ChangeProprietesItemsEtiquettes(Et.ID)
                            For Index As Integer = 0 To CountEtiquette - 1
                                ItemEtiquette(Et.ID, Index).PositionRelative = Et.PositionRelative
                            Next
                        End If
                    End If
                End While
            End If
        End If

    End Sub

    ''' <summary>
    ''' Full restore: clears the items, then reads name, label and style. If the Fichier element or
    ''' the file itself is absent, it stops there, leaving no items and no theme.
    ''' </summary>
    Public Sub SetXML(ByVal It2 As XPathNodeIterator)
        Clear()
        NomCouche = It2.Current.GetAttribute("Nom", "")
        mInterval.Clear()
        Dim It As XPathNodeIterator = It2.Current.Select("Libelle")
        If It.MoveNext Then
            LabelCouche = It.Current.Value
        End If

        It = It2.Current.Select("Background")
        It.MoveNext()
        mBack.SetXML(It)

        It = It2.Current.Select("SchemaCouleur")
        It.MoveNext()
        mSchemaCouleur = It.Current.Value

        It = It2.Current.Select("SchemaBordure")
        It.MoveNext()
        mSchemaBordure = It.Current.Value

        It = It2.Current.Select("SchemaPuce")
        If It.MoveNext Then
            mSchemaPuce = It.Current.Value
        End If

        It = It2.Current.Select("TypeSchema")
        If It.MoveNext Then
            mTypeDeSchema = [Enum].Parse(GetType(TypeDeSchemaEnum), It.Current.Value, True)
        End If

        It = It2.Current.Select("Fichier")
        If It.MoveNext Then
            Dim Fichier As String = It.Current.Value
            Fichier = RenvoiFichier(Fichier, ".msh")
            If IO.File.Exists(Fichier) Then
                Dim M As New MyMSH
                ' MyMSH loads the file into a MyFlux exposed as IA, whose projection, source name,
                ' table and items are taken over here.
                M.Lance(oC, Fichier, NomCouche)
                Dim Cou As MyFlux = M.IA

                mProjection = Cou.mProjection
                FichierSourceMSH = Cou.FichierSourceMSH
                TableSELRAZO = Cou.TableSELRAZO

                For i = 0 To Cou.Count - 1
                    ' Each loaded item is added with both flags False.
                    AddMSH(Cou.Item(i), False, False)
                Next

                mTreeQuad = M.IA.TreeQuadIndex
                ' The parent map must be set before ChangeProprietesItems pushes the layer style
                ' onto the newly added items.
                SetParentCarte(oC)
                ChangeProprietesItems()
                ' Removes any entry under this layer's name from the map's mCercles collection.
                oC.mCercles.Remove(NomCouche)
                Vars.AddImport(TableSELRAZO.VariablesAttributs())

                'Lecture Theme
                It = It2.Current.Select("IDIndex")
                It.MoveNext()
                ' IDIndex is required here; a missing or non-numeric value makes the parse throw.
                mIDIndex = Integer.Parse(It.Current.Value)
                Dim Vms As MyVariable = TableSELRAZO.VariablesAttributs(mIDIndex)
                If Vms IsNot Nothing Then
                    SetIDVar(Vms.Nom)
                Else
                    SetIDIndex(mIDIndex)
                End If

                'Lecture Type de valeur
                It = It2.Current.Select("ValeurType")
                It.MoveNext()
                ' Unlike TypeSchema, this parse is case-sensitive.
                mValueType = [Enum].Parse(GetType(Fonctions.TypeValeur), It.Current.Value)

                It = It2.Current.Select("ValeurIndex")
                It.MoveNext()
                mValeurIndex = Integer.Parse(It.Current.Value)
                ' With -1 no theme is restored and the intervals are not read.
                If mValeurIndex > -1 Then
                    Vms = TableSELRAZO.VariablesAttributs(mValeurIndex)
                    If Vms IsNot Nothing Then
                        If mValueType = TypeValeur.Categorielle Then
                            SetCategorieVar(Vms.Nom, False, False)
                        Else
                            SetValeurVar(Vms.Nom, False, False)
                        End If
                        It = It2.Current.Select("Intervalles")
                        'DISCRETISATION SANS REDRAW
                        If It.MoveNext Then
                            mInterval.SetXML(It, False)
                            If mValueType = TypeValeur.Categorielle Then
                                SetCategorieVar(Vms.Nom, False, False)
                            Else
                                SetValeurVar(Vms.Nom, False, False)
                            End If
                            mInterval.SetXML(It, True)
                            If mValueType = TypeValeur.Categorielle Then
                                AppliquerCategoriesSansRedraw()
                            Else
                                AppliquerIntervallesSansRedraw()
                            End If
                        End If
                    Else
                        ' When the table has no variable at that index, the raw index is used and
                        ' the saved intervals are ignored.
                        If mValueType = TypeValeur.Categorielle Then
                            SetCategorieIndex(mValeurIndex)
                        Else
                            SetValeurIndex(mValeurIndex)
                        End If
                    End If
                End If

                It = It2.Current.Select("Graphs")
                If It.MoveNext Then
                    mGraphs.Vars = Vars
                    mGraphs.SetXML(It)
                    CalculeSTATS()
                End If

                ' Unlike SetXMLStyle, each saved label is created anew, named from its Nom
                ' attribute, parented to this layer and added to the map's labels.
                It = It2.Current.Select("Etiquettes")
                If It.MoveNext Then
                    Dim IEt As XPathNodeIterator = It.Current.Select("Etiquette")
                    While IEt.MoveNext
                        Dim NomE As String = IEt.Current.GetAttribute("Nom", "")
                        Dim E As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                        E.mNom = NomE
                        E.SetXML(IEt)
                        E.ParentObjet = Me
                        oC.mEtiquettes.Add(NomE, E)
                    End While

                End If

                ' Per-item overrides: nodes without an Index attribute, or with an index not below
                ' Count, are skipped.
                Dim C As Integer = 0
                It = It2.Current.Select("Cercle")
                While It.MoveNext
                    Dim Index As String = It.Current.GetAttribute("Index", "")
                    If Index <> "" Then
                        Dim i As Integer = Integer.Parse(Index)
                        If i < Count Then
                            Item(i).SetXML(It)
                            C = C + 1
                        End If
                    End If
                End While
            End If
        End If

    End Sub
    ''' <summary>
    ''' Works out the background the layer's theme would give the item and reports True when the
    ''' item's own background differs or none was found; otherwise it falls through and returns the
    ''' default False. Numeric values take the first class with VraiMin &lt;= value &lt; VraiMax:
    ''' with classes [0,10) and [10,20), 10 takes the second legend, while 20 matches none and keeps
    ''' mBack.
    ''' </summary>
    Public Function HasBackgroundChanged(ByVal Ob As MyFlu) As Boolean
        Dim Ba As MyPathBackground = mBack
        If mValeurIndex > -1 Then
            If mValueType = Fonctions.TypeValeur.Numerique Then
                Dim IsSym As Boolean = False
                If mInterval.Count > 0 Then
                    ' Only the first legend decides whether missing values use mBack or the
                    ' missing-value background.
                    IsSym = CType(mInterval.mLegends(0), MyLegend).IsSymbole
                End If
                If Not Ob.mIsMissing Then
                    Dim Max As Double
                    Dim Min As Double
                    For Index As Integer = 0 To mInterval.Count - 1
                        Min = mInterval.Item(Index).Stat.VraiMin
                        Max = mInterval.Item(Index).Stat.VraiMax
                        If Ob.mValeur >= Min And Ob.mValeur < Max Then
                            If Not CType(mInterval.mLegends(Index), MyLegend).IsSymbole Then
                                Ba = CType(mInterval.mLegends(Index), MyLegend).mLeg.mBack
                            Else
                                Ba = mBack
                            End If
                            Exit For
                        End If
                    Next
                Else
                    If IsSym Then
                        Ba = mBack
                    Else
                        Ba = mInterval.BackManquant
                    End If
                End If
            ElseIf mValueType = Fonctions.TypeValeur.Categorielle Then
                Dim IsSym As Boolean = False
                ' No Exit For here, so when several classes share the item's category the last one
                ' wins; empty and "," categories are skipped.
                For Index As Integer = 0 To mInterval.Count - 1
                    If mInterval.Item(Index).Categorie <> "" And mInterval.Item(Index).Categorie <> "," Then
                        If mInterval.Item(Index).Categorie = Ob.Categorie Then
                            If Not CType(mInterval.mLegends(Index), MyLegend).IsSymbole Then
                                Ba = CType(mInterval.mLegends(Index), MyLegend).mLeg.mBack
                            Else
                                IsSym = True
                                Ba = mBack
                            End If
                        End If
                    End If

                Next
                ' A missing item gets mBack only if a symbol legend matched above, otherwise the
                ' missing-value background.
                If Ob.mIsMissing Then
                    If IsSym Then
                        Ba = mBack
                    Else
                        Ba = mInterval.BackManquant
                    End If
                End If
            End If
        End If
        ' A Nothing result, such as an unset missing-value background, counts as changed.
        If Ba Is Nothing OrElse Not Ob.mBack.Egale(Ba) Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Compares an item's label with the map label of the same name, by properties and then by
    ''' relative position; a name with no map label counts as unchanged.
    ''' </summary>
    Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
        Dim Et1 As MyEtiquette = oC.mEtiquettes.Item(Nom)
        If Et1 IsNot Nothing Then
            If Not Et1.Egale(Et) Then
                Return True
            ElseIf Not Et1.PositionRelative.Equals(Et.PositionRelative) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' True as soon as any one of the item's labels differs from its map counterpart.
    ''' </summary>
    Public Function HasEtiquetteChanged(ByVal Ob As MyFlu) As Boolean
        Dim D As DictionaryEntry
        Dim EnuE As IDictionaryEnumerator = Ob.mEtiquettes.GetEnumerator
        While EnuE.MoveNext()
            D = EnuE.Current
            If HasEtiquetteChanged(D.Key, D.Value) Then
                Return True
            End If
        End While
        Return False
    End Function

#End Region

#Region "Proprietes"

    Public Property Legende As MyLegends
        Get
            Return mInterval.mLegends
        End Get
        Set(ByVal value As MyLegends)
            mInterval.mLegends = value
        End Set
    End Property

    Public Property LabelCouche As String
        Get
            Return mLabelCouche
        End Get
        Set(ByVal Value As String)
            mLabelCouche = Value
        End Set
    End Property

    Public Property NomCouche As String
        Get
            Return mNom
        End Get
        Set(ByVal Value As String)
            mNom = Value
        End Set
    End Property

#End Region

#Region "Fonctions"
    ''' <summary>
    ''' Always reports True.
    ''' </summary>
    Public ReadOnly Property IsOpenPTS As Boolean Implements ICoucheMSH.IsOpenPTS
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Default property: finds an item by linear search on IndexPostionDansFichier and returns
    ''' Nothing when none matches. The setter writes at list position Index.
    ''' </summary>
    Default Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyFlu
        Get
            Dim i As Integer
            Try
                For i = 0 To Count - 1
                    If Item(i).IndexPostionDansFichier = Index Then
                        Return Item(i)
                    End If
                Next i
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As MyFlu)
            Item(Index) = value
        End Set
    End Property

    ''' <summary>
    ''' Same search as the default property, typed for discretisation.
    ''' </summary>
    Public Property ItemByPositionDansFichier(ByVal Index As Integer) As IItemDiscretisable
        Get
            Dim i As Integer
            Try
                For i = 0 To Count - 1
                    If Item(i).IndexPostionDansFichier = Index Then
                        Return Item(i)
                    End If
                Next i
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As IItemDiscretisable)
            Item(Index) = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the origin point of the item at list position Index, or Nothing when Item finds no
    ''' item there.
    ''' </summary>
    Public Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements Divers.IAttributable.GetPosition
        Dim Fl As MyFlu = Item(Index)
        If Fl IsNot Nothing Then
            Return Fl.GetPtOri
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Returns the list position of the first item with this ID, or -1.
    ''' </summary>
    Public Function GetIndexItem(ByVal ID As String) As Integer Implements Divers.IAttributable.GetIndexItem
        For i = 0 To Count - 1
            If Item(i).ID = ID Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Any exception from the ID lookup yields Nothing.
    ''' </summary>
    Public Property ItemDiscretisation(ByVal ID As String) As IItemDiscretisable
        Get
            Try
                Return Item(ID)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As IItemDiscretisable)
            Item(ID) = value
        End Set
    End Property


    ''' <summary>
    ''' Reads the list directly; an out-of-range index or a wrong type yields Nothing.
    ''' </summary>
    Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable
        Get
            Try
                Return CType(List(Index), IItemDiscretisable)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As IItemDiscretisable)
            List(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' Exact, case-sensitive comparison against each item's mCategorie.
    ''' </summary>
    Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements Divers.IDiscretisable.CategorieExiste
        For i = 0 To Count - 1
            If Item(i).mCategorie = Categorie Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' The getter turns an out-of-range index or a wrong type into Nothing instead of an exception,
    ''' which callers such as GetPosition rely on.
    ''' </summary>
    Public Property Item(ByVal Index As Integer) As MyFlu
        Get
            Try
                Return CType(List(Index), MyFlu)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As MyFlu)
            'Vérifié dans le COLLLECTIONBASE
            List(Index) = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the first item with this ID; the setter replaces every item carrying it.
    ''' </summary>
    Public Property Item(ByVal ID As String) As MyFlu
        Get
            For Each Bc As MyFlu In List
                If Bc.ID = ID Then
                    Return Bc
                End If
            Next
            Return Nothing
        End Get
        Set(ByVal value As MyFlu)
            For i As Integer = 0 To Count - 1
                If Item(i).ID = ID Then
                    List(i) = value
                End If
            Next
        End Set
    End Property
    Public Property CarteBounds As MyRectangleF
        Get
            Return CBounds
        End Get
        Set(ByVal Value As MyRectangleF)
            CBounds = Value
        End Set
    End Property

    ''' <summary>
    ''' The label with this ID on the item at list position Index, or Nothing when the item or label
    ''' lookup fails.
    ''' </summary>
    Public Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements Divers.IEtiquettable.ItemEtiquette
        Get
            Try
                Return Item(Index).mEtiquettes.Item(ID)
            Catch ex As Exception

            End Try
            Return Nothing
        End Get
        Set(ByVal value As IEtiquettes)
            Item(Index).mEtiquettes.Item(ID) = value
        End Set
    End Property

    ''' <summary>
    ''' Equals the item count, since each item holds its own labels; SetXMLStyle loops over it to
    ''' update each item's label.
    ''' </summary>
    Public ReadOnly Property CountEtiquette() As Integer
        Get
            Return Count
        End Get
    End Property
#End Region

End Class

End Namespace
