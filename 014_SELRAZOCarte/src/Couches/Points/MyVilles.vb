' Keeps a layer of point objects (MyVille) in a CollectionBase, together with a data table
' (TaSELRAZO), a .msh source file, discretization classes (mInterval), diagrams, labels and
' statistical reports. SetXML rebuilds the layer from a project XML element by loading the .msh
' through MyMSH, then replays variables, classes, labels and per-point overrides; GetXML writes
' the same element back, and SetXMLStyle reapplies only styles to a layer already loaded.
' Discretization sets mValeurIndex and the items' values, then AppliquerIntervallesSansRedraw or
' AppliquerCategoriesSansRedraw writes each item's puce background or schema symbol. The Redraw
' family renders points, labels, icons, diagrams, legends and reports tile by tile into named
' bitmap layers of the parent map oC, using the quadtree mTreeQuad to pick the items in view.
' Label hit tests read the per-label caches LTE and LQE, so a label must have been redrawn before
' IsOnEtiquette or GetEtiquette can find it.
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Configuration
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Utilities
Imports SELRAZO.Carte.Formats
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Formes.Discretisation
Imports SELRAZO.Data
Imports SELRAZO.Carte.Legendes
Imports System.Drawing.Drawing2D
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Carte.Utilities
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Carte.Couches.Rapports
Imports System.Drawing
Imports SELRAZO.Data.Declarations
Namespace Couches.Points

    <Serializable()> _
    Partial Public Class MyVilles
        Inherits CollectionBase
        Implements ICoucheMSH, ICalque, IDiscretisable, IAttributable, IProjectable, ILegendable, IEtiquettable, IRapportable, IRequetable

        ''' <summary>
        ''' Layer name, exposed as NomCouche; its upper-case form builds the keys of every bitmap
        ''' and dock layer ("GROUPE DE POINTS &lt;NAME&gt;", and so on), so renaming changes which
        ''' layers the Redraw methods find and remove.
        ''' </summary>
        Public mNom As String
        Public mLabelCouche As String
        ''' <summary>
        ''' Read and written through IsCoucheVisible, whose setter also calls SetVisible.
        ''' </summary>
        Public mIsCoucheVisible As Boolean = True
        Public mIs3D As Boolean = False
        ''' <summary>
        ''' Variables of the layer, imported from the table's VariablesAttributs; CalculeSTATS
        ''' stores a statistic on each numeric variable here.
        ''' </summary>
        Public Vars As New Base.Variables.MyVariables
        Public mProjection As IProjection
        ''' <summary>
        ''' Index of the variable used for discretization; -1 means none, and HasBackgroundChanged,
        ''' SetXML and SetXMLStyle skip class handling in that case.
        ''' </summary>
        Public mValeurIndex As Integer = -1
        ''' <summary>
        ''' Chooses between interval classes (Numerique) and category classes (Categorielle); set by
        ''' SetValeurIndex, SetCategorieIndex and ClearValeurs.
        ''' </summary>
        Public mValueType As TypeValeur = TypeValeur.Numerique
        ''' <summary>
        ''' Classes and their legends; an interval covers values from Stat.VraiMin inclusive to
        ''' Stat.VraiMax exclusive.
        ''' </summary>
        Public mInterval As New MyIntervals
        ''' <summary>
        ''' Initial colour and symbol schema names come from the map configuration and are replaced
        ''' when a project or the class dialog gives other names.
        ''' </summary>
        Public mSchemaCouleur As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefaut
        Public mSchemaPuce As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaPuceDefaut
        ''' <summary>
        ''' With Puces, a class is shown through the item's mPuceSchema symbol; with any other
        ''' schema, the item's puce background is replaced by the class legend background.
        ''' </summary>
        Public mTypeDeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Puces
        ''' <summary>
        ''' Full path of the data table; SetLibrairieEtNom derives LibTaSELRAZO and NomFicTaSELRAZO
        ''' from it so OpenPathMIGetMSH can find the table through a library when this path no
        ''' longer exists.
        ''' </summary>
        Public PathTaSELRAZO As String
        Public LibTaSELRAZO As String
        Public NomFicTaSELRAZO As String
        ''' <summary>
        ''' Fields marked NonSerialized are rebuilt at run time: the table is reopened, the reader
        ''' recreated by OpenPTS and oC set by SetParentCarte.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public mIsOpenPTS As Boolean = False
        <NonSerialized(), NonSerialisable()> Public TaSELRAZO As MyTable
        ''' <summary>
        ''' Column index of the identifier variable, -1 when none; stored as Single and turned into
        ''' Integer with CInt wherever it indexes variables.
        ''' </summary>
        Public mIDIndex As Single = -1
        ''' <summary>
        ''' Path of the .msh file the points come from; OpenPTS and ClosePTS act only while this
        ''' file exists.
        ''' </summary>
        Public FichierSourceMSH As String
        ''' <summary>
        ''' Reader of the .msh file, created by OpenPTS and released by ClosePTS.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public MSH As MyMSH
        ''' <summary>
        ''' Parent map; most drawing, label and dialog methods return early or return a default when
        ''' it is Nothing.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> Public oC As MyCartes
        Public mGraphs As New MyGraphs
        Public mRapportStat As New MyRapportStatistiques
        ''' <summary>
        ''' Default puce of the layer; SetProprietesTo gives each item its own clone, so edits here
        ''' reach items only through the ChangeProprietesItems methods.
        ''' </summary>
        Public Puce As New MyPuce
        Public MacroImageFile As String
        Public MacroTextFile As String
        Public MaxSizeInfo As Integer = 200
        ''' <summary>
        ''' Copied from the parent map's Bounds by SetParentCarte and exposed as
        ''' IProjectable.Bounds.
        ''' </summary>
        Public CBounds As MyRectangleF
        Public OrigineBounds As MyRectangleF
        Public IsReflected As Integer
        Public IsRecreerSelrazo As Boolean = False
        ''' <summary>
        ''' Visibility range of the layer in percent of the map zoom; IsDrawableZoom requires
        ''' ZoomFactor * 100 to lie strictly between mZoomLimiteInf and mZoomLimiteSup.
        ''' </summary>
        Public mZoomLimiteSup As Double = 100000000
        Public mZoomLimiteInf As Double = 0
        <NonSerialized(), NonSerialisable()> Private mDV As DatabaseDonneeView
        ''' <summary>
        ''' Spatial index of the items used for hit tests and view culling; it may be Nothing, in
        ''' which case drawing scans every item instead.
        ''' </summary>
        Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)
        ''' <summary>
        ''' Per label ID, the quadtree of label rectangles built by GetQuadEtiquette; each
        ''' rectangle's Row is the item's file position minus one and is used as a list index when
        ''' drawing and hit testing.
        ''' </summary>
        Private LQE As New Hashtable
        ''' <summary>
        ''' Per label ID, the order in which items are placed, from GetTriArrayEtiquette;
        ''' GetQuadEtiquette reads this entry, so it must be stored before the quadtree is built.
        ''' </summary>
        Private LTE As New Hashtable

        ''' <summary>
        ''' Parameterless constructor; the serialization constructor calls it first so field
        ''' initializers run before values are restored.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' similaire à HasTypeChanged
        ''' </summary>
        ''' <param name="Ob"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        ''' <churnote>
        ''' <date>03/09/2008</date>
        ''' <description>init</description>
        ''' </churnote>
        Public Function HasBackgroundChanged(ByVal Ob As MyVille) As Boolean
            ' Works out the background the item would get from the layer defaults and current
            ' classes, then reports whether the item's own background differs; GetXML uses this to
            ' decide which points must be written individually. L starts as the layer puce
            ' background and is replaced only when a class applies.
            Dim L As MyPathBackground = Puce.mPuce.mBack
            'Trouver l'intervalle d appartenance
            If mValeurIndex > -1 Then
                ' The first legend's IsSymbole decides the fallback for missing values: symbol
                ' legends keep the layer background, since the class is then shown through
                ' mPuceSchema.
                If mValueType = TypeValeur.Numerique Then
                    Dim IsSymbole As Boolean = False
                    If mInterval.Count > 0 Then IsSymbole = mInterval.mLegends(0).IsSymbole
                    'Cherche l'intervalle d'appartenance
                    If Ob.mIsMissing = False Then
                        Dim I As Integer
                        Dim Max As Double
                        Dim Min As Double
                        ' Classes are half-open: with intervals [0,10) and [10,20), a value of 10
                        ' falls in the second class; a value of 20 matches none and L stays the
                        ' layer background.
                        For I = 0 To mInterval.Count - 1
                            Min = mInterval(I).Stat.VraiMin
                            Max = mInterval(I).Stat.VraiMax
                            If Ob.mValeur >= Min And Ob.mValeur < Max Then
                                ' A symbol class leaves the puce background at the layer default,
                                ' because the symbol is drawn separately.
                                If mInterval.mLegends(I).IsSymbole = False Then
                                    L = mInterval.mLegends(I).mLeg.mBack
                                Else : L = Puce.mPuce.mBack
                                End If
                                Exit For
                            End If
                        Next
                    Else
                        ' A missing value takes the layer background when the classes use symbols,
                        ' otherwise the intervals' BackManquant.
                        If IsSymbole = True Then
                            L = Puce.mPuce.mBack
                        Else
                            L = mInterval.BackManquant
                        End If
                    End If
                ElseIf mValueType = TypeValeur.Categorielle Then
                    Dim I As Integer
                    Dim IsSymbole As Boolean = False
                    For I = 0 To mInterval.Count - 1
                        ' Categories that are empty or "," are skipped, so items carrying them
                        ' keep the layer background; elsewhere in this class a cell "," is also
                        ' left out of the values.
                        If mInterval(I).Categorie = "" Or mInterval(I).Categorie = "," Then
                        ElseIf mInterval(I).Categorie = Ob.Categorie Then
                            If mInterval.mLegends(I).IsSymbole = False Then
                                L = mInterval.mLegends(I).mLeg.mBack
                            Else
                                IsSymbole = True
                                L = Puce.mPuce.mBack
                            End If
                        End If
                    Next
                    ' A missing value overrides whatever the category loop found.
                    If Ob.mIsMissing = True Then
                        If IsSymbole = True Then
                            L = Puce.mPuce.mBack
                        Else
                            L = mInterval.BackManquant
                        End If
                    End If
                End If
            End If
            ' With no expected background the item is treated as changed, so GetXML writes it.
            If L Is Nothing Then Return True
            ' Egale compares the item's background with the expected one; any difference marks the
            ' item for saving.
            If Not Ob.Puce.mPuce.mBack.Egale(L) Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Vérifie purement que la propriété Etiquette a changé par rapport à 
        ''' l'étiquette par défaut de la couche. Cette test ne vérifie pas le 
        ''' Macro Texte
        ''' </summary>
        ''' <param name="Nom">Nom de l'étiquette de couche</param>
        ''' <param name="Et">Etiquette de la zone</param>
        ''' <returns>True - S'il y a un test</returns>
        ''' <remarks></remarks>
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            ' Looks up the layer label named Nom in the map's label dictionary; the item's label
            ' counts as changed when its style or its relative position differs. When no layer
            ' label has that name the answer is False.
            Dim Eti As MyEtiquette = oC.mEtiquettes.Item(Nom)
            If Not Eti Is Nothing Then
                If Eti.Egale(Et) = False Then Return True
                If Eti.PositionRelative.Equals(Et.PositionRelative) = False Then Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Checks every label the item carries; one differing label is enough to return True, and
        ''' an item without labels returns False.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyVille) As Boolean
            Dim Dic As DictionaryEntry
            For Each Dic In Ob.mEtiquettes
                If HasEtiquetteChanged(Dic.Key, Dic.Value) = True Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Rebuilds the layer from a project XML element. Name, label, puce and schemas are read
        ''' first; everything else is restored only when the Fichier element resolves to an existing
        ''' .msh, which is loaded through a temporary MyMSH whose items are moved into this
        ''' collection.
        ''' </summary>
        Public Sub SetXML(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            'VILLES
            'LES PROPRIETES GENERALES
            Clear()
            'Récupération des propriétés au sein d'une itération
            NomCouche = It2.Current.GetAttribute("Nom", "")
            ' Old classes are dropped before reading so nothing from a previous state survives
            ' when the element has no Intervalles.
            mInterval.Clear()
            Dim It As System.Xml.XPath.XPathNodeIterator
            It = It2.Current.Select("Libelle")
            If It.MoveNext = True Then
                LabelCouche = It.Current.Value
            End If
            It = It2.Current.Select("Puce")
            If It.MoveNext() = True Then
                Puce.mPuce.SetXML(It)
            End If
            It = It2.Current.Select("SchemaCouleur")
            If It.MoveNext = True Then
                mSchemaCouleur = It.Current.Value
            End If
            It = It2.Current.Select("SchemaPuce")
            If It.MoveNext = True Then
                mSchemaPuce = It.Current.Value
            End If
            It = It2.Current.Select("TypeSchema")
            If It.MoveNext = True Then
                ' Case-insensitive parse of the schema type name written by GetXML through
                ' ToString.
                mTypeDeSchema = CType([Enum].Parse(GetType(Divers.TypeDeSchemaEnum), It.Current.Value, True), TypeDeSchemaEnum)
            End If
            It = It2.Current.Select("Fichier")
            If It.MoveNext = True Then
                Dim Fichier As String = It.Current.Value
                Fichier = RenvoiFichier(Fichier, ".msh")
                'Chargement des points
                If IO.File.Exists(Fichier) Then
                    ' MMs.Lance loads the file as a layer in MMs.IA, which is cast to MyVilles;
                    ' projection, source path and table are taken from that loaded layer.
                    Dim MMs As New MyMSH
                    MMs.Lance(oC, Fichier, NomCouche)
                    Dim VillesOuvertes As MyVilles = CType(MMs.IA, MyVilles)
                    mProjection = VillesOuvertes.mProjection
                    FichierSourceMSH = VillesOuvertes.FichierSourceMSH
                    'Ou est la table des données pour l'instant ?
                    TableSELRAZO = VillesOuvertes.TableSELRAZO
                    ' Items are added with neither duplicate removal nor puce copy, so each keeps
                    ' what the loader gave it until ChangeProprietesItems runs.
                    For I As Integer = 0 To VillesOuvertes.Count - 1
                        'Positionnement
                        AddMSH(VillesOuvertes.Item(I), False, False)
                    Next
                    ' The loaded layer's quadtree is reused as is; its objects still point at the
                    ' loaded layer until SetParentCarte repoints their oVs and oC to this one.
                    mTreeQuad = MMs.IA.TreeQuadIndex
                    SetParentCarte(oC)
                    ' Pushes the puce just read from XML onto every item; per-point differences
                    ' come back later from the Point elements.
                    ChangeProprietesItems()
                    'On s'assure de ne pas recreer les objets
                    oC.mVilles.Remove(NomCouche)
                    'Réactualisation des variables
                    Vars.AddImport(TableSELRAZO.VariablesAttributs)
                    ' Run after the variables are imported so the items, legends and graphs are
                    ' bound to the map with the final variable set.
                    SetParentCarte(oC)
                    '---------------------------------------------
                    '  Les critères de restitution
                    '----------------------------------------------------------
                    'Identifiant
                    It = It2.Current.Select("IDIndex")
                    ' IDIndex, ValeurType and ValeurIndex are read without testing MoveNext, so
                    ' the element is expected to carry them; GetXML always writes all three.
                    It.MoveNext()
                    mIDIndex = Integer.Parse(It.Current.Value)
                    ' When a variable exists at the stored index it is selected by name through
                    ' SetIDVar; otherwise SetIDIndex only stores the number and passes it to the
                    ' items.
                    Dim V As Parseur.MyVariable = TableSELRAZO.VariablesAttributs()(CInt(mIDIndex))
                    If V IsNot Nothing Then
                        SetIDVar(V.Nom)
                    Else
                        SetIDIndex(CInt(mIDIndex))
                    End If
                    'Variable de discrétisation
                    It = It2.Current.Select("ValeurType")
                    It.MoveNext()
                    ' The stored type name is parsed case-sensitively here, unlike TypeSchema.
                    mValueType = CInt([Enum].Parse(GetType(TypeValeur), It.Current.Value))
                    It = It2.Current.Select("ValeurIndex")
                    It.MoveNext()
                    mValeurIndex = Integer.Parse(It.Current.Value)
                    ' Class restore order: the intervals are read without their legends, the
                    ' variable is applied without redraw or message, the intervals are read again
                    ' with legends so the saved legends are in place, and finally every item is
                    ' recoloured from them.
                    If mValeurIndex > -1 Then
                        V = TableSELRAZO.VariablesAttributs()(mValeurIndex)
                        If V IsNot Nothing Then
                            It = It2.Current.Select("Intervalles")
                            If It.MoveNext = True Then
                                mInterval.SetXML(It, False)
                                If mValueType = TypeValeur.Categorielle Then
                                    SetCategorieVar(V.Nom, False, False)
                                Else
                                    SetValeurVar(V.Nom, False, False)
                                End If
                                'attention a la legende associé
                                mInterval.SetXML(It, True)
                                If mValueType = TypeValeur.Categorielle Then
                                    AppliquerCategoriesSansRedraw()
                                Else
                                    AppliquerIntervallesSansRedraw()
                                End If
                            End If
                        Else
                            ' Without a variable at that index the classes are not read; only the
                            ' index is applied so the items still get their values.
                            If mValueType = TypeValeur.Categorielle Then
                                SetCategorieIndex(mValeurIndex)
                            Else
                                SetValeurIndex(mValeurIndex)
                            End If
                        End If
                    End If
                    It = It2.Current.Select("Graphs")
                    If It.MoveNext = True Then
                        ' The graphs need the layer's variables before reading their XML;
                        ' CalculeSTATS then fills the numeric statistics they rely on.
                        mGraphs.Vars = Vars
                        mGraphs.SetXML(It)
                        CalculeSTATS()
                    End If
                    'Les etiquettes
                    It = It2.Current.Select("Etiquettes")
                    If It.MoveNext Then
                        Dim Be As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Etiquette")
                        While Be.MoveNext
                            ' Each saved label is recreated through the factory, owned by this
                            ' layer and registered in the map's label dictionary under its saved
                            ' name.
                            Dim mNom As String = Be.Current.GetAttribute("Nom", "")
                            Dim Eti As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                            Eti.mNom = mNom
                            Eti.SetXML(Be)
                            Eti.ParentObjet = Me
                            oC.mEtiquettes.Add(mNom, Eti)
                        End While
                    End If
                    Dim Nb As Integer = 0
                    'Propriétés des items
                    It = It2.Current.Select("Point")
                    ' Point elements carry the list position that GetXML wrote; an empty attribute
                    ' is ignored, and a position at or beyond Count is ignored, which happens when
                    ' the .msh now holds fewer points.
                    While It.MoveNext
                        Dim SIndex As String = It.Current.GetAttribute("Index", "")
                        If Not SIndex = "" Then
                            Dim Index As Integer = Integer.Parse(SIndex)
                            If Index < Me.Count Then
                                Me.Item(Index).SetXML(It)
                                Nb += 1
                            End If
                        End If
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' La table de données est ouverte !
        ''' </summary>
        ''' <param name="It2"></param>
        ''' <remarks></remarks>
        Public Sub SetXMLStyle(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            'VILLES
            'LES PROPRIETES GENERALES
            mInterval.Clear()
            ' Reapplies only the styles of a project element to a layer whose points are already
            ' loaded; no file is opened and no item is added. Puce and SchemaCouleur are read
            ' without testing MoveNext, so the element must contain them.
            Dim It As System.Xml.XPath.XPathNodeIterator
            It = It2.Current.Select("Puce")
            It.MoveNext()
            Puce.mPuce.SetXML(It)
            It = It2.Current.Select("SchemaCouleur")
            It.MoveNext()
            mSchemaCouleur = It.Current.Value
            It = It2.Current.Select("SchemaPuce")
            If It.MoveNext = True Then
                mSchemaPuce = It.Current.Value
            End If
            It = It2.Current.Select("TypeSchema")
            If It.MoveNext = True Then
                mTypeDeSchema = CType([Enum].Parse(GetType(Divers.TypeDeSchemaEnum), It.Current.Value, True), TypeDeSchemaEnum)
            End If
            ' Every item gets the new layer puce, so per-point background overrides are lost here.
            ChangeProprietesItems()
            'Réactualisation des variables
            If TableSELRAZO IsNot Nothing Then
                '---------------------------------------------
                '  Les critères de restitution
                '----------------------------------------------------------
                'Identifiant
                Dim V As Parseur.MyVariable = TableSELRAZO.VariablesAttributs()(CInt(mIDIndex))
                ' Unlike SetXML, the identifier and class variable indexes come from the fields
                ' already set on the layer, not from the XML.
                If V IsNot Nothing Then
                    SetIDVar(V.Nom)
                Else
                    SetIDIndex(CInt(mIDIndex))
                End If
                'Variable de discrétisation
                If mValeurIndex > -1 Then
                    ' Same class restore sequence as in SetXML: intervals without legends,
                    ' variable applied, intervals with legends, then items recoloured.
                    V = TableSELRAZO.VariablesAttributs()(mValeurIndex)
                    If V IsNot Nothing Then
                        It = It2.Current.Select("Intervalles")
                        If It.MoveNext = True Then
                            mInterval.SetXML(It, False)
                            If mValueType = TypeValeur.Categorielle Then
                                SetCategorieVar(V.Nom, False, False)
                            Else
                                SetValeurVar(V.Nom, False, False)
                            End If
                            'attention a la legende associé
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
                It = It2.Current.Select("Graphs")
                If It.MoveNext = True Then
                    mGraphs.Vars = Vars
                    ' Only the graph styles are read; CalculeSTATS refreshes the numeric
                    ' statistics afterwards.
                    mGraphs.SetXMLStyle(It)
                    CalculeSTATS()
                End If
                'Les etiquettes
                It = It2.Current.Select("Etiquettes")
                If It.MoveNext Then
                    Dim Be As System.Xml.XPath.XPathNodeIterator = It.Current.Select("Etiquette")
                    Dim Et As DictionaryEntry
                    Dim Eti As MyEtiquette
                    Dim NewEti As MyEtiquette
                    Dim mNom As String
                    ' Saved label styles are matched to the layer's existing labels by position:
                    ' each label owned by this layer, in the enumeration order of oC.mEtiquettes,
                    ' takes the next Etiquette element; extra labels on either side are left
                    ' untouched.
                    For Each Et In oC.mEtiquettes
                        Eti = Et.Value
                        If Eti.ParentObjet Is Me Then
                            If Be.MoveNext Then
                                NewEti = MyEtiquettes.GetNewEtiquettes(Me)
                                NewEti.SetXML(Be)
                                ' The label's text template is kept aside and restored, so only
                                ' the style is copied from the saved label.
                                mNom = Eti.MacroTexte
                                Eti.GetProprietesFrom(NewEti)
                                Eti.MacroTexte = mNom
                                ChangeProprietesItemsEtiquettes(Eti.ID)
                                ' Every item's copy of this label takes the layer label's relative
                                ' position after the style has been pushed down.
                                For I As Integer = 0 To CountEtiquette - 1
                                    ItemEtiquette(Eti.ID, I).PositionRelative = Eti.PositionRelative
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes the layer as a &lt;Points&gt; element; niveau is the number of leading tabs, so
        ''' with niveau 1 the element starts after one tab and its children after two.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim StB As New Text.StringBuilder
            Dim S As String = ""
            For I As Integer = 1 To niveau
                S &= vbTab
            Next
            Dim st_n As String = S & vbTab
            If IsHeader Then
                ' The XML declaration is added only when the element is written as a standalone
                ' document.
                StB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                StB.Append(vbNewLine)
                StB.Append(vbNewLine)
            End If
            ' The name goes into a single-quoted Nom attribute, which SetXML reads back with
            ' GetAttribute.
            StB.Append(S & "<Points Nom='" & mNom & "'>" & vbNewLine)
            MyXML.SetBalise(StB, niveau + 1, "Libelle", MyXML.GetXMLString(mLabelCouche))
            StB.Append(Puce.GetXML(False, niveau + 1))
            MyXML.SetBalise(StB, niveau + 1, "SchemaCouleur", mSchemaCouleur)
            MyXML.SetBalise(StB, niveau + 1, "SchemaPuce", mSchemaPuce)
            MyXML.SetBalise(StB, niveau + 1, "TypeSchema", mTypeDeSchema.ToString)
            ' Fichier is written only when a table is attached; without it SetXML restores nothing
            ' beyond the general styles.
            If TableSELRAZO IsNot Nothing Then
                MyXML.SetBalise(StB, niveau + 1, "Fichier", Get_Librairie_Dot_Nom_FromFile(FichierSourceMSH))
            End If
            '---------------------------------------------
            '  Les critères de restitution
            '----------------------------------------------------------
            'Identifiant
            MyXML.SetBalise(StB, niveau + 1, "IDIndex", mIDIndex.ToString)
            'Variable de discrétisation
            MyXML.SetBalise(StB, niveau + 1, "ValeurType", mValueType.ToString)
            ' IDIndex, ValeurType and ValeurIndex are always written because SetXML reads them
            ' without checking their presence.
            MyXML.SetBalise(StB, niveau + 1, "ValeurIndex", mValeurIndex.ToString)
            If mInterval IsNot Nothing Then
                If mInterval.Count > 0 Then
                    StB.Append(mInterval.GetXML(False, niveau + 1))
                Else
                    ' An empty Intervalles element is written when there are no classes.
                    StB.Append(st_n & "<Intervalles />" & vbNewLine)
                End If
            Else
                StB.Append(st_n & "<Intervalles />" & vbNewLine)
            End If
            StB.Append(mGraphs.GetXML(False, niveau + 1))
            'ici les étiquettes
            MyXML.SetBaliseOuvre(StB, niveau + 1, "Etiquettes")
            Dim Dic As DictionaryEntry
            Dim Eti As MyEtiquette
            Dim Ob As IEtiquettable
            ' Labels are matched to this layer by layer name, so any label whose parent has the
            ' same NomCouche is saved here.
            For Each Dic In oC.mEtiquettes
                Eti = Dic.Value
                Ob = Eti.ParentObjet
                If Ob.NomCouche = NomCouche Then StB.Append(Eti.GetXML(False, niveau + 2))
            Next
            MyXML.SetBaliseFerme(StB, niveau + 1, "Etiquettes")
            'liste
            For I As Integer = 0 To Me.Count - 1
                Dim Ir As MyVille = Me.Item(I)
                If HasBackgroundChanged(Ir) = True Or HasEtiquetteChanged(Ir) = True Then StB.Append(Ir.GetXML(False, niveau + 1, I))
            Next
            MyXML.SetBaliseFerme(StB, niveau, "Points")
            Return StB.ToString
        End Function

        ''' <summary>
        ''' The discretization legends live inside mInterval; setting this replaces them there.
        ''' </summary>
        Public Property Legende() As MyLegends Implements IDiscretisable.Legende
            Get
                Return mInterval.mLegends
            End Get
            Set(ByVal Value As MyLegends)
                mInterval.mLegends = Value
            End Set
        End Property

        ''' <summary>
        ''' Default property searching by IndexPostionDansFichier, the 1-based position the save
        ''' code gives each point, not by list index; the getter returns Nothing when no item
        ''' matches, while the setter treats Index as a list index.
        ''' </summary>
        Default Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyVille
            Get
                Dim Ville As MyVille
                ' Exceptions are swallowed, so any failure in the search also yields Nothing.
                Try
                    For I As Integer = 0 To Count - 1
                        Ville = Me.Item(I)
                        If Ville.IndexPostionDansFichier = Index Then Return Ville
                    Next
                Catch ex As Exception

                End Try

            End Get
            Set(ByVal Value As MyVille)
                Me.Item(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Takes Index as a list index; Item returns Nothing when the index is out of range, and
        ''' then Nothing is returned.
        ''' </summary>
        Public Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements IAttributable.GetPosition
            Dim Mm As MyVille = Me.Item(Index)
            If Mm IsNot Nothing Then
                Return Mm.GetPosition
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Linear search returning the list index of the first item with that ID, or -1 when none
        ''' has it.
        ''' </summary>
        Public Function GetIndexItem(ByVal ID As String) As Integer Implements IAttributable.GetIndexItem
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).ID = ID Then Return I
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Same file-position search as the default property, typed for the discretization
        ''' interfaces; Nothing when no item has that position.
        ''' </summary>
        Public Property ItemByPositionDansFichier(ByVal Index As Integer) As IItemDiscretisable
            Get
                Dim Ville As MyVille
                Try
                    For I As Integer = 0 To Count - 1
                        Ville = Me.Item(I)
                        If Ville.IndexPostionDansFichier = Index Then Return Ville
                    Next
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                Me.Item(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Delegates to the ID overload of Item; Nothing when no item carries the ID.
        ''' </summary>
        Public Property ItemDiscretisation(ByVal ID As String) As IItemDiscretisable
            Get
                Try
                    Return Me.Item(ID)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                Me.Item(ID) = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the list slot directly; an out-of-range index yields Nothing through the swallowed
        ''' exception.
        ''' </summary>
        Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable
            Get
                Try
                    Return CType(List(Index), IItemDiscretisable)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                List(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Exact, case-sensitive comparison, whereas GetIDByCategorie compares in upper case.
        ''' </summary>
        Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).mCategorie = Categorie Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Out-of-range indexes give Nothing instead of throwing, which the callers of this class
        ''' rely on when they test for Nothing.
        ''' </summary>
        Public Overloads Property Item(ByVal Index As Integer) As MyVille
            Get
                Try
                    Return CType(List(Index), MyVille)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As MyVille)
                List(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter is a linear search for the first item with that ID and returns Nothing when
        ''' none matches.
        ''' </summary>
        Public Overloads Property Item(ByVal ID As String) As MyVille
            Get
                Dim S As MyVille
                For Each S In List
                    If S.ID = ID Then Return S
                Next
            End Get
            Set(ByVal Value As MyVille)
                Dim S As MyVille
                For Each S In List
                    If S.ID = ID Then S = Value
                Next
            End Set
        End Property

        ''' <summary>
        ''' The bounds are those copied from the parent map by SetParentCarte.
        ''' </summary>
        Public Property CarteBounds() As SELRAZO.Parseur.GeoProjections.MyRectangleF Implements IProjectable.Bounds
            Get
                Return CBounds
            End Get
            Set(ByVal Value As MyRectangleF)
                CBounds = Value
            End Set
        End Property

        ''' <summary>
        ''' Label with key ID on the item at list position Index; Nothing when the item or its label
        ''' is missing.
        ''' </summary>
        Public Overloads Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements IEtiquettable.ItemEtiquette
            Get
                Try
                    Return Item(Index).mEtiquettes(ID)
                Catch ex As Exception

                End Try
            End Get
            Set(ByVal Value As IEtiquettes)
                Item(Index).mEtiquettes(ID) = Value
            End Set
        End Property


        ''' <summary>
        ''' Label loops run over items, so the count of label holders is the item count.
        ''' </summary>
        Public ReadOnly Overloads Property CountEtiquette() As Integer Implements IEtiquettable.CountEtiquette
            Get
                Return Count
            End Get
        End Property

        Public Property LabelCouche() As String Implements IAttributable.LabelCouche
            Get
                Return mLabelCouche
            End Get
            Set(ByVal Value As String)
                mLabelCouche = Value
            End Set
        End Property
        Public Property NomCouche() As String Implements IAttributable.NomCouche
            Get
                Return mNom
            End Get
            Set(ByVal Value As String)
                mNom = Value
            End Set
        End Property


        Public ReadOnly Property TypeParent() As TypeDeParent Implements IAttributable.TypeParent
            Get
                Return TypeDeParent.Point
            End Get
        End Property


        ''' <summary>
        ''' Reads and writes the map-wide label dictionary, not the labels carried by items.
        ''' </summary>
        Public Property Etiquette(ByVal ID As String) As IEtiquettes
            Get
                Return oC.mEtiquettes(ID)
            End Get
            Set(ByVal Value As IEtiquettes)
                oC.mEtiquettes(ID) = Value
            End Set
        End Property
        ''' <summary>
        ''' OpenPTSItems and ClosePTSItems act only while this flag is True.
        ''' </summary>
        Public ReadOnly Property IsOpenPTS() As Boolean Implements ICoucheMSH.IsOpenPTS
            Get
                Return mIsOpenPTS
            End Get
        End Property
        ''' <summary>
        ''' Statistical report set drawn by RedrawRapports.
        ''' </summary>
        Public Property RapportStatistiques() As MyRapportStatistiques Implements IRapportable.RapportStatistiques
            Get
                Return mRapportStat
            End Get
            Set(ByVal value As MyRapportStatistiques)
                mRapportStat = value
            End Set
        End Property


        ''' <summary>
        ''' The item's puce is replaced by a clone of the layer puce before it is stored, so any
        ''' style it carried is lost.
        ''' </summary>
        Public Overloads Sub Add(ByVal Lig As MyVille)
            SetProprietesTo(Lig)
            List.Add(Lig)
        End Sub

        ''' <summary>
        ''' Used when loading or cloning: TestSuppression removes an existing item with the same ID
        ''' first, SetProp copies the layer puce, and with both False the item is stored unchanged.
        ''' </summary>
        Public Overloads Sub AddMSH(ByVal Lig As MyVille, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
            If TestSuppression = True Then Remove(Lig.ID)
            If SetProp = True Then SetProprietesTo(Lig)
            List.Add(Lig)
        End Sub
        ''' <summary>
        ''' Out-of-range indexes are ignored; the item is disposed before removal and any failure is
        ''' swallowed.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Index As Integer) Implements ICoucheMSH.Remove
            If Index > Count - 1 Or Index < 0 Then Return
            Try
                Item(Index).Dispose()
                List.RemoveAt(Index)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Scans backwards and removes only the last item with that ID; earlier items with the same
        ''' ID stay in the list.
        ''' </summary>
        Public Overloads Sub Remove(ByVal ID As String) Implements ICoucheMSH.Remove
            For I As Integer = List.Count - 1 To 0 Step -1
                Dim S As MyVille = CType(List.Item(I), MyVille)
                If S.ID = ID Then
                    S.Dispose()
                    Remove(I)
                    Exit For
                End If
            Next
        End Sub
        ''' <summary>
        ''' Linear search; True as soon as one item has the ID.
        ''' </summary>
        Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
            Dim S As MyVille
            For Each S In List
                If S.ID = ID Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Binds the layer to a map: bounds, legend parent, and each item's oC, puce oC and oVs
        ''' back-pointer. The quadtree objects are updated too because they can be other instances
        ''' than those in List, as after SetXML reuses a loaded quadtree; every Redraw method calls
        ''' this first.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheMSH.SetParentCarte
            CBounds = Cs.Bounds
            oC = Cs
            mInterval.mLegends.SetParent(Cs, Me)
            Dim S As MyVille
            For Each S In List
                S.oC = Cs
                S.Puce.oC = Cs
                S.oVs = Me
            Next
            mGraphs.SetParentCarte(Cs, Me)
            If mTreeQuad Is Nothing = False Then
                Dim Ite As IQuadObject
                For Each Ite In mTreeQuad.GetAllObjects
                    CType(Ite, MyVille).oVs = Me
                    CType(Ite, MyVille).oC = oC
                Next
            End If
        End Sub
        ''' <summary>
        ''' The clone keeps items from sharing one puce object, so editing an item's puce never
        ''' changes the layer or another item.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyVille)
            R.Puce = CType(Puce.Clone, MyPuce)
        End Sub
        ''' <summary>
        ''' The layer takes an item's puce and pushes it back to every item.
        ''' </summary>
        Public Sub GetProprietesFromVille(ByRef R As MyVille)
            Puce = CType(R.Puce.Clone, MyPuce)
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Takes puce, label and zoom limits from another layer, such as the copy edited in the
        ''' properties dialog, and pushes the puce to every item.
        ''' </summary>
        Public Sub GetProprietesFromVilles(ByRef R As MyVilles)
            Puce = CType(R.Puce.Clone, MyPuce)
            mLabelCouche = R.LabelCouche
            mZoomLimiteInf = R.mZoomLimiteInf
            mZoomLimiteSup = R.mZoomLimiteSup
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Gives every item a fresh clone of the layer puce; class backgrounds set by the Appliquer
        ''' methods are overwritten, while mPuceSchema symbols stay because they are a separate
        ''' field.
        ''' </summary>
        Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
            For I As Integer = 0 To List.Count - 1
                SetProprietesTo(Item(I))
            Next
        End Sub
        ''' <summary>
        ''' Copies only the border of the layer background into each item, so class fill colours
        ''' survive.
        ''' </summary>
        Public Sub ChangeProprietesItemsBordures()
            'met l'objet a jour
            For I As Integer = 0 To List.Count - 1
                CType(List.Item(I), MyVille).Puce.mPuce.mBack.Bord.GetProprietesFromBord(Puce.mPuce.mBack.Bord)
            Next
        End Sub

        ''' <summary>
        ''' Copies only the interior of the layer background into each item, keeping their borders.
        ''' </summary>
        Public Sub ChangeProprietesItemsInterieur()
            For I As Integer = 0 To List.Count - 1
                CType(List.Item(I), MyVille).Puce.mPuce.mBack.Back.GetProprietesFromBackground(Puce.mPuce.mBack.Back)
            Next
        End Sub

        ''' <summary>
        ''' Copies the layer puce into each item's existing puce object instead of replacing it.
        ''' </summary>
        Public Sub ChangeProprietesItemsPuces()
            'met l'objet a jour
            For I As Integer = 0 To List.Count - 1
                CType(List.Item(I), MyVille).Puce.GetProprietesFromPuce(Puce)
            Next
        End Sub
        ''' <summary>
        ''' Acts only when the label exists and belongs to this layer; each item's copy is rebuilt
        ''' from the layer label and the item's current copy, so item positions are carried over.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettes
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Etq As IEtiquettes = oC.mEtiquettes(ID)
                If Etq.ParentObjet Is Me Then
                    Dim I As MyVille
                    For Each I In List
                        I.mEtiquettes(ID) = Etq.CloneAvecPositionsRelative(I.mEtiquettes(ID))
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the layer label's style to every item except the text, so per-item texts stay.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Eti As IEtiquettes = oC.mEtiquettes(ID)
                If Eti.ParentObjet Is Me Then
                    Dim I As MyVille
                    For Each I In List
                        I.mEtiquettes(ID).GetProprietesFromSansTexte(Eti)
                    Next
                End If
            End If
        End Sub
        '----------------------------------------------------------------------
        '      Option Etiquette Afficher/Cacher
        '----------------------------------------------------------------------
        Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
            ' Gives every item the layer label's text template and forces each item label visible.
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Eti As IEtiquettes = oC.mEtiquettes(ID)
                If Eti.ParentObjet Is Me Then
                    Dim I As MyVille
                    Dim Eti2 As IEtiquettes
                    For Each I In List
                        Eti2 = I.mEtiquettes(ID)
                        Eti2.MacroTexte = Eti.MacroTexte
                        Eti2.IsAffiche = True
                    Next
                End If
            End If
        End Sub
        '-----------------------------------------------------------------
        '      Choix dans le menu de l'affichage des étiquettes !
        '-----------------------------------------------------------------

        Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
            'suppression de toute les références
            If oC.mEtiquettes.CleExiste(ID) Then
                ' Only a label owned by this layer is removed: first from every item through
                ' ClearEtiquettesCouche, then from the map dictionary.
                Dim Eti As IEtiquettes = oC.mEtiquettes(ID)
                If Eti.ParentObjet Is Me Then
                    oC.mEtiquettes.ClearEtiquettesCouche(ID)
                    oC.mEtiquettes.Remove(ID)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Removes the label from a single item given by list index.
        ''' </summary>
        Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
            Item(Index).mEtiquettes.RemoveSimple(ID)
        End Sub
        ''' <summary>
        ''' Each item gets its own clone, so later edits to Et do not reach it.
        ''' </summary>
        Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
            Item(Index).mEtiquettes.AddSimple(Et.ID, CType(Et.Clone, IEtiquettes))
        End Sub
        ''' <summary>
        ''' Converts the screen pixel to real coordinates and asks the quadtree for objects at that
        ''' point; any hit means True. Outside the zoom range the layer is never hit.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem
            If IsDrawableZoom() = False Then Return False
            Dim Ld As List(Of IQuadObject)
            Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
            Ld = mTreeQuad.Query(Pt)
            For I As Integer = 0 To Ld.Count - 1
                Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the first object the quadtree reports at the pixel, or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            If IsDrawableZoom() = False Then Return Nothing
            Dim Ld As List(Of IQuadObject)
            Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
            Ld = mTreeQuad.Query(Pt)
            For I As Integer = 0 To Ld.Count - 1
                Return CType(Ld(I), ICoucheItemMSH)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the Row of the first hit, or -1 when nothing is hit or the layer is outside its
        ''' zoom range.
        ''' </summary>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            If IsDrawableZoom() = False Then Return -1
            Dim Ld As List(Of IQuadObject)
            Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
            Ld = mTreeQuad.Query(Pt)
            For I As Integer = 0 To Ld.Count - 1
                Return CInt(Ld(I).Row)
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Tries Suffixe followed by 1, 2, 3 and so on; with "P1" and "P2" taken, "P" gives "P3".
        ''' </summary>
        Public Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
            Dim I As Integer = 1
            While ItemExiste(Suffixe & I.ToString) = True
                I += 1
            End While
            Return Suffixe & I.ToString
        End Function
        ''' <summary>
        ''' Opens the properties dialog only when the layer has a map and at least one item; on OK
        ''' the edited copy's settings are taken over.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            If oC Is Nothing Then Return False
            If Count <= 0 Then Return False
            Dim DV As New DessinVillesProprietes(oC, Me)
            If DV.ShowDialog = DialogResult.OK Then
                GetProprietesFromVilles(DV.mVilles)
                DV.Close()
                Return True
            Else
                DV.Close()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Replaces the tokens of a text template with values from the first table row: "&amp;name"
        ''' by the value and "&amp;label_name" by the label, names in lower case. With no table, no
        ''' row or no variables, only the standard tokens are replaced.
        ''' </summary>
        Public Function GetTexte(ByVal St As String) As String

            If St Is Nothing Then Return St
            Dim Tb() As String
            Dim S As String
            S = St
            If TaSELRAZO IsNot Nothing AndAlso TaSELRAZO.N >= 1 AndAlso Vars IsNot Nothing Then
                Tb = TaSELRAZO.RecupLigneTexte(1)
                Dim V As Base.Variables.MyVariable
                ' Variables are taken in the order TriVariablesLongueur gives; the order matters
                ' because one name can be the start of another, as "&pop" inside "&population".
                Dim Vs As Base.Variables.MyVariables = Vars.TriVariablesLongueur
                Vs.SetValues(Tb, TaSELRAZO.mVariables)
                For I As Integer = 0 To Vs.Count - 1
                    ' In VB a string equals Nothing when it is empty, so once every token has been
                    ' removed and S is "", Nothing is returned.
                    If S = Nothing Then Return Nothing
                    V = Vs.Item(I)
                    'valeur
                    If Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                        'remplacer le point par le ~ virgule
                        If V.Valeur <> Nothing Then
                            ' Numeric values are written with a dot: a value shown as 3,5 becomes
                            ' "3.5".
                            S = S.Replace("&" & V.Nom.ToLower, V.Valeur.ToString.Replace(",", "."))
                        Else
                            S = S.Replace("&" & V.Nom.ToLower, "")
                            If S = Nothing Then Return Nothing
                        End If
                        'label 
                        S = S.Replace("&label_" & V.Nom.ToLower, V.Label)
                    Else 'alphanumérique
                        'Valeur
                        S = S.Replace("&" & V.Nom.ToLower, V.Valeur)
                        If S = Nothing Then Return Nothing
                        'Label
                        S = S.Replace("&label_" & V.Nom.ToLower, V.Label)
                    End If
                Next
            End If
            'variables standard
            S = S.Replace("&id", "0")
            S = RemplaceFormat(S)
            Return S
        End Function
        ''' <summary>
        ''' Empties the group list of every item.
        ''' </summary>
        Public Function ClearGroupes()
            For Each R As MyVille In List
                CType(R.mGroupes, ArrayList).Clear()
            Next
        End Function
        ''' <summary>
        ''' True when at least one item belongs to group GR.
        ''' </summary>
        Public Function GRExiste(ByVal GR As String) As Boolean
            For Each R As MyVille In List
                If CType(R.mGroupes, ArrayList).Contains(GR) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Distinct group names in order of first appearance across the items.
        ''' </summary>
        Public Function GetListeGroupes() As MyStringArray
            Dim Li As New MyStringArray
            For Each R As MyVille In List
                For I As Integer = 0 To CType(R.mGroupes, ArrayList).Count - 1
                    If CType(Li, ArrayList).Contains(R.mGroupes.Item(I)) = False Then Li.Add(R.mGroupes.Item(I))
                Next
            Next
            Return Li
        End Function
        ''' <summary>
        ''' Example: items 0 and 2 in group "A" and item 1 in "B" give A → [0, 2] and B → [1]; the
        ''' numbers are list indexes, not file positions.
        ''' </summary>
        Public Function GetListeGroupesWith() As Hashtable
            'RETOURNE UN HASHTABLE QUI POSSEDE EN CLE TOUT LES NOMS DES GRPS DANS
            'LA CARTE ET COMME VALEUR ASSOCIEE UN ARRAYLIST QUI CONTIENT EN VALEUR
            'LE NO DE LA LIGNE OU SE TROUVE LE GROUPES
            Dim Li As New Hashtable
            Dim Ville As MyVille
            For I As Integer = 0 To List.Count - 1
                Ville = Item(I)
                For K As Integer = 0 To CType(Ville.mGroupes, ArrayList).Count - 1
                    Dim GR As String = Ville.mGroupes.Item(K)
                    If Not Li.Contains(GR) Then Li.Add(GR, New SELRAZO.Config.Index.MyRowIDArray)
                    Dim Lii As ArrayList = Li.Item(GR)
                    Lii.Add(I)
                Next
            Next
            Return Li
        End Function
        ''' <summary>
        ''' IDs of the items belonging to group GR, in list order.
        ''' </summary>
        Public Function GetListeIDZonesDansGroupe(ByVal GR As String) As ArrayList
            Dim Liste As New ArrayList
            For I As Integer = 0 To List.Count - 1
                Dim V As MyVille = Item(I)
                If CType(V.mGroupes, ArrayList).Contains(GR) Then
                    Liste.Add(V.ID)
                End If
            Next
            Return Liste
        End Function
        ''' <summary>
        ''' Clones of the items in group GR, or Nothing when none belongs to it. Add replaces each
        ''' clone's puce with the default puce of the new layer.
        ''' </summary>
        Public Function GetGroupeZoneClone(ByVal GR As String) As MyVilles
            Dim Rs As New MyVilles
            Dim R As MyVille
            For Each R In List
                If CType(R.mGroupes, ArrayList).Contains(GR) Then Rs.Add(CType(R.Clone, MyVille))
            Next
            If Rs.Count > 0 Then Return Rs
            Return Nothing
        End Function
        Public Property Intervals() As MyIntervals Implements IDiscretisable.Intervals
            Get
                Return mInterval
            End Get
            Set(ByVal Value As MyIntervals)
                mInterval = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting this only stores the index; SetValeurIndex or SetCategorieIndex must run for
        ''' items to take values.
        ''' </summary>
        Public Property ValeurIndex() As Integer Implements IAttributable.ValeurIndex
            Get
                Return mValeurIndex
            End Get
            Set(ByVal Value As Integer)
                mValeurIndex = Value
            End Set
        End Property

        Public Property Variables() As Base.Variables.MyVariables Implements IAttributable.Variables
            Get
                Return Vars
            End Get
            Set(ByVal Value As Base.Variables.MyVariables)
                Vars = Value
            End Set
        End Property

        Public Property SchemaDeCouleurs() As String Implements IDiscretisable.ShemaDeCouleurs

            Get
                Return mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                mSchemaCouleur = Value
            End Set
        End Property

        Public Property ShemaDePuces() As String Implements IDiscretisable.ShemaDePuces
            Get
                Return mSchemaPuce
            End Get
            Set(ByVal Value As String)
                mSchemaPuce = Value
            End Set
        End Property

        Public Property TypeDeSchema() As TypeDeSchemaEnum Implements IDiscretisable.TypeDeSchema
            Get
                Return mTypeDeSchema
            End Get
            Set(ByVal Value As TypeDeSchemaEnum)
                mTypeDeSchema = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads the new variable and the previous one before mValeurIndex changes. A numeric
        ''' variable sets Numerique, and when the previous one was of type C the legend texts go
        ''' back to the configured defaults, undoing the "&amp;categorie" template of category
        ''' classes; any other type sets Categorielle. Each item then reloads its value.
        ''' </summary>
        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
            Dim Ai As Base.Variables.MyVariable = Vars.Item(Index)
            Dim BI As Base.Variables.MyVariable = Vars.Item(mValeurIndex)
            'Toute l'astuce va donc consister à 
            'forcer les legendes 
            'modifier puce
            mValeurIndex = Index
            ' When no variable exists at Index the type is left unchanged, yet the items are still
            ' asked to reload.
            If Not Ai Is Nothing Then
                If Parseur.MyVariable.IsTypeNumeric(Ai.mType) Then
                    ValueType = TypeValeur.Numerique
                    If BI IsNot Nothing Then
                        If BI.mType = Parseur.MyVariable.TypeDeVariable.C Then
                            mInterval.mLegends.FirstMacroTexte = Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            mInterval.mLegends.MacroTexte = Déclarations.CONFIG.CARTE.LegMacroTexte
                            mInterval.mLegends.LastMacroTexte = Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else 'alphanum
                    ValueType = TypeValeur.Categorielle
                End If
            End If
            For Each V As MyVille In List
                V.oVs = Me
                V.SetValeurIndex()
            Next
        End Sub
        ''' <summary>
        ''' Forces Categorielle whatever the variable's type; items reload only when a variable
        ''' exists at Index.
        ''' </summary>
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            Dim Ai As Base.Variables.MyVariable = Vars.Item(Index)
            Dim BI As Base.Variables.MyVariable = Vars.Item(mValeurIndex)
            'Toute l'astuce va donc consister à 
            'forcer les legendes 
            'modifier puce
            mValeurIndex = Index
            If Not Ai Is Nothing Then
                ValueType = TypeValeur.Categorielle
                For Each V As MyVille In List
                    V.SetCategorieIndex()
                Next
            End If
        End Sub

        ''' <summary>
        ''' An empty layer also counts as all missing.
        ''' </summary>
        Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
            For Each V As MyVille In List
                If V.mIsMissing = False Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' Removes the discretization: fresh empty classes, no variable, numeric type, and every
        ''' item marked missing with value 0, no category, the layer background and no schema
        ''' symbol. Redessine redraws and needs oC to be set.
        ''' </summary>
        Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
            If mInterval IsNot Nothing Then
                mInterval.Dispose()
                mInterval = Nothing
                mInterval = New MyIntervals
            End If
            mValeurIndex = -1
            ValueType = TypeValeur.Numerique
            For Each V As MyVille In List
                V.SetValeurIndex()
                V.mValeur = 0
                V.mCategorie = ""
                V.mIsMissing = True
                V.Puce.mPuce.mBack.GetProprietesFromBackground(Puce.mPuce.mBack)
                V.mPuceSchema = Nothing
            Next
            If Redessine = True Then
                Redraw()
                oC.RedrawBMPFinal()
                oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Puts each item with a value in the first class where Min &lt;= value &lt; Max, then
        ''' resets its puce from the layer and applies that class's background or symbol. An item
        ''' whose value falls in no class, such as one equal to the last VraiMax, keeps its previous
        ''' appearance.
        ''' </summary>
        Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
            mInterval.mIsGraphDrawable = True
            Dim Max As Double, Min As Double
            Dim I As Integer, Items As MyVille
            For Each Items In List
                'cherche l'intervalle d'appartenance
                If Items.mIsMissing = False Then
                    For I = 0 To mInterval.Count - 1
                        'chercher l'intervalle sur lequel
                        'appartient Items
                        Min = mInterval.Item(I).Stat.VraiMin
                        Max = mInterval.Item(I).Stat.VraiMax
                        'attention item.mValeur est different de mc.Item(I).Stat.Moyenne
                        If Items.mValeur >= Min And Items.mValeur < Max Then
                            'transfert des proprietes
                            Items.Puce.GetProprietesFromPuce(Puce)
                            'recupere les proprietes de la légende associée
                            'par consequent s'il n'y a plus de discrétisation 
                            'rien ne se passera.
                            If mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                                Items.Puce.mPuce.mBack = CType(mInterval.mLegends.Item(I).mLeg.mBack.Clone, MyPathBackground)
                                Items.mPuceSchema = Nothing
                            Else
                                ' A class without a symbol leaves the item's previous mPuceSchema
                                ' in place.
                                If mInterval.mLegends.Item(I).mSymbole IsNot Nothing Then
                                    Items.mPuceSchema = CType(mInterval.mLegends.Item(I).mSymbole.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Else
                    'tenir compte du fait que les objets peuvent etre manquant
                    Items.Puce.GetProprietesFromPuce(Puce)
                    ' Missing items take the missing symbol under a Puces schema, or the missing
                    ' background under any other schema.
                    If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        If mInterval.SymboleSchemaManquant IsNot Nothing Then
                            Items.mPuceSchema = CType(mInterval.SymboleSchemaManquant.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                        End If
                    Else
                        Items.Puce.mPuce.mBack = CType(mInterval.BackManquant.Clone, MyPathBackground)
                        Items.mPuceSchema = Nothing
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Case-insensitive match on the category; missing items are left out. Returns IDs, not
        ''' indexes.
        ''' </summary>
        Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
            Dim Li As New ArrayList
            Dim Items As MyVille
            For Each Items In List
                If Items.mIsMissing = False Then
                    If Items.mCategorie.ToUpper = Categorie.ToUpper Then Li.Add(Items.ID)
                End If
            Next
            Return Li
        End Function
        ''' <summary>
        ''' Applies category classes: resets the statistics, sets legend texts to "&amp;categorie",
        ''' colours the items of each category and fills the statistics, then treats missing items.
        ''' </summary>
        Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
            mInterval.mIsGraphDrawable = True
            'Clear Stats
            mInterval.Stat.Clear()
            For I As Integer = 0 To mInterval.Count - 1
                mInterval.mLegends.Item(I).Stat.Clear()
            Next
            'insert legend text
            mInterval.mLegends.FirstMacroTexte = ""
            mInterval.mLegends.MacroTexte = "&categorie"
            mInterval.mLegends.LastMacroTexte = ""
            mInterval.mLegends.ChangeProprietesItems()
            'insert stats
            Dim TValeur() As Double, TEff() As Double
            Dim IsLegendeSymbole As Boolean = False
            Dim Ar As ArrayList
            Dim Items As MyVille
            ' Categories that are empty or "," are skipped, matching HasBackgroundChanged.
            For I As Integer = 0 To mInterval.Count - 1
                If mInterval.Item(I).Categorie = "" Or mInterval.Item(I).Categorie = "," Then
                Else
                    Ar = GetIDByCategorie(mInterval.Item(I).Categorie)
                    ' For a class at index 2 with 3 items, TValeur is [2, 2, 2] and TEff is [1, 1,
                    ' 1]; the layer statistic collects the class indexes and the legend statistic
                    ' one count per item.
                    ReDim TValeur(Ar.Count - 1)
                    ReDim TEff(Ar.Count - 1)
                    For N As Integer = 0 To Ar.Count - 1
                        TValeur(N) = I
                        TEff(N) = 1
                        ' Ar holds IDs, so the item is looked up by ID.
                        Items = Item(Ar(N))
                        Items.Puce.GetProprietesFromPuce(Puce)
                        If mInterval.mLegends.Item(I).IsSymbole = False Then
                            Items.Puce.mPuce.mBack = CType(mInterval.mLegends.Item(I).mLeg.mBack.Clone, MyPathBackground)
                            Items.mPuceSchema = Nothing
                        Else
                            ' Once any matched class uses a symbol, missing items get the missing
                            ' symbol instead of the missing background.
                            IsLegendeSymbole = True
                            If mInterval.mLegends.Item(I).mSymbole IsNot Nothing Then
                                Items.mPuceSchema = CType(mInterval.mLegends.Item(I).mSymbole.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                            Else
                                Items.mPuceSchema.GetProprietesFromPuce(Puce.mPuce)
                            End If
                        End If
                    Next
                    mInterval.Stat.AddValue(TValeur)
                    mInterval.mLegends.Item(I).Stat.AddValue(TEff)
                End If
            Next
            'on deplace tous les objets vers leur catégorie.
            'maintenant il reste a traiter les objets manquant
            For Each Items In List
                If Items.mIsMissing = True Then
                    Items.Puce.GetProprietesFromPuce(Puce)
                    If IsLegendeSymbole Then
                        If mInterval.SymboleSchemaManquant IsNot Nothing Then
                            Items.mPuceSchema = CType(mInterval.SymboleSchemaManquant.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                        End If
                    Else
                        Items.Puce.mPuce.mBack = CType(mInterval.BackManquant.Clone, MyPathBackground)
                        Items.mPuceSchema = Nothing
                    End If
                End If
            Next
            ' The layer's table of class values is taken from the statistic just filled.
            mInterval.Tableau = mInterval.Stat.TVal
        End Sub
        ''' <summary>
        ''' Values of non-missing items in list order; three items with one missing give a 2-element
        ''' array. When every value is missing the array has one element holding 0.
        ''' </summary>
        Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
            Dim N As Integer = GetNbNonMissing()
            Dim I As Integer
            Dim Vect() As Double
            If N > 0 Then
                ReDim Vect(N - 1)
            Else : ReDim Vect(0)
            End If
            I = 0
            For Each V As MyVille In List
                If V.mIsMissing = False Then
                    Vect(I) = CDbl(V.mValeur)
                    I += 1
                End If
            Next
            Return Vect
        End Function

        ''' <summary>
        ''' Used to size the array in GetVecteurValeur.
        ''' </summary>
        Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
            Dim N As Integer = 0
            For Each V As MyVille In List
                If V.mIsMissing = False Then
                    N += 1
                End If
            Next
            Return N
        End Function
        ''' <summary>
        ''' Builds n classes of equal share from the sorted values. For n = 4 the share bounds are
        ''' 0, 0.25, 0.5, 0.75 and 1.01; the top is above 1 so the largest value falls inside the
        ''' last class.
        ''' </summary>
        Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements IDiscretisable.CreeClasseAutomatiques
            'Calcul des valeurs et des effectifs
            Dim V() As Double = GetVecteurValeur()
            Array.Sort(V)
            'Calcul
            Dim BMin() As Double, BPCT() As Double
            ReDim BMin(n)
            ReDim BPCT(n)
            BMin(0) = Stats.Min(V)
            BPCT(0) = 0
            'Sub discretisation
            For I As Integer = 1 To n - 1
                BPCT(I) = (I / n)
                BMin(I) = Stats.Quartile(V, I / n)
            Next
            BPCT(n) = 1.01
            BMin(n) = Stats.Max(V) + 1
            mInterval.SetIntervalle(V, BPCT, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            ' Nothing happens without bounds or with fewer than two values.
            If Bpct Is Nothing Then Return
            'Calcul des valeurs et des effectifs
            Dim V() As Double = GetVecteurValeur()
            If V.Length < 2 Then Return
            Array.Sort(V)
            ' The caller's array is changed in place: its first bound becomes 0 and its last 1.01.
            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(V, Bpct, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Same as the previous overload but also passes value bounds BVal, used when the user
        ''' entered values instead of shares.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Return
            'Calcul des valeurs et des effectifs
            Dim V() As Double = GetVecteurValeur()
            If V.Length < 2 Then Return
            Array.Sort(V)
            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(V, Bpct, BVal, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Classes come from a predefined profile; fewer than two values leave the classes
        ''' unchanged.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As MyIntervals.ProfilIntervalle) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            'Calcul des valeurs et des effectifs
            Dim V() As Double = GetVecteurValeur()
            If V.Length < 2 Then Return
            Array.Sort(V)
            mInterval.SetIntervalle(V, Profil)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Runs the class dialog: refuses when every value is missing or when the variable is of
        ''' type C, otherwise builds classes from the chosen profile, applies the chosen schema and
        ''' redraws. Returns False when the user cancels or when no variable is selected.
        ''' </summary>
        Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile
            Dim Dc As IDiscretisable = Me
            Dim Message_aucune_donnees_disponibles_au_sein_du_lot_de_points As String = "Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbNewLine & _
                                                                                        "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux du groupe de points."
            Dim Message_jeu_de_valeur_categoriel_du_groupe_de_point As String = "Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbNewLine & _
                                                                       "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbNewLine & _
                                                                       "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbNewLine & _
                                                                       "puis resélectionner votre variable catégoriel comme variable d'analyse."
            Dim Message_jeu_de_valeur_du_groupe_de_point_categoriel As String = ""

            If Dc.IsAllMissingValues Then
                MsgBox(Message_aucune_donnees_disponibles_au_sein_du_lot_de_points, MsgBoxStyle.Exclamation, "Avertissement")
            Else
                Dim Var As Base.Variables.MyVariable = Dc.Variables(Dc.ValeurIndex)
                If Var Is Nothing Then
                Else
                    If Var.mType = Parseur.MyVariable.TypeDeVariable.C Then
                        MsgBox(Message_jeu_de_valeur_categoriel_du_groupe_de_point, MsgBoxStyle.Exclamation, "Avertissement")
                    Else
                        ' The dialog receives the current classes, the values, the schema names
                        ' and type so it can preview and edit them.
                        Dim DD As New NbClasses(oC.mP, Dc.Intervals, Dc.GetVecteurValeur, Dc.ShemaDeCouleurs, Dc.ShemaDePuces, Dc.TypeDeSchema)
                        If DD.ShowDialog = DialogResult.OK Then
                            DD.Visible = False
                            ' A custom profile uses value bounds when the value option is checked,
                            ' otherwise share bounds; Q4 to Q7 use the profile directly; any other
                            ' profile keeps the classes unchanged.
                            Select Case DD.mInter.Profil
                                Case MyIntervals.ProfilIntervalle.Personalisé
                                    If DD.IsValeur.Checked Then
                                        Dc.CreeClasseQuartilesSansRedraw(DD.mInter.GetBornesPCT, DD.mInter.GetBornesValeurs)
                                    Else
                                        Dc.CreeClasseQuartilesSansRedraw(DD.mInter.GetBornesPCT)
                                    End If
                                Case MyIntervals.ProfilIntervalle.Q4, MyIntervals.ProfilIntervalle.Q5, MyIntervals.ProfilIntervalle.Q6, MyIntervals.ProfilIntervalle.Q7
                                    Dc.CreeClasseQuartilesSansRedraw(DD.mInter.Profil)
                            End Select
                            ' A schema is applied only when a schema with that name exists.
                            Select Case DD.mTypeSchema
                                Case TypeDeSchemaEnum.Couleurs
                                    If MySchemaCouleurs.NomExist(DD.SchCoul.Text) Then
                                        Dc.ShemaDeCouleurs = DD.SchCoul.Text
                                        OuvreSchemaCouleur(DD.SchCoul.Text, False, DD.IsInvCol.Checked)
                                    End If
                                Case TypeDeSchemaEnum.Puces
                                    If MySchemaPuces.NomExist(DD.SchCoul.Text) Then
                                        Dc.ShemaDePuces = DD.SchCoul.Text
                                        OuvreSchemaPuce(DD.SchCoul.Text, False, DD.IsInvCol.Checked)
                                    End If
                            End Select
                            ' The progress bar is set to two steps before the layer and the final
                            ' bitmap are redrawn.
                            oC.onInitialiseProgressBar(2)
                            oC.onDemarreProgress()
                            Redraw()
                            oC.RedrawBMPFinal()
                            oC.onFinProgress()
                            oC.Invalidate()
                            DD.Close()
                            Return True
                        Else
                            DD.Close()
                            Return False
                        End If
                    End If
                End If
            End If

        End Function

        Public Sub ReBuildSpatialIndex() Implements IAttributable.ReBuildSpatialIndex
            'Création de l'arbre de quadrature avec une sphere d'influence de 100 mètres standard
            mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            ' Every item is inserted, so the new index covers the whole layer.
            For I As Integer = 0 To List.Count - 1
                mTreeQuad.Insert(Item(I))
            Next
        End Sub
        ''' <summary>
        ''' Rebinds to the map, then builds a new index holding only the items the old index finds
        ''' inside VisibleReelBounds; later queries see only those items until the full rebuild
        ''' runs. Without an old index the full rebuild runs instead.
        ''' </summary>
        Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements IAttributable.ReBuildSpatialIndex
            'Création de l'arbre de quadrature avec une sphere d'influence de 100 mètres standard
            SetParentCarte(Cs)
            If mTreeQuad Is Nothing Then
                ReBuildSpatialIndex()
                Return
            End If
            Dim NewTreeQuad As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Dim Ld As List(Of IQuadObject) = mTreeQuad.Query(VisibleReelBounds)
            OpenPTS()
            For I As Integer = 0 To Ld.Count - 1
                Dim Mv As MyVille = CType(Ld(I), MyVille)
                Mv.oC = Cs
                NewTreeQuad.Insert(Mv)
            Next
            mTreeQuad = NewTreeQuad
        End Sub

        Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject) Implements IProjectable.TreeQuadIndex
            Get
                Return mTreeQuad
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                mTreeQuad = value
            End Set
        End Property


        Public Sub OrienteClockWise() Implements IAttributable.OrienteClockWise

        End Sub
        Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche
            'le nouveau chemin d accès défini
            'le chemin pour la table de donnée est fausse et doit être mise à jour
            Dim NewPathSELRAZO, NewPathMSH As String
            ' The extension is taken as four characters with its dot. "D:\cartes\villes.shp" gives
            ' "D:\cartes\villes.selrazo" and "D:\cartes\villes.msh".
            NewPathSELRAZO = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
            NewPathMSH = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
            ' Paths change only when a table is attached; the .msh reader is then closed and
            ' reopened on the new path.
            If TableSELRAZO IsNot Nothing Then
                TableSELRAZO.Fichier = NewPathSELRAZO
                FichierSourceMSH = NewPathMSH
                ClosePTS()
                OpenPTS()
            End If
        End Sub

        ''' <summary>
        ''' Lists the eight fixed layer names of this group plus the IDs of the labels it owns.
        ''' Point labels whose parent has the same layer name are reattached to this instance along
        ''' the way.
        ''' </summary>
        Public Function GetListeCalques() As Config.MyStringArray Implements IAttributable.GetListeCalques
            Dim Ret As New MyStringArray
            Dim Up As String = NomCouche.ToUpper
            Ret.Add("GROUPE DE POINTS".ToUpper & " " & Up) 'Nom du calque principal
            Ret.Add("LEGENDES DU GROUPE DE POINTS " & Up)
            Ret.Add("LEGENDES DU GROUPE DE POINTS GRAPH " & Up)
            Ret.Add("DIAGRAMMES DU GROUPE DE POINTS " & Up)
            Ret.Add("ICONES DES POINTS".ToUpper & " " & Up) 'Nom du calque principal
            Ret.Add("ANALYSE DES POINTS " & Up)
            Ret.Add("ANALYSE DES POINTS HISTO " & Up)
            Ret.Add("RAPPORT STAT DES POINTS " & Up)
            Dim Dic As DictionaryEntry
            Dim Eti As MyEtiquette
            Dim Ob As IEtiquettable
            For Each Dic In oC.mEtiquettes
                Eti = Dic.Value
                If TypeOf Eti Is MyVilleEtiquette Then
                    If Eti.ParentObjet.NomCouche = NomCouche Then Eti.ParentObjet = Me
                End If
                Ob = Eti.ParentObjet
                If Ob Is Me Then Ret.Add(Eti.ID)
            Next
            Return Ret
        End Function
        Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
            MyIAttributableUtilities.RemoveCalques(oC, Me)
        End Sub

        ''' <summary>
        ''' Scales the layer puce and every item's puce and symbol by R, then lets the shared
        ''' utilities scale the rest.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements IAttributable.ChangeRapportObjectsNonMovable
            Puce.ChangeRapportObjectsNonMovable(R)
            For Each P As MyVille In Me
                P.Puce.ChangeRapportObjectsNonMovable(R)
                If P.mPuceSchema IsNot Nothing Then P.mPuceSchema.ChangeRapportObjectsNonMovable(R)
            Next
            MyIAttributableUtilities.ChangeRapportObjectsNonMovable(Me, R)
        End Sub
        ''' <summary>
        ''' Puces are scaled the same way as in ChangeRapportObjectsNonMovable; only the utility
        ''' call differs.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            Puce.ChangeRapportObjectsNonMovable(R)
            For Each P As MyVille In Me
                P.Puce.ChangeRapportObjectsNonMovable(R)
                If P.mPuceSchema IsNot Nothing Then P.mPuceSchema.ChangeRapportObjectsNonMovable(R)
            Next
            MyIAttributableUtilities.ChangeRapportObjects(Me, R)
        End Sub

        Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
            Get
                Return mIsCoucheVisible
            End Get
            Set(ByVal Value As Boolean)
                ' SetVisible always runs; a redraw is requested only when the value really changed
                ' and the Redraw argument is True.
                Dim IsRed As Boolean = False
                If mIsCoucheVisible <> Value Then
                    mIsCoucheVisible = Value
                    If Redraw = True Then IsRed = True
                End If
                SetVisible(IsRed)
            End Set
        End Property

        Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
            MyIAttributableUtilities.SetVisible(oC, Me, Redraw)
        End Sub

        ''' <summary>
        ''' Union of the items' map bounds, skipping rectangles of zero width or height; Nothing
        ''' when there is no map or every rectangle was skipped.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF Implements IAttributable.GetCarteBounds
            If oC Is Nothing Then Return Nothing
            Dim R As MyVille
            Dim Rf As MyRectangleF
            Dim Rec As MyRectangleF
            For Each R In List
                Rec = R.GetCarteBounds
                If Rec.Width = 0 Or Rec.Height = 0 Then
                Else
                    If Rf Is Nothing Then
                        Rf = Rec
                    Else
                        Rf.Union(Rec)
                    End If
                End If
            Next
            Return Rf
        End Function

        ''' <summary>
        ''' Same union as GetCarteBounds but over the items' real Bounds.
        ''' </summary>
        Public Function GetReelBounds() As MyRectangleF Implements IAttributable.GetReelBounds
            If oC Is Nothing Then Return Nothing
            Dim R As MyVille
            Dim Rf, Rec As MyRectangleF
            For Each R In List
                Rec = R.Bounds
                If Rec.Width = 0 Or Rec.Height = 0 Then
                Else
                    If Rf Is Nothing Then
                        Rf = Rec
                    Else
                        Rf.Union(Rec)
                    End If
                End If
            Next
            Return Rf
        End Function

        ''' <summary>
        ''' On OK, the dialog's upper and lower values become the zoom limits.
        ''' </summary>
        Public Function SetZoomProprietes() As Boolean Implements IAttributable.SetZoomProprietes
            Dim ZP As New ZoomProprietes(Me)
            If ZP.ShowDialog = DialogResult.OK Then
                ZoomLimiteSup = CDbl(ZP.ZoomSup.Value)
                ZoomLimiteInf = CDbl(ZP.ZoomInf.Value)
                Return True
            Else
                Return False
            End If
        End Function
        Public Property ZoomLimiteSup() As Double Implements ICalque.ZoomLimiteSup
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal Value As Double)
                mZoomLimiteSup = Value
            End Set
        End Property

        Public Property ZoomLimiteInf() As Double Implements ICalque.ZoomLimiteInf
            Get
                Return mZoomLimiteInf
            End Get
            Set(ByVal Value As Double)
                mZoomLimiteInf = Value
            End Set
        End Property

        ''' <summary>
        ''' mIDIndex is a Single, so the getter converts it with CInt.
        ''' </summary>
        Public Property IDIndex() As Integer Implements ICoucheMSH.IDIndex, IAttributable.IDIndex
            Get
                Return CInt(mIDIndex)
            End Get
            Set(ByVal Value As Integer)
                mIDIndex = Value
            End Set
        End Property

        Public Property TableSELRAZO() As MyTable Implements ICoucheMSH.TableSELRAZO, IAttributable.TableSELRAZO
            Get
                Return TaSELRAZO
            End Get
            Set(ByVal Value As MyTable)
                TaSELRAZO = Value
            End Set
        End Property


        Public Property Graphs() As MyGraphs Implements IDiscretisable.Graphs
            Get
                Return mGraphs
            End Get
            Set(ByVal Value As MyGraphs)
                mGraphs = Value
            End Set
        End Property


        Public Property ValueType() As TypeValeur Implements IDiscretisable.ValueType
            Get
                Return mValueType
            End Get
            Set(ByVal Value As TypeValeur)
                mValueType = Value
            End Set
        End Property

        ''' <summary>
        ''' Selection phrases are evaluated by the shared utilities against this layer.
        ''' </summary>
        Public Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements IAttributable.GetArrayIndexFromSelection
            Return MyIAttributableUtilities.GetArrayIndexFromSelection(Me, Phrase)
        End Function
        Public Sub ClearVariables() Implements IAttributable.ClearVariables
            Vars.Clear()
        End Sub
        Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind
            MyIAttributableUtilities.DataBind(oC, Me, Redessine)
        End Sub
        ''' <summary>
        ''' Imports the given variables into the layer's own set.
        ''' </summary>
        Public Sub InitVariables(ByVal Vars As Parseur.MyVariables) Implements IAttributable.InitVariables
            Me.Vars.AddImport(Vars)
        End Sub
        Public Sub AddVariable(ByVal Var As Parseur.MyVariable) Implements IAttributable.AddVariable
            MyIAttributableUtilities.AddVariable(Me, Var)
        End Sub
        Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
            MyIAttributableUtilities.ChangeNomVariable(Me, OldVar, NewVar)
        End Sub
        Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
            MyIAttributableUtilities.ModifieVariable(Me.oC, Me, NomVar)
        End Sub

        ''' <summary>
        ''' A holds 1-based file positions; for each one matching an item, position minus one is
        ''' added to the selection, so position 3 selects 2.
        ''' </summary>
        Public Sub SetResultatRechercheMultiple(ByVal A As MyRowIDArray) Implements IAttributable.SetResultatRechercheMultiple
            oC.mP.mSelectedIDs.Clear()
            For I As Integer = 0 To CType(A, ArrayList).Count - 1
                Dim V As MyVille = CType(ItemByPositionDansFichier(A.Item(I)), MyVille)
                If V IsNot Nothing Then oC.mP.mSelectedIDs.Add(A.Item(I) - 1)
            Next
            oC.Invalidate()
            ' The data view is refreshed only when something ended up selected.
            If oC.mP.HasSelection Then
                oC.mP.VisualiserDonneesSelection()
            End If
        End Sub

        Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
            MyIAttributableUtilities.SetIDVar(Me.oC, Me, NomVar)
        End Sub
        Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
            MyIAttributableUtilities.SetDiagrammesVar(oC, Me, NomVar, Forced, Redessine)
        End Sub
        Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
            MyIAttributableUtilities.SetValeurVar(Me.oC, Me, NomVar, Redessine, False, IsMessage)
        End Sub

        Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar
            MyIAttributableUtilities.SetCategorieVar(Me, NomVar, Redessine, False, IsMessage)
        End Sub
        '-----------------------------------------------------------------------------------
        '      selection d un schema de couleurs.
        '-----------------------------------------------------------------------------------
        Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur, IDiscretisable.OuvreSchemaBordure
            ' The colour schema is applied through the layer puce background.
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, Puce.mPuce.mBack, NomSchema, Redessine, Inverse)
        End Sub
        '-----------------------------------------------------------------------------------
        '      selection d un schema de couleurs.
        '-----------------------------------------------------------------------------------
        Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur, IDiscretisable.OuvreSchemaBordure
            ' Same as the named overload but picks the schema by index.
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, Puce.mPuce.mBack, Index)
        End Sub

        Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            ' The symbol schema is applied through the layer puce.
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, Puce.mPuce, NomSchema, Redessine, Inverse)
        End Sub
        ''' <summary>
        ''' Ouvre un schema selon un index
        ''' </summary>
        ''' <param name="Index">Index du schema, if 99 retourne le dernier symbole</param>
        ''' <remarks></remarks>
        Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            ' Index 99 picks the last symbol, as the summary above states.
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, Puce.mPuce, Index)
        End Sub
        Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
            MyIAttributableUtilities.SetSupprimeVar(Me, NomVar, Redessine)
        End Sub
        Public Sub Rechercher() Implements IAttributable.Rechercher

            ' Without a table there is nothing to search.
            If TaSELRAZO Is Nothing Then Return
            ' Points the data panel at this group before starting the search.
            oC.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString
            oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
            oC.mP.onRechercher()
        End Sub
        Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
            ' Selects this group in the data panel without searching.
            oC.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString
            oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
        End Sub
        Public Sub SetRapportStatistique(ByVal V As Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            ' Each entry is "Label:key:flag"; the default report covers sum, count, minimum,
            ' maximum, mean, standard deviation and variance.
            Dim Ar As New ArrayList
            Ar.Add("Somme:somme:1")
            Ar.Add("N:n:0")
            Ar.Add("Minimum:min:1")
            Ar.Add("Maximum:max:1")
            Ar.Add("Moyenne:moyenne:1")
            Ar.Add("Ecart-type:std:1")
            Ar.Add("Variance:variance:1")
            SetRapportStatistique("", V, Ar, x, y, Redessine)
        End Sub

        ''' <summary>
        ''' Nothing unless the attached table is backed by a database.
        ''' </summary>
        Public ReadOnly Property Database() As MyDatabase
            Get
                If DatabaseTable IsNot Nothing Then
                    Return DatabaseTable.DataBase
                End If
            End Get
        End Property
        Public ReadOnly Property IsDatabaseTable() As Boolean
            Get
                ' False when no table is attached.
                If TableSELRAZO IsNot Nothing Then Return TableSELRAZO.IsDataBaseTable
            End Get
        End Property
        Public ReadOnly Property DatabaseTable() As MyDatabaseTable
            Get
                ' Nothing unless IsDatabaseTable is True.
                If IsDatabaseTable Then
                    Return TableSELRAZO.DataBaseTable
                End If
            End Get
        End Property
        Public Property Requetes() As MyDatabaseRequetes
            Get
                ' Getter and setter do nothing without a database.
                If Database IsNot Nothing Then
                    Return Database.Requetes
                End If
            End Get
            Set(ByVal value As MyDatabaseRequetes)
                If Database IsNot Nothing Then Database.Requetes = value
            End Set
        End Property
        ''' <summary>
        ''' Data view bound to this layer; not serialized.
        ''' </summary>
        Public Property DonneesView() As DatabaseDonneeView Implements IAttributable.DonneesView
            Get
                Return mDV
            End Get
            Set(ByVal value As DatabaseDonneeView)
                mDV = value
            End Set
        End Property

        ''' <summary>
        ''' With a database, opens the query dialog; without one, and with a table attached, offers
        ''' to create a database in the table's folder.
        ''' </summary>
        Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
            If DatabaseTable IsNot Nothing Then
                Dim R As New SELRAZO.Data.Formes.Database.Requetes(DatabaseTable, Requetes)
                R.ShowDialog()
            Else
                If TaSELRAZO Is Nothing Then Exit Sub
                If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                    Dim Fi As New IO.FileInfo(TaSELRAZO.Fichier)
                    DataBases.SetProprietes(Fi.DirectoryName)
                End If
            End If
        End Sub
        Public Property Projection() As Parseur.GeoProjections.IProjection Implements IProjectable.Projection
            Get
                Return mProjection
            End Get
            Set(ByVal value As Parseur.GeoProjections.IProjection)
                mProjection = value
            End Set
        End Property
        ''' <summary>
        ''' Sets the projection only when none is set, using a clone so later changes to Pr do not
        ''' reach the layer.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As Parseur.GeoProjections.IProjection) Implements IProjectable.SetProjectionBeforeProjecting
            If mProjection Is Nothing Then mProjection = CType(Pr.Clone, IProjection)
        End Sub
        ''' <summary>
        ''' The .msh stays open while every item recomputes its bounds, then the spatial index is
        ''' rebuilt and the file closed.
        ''' </summary>
        Public Sub RecalculBounds() Implements IProjectable.RecalculBounds
            OpenPTS()
            For Each V As MyVille In Me
                V.RecalculBounds()
            Next
            ReBuildSpatialIndex()
            ClosePTS()
        End Sub
        Public Sub SetAltitude()
            ' Only runs when connected; the layer is marked 3D and saved back to its source .msh.
            If IsConnected() = False Then Exit Sub
            OpenPTS()
            For Each V As MyVille In Me
                V.SetAltitude()
            Next
            mIs3D = True
            SauverMSH(FichierSourceMSH)
        End Sub
        ''' <summary>
        ''' Acts only while IsOpenPTS is True; then each item opens its own data.
        ''' </summary>
        Public Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems
            If IsOpenPTS = False Then Return
            For Each V As MyVille In Me
                V.OpenPTS()
            Next
        End Sub
        Public Sub OpenPTS() Implements ICoucheMSH.OpenPTS
            ' Creates the reader on first use and loads the file's information with the layer
            ' projection; nothing happens when the file does not exist.
            If IO.File.Exists(FichierSourceMSH) Then
                If MSH Is Nothing Then MSH = New MyMSH
                MSH.GetFileInfoAlaVolee(FichierSourceMSH, mProjection)
            End If
        End Sub
        Public Sub ClosePTS() Implements ICoucheMSH.ClosePTS
            ' The reader is released only while the source file exists.
            If IO.File.Exists(FichierSourceMSH) Then
                If MSH IsNot Nothing Then
                    MSH.Dispose()
                    MSH = Nothing
                End If
            End If
        End Sub


        ''' <summary>
        ''' Acts only while IsOpenPTS is True.
        ''' </summary>
        Public Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
            If IsOpenPTS = False Then Return
            For Each V As MyVille In Me
                V.ClosePTS()
            Next
        End Sub
        Public Sub OpenPaths() Implements ICoucheMSH.OpenPaths

        End Sub
        ''' <summary>
        ''' The index is always stored, but items are updated only for a non-negative index.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheMSH.SetIDIndex, IAttributable.SetIDIndex
            mIDIndex = Index
            If Index >= 0 Then
                For Each V As MyVille In List
                    V.SetIDIndex(Index)
                Next
            End If
        End Sub

        ''' <summary>
        ''' List indexes 0 to Count - 1.
        ''' </summary>
        Public Function SelectALL() As SELRAZO.Config.Index.MyRowIDArray Implements IAttributable.SelectALL
            Dim Li As New SELRAZO.Config.Index.MyRowIDArray
            For I As Integer = 0 To Count - 1
                Li.Add(I)
            Next
            Return Li
        End Function

        ''' <summary>
        ''' Keeps the points whose position lies inside the region R and returns their Row values.
        ''' The region's bounds are measured with a temporary Graphics of the panel; when its width
        ''' or height is 0 the result is empty.
        ''' </summary>
        Public Function SelectRegion(ByVal R As Region, ByVal Inter As TypeIntersection) As SELRAZO.Config.Index.MyRowIDArray Implements IAttributable.SelectRegion
            Dim Li As New SELRAZO.Config.Index.MyRowIDArray
            Dim GR As Graphics = oC.mP.CreateGraphics
            Dim RFR As RectangleF = R.GetBounds(GR)
            Dim RF As New MyRectangleF(RFR.X, RFR.Y, RFR.Width, RFR.Height)
            GR.Dispose()
            If RF.Width > 0 And RF.Height > 0 Then
                Dim Ld As List(Of IQuadObject)
                If mTreeQuad IsNot Nothing Then
                    'le problème ici c est que
                    'comme c est un arbre de quatrail
                    'on trouve pas tous les points
                    Ld = mTreeQuad.Query(RF)
                Else
                    ' Without a quadtree every item is a candidate.
                    Ld = New List(Of IQuadObject)
                    For I As Integer = 0 To Count - 1
                        Ld.Add(Item(I))
                    Next
                End If
                For I As Integer = 0 To Ld.Count - 1
                    Dim V As MyVille = CType(Ld(I), MyVille)
                    Dim Pt As MyTriPoint = V.GetPosition()
                    If (R.IsVisible(Pt.ToPointF)) Then Li.Add(Ld(I).Row)
                Next
            End If

            Return Li
        End Function

        ''' <summary>
        ''' Builds a network linking each pair of points with a straight two-point segment and its
        ''' distance. Four points give six segments with IDs "1" to "6", for the pairs (0,1), (0,2),
        ''' (0,3), (1,2), (1,3) and (2,3); fewer than two points give an empty network.
        ''' </summary>
        Public Function CreerReseauxFromPoints() As MyReseaux
            Dim R As New MyReseaux
            R.SetParentCarte(oC)
            Dim I As Integer = 1
            For m As Integer = 0 To Count - 2
                Dim Mm As MyVille = Item(m)
                For n As Integer = m + 1 To Count - 1
                    Dim Mn As MyVille = Item(n)
                    Dim RX As New MyReseau
                    RX.ID = I.ToString
                    RX.mNoeudOri = Mm.ID
                    RX.mNoeudDest = Mn.ID
                    Dim Li As New MyTriPointArray
                    Li.Add(Mm.Coord.Clone)
                    Li.Add(Mn.Coord.Clone)
                    RX.DistanceOriDest = MyIntersection.Distance(Li.Item(0), Li.Item(1))
                    Dim MyP As New MyPoint
                    MyP.mOp = Li
                    RX.mPts.Add(MyP)
                    R.Add(RX)
                    I += 1
                Next
            Next
            Return R
        End Function

        ''' <summary>
        ''' Opens the .msh, then collects clones of the distinct coordinates; duplicates are tested
        ''' with Contains.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim R As New MyTriPointArray
            OpenPTS()
            For Each I As MyVille In Me
                If R.Contains(I.Coord) = False Then R.Add(I.Coord.Clone)
            Next
            Return R
        End Function

        ''' <summary>
        ''' Screen coordinates of every item, duplicates kept, added without updating bounds.
        ''' </summary>
        Public Function GetScreenPoints(ByVal oC As MyCartes) As MyTriPointArray
            Dim R As New MyTriPointArray
            OpenPTS()
            For Each I As MyVille In Me
                Dim Pts As PointF = oC.GetPTPBoxFromReelCoordonnees(I.Coord)
                Dim pf As New MyTriPoint(Pts)
                R.AddSansBounds(pf)
            Next
            Return R
        End Function

        ''' <summary>
        ''' Writes a new table to Path with one row per item in list order and renumbers
        ''' IndexPostionDansFichier to K + 1. Returns False when the current table file is missing;
        ''' with no table nothing is written.
        ''' </summary>
        Friend Function RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
            If TaSELRAZO IsNot Nothing Then
                If IO.File.Exists(TaSELRAZO.Fichier) = False Then Return False
                Dim Tp As String
                Tp = GetFreeFile("TEMP", "_TempPoints", "selrazo")
                Dim Tab As New MyTable
                Tab.NouveauFichier = Tp
                Dim Vars As Parseur.MyVariables = TaSELRAZO.VariablesAttributs
                ' The identifier column is widened to the longest ID: a column of length 5 and an
                ' ID "VILLE123" give length 8.
                If mIDIndex > -1 Then
                    Dim Max As Integer = Vars.Item(mIDIndex).Longueur
                    For I As Integer = 0 To Me.Count - 1
                        Dim Item As MyVille = Me.Item(I)
                        If Item.ID.Length > Max Then Max = Item.ID.Length
                    Next
                    Vars.Item(mIDIndex).Longueur = Max
                End If
                Tab.InitTab(Vars)
                'reinit les identifiants 
                For K As Integer = 0 To Count - 1
                    Dim Zm As MyVille = Item(K)
                    Dim St() As String
                    ' Points drawn on the map have no row yet: they copy row 1 with their ID put
                    ' in the identifier column, and their drawn flag is cleared.
                    If Zm.IsDessine = True Then
                        St = TaSELRAZO.RecupLigneTexte(1)
                        If mIDIndex > -1 Then St(mIDIndex) = Zm.ID
                        Zm.IsDessine = False
                    Else
                        ' Other points reuse their old row when their position lies between 1 and
                        ' N, otherwise row 1.
                        If Zm.IndexPostionDansFichier <= TaSELRAZO.N And Zm.IndexPostionDansFichier > 0 Then
                            St = TaSELRAZO.RecupLigneTexte(Zm.IndexPostionDansFichier)
                        Else : St = TaSELRAZO.RecupLigneTexte(1)
                        End If
                    End If
                    Zm.IndexPostionDansFichier = K + 1
                    If mIDIndex > -1 Then St(mIDIndex) = Zm.ID
                    Vars.SetValues(St)
                    Tab.RempliTab(Vars, True)
                Next
                ' The source table is closed before the temporary file is copied to Path and
                ' deleted.
                Tab.RempliFin()
                TaSELRAZO.CloseTable()
                IO.File.Copy(Tp, Path, True)
                IO.File.Delete(Tp)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Sets or clears the drawn flag on every item.
        ''' </summary>
        Friend Function SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            For I As Integer = 0 To Me.Count - 1
                Item(I).IsDessine = IsDraw
            Next
        End Function

        ''' <summary>
        ''' True when at least one item is flagged as drawn.
        ''' </summary>
        Friend Function IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            For I As Integer = 0 To Me.Count - 1
                If Item(I).IsDessine Then Return True
            Next
        End Function

        ''' <summary>
        ''' True when every item is flagged as drawn, and also for an empty layer.
        ''' </summary>
        Friend Function IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            For I As Integer = 0 To Me.Count - 1
                If Item(I).IsDessine = False Then Return False
            Next
            Return True
        End Function

        Friend Sub SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            'permet au projet de conserver le chemin d'accès au fichier
            If TaSELRAZO Is Nothing Then Exit Sub
            ' The table path is kept so the project can store it, and split into library and file
            ' name.
            PathTaSELRAZO = TaSELRAZO.Fichier
            'à l'enregistrement de l'environnement
            SetLibrairieEtNom()
        End Sub

        Friend Sub SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            ' Nothing is done without a table path.
            If PathTaSELRAZO = Nothing Then Exit Sub
            ' PathTaSELRAZO must contain a backslash; the part before the last one is the library
            ' folder. "D:\lib\villes.selrazo" gives folder "D:\lib", name "villes" and shape file
            ' "D:\lib\villes.msh".
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) = False Then
                ' When the folder is not a declared library the user may declare it; the test runs
                ' again afterwards so a library created in the dialog is used.
                If MsgBox(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & " n'est pas déclaré en tant que librairie." & vbNewLine & _
                  "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & vbNewLine & _
                  "avec le même nom de librairie, mais pas obligatoirement le même chemin." & vbNewLine & _
                  "Voulez-vous créer la librairie associée au chemin " & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "?", MsgBoxStyle.YesNo, "Librairie") = MsgBoxResult.Yes Then
                    Dim mc As New SELRAZO.Carte.Formes.Configuration.Library(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                    mc.ShowDialog()
                End If
            End If
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                LibTaSELRAZO = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                NomFicTaSELRAZO = PathTaSELRAZO.Substring(PathTaSELRAZO.LastIndexOf("\") + 1)
                NomFicTaSELRAZO = NomFicTaSELRAZO.Substring(0, NomFicTaSELRAZO.LastIndexOf("."))
                ' The .msh path is rebuilt from the library folder and the table's base name.
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "\" & NomFicTaSELRAZO & ".msh"
            End If
        End Sub
        'ouverture de la table de donnees en restituant les variables

        Friend Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH

            ' Finds the data table: first the stored path, then the same file name in the library
            ' named LibTaSELRAZO. When neither works, a message is shown and False returned.
            If IO.File.Exists(PathTaSELRAZO) Then
                TaSELRAZO = New MyTable
                TaSELRAZO.Fichier = PathTaSELRAZO
            Else
                If LibTaSELRAZO <> Nothing Then
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTaSELRAZO) Then
                        Dim Pth As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(LibTaSELRAZO)
                        If IO.File.Exists(Pth & "\" & NomFicTaSELRAZO & ".selrazo") Then
                            PathTaSELRAZO = Pth & "\" & NomFicTaSELRAZO & ".selrazo"
                            TaSELRAZO = New MyTable
                            TaSELRAZO.Fichier = PathTaSELRAZO
                        Else
                            MsgBox("Les points" & NomFicTaSELRAZO & " n'existe pas dans la librairie " & LibTaSELRAZO & "." & vbNewLine & _
                            "Si vous disposez des points " & NomFicTaSELRAZO & "," & vbNewLine & _
                            " placez le fichier " & NomFicTaSELRAZO & ".selrazo dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                            Return False
                        End If
                    Else
                        MsgBox("La librairie " & LibTaSELRAZO & " n'existe pas." & vbNewLine & _
                            "Si vous disposez des points " & NomFicTaSELRAZO & "," & vbNewLine & _
                            " créez-la, placez le fichier dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                Else
                    ' Without a library and without a path the group was never saved; with a path
                    ' the file is missing. Both cases return False.
                    If PathTaSELRAZO = Nothing Then
                        MsgBox("Le groupe de points " & GR & " n'est pas enregistré pour le moment." & vbNewLine & _
                            "Pensez à le sauvegarder dans un fichier .msh." & vbNewLine & vbNewLine & _
                            "Cela ne perturbe pas l'ouverture de la carte.", MsgBoxStyle.Information, "Information")
                    Else
                        MsgBox("Le fichier " & PathTaSELRAZO & " est introuvable." & vbNewLine & _
                        "Si vous disposez du fichier, créez l'arborescence, placez le dedans et réessayez." & vbNewLine & vbNewLine & _
                        "La carte est ouverte sans les points " & GR & ".", MsgBoxStyle.Information, "Avertissement")
                    End If
                    Return False
                End If
            End If
            ' The variables are rebuilt from the table while keeping the properties of the
            ' previous set, which is copied first and disposed afterwards.
            Dim V As Base.Variables.MyVariables = CType(Vars.Clone, Base.Variables.MyVariables)
            Vars = New Base.Variables.MyVariables
            Vars.AddImport(TaSELRAZO.VariablesAttributs)
            Vars.SetProprietes(V)
            V.Dispose()
            ' An identifier index no longer valid is cleared: with 5 variables, an index of 7
            ' becomes -1.
            If mIDIndex >= Vars.Count Then mIDIndex = -1
            ' When the stored .msh is missing, the one next to the table with the same base name
            ' is tried.
            If IO.File.Exists(FichierSourceMSH) = False Then
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf(".")) & ".msh"
            End If
            If IO.File.Exists(FichierSourceMSH) = False Then
                MsgBox("La fichier " & FichierSourceMSH & " n'existe pas." & vbNewLine & _
                    "Si vous disposez du fond de carte, placez le dans la librairie " & vbNewLine & _
                    "et réessayez.", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Asks for a file name and saves the layer there, choosing how the table is produced.
        ''' </summary>
        Friend Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheMSH.SaveAs
            Dim SP As New SELRAZO.Windows.Forms.Librairies.SaveFile
            SP.NomFichier = NomGR
            SP.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            SP.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            SP.IsValideNameCouche = True
            If SP.ShowDialog = DialogResult.OK Then
                ' Pref is the chosen path without its extension; the .msh and .selrazo files share
                ' it.
                Dim Pref As String = SP.FileName.Substring(0, SP.FileName.LastIndexOf("."))
                Dim MS As New SELRAZO.Carte.Formats.MSH.MyMIGtoMSH
                Try
                    'ici traiter le cas ou tous les points sont à sauvegarder!
                    'est ce que tous les points sont a sauver ?
                    If IsDessine() Then
                        If IsAllDessine() Then
                            For I As Integer = 0 To Count - 1
                                Item(I).IndexPostionDansFichier = I + 1
                            Next
                            MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True)
                        Else
                            If TaSELRAZO IsNot Nothing Then
                                If IO.File.Exists(TaSELRAZO.Fichier) = False Then
                                    For I As Integer = 0 To Count - 1
                                        Item(I).IndexPostionDansFichier = I + 1
                                    Next
                                    MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True)
                                Else
                                    ' When the table cannot be rebuilt it is copied unchanged.
                                    If RecreerTableSELRAZO(Pref & ".selrazo") = False Then
                                        IO.File.Copy(TaSELRAZO.Fichier, Pref & ".selrazo", True)
                                    End If
                                    MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False)
                                End If
                            Else
                                For I As Integer = 0 To Count - 1
                                    Item(I).IndexPostionDansFichier = I + 1
                                Next
                                MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True)
                            End If
                        End If
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If IO.File.Exists(TaSELRAZO.Fichier) = False Then
                                For I As Integer = 0 To Count - 1
                                    Item(I).IndexPostionDansFichier = I + 1
                                Next
                                MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True)
                            Else
                                ' The copy is skipped when the table already sits at the target
                                ' path, compared without case.
                                If TaSELRAZO.Fichier.ToLower <> Pref.ToLower & ".selrazo" Then IO.File.Copy(TaSELRAZO.Fichier, Pref & ".selrazo", True)
                                MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False)
                            End If
                        Else
                            For I As Integer = 0 To Count - 1
                                Item(I).IndexPostionDansFichier = I + 1
                            Next
                            MS.Save(Pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True)
                        End If
                    End If
                    'REINITIALISATION
                    If IO.File.Exists(Pref & ".selrazo") = True Then
                        ' Once the .selrazo exists, drawn flags are cleared and the layer reads
                        ' its table from the new file.
                        SetDessine(False)
                        ' From now on the layer reads its table from the file just written.
                        PathTaSELRAZO = Pref & ".selrazo"
                        TaSELRAZO = New MyTable
                        TaSELRAZO.Fichier = Pref & ".selrazo"
                        ' When asked, the data panel is refreshed on this group.
                        If IsReInitialise = True Then
                            ParentCarte.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Polygone.ToString
                            ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.mP.DataBind(False)
                        End If
                    End If
                    ' The source .msh is repointed only when the save actually produced the file.
                    If IO.File.Exists(SP.FileName) Then FichierSourceMSH = SP.FileName
                Catch ex As Exception
                    ' Any failure is shown to the user and the last visited directory is left
                    ' unchanged.
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                    Exit Sub
                End Try
                ' Remembers the folder of the chosen file for the next dialog.
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = SP.FileName.Substring(0, SP.FileName.LastIndexOf("\"))
            End If
        End Sub
        ''' <summary>
        ''' Saves to Path with the same cases as SaveAs, using the parent map's projection and
        ''' origin bounds; afterwards the table is reopened from the new file and closed. The source
        ''' .msh is repointed only when the old one is missing.
        ''' </summary>
        Friend Sub SauverMSH(ByVal Path As String) Implements IAttributable.SauverMSH
            'les differnts cas à traiter
            'Il y a t il une table de donnee ?
            'oui => Il y a t il des elements effaces de la carte ?
            'oui => peut on les effacer facilement => oui !
            Dim MS As MyMIGtoMSH
            ' Without a parent map nothing is saved.
            If oC Is Nothing Then Exit Sub
            Dim Pref As String = Path.Substring(0, Path.LastIndexOf("."))
            MS = New MyMIGtoMSH
            Try
                If IsDessine() Then
                    If IsAllDessine() Then
                        For I As Integer = 0 To Count - 1
                            Item(I).IndexPostionDansFichier = I + 1
                        Next
                        MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, True)
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If IO.File.Exists(TaSELRAZO.Fichier) = False Then
                                For I As Integer = 0 To Count - 1
                                    Item(I).IndexPostionDansFichier = I + 1
                                Next
                                MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, True)
                            Else
                                If RecreerTableSELRAZO(Pref & ".selrazo") = False Then
                                    IO.File.Copy(TaSELRAZO.Fichier, Pref & ".selrazo", True)
                                End If
                                MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, False)
                            End If
                        Else
                            For I As Integer = 0 To Count - 1
                                Item(I).IndexPostionDansFichier = I + 1
                            Next
                            MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, True)
                        End If
                    End If
                Else
                    If TaSELRAZO IsNot Nothing Then
                        If IO.File.Exists(TaSELRAZO.Fichier) = False Then
                            For I As Integer = 0 To Count - 1
                                Item(I).IndexPostionDansFichier = I + 1
                            Next
                            MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, True)
                        Else
                            If TaSELRAZO.Fichier.ToLower <> Pref.ToLower & ".selrazo" Then IO.File.Copy(TaSELRAZO.Fichier, Pref & ".selrazo", True)
                            MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, False)
                        End If
                    Else
                        For I As Integer = 0 To Count - 1
                            Item(I).IndexPostionDansFichier = I + 1
                        Next
                        MS.Save(Pref, Me, oC.mProjection, oC.OrigineBounds, True)
                    End If
                End If
                If IO.File.Exists(Pref & ".selrazo") = True Then
                    SetDessine(False)
                    If IO.File.Exists(FichierSourceMSH) = False Then
                        If IO.File.Exists(Pref & ".msh") = True Then
                            FichierSourceMSH = Pref & ".msh"
                        End If
                    End If
                    PathTaSELRAZO = Pref & ".selrazo"
                    TaSELRAZO = New MyTable
                    TaSELRAZO.Fichier = Pref & ".selrazo"
                    ' The new table object is closed right away; later readers open it again.
                    TaSELRAZO.CloseTable()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                Exit Sub
            End Try

        End Sub

        ''' <summary>
        ''' ArrayIndexSelection holds 1-based file positions. The items at those positions are added
        ''' to a temporary layer whose table receives their rows, then that layer is saved to Pref
        ''' &amp; ".msh".
        ''' </summary>
        Public Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As ArrayList) Implements IAttributable.SauverMSHSelection
            If ArrayIndexSelection.Count <= 0 Then Exit Sub
            If TableSELRAZO Is Nothing Then Exit Sub
            Dim mt As New MyVilles
            mt.oC = oC
            mt.TableSELRAZO = New Data.MyTable
            mt.TableSELRAZO.Fichier = Pref & ".selrazo"
            Dim Vras As Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            mt.TableSELRAZO.InitTab(Vras)
            mt.FichierSourceMSH = FichierSourceMSH
            mt.mProjection = mProjection
            ' The loop runs over table rows; a selected position beyond Count or without a
            ' matching item is skipped.
            For I As Integer = 1 To TableSELRAZO.N
                If ArrayIndexSelection.Contains(I) Then
                    If I <= Me.Count Then
                        Dim eS As MyVille = CType(ItemByPositionDansFichier(I), MyVille)
                        If eS IsNot Nothing Then
                            ' The selected items themselves, not clones, are attached to the
                            ' temporary layer, and Add gives them that layer's puce.
                            eS.oVs = mt
                            mt.Add(eS)
                            ' The first selected item sets the puce of the temporary layer.
                            If mt.Count = 1 Then
                                mt.Puce.mPuce.GetProprietesFromPuce(eS.Puce.mPuce)
                            End If
                            Dim St() As String = TableSELRAZO.RecupLigneTexte(I)
                            Vras.SetValues(St)
                            mt.TableSELRAZO.RempliTab(Vras, True)
                        End If
                    End If
                End If
            Next
            mt.TableSELRAZO.RempliFin()
            mt.TableSELRAZO.CloseTable()
            ' Both tables are closed before saving.
            TableSELRAZO.CloseTable()
            'sauver TaSELRAZO
            mt.SauverMSH(Pref & ".msh")
        End Sub

        ''' <summary>
        ''' Sorting needs a table and an identifier variable; otherwise a message explains why and
        ''' nothing changes.
        ''' </summary>
        Public Sub TriMSH() Implements ICoucheMSH.TriMSH
            If oC Is Nothing Then Exit Sub
            If TaSELRAZO Is Nothing Then
                'Il faut permettre de trier les données de la carte qui ne sont pas encore importé
                'on suggere d'enregistrer le fichier
                MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbNewLine & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Return
            End If
            If IDIndex = -1 Then
                MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbNewLine & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Return
            End If
            Dim MMTV As New SELRAZO.Carte.Formes.Variables.MMTChoixByVars(TaSELRAZO.VariablesAttributs)
            If MMTV.ShowDialog = DialogResult.OK Then
                Dim ByVars As String = MMTV.ByVars
                ' An empty prefix means the user cancelled the save dialog.
                Dim Pref As String = oC.mP.SaveDialog_Prefixe(TaSELRAZO)
                If Pref = Nothing Then
                    MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Tri de fond de carte")
                    Return
                End If
                ' Passes the chosen sort variables, target prefix, table and identifier index to
                ' the four-argument TriMSH.
                TriMSH(Pref, ByVars, TaSELRAZO, IDIndex)
            End If
        End Sub
        ''' <summary>
        ''' Each item applies the rotation itself.
        ''' </summary>
        Public Sub Rotate(ByVal R As SELRAZO.Carte.Fonctions.TypeRotation)
            For Each Zn As MyVille In List
                Zn.Rotate(R)
            Next
        End Sub

        Public Sub CalculeSTATS() Implements ICoucheMSH.CalculeSTATS, IDiscretisable.CalculeSTATS
            ' An empty layer keeps its old statistics.
            If Count = 0 Then Exit Sub
            Dim S As DictionaryEntry
            Dim V As Base.Variables.MyVariable
            Dim St As MyStat
            For Each S In Vars
                V = S.Value
                ' Only numeric variables get a statistic; it is computed from the table cells and
                ' stored as a clone on the layer variable.
                If Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    St = New MyStat
                    St.AddValue(GetVecteurValeur(V))
                    'probleme d'optimisation pour plus tard 
                    'a enregistrer par zone de toute facon!
                    Vars.Variable(V.Nom).Stat = CType(St.Clone, MyStat)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads each item's cell in column Var.Nom at the item's file position; "," cells are left
        ''' out. Returns the cells as strings, and an empty list when no table is attached.
        ''' </summary>
        Public Function GetVecteurValeur(ByVal Var As Base.Variables.MyVariable) As System.Collections.ArrayList Implements ICoucheMSH.GetVecteurValeur, IDiscretisable.GetVecteurValeur
            Dim R As New System.Collections.ArrayList
            If TaSELRAZO Is Nothing Then Return R
            For Each Item As MyVille In List
                Dim V As Base.Variables.MyVariable = Vars.Variable(Var.Nom)
                If Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    Dim S As String = TaSELRAZO.CellCol(Var.Nom, Item.IndexPostionDansFichier)
                    If S <> "," Then R.Add(S)
                End If
            Next
            Return R
        End Function

        ''' <summary>
        ''' Redraws everything of this group in a fixed order: points, labels, diagrams, diagram
        ''' legends, class legend and reports. An empty layer removes its layers instead.
        ''' </summary>
        Friend Sub Redraw() Implements IAttributable.Redraw
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            oC.mBackGround.Oc = oC
            Dim BOK As Boolean
            'Minimise l'erreur de ref pour les vilelles images
            If Me.Count > 0 Then
                'insertion dans la carte des objets
                'l'utilisateur peut decider d'utiliser des pixmap.
                BOK = True
                RedrawVilles()
                RedrawEtiquettes()
                RedrawDiagrammes()
                RedrawLegendeDiagrammes()
                RedrawLegende()
                RedrawRapports()
            Else
                RemoveCalques()
            End If
            ' The shared legend of all point groups is redrawn only when this layer has items and
            ' the groups ask for a legend; otherwise it is removed.
            If BOK And oC.mVilles.IsLegend Then
                oC.mVilles.RedrawLegende()
            Else
                oC.ListeBMP.Remove("LEGENDE DES GROUPES DE POINTS".ToUpper)
                oC.mDockManager.Remove("LEGENDE DES GROUPES DE POINTS".ToUpper)
            End If
        End Sub
        '----------------------------------------------------------------------
        '      Summary
        '   Dessin des Zones 
        '----------------------------------------------------------------------

        Friend Sub RedrawVilles()
            ' Renders the points into the tiles of layer "GROUPE DE POINTS <NAME>". Candidates are
            ' the items the quadtree finds in view, or every item without a quadtree; when the
            ' view holds none, all layers of this group are removed.
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            Dim RegionCarte As Region
            ' With IsDrawOnlyIntersect, drawing is clipped to the map region as well as the
            ' background.
            If oC.mVilles.IsDrawOnlyIntersect Then RegionCarte = oC.GetRegion
            Dim GRMaj As String = NomCouche.ToUpper
            Dim N As String = "GROUPE DE POINTS" & " " & GRMaj
            If Me.Count > 0 Then
                If oC.ListeBMP.Contains(N) = False Then oC.ListeBMP.Add(N, New MyBMPCalque(True, Me))
                Dim ListeBoundsVille As New ArrayList
                Dim Ldm As List(Of IQuadObject)
                ' The whole visible map in pixels, converted to real coordinates to query the
                ' quadtree.
                Dim CarteBounds As New MyRectangleF(0, 0, CSng(oC.mWidth), CSng(oC.mHeight))
                Dim ViewBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(CarteBounds.ToRectangleF)
                OpenPTS()
                If mTreeQuad IsNot Nothing Then
                    Ldm = mTreeQuad.Query(ViewBounds)
                    If Ldm.Count = 0 Then
                        RemoveCalques()
                        Return
                    End If
                    'pas exhaustif
                    Dim Vm As MyVille
                    For I As Integer = 0 To Ldm.Count - 1
                        Vm = CType(Ldm(I), MyVille)
                        ListeBoundsVille.Add(Vm.Bounds)
                    Next
                Else
                    OpenPTSItems()
                    Ldm = New List(Of IQuadObject)
                    For I As Integer = 0 To Count - 1
                        Dim Vm As MyVille = Item(I)
                        Ldm.Add(Vm)
                        ListeBoundsVille.Add(Vm.Bounds)
                    Next
                End If
                oC.onProgressInfoText("Dessin du groupe de points: " & GRMaj)
                Dim NbImag As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                ' One bitmap per tile; tiles outside the inset rectangle are saved empty without
                ' drawing.
                For I As Integer = 1 To NbImag
                    oC.onPerformStep()
                    Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(I, oC.mWidth, oC.mHeight)
                    Dim BR As MyRectangleF = oC.GetReelBoundsFromPTPBox(BV)
                    Dim mSS As Boolean = False
                    If oC.RectangleEncart IsNot Nothing Then
                        If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                            'on sauvegarde une image vide
                            oC.SaveCalque(Nothing, N, I - 1)
                            mSS = True
                        End If
                    End If
                    If mSS = False Then
                        Dim BMP As New Bitmap(BV.Width, BV.Height)
                        oC.onProgressInfoText("Dessin du groupe de points: " & GRMaj & " " & I.ToString)
                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' ModeExport stays True only while the tile is drawn and is reset before
                        ' the bitmap is saved.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(BMP)
                        ' The map transform is followed by a shift of the tile origin, so the tile
                        ' draws its part of the map in real coordinates.
                        Dim MATX As System.Drawing.Drawing2D.Matrix = oC.GetTransformMatrix
                        MATX.Translate(CSng(-BV.X), CSng(-BV.Y), MatrixOrder.Append)
                        g.Transform = MATX
                        g.Clear(Color.Transparent)
                        If IsDrawableZoom() Then
                            If oC.mVilles.IsDrawOnlyIntersect Then
                                RegionCarte.Intersect(oC.mBackGround.GetRoundedReelRect)
                                g.SetClip(RegionCarte, CombineMode.Intersect)
                            Else
                                g.SetClip(oC.mBackGround.GetRoundedReelRect)
                            End If
                            ' Puce sizes are multiplied by the line ratio and centred on the
                            ' origin before drawing, then divided back: a 10 × 10 puce at ratio 2
                            ' is drawn as (-10, -10, 20, 20) and restored to (-5, -5, 10, 10).
                            Dim Zoom As Double = oC.GetTransformRapportTrait()
                            If mTreeQuad IsNot Nothing Then
                                ' Each tile queries the quadtree again with its own real bounds.
                                Dim Lm As List(Of IQuadObject) = mTreeQuad.Query(BR)
                                For N1 As Integer = 0 To Lm.Count - 1
                                    Dim V As MyVille = CType(Lm(N1), MyVille)
                                    Dim Indice As Integer = Ldm.IndexOf(Lm(N1))
                                    'normalement ils sont initialiser à leur place, le témoigne
                                    V.Puce.mPuce.Bounds = New Rectangle(CInt(-V.Puce.mPuce.Bounds.Width / 2 * Zoom), CInt(-V.Puce.mPuce.Bounds.Height / 2 * Zoom), CInt(V.Puce.mPuce.Bounds.Width * Zoom), CInt(V.Puce.mPuce.Bounds.Height * Zoom))
                                    'le mPuceSchema est toujours associé
                                    If V.mPuceSchema IsNot Nothing Then
                                        V.mPuceSchema.Bounds = New Rectangle(CInt(-V.mPuceSchema.Bounds.Width / 2 * Zoom), CInt(-V.mPuceSchema.Bounds.Height / 2 * Zoom), CInt(V.mPuceSchema.Bounds.Width * Zoom), CInt(V.mPuceSchema.Bounds.Height * Zoom))
                                    End If
                                    V.DrawPuce(g)
                                    V.Puce.mPuce.Bounds = New Rectangle(CInt(V.Puce.mPuce.Bounds.X / Zoom), CInt(V.Puce.mPuce.Bounds.Y / Zoom), CInt(V.Puce.mPuce.Bounds.Width / Zoom), CInt(V.Puce.mPuce.Bounds.Height / Zoom))
                                    If V.mPuceSchema IsNot Nothing Then
                                        V.mPuceSchema.Bounds = New Rectangle(CInt(V.mPuceSchema.Bounds.X / Zoom), CInt(V.mPuceSchema.Bounds.Y / Zoom), CInt(V.mPuceSchema.Bounds.Width / Zoom), CInt(V.mPuceSchema.Bounds.Height / Zoom))
                                    End If

                                Next
                            Else
                                ' Without a quadtree, ListeBoundsVille holds the bounds in the
                                ' same order as Ldm, so index N1 addresses both lists.
                                For N1 As Integer = 0 To Ldm.Count - 1
                                    Dim V As MyVille = CType(Ldm(N1), MyVille)
                                    If BV.IntersectsWith(CType(ListeBoundsVille.Item(N1), MyRectangleF).ToRectangle) Then
                                        'normalement ils sont initialiser à leur place, le témoigne
                                        V.Puce.mPuce.Bounds = New Rectangle(CInt(-V.Puce.mPuce.Bounds.Width / 2 * Zoom), CInt(-V.Puce.mPuce.Bounds.Height / 2 * Zoom), CInt(V.Puce.mPuce.Bounds.Width * Zoom), CInt(V.Puce.mPuce.Bounds.Height * Zoom))
                                        'le mPuceSchema est toujours associé
                                        If V.mPuceSchema IsNot Nothing Then
                                            V.mPuceSchema.Bounds = New Rectangle(CInt(-V.mPuceSchema.Bounds.Width / 2 * Zoom), CInt(-V.mPuceSchema.Bounds.Height / 2 * Zoom), CInt(V.mPuceSchema.Bounds.Width * Zoom), CInt(V.mPuceSchema.Bounds.Height * Zoom))
                                        End If
                                        V.DrawPuce(g)
                                        V.Puce.mPuce.Bounds = New Rectangle(CInt(V.Puce.mPuce.Bounds.X / Zoom), CInt(V.Puce.mPuce.Bounds.Y / Zoom), CInt(V.Puce.mPuce.Bounds.Width / Zoom), CInt(V.Puce.mPuce.Bounds.Height / Zoom))
                                        If V.mPuceSchema IsNot Nothing Then
                                            V.mPuceSchema.Bounds = New Rectangle(CInt(V.mPuceSchema.Bounds.X / Zoom), CInt(V.mPuceSchema.Bounds.Y / Zoom), CInt(V.mPuceSchema.Bounds.Width / Zoom), CInt(V.mPuceSchema.Bounds.Height / Zoom))
                                        End If
                                    End If
                                Next
                            End If

                        End If
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()
                        oC.SaveCalque(BMP, N, I - 1)
                        BMP.Dispose()
                    End If
                Next
            Else
                ' An empty layer removes all layers of this group.
                RemoveCalques()
            End If
            If RegionCarte IsNot Nothing Then RegionCarte.Dispose()
        End Sub
        ''' <summary>
        ''' True when at least one item shows label ID with a non-empty text; otherwise the label
        ''' layer is removed instead of drawn.
        ''' </summary>
        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            For I As Integer = 0 To List.Count - 1
                Dim V As MyVille = Item(I)
                If V.mEtiquettes.CleExiste(ID) AndAlso V.mEtiquettes(ID).IsAffiche AndAlso V.mEtiquettes(ID).MacroTexte <> "" Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Redraws one tile, numbered from 1, of label ID. The sort order is refreshed before the
        ''' placement quadtree because GetQuadEtiquette reads it from LTE.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes

            SetParentCarte(oC)
            Dim Eti As MyEtiquette = CType(oC.mEtiquettes.Item(ID), MyEtiquette)
            Dim SS As Boolean
            Dim Ch As String = Eti.ID
            oC.onPerformStep()
            Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(nImages, oC.mWidth, oC.mHeight)
            SS = False
            ' A tile outside the inset rectangle is saved empty.
            If oC.RectangleEncart IsNot Nothing Then
                If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                    oC.SaveCalque(Nothing, Ch, nImages - 1)
                    SS = True
                End If
            End If
            If SS = False Then
                Dim ListeTri As List(Of Integer) = GetTriArrayEtiquette(ID)
                If Not LTE.ContainsKey(ID) Then LTE.Add(ID, ListeTri) Else LTE(ID) = ListeTri
                Dim Ldm As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(ID)
                If Not LQE.ContainsKey(ID) Then LQE.Add(ID, Ldm) Else LQE(ID) = Ldm
                Dim BMP As New Bitmap(BV.Width, BV.Height)
                oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & nImages.ToString)
                BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(BMP)
                g.TranslateTransform(CSng(-BV.X), CSng(-BV.Y))
                g.Clear(Color.Transparent)
                g.SetClip(oC.mBackGround.GetRoundedRectPath)
                ' The clip bounds in real coordinates tell DrawEtiquettes which area is visible.
                Dim RealScreenBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                DrawEtiquettes(g, Eti.ID, RealScreenBounds.ToRectangleF)
                g.Dispose()
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                oC.SaveCalque(BMP, Ch, nImages - 1)
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Redraws every tile of label ID when this layer owns it. A map-level label is first
        ''' adopted by this layer; when no item shows text, its bitmap layer is removed.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
            'refait les étiquettes suivants de leur ID
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            Dim SrcEti As MyEtiquette = CType(oC.mEtiquettes.Item(ID), MyEtiquette)
            If TypeOf SrcEti Is MyCarteEtiquette Then SrcEti.ParentObjet = Me
            Dim Ob As IEtiquettable = SrcEti.ParentObjet
            If Ob Is Me Then
                'alors on redessine
                Dim I As Integer = 0
                Dim Eti As MyEtiquette = SrcEti
                SrcEti.ParentObjet = Me
                Dim Ch As String = Eti.ID
                If HasMacroTexteItems(Eti.ID) Then
                    oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID)
                    If oC.ListeBMP.Contains(Ch) = False Then oC.ListeBMP.Add(Ch, New MyBMPCalque(True, Eti))
                    ' Sort order first, then the placement quadtree built from it; both are cached
                    ' for drawing and hit tests.
                    Dim ListeTri As List(Of Integer) = GetTriArrayEtiquette(ID)
                    If Not LTE.ContainsKey(ID) Then LTE.Add(ID, ListeTri) Else LTE(ID) = ListeTri
                    Dim Ldm As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(ID)
                    If Not LQE.ContainsKey(ID) Then LQE.Add(ID, Ldm) Else LQE(ID) = Ldm
                    Dim NbImag As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    For I = 1 To NbImag
                        oC.onPerformStep()
                        Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(I, oC.mWidth, oC.mHeight)
                        Dim SS As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                                'on sauvegarde une image vide
                                oC.SaveCalque(Nothing, Ch, I - 1)
                                SS = True
                            End If
                        End If
                        If SS = False Then
                            Dim BMP As New Bitmap(BV.Width, BV.Height)
                            oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & I.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(BMP)
                            g.TranslateTransform(CSng(-BV.X), CSng(-BV.Y))
                            g.Clear(Color.Transparent)
                            g.SetClip(oC.mBackGround.GetRoundedRectPath)
                            Dim RealScreenBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                            DrawEtiquettes(g, Eti.ID, RealScreenBounds.ToRectangleF)
                            g.Dispose()
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            oC.SaveCalque(BMP, Ch, I - 1)
                            BMP.Dispose()
                        End If
                    Next
                Else
                    oC.ListeBMP.Remove(Ch)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Redraws every label this layer owns. Point labels whose parent has the same layer name
        ''' are reattached first; when the quadtree finds no item in view, all layers of this group
        ''' are removed.
        ''' </summary>
        Friend Sub RedrawEtiquettes() Implements IEtiquettable.RedrawEtiquettes
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)

            Dim RegionCarte As Region
            If oC.mVilles.IsDrawOnlyIntersect Then RegionCarte = oC.GetRegion
            Dim Ldm As List(Of IQuadObject)
            Dim CarteBounds As New MyRectangleF(0, 0, CSng(oC.mWidth), CSng(oC.mHeight))
            Dim ViewBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(CarteBounds.ToRectangleF)
            OpenPTS()
            If mTreeQuad IsNot Nothing Then
                Ldm = mTreeQuad.Query(ViewBounds)
                If Ldm.Count = 0 Then
                    RemoveCalques()
                    Exit Sub
                End If
            End If
            Dim GRMaj As String = NomCouche.ToUpper
            If Me.Count > 0 Then
                Dim Eti As MyEtiquette
                For Each Dic As DictionaryEntry In oC.mEtiquettes
                    Eti = CType(Dic.Value, MyEtiquette)
                    If TypeOf Eti Is MyVilleEtiquette Then
                        If Eti.ParentObjet.NomCouche = NomCouche Then Eti.ParentObjet = Me
                    End If
                    Dim Ob As IEtiquettable = Eti.ParentObjet
                    If Ob Is Me Then
                        Dim Ch As String = Eti.ID
                        If HasMacroTexteItems(Eti.ID) Then
                            oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID)
                            If oC.ListeBMP.Contains(Ch) = False Then oC.ListeBMP.Add(Ch, New MyBMPCalque(True, Eti))
                            Dim ListeTri As List(Of Integer) = GetTriArrayEtiquette(Eti.ID)
                            If Not LTE.ContainsKey(Eti.ID) Then LTE.Add(Eti.ID, ListeTri) Else LTE(Eti.ID) = ListeTri
                            Dim Ld As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Eti.ID)
                            If Not LQE.ContainsKey(Eti.ID) Then LQE.Add(Eti.ID, Ld) Else LQE(Eti.ID) = Ld
                            Dim NbImag As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                            For I As Integer = 1 To NbImag
                                oC.onPerformStep()
                                Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(I, oC.mWidth, oC.mHeight)
                                Dim SS As Boolean = False
                                If oC.RectangleEncart IsNot Nothing Then
                                    If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                                        'on sauvegarde une image vide
                                        oC.SaveCalque(Nothing, Ch, I - 1)
                                        SS = True
                                    End If
                                End If
                                If SS = False Then
                                    Dim BMP As New Bitmap(BV.Width, BV.Height)
                                    oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & I.ToString)
                                    BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                                    Dim g As Graphics = Graphics.FromImage(BMP)
                                    g.TranslateTransform(CSng(-BV.X), CSng(-BV.Y))
                                    g.Clear(Color.Transparent)
                                    g.SetClip(oC.mBackGround.GetRoundedRectPath)
                                    ' With IsDrawOnlyIntersect the clip becomes the map region
                                    ' intersected with the background path.
                                    If oC.mVilles.IsDrawOnlyIntersect Then
                                        RegionCarte.Intersect(oC.mBackGround.GetRoundedRectPath)
                                        g.SetClip(RegionCarte, CombineMode.Intersect)
                                    Else
                                        g.SetClip(oC.mBackGround.GetRoundedRectPath)
                                    End If
                                    Dim RealScreenBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                                    DrawEtiquettes(g, Eti.ID, RealScreenBounds.ToRectangleF)
                                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                                    g.Dispose()
                                    oC.SaveCalque(BMP, Ch, I - 1)
                                    BMP.Dispose()
                                End If
                            Next
                        Else
                            oC.ListeBMP.Remove(Ch)
                        End If
                    End If
                Next
            Else
                RemoveCalques()
            End If
            If RegionCarte IsNot Nothing Then RegionCarte.Dispose()
        End Sub
        '----------------------------------------------------------------------
        '      Summary
        '   Dessin des Zones 
        '----------------------------------------------------------------------

        Friend Sub RedrawIcones()
            ' Draws icons only when at least one item has one; the layer "ICONES DES POINTS
            ' <NAME>" is removed otherwise. Every item is drawn on each tile, without culling.
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            Dim RegionCarte As Region
            If oC.mVilles.IsDrawOnlyIntersect Then RegionCarte = oC.GetRegion
            Dim GRMaj As String = NomCouche.ToUpper
            If Me.Count > 0 Then
                'insertion dans la carte des objets
                'l'utilisateur peut decider d'utiliser des pixmap.
                Dim Ch As String = "ICONES DES POINTS" & " " & GRMaj
                If HasIcones() Then
                    If oC.ListeBMP.Contains(Ch) = False Then oC.ListeBMP.Add(Ch, New MyBMPCalque(True, Nothing))
                    oC.onProgressInfoText("Dessin des icônes du groupe de points: " & GRMaj)
                    Dim NbImag As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    For I As Integer = 1 To NbImag
                        oC.onPerformStep()
                        Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(I, oC.mWidth, oC.mHeight)
                        Dim mSS As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                                'on sauvegarde une image vide
                                oC.SaveCalque(Nothing, Ch, I - 1)
                                mSS = True
                            End If
                        End If
                        If mSS = False Then
                            Dim BMP As New Bitmap(BV.Width, BV.Height)
                            oC.onProgressInfoText("Dessin des icônes du groupe de points: " & GRMaj & " " & I.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(BMP)
                            g.TranslateTransform(CSng(-BV.X), CSng(-BV.Y))
                            g.Clear(Color.Transparent)
                            If oC.mVilles.IsDrawOnlyIntersect Then
                                RegionCarte.Intersect(oC.mBackGround.GetRoundedRectPath)
                                g.SetClip(RegionCarte, CombineMode.Intersect)
                            Else
                                g.SetClip(oC.mBackGround.GetRoundedRectPath)
                            End If
                            DrawIcones(g)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            g.Dispose()
                            oC.SaveCalque(BMP, Ch, I - 1)
                            BMP.Dispose()
                        End If
                    Next
                Else
                    oC.ListeBMP.Remove(Ch)
                End If
            Else
                RemoveCalques()
            End If
            If RegionCarte IsNot Nothing Then RegionCarte.Dispose()
        End Sub
        ''' <summary>
        ''' Draws the diagrams of the items in view into the tiles of layer "DIAGRAMMES DU GROUPE DE
        ''' POINTS &lt;NAME&gt;"; without diagrams that layer and both diagram legends are removed.
        ''' </summary>
        Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            Dim RegionCarte As Region
            If oC.mVilles.IsDrawOnlyIntersect Then RegionCarte = oC.GetRegion
            Dim GRMaj As String = NomCouche.ToUpper
            If Me.Count > 0 Then
                'insertion dans la carte des objets
                'l'utilisateur peut decider d'utiliser des pixmap.
                Dim LDM2 As List(Of IQuadObject)
                Dim CarteBounds As New MyRectangleF(0, 0, CSng(oC.mWidth), CSng(oC.mHeight))
                Dim ViewBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(CarteBounds.ToRectangleF)
                OpenPTS()
                If mTreeQuad IsNot Nothing Then
                    ' When no item is in view all layers of this group are removed.
                    LDM2 = mTreeQuad.Query(ViewBounds)
                    If LDM2.Count = 0 Then
                        RemoveCalques()
                        Exit Sub
                    End If
                Else
                    OpenPTSItems()
                    Dim mV As MyVille
                    LDM2 = New List(Of IQuadObject)
                    For I As Integer = 0 To Count - 1
                        mV = Item(I)
                        LDM2.Add(mV)
                    Next
                End If
                Dim Ch As String = "DIAGRAMMES DU GROUPE DE POINTS" & " " & GRMaj.ToUpper
                If mGraphs.HasGraphs Then
                    If oC.ListeBMP.Contains(Ch) = False Then oC.ListeBMP.Add(Ch, New MyBMPCalque(True, mGraphs))
                    oC.onProgressInfoText("Dessin des diagrammes du groupe de points: " & GRMaj)
                    Dim NbImag As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    For I As Integer = 1 To NbImag
                        oC.onPerformStep()
                        Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(I, oC.mWidth, oC.mHeight)
                        Dim mSS As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                                'on sauvegarde une image vide
                                oC.SaveCalque(Nothing, Ch, I - 1)
                                mSS = True
                            End If
                        End If
                        If mSS = False Then
                            Dim BMP As New Bitmap(BV.Width, BV.Height)
                            oC.onProgressInfoText("Dessin des diagrammes du groupe de points: " & GRMaj & " " & I.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(BMP)
                            Dim MATX As System.Drawing.Drawing2D.Matrix = oC.GetTransformMatrix
                            MATX.Translate(CSng(-BV.X), CSng(-BV.Y), MatrixOrder.Append)
                            g.Transform = MATX
                            g.Clear(Color.Transparent)
                            If IsDrawableZoom() Then
                                If oC.mVilles.IsDrawOnlyIntersect Then
                                    RegionCarte.Intersect(oC.mBackGround.GetRoundedReelRect)
                                    g.SetClip(RegionCarte, CombineMode.Intersect)
                                Else
                                    g.SetClip(oC.mBackGround.GetRoundedReelRect)
                                End If
                                ' The diagrams are drawn for the candidate list, in real
                                ' coordinates through the map transform.
                                mGraphs.DrawVilles(g, LDM2)
                            End If
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            g.Dispose()
                            oC.SaveCalque(BMP, Ch, I - 1)
                            BMP.Dispose()
                        End If
                    Next
                Else
                    oC.ListeBMP.Remove(Ch)

                    oC.mDockManager.Remove(mGraphs.mLegend.Calque)
                    oC.mDockManager.Remove(mGraphs.mGraphLegend.Calque)
                End If
            Else
                RemoveCalques()
            End If
            If RegionCarte IsNot Nothing Then RegionCarte.Dispose()
        End Sub

        ''' <summary>
        ''' Callbacks given to the dock manager: this one returns the object that owns the class
        ''' legend.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return mInterval.mLegends
        End Function
        ''' <summary>
        ''' The class legend is drawn only inside the zoom range.
        ''' </summary>
        Private Sub DrawLegendeCallBack(ByVal g As System.Drawing.Graphics)
            If IsDrawableZoom() = False Then Exit Sub
            mInterval.mLegends.Draw(g)
        End Sub
        ''' <summary>
        ''' The histogram is drawn only when shown, and is refreshed from the classes first.
        ''' </summary>
        Private Sub DrawLegendeHisto(ByVal g As System.Drawing.Graphics)
            If IsDrawableZoom() = False Then Exit Sub
            If mInterval.mGraphLegend.IsAffiche = False Then Exit Sub
            mInterval.mGraphLegend.SetGraph(mInterval)
            mInterval.DrawGraph(g)
        End Sub

        Public Sub DrawLegende(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.DrawLegende
            If IsDrawableZoom() = False Then Exit Sub
            mGraphs.DrawLegende(g)
        End Sub

        Public Sub DrawGraphLegende(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.DrawGraphLegende
            If IsDrawableZoom() = False Then Exit Sub
            mGraphs.DrawGraphLegende(g)
        End Sub

        Private Function GetCalqueLegendeDiagrammeName() As String
            Return "LEGENDES DU GROUPE DE POINTS" & " " & NomCouche.ToUpper
        End Function
        Private Function GetCalqueLegendeDiagrammeObject() As Object
            Return mGraphs
        End Function

        ''' <summary>
        ''' Docks the diagram legend and its graph legend under fixed names. When the legend has no
        ''' layer name yet, stale docks with those names are removed first; legends sharing the same
        ''' non-floating anchor get a single Redraw call, otherwise both are redrawn.
        ''' </summary>
        Friend Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            'REQUETE
            'Il faut donc maintenant permettre de recuperer les indexs des objets
            'qui respectent Xs conditions.
            'Recherche des maxs et mins 
            If oC Is Nothing Then Exit Sub
            Dim NomCoucheMaj As String = NomCouche.ToUpper
            Dim Gv As String = "LEGENDES DU GROUPE DE POINTS" & " " & NomCoucheMaj.ToUpper
            Dim Gg As String = "LEGENDES DU GROUPE DE POINTS GRAPH" & " " & NomCoucheMaj.ToUpper
            If Count > 0 Then
                If mGraphs.HasGraphs Then
                    If mGraphs.mLegend.Calque = Nothing Then
                        oC.mDockManager.Remove(Gv)
                        oC.mDockManager.Remove(Gg)
                    End If
                    mGraphs.mLegend.Calque = Gv
                    mGraphs.mGraphLegend.Calque = Gg
                    mGraphs.ReinitialisationLegende()
                    oC.mDockManager.Add(mGraphs.mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    oC.mDockManager.Add(mGraphs.mGraphLegend, AddressOf DrawGraphLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    If mGraphs.mLegend.Ancre = mGraphs.mGraphLegend.Ancre And mGraphs.mLegend.Ancre <> Divers.AncreEnum.Flottant Then
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                    Else
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                        oC.mDockManager.Redraw(oC, mGraphs.mGraphLegend)
                    End If
                    ' Returning here keeps the docks; every other path removes the diagram layer
                    ' and both docks.
                    Exit Sub
                End If
            Else
                RemoveCalques()
            End If
            oC.ListeBMP.Remove("DIAGRAMMES DU GROUPE DE POINTS" & " " & NomCoucheMaj.ToUpper)
            oC.mDockManager.Remove(Gv)
            oC.mDockManager.Remove(Gg)
        End Sub

        ''' <summary>
        ''' Same docking pattern as RedrawLegendeDiagrammes, for the class legend and its histogram,
        ''' used only when classes exist.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            'REQUETE
            'Il faut donc maintenant permettre de recuperer les indexs des objets
            'qui respectent Xs conditions.
            'Recherche des maxs et mins 
            If oC Is Nothing Then Exit Sub
            Dim NomCoucheMaj As String = NomCouche.ToUpper
            'les valeurs sont uniques pour tous le monde
            Dim Gv As String = "ANALYSE DES POINTS " & NomCoucheMaj.ToUpper
            Dim Gg As String = "ANALYSE DES POINTS HISTO " & NomCoucheMaj.ToUpper
            If Count > 0 Then
                If mInterval.Count > 0 Then
                    If mInterval.mLegends.Calque = Nothing Then
                        oC.mDockManager.Remove(Gv)
                        oC.mDockManager.Remove(Gg)
                    End If
                    mInterval.mLegends.Calque = Gv
                    mInterval.mGraphLegend.Calque = Gg
                    oC.mDockManager.Add(mInterval.mLegends, AddressOf DrawLegendeCallBack, AddressOf GetCalqueLegendeObject)
                    oC.mDockManager.Add(mInterval.mGraphLegend, AddressOf DrawLegendeHisto, AddressOf GetCalqueLegendeObject)
                    If mInterval.mLegends.Ancre = mInterval.mGraphLegend.Ancre And mInterval.mLegends.Ancre <> Divers.AncreEnum.Flottant Then
                        oC.mDockManager.Redraw(oC, mInterval.mLegends)
                    Else
                        oC.mDockManager.Redraw(oC, mInterval.mLegends)
                        oC.mDockManager.Redraw(oC, mInterval.mGraphLegend)
                    End If
                    Exit Sub
                End If
            Else
                RemoveCalques()
            End If
            oC.mDockManager.Remove(Gv)
            oC.mDockManager.Remove(Gg)
        End Sub
        ''' <summary>
        ''' Draws every statistical report on each tile; with no report its layer is removed.
        ''' </summary>
        Friend Sub RedrawRapports() Implements IRapportable.RedrawRapports
            If oC Is Nothing Then Exit Sub
            SetParentCarte(oC)
            mRapportStat.SetParentCarte(oC, Me)
            Dim GrMaj As String = NomCouche.ToUpper
            Dim Gs As String = "RAPPORT STAT DES POINTS".ToUpper & " " & GrMaj
            If mRapportStat.Count > 0 Then
                If oC.ListeBMP.Contains(Gs) = False Then oC.ListeBMP.Add(Gs, New MyBMPCalque(False, Nothing))
                oC.onProgressInfoText("Dessin du rapport statistique des points :" & GrMaj)
                Dim NbImg As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For N As Integer = 1 To NbImg
                    oC.onPerformStep()
                    Dim BV As Rectangle = MyBMPCalques.GetBoundsImage(N, oC.mWidth, oC.mHeight)
                    Dim SS As Boolean = False
                    If oC.RectangleEncart IsNot Nothing Then
                        If BV.IntersectsWith(oC.RectangleEncart.ToRectangle) = False Then
                            'on sauvegarde une image vide
                            oC.SaveCalque(Nothing, Gs, N - 1)
                            SS = True
                        End If
                    End If
                    If Not SS Then
                        Dim BMP As New Bitmap(BV.Width, BV.Height)
                        oC.onProgressInfoText("Dessin du rapport statistique des points :" & GrMaj & " " & N.ToString)
                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim G As Graphics = Graphics.FromImage(BMP)
                        G.TranslateTransform(CSng(-BV.X), CSng(-BV.Y))
                        G.Clear(Color.Transparent)
                        Dim Ch As String
                        For Each R As MyRapportStatistique In mRapportStat
                            Ch = R.ID.ToUpper
                            ' Reports are drawn only inside the zoom range, but the tile is saved
                            ' in every case.
                            If IsDrawableZoom() Then R.Draw(G)
                        Next
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        G.Dispose()
                        oC.SaveCalque(BMP, "RAPPORT STAT DES POINTS".ToUpper, N - 1)
                        BMP.Dispose()
                    End If
                Next
            Else
                oC.ListeBMP.Remove("RAPPORT STAT DES POINTS".ToUpper & " " & GrMaj)
            End If
        End Sub
        '----------------------------------------------------------------------
        '      Summary
        '   Dessin des Zones 
        '----------------------------------------------------------------------

        Public Sub Draw(ByVal g As Graphics) Implements ICoucheMSH.Draw
            ' Draws every item's puce on g, without culling, when the zoom allows.
            If IsDrawableZoom() = False Then Exit Sub
            For Each I As MyVille In Me
                I.DrawPuce(g)
            Next
        End Sub
        ''' <summary>
        ''' Draws every item's icon when the zoom allows.
        ''' </summary>
        Public Sub DrawIcones(ByVal g As Graphics)
            If IsDrawableZoom() = False Then Exit Sub
            For Each I As MyVille In Me
                I.DrawIcone(g)
            Next
        End Sub
        Public Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.Draw

        End Sub

        ''' <summary>
        ''' Returns the list indexes of the items in the order labels are placed. When label ID has
        ''' a sort variable that the table holds, a script builds a temporary table with that
        ''' variable and a Tri column from _N_ - 1, sorts it, and the Tri values read back give the
        ''' order. In every other case the order is 0 to Count - 1.
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
            'cette fonction retourne une liste sous forme d'un
            'List(Of Integer) de l'ordre des lignes par rapport
            'au tri des varaiables.
            Dim LR As New List(Of Integer)
            Dim Tp As String
            Dim Tab As MyTable
            If oC.mEtiquettes(ID).TriIndex > -1 Then
                If TableSELRAZO IsNot Nothing Then
                    If CType(TableSELRAZO.mVariables, DictionaryBase).Count > oC.mEtiquettes(ID).TriIndex Then
                        Tp = GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                        Dim mV As String = TableSELRAZO.mVariables.Item(oC.mEtiquettes(ID).TriIndex).Nom
                        Dim S As String = ""
                        S &= "Tab " & Get_Librairie_Dot_Nom_FromFile(Tp) & " ;" & vbNewLine
                        S &= "  Ouvre " & Get_Librairie_Dot_Nom_FromFile(TableSELRAZO.Fichier) & " ;" & vbNewLine
                        S &= "  Tri = _N_ - 1 ;" & vbNewLine
                        S &= "  Keep " & mV & " Tri ;" & vbNewLine
                        S &= "Fintab ;"
                        S &= "Proc TRI ;" & vbNewLine
                        S &= "  Table " & Get_Librairie_Dot_Nom_FromFile(Tp) & " ;" & vbNewLine
                        S &= "  By " & mV & " ;" & vbNewLine
                        ' Descending order is added only when the label asks for it.
                        If oC.mEtiquettes(ID).IsTriAscendant = False Then
                            S &= "  Descendant ;" & vbNewLine
                        End If
                        S &= "Finproc ;"
                        SELRAZO.Utilities.Fonctions.EventRaiser.onCompile(S, True, True)
                        'Chargement du fichier
                        If IO.File.Exists(Tp) Then
                            Tab = New MyTable
                            Tab.Fichier = Tp
                            Dim _Indx As Integer = Tab.VariablesAttributs.IndiceVariable("TRI")
                            Dim St() As String
                            For I As Integer = 1 To Tab.N
                                St = Tab.RecupLigneTexte(I)
                                LR.Add(Integer.Parse(St(_Indx)))
                            Next
                            ' The temporary table is closed and deleted once read.
                            Tab.CloseTable()
                            Tab.EffaceFichier()
                            Return LR
                        End If
                    End If
                End If
            End If
            For I As Integer = 0 To Count - 1
                LR.Add(I)
            Next
            Return LR
        End Function

        ''' <summary>
        ''' Builds the placement quadtree of label ID, taking the items in the LTE order. When
        ''' overlaps are not allowed, a rectangle that meets one already placed is dropped, so items
        ''' earlier in the order win.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            ' A 100 × 100 bitmap only provides a Graphics to measure the label regions.
            Dim BMP As New Bitmap(100, 100)
            Dim G As Graphics = Graphics.FromImage(BMP)
            Dim OK As Boolean = oC.mEtiquettes.Item(ID).IsChevauchement
            Dim LT As List(Of Integer) = CType(LTE(ID), List(Of Integer))
            Dim QT As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            For m As Integer = 0 To Count - 1
                Dim I As MyVille = Item(LT(m))
                I.OpenPTS()
                Dim Rg As Region = I.GetRegionEtiquette(G, ID)
                If Rg.IsEmpty(G) = False Then
                    Dim RF As RectangleF = Rg.GetBounds(G)
                    ' The rectangle's Row is the file position minus one, which DrawEtiquettes and
                    ' the hit tests use as a list index; both match after the save code renumbers
                    ' positions 1 to Count.
                    Dim RFM As New MyRectangleF(New MyTriPoint(RF.X, RF.Y), New MyTriPoint(RF.Right, RF.Bottom), I.IndexPostionDansFichier - 1)
                    If OK = False Then
                        Dim L As List(Of IQuadObject) = QT.Query(RFM)
                        If L.Count = 0 Then
                            QT.Insert(RFM)
                        End If
                    Else
                        QT.Insert(RFM)
                    End If
                End If
                I.ClosePTS()
            Next
            G.Dispose()
            BMP.Dispose()
            Return QT
        End Function

        ''' <summary>
        ''' Clears the shown flag of label ID on every item, then sets it again and draws it for
        ''' each item whose placed rectangle meets the clip. LQE must already hold ID, which the
        ''' RedrawEtiquettes methods ensure.
        ''' </summary>
        Public Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.DrawEtiquettes
            For Each I As MyVille In Me
                I(ID) = False
            Next
            If IsDrawableZoom() = False Then Exit Sub
            Dim VG As RectangleF = g.ClipBounds
            Dim LDM2 As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(VG.X, VG.Y, VG.Width, VG.Height))
            For I As Integer = 0 To LDM2.Count - 1
                Dim Vl As MyVille = Item(LDM2(I).Row)
                Vl(ID) = True
                Vl.DrawEtiquette(g, ID, RealScreenBounds)
            Next
        End Sub

        ''' <summary>
        ''' Outside the zoom range the default False is returned.
        ''' </summary>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            If IsDrawableZoom() Then Return mGraphs.mLegend.IsOnObject(x, y)
        End Function
        ''' <summary>
        ''' Outside the zoom range the default False is returned.
        ''' </summary>
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            If Not IsDrawableZoom() Then Exit Function
            Return mGraphs.mGraphLegend.IsOnGraph(x, y)
        End Function

        '----------------------------------------------------------------------
        '      Cas 1  : IsOnEtiquette
        '      Valeurs constante stockées en mémoire
        '----------------------------------------------------------------------
        Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements IEtiquettable.IsOnEtiquette, ICoucheMSH.IsOnEtiquette
            ' Looks for a label at the mouse through a 1 × 1 rectangle on each label quadtree,
            ' then lets the item test precisely. Only labels drawn since the last redraw are
            ' cached, so others are never hit.
            Dim ID As String
            If Not IsDrawableZoom() Then Exit Function
            For Each dic As DictionaryEntry In LQE
                ID = CStr(dic.Key)
                Dim Li As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                For I As Integer = 0 To Li.Count - 1
                    Dim v As MyVille = Item(Li(I).Row)
                    If v.IsOnEtiquette(ID, PositionSouris) Then Return True
                Next
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same test for coordinates given as two Short values.
        ''' </summary>
        Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            Dim ID As String
            If Not IsDrawableZoom() Then Exit Function
            For Each dic As DictionaryEntry In LQE
                ID = CStr(dic.Key)
                Dim Li As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                For I As Integer = 0 To Li.Count - 1
                    Dim v As MyVille = Item(Li(I).Row)
                    If v.IsOnEtiquette(ID, New Point(x, y)) Then Return True
                Next
            Next
            Return False
        End Function
        '----------------------------------------------------------------------
        '      Cas 1  : IsOnEtiquette
        '      Valeurs constante stockées en mémoire
        '----------------------------------------------------------------------
        Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements IEtiquettable.GetEtiquette, ICoucheMSH.GetEtiquette
            ' Returns the label at the mouse, found through the same cached quadtrees; Nothing
            ' when none is hit.
            Dim ID As String
            If Not IsDrawableZoom() Then Return Nothing
            For Each dic As DictionaryEntry In LQE
                ID = CStr(dic.Key)
                Dim Li As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                For I As Integer = 0 To Li.Count - 1
                    Dim v As MyVille = Item(Li(I).Row)
                    If v.IsOnEtiquette(ID, PositionSouris) Then Return v.GetEtiquette(ID, PositionSouris)
                Next
            Next
            Return Nothing
        End Function
        '----------------------------------------------------------------------
        '      Cas 2  : IsOnObject
        '      Valeurs non stockées en mémoire , précalculé
        '----------------------------------------------------------------------
        Public Function HasIcones() As Boolean

            ' True when an item's background has its icon flag set together with an icon type
            ' other than PuceAucune or an existing icon file; otherwise False.
            For Each V As MyVille In List
                If V.Puce.mPuce.mBack.Back.mIcone.IsIcone Then
                    If V.Puce.mPuce.mBack.Back.mIcone.Icone <> MyBackIcone.TypeIcone.PuceAucune Or
                        IO.File.Exists(V.Puce.mPuce.mBack.Back.mIcone.Filename) Then
                        Return True
                    End If
                End If
            Next
        End Function

        ''' <summary>
        ''' Without a map the layer always draws; otherwise ZoomFactor * 100 must lie strictly
        ''' between the limits. With limits 0 and 100, a ZoomFactor of 1 gives 100, which is not
        ''' below 100, so nothing is drawn.
        ''' </summary>
        Private Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then Return True
            If oC.ZoomFactor * 100 < ZoomLimiteSup And oC.ZoomFactor * 100 > ZoomLimiteInf Then Return True
        End Function

#Region "Cloneable"
        ''' <summary>
        ''' Copies settings, classes, variables and reports, clones each item and points a new table
        ''' object at the same file. The quadtree and parent map are not copied, and
        ''' SetLibrairieEtNom may ask about declaring the table's folder as a library.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheMSH.Clone
            Dim R As New MyVilles
            R.mNom = mNom
            R.mLabelCouche = mLabelCouche
            R.mIsCoucheVisible = mIsCoucheVisible
            R.Puce = CType(Puce.Clone, MyPuce)
            R.MacroImageFile = MacroImageFile
            R.MacroTextFile = MacroTextFile
            R.mGraphs = CType(mGraphs.Clone, MyGraphs)
            R.mGraphs.OV = mGraphs.OV
            If mGraphs.Oc IsNot Nothing Then
                R.mGraphs.SetParentCarte(mGraphs.Oc, Me)
            End If
            If TaSELRAZO IsNot Nothing Then
                R.TaSELRAZO = New MyTable
                R.TaSELRAZO.Fichier = TaSELRAZO.Fichier
                PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
            If mProjection IsNot Nothing Then R.mProjection = CType(mProjection.Clone, IProjection)
            R.FichierSourceMSH = FichierSourceMSH
            R.PathTaSELRAZO = PathTaSELRAZO
            R.LibTaSELRAZO = LibTaSELRAZO
            R.NomFicTaSELRAZO = NomFicTaSELRAZO
            R.mIDIndex = mIDIndex
            R.Vars = CType(Vars.Clone, Base.Variables.MyVariables)
            R.mInterval = CType(mInterval.Clone, MyIntervals)
            R.mValeurIndex = mValeurIndex
            R.mSchemaCouleur = mSchemaCouleur
            R.mSchemaPuce = mSchemaPuce
            R.mTypeDeSchema = mTypeDeSchema
            R.ValueType = ValueType
            R.mRapportStat = CType(mRapportStat.Clone, MyRapportStatistiques)
            R.mZoomLimiteInf = mZoomLimiteInf
            R.mZoomLimiteSup = mZoomLimiteSup
            For Each V As MyVille In Me
                R.AddMSH(CType(V.Clone, MyVille), False, False)
            Next
            R.mIs3D = mIs3D
            Return R
        End Function
#End Region
        ''' <summary>
        ''' Disposes the items, empties the list, closes the table and releases variables and
        ''' graphs.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheMSH.Dispose

            For Each V As MyVille In List
                V.Dispose()
            Next
            Clear()
            If TaSELRAZO IsNot Nothing Then TaSELRAZO.CloseTable()
            Vars.Dispose()
            mGraphs.Dispose()
        End Sub

#Region "ISerializeInfo"

        'Indique à Xml Serializateur
        '              comment sérialiser cet objet 
        '---------------------------------------------------
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' Runs the default constructor, then restores the serialized fields through
            ' MySerialiseur; non-serialized fields keep their defaults until reopened.
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyVille), True, False)
        End Sub
        ''' <summary>
        ''' Writes the fields through the same serializer used by the restoring constructor.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ICoucheMSH.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyVille), True, False)
        End Sub
#End Region
        ''' <summary>
        ''' Eight options, matching the names 0 to 7 in CalqueOptionName.
        ''' </summary>
        Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 8
        End Function

        Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName

            Dim S As String
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Puces"
                Case 2
                    Return "Etiquettes"
                Case 3
                    Return "Diagrammes"
                Case 4
                    Return "Discrétisation"
                Case 5
                    Return "Légendes"
                Case 6
                    ' A star marks the save option while at least one item is flagged as drawn.
                    Dim V As String = "Enregistrer (.msh)"
                    If IsDessine() Then V &= " *"
                    Return V
                Case 7
                    Return "Trier"
            End Select

        End Function

        ''' <summary>
        ''' Runs the option chosen in the layer panel; each option redraws the layers it affects,
        ''' then the final map bitmap, then invalidates the view.
        ''' </summary>
        Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption

            Select Case Index
                Case 0
                    If SetProprietes() Then
                        ChangeProprietesItems()
                        If oC IsNot Nothing Then
                            RedrawVilles()
                            RedrawEtiquettes()
                            RedrawIcones()
                            oC.RedrawBMPFinal()
                            oC.Invalidate()
                        End If
                    End If
                Case 1
                    If Puce.mPuce.SetProprietes Then
                        ChangeProprietesItemsPuces()
                        If oC IsNot Nothing Then
                            RedrawVilles()
                            oC.RedrawBMPFinal()
                            oC.Invalidate()
                        End If
                    End If
                Case 2
                    If oC Is Nothing Then Exit Sub
                    If oC.mEtiquettes.SetProprietes(oC) = True Then
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 3
                    Dim D As New SELRAZO.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(oC, Me)
                    If D.ShowDialog = DialogResult.OK Then
                        CalculeSTATS()
                        RedrawDiagrammes()
                        RedrawLegendeDiagrammes()
                        oC.RedrawBMPFinal()
                        oC.mP.P.Invalidate()
                    End If
                    D.Close()
                Case 4
                    Dim Dc As IDiscretisable = Me
                    If Dc.SetClasseQuartile Then
                        RedrawVilles()
                        RedrawLegende()
                        RedrawIcones()
                        oC.RedrawBMPFinal()
                        oC.mP.P.Invalidate()
                    End If

                Case 5
                    Dim Dc As IDiscretisable = Me
                    If Dc.Intervals.SetLegende Then
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                ' Saving runs even when the dialog is cancelled, and the layers are redrawn
                ' afterwards in both cases.
                Case 6
                    SaveAs(NomCouche, oC, False, True)
                    RedrawVilles()
                    RedrawEtiquettes()
                    RedrawLegende()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                Case 7
                    TriMSH()
            End Select

        End Sub

        Function CalqueOptionVignette(ByVal Index As Integer, _
         ByVal W As Short, ByVal H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            ' Only the Puces option draws a preview: the layer background in a rectangle inset by
            ' 3 pixels, so 16 × 16 gives (3, 3, 10, 10).
            Dim BMP As New Bitmap(W, H)
            Dim G As Graphics = Graphics.FromImage(BMP)
            G.Clear(Color.Transparent)
            Select Case Index
                Case 0
                Case 1
                    Dim GP As New GraphicsPath
                    GP.AddRectangle(New Rectangle(3, 3, W - 6, H - 6))
                    Puce.mPuce.mBack.Draw(G, GP, True)
                    GP.Dispose()
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6
                Case 7
            End Select
            G.Dispose()
            Return BMP
        End Function

        Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            ' Height is 36 plus 16 per option: 8 options give 164.
            Return CShort((CalqueNbOption() * 16) + 36)
        End Function

        Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            ' Option rows start 36 pixels in and are 16 high: x from 36 to 51 gives 0, x = 70
            ' gives 2.
            Return CShort(Int((x - 36) / 16))
        End Function


    End Class

End Namespace
