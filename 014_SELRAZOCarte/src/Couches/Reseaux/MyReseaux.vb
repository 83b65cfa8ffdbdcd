' Holds one map layer of network lines as a list of MyReseau items and keeps them in step with an
' attribute table, a .msh geometry file, a discretisation into classes or categories, labels,
' diagrams and a spatial index. Loading runs through SetXML or OpenPathMIGetMSH, which attach the
' table and geometry. DataBind, SetValeurIndex or SetCategorieIndex then push the variables to
' every item, and AppliquerIntervallesSansRedraw or AppliquerCategoriesSansRedraw restyle each
' item from the legend. The Redraw methods paint the lines, labels, diagrams and reports into
' tiled bitmaps stored on the map under names built from NomCouche, the same names GetListeCalques
' returns. Point data is opened and closed around each job with OpenPTS and ClosePTS, and most
' loops put the earlier open state back.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Utilities
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

Namespace Couches.Reseaux
    <Serializable()> Partial Public Class MyReseaux
        Inherits CollectionBase
        Implements ICoucheMSH, ICalque, IDiscretisable, IAttributable, IProjectable, ILegendable, IEtiquettable, IDrawable, IRapportable, IRequetable
        ''' <summary>
        ''' Layer name, read and written through NomCouche; it becomes part of every layer name this
        ''' class gives the map, and SetXML uses it to find the layer to load.
        ''' </summary>
        Public mNom As String
        Public mLabelCouche As String
        Public mIsCoucheVisible As Boolean = True
        Public mIs3D As Boolean = False
        'Propriete Cartes Principales
        Public PathTaSELRAZO As String
        ''' <summary>
        ''' Library name and bare file name (no folder, no extension) that SetLibrairieEtNom derives
        ''' from PathTaSELRAZO; OpenPathMIGetMSH uses them to find the table in the library's
        ''' current folder when the saved full path no longer exists.
        ''' </summary>
        Public LibTaSELRAZO As String
        Public NomFicTaSELRAZO As String
        ''' <summary>
        ''' Not serialised. OpenPathMIGetMSH restores it from PathTaSELRAZO, LibTaSELRAZO and
        ''' NomFicTaSELRAZO.
        ''' </summary>
        <NonSerializedAttribute()> <NonSerialisable()> Public TaSELRAZO As MyTable
        ''' <summary>
        ''' Variables copied from the table. mIDIndex, mValeurIndex and the node indexes are
        ''' positions in this collection, so DataBind and OpenPathMIGetMSH rebuild it from the table
        ''' and copy the old settings onto it.
        ''' </summary>
        Public Vars As New MyVariables
        ''' <summary>
        ''' Index of the identifier variable in Vars, -1 when none is chosen (TriMSH refuses to run
        ''' at -1). It is declared Single but used as an index, with CInt in RecreerTableSELRAZO.
        ''' </summary>
        Public mIDIndex As Single = -1
        'Variables
        Public mValeurIndex As Integer = -1
        ''' <summary>
        ''' Indexes in Vars of the origin and destination node columns, -1 when unset.
        ''' ExporterNoeudsDansTableSelrazo points them at the two columns it appends, and
        ''' SetSupprimeVar shifts them when an earlier variable is deleted.
        ''' </summary>
        Public mNoeudOriIndex As Integer = -1
        Public mNoeudDestIndex As Integer = -1
        ''' <summary>
        ''' Chooses the discretisation path: Numerique uses value intervals, Categorielle matches
        ''' category text. HasBackgroundChanged, DataBind and the XML readers all branch on it.
        ''' </summary>
        Public mValueType As Fonctions.TypeValeur = Fonctions.TypeValeur.Numerique
        ''' <summary>
        ''' Classes, their legends and statistics. ClearValeurs replaces this object rather than
        ''' emptying it, so code holding the old reference keeps the old classes.
        ''' </summary>
        Public mInterval As New MyIntervals
        Public mSchemaBordure As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaBordureDefaut
        Public mSchemaCouleur As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefaut
        Public mSchemaPuce As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaPuceDefaut
        ''' <summary>
        ''' With Puces, AppliquerIntervallesSansRedraw leaves items on the layer border and gives
        ''' them the class symbol instead of the class border.
        ''' </summary>
        Public mTypeDeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Bordures
        Public mRapportStat As MyRapportStatistiques = New MyRapportStatistiques
        'Trait des réseaux
        Public Trait As New MyBordReseau(False)
        ''' <summary>
        ''' Path of the .msh geometry file. OpenPTS does nothing when this file does not exist, and
        ''' SetLibrairieEtNom and OpenPathMIGetMSH rebuild it next to the .selrazo table.
        ''' </summary>
        Public FichierSourceMSH As String
        <NonSerialized()> <NonSerialisable()> Public mIsOpenPTS As Boolean = False
        ''' <summary>
        ''' Reader of the geometry file, created on demand by OpenPTS and released by ClosePTS and
        ''' Dispose; it is not serialised, so it is always rebuilt after loading.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public MSH As MyMSH
        ''' <summary>
        ''' Map this layer belongs to, set by SetParentCarte. Most drawing and UI methods exit early
        ''' or return defaults while it is Nothing.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes
        ''' <summary>
        ''' Projection handed to the geometry reader in OpenPTS; SetProjectionBeforeProjecting only
        ''' fills it when empty, so an existing projection is never overwritten there.
        ''' </summary>
        Public mProjection As IProjection
        Public CBounds_ As MyRectangleF
        Public OrigineBounds_ As MyRectangleF
        ''' <summary>
        ''' Copied from the map in SetParentCarte.
        ''' </summary>
        Public IsReflected As Integer = 1
        Public mBulle As MyCarte.MyInfoBulle = New MyCarte.MyInfoBulle
        'CARRE Bleu
        Public EtiquetteA As MyReseauxEtiquette = New MyReseauxEtiquette
        'CARRE Rouge
        Public EtiquetteB As MyReseauxEtiquette = New MyReseauxEtiquette
        ''' <summary>
        ''' Diagram settings; SetXML and SetXMLStyle assign Vars to it before reading its XML, and
        ''' CalculeSTATS refreshes the per-variable statistics afterwards.
        ''' </summary>
        Public mGraphs As MyGraphs = New MyGraphs
        Public IsModeFenetreDijkstra As Boolean = False
        ''' <summary>
        ''' When set, Draw and RedrawReseaux also call DrawFlotsFordFulkerson on each drawn item.
        ''' </summary>
        Public IsModeFenetreFordFulkerson As Boolean = False
        ''' <summary>
        ''' When set, vertices are drawn with each line in Draw and RedrawReseaux.
        ''' </summary>
        Public IsSommet As Boolean = False
        Public IsCapacite As Boolean = False
        Public IsFleches As Boolean = True
        Public IsRecreerSelrazo As Boolean = False
        'Zoom Propreties
        Public mZoomLimiteSup As Double = 100000000
        ''' <summary>
        ''' Lower zoom bound in percent; with mZoomLimiteSup (100000000 by default) it forms the
        ''' open range IsDrawableZoom checks before anything is drawn or hit-tested.
        ''' </summary>
        Public mZoomLimiteInf As Double = 0
        <NonSerializedAttribute()> <NonSerialisable()> Private mDV As DatabaseDonneeView
        ''' <summary>
        ''' Quadtree over the items' real-world bounds, used to narrow drawing, selection and mouse
        ''' hit tests. Not serialised; ReBuildSpatialIndex recreates it, and several hit tests query
        ''' it directly.
        ''' </summary>
        <NonSerializedAttribute()> <NonSerialisable()> Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)
        ''' <summary>
        ''' Per label ID, the quadtree of label boxes built by GetQuadEtiquette. The Row of each box
        ''' is a list slot, and the mouse and label drawing methods look items up through it.
        ''' </summary>
        Private LQE As Hashtable = New Hashtable
        ''' <summary>
        ''' Per label ID, the list of item slots in label drawing priority from
        ''' GetTriArrayEtiquette. GetQuadEtiquette reads this entry, so it must be stored before the
        ''' quadtree is built.
        ''' </summary>
        Private LTE As Hashtable = New Hashtable

        ''' <summary>
        ''' Default construction; the serialisation constructor runs this first, so these defaults
        ''' exist before stored values are applied.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' The two item-level label templates get distinct background colours; SetProprietesTo
            ' copies them onto every item.
            EtiquetteA.BackTexte.Back.Col1 = Color.Green
            EtiquetteB.BackTexte.Back.Col1 = Color.Red
            Trait.mIsBord = True
            '----------------------------------------------------------------
            SetLegendeType()
            '----------------------------------------------------------------
        End Sub
        ''' <summary>
        ''' Works out which border the current discretisation would give Ob and reports True when
        ''' Ob.Trait differs from it. GetXML uses this to write only items whose look was changed by
        ''' hand.
        ''' </summary>
        Public Function HasBackgroundChanged(ByVal Ob As MyReseau) As Boolean
            ''Vérifie si le background de l'objet a changé par rapport à la discrétisation
            Dim Bord As MyBordReseau = Trait

            ' Without an analysis variable (-1) the expected border stays the layer's Trait.
            If mValeurIndex > -1 Then
                If mValueType = Fonctions.TypeValeur.Numerique Then
                    Dim hasSymbol As Boolean = False
                    ' Only the first legend is checked to decide whether this numeric
                    ' discretisation uses symbols.
                    If mInterval.Count > 0 Then
                        hasSymbol = mInterval.mLegends(0).IsSymbole
                    End If
                    If Not Ob.mIsMissing Then
                        Dim i As Integer
                        Dim v, vmin As Double
                        For i = 0 To mInterval.Count - 1
                            vmin = mInterval(i).Stat.VraiMin
                            v = mInterval(i).Stat.VraiMax
                            ' Classes are half-open [VraiMin, VraiMax): with classes [0,10) and
                            ' [10,20), a value of 10 falls in the second. A value in no class
                            ' leaves the layer Trait as expected.
                            If Ob.mValeur >= vmin And Ob.mValeur < v Then
                                ' Symbol classes leave items on the layer border, so the layer
                                ' Trait stays the expected value.
                                If mInterval.mLegends(i).IsSymbole Then
                                    Exit For
                                End If
                                Bord = mInterval.mLegends(i).mLeg.mBack.Bord
                                Exit For
                            End If
                        Next i
                    Else
                        ' A missing value with symbols expects the layer border; without symbols
                        ' it expects the class set's missing-value border.
                        If hasSymbol Then
                        Else
                            Bord = mInterval.BackManquant.Bord
                        End If
                    End If
                ElseIf mValueType = Fonctions.TypeValeur.Categorielle Then
                    Dim i As Integer
                    Dim hasSymbol As Boolean = False
                    For i = 0 To mInterval.Count - 1
                        ' Entries whose category is "" or "," are skipped as placeholders.
                        ' Matching below is exact and case-sensitive, and a later match overwrites
                        ' an earlier one.
                        If Not (mInterval(i).Categorie = "" Or mInterval(i).Categorie = ",") Then
                            If mInterval(i).Categorie = Ob.Categorie Then
                                If Not mInterval.mLegends(i).IsSymbole Then
                                    Bord = mInterval.mLegends(i).mLeg.mBack.Bord
                                Else
                                    hasSymbol = True
                                End If
                            End If
                        End If
                    Next i
                    'S'il n'y a pas de symbole, il n'a pas de légende
                    If Ob.mIsMissing Then
                        If hasSymbol Then
                        Else
                            Bord = mInterval.BackManquant.Bord
                        End If
                    End If
                End If
            End If

            'Comparaison des deux fonds
            If Not Bord Is Nothing Then
                ' Nothing can only come from a legend or missing-value border that is Nothing; it
                ' is then treated as a change so the item gets written.
                Return Not Ob.Trait.Egale(Bord)
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Compares an item's label with the map-level label of the same name, including relative
        ''' position. A name not found in the map collection counts as unchanged.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            Dim MyEt As MyEtiquette
            MyEt = oC.mEtiquettes(Nom)
            If Not MyEt Is Nothing Then
                If Not MyEt.Egale(Et) Then Return True
                If Not MyEt.PositionRelative.Equals(Et.PositionRelative) Then Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' True as soon as any of the item's labels differs from its map-level template.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyReseau) As Boolean
            Dim EntEt As DictionaryEntry
            Dim ItEt As IDictionaryEnumerator
            ItEt = Ob.mEtiquettes.GetEnumerator
            While ItEt.MoveNext
                EntEt = ItEt.Current
                If HasEtiquetteChanged(CStr(EntEt.Key), EntEt.Value) Then Return True
            End While
            Return False
        End Function
        ''' <summary>
        ''' Rebuilds the layer from its saved XML: styles first, then the geometry and table loaded
        ''' from the .msh file, then variables, intervals, diagrams, labels and finally per-item
        ''' overrides. Everything after the style part is skipped when the file element is absent or
        ''' the file does not exist.
        ''' </summary>
        Public Sub SetXML(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            Dim It3 As System.Xml.XPath.XPathNodeIterator
            Dim Ch As String
            Dim V As SELRAZO.Parseur.MyVariable
            Dim E As MyEtiquette
            Dim NE As String
            Dim i As Integer
            Dim n As Integer
            Dim De As Integer
            Dim Nom As String

            ' Empties the item list so only the items loaded from the file below remain.
            Clear()
            NomCouche = It2.Current.GetAttribute("Nom", "")
            mInterval.Clear()

            'Libelle
            It3 = It2.Current.Select("Libelle")
            If It3.MoveNext Then
                LabelCouche = It3.Current.Value
            End If
            'Bordure de la couche
            It3 = It2.Current.Select("Bord")
            ' Bord, SchemaCouleur and SchemaBordure are read without testing MoveNext, so these
            ' elements must be present; the schema-puce and schema-type elements are optional.
            It3.MoveNext()
            Trait.SetXML(It3)

            'SchemaCouleur
            It3 = It2.Current.Select("SchemaCouleur")
            It3.MoveNext()
            mSchemaCouleur = It3.Current.Value
            'SchemaPug
            It3 = It2.Current.Select("SchemaPuce")
            If It3.MoveNext Then
                mSchemaPuce = It3.Current.Value
            End If
            'SchemaBord
            It3 = It2.Current.Select("SchemaBordure")
            It3.MoveNext()
            mSchemaBordure = It3.Current.Value

            'TypeSchema
            It3 = It2.Current.Select("TypeSchema")
            If It3.MoveNext Then
                ' Parsed case-insensitively, so the stored name may differ in case from the enum
                ' member.
                mTypeDeSchema = [Enum].Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)
            End If
            'FIchier
            It3 = It2.Current.Select("Fichier")
            If It3.MoveNext Then
                Ch = It3.Current.Value
                Ch = RenvoiFichier(Ch, ".msh")
                If System.IO.File.Exists(Ch) Then
                    Dim M As New MyMSH
                    ' The file is loaded into a separate MyMSH, then its projection, source path,
                    ' table, items and quadtree are taken over by this instance.
                    M.Lance(oC, Ch, NomCouche)
                    With CType(M.IA, MyReseaux)
                        mProjection = .mProjection
                        FichierSourceMSH = .FichierSourceMSH
                        TableSELRAZO = .TableSELRAZO
                        For i = 0 To .Count - 1
                            ' Add skips IDs already present and restyles each item with this
                            ' layer's Trait and labels.
                            Add(.Item(i))
                        Next i
                        mTreeQuad = M.IA.TreeQuadIndex
                    End With
                    ' Re-parenting after the copy makes items and quadtree objects point back to
                    ' this instance; ChangeProprietesItems then applies this layer's style again.
                    SetParentCarte(oC)
                    ChangeProprietesItems()
                    ' Removes the map's entry registered under this layer name.
                    oC.mReseaux.Remove(NomCouche)

                    'Variables
                    Vars.AddImport(TableSELRAZO.VariablesAttributs())

                    'IDIndex
                    It3 = It2.Current.Select("IDIndex")
                    It3.MoveNext()
                    ' IDIndex and ValeurType are read without testing MoveNext, so they must be
                    ' present whenever a file element was loaded.
                    mIDIndex = Integer.Parse(It3.Current.Value)
                    'Besoin de passer par setidvar pour le changement de cartes
                    V = TableSELRAZO.VariablesAttributs()(mIDIndex)
                    If Not V Is Nothing Then
                        SetIDVar(V.Nom)
                    Else
                        SetIDIndex(mIDIndex)
                    End If
                    'ValeurType
                    It3 = It2.Current.Select("ValeurType")
                    It3.MoveNext()
                    mValueType = [Enum].Parse(GetType(Fonctions.TypeValeur), It3.Current.Value)
                    'ValeurIndex
                    It3 = It2.Current.Select("ValeurIndex")
                    It3.MoveNext()
                    mValeurIndex = Integer.Parse(It3.Current.Value)
                    ' -1 means no analysis variable was saved; intervals are then not read at all.
                    If mValeurIndex > -1 Then
                        V = TableSELRAZO.VariablesAttributs()(mValeurIndex)
                        If Not V Is Nothing Then
                            'Intervalles
                            It3 = It2.Current.Select("Intervalles")
                            If It3.MoveNext Then
                                ' Intervals are read, the variable is selected (which can reset
                                ' legend settings, as SetValeurIndex does with macro texts), then
                                ' read again so the stored legend settings win before they are
                                ' applied.
                                mInterval.SetXML(It3, False)
                                If mValueType = Fonctions.TypeValeur.Categorielle Then
                                    SetCategorieVar(V.Nom, False, False)
                                Else
                                    SetValeurVar(V.Nom, False, False)
                                End If
                                mInterval.SetXML(It3, True)
                                'Applique l'intervalle xml
                                If mValueType = Fonctions.TypeValeur.Categorielle Then
                                    AppliquerCategoriesSansRedraw()
                                Else
                                    AppliquerIntervallesSansRedraw()
                                End If
                            End If
                        Else
                            ' When the saved index is no longer a table variable, the index
                            ' setters are called instead and the saved intervals are not read.
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                SetCategorieIndex(mValeurIndex)
                            Else
                                SetValeurIndex(mValeurIndex)
                            End If
                        End If
                    End If
                    'Graphe
                    It3 = It2.Current.Select("Graphs")
                    If It3.MoveNext Then
                        ' Diagrams get the layer's variables before reading their XML; statistics
                        ' are recomputed afterwards so diagram variables have their Stat.
                        mGraphs.Vars = Vars
                        mGraphs.SetXML(It3)
                        CalculeSTATS()
                    End If
                    'Etiquette
                    It3 = It2.Current.Select("Etiquettes")
                    If It3.MoveNext Then
                        'Recréation par la lecture du fichier XML
                        Dim It4 As System.Xml.XPath.XPathNodeIterator = It3.Current.Select("Etiquette")
                        While It4.MoveNext
                            Nom = It4.Current.GetAttribute("Nom", "")
                            ' Each stored label becomes a new map-level label owned by this layer
                            ' and is stored in the map's collection under its saved name.
                            E = MyEtiquettes.GetNewEtiquettes(Me)
                            E.mNom = Nom
                            E.SetXML(It4)
                            E.ParentObjet = Me
                            oC.mEtiquettes.Add(Nom, E)
                        End While
                    End If

                    'Item
                    De = 0
                    It3 = It2.Current.Select("Reseau")
                    While It3.MoveNext
                        NE = It3.Current.GetAttribute("Index", "")
                        ' Entries without an Index attribute, or with an Index not below Count,
                        ' are ignored. The Index is the list slot GetXML wrote.
                        If Not NE = "" Then
                            n = Integer.Parse(NE)
                            If n < Count Then
                                Item(n).SetXML(It3)
                                De += 1
                            End If
                        End If
                    End While
                End If
            End If

        End Sub
        ''' <summary>
        ''' Applies a saved style to the layer already loaded, without reloading geometry or items.
        ''' Label entries restyle the map-level labels this layer owns, but their texts are kept.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            Dim E, E1 As MyEtiquette
            Dim V As SELRAZO.Parseur.MyVariable
            Dim It3, It4 As System.Xml.XPath.XPathNodeIterator
            mInterval.Clear()
            'Bordure de la couche
            It3 = It2.Current.Select("Bord")
            It3.MoveNext()
            Trait.SetXML(It3)
            'SchemaCouleur
            It3 = It2.Current.Select("SchemaCouleur")
            It3.MoveNext()
            mSchemaCouleur = It3.Current.Value
            'SchemaPug
            It3 = It2.Current.Select("SchemaPuce")
            If It3.MoveNext Then
                mSchemaPuce = It3.Current.Value
            End If
            'SchemaBord
            It3 = It2.Current.Select("SchemaBordure")
            It3.MoveNext()
            mSchemaBordure = It3.Current.Value
            'TypeSchema
            It3 = It2.Current.Select("TypeSchema")
            If It3.MoveNext Then
                mTypeDeSchema = [Enum].Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)
            End If
            ' The new layer border reaches every item before variables and labels are handled.
            ChangeProprietesItems()
            ' Identifier, intervals, diagrams and labels are applied only when a table is
            ' attached.
            If Not TableSELRAZO Is Nothing Then
                'IDIndex
                V = TableSELRAZO.VariablesAttributs()(mIDIndex)
                If Not V Is Nothing Then
                    SetIDVar(V.Nom)
                Else
                    SetIDIndex(mIDIndex)
                End If
                'ValeurIndex
                If mValeurIndex > -1 Then
                    V = TableSELRAZO.VariablesAttributs()(mValeurIndex)
                    If Not V Is Nothing Then
                        'Intervalles
                        It3 = It2.Current.Select("Intervalles")
                        If It3.MoveNext Then
                            mInterval.SetXML(It3, False)
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                SetCategorieVar(V.Nom, False, False)
                            Else
                                SetValeurVar(V.Nom, False, False)
                            End If
                            mInterval.SetXML(It3, True)
                            'Applique l'intervalle xml
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                AppliquerCategoriesSansRedraw()
                            Else
                                AppliquerIntervallesSansRedraw()
                            End If
                        End If
                    Else
                        If mValueType = Fonctions.TypeValeur.Categorielle Then
                            SetCategorieIndex(mValeurIndex)
                        Else
                            SetValeurIndex(mValeurIndex)
                        End If
                    End If
                End If
                'Graphe
                It3 = It2.Current.Select("Graphs")
                If It3.MoveNext Then
                    mGraphs.Vars = Vars
                    mGraphs.SetXMLStyle(It3)
                    CalculeSTATS()
                End If
                'Etiquette de la couche
                It3 = It2.Current.Select("Etiquettes")
                If It3.MoveNext Then
                    It4 = It3.Current.Select("Etiquette")
                    Dim Ent As DictionaryEntry
                    Dim ItEt As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator
                    ' Each label owned by this layer is paired with the next Etiquette element in
                    ' enumeration order, so the match depends on the order of both, not on names.
                    While ItEt.MoveNext
                        Ent = ItEt.Current
                        E = Ent.Value
                        If E.ParentObjet Is Me Then
                            If It4.MoveNext Then
                                E1 = MyEtiquettes.GetNewEtiquettes(Me)
                                E1.SetXML(It4)
                                ' The text is saved and put back because GetProprietesFrom would
                                ' replace it with the style file's text.
                                Dim Nt As String = E.MacroTexte
                                E.GetProprietesFrom(E1)
                                E.MacroTexte = Nt
                                'Mettre à jour la default de la couche courante
                                ChangeProprietesItemsEtiquettes(E.ID)
                                'Mettre à jour les étiquettes des items
                                For i As Integer = 0 To CountEtiquette - 1
                                    ItemEtiquette(E.ID, i).PositionRelative = E.PositionRelative
                                Next
                            End If
                        End If
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Serialises the layer. niveau gives the indentation in tabs: with niveau 2 the Reseaux
        ''' element is indented by two tabs and its children, written at niveau + 1, by three.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim sTxt As New System.Text.StringBuilder
            Dim ni As Integer
            Dim n As String
            n = ""
            For ni = 1 To niveau
                n &= vbTab
            Next
            Dim n2 As String = n & vbTab
            If IsHeader Then
                sTxt.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sTxt.Append(vbCrLf)
                sTxt.Append(vbCrLf)
            End If
            sTxt.Append(n & "<Reseaux Nom='" & mNom & "'>" & vbCrLf)
            SetBalise(sTxt, niveau + 1, "Libelle", GetXMLString(mLabelCouche))
            sTxt.Append(Trait.GetXML(False, niveau + 1) & vbCrLf)
            'SchemaCoul
            SetBalise(sTxt, niveau + 1, "SchemaCouleur", mSchemaCouleur)
            'SchemaPug
            SetBalise(sTxt, niveau + 1, "SchemaPuce", mSchemaPuce)
            'SchemaBord
            SetBalise(sTxt, niveau + 1, "SchemaBordure", mSchemaBordure)
            'TypeSHcema
            SetBalise(sTxt, niveau + 1, "TypeSchema", mTypeDeSchema.ToString)
            'Fichier
            If Not TableSELRAZO Is Nothing Then
                ' The file element is written only when a table is attached, as a
                ' library-qualified name built from FichierSourceMSH.
                SetBalise(sTxt, niveau + 1, "Fichier", Get_Librairie_Dot_Nom_FromFile(FichierSourceMSH))
            End If
            'IDVar
            SetBalise(sTxt, niveau + 1, "IDIndex", mIDIndex.ToString)
            'Type
            SetBalise(sTxt, niveau + 1, "ValeurType", mValueType.ToString)
            'Valeur
            SetBalise(sTxt, niveau + 1, "ValeurIndex", mValeurIndex.ToString)
            'Intervalles
            If Not mInterval Is Nothing Then
                If mInterval.Count > 0 Then
                    sTxt.Append(mInterval.GetXML(False, niveau + 1))
                Else
                    sTxt.Append(n2 & "<Intervalles />" & vbCrLf)
                End If
            Else
                sTxt.Append(n2 & "<Intervalles />" & vbCrLf)
            End If
            'Graphe
            sTxt.Append(mGraphs.GetXML(False, niveau + 1))
            'Etiquette
            SetBaliseOuvre(sTxt, niveau + 1, "Etiquettes")
            Dim Ent As DictionaryEntry
            Dim Et As MyEtiquette
            Dim Ob As IEtiquettable
            Dim It As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator
            ' Labels are matched by layer name rather than by object, so a label whose parent
            ' carries the same name is written too.
            While It.MoveNext
                Ent = It.Current
                Et = Ent.Value
                Ob = Et.ParentObjet
                If Ob.NomCouche = NomCouche Then sTxt.Append(Et.GetXML(False, niveau + 2))
            End While
            SetBaliseFerme(sTxt, niveau + 1, "Etiquettes")
            'Inventaire des échanges differentiels
            Dim Ob2 As MyReseau
            ' Only items whose border or labels differ from what the layer would give them are
            ' written, each with its list slot i, which SetXML later passes to Item.
            For i As Integer = 0 To Count - 1
                Ob2 = Item(i)
                If HasBackgroundChanged(Ob2) Or HasEtiquetteChanged(Ob2) Then
                    sTxt.Append(Ob2.GetXML(False, niveau + 1, i))
                End If
            Next
            SetBaliseFerme(sTxt, niveau, "Reseaux")
            Return sTxt.ToString
        End Function
        Public Property Legende() As MyLegends
            Get
                Return mInterval.mLegends
            End Get
            Set(ByVal Value As MyLegends)
                mInterval.mLegends = Value
            End Set
        End Property
        ''' <summary>
        ''' Default property. The getter searches by stored file position (IndexPostionDansFichier)
        ''' and returns Nothing when no item has it; the setter assigns list slot Index.
        ''' </summary>
        Default Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyReseau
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
            Set(ByVal Value As MyReseau)
                Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Same lookup as the default property but typed for discretisation callers.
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
            Set(ByVal Value As IItemDiscretisable)
                Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the midpoint of the line at list slot Index; Item returns Nothing for a slot out
        ''' of range, which gives Nothing here.
        ''' </summary>
        Public Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements IAttributable.GetPosition
            Dim Reso As MyReseau
            Reso = Item(Index)
            If Not Reso Is Nothing Then Return Reso.GetPointMilieu()
            Return Nothing
        End Function
        ''' <summary>
        ''' First list slot whose ID matches exactly, -1 when none does.
        ''' </summary>
        Public Function GetIndexItem(ByVal ID As String) As Integer Implements IAttributable.GetIndexItem
            Dim i As Integer
            For i = 0 To Count - 1
                If Item(i).ID = ID Then Return i
            Next
            Return -1
        End Function
        Public Property ItemDiscretisation(ByVal ID As String) As IItemDiscretisable
            Get
                Try
                    Return Item(ID)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                Item(ID) = Value
            End Set
        End Property
        Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable
            Get
                Try
                    Return List(Index)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                List(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Exact, case-sensitive comparison on the stored category; GetIDByCategorie compares in
        ''' upper case instead.
        ''' </summary>
        Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
            Dim R As MyReseau
            Dim i As Integer
            For i = 0 To Count - 1
                R = Item(i)
                If R.mCategorie = Categorie Then Return True
            Next i
            Return False
        End Function
        ''' <summary>
        ''' Out-of-range slots return Nothing because the exception from the list is caught.
        ''' </summary>
        Public Property Item(ByVal Index As Integer) As MyReseau
            Get
                Try
                    Return List(Index)
                Catch Ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyReseau)
                List(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' The getter returns the first item with this ID, or Nothing; the setter replaces every
        ''' item with this ID.
        ''' </summary>
        Public Property Item(ByVal ID As String) As MyReseau
            Get
                Dim Reso As MyReseau
                For Each Reso In List
                    If Reso.ID = ID Then Return Reso
                Next
            End Get
            Set(ByVal Value As MyReseau)
                For i As Integer = 0 To List.Count - 1
                    If CType(List(i), MyReseau).ID = ID Then List(i) = Value
                Next
            End Set
        End Property
        ''' <summary>
        ''' Map bounds come from the map; the setter stores nothing.
        ''' </summary>
        Public Property CarteBounds() As MyRectangleF
            Get
                Return oC.Bounds
            End Get
            Set(ByVal value As MyRectangleF)
            End Set
        End Property
        ''' <summary>
        ''' Reads or replaces the item-level label ID of the item at list slot Index; a failed read
        ''' returns Nothing.
        ''' </summary>
        Public Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements IEtiquettable.ItemEtiquette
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
        ''' One label set per item, so SetXMLStyle loops over the same range as the item list.
        ''' </summary>
        Public ReadOnly Property CountEtiquette() As Integer
            Get
                Return Count
            End Get
        End Property
        Public Property LabelCouche() As String
            Get
                Return mLabelCouche
            End Get
            Set(ByVal value As String)
                mLabelCouche = value
            End Set
        End Property
        Public Property NomCouche() As String
            Get
                Return mNom
            End Get
            Set(ByVal value As String)
                mNom = value
            End Set
        End Property
        Public ReadOnly Property TypeParent() As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Reseau
            End Get
        End Property
        ''' <summary>
        ''' Reads and writes the map-level label collection, not the labels stored on items.
        ''' </summary>
        Public Property Etiquette(ByVal ID As String) As IEtiquettes
            Get
                Return oC.mEtiquettes.Item(ID)
            End Get
            Set(ByVal Value As IEtiquettes)
                oC.mEtiquettes.Item(ID) = Value
            End Set
        End Property
        ''' <summary>
        ''' True only when every item has its points open; an empty layer reports True.
        ''' </summary>
        Public ReadOnly Property IsOpenPTS() As Boolean Implements ICoucheMSH.IsOpenPTS
            Get
                Dim Ob As MyReseau
                For Each Ob In List
                    If Not Ob.IsOpenPTS Then Return False
                Next
                Return True
            End Get
        End Property
        Public Property RapportStatistiques() As MyRapportStatistiques
            Get
                Return mRapportStat
            End Get
            Set(ByVal Value As MyRapportStatistiques)
                mRapportStat = Value
            End Set
        End Property
        ''' <summary>
        ''' Duplicate IDs are ignored silently. Otherwise the item takes this layer's style before
        ''' joining the list.
        ''' </summary>
        Public Sub Add(ByVal Lig As MyReseau)
            If ItemExiste(Lig.ID) Then Exit Sub
            SetProprietesTo(Lig)
            List.Add(Lig)
        End Sub
        ''' <summary>
        ''' Used by loaders and Clone. TestSuppression first removes an item with the same ID (which
        ''' rebuilds the spatial index), and SetProp controls whether the layer style is applied.
        ''' </summary>
        Public Sub AddMSH(ByVal Lig As MyReseau, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
            If TestSuppression Then Remove(Lig.ID)
            If SetProp Then SetProprietesTo(Lig)
            List.Add(Lig)
        End Sub
        ''' <summary>
        ''' Gives R a copy of the layer border and, for each label name R already carries that the
        ''' map also has, the map-level style without its positions; the two item-level label
        ''' templates are copied the same way.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyReseau)
            R.Trait = Trait.Clone
            Dim Ent As DictionaryEntry
            Dim It As IDictionaryEnumerator = R.mEtiquettes.GetEnumerator
            While It.MoveNext
                Ent = It.Current
                If Not oC.mEtiquettes.Item(CStr(Ent.Key)) Is Nothing Then
                    R.mEtiquettes.Item(CStr(Ent.Key)) = oC.mEtiquettes.Item(CStr(Ent.Key)).CloneSansPositions(R.mEtiquettes.Item(CStr(Ent.Key)))
                End If
            End While
            'Carre Bleu
            R.EtiquetteA = EtiquetteA.CloneSansPositions(R.EtiquetteA)
            'Capacité
            R.EtiquetteB = EtiquetteB.CloneSansPositions(R.EtiquetteB)
        End Sub
        ''' <summary>
        ''' Takes border and zoom limits from an edited copy (as SetProprietes gets from its dialog)
        ''' and restyles all items.
        ''' </summary>
        Public Sub GetProprietesFromReseaux(ByRef R As MyReseaux)
            Trait = R.Trait.Clone
            mZoomLimiteInf = R.mZoomLimiteInf
            mZoomLimiteSup = R.mZoomLimiteSup
            ChangeProprietesItems()
        End Sub
        Public Sub GetProprietesFromReseau(ByRef R As MyReseau)
            Trait = R.Trait.Clone
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Replaces each item's border with a fresh clone of the layer border and resets its
        ''' labels, unlike ChangeProprietesItemsBordures which only copies border properties into
        ''' the existing object.
        ''' </summary>
        Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
            For i As Integer = 0 To List.Count - 1
                'Actualisation des propriétés des réseaux
                SetProprietesTo(Item(i))
            Next
        End Sub
        Public Sub ChangeProprietesItemsBordures()
            For i As Integer = 0 To List.Count - 1
                'Actualisation des propriétés des réseaux
                Item(i).Trait.GetProprietesFromBord(Trait)
            Next
        End Sub
        ''' <summary>
        ''' Does nothing unless the label exists on the map and belongs to this layer; each item
        ''' then gets a copy that keeps its relative position.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettes
            Dim EnCouche As IEtiquettes, R As MyReseau
            If Not oC.mEtiquettes.CleExiste(ID) Then Exit Sub
            EnCouche = oC.mEtiquettes(ID)
            If Not EnCouche.ParentObjet Is Me Then Exit Sub
            For Each R In List
                R.mEtiquettes(ID) = EnCouche.CloneAvecPositionsRelative(R.mEtiquettes(ID))
            Next
        End Sub
        ''' <summary>
        ''' Same ownership checks; copies every property except the text onto each item's label.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
            Dim EnCouche As IEtiquettes, R As MyReseau
            If Not oC.mEtiquettes.CleExiste(ID) Then Exit Sub
            EnCouche = oC.mEtiquettes(ID)
            If Not EnCouche.ParentObjet Is Me Then Exit Sub
            For Each R In List
                R.mEtiquettes(ID).GetProprietesFromSansTexte(EnCouche)
            Next
        End Sub
        ''' <summary>
        ''' Copies only the text template and turns display on for every item, so hidden item labels
        ''' become visible.
        ''' </summary>
        Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
            Dim EnCouche As IEtiquettes, R As MyReseau, Et As IEtiquettes
            If Not oC.mEtiquettes.CleExiste(ID) Then Exit Sub
            EnCouche = oC.mEtiquettes(ID)
            If Not EnCouche.ParentObjet Is Me Then Exit Sub
            For Each R In List
                Et = R.mEtiquettes(ID)
                Et.MacroTexte = EnCouche.MacroTexte
                Et.IsAffiche = True
            Next
        End Sub

        ''' <summary>
        ''' Only labels owned by this layer are removed, first from the items through
        ''' ClearEtiquettesCouche, then from the map.
        ''' </summary>
        Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
            Dim Et As IEtiquettes
            If Not oC.mEtiquettes.CleExiste(ID) Then Exit Sub
            Et = oC.mEtiquettes(ID)
            If Not Et.ParentObjet Is Me Then Exit Sub
            oC.mEtiquettes.ClearEtiquettesCouche(ID)
            oC.mEtiquettes.Remove(ID)
        End Sub
        Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
            Item(Index).mEtiquettes.RemoveSimple(ID)
        End Sub
        ''' <summary>
        ''' The item receives a clone, so later changes to Et do not reach it.
        ''' </summary>
        Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
            Item(Index).mEtiquettes.AddSimple(Et.ID, Et.Clone)
        End Sub

        ''' <summary>
        ''' Out-of-range indexes are ignored. Each removal rebuilds the whole spatial index, and any
        ''' exception during removal or rebuild is swallowed.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer) Implements ICoucheMSH.Remove
            If Index > Count - 1 Or Index < 0 Then Exit Sub
            Try
                List.RemoveAt(Index)
                ReBuildSpatialIndex()
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Removes only the first item whose ID equals Nom.
        ''' </summary>
        Public Sub Remove(ByVal Nom As String) Implements ICoucheMSH.Remove
            Dim i As Integer
            Dim R As MyReseau
            For i = 0 To List.Count - 1
                R = List.Item(i)
                If Nom = R.ID Then
                    Remove(i)
                    Exit For
                End If
            Next i
        End Sub
        Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
            Dim Reso As MyReseau
            For Each Reso In List
                If Reso.ID = ID Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Attaches the layer, its items, legends, diagrams and the objects in the quadtree to the
        ''' map. The quadtree objects are updated separately, so their back-reference is set even
        ''' when they are not the list's objects.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheMSH.SetParentCarte
            Dim R As MyReseau
            IsReflected = Cs.IsReflected
            mInterval.mLegends.SetParent(Cs, Me)
            oC = Cs
            For Each R In List
                R.oRs = Me
                R.SetParentCarte(Cs)
                R.EtiquetteA.oRs = Me
                R.EtiquetteB.oRs = Me
            Next
            mGraphs.SetParentCarte(Cs, Me)
            If Not mTreeQuad Is Nothing Then
                For Each Q As IQuadObject In mTreeQuad.GetAllObjects
                    CType(Q, MyReseau).oRs = Me
                Next
            End If
        End Sub
        ''' <summary>
        ''' Appends 1, 2, 3… to the prefix until the ID is unused: with R1 and R2 present,
        ''' GetFreeID("R") gives "R3".
        ''' </summary>
        Public Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
            Dim i As Integer = 1
            While ItemExiste(Suffixe & i.ToString)
                i += 1
            End While
            Return Suffixe & i.ToString
        End Function
        Public Function ChangeRapport(ByVal R As Single) As Object
            Dim Ob As MyReseau
            For Each Ob In List
                Ob.ChangeRapport(R)
            Next
        End Function
        Public Sub Translate(ByVal x As Single, ByVal y As Single)
            Dim R As MyReseau
            For Each R In List
                R.Translate(x, y)
            Next
        End Sub
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation)
            Dim Ob As MyReseau
            For Each Ob In List
                Ob.Rotate(R)
            Next
        End Sub
        ''' <summary>
        ''' Stores the node column index and passes it to every item; the network analysis reads
        ''' nodes through these item settings.
        ''' </summary>
        Public Sub SetNoeudOriIndex(ByVal Index As Integer)
            Dim R As MyReseau
            mNoeudOriIndex = Index
            For Each R In List
                R.SetNoeudOriIndex(Index)
            Next
        End Sub
        Public Sub SetNoeudDestIndex(ByVal Index As Integer)
            Dim R As MyReseau
            mNoeudDestIndex = Index
            For Each R In List
                R.SetNoeudDestIndex(Index)
            Next
        End Sub
        ''' <summary>
        ''' Opens the properties dialog only for a layer with items on a map; on OK the dialog's
        ''' edited copy is applied to this layer and True is returned.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            If Not oC Is Nothing Then
                If Not Count > 0 Then Return False
                Dim Després As New SELRAZO.Carte.Formes.Dessin.Reseaux.DessinReseauxProprietes(oC, Me)
                If Després.ShowDialog() = DialogResult.OK Then
                    GetProprietesFromReseaux(Després.mReseaux)
                    Després.Close()
                    Return True
                End If
                Després.Close()
                Return False
            End If
            Return False
        End Function
        Friend Sub SetLegendeType()
            mInterval.mLegends.mType = MyLegends.TypeDeLegende.Reseaux
        End Sub
#Region "Couche Attributable"
        Public Property Intervals() As MyIntervals
            Get
                Return mInterval
            End Get
            Set(ByVal value As MyIntervals)
                mInterval = value
            End Set
        End Property
        ''' <summary>
        ''' The setter only stores the index; SetValeurIndex or SetCategorieIndex is needed for
        ''' items to pick it up.
        ''' </summary>
        Public Property ValeurIndex() As Integer
            Get
                Return mValeurIndex
            End Get
            Set(ByVal Value As Integer)
                mValeurIndex = Value
            End Set
        End Property
        Public Property Variables() As MyVariables
            Get
                Return Vars
            End Get
            Set(ByVal Value As MyVariables)
                Vars = Value
            End Set
        End Property
        Public Property ShemaDeCouleurs() As String
            Get
                Return mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                mSchemaCouleur = Value
            End Set
        End Property
        Public Property ShemaDePuces() As String
            Get
                Return mSchemaPuce
            End Get
            Set(ByVal Value As String)
                mSchemaPuce = Value
            End Set
        End Property
        Public Property ShemaDeBordures() As String
            Get
                Return mSchemaBordure
            End Get
            Set(ByVal Value As String)
                mSchemaBordure = Value
            End Set
        End Property
        Public Property TypeDeSchema() As TypeDeSchemaEnum
            Get
                Return mTypeDeSchema
            End Get
            Set(ByVal Value As TypeDeSchemaEnum)
                mTypeDeSchema = Value
            End Set
        End Property
        ''' <summary>
        ''' Selects a variable for analysis. The new and old variables are fetched before
        ''' mValeurIndex changes, because the old one decides whether legend texts are reset.
        ''' </summary>
        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
            Dim n As MyVariable = Vars.Item(Index)
            Dim nOld As MyVariable = Vars.Item(mValeurIndex)
            ' The legend type is reset only when the variable actually changes.
            If mValeurIndex <> Index Then
                SetLegendeType()
            End If
            mValeurIndex = Index
            If Not n Is Nothing Then
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(n.mType) Then
                    ValueType = Fonctions.TypeValeur.Numerique
                    If Not nOld Is Nothing Then
                        ' Going from a character variable back to a numeric one restores the
                        ' configured legend texts, which AppliquerCategoriesSansRedraw had set to
                        ' "&categorie".
                        If nOld.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                            mInterval.mLegends.FirstMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            mInterval.mLegends.MacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
                            mInterval.mLegends.LastMacroTexte = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else
                    ValueType = Fonctions.TypeValeur.Categorielle
                End If
            End If
            ' Every item re-reads its value, even when the index did not resolve to a variable.
            For Each R As MyReseau In List
                R.SetValeurIndex()
            Next
        End Sub
        ''' <summary>
        ''' Categorical counterpart of SetValeurIndex. If the index does not resolve to a variable,
        ''' mValeurIndex is still updated but ValueType and the items are left unchanged.
        ''' </summary>
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            Dim n As MyVariable = Vars.Item(Index)
            Dim nOld As MyVariable = Vars.Item(mValeurIndex)
            mValeurIndex = Index
            'Modification apportée le 29 / 01 / 2014 dans le cadres des cartes simplifiées
            If Not n Is Nothing Then
                ValueType = Fonctions.TypeValeur.Categorielle
                For Each R As MyReseau In List
                    R.SetCategorieIndex()
                Next
            End If
        End Sub
        ''' <summary>
        ''' True when no item has a value, including when the layer is empty.
        ''' </summary>
        Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
            For Each R As MyReseau In List
                If R.mIsMissing = False Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' Drops all classes and values: a new empty class set, no analysis variable, and every
        ''' item reset to missing with the layer border and no symbol. The map is repainted only
        ''' when Redessine is True.
        ''' </summary>
        Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
            If Not mInterval Is Nothing Then
                mInterval.Dispose()
                mInterval = Nothing
                mInterval = New MyIntervals
                SetLegendeType()
            End If
            mValeurIndex = -1
            ValueType = Fonctions.TypeValeur.Numerique

            For Each R As MyReseau In List
                R.SetValeurIndex()
                R.mValeur = 0
                R.mCategorie = ""
                R.mIsMissing = True
                R.Trait.GetProprietesFromBord(Trait)
                R.mPuceSchema = Nothing
            Next
            If Redessine Then
                Redraw()
                oC.RedrawBMPFinal()
                oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Restyles each item from its numeric class. The first class with VraiMin &lt;= value &lt;
        ''' VraiMax wins; with classes [0,5) and [5,12), a value of 5 takes class 1. A value in no
        ''' class keeps its current border.
        ''' </summary>
        Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
            '3 5 3 Cas positif 
            mInterval.mIsGraphDrawable = True
            Dim i As Integer
            Dim v, vmin As Double
            For Each R As MyReseau In List
                If Not R.mIsMissing Then
                    For i = 0 To mInterval.Count - 1
                        vmin = mInterval.Item(i).Stat.VraiMin
                        v = mInterval.Item(i).Stat.VraiMax
                        If R.mValeur >= vmin And R.mValeur < v Then
                            ' Border schemes give the item the class border; symbol schemes keep
                            ' the layer border and add the class symbol when one exists.
                            If mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                                R.Trait = CType(mInterval.mLegends(i).mLeg.Bord.Clone, MyBordReseau)
                                Exit For
                            Else
                                R.Trait = CType(Trait.Clone, MyBordReseau)
                                If Not mInterval.mLegends(i).mSymbole Is Nothing Then R.mPuceSchema = mInterval.mLegends(i).mSymbole.Clone
                                Exit For
                            End If
                        End If
                    Next i
                Else
                    ' Missing items get the layer border plus the missing-value symbol under a
                    ' symbol scheme, otherwise the missing-value border.
                    If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        R.Trait.GetProprietesFromBord(Trait)
                        If Not mInterval.SymboleSchemaManquant Is Nothing Then R.mPuceSchema = mInterval.SymboleSchemaManquant.Clone
                    Else
                        'C'est un objet missing
                        R.Trait = mInterval.BackManquant.Bord.Clone
                    End If
                End If
            Next R
        End Sub
        ''' <summary>
        ''' IDs of non-missing items whose category equals Categorie, compared in upper case, so
        ''' "abc" matches "ABC".
        ''' </summary>
        Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
            Dim A As New ArrayList
            Dim R As MyReseau
            For Each R In List
                If Not R.mIsMissing Then If R.mCategorie.ToUpper = Categorie.ToUpper Then A.Add(R.ID)
            Next
            Return A
        End Function
        ''' <summary>
        ''' Restyles items by category and rebuilds the class statistics from scratch, so the legend
        ''' shows one count per category.
        ''' </summary>
        Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
            Dim i As Integer
            Dim numm() As Double, numv() As Double
            Dim x As MyReseau
            Dim c As MyReseau
            Dim vIDs As ArrayList
            '3 5 3 Cas positif 
            mInterval.mIsGraphDrawable = True
            'Initialisation des variables statistiques
            mInterval.Stat.Clear()
            For i = 0 To mInterval.Count - 1
                mInterval.mLegends.Item(i).Stat.Clear()
            Next

            ' Legend entries show the category text alone.
            mInterval.mLegends.FirstMacroTexte = ""
            mInterval.mLegends.MacroTexte = "&categorie"
            mInterval.mLegends.LastMacroTexte = ""
            mInterval.mLegends.ChangeProprietesItems()
            Dim N As Integer
            Dim Symb As Boolean = False
            For N = 0 To mInterval.Count - 1
                ' "" and "," entries are placeholders and get neither items nor statistics.
                If Not (mInterval.Item(N).Categorie = "" Or mInterval.Item(N).Categorie = ",") Then
                    vIDs = GetIDByCategorie(mInterval.Item(N).Categorie)
                    ' For category N with three matching items, numm = {N, N, N} feeds the overall
                    ' statistic and numv = {1, 1, 1} gives a count of 3 to legend N. No match
                    ' leaves both arrays empty.
                    ReDim numm(vIDs.Count - 1), numv(vIDs.Count - 1)
                    For i = 0 To vIDs.Count - 1
                        numm(i) = N
                        numv(i) = 1
                        x = Item(vIDs.Item(i))
                        If Not mInterval.mLegends.Item(N).IsSymbole Then
                            x.Trait = CType(mInterval.mLegends.Item(N).mLeg.Bord.Clone, MyBordReseau)
                        Else
                            Symb = True
                            x.Trait = CType(Trait.Clone, MyBordReseau)
                            If Not mInterval.mLegends.Item(N).mSymbole Is Nothing Then x.mPuceSchema = mInterval.mLegends.Item(N).mSymbole.Clone
                        End If
                    Next i
                    mInterval.Stat.AddValue(numm)
                    mInterval.mLegends.Item(N).Stat.AddValue(numv)
                End If
            Next N
            ' Missing items follow the symbol choice: once any category used a symbol, they keep
            ' the layer border and take the missing-value symbol.
            For Each c In List
                If c.mIsMissing Then
                    If Symb Then
                        c.Trait.GetProprietesFromBord(Trait)
                        If Not mInterval.SymboleSchemaManquant Is Nothing Then c.mPuceSchema = mInterval.SymboleSchemaManquant.Clone
                    Else
                        'C'est un objet missing
                        c.Trait = CType(mInterval.BackManquant.Bord.Clone, MyBordReseau)
                    End If
                End If
            Next c
            ' The class table is taken from the overall statistic just rebuilt.
            mInterval.Tableau = mInterval.Stat.TVal
        End Sub
        ''' <summary>
        ''' Values of non-missing items in list order: values 3, missing, 7 give {3, 7}. With no
        ''' values a single-element array holding 0 is returned, so callers never get an empty
        ''' array.
        ''' </summary>
        Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
            Dim Nc As Integer = GetNbNonMissing()
            Dim Sp As Integer, V() As Double
            If Nc > 0 Then ReDim V(Nc - 1) Else ReDim V(0)
            Sp = 0
            For Each R As MyReseau In List
                If Not R.mIsMissing Then
                    V(Sp) = R.mValeur
                    Sp += 1
                End If
            Next
            Return V
        End Function
        Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
            Dim n As Integer = 0
            For Each R As MyReseau In List
                If Not R.mIsMissing Then n += 1
            Next
            Return n
        End Function
#Region "Classes Automatiques"
        ''' <summary>
        ''' Builds n equal-frequency classes: n = 4 gives percentage bounds 0, 0.25, 0.5, 0.75 and
        ''' 1.01, then restyles items.
        ''' </summary>
        Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements IDiscretisable.CreeClasseAutomatiques
            Dim Bbh(), BVal() As Double
            Dim ArrayVal() As Double = GetVecteurValeur()
            Array.Sort(ArrayVal)
            ReDim BVal(n), Bbh(n)
            BVal(0) = Stats.Min(ArrayVal) : Bbh(0) = 0
            Dim Ic As Integer
            For Ic = 1 To n - 1
                Bbh(Ic) = Ic / n : BVal(Ic) = Stats.Quartile(ArrayVal, Ic / n)
            Next Ic
            ' The top bound is 1.01 rather than 1 so the largest value falls inside the last
            ' half-open class.
            Bbh(n) = 1.01 : BVal(n) = Stats.Max(ArrayVal) + 1
            mInterval.SetIntervalle(ArrayVal, Bbh, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
#End Region
#Region "Classes Quartiles"
        ''' <summary>
        ''' Fewer than two values means no classes; a layer with no values yields the single-element
        ''' array and also stops here.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Exit Sub
            Dim ArrayVal() As Double = GetVecteurValeur()
            If ArrayVal.Length < 2 Then Exit Sub
            Array.Sort(ArrayVal)
            ' Overwrites the caller's first and last bounds: {0.1, 0.5, 0.9} becomes {0, 0.5,
            ' 1.01}.
            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(ArrayVal, Bpct, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Same as the previous overload but also passes explicit value bounds to SetIntervalle.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            Dim ArrayVal() As Double
            If Bpct Is Nothing Then Exit Sub
            ArrayVal = GetVecteurValeur()
            If ArrayVal.Length < 2 Then Exit Sub
            Array.Sort(ArrayVal)
            Bpct(0) = 0 : Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(ArrayVal, Bpct, BVal, MyIntervals.TypeIntervalle.PCT)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Class bounds come from a predefined profile instead of explicit percentages.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As MyIntervals.ProfilIntervalle) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            Dim ArrayVal() As Double = GetVecteurValeur()
            If ArrayVal.Length < 2 Then Exit Sub
            Array.Sort(ArrayVal)
            mInterval.SetIntervalle(ArrayVal, Profil)
            AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Interactive discretisation: checks that values exist and are numeric, shows the class
        ''' dialog, builds classes, applies a colour or symbol scheme and repaints. Returns True
        ''' only when the dialog is confirmed.
        ''' </summary>
        Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile
            Dim Dn As IDiscretisable = CType(Me, IDiscretisable)
            ' Goes through the interface so the same checks would hold for any discretisable
            ' layer.
            If Dn.IsAllMissingValues Then
                MsgBox("Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbCrLf & "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux du groupe de réseaux.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Avertissement")
                Exit Function
            End If
            Dim Vr As MyVariable = Dn.Variables(Dn.ValeurIndex)
            If Vr Is Nothing Then Exit Function
            ' Character variables cannot be split into classes; the message tells the user how to
            ' get classes anyway.
            If Vr.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                MsgBox("Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbCrLf & "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbCrLf & "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbCrLf & "puis resélectionner votre variable catégoriel comme variable d'analyse.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Avertissement")
                Exit Function
            End If
            Dim Nc As New SELRAZO.Carte.Formes.Discretisation.NbClasses(oC.mP, Dn.Intervals, Dn.GetVecteurValeur(), Dn.ShemaDeCouleurs, Dn.ShemaDePuces, Dn.TypeDeSchema)
            If Nc.ShowDialog() = DialogResult.OK Then
                Nc.Visible = False
                '1
                Select Case Nc.mInter.Profil
                    ' Custom profiles use value bounds when the dialog asks for them, otherwise
                    ' percentage bounds.
                    Case MyIntervals.ProfilIntervalle.Personalisé
                        If Nc.IsValeur.Checked Then
                            Dn.CreeClasseQuartilesSansRedraw(Nc.mInter.GetBornesPCT(), Nc.mInter.GetBornesValeurs)
                        Else
                            Dn.CreeClasseQuartilesSansRedraw(Nc.mInter.GetBornesPCT())
                        End If
                    Case MyIntervals.ProfilIntervalle.Q7, MyIntervals.ProfilIntervalle.Q6, MyIntervals.ProfilIntervalle.Q5, MyIntervals.ProfilIntervalle.Q4
                        Dn.CreeClasseQuartilesSansRedraw(Nc.mInter.Profil)
                End Select
                '2
                Select Case Nc.mTypeSchema
                    Case TypeDeSchemaEnum.Couleurs
                        If MySchemaCouleurs.NomExist(Nc.SchCoul.Text) Then
                            Dn.ShemaDeCouleurs = Nc.SchCoul.Text
                            OuvreSchemaCouleur(Nc.SchCoul.Text, False, Nc.IsInvCol.Checked)
                        End If
                    Case TypeDeSchemaEnum.Puces
                        If MySchemaPuces.NomExist(Nc.SchCoul.Text) Then
                            Dn.ShemaDePuces = Nc.SchCoul.Text
                            OuvreSchemaPuce(Nc.SchCoul.Text, False, Nc.IsInvCol.Checked)
                        End If
                End Select
                ' Two progress steps are announced before the layer and the final map image are
                ' redrawn.
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Redraw()
                oC.RedrawBMPFinal()
                oC.onFinProgress()
                oC.Invalidate()
                Nc.Close()
                Return True
            End If
            Nc.Close()
        End Function
#End Region
#End Region
        ''' <summary>
        ''' Rebuilds the quadtree from every item. Points are opened only for the layer and items
        ''' that were closed, and closed again afterwards, so the caller's open state is kept.
        ''' </summary>
        Public Sub ReBuildSpatialIndex() Implements IAttributable.ReBuildSpatialIndex
            mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Dim isOpen As Boolean = IsOpenPTS
            If Not isOpen Then
                OpenPTS()
            End If
            For i As Integer = 0 To List.Count - 1
                Dim IsReseauOpen As Boolean = Item(i).mIsOpenPTS
                If Not IsReseauOpen Then
                    Item(i).OpenPTS()
                End If
                mTreeQuad.Insert(Item(i))
                If Not IsReseauOpen Then
                    Item(i).ClosePTS()
                End If
            Next
            If Not isOpen Then
                ClosePTS()
            End If
        End Sub
        ''' <summary>
        ''' With an existing index, keeps only the items the old index returns for
        ''' VisibleReelBounds; items outside it drop out until a full rebuild. With no index, a full
        ''' rebuild runs.
        ''' </summary>
        Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements IAttributable.ReBuildSpatialIndex
            SetParentCarte(Cs)
            Dim newTree As MyQuadTripointIndex(Of IQuadObject)
            'S'il existe déjà, crée et insère les entités visibles
            If mTreeQuad Is Nothing Then
                ReBuildSpatialIndex()
            Else
                newTree = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
                Dim listInterieur As List(Of IQuadObject) = mTreeQuad.Query(VisibleReelBounds)
                Dim Isopen As Boolean = IsOpenPTS
                If Not Isopen Then
                    OpenPTS()
                End If
                For i As Integer = 0 To listInterieur.Count - 1
                    Dim Re As MyReseau = listInterieur(i)
                    Dim IsReseauOpen As Boolean = Re.mIsOpenPTS
                    If Not IsReseauOpen Then
                        Re.OpenPTS()
                    End If
                    Re.SetParentCarte(Cs)
                    newTree.Insert(Re)
                    If Not IsReseauOpen Then
                        Re.ClosePTS()
                    End If
                Next
                If Not Isopen Then
                    ClosePTS()
                End If
                mTreeQuad = newTree
            End If

        End Sub
        Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject)
            Get
                Return mTreeQuad
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                mTreeQuad = value
            End Set
        End Property
        Public Sub OrienteClockWise() Implements IAttributable.OrienteClockWise
        End Sub

#Region "Couche Macro Attributable"
        ''' <summary>
        ''' NewPath must end in a four-character extension such as ".msh": "reseau.msh" gives
        ''' "reseau.selrazo" and "reseau.msh". A shorter path throws. This applies only when a table
        ''' is attached; the points are then reopened on the new .msh.
        ''' </summary>
        Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche
            Dim PathSelrazo As String, PathMSH As String
            PathSelrazo = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
            PathMSH = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
            If Not TableSELRAZO Is Nothing Then
                TableSELRAZO.Fichier = PathSelrazo
                FichierSourceMSH = PathMSH
                ClosePTS()
                OpenPTS()
            End If
        End Sub

        ''' <summary>
        ''' Returns the names of every bitmap and legend layer this layer can own, plus its labels.
        ''' The fixed names must match those built in the Redraw methods, for instance "RESEAUX "
        ''' plus the upper-case layer name in RedrawReseaux.
        ''' </summary>
        Public Function GetListeCalques() As MyStringArray Implements IAttributable.GetListeCalques
            Dim L As New MyStringArray
            Dim u As String = NomCouche.ToUpper
            L.Add(("RESEAUX").ToUpper() + " " + u)
            L.Add(("ETIQUETTES DES RESEAUX").ToUpper() + " " + u)
            L.Add(("ANALYSE DES RESEAUX ") & u)
            L.Add(("ANALYSE DES RESEAUX HISTO ") & u)
            L.Add(("DIAGRAMMES DU RESEAUX ") & u)
            L.Add(("LEGENDES DU RESEAUX ") & u)
            L.Add(("LEGENDES DU RESEAUX GRAPH ") & u)
            L.Add(("RAPPORT STAT DES RESEAUX ") & u)
            Dim Ent As DictionaryEntry
            Dim Et As MyEtiquette
            Dim Ob As IEtiquettable
            Dim It As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator
            While It.MoveNext
                Ent = It.Current
                Et = Ent.Value
                ' Network labels whose parent carries this layer's name are reattached to this
                ' instance before ownership is tested, which lets labels loaded with another
                ' parent object be found.
                If TypeOf Et Is MyReseauxEtiquette Then
                    If Et.ParentObjet.NomCouche = NomCouche Then Et.ParentObjet = Me
                End If
                Ob = Et.ParentObjet
                If Ob Is Me Then L.Add(Et.ID)
            End While
            Return L
        End Function
        Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
            'Supprime tout ce qui a été dessiné
            MyIAttributableUtilities.RemoveCalques(oC, Me)
        End Sub
        ''' <summary>
        ''' Scales line widths of the layer and of every item by R; with R = 2 a width of 1.5
        ''' becomes 3.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            Trait.DWidth1 *= R
            For Each Bs As MyReseau In Me
                Bs.Trait.DWidth1 *= R
            Next
            MyIAttributableUtilities.ChangeRapportObjects(Me, R)
        End Sub
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements IAttributable.ChangeRapportObjectsNonMovable
            MyIAttributableUtilities.ChangeRapportObjectsNonMovable(Me, R)
        End Sub
        ''' <summary>
        ''' The setter requests a redraw only when the value changes and Redraw is True, but
        ''' SetVisible is called in every case.
        ''' </summary>
        Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
            Get
                Return mIsCoucheVisible
            End Get
            Set(ByVal Value As Boolean)
                Dim bRedraw As Boolean = False
                If mIsCoucheVisible <> Value Then
                    mIsCoucheVisible = Value
                    If Redraw Then
                        bRedraw = True
                    End If
                End If
                SetVisible(bRedraw)
            End Set
        End Property
        Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
            MyIAttributableUtilities.SetVisible(oC, Me, Redraw)
        End Sub
        ''' <summary>
        ''' Union of the items' map bounds, skipping any with zero width or height. Returns Nothing
        ''' without a map or when no item has a real extent.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF Implements IAttributable.GetCarteBounds
            Dim R As MyReseau, Rt, B As MyRectangleF
            If oC Is Nothing Then Return B
            For Each R In List
                Rt = R.GetCarteBounds()
                If Rt.Width = 0 Or Rt.Height = 0 Then Continue For
                If B Is Nothing Then
                    B = Rt
                Else
                    B.Union(Rt)
                End If
            Next
            Return B
        End Function
        ''' <summary>
        ''' Same union over the items' real-world Bounds.
        ''' </summary>
        Public Function GetReelBounds() As MyRectangleF Implements IAttributable.GetReelBounds
            Dim R As MyReseau, Rt, B As MyRectangleF
            If oC Is Nothing Then Return B
            For Each R In List
                Rt = R.Bounds
                If Rt.Width = 0 Or Rt.Height = 0 Then Continue For
                If B Is Nothing Then
                    B = Rt
                Else
                    B.Union(Rt)
                End If
            Next
            Return B

        End Function
        ''' <summary>
        ''' Shows the zoom dialog and stores both limits on OK; returns whether anything changed.
        ''' </summary>
        Public Function SetZoomProprietes() As Boolean Implements IAttributable.SetZoomProprietes
            'Retourne vrai si les proprietes ont été changées
            Dim Pz As New SELRAZO.Carte.Formes.Proprietes.ZoomProprietes(Me)
            If Pz.ShowDialog() = DialogResult.OK Then
                ZoomLimiteSup = Convert.ToDouble(Pz.ZoomSup.Value)
                ZoomLimiteInf = Convert.ToDouble(Pz.ZoomInf.Value)
                Return True
            End If
            Return False
        End Function
        Public Property ZoomLimiteSup() As Double
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal value As Double)
                mZoomLimiteSup = value
            End Set
        End Property
        Public Property ZoomLimiteInf() As Double
            Get
                Return mZoomLimiteInf
            End Get
            Set(ByVal value As Double)
                mZoomLimiteInf = value
            End Set
        End Property
        ''' <summary>
        ''' The setter only stores the value; SetIDIndex also passes it to the items.
        ''' </summary>
        Public Property IDIndex() As Integer
            Get
                Return mIDIndex
            End Get
            Set(ByVal value As Integer)
                mIDIndex = value
            End Set
        End Property
        Public Property TableSELRAZO() As MyTable
            Get
                Return TaSELRAZO
            End Get
            Set(ByVal value As MyTable)
                TaSELRAZO = value
            End Set
        End Property
        Public Property ValueType() As Fonctions.TypeValeur
            Get
                Return mValueType
            End Get
            Set(ByVal value As Fonctions.TypeValeur)
                mValueType = value
            End Set
        End Property
        Public Property Graphs() As MyGraphs
            Get
                Return mGraphs
            End Get
            Set(ByVal value As MyGraphs)
                mGraphs = value
            End Set
        End Property
        ''' <summary>
        ''' Evaluates the selection expression on every table row and returns the 1-based row
        ''' numbers where it yields 1; without a table the list is empty.
        ''' </summary>
        Public Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements IAttributable.GetArrayIndexFromSelection
            Dim p As SELRAZO.Parseur.ClasseParseur
            Dim v() As String
            Dim i As Integer
            Dim A As ArrayList
            If TableSELRAZO Is Nothing Then Return New ArrayList
            Dim Vs As SELRAZO.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            p = New SELRAZO.Parseur.ClasseParseur
            p.PasseVariables(Vs, TableSELRAZO.EncodeIN)
            p.Phrase = Phrase
            A = New ArrayList
            For i = 1 To TableSELRAZO.N
                v = TableSELRAZO.RecupLigneTexte(i)
                p.PasseValues(v)
                p.Calcule()
                If p.Resultat = 1 Then
                    A.Add(i)
                End If
            Next
            ' The table is closed after the scan.
            TableSELRAZO.CloseTable()
            Return A
        End Function
        Public Sub ClearVariables() Implements IAttributable.ClearVariables
            Vars.Clear()
        End Sub
        ''' <summary>
        ''' Re-reads the table and rebinds the layer to it. The identifier and analysis variables
        ''' are found again by name, so a column that moved in the table is followed: "CODE" moving
        ''' from index 2 to 0 sets mIDIndex to 0.
        ''' </summary>
        Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind
            Dim V As MyVariables
            Dim a As Integer = mIDIndex
            Dim b As Integer = mValeurIndex
            Dim c As Fonctions.TypeValeur = ValueType
            Dim vId As String = ""
            Dim Vval As String = ""

            If TaSELRAZO Is Nothing Then Exit Sub
            TaSELRAZO.CloseTable()
            ' Assigns the same path back to Fichier after closing, the step this class uses
            ' whenever the table must be taken up again.
            TaSELRAZO.Fichier = TaSELRAZO.Fichier

            ' The identifier is remapped only when the old index is still inside Vars.
            If a >= 0 And (Vars.Count > a) Then
                'Gestion du cas où la variable a été supprimée
                vId = Vars.Item(a).Nom
                Try
                    oC.mP.onChangeID(vId)
                Catch
                End Try
                mIDIndex = TaSELRAZO.mVariables.IndiceVariable(vId)
            End If
            If b >= 0 Then
                Vval = Vars.Item(b).Nom
                Try
                    oC.mP.onChangeValeur(Vval)
                Catch ex As Exception

                End Try
                mValeurIndex = TaSELRAZO.mVariables.IndiceVariable(Vval)
            End If
            ' Vars is rebuilt from the table's current variables, then the settings of the old
            ' copy are laid over it before the copy is disposed.
            V = Vars.Clone
            Vars.Clear()
            Vars = New MyVariables
            Vars.AddImport(TaSELRAZO.VariablesAttributs())
            Vars.SetProprietes(V)
            V.Dispose()
            SetIDIndex(mIDIndex)

            ' The saved value type decides whether the variable is re-selected as numeric or
            ' categorical.
            If mValeurIndex > -1 Then
                If c = Fonctions.TypeValeur.Numerique Then
                    SetValeurIndex(mValeurIndex)
                Else
                    SetCategorieIndex(mValeurIndex)
                End If
            Else
                SetValeurIndex(mValeurIndex)
            End If
            ' Node columns are passed to the items again with the indexes held before rebinding.
            SetNoeudOriIndex(mNoeudOriIndex)
            SetNoeudDestIndex(mNoeudDestIndex)
            ' Existing classes are reapplied so items take their styles from the new values.
            If mInterval.Count > 0 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                Else
                    If ValueType = Fonctions.TypeValeur.Categorielle Then AppliquerCategoriesSansRedraw()
                End If
            End If
            TaSELRAZO.CloseTable()
            If Redessine Then
                Redraw()
                oC.RedrawBMPFinal()
            End If
            ' Points, item points and paths are reopened if the layer was closed, so the layer can
            ' be drawn straight away.
            If Not IsOpenPTS Then
                OpenPTS() : OpenPTSItems() : OpenPaths()
            End If
            oC.Invalidate()
        End Sub
        Public Sub InitVariables(ByVal Vars As SELRAZO.Parseur.MyVariables) Implements IAttributable.InitVariables
            Me.Vars.AddImport(Vars)
        End Sub
        ''' <summary>
        ''' Adds a column by writing a new table to a temporary file with the extra variable,
        ''' copying it over the original and reloading the variables.
        ''' </summary>
        Public Sub AddVariable(ByVal Var As SELRAZO.Parseur.MyVariable) Implements IAttributable.AddVariable
            Dim Tn As MyTable
            If TableSELRAZO Is Nothing Then Exit Sub
            Dim Vs As SELRAZO.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
            Vs.Add(Var)
            Tn = New MyTable
            Tn.NouveauFichier = GetFreeFile("TEMP", "_TempModif", "selrazo")
            Tn.InitTab(Vs)
            Tn.mVariables = Vs.Clone()
            Dim i As Integer, t As String()
            For i = 1 To TableSELRAZO.N
                t = TableSELRAZO.RecupLigneTexte(i)
                ' Each row grows to the new variable count, leaving the added cell empty.
                ReDim Preserve t(Vs.Count - 1)
                Vs.SetValues(t)
                Tn.RempliTab(Vs, True)
            Next i
            Tn.RempliFin()
            Tn.CloseTable()
            TableSELRAZO.CloseTable()
            ' The original file is overwritten, then the temporary one is deleted.
            System.IO.File.Copy(Tn.Fichier, TableSELRAZO.Fichier, True)
            System.IO.File.Delete(Tn.Fichier)
            TableSELRAZO.CloseTable()
            TableSELRAZO.Fichier = TableSELRAZO.Fichier
            Variables.Dispose()
            Variables.AddImport(TableSELRAZO.VariablesAttributs)
        End Sub
        ''' <summary>
        ''' Renames the variable in Vars only; the table is reopened first.
        ''' </summary>
        Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
            If TaSELRAZO Is Nothing Then Exit Sub
            TaSELRAZO.Fichier = TaSELRAZO.Fichier
            If Vars.VariableExiste(OldVar) Then
                Dim i As Integer
                i = Vars.IndiceVariable(OldVar)
                Vars.Item(i).Nom = NewVar
            End If
        End Sub
        ''' <summary>
        ''' Copies format, type, label and length from the table's definition into the layer's copy
        ''' of the variable and repaints.
        ''' </summary>
        Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
            If TaSELRAZO Is Nothing Then Exit Sub
            TaSELRAZO.Fichier = TaSELRAZO.Fichier
            If Vars.VariableExiste(NomVar) Then
                Dim Var As SELRAZO.Parseur.MyVariable
                Dim V As MyVariable
                Dim Vs As SELRAZO.Parseur.MyVariables
                V = Vars.Variable(NomVar)
                Vs = TableSELRAZO.VariablesAttributs
                Var = Vs.Variable(NomVar)
                If Not Var Is Nothing And Not V Is Nothing Then
                    V.mFormat = Var.mFormat
                    V.mType = Var.mType
                    V.Label = Var.Label
                    V.Longueur = Var.Longueur
                    Redraw()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            End If
        End Sub
#End Region
#Region "Couche MSH"
        ''' <summary>
        ''' Negative indexes are stored but not passed to items, so items keep their previous
        ''' identifier.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheMSH.SetIDIndex, IAttributable.SetIDIndex
            Dim R As MyReseau
            mIDIndex = Index
            If Index >= 0 Then
                For Each R In List
                    R.SetIDIndex(Index)
                Next
            End If
        End Sub

        ''' <summary>
        ''' A holds 1-based file positions; selected IDs are stored as position - 1, the list slot
        ''' of that item.
        ''' </summary>
        Public Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray) Implements IAttributable.SetResultatRechercheMultiple
            Dim R As MyReseau, k As Integer
            oC.mP.mSelectedIDs.Clear()
            For k = 0 To A.Count - 1
                R = ItemByPositionDansFichier(A.Item(k))
                If Not R Is Nothing Then
                    oC.mP.mSelectedIDs.Add(A.Item(k) - 1)
                End If
            Next k
            oC.Invalidate()
            If oC.mP.HasSelection Then oC.mP.VisualiserDonneesSelection()
        End Sub
        ''' <summary>
        ''' Needs items, a table and a variable of that name; otherwise nothing changes.
        ''' </summary>
        Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
            If Count > 0 And Not TaSELRAZO Is Nothing Then
                If Vars.VariableExiste(NomVar) Then
                    Dim i As Integer
                    i = Vars.IndiceVariable(NomVar)
                    SetIDIndex(i)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Forced always marks the variable for diagrams; otherwise the mark toggles. Only numeric
        ''' variables are accepted.
        ''' </summary>
        Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
            Dim V As MyVariable, R As MyReseau
            If Count > 0 And Not TaSELRAZO Is Nothing Then
                If Vars.VariableExiste(NomVar) Then
                    V = Vars.Variable(NomVar)
                    If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                        If Forced = True Then
                            V.IsVariableSupplementaire = True
                        Else
                            V.IsVariableSupplementaire = Not V.IsVariableSupplementaire
                        End If
                        CalculeSTATS()

                        If Redessine Then
                            Redraw()
                            oC.RedrawBMPFinal()
                        End If
                        OpenPTS()
                        For Each R In Me
                            R.OpenPTS()
                        Next
                        OpenPaths()
                        oC.Invalidate()
                    Else
                        MsgBox("La variable " & NomVar & " est de type caractère. Elle ne peut pas être représentée par des diagrammes", MsgBoxStyle.Information, "Diagrammes")
                    End If
                End If
            End If
        End Sub
        'Idvar
        Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
            ' After the variable is set, points and paths are reopened so items can be drawn with
            ' the new values.
            MyIAttributableUtilities.SetValeurVar(oC, Me, NomVar, Redessine, True, IsMessage)
            OpenPTS()
            For Each R As MyReseau In Me
                R.OpenPTS()
            Next
            OpenPaths()
        End Sub
        Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar
            MyIAttributableUtilities.SetCategorieVar(Me, NomVar, Redessine, True, IsMessage)
            OpenPTS()
            For Each R As MyReseau In Me
                R.OpenPTS()
            Next
            OpenPaths()
        End Sub
        ''' <summary>
        ''' The layer border serves as the template for the scheme's borders.
        ''' </summary>
        Public Sub OuvreSchemaBordure(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaBordure
            MyIAttributableUtilities.OuvreSchemaBordure(oC, Me, Trait, NomSchema, Redessine, Inverse)
        End Sub
        Public Sub OuvreSchemaBordure(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaBordure
            MyIAttributableUtilities.OuvreSchemaBordure(oC, Me, Index)
        End Sub
        ''' <summary>
        ''' Colour schemes are built on a background whose border is the layer's Trait.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur
            Dim Bk As New MyPathBackground
            Bk.Bord = Trait
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, Bk, NomSchema, Redessine, Inverse)
        End Sub
        Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur
            Dim Bk As New MyPathBackground
            Bk.Bord = Trait
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, Bk, Index)
        End Sub
        Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, New MyPuce, NomSchema, Redessine, Inverse)
        End Sub
        Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, New MyPuce, Index)
        End Sub
        ''' <summary>
        ''' After the variable is removed, node indexes pointing at it become -1 and those after it
        ''' move down one: with the origin at 5 and index 2 deleted, it becomes 4.
        ''' </summary>
        Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
            Dim a As Integer
            MyIAttributableUtilities.SetSupprimeVar(Me, NomVar, Redessine)
            If mNoeudOriIndex > -1 Then
                a = Vars.IndiceVariable(NomVar)
                If a = mNoeudOriIndex Then
                    mNoeudOriIndex = -1
                ElseIf a < mNoeudOriIndex Then
                    mNoeudOriIndex -= 1
                End If
            End If
            If mNoeudDestIndex > -1 Then
                a = Vars.IndiceVariable(NomVar)
                If a = mNoeudDestIndex Then
                    mNoeudDestIndex = -1
                ElseIf a < mNoeudDestIndex Then
                    mNoeudDestIndex -= 1
                End If
            End If
        End Sub
        ''' <summary>
        ''' Fills the search panel with this layer's type and upper-case name before starting the
        ''' search; without a table nothing happens.
        ''' </summary>
        Public Sub Rechercher() Implements IAttributable.Rechercher
            If Not TableSELRAZO Is Nothing Then
                oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
                oC.mP.onRechercher()
            End If
        End Sub
        Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
            oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
            oC.mP.mPanelDC.NomGroupe.Text = NomCouche.ToUpper
        End Sub

        'RapportStat
        Public Sub SetRapportStatistique(ByVal V As SELRAZO.Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            ' Default report: sum, count, minimum, maximum, mean, standard deviation and variance,
            ' passed with an empty first argument to the six-argument overload.
            Dim St As New ArrayList
            St.Add("Somme:somme:1")
            St.Add("N:n:0")
            St.Add("Minimum:min:1")
            St.Add("Maximum:max:1")
            St.Add("Moyenne:moyenne:1")
            St.Add("Ecart-type:std:1")
            St.Add("Variance:variance:1")
            SetRapportStatistique("", V, St, x, y, Redessine)
        End Sub
        ''' <summary>
        ''' Available only when the table is backed by a database.
        ''' </summary>
        Public ReadOnly Property Database() As MyDatabase
            Get
                If Not DatabaseTable Is Nothing Then
                    Return DatabaseTable.DataBase
                End If
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property IsDatabaseTable() As Boolean
            Get
                Return Not TableSELRAZO Is Nothing AndAlso TableSELRAZO.IsDataBaseTable
            End Get
        End Property
        Public ReadOnly Property DatabaseTable() As MyDatabaseTable
            Get
                If IsDatabaseTable Then
                    Return TableSELRAZO.DataBaseTable
                End If
            End Get
        End Property
        Public Property Requetes() As MyDatabaseRequetes
            Get
                If Not Database Is Nothing Then
                    Return Database.Requetes
                End If
            End Get
            Set(ByVal Value As MyDatabaseRequetes)
                If Not Database Is Nothing Then
                    Database.Requetes = Value
                End If
            End Set
        End Property
        Public Property DonneesView() As DatabaseDonneeView
            Get
                Return mDV
            End Get
            Set(ByVal Value As DatabaseDonneeView)
                mDV = Value
            End Set
        End Property
        ''' <summary>
        ''' Opens the query editor for a database table; a plain table offers to create a database
        ''' from the table's folder instead.
        ''' </summary>
        Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
            If Not Me.DatabaseTable Is Nothing Then
                Dim rq As New SELRAZO.Data.Formes.Database.Requetes(DatabaseTable, Requetes)
                rq.ShowDialog()
            ElseIf Not TaSELRAZO Is Nothing Then
                If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                    Dim fi As New System.IO.FileInfo(TaSELRAZO.Fichier)
                    SELRAZO.Data.Declarations.DataBases.SetProprietes(fi.DirectoryName)
                End If
            End If
        End Sub
#End Region
#Region "Couche MSH et IProjectable"
        Public Property Projection() As IProjection Implements IProjectable.Projection
            Get
                Return mProjection
            End Get
            Set(ByVal value As IProjection)
                mProjection = value
            End Set
        End Property
        ''' <summary>
        ''' Keeps an existing projection; only a layer without one takes a copy of Pr.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection) Implements IProjectable.SetProjectionBeforeProjecting
            If mProjection Is Nothing Then
                mProjection = Pr.Clone()
            End If
        End Sub
        ''' <summary>
        ''' Item bounds are recalculated with points open, and the spatial index is rebuilt from the
        ''' new bounds.
        ''' </summary>
        Public Sub RecalculBounds() Implements IProjectable.RecalculBounds
            OpenPTS()
            For Each R As MyReseau In List
                R.RecalculBounds()
            Next
            ReBuildSpatialIndex()
            ClosePTS()
        End Sub
#End Region
#Region "Couche Discrétisable"
        ''' <summary>
        ''' For each numeric variable, builds a statistic from all items' non-missing table values
        ''' and stores a copy on the variable. An empty layer is left alone.
        ''' </summary>
        Public Sub CalculeSTATS() Implements ICoucheMSH.CalculeSTATS, IDiscretisable.CalculeSTATS
            If Count = 0 Then Exit Sub
            Dim Vr As MyVariable, Ens As DictionaryEntry, stat As MyStat
            Dim DiEn As IDictionaryEnumerator = Vars.GetEnumerator
            While DiEn.MoveNext
                Ens = DiEn.Current
                Vr = Ens.Value
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Vr.mType) Then
                    stat = New MyStat
                    stat.AddValue(GetVecteurValeur(Vr))
                    Vars.Variable(Vr.Nom).Stat = CType(stat.Clone, MyStat)
                End If
            End While
        End Sub
        ''' <summary>
        ''' Reads the cell of Var for each item at its file position, skipping "," cells, and
        ''' returns the text values. Without a table the list is empty.
        ''' </summary>
        Public Function GetVecteurValeur(ByVal Var As MyVariable) As ArrayList Implements ICoucheMSH.GetVecteurValeur, IDiscretisable.GetVecteurValeur
            'Retourne un vecteur de valeur de la variable Var pour toutes les valeurs non manquantes
            Dim R As MyReseau, Vr As MyVariable
            Dim V As ArrayList
            Dim s As String
            V = New ArrayList
            If Not TaSELRAZO Is Nothing Then
                For Each R In List
                    Vr = Vars.Variable(Var.Nom)
                    If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Vr.mType) Then
                        s = TaSELRAZO.CellCol(Var.Nom, R.IndexPostionDansFichier)
                        If Not s = "," Then V.Add(s)
                    End If
                Next
            End If
            Return V
        End Function
        ''' <summary>
        ''' Takes heights from the map's elevation model, marks the layer as 3D and saves it back to
        ''' its .msh file; it does nothing without an elevation model.
        ''' </summary>
        Public Sub SetZCoordFromDem()
            Dim Rs As MyReseau
            If oC.mDem Is Nothing Then Exit Sub
            OpenPTS()
            For Each Rs In Me
                Rs.SetZCoordFromDem()
            Next
            mIs3D = True
            SauverMSH(FichierSourceMSH)
        End Sub
        ''' <summary>
        ''' Same as SetZCoordFromDem but fetching altitudes, and only when connected.
        ''' </summary>
        Public Sub SetAltitude()
            Dim Rs As MyReseau

            If MyTelechargement.IsConnected = False Then Exit Sub
            OpenPTS()
            For Each Rs In Me
                Rs.SetAltitude()
            Next
            mIs3D = True
            SauverMSH(FichierSourceMSH)
        End Sub
        Public Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems
            Dim Rs As MyReseau
            For Each Rs In Me
                If Not Rs.IsOpenPTS Then Rs.OpenPTS()
            Next
        End Sub
        ''' <summary>
        ''' Needs an existing .msh file; the reader object is created once and reused on later
        ''' calls.
        ''' </summary>
        Public Sub OpenPTS() Implements ICoucheMSH.OpenPTS
            If Not System.IO.File.Exists(FichierSourceMSH) Then
                Exit Sub
            End If
            If MSH Is Nothing Then MSH = New MyMSH
            MSH.GetFileInfoAlaVolee(FichierSourceMSH, mProjection)
        End Sub
        ''' <summary>
        ''' Releases the reader only while the .msh file still exists.
        ''' </summary>
        Public Sub ClosePTS() Implements ICoucheMSH.ClosePTS
            If System.IO.File.Exists(FichierSourceMSH) Then
                If Not MSH Is Nothing Then
                    MSH.Dispose()
                    MSH = Nothing
                End If
            End If
        End Sub
        Public Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
            Dim Rs As MyReseau
            For Each Rs In Me
                Rs.ClosePTS()
            Next
        End Sub
        Public Sub OpenPaths() Implements ICoucheMSH.OpenPaths
            Dim Rs As MyReseau
            For Each Rs In List
                Rs.OpenPath()
            Next
        End Sub
#End Region
#Region "Selection avec lassos"
        ''' <summary>
        ''' Every list slot, 0 to Count - 1.
        ''' </summary>
        Public Function SelectALL() As SELRAZO.Config.Index.MyRowIDArray Implements IAttributable.SelectALL
            Dim A As New SELRAZO.Config.Index.MyRowIDArray
            Dim i As Integer
            For i = 0 To Count - 1
                A.Add(i)
            Next i
            Return A
        End Function
        ''' <summary>
        ''' Selects items against a screen region. The quadtree narrows candidates to the region's
        ''' bounds, or all items are tested without an index; the returned values are the
        ''' candidates' Row values.
        ''' </summary>
        Public Function SelectRegion(ByVal R As Region, ByVal Inter As Fonctions.TypeIntersection) As SELRAZO.Config.Index.MyRowIDArray Implements IAttributable.SelectRegion
            'Retourne un tableau de booleen pour chaque unité de la couche : selectionnée ou non selectionnée
            Dim i As Integer
            Dim bm As Graphics
            Dim RiL As RectangleF
            Dim ReL As MyRectangleF
            Dim A As New SELRAZO.Config.Index.MyRowIDArray
            Dim Be As MyReseau, Pt As MyTriPoint, Mp As SELRAZO.Carte.Base.MyPoint

            bm = oC.mP.CreateGraphics
            RiL = R.GetBounds(bm)
            ReL = New MyRectangleF(RiL.X, RiL.Y, RiL.Width, RiL.Height)
            bm.Dispose()
            Dim NavCells As List(Of IQuadObject)
            'Recherche intersecte pour les objets du quadTree
            If Not mTreeQuad Is Nothing Then
                NavCells = mTreeQuad.Query(ReL)
            Else
                'Sinon on teste tout
                NavCells = New List(Of IQuadObject)
                For i = 0 To Count - 1
                    NavCells.Add(Item(i))
                Next
            End If
            Select Case Inter
                Case Fonctions.TypeIntersection.Centroid
                    For i = 0 To NavCells.Count - 1
                        Be = NavCells.Item(i)
                        ' Items whose main point is Nothing are skipped before the midpoint test.
                        Mp = Be.mPts.Item(Be.GetMajeurPointsIndex)
                        If Mp Is Nothing Then Continue For
                        Pt = Be.GetPointMilieu()
                        If MyIntersection.IsCentroid(R, Pt.ToPointF) Then A.Add(NavCells(i).Row)
                    Next i
                Case Fonctions.TypeIntersection.Inclusion
                    For i = 0 To NavCells.Count - 1
                        Be = NavCells.Item(i)
                        ' Inclusion and intersection need a built path, so items without one are
                        ' skipped.
                        If Be.mPath Is Nothing Then Continue For
                        If MyIntersection.IsInclus(R, Be.mPath) Then A.Add(NavCells(i).Row)
                    Next i
                Case Fonctions.TypeIntersection.Intersection
                    For i = 0 To NavCells.Count - 1
                        Be = NavCells.Item(i)
                        If Be.mPath Is Nothing Then Continue For
                        If MyIntersection.IsIntersect(R, Be.mPath) Then A.Add(NavCells(i).Row)
                    Next i
            End Select

            Return A
        End Function
        ''' <summary>
        ''' Union of every item's path; each path is disposed after use.
        ''' </summary>
        Public Function GetRegion() As Region
            'Retourne une region construite à partir de l'union de tous les polygones de la couche
            Dim a As New Region
            Dim R As MyReseau
            Dim pp As GraphicsPath

            a.MakeEmpty()
            For Each R In List
                pp = R.GetPath
                a.Union(pp)
                pp.Dispose()
            Next
            Return a
        End Function

#End Region
#Region "Accès au données par indexation spatiale"
        ''' <summary>
        ''' Builds the Ford-Fulkerson structure for this layer and turns its vertices into points.
        ''' </summary>
        Public Function CreerPointsFromReseau() As MyVilles
            Dim Ford As MyFordFulkerson = New MyFordFulkerson(Me)
            Return CreerPointsFromReseau(Ford)
        End Function
        ''' <summary>
        ''' Creates one point per real vertex, with its successors and coordinates. Duplicate
        ''' vertices abort with a message and Nothing.
        ''' </summary>
        Public Function CreerPointsFromReseau(ByVal Ford As MyFordFulkerson) As MyVilles
            Dim R As MyVilles
            Dim ent As DictionaryEntry
            Dim x As MyFordFulkerson.MySommet
            Dim V As MyVille

            R = New MyVilles
            R.SetParentCarte(oC)
            If Ford.mSommets.HasErreurDoublons Then
                MsgBox("Le réseau possède des sommets en doublons, il est conseillé de corriger les données (destination, origine) ou bien les coordonnées des points afin d'obtenir des résultats corrects.", MsgBoxStyle.Information, "Création de points")
                Return Nothing
            End If
            Dim It As IDictionaryEnumerator = Ford.mSommets.GetEnumerator
            While It.MoveNext
                ent = It.Current
                x = ent.Value
                If Not x.IsFictif Then
                    V = New MyVille
                    V.ID = x.Noeud
                    'Utilisation de la methode GetSuccesseursCapables() de MyNoeuds
                    V.Successeurs = Ford.mSommets.GetSuccesseursCapables(x.Noeud)
                    V.Coord = New MyTriPoint(x.Coordonnees)
                    R.Add(V)
                End If
            End While
            Return R
        End Function
        ''' <summary>
        ''' Numbers line endpoints as nodes by first appearance and writes them to the table. A line
        ''' A→B gets "1" and "2"; a following B→C gets "2" and "3". Only the first part of each line
        ''' is used, and lines with fewer than two points keep their old nodes.
        ''' </summary>
        Public Sub CreerNoeuds()
            Dim IsOpen, OpenObj As Boolean
            Dim A As MyTriPointArray, Re As MyReseau, Pos As Integer
            Dim Pt1, Pt2 As MyTriPoint

            IsOpen = IsOpenPTS
            If Not IsOpen Then OpenPTS()
            A = New MyTriPointArray
            For Pos = 0 To Count - 1
                Re = Item(Pos)
                OpenObj = Re.IsOpenPTS
                If Not OpenObj Then Re.OpenPTS()
                If Re.mPts.Count <> 0 Then
                    If Re.mPts(0).mOp.Length > 1 Then
                        Pt1 = Re.mPts(0).mOp(0)
                        Pt2 = Re.mPts(0).mOp(Re.mPts(0).mOp.Length - 1)
                        If A.Contains(Pt1) Then
                            Re.mNoeudOri = (A.IndexOf(Pt1) + 1).ToString
                        Else
                            A.Add(Pt1)
                            Re.mNoeudOri = A.Count.ToString
                        End If
                        If A.Contains(Pt2) Then
                            Re.mNoeudDest = (A.IndexOf(Pt2) + 1).ToString
                        Else
                            A.Add(Pt2)
                            Re.mNoeudDest = A.Count.ToString
                        End If
                    End If
                End If
                If Not OpenObj Then Re.ClosePTS()
            Next Pos
            If Not IsOpen Then ClosePTS()
            ExporterNoeudsDansTableSelrazo()
        End Sub
        ''' <summary>
        ''' Rewrites the table with two extra text columns for origin and destination, sized to the
        ''' longest node label (at least 1), and points the node indexes at them.
        ''' </summary>
        Public Sub ExporterNoeudsDansTableSelrazo()
            If TaSELRAZO Is Nothing Then Exit Sub
            Dim i As Integer
            Dim nTmig As MyTable
            Dim v As String(), r As MyReseau
            nTmig = New MyTable
            nTmig.NouveauFichier = GetFreeFile("TEMP", "TempNoeuds", "selrazo")
            Dim sta As Integer = 1
            Dim stb As Integer = 1
            For i = 0 To Count - 1
                r = Item(i)
                If sta < r.mNoeudOri.Length Then
                    sta = r.mNoeudOri.Length
                End If
                If stb < r.mNoeudDest.Length Then
                    stb = r.mNoeudDest.Length
                End If
            Next
            Dim Vars As SELRAZO.Parseur.MyVariables
            Vars = TaSELRAZO.VariablesAttributs
            Vars.Add(Vars.GetFreeName("ORIGINE"), SELRAZO.Parseur.MyVariable.TypeDeVariable.C, "", "Noeud d'origine du réseau", sta)
            Vars.Add(Vars.GetFreeName("DESTINATION"), SELRAZO.Parseur.MyVariable.TypeDeVariable.C, "", "Noeud de destination du réseau", stb)
            mNoeudOriIndex = Vars.Count - 2
            mNoeudDestIndex = Vars.Count - 1
            nTmig.InitTab(Vars)

            For i = 0 To Count - 1
                r = Item(i)
                ' Rows are written in list order and each item's file position is renumbered to i
                ' + 1.
                v = TaSELRAZO.RecupLigneTexte(r.IndexPostionDansFichier)
                r.IndexPostionDansFichier = i + 1
                ' Adds two slots: a row of 4 cells becomes 6, with cells 4 and 5 holding the
                ' nodes.
                ReDim Preserve v(v.Length + 1)
                v(v.Length - 2) = r.mNoeudOri
                v(v.Length - 1) = r.mNoeudDest
                Vars.SetValues(v)
                nTmig.RempliTab(Vars, True)
            Next i
            nTmig.RempliFin()
            TaSELRAZO.CloseTable()
            nTmig.CloseTable()
            System.IO.File.Copy(nTmig.Fichier, TaSELRAZO.Fichier, True)
            System.IO.File.Delete(nTmig.Fichier)
        End Sub
        ''' <summary>
        ''' Distinct points of all items as clones, opening and closing points as needed.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim Ar As New MyTriPointArray
            Dim IsOpen, IsOpenReseau As Boolean
            Dim Rs As MyReseau
            Dim j As Integer, i As Integer
            Dim mt As SELRAZO.Carte.Base.MyPoint
            IsOpen = IsOpenPTS
            If Not IsOpen Then OpenPTS()
            For Each Rs In Me
                IsOpenReseau = Rs.IsOpenPTS
                If Not IsOpenReseau Then Rs.OpenPTS()
                For j = 0 To Rs.mPts.Count - 1
                    mt = Rs.mPts(j)
                    For i = 0 To mt.mOp.Length - 1
                        If Not Ar.Contains(mt.mOp(i)) Then Ar.Add(mt.mOp(i).Clone)
                    Next
                Next
                If Not IsOpenReseau Then Rs.ClosePTS()
            Next
            If Not IsOpen Then ClosePTS()
            Return Ar
        End Function
#End Region
#Region "Tri MSH"
        ''' <summary>
        ''' Writes a new table to Path with one row per item in list order and renumbers file
        ''' positions. Returns False when the table file is missing.
        ''' </summary>
        Friend Function RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
            If Not TaSELRAZO Is Nothing Then
                If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then Return False
                Dim Fn As String
                Fn = GetFreeFile("TEMP", "_TempPolygones", "selrazo")
                Dim Ts As New MyTable
                Ts.NouveauFichier = Fn
                Dim Vs As SELRAZO.Parseur.MyVariables = TaSELRAZO.VariablesAttributs
                ' The identifier column is widened to the longest item ID: length 5 with an ID of
                ' 7 characters becomes 7.
                If mIDIndex > -1 Then
                    Dim t As Integer = Vs.Item(CInt(mIDIndex)).Longueur
                    For i As Integer = 0 To Count - 1
                        Dim x As MyReseau = Item(i)
                        If x.ID.Length > t Then t = x.ID.Length
                    Next
                    Vs.Item(CInt(mIDIndex)).Longueur = t
                End If
                Ts.InitTab(Vs)
                For i As Integer = 0 To Count - 1
                    Dim b As MyReseau = Item(i), x As String()
                    ' Drawn items have no row yet, so row 1 serves as a template with the ID
                    ' replaced; the drawn flag is then cleared.
                    If b.IsDessine Then
                        x = TaSELRAZO.RecupLigneTexte(1)
                        If mIDIndex > -1 Then x(CInt(mIDIndex)) = b.ID
                        b.IsDessine = False
                    ElseIf b.IndexPostionDansFichier <= TaSELRAZO.N And b.IndexPostionDansFichier > 0 Then
                        x = TaSELRAZO.RecupLigneTexte(b.IndexPostionDansFichier)
                    Else
                        x = TaSELRAZO.RecupLigneTexte(1)
                    End If
                    b.IndexPostionDansFichier = i + 1
                    If mIDIndex > -1 Then x(CInt(mIDIndex)) = b.ID
                    Vs.SetValues(x)
                    Ts.RempliTab(Vs, True)
                Next
                Ts.RempliFin()
                TaSELRAZO.CloseTable()
                System.IO.File.Copy(Fn, Path, True)
                System.IO.File.Delete(Fn)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Sets the drawn flag on every item.
        ''' </summary>
        Friend Function SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            Dim i As Integer
            For i = 0 To Count - 1
                Item(i).IsDessine = IsDraw
            Next
        End Function
        ''' <summary>
        ''' True when at least one item is marked as drawn.
        ''' </summary>
        Friend Function IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            Dim i As Integer
            For i = 0 To Count - 1
                If Item(i).IsDessine Then Return True
            Next
        End Function
        ''' <summary>
        ''' True when every item is marked as drawn, also for an empty layer.
        ''' </summary>
        Friend Function IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            Dim i As Integer
            For i = 0 To Count - 1
                If Not Item(i).IsDessine Then Return False
            Next
            Return True
        End Function
        ''' <summary>
        ''' Records the current table path and derives the library fields from it.
        ''' </summary>
        Friend Sub SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            If Not TaSELRAZO Is Nothing Then
                PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
        End Sub
        ''' <summary>
        ''' Derives three values from PathTaSELRAZO, such as "a\reseau.selrazo": the library
        ''' registered for the folder, the file name without extension, and the .msh path in the
        ''' same folder. It first offers to register the folder as a library; without one these
        ''' fields stay unchanged. The path must contain "\".
        ''' </summary>
        Friend Sub SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            If PathTaSELRAZO = Nothing Then Exit Sub
            'Librairie
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                If MsgBox(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & " n'est pas déclaré en tant que librairie." & vbCrLf & _
                          "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & vbCrLf & _
                          "avec le même nom de librairie, mais pas obligatoirement le même chemin." & vbCrLf & _
                          "Voulez-vous créer la librairie associée au chemin " & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "?", MsgBoxStyle.YesNo, "Librairie") = MsgBoxResult.Yes Then
                    Dim FL As New SELRAZO.Carte.Formes.Configuration.Library(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                    FL.ShowDialog()
                End If
            End If

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                'Lib
                LibTaSELRAZO = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                'Nom
                NomFicTaSELRAZO = PathTaSELRAZO.Substring(PathTaSELRAZO.LastIndexOf("\") + 1)
                NomFicTaSELRAZO = NomFicTaSELRAZO.Substring(0, NomFicTaSELRAZO.LastIndexOf("."))
                'Fichiersource
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "\" & NomFicTaSELRAZO & ".msh"
            End If
        End Sub
        ''' <summary>
        ''' Finds and opens the table: first the saved full path, then the library name with the
        ''' bare file name. Each failure shows a message and returns False. On success Vars is
        ''' rebuilt and the .msh file must exist.
        ''' </summary>
        Friend Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH
            If System.IO.File.Exists(PathTaSELRAZO) Then
                'Tentative 1 : On vérifie que le fichier selrazo sauvegardé existe 
                TaSELRAZO = New MyTable
                TaSELRAZO.Fichier = PathTaSELRAZO
            Else
                'Tentative 2 : On regarde si la librairie est déclarée 
                If LibTaSELRAZO = Nothing Then
                    'T2 Echec, pas de librairie
                    'T3 Non enregistré et sauvegardé 
                    If PathTaSELRAZO = Nothing Then
                        MsgBox("Le groupe de réseaux " + GR + " n'est pas enregistré pour le moment." + vbCrLf + "Pensez à le sauvegarder dans un fichier .msh." + vbCrLf + vbCrLf + "Cela ne perturbe pas l'ouverture de la carte.", MsgBoxStyle.Information, "Information")
                        Return False
                    Else
                        MsgBox("Le fichier " + PathTaSELRAZO + " est introuvable." + vbCrLf + "Si vous disposez des réseaux, créez l'arborescence, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez." + vbCrLf + vbCrLf + "La carte est ouverte sans les réseaux.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                Else
                    'T2 Succes, librairie
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTaSELRAZO) Then
                        'T4a Succes, nom librairie
                        Dim PathLib As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(LibTaSELRAZO)
                        If System.IO.File.Exists(PathLib & "\" & NomFicTaSELRAZO & ".selrazo") Then
                            'T5a Succes nom lib
                            PathTaSELRAZO = PathLib & "\" & NomFicTaSELRAZO & ".selrazo"
                            TaSELRAZO = New MyTable
                            TaSELRAZO.Fichier = PathTaSELRAZO
                        Else
                            'T5a Echec
                            MsgBox("Les réseaux " & NomFicTaSELRAZO & " n'existe pas dans la librairie " & LibTaSELRAZO & "." & vbCrLf & "Si vous disposez des réseaux " & NomFicTaSELRAZO & "," & vbCrLf & " placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                            Return False
                        End If
                    Else
                        'T4b Echec, nom librairie
                        MsgBox("La librairie " & LibTaSELRAZO & " n'existe pas." & vbCrLf & "Si vous disposez des réseaux " & NomFicTaSELRAZO & "," & vbCrLf & " créez-la, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                End If
            End If
            'Set des variables
            Dim Vs As MyVariables
            ' The table's variables replace Vars, and the old settings are laid over them by name.
            Vs = Vars.Clone
            Vars = New MyVariables
            Vars.AddImport(TaSELRAZO.VariablesAttributs())
            Vars.SetProprietes(Vs)
            Vs.Dispose()
            'Cas carte ancien modele
            If mIDIndex >= Vars.Count Then mIDIndex = -1
            'Création des polygones à partir du fichierMSH
            'Test MSH
            If Not System.IO.File.Exists(FichierSourceMSH) Then
                ' When the recorded .msh is missing, the one next to the table is tried:
                ' "d\reseau.selrazo" gives "d\reseau.msh".
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf(".")) & ".msh"
            End If
            If Not System.IO.File.Exists(FichierSourceMSH) Then
                MsgBox("La fichier " + FichierSourceMSH + " n'existe pas." + vbCrLf + "Si vous disposez du fond de carte, placez le dans la librairie " + vbCrLf + "et réessayez.", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Asks for a .msh file and saves the layer. How the table is written depends on whether
        ''' items were drawn and whether a table file exists, then the table and geometry are
        ''' reopened from the new files and the layer is repainted.
        ''' </summary>
        Friend Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheMSH.SaveAs
            Dim Si As New SaveFile
            Si.NomFichier = NomGR
            Si.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            Si.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            Si.IsValideNameCouche = True
            If Si.ShowDialog = DialogResult.OK Then
                Dim path As String = Si.FileName.Substring(0, Si.FileName.LastIndexOf("."))
                Dim M As New MyMIGtoMSH
                Try
                    If IsDessine() Then
                        ' When every item is drawn, positions are renumbered 1..Count before
                        ' saving.
                        If IsAllDessine() Then
                            For i As Integer = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Not TaSELRAZO Is Nothing Then
                                If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                    For i As Integer = 0 To Count - 1
                                        Item(i).IndexPostionDansFichier = i + 1
                                    Next
                                    M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                                Else
                                    ' With some items drawn and a table file, the table is
                                    ' rewritten for the new order; if that fails the old table is
                                    ' copied unchanged.
                                    If Not RecreerTableSELRAZO(path & ".selrazo") Then
                                        System.IO.File.Copy(TaSELRAZO.Fichier, path & ".selrazo", True)
                                    End If
                                    M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                                End If
                            Else
                                For i As Integer = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            End If
                        End If
                    Else
                        If Not TaSELRAZO Is Nothing Then
                            If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                For i As Integer = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                ' Nothing drawn: the table is copied only when the target differs,
                                ' compared without case.
                                If Not TaSELRAZO.Fichier.ToLower = path.ToLower & ".selrazo" Then System.IO.File.Copy(TaSELRAZO.Fichier, path & ".selrazo", True)
                                M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            For i As Integer = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            M.Save(path, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                    If System.IO.File.Exists(path & ".selrazo") Then
                        SetDessine(False)
                        PathTaSELRAZO = path & ".selrazo"
                        TaSELRAZO = New MyTable
                        TaSELRAZO.Fichier = path & ".selrazo"
                        If IsReInitialise Then
                            ParentCarte.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Reseau.ToString
                            ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.mP.DataBind(False)
                        End If
                    End If
                    ' Points are closed on the old file and reopened on the new one before
                    ' repainting.
                    If System.IO.File.Exists(Si.FileName) Then
                        ClosePTS()
                        ClosePTSItems()
                        FichierSourceMSH = Si.FileName
                        SetDessine(False)
                        OpenPTS()
                        OpenPTSItems()
                        RedrawReseaux()
                        RedrawEtiquettes()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Saves without a dialog using the same choices as SaveAs, then reopens the table and
        ''' rebuilds the spatial index. Path must contain a "." because the extension is cut at its
        ''' last one.
        ''' </summary>
        Friend Sub SauverMSH(ByVal Path As String) Implements IAttributable.SauverMSH
            If oC Is Nothing Then Exit Sub
            Dim path2 As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim M As New MyMIGtoMSH
            Try
                If IsDessine() Then
                    If IsAllDessine() Then
                        For i As Integer = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Not TaSELRAZO Is Nothing Then
                            If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                                For i As Integer = 0 To Count - 1
                                    Item(i).IndexPostionDansFichier = i + 1
                                Next
                                M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Not RecreerTableSELRAZO(path2 & ".selrazo") Then
                                    System.IO.File.Copy(TaSELRAZO.Fichier, path2 & ".selrazo", True)
                                End If
                                M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            For i As Integer = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If Not TaSELRAZO Is Nothing Then
                        If Not System.IO.File.Exists(TaSELRAZO.Fichier) Then
                            For i As Integer = 0 To Count - 1
                                Item(i).IndexPostionDansFichier = i + 1
                            Next
                            M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Not TaSELRAZO.Fichier.ToLower = path2.ToLower & ".selrazo" Then System.IO.File.Copy(TaSELRAZO.Fichier, path2 & ".selrazo", True)
                            M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        For i As Integer = 0 To Count - 1
                            Item(i).IndexPostionDansFichier = i + 1
                        Next
                        M.Save(path2, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                If System.IO.File.Exists(path2 & ".selrazo") Then
                    SetDessine(False)
                    ' The geometry path switches to the new .msh only when the current one is
                    ' missing.
                    If Not System.IO.File.Exists(FichierSourceMSH) Then
                        If System.IO.File.Exists(path2 & ".msh") Then
                            FichierSourceMSH = path2 & ".msh"
                        End If
                    End If
                    PathTaSELRAZO = path2 & ".selrazo"
                    TaSELRAZO = New MyTable
                    TaSELRAZO.Fichier = path2 & ".selrazo"
                    TaSELRAZO.CloseTable()
                    ReBuildSpatialIndex()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
            End Try
        End Sub
        'Sauvegarde ID et VAL dernier
        Public Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As ArrayList) Implements IAttributable.SauverMSHSelection
            'Exporte un fichier MSH à partir d'une liste d'identifiants d'objets
            'ex 1019,2015, 3000 pour les références de la table selrazo
            Dim Ins As MyReseaux
            ' Exports the items at the selected 1-based table rows to Pref.msh and Pref.selrazo
            ' through a new temporary layer. Items are added by reference and their layer
            ' back-reference is moved to the new layer.
            Dim i As Integer
            Dim t As String()
            Dim b As MyReseau
            If ArrayIndexSelection.Count = 0 Then Exit Sub
            If TableSELRAZO Is Nothing Then Exit Sub
            Ins = New MyReseaux
            Ins.oC = oC

            Ins.TableSELRAZO = New MyTable
            Ins.TableSELRAZO.Fichier = Pref & ".selrazo"

            Dim Vs As SELRAZO.Parseur.MyVariables
            Vs = TableSELRAZO.VariablesAttributs
            Ins.TableSELRAZO.InitTab(Vs)

            Ins.FichierSourceMSH = FichierSourceMSH
            Ins.mProjection = Me.mProjection

            For i = 1 To TableSELRAZO.N
                If ArrayIndexSelection.Contains(i) Then
                    ' Rows beyond the item count are skipped.
                    If i <= Count Then
                        b = ItemByPositionDansFichier(i)
                        If Not b Is Nothing Then
                            b.oRs = Ins
                            Ins.Add(b)
                            ' The first exported item's border becomes the new layer's border.
                            If Ins.Count = 1 Then Ins.Trait.GetProprietesFromBord(b.Trait)
                            t = TableSELRAZO.RecupLigneTexte(i)
                            Vs.SetValues(t)
                            Ins.TableSELRAZO.RempliTab(Vs, True)
                        End If
                    End If
                End If
            Next i
            Ins.TableSELRAZO.RempliFin()
            Ins.TableSELRAZO.CloseTable()
            TableSELRAZO.CloseTable()
            Ins.SauverMSH(Pref & ".msh")
        End Sub
        ''' <summary>
        ''' Sorts the geometry by chosen variables into a new file pair; needs a table and an
        ''' identifier, and stops when no prefix is given.
        ''' </summary>
        Public Sub TriMSH() Implements ICoucheMSH.TriMSH
            Dim ByVars As String
            Dim Pref As String
            Dim Vq As SELRAZO.Carte.Formes.Variables.MMTChoixByVars
            If oC Is Nothing Then Exit Sub
            If TaSELRAZO Is Nothing Then
                MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbCrLf & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If
            If IDIndex = -1 Then
                MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbCrLf & "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If

            Vq = New SELRAZO.Carte.Formes.Variables.MMTChoixByVars(TaSELRAZO.VariablesAttributs)
            If Vq.ShowDialog = DialogResult.OK Then
                ByVars = Vq.ByVars
                Pref = oC.mP.SaveDialog_Prefixe(TaSELRAZO)
                If Pref = Nothing Then
                    MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Tri de fond de carte")
                    Exit Sub
                End If
                'Tenter de trier
                TriMSH(Pref, ByVars, TaSELRAZO, IDIndex)
            End If
        End Sub
#End Region
#Region "Critère de dessin"
        ''' <summary>
        ''' Repaints every part of the layer; with no items its layers are removed. The shared
        ''' network legend is redrawn only when there are items and the map wants it.
        ''' </summary>
        Friend Sub Redraw() Implements IAttributable.Redraw
            If oC Is Nothing Then Exit Sub
            oC.mReseaux.SetParentCarte(oC)
            Dim HasItems As Boolean = False
            If Count > 0 Then
                HasItems = True
                RedrawReseaux()
                RedrawLegende()
                RedrawDiagrammes()
                RedrawLegendeDiagrammes()
                RedrawEtiquettes()
                RedrawRapports()
            Else
                RemoveCalques()
            End If
            If HasItems And oC.mReseaux.IsLegend Then
                oC.mReseaux.RedrawLegende()
            Else
                oC.ListeBMP.Remove(("LEGENDE DES RESEAUX").ToUpper)
                oC.mDockManager.Remove(("LEGENDE DES RESEAUX").ToUpper)
            End If
        End Sub 'Update
#Region "Redraw Calques"
        ''' <summary>
        ''' Paints the lines into map tiles. Tiles outside the inset rectangle are saved empty; the
        ''' others get a transparent bitmap in map coordinates with the items found for that tile.
        ''' </summary>
        Friend Sub RedrawReseaux()
            If oC Is Nothing Then Exit Sub
            oC.mReseaux.SetParentCarte(oC)
            Dim R As Region
            If oC.mReseaux.IsDrawOnlyIntersect Then R = oC.GetRegion()
            Dim NomCouche As String = Me.NomCouche.ToUpper
            Dim NomCalque As String = ("RESEAUX").ToUpper + " " + NomCouche
            If Count > 0 Then
                oC.onProgressInfoText("Dessin du réseau :" & NomCouche)
                If Not oC.ListeBMP.Contains(NomCalque) Then
                    oC.ListeBMP.Add(NomCalque, New MyBMPCalque(True, Me))
                End If

                Dim qItems As New ArrayList, qi As MyReseau = Nothing
                Dim br, BoundsImageRelle As MyRectangleF, Ni, N, bs As Integer, BoundsImage As Rectangle
                Dim IsOut As Boolean, NavCells As List(Of IQuadObject)
                Dim RelSc As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                Dim BoundsVisibleAreaRelle As MyRectangleF = oC.GetReelBoundsFromPTPBox(RelSc.ToRectangleF)

                OpenPTS()
                ' With an index, only items in the visible area have their points opened; without
                ' one, every item is opened and its bounds are stored for the per-tile test.
                If Not mTreeQuad Is Nothing Then
                    NavCells = mTreeQuad.Query(BoundsVisibleAreaRelle)
                    For Ni = 0 To NavCells.Count - 1
                        qi = NavCells(Ni)
                        If Not qi.IsOpenPTS Then qi.OpenPTS()
                        br = qi.mPts.GetBounds()
                    Next
                Else
                    OpenPTSItems()

                    NavCells = New List(Of IQuadObject)
                    For Ni = 0 To Count - 1
                        qi = Item(Ni)
                        If Not qi.IsOpenPTS Then qi.OpenPTS()
                        br = qi.mPts.GetBounds()
                        qItems.Add(br)
                        NavCells.Add(qi)
                    Next
                End If
                N = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For Ni = 1 To N
                    oC.onPerformStep()
                    BoundsImage = MyBMPCalques.GetBoundsImage(Ni, oC.mWidth, oC.mHeight)
                    BoundsImageRelle = oC.GetReelBoundsFromPTPBox(BoundsImage)
                    IsOut = False
                    If Not oC.RectangleEncart Is Nothing Then
                        If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            'Creer une vignette vide
                            oC.SaveCalque(Nothing, NomCalque, Ni - 1)
                            IsOut = True
                        End If
                    End If
                    If Not IsOut Then
                        Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                        oC.onProgressInfoText("Dessin du réseau :" & NomCouche & " " & Ni.ToString)
                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' The export flag is set only while the tile is painted.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(BMP)
                        Dim MT As Matrix = oC.GetTransformMatrix()
                        MT.Translate(-BoundsImage.X, -BoundsImage.Y, MatrixOrder.Append)
                        Dim Rapp As Single = oC.GetTransformRapportTrait
                        g.Transform = MT
                        g.Clear(Color.Transparent)

                        ' Outside the zoom range the tile is saved blank.
                        If Me.IsDrawableZoom Then
                            If Not mTreeQuad Is Nothing Then
                                Dim ListVis As List(Of IQuadObject) = mTreeQuad.Query(BoundsImageRelle)
                                For bs = 0 To ListVis.Count - 1
                                    Dim qri As MyReseau = ListVis(bs)
                                    Dim IndexNav As Integer = NavCells.IndexOf(ListVis(bs))
                                    qri.Draw(g, qri.mPts)
                                    If Me.IsSommet Then
                                        qri.DrawSommets(g, BoundsImageRelle)
                                    End If
                                    If Me.IsModeFenetreFordFulkerson Then
                                        qri.DrawFlotsFordFulkerson(g, BoundsImageRelle)
                                    End If
                                Next
                            Else
                                For bs = 0 To NavCells.Count - 1
                                    qi = NavCells.Item(bs)
                                    If BoundsImage.IntersectsWith(CType(qItems.Item(bs), MyRectangleF).ToRectangle) Then
                                        qi.Draw(g, qi.mPts)
                                        If Me.IsSommet Then
                                            qi.DrawSommets(g, BoundsImageRelle)
                                        End If
                                        If Me.IsModeFenetreFordFulkerson Then
                                            qi.DrawFlotsFordFulkerson(g, BoundsImageRelle)
                                        End If
                                    End If
                                Next

                            End If

                        End If


                        g.Dispose()
                        CONFIG.CARTE.ModeExport = False
                        oC.SaveCalque(BMP, NomCalque, Ni - 1)
                        BMP.Dispose()
                    End If
                Next
            Else
                RemoveCalques()
            End If
            oC.mReseaux.RedrawLegende()
            If Not R Is Nothing Then R.Dispose()
        End Sub
        ''' <summary>
        ''' Paints diagrams into tiles when the layer has some; otherwise their layer and both
        ''' legends are removed.
        ''' </summary>
        Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            If oC Is Nothing Then Exit Sub
            oC.mReseaux.SetParentCarte(oC)
            Dim R As Region
            If oC.mReseaux.IsDrawOnlyIntersect Then R = oC.GetRegion()

            Dim NomCalque, NomCouche As String
            Dim RelSc As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
            Dim BoundsVisibleAreaRelle As MyRectangleF = oC.GetReelBoundsFromPTPBox(RelSc.ToRectangleF)
            OpenPTS()
            'Affichage des diagrammes pour chaque image 
            Dim NavCells As List(Of IQuadObject)
            Dim R_Tmp As MyReseau, Pas As Integer

            If Not mTreeQuad Is Nothing Then
                NavCells = mTreeQuad.Query(BoundsVisibleAreaRelle)
            Else
                OpenPTSItems()
                NavCells = New List(Of IQuadObject)
                For Pas = 0 To Count - 1
                    R_Tmp = Item(Pas)
                    NavCells.Add(R_Tmp)
                Next
            End If

            'Dessin de la légende
            NomCouche = Me.NomCouche.ToUpper

            If Count > 0 Then
                NomCalque = ("DIAGRAMMES DU RESEAUX ") + NomCouche
                If Me.mGraphs.HasGraphs Then
                    If Not oC.ListeBMP.Contains(NomCalque) Then
                        oC.ListeBMP.Add(NomCalque, New MyBMPCalque(True, Me.mGraphs))
                    End If
                    oC.onProgressInfoText("Dessin des diagrammes du groupe de réseaux: " & NomCouche)
                    Dim N As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight), i As Integer
                    For i = 1 To N
                        oC.onPerformStep()
                        Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        Dim IsOut As Boolean = False
                        If Not oC.RectangleEncart Is Nothing Then
                            If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                'Creer une image vide
                                oC.SaveCalque(Nothing, NomCalque, i - 1)
                                IsOut = True
                            End If
                        End If
                        If Not IsOut Then
                            Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                            oC.onProgressInfoText("Dessin des diagrammes du groupe de réseaux: " & NomCouche & " " & i.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(BMP)
                            Dim MT As Matrix = oC.GetTransformMatrix()
                            MT.Translate(-BoundsImage.X, -BoundsImage.Y, MatrixOrder.Append)
                            g.Transform = MT
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            g.Clear(Color.Transparent)

                            'MODIFICATION POUR LES ZONES AVEC DES DIAGRAMMES
                            If oC.mReseaux.IsDrawOnlyIntersect Then
                                R.Intersect(oC.mBackGround.GetRoundedReelRect)
                                g.SetClip(R, CombineMode.Intersect)
                            Else
                                g.SetClip(oC.mBackGround.GetRoundedReelRect)
                            End If

                            If IsDrawableZoom() Then
                                mGraphs.DrawReseaux(g, NavCells)
                            End If
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            g.Dispose()
                            oC.SaveCalque(BMP, NomCalque, i - 1)
                            BMP.Dispose()
                        End If
                    Next
                Else
                    oC.ListeBMP.Remove(NomCalque)
                    oC.mDockManager.Remove(Me.mGraphs.mLegend.Calque)
                    oC.mDockManager.Remove(Me.mGraphs.mGraphLegend.Calque)
                End If
            Else
                RemoveCalques()
            End If
            If Not R Is Nothing Then R.Dispose()
        End Sub
        ''' <summary>
        ''' True when some item shows label ID with non-empty text; labels without any text get no
        ''' bitmap layer.
        ''' </summary>
        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            Dim Re As MyReseau
            For Each Re In List
                If Re.mEtiquettes.CleExiste(ID) Then
                    If Re.mEtiquettes(ID).IsAffiche Then
                        If Not Re.mEtiquettes(ID).MacroTexte = "" Then
                            Return True
                        End If
                    End If
                End If
            Next
        End Function 'Update
        ''' <summary>
        ''' Repaints a single tile of one label. The sort order is stored before the label quadtree
        ''' is built, because GetQuadEtiquette reads it.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes
            Dim Et As MyEtiquette, Nom As String
            Dim TriArrayEt As List(Of Integer), QuadEt As MyQuadTripointIndex(Of IQuadObject)
            Dim BoundsImage As Rectangle, IsOut As Boolean
            Et = oC.mEtiquettes(ID)
            Nom = Et.ID
            oC.onPerformStep()
            BoundsImage = MyBMPCalques.GetBoundsImage(nImages, oC.mWidth, oC.mHeight)
            IsOut = False
            If Not oC.RectangleEncart Is Nothing Then
                If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    'Creer une vignette vide
                    oC.SaveCalque(Nothing, Nom, nImages - 1)
                    IsOut = True
                End If
            End If
            If Not IsOut Then
                'Calculer l'index triage
                TriArrayEt = GetTriArrayEtiquette(Et.ID)
                If Not LTE.ContainsKey(Et.ID) Then
                    LTE.Add(Et.ID, TriArrayEt)
                Else
                    LTE(Et.ID) = TriArrayEt
                End If
                QuadEt = GetQuadEtiquette(Et.ID)
                If Not LQE.ContainsKey(Et.ID) Then
                    LQE.Add(Et.ID, QuadEt)
                Else
                    LQE(Et.ID) = QuadEt
                End If
                Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID & " " & nImages.ToString)
                BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(BMP)
                g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                g.Clear(Color.Transparent)
                g.SetClip(oC.mBackGround.GetRoundedRectPath)
                Dim RelBoundsImage As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)

                DrawEtiquettes(g, Et.ID, RelBoundsImage.ToRectangleF)
                g.Dispose()
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                oC.SaveCalque(BMP, Nom, nImages - 1)
                BMP.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Repaints every tile of one label owned by this layer. Map-level labels are first
        ''' attached to this layer; labels with no text anywhere lose their bitmap layer.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
            If oC Is Nothing Then Exit Sub
            Dim Et As MyEtiquette, Ob As IEtiquettable, Nom As String
            Et = oC.mEtiquettes(ID)
            If TypeOf Et Is MyCarteEtiquette Then
                Et.ParentObjet = Me
            End If
            Ob = Et.ParentObjet
            If Ob Is Me Then
                Et.ParentObjet = Me
                Nom = Et.ID
                If HasMacroTexteItems(Et.ID) Then
                    oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID)
                    If Not oC.ListeBMP.Contains(Nom) Then
                        oC.ListeBMP.Add(Nom, New MyBMPCalque(True, Et))
                    End If
                    'Calculer l'index triage
                    Dim TriArrayEt As List(Of Integer), QuadEt As MyQuadTripointIndex(Of IQuadObject)
                    Dim Nbima As Integer, i As Integer
                    Dim BoundsImage As Rectangle, IsOut As Boolean

                    TriArrayEt = GetTriArrayEtiquette(Et.ID)
                    If Not LTE.ContainsKey(Et.ID) Then
                        LTE.Add(Et.ID, TriArrayEt)
                    Else
                        LTE(Et.ID) = TriArrayEt
                    End If
                    QuadEt = GetQuadEtiquette(Et.ID)
                    If Not LQE.ContainsKey(Et.ID) Then
                        LQE.Add(Et.ID, QuadEt)
                    Else
                        LQE(Et.ID) = QuadEt
                    End If

                    Nbima = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    For i = 1 To Nbima
                        oC.onPerformStep()
                        BoundsImage = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        IsOut = False
                        If Not oC.RectangleEncart Is Nothing Then
                            If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                'Creer une vignette vide
                                oC.SaveCalque(Nothing, Nom, i - 1)
                                IsOut = True
                            End If
                        End If
                        If Not IsOut Then
                            Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                            oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID & " " & i.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(BMP)
                            g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                            g.Clear(Color.Transparent)
                            g.SetClip(oC.mBackGround.GetRoundedRectPath)
                            Dim RelBoundsImage As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                            DrawEtiquettes(g, Et.ID, RelBoundsImage.ToRectangleF)
                            g.Dispose()
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            oC.SaveCalque(BMP, Nom, i - 1)
                            BMP.Dispose()
                        End If
                    Next
                Else
                    oC.ListeBMP.Remove(Nom)
                End If
            End If
        End Sub 'Update
        ''' <summary>
        ''' Repaints every label this layer owns, with the same steps as the single-label overload
        ''' plus optional clipping to the map region.
        ''' </summary>
        Friend Sub RedrawEtiquettes() Implements IEtiquettable.RedrawEtiquettes
            If oC Is Nothing Then Exit Sub
            oC.mReseaux.SetParentCarte(oC)
            Dim R As Region
            If oC.mReseaux.IsDrawOnlyIntersect Then R = oC.GetRegion()
            Dim NomCouche As String = Me.NomCouche.ToUpper
            Dim EntEt As DictionaryEntry
            Dim Et As MyEtiquette, Ob As IEtiquettable, Nom As String
            If Count > 0 Then
                Dim ItEt As IDictionaryEnumerator = oC.mEtiquettes.GetEnumerator()
                While ItEt.MoveNext
                    EntEt = ItEt.Current
                    Et = EntEt.Value
                    If TypeOf Et Is MyReseauxEtiquette Then
                        If Et.ParentObjet.NomCouche = Me.NomCouche Then Et.ParentObjet = Me
                    End If
                    Ob = Et.ParentObjet
                    If Ob Is Me Then
                        Nom = Et.ID
                        If HasMacroTexteItems(Et.ID) Then
                            oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID)

                            If Not oC.ListeBMP.Contains(Nom) Then
                                oC.ListeBMP.Add(Nom, New MyBMPCalque(True, Et))
                            End If
                            'Calculer l'index triage
                            Dim TriArrayEt As List(Of Integer), QuadEt As MyQuadTripointIndex(Of IQuadObject)
                            TriArrayEt = GetTriArrayEtiquette(Et.ID)
                            If Not LTE.ContainsKey(Et.ID) Then
                                LTE.Add(Et.ID, TriArrayEt)
                            Else
                                LTE(Et.ID) = TriArrayEt
                            End If
                            QuadEt = GetQuadEtiquette(Et.ID)
                            If Not LQE.ContainsKey(Et.ID) Then
                                LQE.Add(Et.ID, QuadEt)
                            Else
                                LQE(Et.ID) = QuadEt
                            End If
                            Dim Nbima As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)

                            For i As Integer = 1 To Nbima
                                oC.onPerformStep()
                                Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                                Dim IsOut As Boolean = False
                                If Not oC.RectangleEncart Is Nothing Then
                                    If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                        'Creer une vignette vide
                                        oC.SaveCalque(Nothing, Nom, i - 1)
                                        IsOut = True
                                    End If
                                End If
                                If Not IsOut Then
                                    Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                                    oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID & " " & i.ToString)
                                    BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                                    Dim g As Graphics = Graphics.FromImage(BMP)
                                    g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                                    g.Clear(Color.Transparent)

                                    g.SetClip(oC.mBackGround.GetRoundedRectPath)
                                    If oC.mReseaux.IsDrawOnlyIntersect Then
                                        R.Intersect(oC.mBackGround.GetRoundedRectPath)
                                        g.SetClip(R, CombineMode.Intersect)
                                    Else
                                        g.SetClip(oC.mBackGround.GetRoundedRectPath)
                                    End If

                                    Dim RelBoundsImage As MyRectangleF = oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                                    DrawEtiquettes(g, Et.ID, RelBoundsImage.ToRectangleF)
                                    g.Dispose()
                                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                                    g.Dispose()
                                    oC.SaveCalque(BMP, Nom, i - 1)
                                    BMP.Dispose()
                                End If

                            Next
                        Else
                            oC.ListeBMP.Remove(Nom)

                        End If
                    End If
                End While
            Else
                RemoveCalques()
            End If
            If Not R Is Nothing Then R.Dispose()
        End Sub
        'Affiche la legende
        Private Function GetCalqueLegendeObject() As Object
            'Retourne l'objet à mémoriser dans le dockmanager
            Return mInterval.mLegends
        End Function
        ''' <summary>
        ''' Legend painting is skipped outside the zoom range.
        ''' </summary>
        Private Sub DrawLegendeCallBack(ByVal g As Graphics)
            If IsDrawableZoom() Then mInterval.mLegends.Draw(g)
        End Sub
        ''' <summary>
        ''' The histogram is refreshed from the current classes before painting, and only when it is
        ''' shown.
        ''' </summary>
        Private Sub DrawLegendeHisto(ByVal g As Graphics)
            If IsDrawableZoom() Then
                If mInterval.mGraphLegend.IsAffiche Then
                    mInterval.mGraphLegend.SetGraph(mInterval)
                    mInterval.DrawGraph(g)
                End If
            End If
        End Sub
        Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheMSH.DrawLegende
            If IsDrawableZoom() Then
                mGraphs.DrawLegende(g)
            End If
        End Sub
        Public Sub DrawGraphLegende(ByVal g As Graphics) Implements ICoucheMSH.DrawGraphLegende
            If IsDrawableZoom() Then mGraphs.DrawGraphLegende(g)
        End Sub

        Private Function GetCalqueLegendeDiagrammeObject() As Object
            'Retourne l'objet à mémoriser dans le dockmanager
            Return mGraphs
        End Function

        ''' <summary>
        ''' Registers the class legend and histogram with the dock manager under names built from
        ''' the layer name. When both share an anchor other than floating only the legend is
        ''' redrawn; otherwise both are. Without classes both are removed.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            If oC Is Nothing Then Exit Sub
            Dim NomCouche As String = Me.NomCouche.ToUpper
            Dim NomCalque As String = ("ANALYSE DES RESEAUX ") & NomCouche
            Dim NomCalqueGraph As String = ("ANALYSE DES RESEAUX HISTO ") & NomCouche
            If Count > 0 Then
                If mInterval.Count > 0 Then
                    'Gestion des legendes d'information
                    If mInterval.mLegends.Calque = Nothing Then
                        oC.mDockManager.Remove(NomCalque)
                        oC.mDockManager.Remove(NomCalqueGraph)
                    End If
                    mInterval.mLegends.Calque = NomCalque
                    mInterval.mGraphLegend.Calque = NomCalqueGraph
                    oC.mDockManager.Add(mInterval.mLegends, AddressOf DrawLegendeCallBack, AddressOf GetCalqueLegendeObject)
                    oC.mDockManager.Add(mInterval.mGraphLegend, AddressOf DrawLegendeHisto, AddressOf GetCalqueLegendeObject)
                    If mInterval.mLegends.Ancre = mInterval.mGraphLegend.Ancre And mInterval.mLegends.Ancre <> AncreEnum.Flottant Then
                        'Sont dans la même couche et ne sont pas flottant
                        oC.mDockManager.Redraw(oC, mInterval.mLegends)
                    Else
                        oC.mDockManager.Redraw(oC, mInterval.mLegends)
                        oC.mDockManager.Redraw(oC, mInterval.mGraphLegend)
                    End If
                    Return
                End If
            Else
                RemoveCalques()
                'Suppression de la légende  
            End If
            oC.mDockManager.Remove(NomCalque)
            oC.mDockManager.Remove(NomCalqueGraph)
        End Sub 'Update
        'Tracer la légende des diagrammes et graphes
        Friend Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            ' Diagram counterpart of RedrawLegende. The legend size is recalculated before
            ' registering, and without diagrams the diagram bitmap layer and both legends are
            ' removed.
            If oC Is Nothing Then Exit Sub
            Dim NomCouche As String = Me.NomCouche.ToUpper
            Dim NomCalque As String = ("LEGENDES DU RESEAUX ") & NomCouche
            Dim NomCalqueGraph As String = ("LEGENDES DU RESEAUX GRAPH ") & NomCouche
            If Count > 0 Then
                If mGraphs.HasGraphs() Then
                    'Gestion des legendes d'information
                    If mGraphs.mLegend.Calque = Nothing Then
                        oC.mDockManager.Remove(NomCalque)
                        oC.mDockManager.Remove(NomCalqueGraph)
                    End If
                    mGraphs.mLegend.Calque = NomCalque
                    mGraphs.mGraphLegend.Calque = NomCalqueGraph

                    'Recalcule de la taille de la légende
                    mGraphs.ReinitialisationLegende()


                    oC.mDockManager.Add(mGraphs.mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    oC.mDockManager.Add(mGraphs.mGraphLegend, AddressOf DrawGraphLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    If mGraphs.mLegend.Ancre = mGraphs.mGraphLegend.Ancre And mGraphs.mLegend.Ancre <> AncreEnum.Flottant Then
                        'Sont dans la même couche et ne sont pas flottant
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                    Else
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                        oC.mDockManager.Redraw(oC, mGraphs.mGraphLegend)
                    End If
                    Return

                End If
            Else
                RemoveCalques()
            End If
            oC.ListeBMP.Remove(("DIAGRAMMES DU RESEAUX ") & NomCouche.ToUpper)
            oC.mDockManager.Remove(NomCalque)
            oC.mDockManager.Remove(NomCalqueGraph)
        End Sub
        'Trace le rapport des réseaux
        Friend Sub RedrawRapports() Implements IRapportable.RedrawRapports
            ' Paints the statistics report into tiles when it has entries; otherwise its layer is
            ' removed.
            If oC Is Nothing Then Exit Sub
            Dim NomCouche As String, NomCalque As String
            oC.mReseaux.SetParentCarte(oC)
            'Création du rapport
            mRapportStat.SetParentCarte(oC, Me)

            NomCouche = Me.NomCouche.ToUpper
            NomCalque = ("RAPPORT STAT DES RESEAUX").ToUpper + " " + NomCouche
            If mRapportStat.Count > 0 Then
                If Not oC.ListeBMP.Contains(NomCalque) Then
                    oC.ListeBMP.Add(NomCalque, New MyBMPCalque(False, Nothing))
                End If
                oC.onProgressInfoText("Dessin du rapport statistique des réseaux :" & NomCouche)
                Dim N As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight), i As Integer
                For i = 1 To N
                    oC.onPerformStep()
                    Dim BoundsImage As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                    Dim IsOut As Boolean = False
                    If Not oC.RectangleEncart Is Nothing Then
                        If Not BoundsImage.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            'Creer une image vide
                            oC.SaveCalque(Nothing, NomCalque, i - 1)
                            IsOut = True
                        End If
                    End If
                    If Not IsOut Then
                        Dim BMP As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                        oC.onProgressInfoText("Dessin du rapport statistique des réseaux :" & NomCouche & " " & i.ToString)
                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(BMP)
                        g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                        g.Clear(Color.Transparent)
                        'Dessin des zones de l'image
                        Dim R As MyRapportStatistique, NomObjet As String
                        For Each R In mRapportStat
                            NomObjet = R.ID.ToUpper
                            If IsDrawableZoom() Then R.Draw(g)

                        Next
                        g.Dispose()
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        oC.SaveCalque(BMP, NomCalque, i - 1)
                        BMP.Dispose()
                    End If
                Next i
            Else
                oC.ListeBMP.Remove(NomCalque)
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Paints every item directly onto g, opening and restoring points around each one;
        ''' ReelBounds limits vertex and flow drawing.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal ReelBounds As RectangleF) Implements ICoucheMSH.Draw
            If Me.IsDrawableZoom Then
                Dim ISo As Boolean = Me.IsOpenPTS
                If Not ISo Then Me.OpenPTS()
                Dim r As MyReseau, IsOR As Boolean
                Dim Rf As New MyRectangleF(ReelBounds.X, ReelBounds.Y, ReelBounds.Width, ReelBounds.Height)
                For Each r In List
                    IsOR = r.IsOpenPTS
                    If Not IsOR Then r.OpenPTS()
                    r.Draw(g, r.mPts)
                    If Me.IsSommet Then r.DrawSommets(g, Rf)
                    If Me.IsModeFenetreFordFulkerson Then
                        r.DrawFlotsFordFulkerson(g, Rf)
                    End If
                    If Not IsOR Then r.ClosePTS()
                Next
                If Not ISo Then Me.ClosePTS()
            End If
        End Sub
        Public Sub Draw(ByVal g As Graphics) Implements ICoucheMSH.Draw
            If Me.IsDrawableZoom Then
                Dim ISO As Boolean = Me.IsOpenPTS, IsOR As Boolean
                If Not ISO Then Me.OpenPTS()
                Dim r As MyReseau
                For Each r In List
                    IsOR = r.IsOpenPTS
                    If Not IsOR Then r.OpenPTS()
                    r.Draw(g)
                    If Me.IsSommet Then r.DrawSommets(g)
                    If Not IsOR Then r.ClosePTS()
                Next
                If Not ISO Then Me.ClosePTS()
            End If
        End Sub
        ''' <summary>
        ''' Clears the per-item flag for this label, then sets it and paints the label for each item
        ''' the label quadtree finds inside the clip bounds. LQE must already hold ID, as built by
        ''' the RedrawEtiquettes methods.
        ''' </summary>
        Public Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.DrawEtiquettes
            Dim Bs As MyReseau, IsOB As Boolean
            Dim ListObj As List(Of IQuadObject)
            Dim i As Integer
            For Each Bs In List
                Bs(ID) = False
            Next
            If Me.IsDrawableZoom Then
                IsOB = IsOpenPTS
                If Not IsOB Then OpenPTS()
                Dim ClipRect As RectangleF = g.ClipBounds
                ListObj = LQE(ID).Query(New MyRectangleF(ClipRect.X, ClipRect.Y, ClipRect.Width, ClipRect.Height))
                For i = 0 To ListObj.Count - 1
                    Bs = Item(ListObj(i).Row)
                    Dim IsOR As Boolean = Bs.IsOpenPTS
                    If Not IsOR Then Bs.OpenPTS()
                    Bs(ID) = True
                    Bs.DrawEtiquette(g, ID, RealScreenBounds)
                    If Not IsOR Then Bs.ClosePTS()
                Next
                If Not IsOB Then ClosePTS()
            End If
        End Sub
        ''' <summary>
        ''' Order in which items claim label space. With a sort variable, a generated script sorts a
        ''' temporary copy of the table by that variable, optionally descending, and the TRI column
        ''' values are read in the new order. Otherwise the order is 0 to Count - 1.
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
            Dim i As Integer
            Dim TriArrayEt As New List(Of Integer)
            Dim fn, gv, nv As String
            Dim tSelrazo As MyTable
            Dim Nc As Integer
            Dim Val() As String
            If oC.mEtiquettes.Item(ID).TriIndex > -1 Then
                If Not TableSELRAZO Is Nothing Then
                    If TableSELRAZO.mVariables.Count > oC.mEtiquettes.Item(ID).TriIndex Then
                        'Si Le tri selrazo existe
                        nv = GetFreeFile("TEMP", "_TriEtiquette", ".selrazo") : fn = TableSELRAZO.mVariables.Item(oC.mEtiquettes.Item(ID).TriIndex).Nom : gv = ""
                        gv &= "Tab " & Get_Librairie_Dot_Nom_FromFile(nv) & " ;" & vbCrLf
                        gv &= "  Ouvre " & Get_Librairie_Dot_Nom_FromFile(TableSELRAZO.Fichier) & " ;" & vbCrLf
                        gv &= "  Tri = _N_ - 1 ;" & vbCrLf
                        gv &= "  Keep " & fn & " Tri ;" & vbCrLf
                        gv &= "Fintab ;"
                        gv &= "Proc TRI ;" & vbCrLf
                        gv &= "  Table " & Get_Librairie_Dot_Nom_FromFile(nv) & " ;" & vbCrLf
                        gv &= "  By " & fn & " ;" & vbCrLf
                        If Not oC.mEtiquettes.Item(ID).IsTriAscendant Then gv &= "  Descendant ;" & vbCrLf
                        gv &= "Finproc ;"
                        SELRAZO.Utilities.Fonctions.EventRaiser.onCompile(gv, True, True)
                        If System.IO.File.Exists(nv) Then
                            tSelrazo = New MyTable
                            tSelrazo.Fichier = nv
                            Nc = tSelrazo.VariablesAttributs.IndiceVariable("TRI")
                            For i = 1 To tSelrazo.N
                                Val = tSelrazo.RecupLigneTexte(i)
                                TriArrayEt.Add(Integer.Parse(Val(Nc)))
                            Next
                            tSelrazo.CloseTable()
                            tSelrazo.EffaceFichier()
                            Return TriArrayEt
                        End If
                    End If
                End If
            End If
            For i = 0 To Count - 1
                TriArrayEt.Add(i)
            Next
            Return TriArrayEt
        End Function
        ''' <summary>
        ''' Builds the label quadtree in priority order. The small bitmap exists only to provide a
        ''' Graphics for measuring label regions, and empty regions are skipped.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            Dim Oi As Bitmap, GrO As Graphics, Rg As Region
            Dim Ro As MyReseau, EstChev As Boolean = oC.mEtiquettes(ID).IsChevauchement, BRelle As MyRectangleF, ListMatch As List(Of IQuadObject), BreCM As RectangleF
            Dim QuadRes As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Oi = New Bitmap(100, 100)
            GrO = Graphics.FromImage(Oi)
            Dim ListTriMax As List(Of Integer) = LTE.Item(ID)
            Dim Vaut As Boolean = IsOpenPTS
            If Not Vaut Then OpenPTS()
            For i As Integer = 0 To Count - 1
                Ro = Item(ListTriMax.Item(i))
                Dim OpenR As Boolean = Ro.IsOpenPTS
                If Not OpenR Then Ro.OpenPTS()
                Rg = Ro.GetRegionEtiquette(GrO, ID)
                If Not Rg.IsEmpty(GrO) Then
                    BreCM = Rg.GetBounds(GrO)
                    ' The row stored with each box is the 0-based file position. DrawEtiquettes,
                    ' IsOnEtiquette and GetEtiquette pass it straight to Item(Integer), so they
                    ' rely on list slot i holding the item at file position i + 1.
                    ' RecreerTableSELRAZO, ExporterNoeudsDansTableSelrazo and the save paths keep
                    ' this true by renumbering.
                    BRelle = New MyRectangleF(New MyTriPoint(BreCM.X, BreCM.Y), New MyTriPoint(BreCM.Right, BreCM.Bottom), Ro.IndexPostionDansFichier - 1)
                    ' When overlap is not allowed, a box is kept only if nothing already inserted
                    ' touches it, so items earlier in the order win: of two overlapping labels,
                    ' only the first is kept.
                    If Not EstChev Then
                        'Si on verifie le Chevauchement
                        ListMatch = QuadRes.Query(BRelle)
                        If ListMatch.Count = 0 Then QuadRes.Insert(BRelle)
                    Else
                        'Si on ne verifie pas le chevauchement
                        QuadRes.Insert(BRelle)
                    End If
                End If
                If Not OpenR Then Ro.ClosePTS()
            Next
            If Not Vaut Then ClosePTS()
            GrO.Dispose() : Oi.Dispose()
            Return QuadRes

        End Function

#End Region
#Region "Gestion de  la souris"

        ''' <summary>
        ''' Hit tests are only active inside the zoom range.
        ''' </summary>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            If Not IsDrawableZoom() Then Return False
            Return mGraphs.mLegend.IsOnObject(x, y)
        End Function
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            If Not IsDrawableZoom() Then Return False
            Return mGraphs.mGraphLegend.IsOnGraph(x, y)
        End Function
        ''' <summary>
        ''' Tests a 1-by-1 box around the mouse in every label quadtree, then confirms on the item's
        ''' label itself.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheMSH.IsOnEtiquette, IEtiquettable.IsOnEtiquette
            Dim EntEt As DictionaryEntry, ID As String
            If Not Me.IsDrawableZoom Then Exit Function
            Dim it As IDictionaryEnumerator = LQE.GetEnumerator
            While it.MoveNext
                EntEt = it.Current
                ID = EntEt.Key
                Dim NavCells As List(Of IQuadObject)
                NavCells = LQE.Item(ID).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                Dim qRe As MyReseau, i As Integer
                For i = 0 To NavCells.Count - 1
                    qRe = Item(NavCells(i).Row)
                    If qRe.IsOnEtiquette(ID, PositionSouris) Then Return True
                Next
            End While
        End Function
        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            Dim EntEt As DictionaryEntry, ID As String
            If Not Me.IsDrawableZoom Then Exit Function
            Dim it As IDictionaryEnumerator = LQE.GetEnumerator
            While it.MoveNext
                EntEt = it.Current
                ID = EntEt.Key
                Dim NavCells As List(Of IQuadObject)
                NavCells = LQE.Item(ID).Query(New MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                Dim qRe As MyReseau, i As Integer
                For i = 0 To NavCells.Count - 1
                    qRe = Item(NavCells(i).Row)
                    If qRe.IsOnEtiquette(ID, New Point(x, y)) Then Return True
                Next
            End While
        End Function
        ''' <summary>
        ''' Returns the first label under the mouse, in quadtree enumeration order, or Nothing.
        ''' </summary>
        Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheMSH.GetEtiquette, IEtiquettable.GetEtiquette
            Dim EntEt As DictionaryEntry, ID As String
            If Not Me.IsDrawableZoom Then Exit Function
            Dim it As IDictionaryEnumerator = LQE.GetEnumerator
            While it.MoveNext
                EntEt = it.Current
                ID = EntEt.Key
                Dim NavCells As List(Of IQuadObject)
                NavCells = LQE.Item(ID).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                Dim qRe As MyReseau, i As Integer
                For i = 0 To NavCells.Count - 1
                    qRe = Item(NavCells(i).Row)
                    If qRe.IsOnEtiquette(ID, PositionSouris) Then
                        Return qRe.GetEtiquette(ID, PositionSouris)
                    End If
                Next
            End While
            Return Nothing
        End Function
        ''' <summary>
        ''' Drawable when zoom × 100 lies strictly between the limits: a zoom of 1.5 gives 150,
        ''' inside the defaults 0 and 100000000. Without a map this is always True.
        ''' </summary>
        Private Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then Return True
            If oC.ZoomFactor * 100 < ZoomLimiteSup And oC.ZoomFactor * 100 > ZoomLimiteInf Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Returns a full copy of the layer when any item lies under the point, otherwise Nothing.
        ''' </summary>
        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As MyReseaux
            Dim n As MyReseaux, r As MyReseau
            If Me.IsDrawableZoom Then
                For Each r In List
                    If r.IsOnObject(x, y) Then
                        n = Clone()
                        Return n
                    End If
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Converts the point to real coordinates and reports whether any item's indexed bounds
        ''' touch a 2 by 2 box around it; the item shape itself is not tested.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem
            If Not Me.IsDrawableZoom Then Exit Function
            Dim Pt As MyTriPoint
            Dim NavCells As List(Of IQuadObject)
            Pt = oC.GetReelCoordonneesFromPTPBox(x, y)
            NavCells = mTreeQuad.Query(New MyRectangleF(Pt.X - 1, Pt.Y - 1, 2, 2))
            For i As Integer = 0 To NavCells.Count - 1
                Return True
            Next
        End Function
        ''' <summary>
        ''' First item whose indexed bounds touch the point's 2 by 2 box, without an exact shape
        ''' test.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            If Not Me.IsDrawableZoom Then Exit Function
            Dim Pt As MyTriPoint
            Dim NavCells As List(Of IQuadObject)
            Pt = oC.GetReelCoordonneesFromPTPBox(x, y)
            NavCells = mTreeQuad.Query(New MyRectangleF(Pt.X - 1, Pt.Y - 1, 2, 2))
            For i As Integer = 0 To NavCells.Count - 1
                Return CType(NavCells(i), ICoucheItemMSH)
            Next
        End Function
        ''' <summary>
        ''' Narrows with the quadtree from a 2-pixel screen box, then tests each candidate's shape
        ''' and returns its Row, or -1.
        ''' </summary>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            If Not Me.IsDrawableZoom Then Return -1
            Dim Pt As MyTriPoint, Bd As RectangleF, NavCells As List(Of IQuadObject)
            Pt = oC.GetReelCoordonneesFromPTPBox(x, y)
            Bd = New RectangleF(x - 1, y - 1, 2, 2)
            Dim r As MyReseau
            Dim r2 As MyRectangleF = oC.GetReelBoundsFromPTPBox(Bd)
            NavCells = mTreeQuad.Query(r2)
            For ni As Integer = 0 To NavCells.Count - 1
                r = CType(NavCells(ni), MyReseau)
                If r.ParentCarte IsNot oC Then r.SetParentCarte(oC)
                If r.IsOnObject(x, y) Then Return NavCells(ni).Row
            Next
            Return -1
        End Function
        'Trouver l'index de l'item
#End Region
#Region "Serialization"
        ''' <summary>
        ''' List slot of R by reference identity.
        ''' </summary>
        Public Function IndexOf(ByVal R As MyReseau) As Integer
            'Retourne l'index de l'objet R doit etre utilisé avec getobjectbycoordinate m
            Dim i As Integer
            For i = 0 To List.Count - 1
                If Item(i) Is R Then Return i
            Next
        End Function
        ''' <summary>
        ''' Copies settings and clones of every item without restyling them (AddMSH with SetProp
        ''' False). Spatial index, map link and map labels are not copied, so the copy has neither
        ''' index nor map until SetParentCarte and a rebuild. It also refreshes PathTaSELRAZO and
        ''' the library fields on this instance.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheMSH.Clone
            Dim nRs As New MyReseaux, Rs As MyReseau
            'Copie des données
            nRs.mNom = mNom
            nRs.mLabelCouche = mLabelCouche
            nRs.mIsCoucheVisible = mIsCoucheVisible

            nRs.FichierSourceMSH = FichierSourceMSH
            nRs.Trait = Me.Trait.Clone
            'carre bleu
            nRs.EtiquetteA = EtiquetteA.Clone
            'carré rouge
            nRs.EtiquetteB = EtiquetteB.Clone
            nRs.mGraphs = mGraphs.Clone()
            nRs.Vars = CType(Vars.Clone, MyVariables)
            If Not TaSELRAZO Is Nothing Then
                nRs.TaSELRAZO = New MyTable
                nRs.TaSELRAZO.Fichier = TaSELRAZO.Fichier
                PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
            If Not mProjection Is Nothing Then nRs.mProjection = mProjection.Clone()
            nRs.PathTaSELRAZO = PathTaSELRAZO
            nRs.LibTaSELRAZO = LibTaSELRAZO
            nRs.NomFicTaSELRAZO = NomFicTaSELRAZO
            nRs.mIDIndex = mIDIndex
            nRs.mInterval = mInterval.Clone()
            nRs.mValeurIndex = mValeurIndex
            nRs.mSchemaCouleur = mSchemaCouleur
            nRs.mSchemaPuce = mSchemaPuce
            nRs.mSchemaBordure = mSchemaBordure
            nRs.mTypeDeSchema = mTypeDeSchema
            nRs.ValueType = ValueType
            nRs.mNoeudOriIndex = mNoeudOriIndex
            nRs.mNoeudDestIndex = mNoeudDestIndex
            nRs.IsSommet = Me.IsSommet
            nRs.mRapportStat = CType(mRapportStat.Clone(), MyRapportStatistiques)
            'Gestion du zoom propreties
            nRs.mZoomLimiteInf = mZoomLimiteInf
            nRs.mZoomLimiteSup = mZoomLimiteSup
            nRs.mBulle = CType(mBulle.Clone(), MyCarte.MyInfoBulle)
            For Each Rs In List
                nRs.AddMSH(CType(Rs.Clone, MyReseau), False, False)
            Next

            nRs.mIs3D = mIs3D

            Return nRs
        End Function
        ''' <summary>
        ''' Disposes items, closes the table, releases the geometry reader and variables, and
        ''' empties the list.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheMSH.Dispose
            Dim Rs As MyReseau
            For Each Rs In List
                Rs.Dispose()
            Next
            If Not TaSELRAZO Is Nothing Then TaSELRAZO.CloseTable()
            If Not MSH Is Nothing Then MSH.Dispose()

            Vars.Dispose()
            mBulle.Dispose()
            Clear()
        End Sub
        'Serialization 
        '   -Constructeur protégé : permet de rééinitialiser les paramètres non serializables
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            'Contruction par défault
            Me.New()
            ' The default constructor has already set defaults and non-serialised fields; stored
            ' values are then applied on top.
            MySerialiseur.SetValues(Me, info, GetType(MyReseau), True, False)
        End Sub
        '    -Protected GetobjectData
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ICoucheMSH.GetObjectData
            ' Values are written by the same helper and type as the constructor reads, so the two
            ' must stay matched.
            MySerialiseur.GetValues(Me, info, GetType(MyReseau), True, False)
        End Sub
#End Region

#Region "CALQUE"
        ''' <summary>
        ''' Ten menu entries, matching the cases in CalqueOptionName and CalqueSetOption.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 10
        End Function
        ''' <summary>
        ''' Entry 6 gains " *" while items are marked as drawn, showing unsaved drawing.
        ''' </summary>
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Générales"
                Case 1 : Return "Bordures"
                Case 2 : Return "Etiquettes"
                Case 3 : Return "Diagrammes"
                Case 4 : Return "Discrétisation"
                Case 5 : Return "Légende"
                Case 6
                    Dim Nm As String = "Enregistrer (.msh)"
                    If IsDessine() Then Nm &= " *"
                    Return Nm
                Case 7 : Return "Trier"
                Case 8 : Return "Modifier le tracé"
                Case 9 : Return "Dessiner un nouveau tracé"
            End Select
        End Function
        ''' <summary>
        ''' Runs menu entry Index; each branch repaints only what its dialog changed.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
            If oC Is Nothing Then Exit Sub
            Select Case Index
                Case 0
                    If SetProprietes() Then
                        RedrawReseaux()
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 1
                    If Trait.SetBordure Then
                        ChangeProprietesItemsBordures()
                        RedrawReseaux()
                        oC.RedrawBMPFinal()
                        'Swap du background si présence du champ valeur (discrétisation)
                        oC.Invalidate()
                    End If
                Case 2
                    If oC.mEtiquettes.SetProprietes(oC) Then
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 3
                    Dim Ds As New SELRAZO.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(oC, Me)
                    If Ds.ShowDialog() = DialogResult.OK Then
                        CalculeSTATS()
                        RedrawDiagrammes()
                        RedrawLegendeDiagrammes()
                        oC.RedrawBMPFinal()
                        oC.mP.P.Invalidate()
                    End If
                    Ds.Close()
                Case 4
                    Dim Dav As IDiscretisable = Me
                    If Dav.SetClasseQuartile() Then
                        RedrawReseaux()
                        RedrawEtiquettes()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 5
                    Dim Dav As IDiscretisable = Me
                    If Dav.Intervals.SetLegende Then
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 6
                    OpenPTS()
                    OpenPTSItems()
                    SaveAs(NomCouche, oC, True, False)
                Case 7
                    TriMSH()
                Case 8 : ModifyItem()
                Case 9 : AddNewItem()

            End Select
        End Sub
        ''' <summary>
        ''' Only entry 1 gets a preview: a horizontal line in the layer border at mid-height, at y =
        ''' 8 for H = 16.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim BMP As New Bitmap(W, H)
            Dim a As Graphics = Graphics.FromImage(BMP)
            a.Clear(Color.Transparent)
            Select Case Index
                Case 0
                Case 1

                    Dim tr As New GraphicsPath
                    tr.AddLine(0, CSng(H / 2), W, CSng(H / 2))
                    Trait.Draw(a, tr, False)
                    tr.Dispose()
                Case 2
                Case 3
                Case 4
                Case 5
                Case 6
                Case 7
                Case 8
                Case 9

            End Select
            a.Dispose()
            Return BMP
        End Function

        ''' <summary>
        ''' A 36-pixel header plus 16 pixels per entry: 36 + 16 × 10 = 196.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Return 36 + 16 * CalqueNbOption()
        End Function
        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function
        ''' <summary>
        ''' Inverse of CalqueHeight: x = 70 gives Int(34 / 16) = 2, the labels entry; positions in
        ''' the header give negative indexes.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            'Retourne l'index de l'option relative au positionnement w sur l'objet
            Return Int((x - 36) / 16)
        End Function
        ''' <summary>
        ''' Opens the drawing window for a new line in this layer, without waiting for it to close.
        ''' </summary>
        Public Sub AddNewItem() Implements IDrawable.AddNewItem
            Dim Dc As New SELRAZO.Carte.Formes.Dessin.Reseaux.DessinReseauxIdentifiant(oC.mP.AppliForm, oC.mP, Me)
            Dc.Show()
        End Sub
        ''' <summary>
        ''' Opens the drawing window on the item with this ID; unknown IDs are ignored.
        ''' </summary>
        Public Sub ModifyItem(ByVal ID As String) Implements IDrawable.ModifyItem
            If ItemExiste(ID) Then
                Dim Dc As New SELRAZO.Carte.Formes.Dessin.Reseaux.DessinReseauxIdentifiant(oC.mP.AppliForm, oC.mP, Me, Item(ID))
                Dc.Show()
            End If
        End Sub
        ''' <summary>
        ''' The single selected ID is used as a list slot to find the item to edit.
        ''' </summary>
        Public Sub ModifyItem() Implements IDrawable.ModifyItem
            If oC.mP.mSelectedIDs.Count > 0 Then
                If oC.mP.mSelectedIDs.Count = 1 Then
                    ModifyItem(Item(oC.mP.mSelectedIDs.Item(0)).ID)
                Else
                    MsgBox("Vous devez sélectionner un et un seul réseau pour modifier le dessin", MsgBoxStyle.Information, "Modification")
                End If
            Else
                MsgBox("Vous devez sélectionner un réseau pour modifier le dessin", MsgBoxStyle.Information, "Modification")
            End If
        End Sub

#End Region
    End Class
End Namespace
