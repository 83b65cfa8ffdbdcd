Imports System.Drawing
Imports System.Windows.Forms
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Base.Discretisation
Imports System.IO
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Index
Imports SELRAZO.Data
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Carte.Base
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin

Namespace Couches.Cercles
    <Serializable()> _
    Partial Public Class MyCercles
        Inherits CollectionBase
        Implements ICoucheMSH
        Implements ICalque
        Implements IDiscretisable
        Implements IAttributable
        Implements IProjectable
        Implements ILegendable
        Implements IEtiquettable
        Implements IRapportable
        Implements IRequetable

        'Propriétés d'un groupe de Cercles
        Public mNom As String
        ''' <summary>
        ''' Text shown for the layer, exposed through LabelCouche; mNom just above is the key
        ''' exposed as NomCouche, upper-cased to build every calque name (for example "CERCLES
        ''' VILLES") and compared when labels are matched to their layer.
        ''' </summary>
        Public mLabelCouche As String
        ''' <summary>
        ''' Read by SetVisible, which copies it onto the Visible flag of every calque returned by
        ''' GetListeCalques; change it through IsCoucheVisible so that copy happens.
        ''' </summary>
        Public mIsCoucheVisible As Boolean = True
        ''' <summary>
        ''' Width and Tension are layer-wide settings copied by GetProprietesFromCercles and Clone;
        ''' nothing in this part of the class hands them to the circles.
        ''' </summary>
        Public Width As Integer = 1
        ''' <summary>
        ''' Layer-wide style template: SetProprietesTo and ChangeProprietesItems hand each circle a
        ''' clone of it, symbol schemes keep it as the circle background, and HasBackgroundChanged
        ''' falls back to it when no class applies.
        ''' </summary>
        Public mBack As New MyPathBackground("Legende")
        Public Tension As Single = 0.0!

        'Gestion de la légende
        Public mValeurIndex As Integer = -1 'Numéro de la variable que l'on utilise dans le cas ou l'on calcule des intervalles
        ''' <summary>
        ''' Selects how a circle is matched to a class: Numerique compares mValeur with interval
        ''' bounds, Categorielle compares mCategorie with each interval's Categorie.
        ''' </summary>
        Public mValueType As TypeValeur = TypeValeur.Numerique
        Public mInterval As New MyIntervals
        ''' <summary>
        ''' Scheme names for colours, symbols and borders, initialised from the configuration
        ''' defaults; the OuvreSchema methods look them up by name and overwrite them with the name
        ''' of the scheme actually opened.
        ''' </summary>
        Public mSchemaCouleur As String = Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefaut
        Public mSchemaPuce As String = Config.Déclarations.CONFIG.CARTE.SchemaPuceDefaut
        Public mSchemaBordure As String = Config.Déclarations.CONFIG.CARTE.SchemaBordureDefaut
        ''' <summary>
        ''' Records which scheme kind was applied last; AppliquerIntervallesSansRedraw only
        ''' distinguishes Puces from the other two, and SetValeurVar and SetCategorieVar use it to
        ''' choose which OuvreSchema method to rerun.
        ''' </summary>
        Public mTypeDeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Couleurs

        'Gestion des variables
        Public Vars As New MyVariables

        'Projection cartographique
        Public mProjection As Parseur.GeoProjections.IProjection

        'Table SELRAZO associée
        Public PathTaSELRAZO As String 'chemin complet du fichier associé (.selrazo).
        ''' <summary>
        ''' LibTaSELRAZO and NomFicTaSELRAZO let OpenPathMIGetMSH rebuild the table path from the
        ''' configured library when the absolute path no longer exists, for instance after moving a
        ''' map to another machine.
        ''' </summary>
        Public LibTaSELRAZO As String 'librairie où se trouve la table SELRAZO associée
        Public NomFicTaSELRAZO As String 'nom du fichier associé
        <NonSerialized()> <NonSerialisable()> Public mIsOpenPTS As Boolean = False
        ''' <summary>
        ''' Fields marked NonSerialized are not stored: after loading, TaSELRAZO is recreated by
        ''' OpenPathMIGetMSH from PathTaSELRAZO or the library, MSH by OpenPTS, CBounds and oC by
        ''' SetParentCarte.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public TaSELRAZO As MyTable 'Contient l'objet Table Selrazo associé au couche en cours

        'Gestion des rapports statistiques
        Public mRapportStat As New MyRapportStatistiques
        ''' <summary>
        ''' Declared Single but every reader converts it with CInt; -1 means no identifier variable,
        ''' and SetSupprimeVar shifts it down when a variable before it is removed.
        ''' </summary>
        Public mIDIndex As Single = -1 'Numéro de la variable qui détient les identifiants uniques

        'Rayon lié à une variable
        Public mRayonIndex As Integer = -1

        ''' <summary>
        ''' OpenPTS and ClosePTS return without doing anything while this path does not exist, so an
        ''' unsaved layer never opens an MSH reader.
        ''' </summary>
        Public FichierSourceMSH As String 'chemin complet du fichier qui est associé au jeu de données et qui contient les informations géométriques

        ''' <summary>
        ''' Created lazily by OpenPTS and disposed then set to Nothing by ClosePTS; several methods
        ''' open and close it around their work.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public MSH As MyMSH
        'Taille de la carte lorsqu'elle a été enregistré dans un fichier MSH
        <NonSerialized()> <NonSerialisable()> Public CBounds As MyRectangleF
        ''' <summary>
        ''' Parent map; set only by SetParentCarte (or directly by SauverMSHSelection), and read
        ''' unconditionally by most label, legend, XML and drawing methods.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes 'Parent

        ''' <summary>
        ''' Tooltip settings, cloned by Clone and disposed by Dispose.
        ''' </summary>
        Public mBulle As New MyCarte.MyInfoBulle
        ''' <summary>
        ''' Diagram definitions; drawn by RedrawDiagrammes and given their legend calques by
        ''' RedrawLegendeDiagrammes.
        ''' </summary>
        Public mGraphs As New MyGraphs

        'Gestion du redraw
        Public IsRecreerSelrazo As Boolean = False

        '-------------------------------------------------
        '-------Zoom minimum et zoom maximum envisageable
        Public mZoomLimiteSup As Double = 100000000
        ''' <summary>
        ''' IsDrawableZoom draws the layer only when ZoomFactor * 100 lies strictly between
        ''' mZoomLimiteInf and mZoomLimiteSup; with the defaults 0 and 100000000 a zoom factor of
        ''' 1.5 gives 150 and is drawn.
        ''' </summary>
        Public mZoomLimiteInf As Double = 0

        '-------------------------------------------------
        '------------Variables---------------------------

        'pour optimiser le dessin
        '-----------------------------------------
        <NonSerialized()> <NonSerialisable()> _
            Private mDV As DatabaseDonneeView

        '-----------------------------------------
        '----------QuadTreeIndex------------------
        '-----------------------------------------

        Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)

        ''' <summary>
        ''' Keyed by label ID, each value is the quadtree of label rectangles built by
        ''' GetQuadEtiquette; DrawEtiquettes, IsOnEtiquette and GetEtiquette query it, so a label
        ''' must have been redrawn once before it can be drawn or hit.
        ''' </summary>
        Private LQE As New Hashtable
        ''' <summary>
        ''' Keyed by label ID, each value is the list of circle indexes in label draw order from
        ''' GetTriArrayEtiquette; GetQuadEtiquette reads this entry, so it must be stored first.
        ''' </summary>
        Private LTE As New Hashtable

        ''' <summary>
        ''' Parameterless constructor; the serialisation constructor chains to it so field
        ''' initialisers run before MySerialiseur restores values.
        ''' </summary>
        Public Sub New()
        End Sub

#Region "Divers"


        ''' <summary>
        ''' Decides whether a circle's background differs from the one the layer's current style and
        ''' classification would give it; GetXML writes a per-circle element only when this or
        ''' HasEtiquetteChanged is True. The expected background VB starts as the layer template
        ''' mBack and is replaced only while a classification variable is active.
        ''' </summary>
        Public Function HasBackgroundChanged(ByVal Ob As MyCercle) As Boolean
            Dim VB As MyPathBackground = mBack
            ' Without a classification variable the expected background stays mBack, so only
            ' circles restyled by hand count as changed.
            If mValeurIndex > -1 Then
                If mValueType = TypeValeur.Numerique Then
                    Dim IsIntervalSymbole As Boolean = False

                    ' Whether the first class uses a symbol decides the expected background for
                    ' missing values below.
                    If mInterval.Count > 0 Then
                        IsIntervalSymbole = mInterval.mLegends(0).IsSymbole
                    End If

                    If Not Ob.mIsMissing Then
                        Dim Min, Max As Double
                        ' Classes are half-open: with intervals [0,10) and [10,20), a value of 10
                        ' picks the second, and a value of 20 matches none, leaving VB as mBack.
                        For Indice As Integer = 0 To mInterval.Count - 1
                            Min = mInterval.Item(Indice).Stat.VraiMin
                            Max = mInterval.Item(Indice).Stat.VraiMax
                            If Ob.mValeur >= Min And Ob.mValeur < Max Then
                                'C'est ici qu'on prend en compte l'interval
                                If Not mInterval.mLegends(Indice).IsSymbole Then
                                    VB = mInterval.mLegends(Indice).mLeg.mBack
                                Else
                                    VB = mBack
                                End If

                                Exit For
                            End If
                        Next
                    Else
                        ' A missing value expects mBack in symbol mode and the interval set's
                        ' BackManquant otherwise.
                        If IsIntervalSymbole Then
                            VB = mBack
                        Else
                            VB = mInterval.BackManquant
                        End If
                    End If
                ElseIf mValueType = TypeValeur.Categorielle Then
                    Dim IsIntervalSymbole As Boolean = False
                    ' The loop has no exit, so when several classes carry the same category the
                    ' last one decides VB.
                    For Indice As Integer = 0 To mInterval.Count - 1
                        ' Classes whose Categorie is empty or a single comma are skipped, the same
                        ' filter AppliquerCategoriesSansRedraw applies.
                        If mInterval.Item(Indice).Categorie <> "" And mInterval.Item(Indice).Categorie <> "," Then
                            If mInterval.Item(Indice).Categorie = Ob.Categorie Then
                                If Not mInterval.mLegends(Indice).IsSymbole Then
                                    VB = mInterval.mLegends(Indice).mLeg.mBack
                                Else
                                    ' The symbol flag is raised only by a matching symbol class,
                                    ' and is then read by the missing-value branch below.
                                    IsIntervalSymbole = True
                                    VB = mBack
                                End If
                            End If
                        End If
                    Next
                    ' The missing case is resolved after the scan, so it overrides any VB set
                    ' inside the loop.
                    If Ob.mIsMissing Then
                        If IsIntervalSymbole Then
                            VB = mBack
                        Else
                            VB = mInterval.BackManquant
                        End If
                    End If
                End If
            End If
            ' A Nothing expectation always counts as changed; otherwise the circle's background is
            ' compared with MyPathBackground.Egale.
            If VB Is Nothing OrElse Not Ob.mBack.Egale(VB) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Compares one label copy carried by a circle with the map-level label of the same name in
        ''' oC.mEtiquettes; a name absent from the map counts as unchanged. Both the style (Egale)
        ''' and PositionRelative are compared, so moving one circle's label alone also counts.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            '---Uniquement dans le cas où l'étiquette existe déjà dans le MMT
            Dim VB As MyEtiquette = CType(oC.mEtiquettes.Item(Nom), MyEtiquette)
            If VB IsNot Nothing Then
                If Not VB.Egale(Et) Then Return True
                If Not VB.PositionRelative.Equals(Et.PositionRelative) Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' True as soon as any of the circle's own labels differs from its map-level label; a
        ''' circle without labels gives False.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyCercle) As Boolean
            Dim E As DictionaryEntry
            For Each E In Ob.mEtiquettes
                If Me.HasEtiquetteChanged(CStr(E.Key), CType(E.Value, MyEtiquette)) Then Return True
            Next
            Return False
        End Function

        'Permet de même de lire le format .selrazo d'une version précédente
        Public Sub SetXML(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            ' Existing circles are discarded before loading.
            Me.Clear()
            Me.NomCouche = It2.Current.GetAttribute("Nom", "")
            Me.mInterval.Clear()
            Dim Ite As System.Xml.XPath.XPathNodeIterator = It2.Current.Select("Libelle")
            ' Libelle, SchemaPuce and TypeSchema are optional; Background, SchemaCouleur and
            ' SchemaBordure are read after MoveNext without testing its result.
            If Ite.MoveNext Then
                Me.LabelCouche = Ite.Current.Value
            End If
            Ite = It2.Current.Select("Background")
            Ite.MoveNext()
            mBack.SetXML(Ite)

            Ite = It2.Current.Select("SchemaCouleur")
            Ite.MoveNext()
            Me.mSchemaCouleur = Ite.Current.Value

            Ite = It2.Current.Select("SchemaBordure")
            Ite.MoveNext()
            Me.mSchemaBordure = Ite.Current.Value

            Ite = It2.Current.Select("SchemaPuce")
            If Ite.MoveNext Then
                Me.mSchemaPuce = Ite.Current.Value
            End If
            Ite = It2.Current.Select("TypeSchema")
            If Ite.MoveNext Then
                ' Enum.Parse is called with ignoreCase True here, so "puces" and "Puces" both
                ' load; ValeurType further down is parsed case-sensitively.
                Me.mTypeDeSchema = CType([Enum].Parse(GetType(TypeDeSchemaEnum), Ite.Current.Value, True), TypeDeSchemaEnum)
            End If
            Ite = It2.Current.Select("Fichier")
            If Ite.MoveNext Then
                Dim FichierMSH As String = Ite.Current.Value
                ' The stored library-dot-name reference written by GetXML is turned back into a
                ' .msh path; if that file is missing, nothing after this point runs and the layer
                ' keeps only its style.
                FichierMSH = Config.Fonctions.RenvoiFichier(FichierMSH, ".msh")
                If File.Exists(FichierMSH) Then
                    'Importation du groupe Cercles
                    Dim Piliers As New MyMSH
                    ' MyMSH.Lance loads the geometry into a separate layer reached through
                    ' Piliers.IA under this layer's name; its circles, table, projection and
                    ' quadtree are taken over, and its entry named NomCouche is removed from
                    ' oC.mCercles afterwards.
                    Piliers.Lance(Me.oC, FichierMSH, Me.NomCouche)

                    Dim GRT As MyCercles = CType(Piliers.IA, MyCercles)
                    mProjection = GRT.mProjection

                    Me.FichierSourceMSH = GRT.FichierSourceMSH
                    Me.TableSELRAZO = GRT.TableSELRAZO
                    Dim IndiceG As Integer
                    Dim VD As Parseur.MyVariable

                    'Ajout des Cercles
                    For IndiceG = 0 To GRT.Count - 1
                        ' AddMSH with False, False appends without a duplicate check or style
                        ' change; ChangeProprietesItems a few steps later gives every circle the
                        ' freshly loaded mBack anyway.
                        Me.AddMSH(GRT.Item(IndiceG), False, False)
                    Next
                    ' The loaded quadtree is reused as is; SetParentCarte then rebinds the parent
                    ' of every object in it to this layer.
                    Me.mTreeQuad = Piliers.IA.TreeQuadIndex
                    Me.SetParentCarte(Me.oC)
                    Me.ChangeProprietesItems()
                    Me.oC.mCercles.Remove(Me.NomCouche)
                    ' Vars is filled from the table's attributes before any index is resolved,
                    ' because SetIDVar, SetValeurVar and SetCategorieVar look names up in Vars.
                    Me.Vars.AddImport(Me.TableSELRAZO.VariablesAttributs)

                    '----Couches de base
                    Ite = It2.Current.Select("IDIndex")
                    Ite.MoveNext()
                    ' Written as Single.ToString by GetXML and read back as Integer, for example
                    ' "3" gives 3.
                    Me.mIDIndex = Integer.Parse(Ite.Current.Value)
                    VD = Me.TableSELRAZO.VariablesAttributs.Item(CInt(Me.mIDIndex))
                    ' A known variable is reapplied by name through SetIDVar; otherwise the raw
                    ' index goes to SetIDIndex, which touches the circles only when it is not
                    ' negative.
                    If VD IsNot Nothing Then
                        Me.SetIDVar(VD.Nom)
                    Else
                        Me.SetIDIndex(CInt(Me.mIDIndex))
                    End If
                    Ite = It2.Current.Select("ValeurType")
                    Ite.MoveNext()
                    Me.mValueType = CType([Enum].Parse(GetType(TypeValeur), Ite.Current.Value), TypeValeur)
                    Ite = It2.Current.Select("ValeurIndex")
                    Ite.MoveNext()
                    Me.mValeurIndex = Integer.Parse(Ite.Current.Value)
                    ' With -1 no classification is restored, and the intervals stored in the file
                    ' are not read.
                    If Me.mValeurIndex > -1 Then
                        VD = Me.TableSELRAZO.VariablesAttributs.Item(Me.mValeurIndex)
                        If VD IsNot Nothing Then
                            If Me.mValueType = TypeValeur.Categorielle Then
                                Me.SetCategorieVar(VD.Nom, False, False)
                            Else
                                Me.SetValeurVar(VD.Nom, False, False)
                            End If

                            '----INTERVALS
                            Ite = It2.Current.Select("Intervalles")
                            If Ite.MoveNext Then
                                Me.mInterval.SetXML(Ite, False)
                                If Me.mValueType = TypeValeur.Categorielle Then
                                    Me.SetCategorieVar(VD.Nom, False, False)
                                Else
                                    Me.SetValeurVar(VD.Nom, False, False)
                                End If

                                Me.mInterval.SetXML(Ite, True)

                                If Me.mValueType = TypeValeur.Categorielle Then
                                    Me.AppliquerCategoriesSansRedraw()
                                Else
                                    Me.AppliquerIntervallesSansRedraw()
                                End If
                            End If

                        Else
                            ' When the stored index no longer maps to a table variable, the index
                            ' is applied directly to Vars.
                            If Me.mValueType = TypeValeur.Categorielle Then
                                Me.SetCategorieIndex(Me.mValeurIndex)
                            Else
                                Me.SetValeurIndex(Me.mValeurIndex)
                            End If

                        End If
                    End If
                    '----GRAPHS
                    Ite = It2.Current.Select("Graphs")
                    If Ite.MoveNext Then
                        ' Vars is handed to the diagrams before their XML is read, and
                        ' CalculeSTATS then refreshes the statistics of every numeric variable for
                        ' them.
                        Me.mGraphs.Vars = Me.Vars
                        Me.mGraphs.SetXML(Ite)
                        Me.CalculeSTATS()
                    End If
                    '----ETIQUETTES
                    Ite = It2.Current.Select("Etiquettes")
                    If Ite.MoveNext Then
                        Dim IteT As System.Xml.XPath.XPathNodeIterator = Ite.Current.Select("Etiquette")
                        Dim NomEt As String
                        Dim Et As MyEtiquette
                        ' Each <Etiquette> becomes a new label created for this layer, named from
                        ' its Nom attribute, parented to this layer and added to the map-wide
                        ' oC.mEtiquettes.
                        While IteT.MoveNext
                            NomEt = IteT.Current.GetAttribute("Nom", "")
                            Et = CType(MyEtiquettes.GetNewEtiquettes(Me), MyEtiquette)
                            Et.mNom = NomEt
                            Et.SetXML(IteT)
                            Et.ParentObjet = Me
                            Me.oC.mEtiquettes.Add(NomEt, Et)
                        End While
                    End If
                    '----OBJETS
                    Dim nbCercle As Integer = 0
                    ' Per-circle elements carry an Index attribute giving the list position
                    ' written by GetXML; elements without it or beyond Count are ignored, and
                    ' matching circles restore their own background and labels.
                    Ite = It2.Current.Select("Cercle")
                    While Ite.MoveNext
                        Dim StrIndex As String = Ite.Current.GetAttribute("Index", "")
                        If StrIndex <> "" Then
                            Dim Index As Integer = Integer.Parse(StrIndex)

                            If Index < Me.Count Then
                                Me.Item(Index).SetXML(Ite)
                                nbCercle += 1
                            End If
                        End If
                    End While

                End If
            End If
        End Sub

        ''' <summary>
        ''' Applies only the styling part of a &lt;Cercles&gt; element to a layer that already has
        ''' its circles, table and variables: background, scheme names, identifier, classification,
        ''' diagrams and label styles. Geometry, the circle list and per-circle overrides are left
        ''' alone.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            Me.mInterval.Clear()
            Dim Ite As System.Xml.XPath.XPathNodeIterator = It2.Current.Select("Background")
            ' The background is read and then pushed to every circle by ChangeProprietesItems
            ' before the classification is reapplied, so class styles end up on top of it.
            Ite.MoveNext()
            mBack.SetXML(Ite)

            Ite = It2.Current.Select("SchemaCouleur")
            Ite.MoveNext()
            Me.mSchemaCouleur = Ite.Current.Value

            Ite = It2.Current.Select("SchemaPuce")
            If Ite.MoveNext Then
                Me.mSchemaPuce = Ite.Current.Value
            End If
            Ite = It2.Current.Select("SchemaBordure")
            Ite.MoveNext()
            Me.mSchemaBordure = Ite.Current.Value

            Ite = It2.Current.Select("TypeSchema")
            If Ite.MoveNext Then
                Me.mTypeDeSchema = CType([Enum].Parse(GetType(TypeDeSchemaEnum), Ite.Current.Value, True), TypeDeSchemaEnum)
            End If

            Me.ChangeProprietesItems()
            Dim VD As Parseur.MyVariable

            '----Table de données
            '-----------------------------------
            If Me.TableSELRAZO IsNot Nothing Then
                '----Couches de base
                '-----------------------------------
                VD = Me.TableSELRAZO.VariablesAttributs.Item(CInt(Me.mIDIndex))
                If VD IsNot Nothing Then
                    Me.SetIDVar(VD.Nom)
                Else
                    Me.SetIDIndex(CInt(Me.mIDIndex))
                End If

                ' Same sequence as in SetXML: reapply the variable, read intervals twice around a
                ' second reapplication, then restyle the circles.
                If Me.mValeurIndex > -1 Then
                    VD = Me.TableSELRAZO.VariablesAttributs.Item(Me.mValeurIndex)
                    If VD IsNot Nothing Then
                        If Me.mValueType = TypeValeur.Categorielle Then
                            Me.SetCategorieVar(VD.Nom, False, False)
                        Else
                            Me.SetValeurVar(VD.Nom, False, False)
                        End If
                        '-----------------------------------
                        '----INTERVALS
                        '-----------------------------------
                        Ite = It2.Current.Select("Intervalles")
                        If Ite.MoveNext Then
                            Me.mInterval.SetXML(Ite, False)
                            If Me.mValueType = TypeValeur.Categorielle Then
                                Me.SetCategorieVar(VD.Nom, False, False)
                            Else
                                SetValeurVar(VD.Nom, False, False)
                            End If

                            Me.mInterval.SetXML(Ite, True)

                            If Me.mValueType = TypeValeur.Categorielle Then
                                Me.AppliquerCategoriesSansRedraw()
                            Else
                                Me.AppliquerIntervallesSansRedraw()
                            End If
                        End If
                    Else
                        If Me.mValueType = TypeValeur.Categorielle Then
                            Me.SetCategorieIndex(Me.mValeurIndex)
                        Else
                            Me.SetValeurIndex(Me.mValeurIndex)
                        End If
                    End If
                End If
                '-----------------------------------
                '----GRAPHS
                '-----------------------------------

                Ite = It2.Current.Select("Graphs")
                If Ite.MoveNext Then
                    Me.mGraphs.Vars = Me.Vars
                    Me.mGraphs.SetXMLStyle(Ite)
                    Me.CalculeSTATS()
                End If

                '-----------------------------------

                '----ETIQUETTES
                '-----------------------------------
                Ite = It2.Current.Select("Etiquettes")
                ' Existing labels owned by this layer are paired with the <Etiquette> elements in
                ' the map dictionary's enumeration order; when there are more labels than elements
                ' the extra labels keep their style.
                If Ite.MoveNext Then

                    Dim IteT As System.Xml.XPath.XPathNodeIterator = Ite.Current.Select("Etiquette")
                    Dim E As DictionaryEntry
                    Dim ET As MyEtiquette
                    Dim Et2 As MyEtiquette

                    Dim Txt As String
                    For Each E In Me.oC.mEtiquettes
                        ET = CType(E.Value, MyEtiquette)
                        If ET.ParentObjet Is Me Then
                            If IteT.MoveNext Then
                                Et2 = CType(MyEtiquettes.GetNewEtiquettes(Me), MyEtiquette)
                                '----
                                Et2.SetXML(IteT)
                                ' The current macro text is saved around GetProprietesFrom so the
                                ' style comes from the file while the text stays the one already
                                ' on the map.
                                Txt = ET.MacroTexte
                                ET.GetProprietesFrom(Et2)
                                ET.MacroTexte = Txt
                                ' The updated style is pushed to every circle's copy, then the
                                ' label's relative position is copied onto each copy;
                                ' CountEtiquette equals Count, so the loop covers every circle.
                                Me.ChangeProprietesItemsEtiquettes(ET.ID)
                                'On met à jour la position relative de l'étiquette
                                Dim Indexetiet As Integer
                                For Indexetiet = 0 To Me.CountEtiquette - 1
                                    Me.ItemEtiquette(ET.ID, Indexetiet).PositionRelative = ET.PositionRelative
                                Next
                            End If
                        End If
                    Next
                End If

            End If
        End Sub


        ''' <summary>
        ''' Serialises the layer as a &lt;Cercles&gt; element, the reverse of SetXML. niveau sets
        ''' the indentation: with niveau 1 the opening tag gets one tab and its children, written at
        ''' niveau + 1, get two. Per-circle elements are written only for circles whose background
        ''' or labels differ from the layer's, keyed by list position.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim NiveauxTabulations As String
            Dim sb As New System.Text.StringBuilder
            Dim I As Integer

            ' Builds the tab prefix: niveau 0 gives "", niveau 2 gives two tabs; TabN1 is one tab
            ' deeper for the empty Intervalles tag.
            NiveauxTabulations = ""
            For I = 1 To niveau
                NiveauxTabulations = NiveauxTabulations & vbTab
            Next

            Dim TabN1 As String = NiveauxTabulations & vbTab
            '---ENTETE DU FICHIER
            If IsHeader Then
                ' The XML declaration is written only for a standalone document.
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbCrLf)
                sb.Append(vbCrLf)
            End If

            '-------------------------
            'Données

            'Caractéristiques des cercles
            sb.Append(NiveauxTabulations & "<Cercles Nom='" & Me.mNom & "'>" & vbCrLf)
            ' The label text goes through GetXMLString; the scheme names and enum values below are
            ' written as they are.
            Config.MyXML.SetBalise(sb, niveau + 1, "Libelle", Config.MyXML.GetXMLString(Me.mLabelCouche))

            sb.Append(Me.mBack.GetXML(False, 2))

            Config.MyXML.SetBalise(sb, niveau + 1, "SchemaCouleur", Me.mSchemaCouleur)
            Config.MyXML.SetBalise(sb, niveau + 1, "SchemaPuce", Me.mSchemaPuce)
            Config.MyXML.SetBalise(sb, niveau + 1, "SchemaBordure", mSchemaBordure)
            Config.MyXML.SetBalise(sb, niveau + 1, "TypeSchema", Me.mTypeDeSchema.ToString)

            '--------------------------
            '---Table de données
            If Me.TableSELRAZO IsNot Nothing Then
                ' The geometry reference is written only when a table is attached, as the
                ' library-dot-name form that SetXML resolves back with RenvoiFichier.
                Config.MyXML.SetBalise(sb, niveau + 1, "Fichier", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.FichierSourceMSH))
            End If

            '----Caractéristiques
            Config.MyXML.SetBalise(sb, niveau + 1, "IDIndex", Me.mIDIndex.ToString)
            Config.MyXML.SetBalise(sb, niveau + 1, "ValeurType", Me.mValueType.ToString)
            Config.MyXML.SetBalise(sb, niveau + 1, "ValeurIndex", Me.mValeurIndex.ToString)
            '---------------------------------------------------
            '----Légende
            If Me.mInterval IsNot Nothing Then
                ' An empty <Intervalles /> tag is written when there are no classes, so readers
                ' always find the element.
                If Me.mInterval.Count > 0 Then
                    sb.Append(Me.mInterval.GetXML(False, niveau + 1))
                Else
                    sb.Append(TabN1 & "<Intervalles />" & vbCrLf)
                End If
            Else
                sb.Append(TabN1 & "<Intervalles />" & vbCrLf)
            End If

            ' Diagrams are always written, whether or not the layer has any.
            sb.Append(Me.mGraphs.GetXML(False, niveau + 1))
            '------------------------------------------------------------------
            'ETIQUETTES
            Config.MyXML.SetBaliseOuvre(sb, niveau + 1, "Etiquettes")

            Dim E2 As DictionaryEntry
            Dim Et As MyEtiquette
            Dim Inter As IEtiquettable

            ' Labels are chosen by their parent's NomCouche, compared as text with this layer's
            ' name.
            For Each E2 In Me.oC.mEtiquettes
                Et = CType(E2.Value, MyEtiquette)
                Inter = Et.ParentObjet
                If Inter.NomCouche = Me.NomCouche Then
                    sb.Append(Et.GetXML(False, niveau + 2))
                End If
            Next

            Config.MyXML.SetBaliseFerme(sb, niveau + 1, "Etiquettes")
            '----OBJETS------------------------------------------------------------
            Dim Indice As Integer
            Dim C As MyCercle
            For Indice = 0 To Me.Count - 1
                C = Me.Item(Indice)
                ' Or evaluates both tests; a circle is written with its list position Indice,
                ' which SetXML uses as the Index attribute.
                If Me.HasBackgroundChanged(C) Or Me.HasEtiquetteChanged(C) Then
                    sb.Append(C.GetXML(False, niveau + 1, Indice))
                End If
            Next
            '--------------------------
            Config.MyXML.SetBaliseFerme(sb, niveau, "Cercles")

            Return sb.ToString
        End Function
#End Region

#Region "Calque"
        ''' <summary>
        ''' Shortcut to mInterval.mLegends; assigning a new mInterval changes what this returns.
        ''' </summary>
        Public Property Legende() As MyLegends
            Get
                Return mInterval.mLegends
            End Get
            Set(ByVal Value As MyLegends)
                mInterval.mLegends = Value
            End Set
        End Property

        ''' <summary>
        ''' Default property looking up a circle by its 1-based row in the table
        ''' (IndexPostionDansFichier) with a linear scan; the getter returns Nothing when no circle
        ''' has that row, and the setter replaces only the first match.
        ''' </summary>
        Default Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyCercle
            Get
                Try
                    For I As Integer = 0 To Me.Count - 1
                        If Me.Item(I).IndexPostionDansFichier = Index Then
                            Return Me.Item(I)
                        End If
                    Next
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal value As MyCercle)
                For I As Integer = 0 To Me.Count - 1
                    If Me.Item(I).IndexPostionDansFichier = Index Then
                        Me.Item(I) = value
                        Exit For
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Same lookup by table row as the default property; SetResultatRechercheMultiple and
        ''' SauverMSHSelection rely on its Nothing result for rows without a circle.
        ''' </summary>
        Public Property ItemByPositionDansFichier(ByVal Index As Integer) As IItemDiscretisable Implements ICoucheMSH.ItemByPositionDansFichier

            Get
                Try
                    For I As Integer = 0 To Me.Count - 1
                        If Me.Item(I).IndexPostionDansFichier = Index Then
                            Return Me.Item(I)
                        End If
                    Next
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal value As IItemDiscretisable)
                Me.Item(Index) = CType(value, MyCercle)
            End Set
        End Property
        ''' <summary>
        ''' Index is a list position; an out-of-range index makes Item return Nothing, so an empty
        ''' MyTriPoint is returned.
        ''' </summary>
        Public Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements IAttributable.GetPosition
            Dim V As MyCercle = Me.Item(Index)
            If V IsNot Nothing Then
                Return V.GetPosition
            End If
            Return New MyTriPoint
        End Function

        ''' <summary>
        ''' Returns the list position of the first circle with this ID, or -1, by linear scan.
        ''' </summary>
        Public Function GetIndexItem(ByVal ID As String) As Integer Implements IAttributable.GetIndexItem
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).ID = ID Then
                    Return I
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' By-ID access for the discretisation interface: the getter gives Nothing for an unknown
        ''' ID, the setter replaces every circle carrying that ID.
        ''' </summary>
        Public Property ItemDiscretisation(ByVal ID As String) As IItemDiscretisable Implements IDiscretisable.ItemDiscretisation
            Get
                Try
                    Return Me.Item(ID)
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal value As IItemDiscretisable)
                Me.Item(ID) = CType(value, MyCercle)
            End Set
        End Property

        ''' <summary>
        ''' By-position access; an out-of-range index yields Nothing from the getter, while the
        ''' setter lets the list raise.
        ''' </summary>
        Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable Implements IDiscretisable.ItemDiscretisation
            Get
                Try
                    Return CType(Me.List.Item(Index), IItemDiscretisable)
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal value As IItemDiscretisable)
                Me.List.Item(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' Exact, case-sensitive comparison, whereas GetIDByCategorie compares upper-cased text.
        ''' </summary>
        Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
            'Renvoi True si Categorie existe déjà 
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).mCategorie = Categorie Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Typed access by list position; the getter swallows any exception and returns Nothing,
        ''' the setter writes to the list directly.
        ''' </summary>
        Public Property Item(ByVal Index As Integer) As MyCercle Implements ICoucheMSH.Item

            Get
                Try
                    Return CType(Me.List.Item(Index), MyCercle)
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal Value As MyCercle)
                Me.List.Item(Index) = Value
            End Set


        End Property

        ''' <summary>
        ''' The getter returns the first circle with this ID or Nothing; the setter replaces every
        ''' circle whose ID matches.
        ''' </summary>
        Public Property Item(ByVal ID As String) As MyCercle Implements ICoucheMSH.Item
            Get
                Dim Elt As MyCercle
                For Each Elt In Me.List
                    If Elt.ID = ID Then
                        Return Elt
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyCercle)
                For I As Integer = 0 To Me.List.Count - 1
                    If CType(Me.List.Item(I), MyCercle).ID = ID Then
                        Me.List.Item(I) = Value
                    End If
                Next
            End Set
        End Property
        Public Property CarteBounds() As MyRectangleF Implements ICoucheMSH.CarteBounds
            Get
                Return Me.CBounds
            End Get
            Set(ByVal Value As MyRectangleF)
                Me.CBounds = Value
            End Set
        End Property

        ''' <summary>
        ''' Reads or writes circle Index's own copy of label ID; the getter gives Nothing when the
        ''' index or ID is not found.
        ''' </summary>
        Public Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements IEtiquettable.ItemEtiquette
            Get
                Try
                    Return Me.Item(Index).mEtiquettes.Item(ID)
                Catch ex As Exception

                End Try
                Return Nothing
            End Get
            Set(ByVal value As IEtiquettes)
                Me.Item(Index).mEtiquettes.Item(ID) = value
            End Set
        End Property

        ''' <summary>
        ''' Each circle carries one set of label copies, so the number of label holders equals the
        ''' number of circles.
        ''' </summary>
        Public ReadOnly Property CountEtiquette() As Integer Implements ICoucheMSH.CountEtiquette
            Get

                Return Me.Count
            End Get
        End Property

        Public Property LabelCouche() As String Implements ICalque.LabelCouche
            Get

                Return Me.mLabelCouche
            End Get
            Set(ByVal Value As String)
                Me.mLabelCouche = Value
            End Set
        End Property

        Public Property NomCouche() As String Implements IEtiquettable.NomCouche
            Get

                Return Me.mNom
            End Get
            Set(ByVal Value As String)
                Me.mNom = Value
            End Set
        End Property

        ''' <summary>
        ''' Identifies this layer kind as circles for callers that switch on the parent type.
        ''' </summary>
        Public ReadOnly Property TypeParent() As TypeDeParent Implements ICalque.TypeParent
            Get
                Return TypeDeParent.Cercle
            End Get
        End Property

        ''' <summary>
        ''' The layer-level label lives in the map-wide oC.mEtiquettes, not in the circles;
        ''' per-circle copies are reached through ItemEtiquette.
        ''' </summary>
        Public Property Etiquette(ByVal ID As String) As IEtiquettes Implements ICalque.Etiquette
            Get
                Return Me.oC.mEtiquettes.Item(ID)
            End Get
            Set(ByVal value As IEtiquettes)
                Me.oC.mEtiquettes.Item(ID) = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' True only when every circle reports IsOpenPTS; an empty layer gives True.
        ''' </summary>
        Public ReadOnly Property IsOpenPTS() As Boolean Implements ICoucheMSH.IsOpenPTS
            Get
                Dim GRT As MyCercle
                For Each GRT In Me.List
                    If Not GRT.IsOpenPTS Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property

        '---------------------------------------
        '-----------Propriétés----------------
        Public Property RapportStatistiques() As MyRapportStatistiques Implements IAttributable.RapportStatistiques
            Get
                ' Statistic reports drawn by RedrawRapports.
                Return Me.mRapportStat
            End Get
            Set(ByVal Value As MyRapportStatistiques)
                Me.mRapportStat = Value
            End Set
        End Property

        'Ajoute l'objet
        Public Overloads Sub Add(ByVal Lig As MyCercle)
            ' A circle whose ID is already present is ignored; otherwise it receives a clone of
            ' the layer template before being appended.
            If Not Me.ItemExiste(Lig.ID) Then
                Me.SetProprietesTo(Lig)
                '--On ajoute au groupe
                Me.List.Add(Lig)
            End If
        End Sub
        ''' <summary>
        ''' Loader path: with TestSuppression the first circle with the same ID is removed before
        ''' appending, and with SetProp the circle takes the layer template; with both False it is
        ''' appended as is, duplicates included.
        ''' </summary>
        Public Sub AddMSH(ByVal Lig As MyCercle, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
            If TestSuppression Then Me.Remove(Lig.ID)
            If SetProp Then Me.SetProprietesTo(Lig)
            Me.List.Add(Lig)
        End Sub
        ''' <summary>
        ''' Replaces the circle's whole background, border and interior together, with the result of
        ''' mBack.Clone, discarding any class style it had until the classification is reapplied.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyCercle)
            R.mBack = CType(Me.mBack.Clone, MyPathBackground)

        End Sub
        ''' <summary>
        ''' Takes style, label, zoom limits, width and tension from another layer, as SetProprietes
        ''' does with the dialog's working copy, then pushes the new template to every circle.
        ''' </summary>
        Public Sub GetProprietesFromCercles(ByRef R As MyCercles)
            mBack = CType(R.mBack.Clone, MyPathBackground)
            mLabelCouche = R.LabelCouche
            Me.mZoomLimiteInf = R.mZoomLimiteInf
            Me.mZoomLimiteSup = R.mZoomLimiteSup
            Me.Width = R.Width
            Me.Tension = R.Tension
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Adopts one circle's background as the layer template and applies it to every circle.
        ''' </summary>
        Public Sub GetProprietesFromCercle(ByRef R As MyCercle)
            mBack = CType(R.mBack.Clone, MyPathBackground)
            ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' Applies the template to every circle in list order; any class styling is overwritten
        ''' until AppliquerIntervallesSansRedraw or AppliquerCategoriesSansRedraw runs again.
        ''' </summary>
        Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Me.SetProprietesTo(Me.Item(I))
            Next
        End Sub
        ''' <summary>
        ''' Copies only the border settings onto every circle, leaving interiors such as class
        ''' colours untouched; used after editing borders from the layer menu.
        ''' </summary>
        Public Sub ChangeProprietesItemsBordures()
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Me.Item(I).mBack.Bord.GetProprietesFromBord(Me.mBack.Bord)
            Next
        End Sub
        ''' <summary>
        ''' Copies only the interior settings onto every circle, leaving borders untouched; used
        ''' after editing the interior from the layer menu.
        ''' </summary>
        Public Sub ChangeProprietesItemsInterieur()
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                Me.Item(I).mBack.Back.GetProprietesFromBackground(Me.mBack.Back)
            Next
        End Sub
        ''' <summary>
        ''' Only when label ID exists and is owned by this very object: every circle's copy is
        ''' replaced by CloneAvecPositionsRelative of the map-level label, given that circle's
        ''' current copy.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettes

            If Me.oC.mEtiquettes.CleExiste(ID) Then
                Dim ET As IEtiquettes
                ET = Me.oC.mEtiquettes.Item(ID)
                If ET.ParentObjet Is Me Then
                    Dim C As MyCercle

                    For Each C In Me.List
                        C.mEtiquettes.Item(ID) = CType(ET.CloneAvecPositionsRelative(C.mEtiquettes.Item(ID)), IEtiquettes)
                    Next

                End If
            End If
        End Sub
        ''' <summary>
        ''' Same ownership test; each circle's copy takes the map-level style through
        ''' GetProprietesFromSansTexte, keeping its own text.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte

            If Me.oC.mEtiquettes.CleExiste(ID) Then
                Dim ET As IEtiquettes
                ET = Me.oC.mEtiquettes.Item(ID)
                If ET.ParentObjet Is Me Then
                    Dim C As MyCercle

                    For Each C In Me.List
                        C.mEtiquettes.Item(ID).GetProprietesFromSansTexte(ET)
                    Next

                End If
            End If
        End Sub

        ''' <summary>
        ''' Pushes only the macro text to every circle's copy and forces each copy to be displayed.
        ''' </summary>
        Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes

            If Me.oC.mEtiquettes.CleExiste(ID) Then
                Dim ET As IEtiquettes
                ET = Me.oC.mEtiquettes.Item(ID)
                If ET.ParentObjet Is Me Then
                    Dim C As MyCercle
                    Dim VID As IEtiquettes

                    For Each C In Me.List
                        VID = C.mEtiquettes.Item(ID)
                        VID.MacroTexte = ET.MacroTexte
                        VID.IsAffiche = True
                    Next

                End If
            End If
        End Sub

        ''' <summary>
        ''' Only for a label owned by this layer: the per-circle copies are cleared through
        ''' ClearEtiquettesCouche before the map-level entry is removed.
        ''' </summary>
        Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
            If Me.oC.mEtiquettes.CleExiste(ID) Then
                Dim ET As IEtiquettes
                ET = Me.oC.mEtiquettes.Item(ID)
                If ET.ParentObjet Is Me Then
                    '---On supprime toutes les étiquettes associées à tous les cercles du jeu
                    Me.oC.mEtiquettes.ClearEtiquettesCouche(ID)
                    '----On supprime l'étiquette du multiobjet
                    Me.oC.mEtiquettes.Remove(ID)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Removes label ID from the single circle at list position Index.
        ''' </summary>
        Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
            Me.Item(Index).mEtiquettes.RemoveSimple(ID)
        End Sub

        ''' <summary>
        ''' Gives one circle its own clone of the label, stored under the label's ID.
        ''' </summary>
        Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
            Me.Item(Index).mEtiquettes.AddSimple(Et.ID, CType(Et.Clone, IEtiquettes))
        End Sub

        ''' <summary>
        ''' Out-of-range indexes are ignored; the Try also swallows any error raised by the list
        ''' while removing.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Index As Integer) Implements ICoucheMSH.Remove
            If Index >= 0 And Index < Me.Count Then
                Try
                    Me.List.RemoveAt(Index)
                Catch ex As Exception

                End Try
            End If

        End Sub
        ''' <summary>
        ''' Removes only the first circle whose ID equals Nom.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Nom As String) Implements ICoucheMSH.Remove
            'Supprime le cercle spécifié (Nom)
            Dim I As Integer
            Dim T As MyCercle

            For I = 0 To Me.List.Count - 1
                T = CType(Me.List.Item(I), MyCercle)
                If Nom = T.ID Then
                    Me.Remove(I)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Linear scan by ID, used by Add to refuse duplicates and by GetFreeID.
        ''' </summary>
        Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
            Dim C As MyCercle
            For Each C In Me.List
                If C.ID = ID Then
                    Return True
                End If
            Next
            Return False
        End Function

        '----------------------------------------------------------
        '---On est obligé pour le moment d'associer un Pond avec une carte
        '----------------------------------------------------------
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheMSH.SetParentCarte
            ' Must run before drawing or label work: besides setting oC and CBounds, it rebinds
            ' the legends, each listed circle's parent oP and the diagrams to this layer and map.
            Me.oC = Cs
            Me.CBounds = Cs.Bounds

            Me.mInterval.mLegends.SetParent(Cs, Me)
            For Each C As MyCercle In Me.List
                C.oP = Me
            Next
            Me.mGraphs.SetParentCarte(Cs, Me)
            '----On rattache tous les objets figurant dans le quadtree
            '-------------------------------------
            If Me.mTreeQuad IsNot Nothing Then
                Dim elt As IQuadObject
                For Each elt In Me.mTreeQuad.GetAllObjects
                    CType(elt, MyCercle).oP = Me
                Next
            End If
        End Sub
        ''' <summary>
        ''' Returns the suffix followed by the smallest positive integer not yet used as an ID: with
        ''' "C1" and "C2" present and Suffixe "C", the result is "C3".
        ''' </summary>
        Public Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
            Dim Indice As Integer = 1
            While Me.ItemExiste(Suffixe & Indice.ToString)
                Indice += 1
            End While
            Return Suffixe & Indice.ToString
        End Function

        ''' <summary>
        ''' The index is always stored, but the circles are updated only for 0 or more, so -1 leaves
        ''' each circle's radius variable as it was.
        ''' </summary>
        Public Sub SetVarRayonIndex(ByVal Index As Integer)
            Me.mRayonIndex = Index
            If Index > -1 Then
                Dim C As MyCercle
                For Each C In Me.List
                    C.SetVarRayonIndex(Index)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Gives every circle the same fixed radius.
        ''' </summary>
        Public Sub SetRayon(ByVal R As Double)
            Dim C As MyCercle
            For Each C In Me.List
                C.SetRayon(R)
            Next
        End Sub
        ''' <summary>
        ''' Returns every list position: a layer of 3 circles gives 0, 1 and 2.
        ''' </summary>
        Public Function SelectALL() As MyRowIDArray Implements IAttributable.SelectALL
            Dim ALL As New MyRowIDArray
            For Indice As Integer = 0 To Count - 1
                ALL.Add(Indice)
            Next
            Return ALL
        End Function
        ''' <summary>
        ''' Selects circles whose centre lies inside region R. The region's bounds are measured with
        ''' a Graphics from oC.mP; empty bounds give an empty selection. Candidates come from the
        ''' quadtree when present, otherwise from the whole list, and each is kept when R.IsVisible
        ''' contains its position.
        ''' </summary>
        Public Function SelectRegion(ByVal R As Region, ByVal Inter As TypeIntersection) As MyRowIDArray Implements IAttributable.SelectRegion
            Dim A As New MyRowIDArray

            Dim g As Graphics = oC.mP.CreateGraphics
            Dim RR As RectangleF = R.GetBounds(g)
            Dim ReelB As New MyRectangleF(RR.X, RR.Y, RR.Width, RR.Height)
            g.Dispose()

            If ReelB.Width > 0 And ReelB.Height > 0 Then
                Dim arr As List(Of IQuadObject)
                If Me.mTreeQuad IsNot Nothing Then
                    arr = Me.mTreeQuad.Query(ReelB)
                Else
                    arr = New List(Of IQuadObject)
                    For Idx As Integer = 0 To Me.Count - 1
                        arr.Add(Me.Item(Idx))
                    Next
                End If

                Dim IS1 As Integer
                Dim IM As MyCercle
                Dim P As MyTriPoint
                For IS1 = 0 To arr.Count - 1
                    IM = CType(arr(IS1), MyCercle)
                    P = IM.GetPosition
                    'Si l'objet est compris dans la la région
                    If R.IsVisible(P.ToPointF) Then A.Add(arr(IS1).Row)
                Next
            End If

            Return A
        End Function

        '----Effectue un changement de propriété global des cercle
        '----------------------------------------------------------
        Public Function SetProprietes() As Boolean
            ' The dialog edits its own working layer DCF.mCercles; only on OK are its style and
            ' label copied back. Returns False without a parent map or when cancelled.
            If Me.oC IsNot Nothing Then
                Dim DCF As New Formes.Dessin.Cercles.DessinCerclesProprietes(Me.oC, Me)
                If DCF.ShowDialog() = DialogResult.OK Then
                    Me.GetProprietesFromCercles(DCF.mCercles)
                    Me.LabelCouche = DCF.LabelCouche.Text
                    DCF.Close()
                    Return True
                Else
                    DCF.Close()
                End If
            End If
            Return False
        End Function
#Region "Calque IDiscretisable"


#Region "Discrétisation"

        Public Property Intervals() As MyIntervals Implements IDiscretisable.Intervals
            Get
                ' Replacing mInterval also replaces the legends seen through Legende.
                Return mInterval
            End Get

            Set(ByVal value As MyIntervals)
                mInterval = value
            End Set
        End Property
        Public Property ValeurIndex() As Integer Implements IDiscretisable.ValeurIndex
            Get
                Return Me.mValeurIndex
            End Get
            Set(ByVal Value As Integer)
                ' Sets only the index; SetValeurIndex or SetCategorieIndex also reclassify the
                ' circles.
                Me.mValeurIndex = Value
            End Set
        End Property

        Public Property Variables() As MyVariables Implements IDiscretisable.Variables
            Get
                Return Me.Vars
            End Get
            Set(ByVal Value As MyVariables)
                Me.Vars = Value
            End Set
        End Property

        Public Property ShemaDeBordures() As String
            Get

                ' Scheme-name accessors; storing a name does not apply it, the OuvreSchema methods
                ' do.
                Return Me.mSchemaBordure
            End Get
            Set(ByVal value As String)
                Me.mSchemaBordure = value
            End Set
        End Property

        Public Property ShemaDeCouleurs() As String Implements IDiscretisable.ShemaDeCouleurs
            Get

                Return Me.mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                Me.mSchemaCouleur = Value
            End Set
        End Property
        Public Property ShemaDePuces() As String Implements IDiscretisable.ShemaDePuces
            Get
                Return Me.mSchemaPuce
            End Get
            Set(ByVal Value As String)
                Me.mSchemaPuce = Value
            End Set
        End Property

        Public Property TypeDeSchema() As TypeDeSchemaEnum Implements IDiscretisable.TypeDeSchema
            Get

                Return Me.mTypeDeSchema
            End Get
            Set(ByVal Value As TypeDeSchemaEnum)
                Me.mTypeDeSchema = Value
            End Set
        End Property

        ''' <summary>
        ''' Switches the classification variable and reclassifies every circle. The new and previous
        ''' variables are read before mValeurIndex is overwritten. A numeric variable sets
        ''' Numerique, and when the previous one was of character type C the legend macro texts
        ''' return to the configured defaults, undoing the "&amp;categorie" text set by
        ''' AppliquerCategoriesSansRedraw; any other type sets Categorielle. An unknown index leaves
        ''' ValueType unchanged but still reaches every circle.
        ''' </summary>
        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
            Dim VR As MyVariable = Me.Vars.Item(Index)
            Dim AV As MyVariable = Me.Vars.Item(Me.mValeurIndex)
            Me.mValeurIndex = Index
            If Not VR Is Nothing Then
                Dim VD As Parseur.MyVariable.TypeDeVariable = VR.mType
                If Parseur.MyVariable.IsTypeNumeric(VD) Then
                    Me.ValueType = TypeValeur.Numerique
                    '-------------------------------------------
                    '---Si l'ancienne variable était de type caractère
                    '---Alors on modifié les étiquettes associées à la légende
                    If Not AV Is Nothing Then
                        If AV.mType = Parseur.MyVariable.TypeDeVariable.C Then
                            Me.mInterval.mLegends.FirstMacroTexte = Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            Me.mInterval.mLegends.MacroTexte = Config.Déclarations.CONFIG.CARTE.LegMacroTexte
                            Me.mInterval.mLegends.LastMacroTexte = Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            Me.mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else
                    Me.ValueType = TypeValeur.Categorielle
                End If

            End If

            'On change le classement de la légende
            '-----------------------------
            '-------On classe--------------
            Dim C As MyCercle
            ' Each circle refreshes its value from the new index; the class styles are not
            ' reapplied here.
            For Each C In Me.List
                C.SetValeurIndex()
            Next
        End Sub
        ''' <summary>
        ''' Stores the index and, only when the variable exists, switches to Categorielle and lets
        ''' each circle refresh its category.
        ''' </summary>
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            Dim VR As MyVariable = Me.Vars.Item(Index)

            Dim AV As MyVariable = Me.Vars.Item(Me.mValeurIndex)
            Me.mValeurIndex = Index


            If Not VR Is Nothing Then
                Me.ValueType = TypeValeur.Categorielle
                Dim C As MyCercle
                For Each C In Me.List
                    C.SetCategorieIndex()
                Next
            End If

        End Sub
        ''' <summary>
        ''' True when no circle has a usable value for the classification variable; an empty layer
        ''' also gives True.
        ''' </summary>
        Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
            'Renvoi true si tous les objets sont manquants par rapport à la variable de classe
            For Each S As MyCercle In Me.List
                If Not S.mIsMissing Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Drops the classification: a fresh empty MyIntervals, index -1, Numerique, and every
        ''' circle back to value 0, empty category, missing, layer background and no symbol. With
        ''' Redessine the layer and map are redrawn, which needs oC.
        ''' </summary>
        Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
            If Me.mInterval IsNot Nothing Then
                Me.mInterval.Dispose()
                Me.mInterval = Nothing
                Me.mInterval = New MyIntervals
            End If
            Me.mValeurIndex = -1
            Me.ValueType = TypeValeur.Numerique
            For Each S As MyCercle In Me.List
                S.SetValeurIndex()
                S.mValeur = 0
                S.mCategorie = ""
                S.mIsMissing = True

                S.mBack.GetProprietesFromBackground(Me.mBack)
                S.mPuceSchema = Nothing
            Next
            If Redessine Then
                Me.Redraw()
                Me.oC.RedrawBMPFinal()
                Me.oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Restyles every circle from the numeric classes. A value goes to the first class with
        ''' VraiMin &lt;= value &lt; VraiMax: with classes [0,10) and [10,20), 15 takes the second
        ''' class style. A non-missing value that fits no class keeps its current style.
        ''' </summary>
        Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
            '----Permet de réclasser les sites par rapport à une classification donnée

            Me.mInterval.mIsGraphDrawable = True
            For Each S As MyCercle In Me.List
                If Not S.mIsMissing Then
                    For I As Integer = 0 To Me.mInterval.Count - 1
                        Dim VMX As Double = Me.mInterval.Item(I).Stat.VraiMin
                        Dim VMM As Double = Me.mInterval.Item(I).Stat.VraiMax
                        If S.mValeur >= VMX And S.mValeur < VMM Then
                            'C'est ici qu'on prend en compte l'interval
                            If Me.mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                                S.mBack = CType(Me.mInterval.mLegends(I).mLeg.mBack.Clone, MyPathBackground)
                                S.mPuceSchema = Nothing
                            Else
                                S.mBack.GetProprietesFromBackground(Me.mBack)
                                If Not Me.mInterval.mLegends(I).mSymbole Is Nothing Then
                                    S.mPuceSchema = CType(Me.mInterval.mLegends(I).mSymbole.Clone, MyPuce)
                                Else
                                    S.mPuceSchema = New MyPuce
                                End If
                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' Missing values follow the same split, with SymboleSchemaManquant or
                    ' BackManquant as the source.
                    If Me.mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        S.mBack.GetProprietesFromBackground(Me.mBack)
                        If Not Me.mInterval.SymboleSchemaManquant Is Nothing Then
                            S.mPuceSchema = CType(Me.mInterval.SymboleSchemaManquant.Clone, MyPuce)
                        Else
                            S.mPuceSchema = New MyPuce
                        End If

                    Else
                        S.mBack = CType(Me.mInterval.BackManquant.Clone, MyPathBackground)
                        S.mPuceSchema = Nothing
                    End If

                End If
            Next

        End Sub
        ''' <summary>
        ''' Returns the IDs of non-missing circles whose category equals Categorie ignoring case;
        ''' "nord" matches "NORD".
        ''' </summary>
        Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
            Dim AIDByCat As New ArrayList
            For Each Ob As MyCercle In Me.List
                If Not Ob.mIsMissing AndAlso Ob.mCategorie.ToUpper = Categorie.ToUpper Then
                    AIDByCat.Add(Ob.ID)
                End If
            Next
            Return AIDByCat
        End Function
        ''' <summary>
        ''' Restyles every circle from the category classes and rebuilds the class statistics from
        ''' scratch. Unlike AppliquerIntervallesSansRedraw, each class's own IsSymbole flag decides
        ''' between symbol and background, not mTypeDeSchema. The legend text becomes the category
        ''' name through the "&amp;categorie" macro.
        ''' </summary>
        Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
            '----Permet de réclasser les sites par rapport à une classification donnée

            '----Initialisation des stats par classe
            Me.mInterval.mIsGraphDrawable = True
            Me.mInterval.Stat.Clear()
            For I As Integer = 0 To Me.mInterval.Count - 1
                Me.mInterval.mLegends(I).Stat.Clear()
            Next
            Me.mInterval.mLegends.FirstMacroTexte = ""
            Me.mInterval.mLegends.MacroTexte = "&categorie"
            Me.mInterval.mLegends.LastMacroTexte = ""
            Me.mInterval.mLegends.ChangeProprietesItems()

            Dim J As Integer
            For I As Integer = 0 To Me.mInterval.Count - 1
                ' Classes with an empty or comma category are skipped, as in HasBackgroundChanged.
                If Me.mInterval.Item(I).Categorie <> "" And Me.mInterval.Item(I).Categorie <> "," Then
                    Dim AIDByCat As ArrayList = Me.GetIDByCategorie(Me.mInterval.Item(I).Categorie)
                    ' One slot per matching circle: a class at position 2 matched by 3 circles
                    ' gives Arri = {2, 2, 2}, added to the set's statistic, and Arrv = {1, 1, 1},
                    ' added to that legend's statistic.
                    Dim Arri(AIDByCat.Count - 1) As Double
                    Dim Arrv(AIDByCat.Count - 1) As Double
                    For J = 0 To AIDByCat.Count - 1

                        Arri(J) = I
                        Arrv(J) = 1
                        '-----------------------------------------
                        'C'est ici qu'on prend en compte le type de variable
                        Dim Ob As MyCercle = Me.Item(AIDByCat(J))
                        If Not Me.mInterval.mLegends(I).IsSymbole Then
                            Ob.mBack = CType(Me.mInterval.mLegends(I).mLeg.mBack.Clone, MyPathBackground)
                            Ob.mPuceSchema = Nothing
                        Else
                            Ob.mBack.GetProprietesFromBackground(Me.mBack)
                            If Not Me.mInterval.mLegends(I).mSymbole Is Nothing Then
                                Ob.mPuceSchema = CType(Me.mInterval.mLegends(I).mSymbole.Clone, MyPuce)
                            Else
                                Ob.mPuceSchema = New MyPuce
                            End If
                        End If

                    Next
                    Me.mInterval.Stat.AddValue(Arri)
                    Me.mInterval.mLegends.Item(I).Stat.AddValue(Arrv)
                End If
            Next

            ' Missing circles are styled after all classes, with the missing-value symbol or
            ' BackManquant.
            For Each S As MyCercle In Me.List
                If S.mIsMissing Then
                    If Me.mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        S.mBack.GetProprietesFromBackground(Me.mBack)
                        If Not Me.mInterval.SymboleSchemaManquant Is Nothing Then
                            S.mPuceSchema = CType(Me.mInterval.SymboleSchemaManquant.Clone, MyPuce)
                        Else
                            S.mPuceSchema = New MyPuce
                        End If

                    Else
                        S.mBack = CType(Me.mInterval.BackManquant.Clone, MyPathBackground)
                        S.mPuceSchema = Nothing
                    End If
                End If
            Next
            ' The distribution of class indexes gathered above becomes the interval set's Tableau.
            Me.mInterval.Tableau = Me.mInterval.Stat.TVal
        End Sub


        ''' <summary>
        ''' Returns the non-missing values in list order; for values 4, missing, 7 it returns {4,
        ''' 7}. With no value at all it returns a one-element array holding 0, never an empty one.
        ''' </summary>
        Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
            Dim VVerifie As Integer = Me.GetNbNonMissing
            Dim Vv() As Double
            If VVerifie > 0 Then
                ReDim Vv(VVerifie - 1)
            Else
                ReDim Vv(0)
            End If
            Dim iV As Integer = 0
            For Each S As MyCercle In Me.List
                If Not S.mIsMissing Then
                    Vv(iV) = S.mValeur
                    iV += 1
                End If
            Next
            Return Vv
        End Function
        ''' <summary>
        ''' Counts circles with a usable value; GetVecteurValeur sizes its array from this count.
        ''' </summary>
        Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
            'Renvoi le nombre d'objets dont la valeur n'est pas manquante
            'par rapport à la variable de classement
            '------------------------------------------------------------------------------
            Dim VVerifie As Integer = 0
            For Each S As MyCercle In Me.List
                If Not S.mIsMissing Then
                    VVerifie += 1
                End If
            Next
            Return VVerifie
        End Function

        ''' <summary>
        ''' Builds n classes at equal percentage steps: with n = 4 the percentage bounds are {0,
        ''' 0.25, 0.5, 0.75, 1.01}. The values are sorted, handed to SetIntervalle as percentage
        ''' bounds, and the circles restyled.
        ''' </summary>
        Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements IDiscretisable.CreeClasseAutomatiques
            Dim V() As Double = Me.GetVecteurValeur
            Array.Sort(V)
            Dim VR() As Double
            Dim VBPCT() As Double
            ReDim VR(n)
            ReDim VBPCT(n)
            VR(0) = Stats.Min(V)
            VBPCT(0) = 0
            For I As Integer = 1 To n - 1
                VBPCT(I) = I / n
                VR(I) = Stats.Quartile(V, I / n)
            Next
            VBPCT(n) = 1.01
            VR(n) = Stats.Max(V) + 1
            '--Création de l'intervalle--------------
            Me.mInterval.SetIntervalle(V, VBPCT, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub

        ''' <summary>
        ''' Bpct is modified in place, first entry forced to 0 and last to 1.01, so the caller's
        ''' array changes too. Fewer than two values exits without changes; since GetVecteurValeur
        ''' returns one element when nothing is available, that case exits here as well.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Exit Sub
            Dim V() As Double = Me.GetVecteurValeur
            If V.Length < 2 Then Exit Sub
            Array.Sort(V)

            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01

            '--Création de l'intervalle--------------
            Me.mInterval.SetIntervalle(V, Bpct, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub

        ''' <summary>
        ''' Same as the previous overload, with explicit value bounds BVal passed alongside the
        ''' percentage bounds.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Exit Sub
            Dim V() As Double = Me.GetVecteurValeur
            If V.Length < 2 Then Exit Sub
            Array.Sort(V)

            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01

            '--Création de l'intervalle--------------
            Me.mInterval.SetIntervalle(V, Bpct, BVal, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub

        ''' <summary>
        ''' Builds classes from a predefined profile such as Q6, which SetValeurVar uses when a
        ''' variable has no classes yet.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As MyIntervals.ProfilIntervalle) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            Dim V() As Double = Me.GetVecteurValeur
            If V.Length < 2 Then Exit Sub
            Array.Sort(V)

            '--Création de l'intervalle--------------
            Me.mInterval.SetIntervalle(V, Profil)
            Me.AppliquerIntervallesSansRedraw()
        End Sub

        ''' <summary>
        ''' Runs the class dialog and reapplies the result. It refuses when every value is missing
        ''' or the variable is of character type, each time with a message, and returns False (the
        ''' Boolean default for Exit Function) in those cases, when no variable is selected, or on
        ''' Cancel. On OK it rebuilds the classes, applies the chosen scheme, redraws with a
        ''' two-step progress bar and returns True.
        ''' </summary>
        Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile
            Dim ND As IDiscretisable = Me
            Dim Message As String = "Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbCrLf & _
            "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux du groupe de polygônes."
            Dim Message2 As String = "Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbCrLf & _
            "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbCrLf & _
            "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbCrLf & _
            "puis resélectionner votre variable catégoriel comme variable d'analyse."

            Dim Message3 As String = ""
            If ND.IsAllMissingValues Then
                MsgBox(Message, MsgBoxStyle.Exclamation, "Avertissement")
                Exit Function
            Else
                Dim Var As MyVariable = ND.Variables(ND.ValeurIndex)
                '-----Impossible de discrétiser qui si elle n'est pas numérique
                If Var Is Nothing Then Exit Function

                If Var.mType = Parseur.MyVariable.TypeDeVariable.C Then
                    MsgBox(Message2, MsgBoxStyle.Exclamation, "Avertissement")
                    Exit Function
                Else

                    Dim NC As New Formes.Discretisation.NbClasses(oC.mP, ND.Intervals, ND.GetVecteurValeur, ND.ShemaDeCouleurs, ND.ShemaDePuces, ND.TypeDeSchema)

                    If NC.ShowDialog() = DialogResult.OK Then
                        NC.Visible = False
                        '---ProfilIntervalle
                        '----------------------------
                        Dim Qt As MyIntervals.ProfilIntervalle = NC.mInter.Profil
                        ' A custom profile uses value bounds when the dialog's value option is
                        ' checked, percentage bounds otherwise; profiles Q4 to Q7 go through the
                        ' profile overload, and any other profile leaves the classes as they were.
                        If Qt = MyIntervals.ProfilIntervalle.Personalisé Then
                            If NC.IsValeur.Checked Then
                                ND.CreeClasseQuartilesSansRedraw(NC.mInter.GetBornesPCT, NC.mInter.GetBornesValeurs)
                            Else
                                ND.CreeClasseQuartilesSansRedraw(NC.mInter.GetBornesPCT())
                            End If
                        ElseIf Qt = MyIntervals.ProfilIntervalle.Q7 Or Qt = MyIntervals.ProfilIntervalle.Q6 _
                            Or Qt = MyIntervals.ProfilIntervalle.Q5 Or Qt = MyIntervals.ProfilIntervalle.Q4 Then
                            ND.CreeClasseQuartilesSansRedraw(Qt)
                        End If

                        '---Type de schéma: Couleur/puces/bordures
                        '-------------------------------------
                        Select Case NC.mTypeSchema
                            Case TypeDeSchemaEnum.Couleurs
                                If Schemas.MySchemaCouleurs.NomExist(NC.SchCoul.Text) Then
                                    ND.ShemaDeCouleurs = NC.SchCoul.Text
                                    Me.OuvreSchemaCouleur(NC.SchCoul.Text, False, NC.IsInvCol.Checked)
                                End If
                            Case TypeDeSchemaEnum.Puces
                                If Schemas.MySchemaPuces.NomExist(NC.SchCoul.Text) Then
                                    ND.ShemaDePuces = NC.SchCoul.Text
                                    Me.OuvreSchemaPuce(NC.SchCoul.Text, False, NC.IsInvCol.Checked)
                                End If
                        End Select

                        oC.onInitialiseProgressBar(2)
                        oC.onDemarreProgress()

                        '----On reinitialise les valeurs
                        Me.Redraw()
                        Me.oC.RedrawBMPFinal()
                        oC.onFinProgress()
                        Me.oC.Invalidate()

                        NC.Close()
                        Return True
                    Else
                        '---On ferme l'objet sans rien faire
                        NC.Close()
                        Return False
                    End If
                End If
            End If
        End Function
#End Region

#Region "Quadtree"

        ''' <summary>
        ''' Builds a fresh quadtree holding every circle, replacing any previous one, with geometry
        ''' opened around the inserts.
        ''' </summary>
        Public Sub ReBuildSpatialIndex() Implements IAttributable.ReBuildSpatialIndex

            Me.mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)

            Me.OpenPTS()
            For I As Integer = 0 To Me.List.Count - 1
                Me.mTreeQuad.Insert(CType(Me.Item(I), IQuadObject))
            Next
            Me.OpenPTS()


        End Sub

        ''' <summary>
        ''' Rebinds the parent map first. Without an index it builds a full one; otherwise the new
        ''' index keeps only the circles the old index returns for VisibleReelBounds. Circles
        ''' outside stay in the list but leave the index, so SelectRegion and the drawing methods no
        ''' longer find them until the next full rebuild.
        ''' </summary>
        Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements IAttributable.ReBuildSpatialIndex

            '----On replace le parent
            Me.SetParentCarte(CType(Cs, MyCartes))

            '---On commence par vérifier si on ne reconstruit pas tout
            If Me.mTreeQuad Is Nothing Then
                Me.ReBuildSpatialIndex()
            Else

                '---Sinon, on ne garde que les objets contenus dans le rectangle de la fenêtre.
                Dim mNTR As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)

                Dim Arr As List(Of IQuadObject)
                Arr = Me.mTreeQuad.Query(VisibleReelBounds)
                '----On travaille d'abord avec les objets visibles
                '-------------------------------------------
                Me.OpenPTS()
                Dim Piliers As MyCercle
                For I As Integer = 0 To Arr.Count - 1
                    Piliers = CType(Arr(I), MyCercle)
                    mNTR.Insert(Piliers)
                Next
                Me.mTreeQuad = mNTR
            End If
        End Sub

        Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject) Implements IAttributable.TreeQuadIndex
            Get
                Return Me.mTreeQuad
            End Get
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                Me.mTreeQuad = value
            End Set
        End Property

#End Region

#End Region

#Region "Calque ICoucheMSH"
        Public Sub OrienteClockWise() Implements IAttributable.OrienteClockWise
        End Sub


        ''' <summary>
        ''' Runs only when a table is attached; after the table is pointed at the new .selrazo and
        ''' FichierSourceMSH at the new .msh, ClosePTS and OpenPTS make MSH read the new path.
        ''' </summary>
        Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche

            '----NewPath contient le path de la table
            '----On essaye de charger le fichier de formes associé

            Dim NewPathSelrazo As String = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
            ' NewPath must end with a four-character extension such as ".tab". Example:
            ' "D:\c\a.tab" gives "D:\c\a.selrazo" and "D:\c\a.msh". Shorter paths throw.
            Dim NewPathMSH As String = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
            If Not Me.TableSELRAZO Is Nothing Then

                Me.TableSELRAZO.Fichier = NewPathSelrazo
                Me.FichierSourceMSH = NewPathMSH
                Me.ClosePTS()
                Me.OpenPTS()
            End If

        End Sub


        ''' <summary>
        ''' Lists every calque name the layer may own, built from the upper-cased layer name: for
        ''' layer "Villes", "CERCLES VILLES", "DIAGRAMMES DU CERCLES VILLES" and so on, plus the ID
        ''' of each label owned by this object. Circle labels whose parent has the same layer name
        ''' are re-parented to this object on the way, so the function also changes label ownership.
        ''' </summary>
        Public Function GetListeCalques() As Config.MyStringArray Implements IAttributable.GetListeCalques
            Dim SNomTAb As String
            Dim A As New Config.MyStringArray
            SNomTAb = Me.NomCouche.ToUpper
            A.Add("CERCLES".ToUpper & " " & SNomTAb)
            A.Add("ICONES DES CERCLES".ToUpper & " " & SNomTAb)
            A.Add("LEGENDES DU CERCLES " & SNomTAb)

            'Calque des diagrammes
            A.Add("DIAGRAMMES DU CERCLES " & SNomTAb)
            A.Add("ETIQUETTES DES CERCLES".ToUpper & " " & SNomTAb)
            A.Add("ANALYSE DES CERCLES".ToUpper & " " & SNomTAb)
            A.Add("RAPPORT STAT DES CERCLES".ToUpper & " " & SNomTAb)

            '----On inclut tous les calques des étiquettes de la couche
            Dim E As DictionaryEntry
            Dim ET As MyEtiquette
            Dim Inter As IEtiquettable
            For Each E In Me.oC.mEtiquettes
                ET = CType(E.Value, MyEtiquette)
                If TypeOf ET Is MyCercleEtiquette AndAlso ET.ParentObjet.NomCouche = Me.NomCouche Then ET.ParentObjet = Me
                Inter = ET.ParentObjet
                If Inter Is Me Then
                    A.Add(ET.ID)
                End If
            Next
            Return A
        End Function

        ''' <summary>
        ''' Removes from the map's ListeBMP each listed calque that is present; dock manager entries
        ''' for legends are not touched here.
        ''' </summary>
        Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
            Dim SNomTAb As String

            SNomTAb = Me.NomCouche.ToUpper
            Dim A As Config.MyStringArray = Me.GetListeCalques()
            Dim Calq As Integer
            For Calq = 0 To A.Count - 1
                If Me.oC.ListeBMP.Contains(A(Calq)) Then
                    Me.oC.ListeBMP.Remove(A(Calq))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Scales border widths by R, the layer template first and then each circle: a width of 2
        ''' with R = 1.5 becomes 3. The shared utility then applies the rest of the rescaling.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            Dim B As MyBordReseau = Me.mBack.Bord
            B.DWidth1 = CType((B.DWidth1 * R), Single)

            For Each C As MyCercle In Me
                B = C.mBack.Bord
                B.DWidth1 = CType((B.DWidth1 * R), Single)
            Next
            Utilities.MyIAttributableUtilities.ChangeRapportObjects(Me, R)
        End Sub

        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements IAttributable.ChangeRapportObjectsNonMovable
            Utilities.MyIAttributableUtilities.ChangeRapportObjectsNonMovable(Me, R)
        End Sub

        ''' <summary>
        ''' The setter always calls SetVisible, but asks it to redraw only when the value actually
        ''' changed and Redraw is True.
        ''' </summary>
        Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
            Get
                Return Me.mIsCoucheVisible
            End Get
            Set(ByVal Value As Boolean)
                Dim BRedraw As Boolean = False
                If mIsCoucheVisible <> Value Then
                    Me.mIsCoucheVisible = Value
                    '----On redessine si cela est demandé par le paramètre de la fonction
                    If Redraw Then BRedraw = True
                End If
                Me.SetVisible(BRedraw)
            End Set
        End Property

        ''' <summary>
        ''' Copies mIsCoucheVisible onto each listed calque present in ListeBMP, with RedrawChanged
        ''' set False before and True after the Visible change.
        ''' </summary>
        Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
            Dim SNomTAb As String

            SNomTAb = Me.NomCouche.ToUpper
            Dim A As Config.MyStringArray = Me.GetListeCalques()
            Dim Calq As Integer
            For Calq = 0 To A.Count - 1
                If Me.oC.ListeBMP.Contains(A(Calq)) Then
                    Me.oC.ListeBMP.Item(A(Calq)).RedrawChanged = False
                    Me.oC.ListeBMP.Item(A(Calq)).Visible = Me.mIsCoucheVisible
                    Me.oC.ListeBMP.Item(A(Calq)).RedrawChanged = True
                End If
            Next
            If Redraw Then
                Me.oC.RedrawBMPFinal()
                Me.oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Union of the map-space bounds of every circle whose bounds have non-zero width and
        ''' height; returns Nothing when there is no parent map or no such circle.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF Implements IAttributable.GetCarteBounds
            Dim R As MyRectangleF
            Dim C As MyCercle

            If Me.oC IsNot Nothing Then
                For Each C In Me.List
                    Dim BN As MyRectangleF = C.GetCarteBounds
                    If Not (BN.Width = 0 Or BN.Height = 0) Then
                        If R Is Nothing Then
                            R = BN
                        Else
                            R.Union(BN)
                        End If
                    End If
                Next
            End If
            Return R
        End Function
        ''' <summary>
        ''' Same union as GetCarteBounds, over each circle's real-world Bounds.
        ''' </summary>
        Public Function GetReelBounds() As MyRectangleF Implements IAttributable.GetReelBounds
            Dim R As MyRectangleF
            Dim C As MyCercle
            If Me.oC IsNot Nothing Then
                For Each C In Me.List
                    Dim BN As MyRectangleF = C.Bounds
                    If Not (BN.Width = 0 Or BN.Height = 0) Then
                        If R Is Nothing Then
                            R = BN
                        Else
                            R.Union(BN)
                        End If
                    End If
                Next
            End If
            Return R
        End Function
        ''' <summary>
        ''' Reads both limits from the zoom dialog on OK; callers redraw if they need to.
        ''' </summary>
        Public Function SetZoomProprietes() As Boolean Implements IAttributable.SetZoomProprietes


            Dim ZP As New Formes.Proprietes.ZoomProprietes(Me)


            If ZP.ShowDialog = DialogResult.OK Then
                Me.ZoomLimiteSup = Convert.ToDouble(ZP.ZoomSup.Value)
                Me.ZoomLimiteInf = Convert.ToDouble(ZP.ZoomInf.Value)
                Return True
            End If
            Return False
        End Function
        Public Property ZoomLimiteSup() As Double Implements ICalque.ZoomLimiteSup
            Get
                Return Me.mZoomLimiteSup
            End Get
            Set(ByVal Value As Double)
                Me.mZoomLimiteSup = Value
            End Set
        End Property
        Public Property ZoomLimiteInf() As Double Implements ICalque.ZoomLimiteInf
            Get
                Return Me.mZoomLimiteInf
            End Get
            Set(ByVal Value As Double)
                Me.mZoomLimiteInf = Value
            End Set
        End Property

        ''' <summary>
        ''' mIDIndex is stored as Single; CInt converts it for callers.
        ''' </summary>
        Public Property IDIndex() As Integer Implements ICoucheMSH.IDIndex
            Get
                Return CInt(Me.mIDIndex)
            End Get
            Set(ByVal Value As Integer)
                Me.mIDIndex = Value
            End Set
        End Property

        Public Property TableSELRAZO() As MyTable Implements ICoucheMSH.TableSELRAZO
            Get
                Return Me.TaSELRAZO
            End Get
            Set(ByVal Value As MyTable)
                Me.TaSELRAZO = Value
            End Set
        End Property

        Public Property Graphs() As MyGraphs Implements ICoucheMSH.Graphs, IDiscretisable.Graphs
            Get
                Return Me.mGraphs
            End Get
            Set(ByVal Value As MyGraphs)
                Me.mGraphs = Value
            End Set
        End Property

        Public Property ValueType() As TypeValeur Implements ICoucheMSH.ValueType, IDiscretisable.ValueType
            Get

                Return Me.mValueType
            End Get
            Set(ByVal Value As TypeValeur)
                Me.mValueType = Value
            End Set
        End Property

        ''' <summary>
        ''' Returns the 1-based row numbers of the table rows for which the parser evaluates Phrase
        ''' to 1: the parser receives the table's variables once, then each row's text, and Calcule
        ''' is run row by row. The table is closed afterwards; without a table the list is empty.
        ''' </summary>
        Public Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements IAttributable.GetArrayIndexFromSelection

            If Me.TableSELRAZO IsNot Nothing Then
                Dim Vars As Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
                Dim VP As New Parseur.ClasseParseur
                VP.PasseVariables(Vars, Me.TableSELRAZO.EncodeIN)

                VP.Phrase = Phrase
                Dim Arr As New ArrayList
                Dim J As Integer
                Dim LigneText() As String

                For J = 1 To Me.TableSELRAZO.N
                    LigneText = Me.TableSELRAZO.RecupLigneTexte(J)
                    VP.PasseValues(LigneText)
                    VP.Calcule()
                    If VP.Resultat = 1 Then
                        Arr.Add(J)
                    End If
                Next
                Me.TableSELRAZO.CloseTable()
                Return Arr
            End If
            Return New ArrayList
        End Function

        Public Sub ClearVariables() Implements IAttributable.ClearVariables
            Me.Vars.Clear()
        End Sub


        ''' <summary>
        ''' Reloads the attribute table and rebinds the layer's variables to it by name. The names
        ''' of the current identifier, value and radius variables are taken from Vars at their old
        ''' indexes, each is reported to the panel (errors ignored), and its index is looked up
        ''' again in the reloaded table. Example: "CODE" at index 2 before and at index 4 in the new
        ''' file gives mIDIndex 4.
        ''' </summary>
        Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind

            Dim NomVarIDIndex As String
            Dim NomVarValeur As String
            Dim NomVarRayon As String
            If Me.TableSELRAZO IsNot Nothing Then

                ' The table is closed and its Fichier reassigned to the same path before any
                ' variable name is looked up in it.
                Me.TableSELRAZO.CloseTable()
                Me.TableSELRAZO.Fichier = Me.TableSELRAZO.Fichier
                Dim IndID As Integer = CInt(Me.mIDIndex)
                Dim IndVal As Integer = Me.mValeurIndex
                Dim IndRayon As Integer = Me.mRayonIndex
                ' The value type is saved now because SetValeurIndex and SetCategorieIndex below
                ' can change ValueType.
                Dim TypeValeurT As TypeValeur = Me.ValueType


                NomVarIDIndex = ""
                NomVarValeur = ""
                NomVarRayon = ""

                '----On sauvegarde les noms des variables actives----------
                '-------------------------------------------
                If IndID >= 0 And Me.Vars.Count > IndID Then
                    NomVarIDIndex = Me.Vars.Item(IndID).Nom
                    Try
                        Me.oC.mP.onChangeID(NomVarIDIndex)
                    Catch ex As Exception
                    End Try
                    Me.mIDIndex = Me.TableSELRAZO.mVariables.IndiceVariable(NomVarIDIndex)
                End If

                If IndVal >= 0 Then
                    NomVarValeur = Me.Vars.Item(IndVal).Nom
                    Try
                        Me.oC.mP.onChangeValeur(NomVarValeur)
                    Catch ex As Exception
                    End Try
                    Me.mValeurIndex = Me.TableSELRAZO.mVariables.IndiceVariable(NomVarValeur)

                End If
                If IndRayon >= 0 Then
                    NomVarRayon = Me.Vars.Item(IndRayon).Nom
                    Try
                        Me.oC.mP.onChangeRayonCercleVar(NomVarRayon)
                    Catch ex As Exception

                    End Try
                    Me.mRayonIndex = Me.TableSELRAZO.mVariables.IndiceVariable(NomVarRayon)


                End If

                '-------------------------------------
                '-----On retrie les variables
                '-------------------
                '---On remet les variables
                '---Il faut savoir que l'ordre des variables est important

                Dim VarsT As MyVariables = CType(Me.Vars.Clone, MyVariables)
                Me.Vars.Clear()
                Me.Vars = New MyVariables
                Me.Vars.AddImport(Me.TableSELRAZO.VariablesAttributs)
                Me.Vars.SetProprietes(VarsT)
                VarsT.Dispose()

                '----On remet les variables par defaut----------
                '-------------------------------------------
                Me.SetIDIndex(CInt(Me.mIDIndex))


                If Me.mValeurIndex > -1 Then
                    If TypeValeurT = TypeValeur.Numerique Then
                        Me.SetValeurIndex(Me.mValeurIndex)
                    Else
                        Me.SetCategorieIndex(Me.mValeurIndex)
                    End If
                Else
                    ' With no classification, SetValeurIndex(-1) still refreshes every circle's
                    ' value from index -1.
                    Me.SetValeurIndex(Me.mValeurIndex)
                End If
                '----On remet les variables par defaut----------
                '-------------------------------------------
                Me.SetVarRayonIndex(Me.mRayonIndex)
                ' The stored classes are reapplied to the rebound values, by numeric interval or
                ' by category.
                If Me.mInterval.Count > 0 Then
                    If Me.ValueType = TypeValeur.Numerique Then
                        '----On recalcule les intervals
                        Me.AppliquerIntervallesSansRedraw()

                    ElseIf Me.ValueType = TypeValeur.Categorielle Then

                        '----On recalcule les intervals
                        Me.AppliquerCategoriesSansRedraw()
                    End If
                End If
                Me.TableSELRAZO.CloseTable()

                If Redessine Then
                    Me.Redraw()
                    Me.oC.RedrawBMPFinal()
                End If

                ' The map is invalidated even without Redessine, repainting the calques already
                ' stored.
                Me.oC.Invalidate()
            End If
        End Sub
        Public Sub InitVariables(ByVal Vars As Parseur.MyVariables) Implements IAttributable.InitVariables
            Me.Vars.AddImport(Vars)
        End Sub

        ''' <summary>
        ''' Adds a column by rewriting the whole table: the variable is appended to the table's
        ''' attribute list, every row is copied into a temporary .selrazo with one more cell, the
        ''' temporary file replaces the original and is deleted, and Vars is reloaded. Does nothing
        ''' without a table.
        ''' </summary>
        Public Sub AddVariable(ByVal Var As Parseur.MyVariable) Implements IAttributable.AddVariable
            '---Remet en place les variables
            '-------------------------------------
            If Me.TableSELRAZO Is Nothing Then Exit Sub
            '---Pour ajouter une variable, il faut modifier la table SELRAZO associée
            '---Créer une identique dans un dossier Temp
            '---La remplir et l'écraser
            Dim VTA As Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
            VTA.Add(Var)

            Dim TBS As New MyTable
            TBS.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_TempModif", "selrazo")
            TBS.InitTab(VTA)
            TBS.mVariables = CType(VTA.Clone, Parseur.MyVariables)
            Dim I As Integer
            Dim LigneText() As String
            For I = 1 To Me.TableSELRAZO.N
                LigneText = Me.TableSELRAZO.RecupLigneTexte(I)
                ' ReDim Preserve extends each row to the new column count, for example from 5 to 6
                ' cells, leaving the new cell without a value.
                ReDim Preserve LigneText(VTA.Count - 1)
                VTA.SetValues(LigneText)
                TBS.RempliTab(VTA, True)
            Next
            TBS.RempliFin()
            TBS.CloseTable()

            '----Il faut vider le bmp
            '-----------------------------
            Me.TableSELRAZO.CloseTable()

            File.Copy(TBS.Fichier, Me.TableSELRAZO.Fichier, True)
            File.Delete(TBS.Fichier)
            Me.TableSELRAZO.CloseTable()
            Me.TableSELRAZO.Fichier = Me.TableSELRAZO.Fichier

            '----------Mise à jour des Variables

            Me.Variables.Dispose()
            Me.Variables.AddImport(Me.TableSELRAZO.VariablesAttributs)

        End Sub

        ''' <summary>
        ''' Renames only the layer's Vars entry; the file's own column name is not changed here.
        ''' </summary>
        Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
            If Me.TaSELRAZO IsNot Nothing Then
                Me.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
                If Me.Vars.VariableExiste(OldVar) Then
                    Dim Indice As Integer = Me.Vars.IndiceVariable(OldVar)
                    Me.Vars.Item(Indice).Nom = NewVar
                End If
            End If
        End Sub

        ''' <summary>
        ''' Refreshes one variable's format, type, label and length from the table's definition and
        ''' redraws, only when the name exists both in Vars and in the table.
        ''' </summary>
        Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
            If Me.TaSELRAZO IsNot Nothing Then
                Me.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
                If Me.Vars.VariableExiste(NomVar) Then

                    Dim V As Parseur.MyVariable
                    Dim VOR As MyVariable = Me.Vars.Variable(NomVar)
                    Dim VT As Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
                    V = VT.Variable(NomVar)
                    If Not V Is Nothing And Not VOR Is Nothing Then
                        VOR.mFormat = V.mFormat
                        VOR.mType = V.mType
                        VOR.Label = V.Label
                        VOR.Longueur = V.Longueur

                        Me.Redraw()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' The index is always stored, but circles are updated only for 0 or more, so -1 leaves
        ''' each circle's identifier as it was.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheMSH.SetIDIndex, IAttributable.SetIDIndex
            Me.mIDIndex = Index
            If Index >= 0 Then
                Dim C As MyCercle
                For Each C In Me.List
                    C.SetIDIndex(Index)
                Next
            End If
        End Sub

        ''' <summary>
        ''' A holds 1-based table rows; each is mapped to its circle and then to that circle's list
        ''' position in the panel's selection. Rows without a circle are skipped, and the selected
        ''' data are shown only when something was selected.
        ''' </summary>
        Public Sub SetResultatRechercheMultiple(ByVal A As Data.Database.Index.MyRowIDArray) Implements IAttributable.SetResultatRechercheMultiple
            Me.oC.mP.mSelectedIDs.Clear()
            Dim IS1 As Integer
            For IS1 = 0 To A.Count - 1
                Dim I As MyCercle = CType(Me.ItemByPositionDansFichier(A(IS1)), MyCercle)
                If I IsNot Nothing Then
                    Me.oC.mP.mSelectedIDs.Add(Me.IndexOf(I))
                End If
            Next
            Me.oC.Invalidate()
            If Me.oC.mP.HasSelection Then
                Me.oC.mP.VisualiserDonneesSelection()
            End If
        End Sub
        ''' <summary>
        ''' Ignored when the layer is empty, has no table, or the name is unknown.
        ''' </summary>
        Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
            If Me.Count > 0 And Me.TableSELRAZO IsNot Nothing Then
                If Me.Vars.VariableExiste(NomVar) Then
                    Dim Indice As Integer = Me.Vars.IndiceVariable(NomVar)
                    Me.SetIDIndex(Indice)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Toggles whether a numeric variable is shown in the diagrams (Forced sets it on instead),
        ''' recomputes statistics and optionally redraws; a character variable only shows a message.
        ''' </summary>
        Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
            If Me.Count > 0 And Me.TableSELRAZO IsNot Nothing Then
                If Me.Vars.VariableExiste(NomVar) Then
                    Dim V As MyVariable = Me.Vars.Variable(NomVar)
                    If Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                        If Not Forced Then
                            V.IsVariableSupplementaire = Not V.IsVariableSupplementaire
                        Else
                            V.IsVariableSupplementaire = True
                        End If
                        '----On calcule les variables Stats-----
                        '---------------------------------------
                        Me.CalculeSTATS()
                        If Redessine Then
                            Me.Redraw()
                            Me.oC.RedrawBMPFinal()
                        End If
                        '----On relance la création des Cercles
                        '---------------------------------------
                        Me.OpenPaths()
                        Me.oC.Invalidate()
                    Else
                        MsgBox("La variable " & NomVar & " est de type caractère. Elle ne peut pas être représentée par des diagrammes", MsgBoxStyle.Information, "Diagrammes")
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Makes NomVar the numeric classification variable. SetValeurIndex runs before the name is
        ''' checked. For a numeric variable the legend receives a clone of it, existing classes keep
        ''' their bounds with the new values through ChangeTableau, and a layer without classes gets
        ''' the Q6 profile. The scheme of the current kind is then reopened, never inverted. A
        ''' character variable is handed to SetCategorieVar.
        ''' </summary>
        Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
            Dim Indice As Integer = Me.Vars.IndiceVariable(NomVar)
            Me.SetValeurIndex(Indice)
            If Me.Vars.VariableExiste(NomVar) Then
                If Parseur.MyVariable.IsTypeNumeric(Me.Vars.Variable(NomVar).mType) Then
                    Me.ValueType = TypeValeur.Numerique
                    Me.mInterval.mLegends.Var = CType(Me.Vars.Item(Indice).Clone, MyVariable)
                    Me.mInterval.mLegends.LabelValeur = Me.mInterval.mLegends.Var.Label
                    '--Création de l'intervalle--------------
                    If Me.mInterval.Count > 0 Then
                        Me.mInterval.ChangeTableau(Me.GetVecteurValeur)
                    Else
                        Me.CreeClasseQuartilesSansRedraw(MyIntervals.ProfilIntervalle.Q6)
                    End If
                    If Me.mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        Me.mInterval.IsSymbole = True
                        Me.OuvreSchemaPuce(Me.mSchemaPuce, Redessine, False)
                    ElseIf Me.mTypeDeSchema = TypeDeSchemaEnum.Couleurs Then
                        Me.mInterval.IsSymbole = False
                        Me.OuvreSchemaCouleur(Me.mSchemaCouleur, Redessine, False)
                    ElseIf Me.mTypeDeSchema = TypeDeSchemaEnum.Bordures Then
                        Me.mInterval.IsSymbole = False
                        Me.OuvreSchemaBordure(Me.mSchemaBordure, Redessine, False)
                    End If


                ElseIf Me.Vars.Variable(NomVar).mType = Parseur.MyVariable.TypeDeVariable.C Then
                    Me.SetCategorieVar(NomVar, Redessine, IsMessage)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Makes NomVar the categorical classification variable. ClearValeurs(False) resets every
        ''' circle first, then a new MyIntervals is built from this layer and the variable name, the
        ''' legend receives a clone of the variable, and the scheme of the current kind is reopened,
        ''' which applies the categories.
        ''' </summary>
        Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar

            Dim Indice As Integer = Me.Vars.IndiceVariable(NomVar)
            '----On initialise les valeurs à 0 avant d'appliquer une nouvelle variable
            Me.ClearValeurs(False)
            Me.SetCategorieIndex(Indice)
            If Me.Vars.VariableExiste(NomVar) Then
                Me.ValueType = TypeValeur.Categorielle
                '---Création des intervalles de catégories


                Me.mInterval.Clear()
                Me.mInterval = New MyIntervals(Me, NomVar, IsMessage)


                Me.mInterval.mLegends.Var = CType(Me.Vars.Item(Indice).Clone, MyVariable)
                Me.mInterval.mLegends.LabelValeur = Me.mInterval.mLegends.Var.Label
                If Me.mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                    Me.mInterval.IsSymbole = True
                    Me.OuvreSchemaPuce(Me.mSchemaPuce, Redessine, False)
                ElseIf Me.mTypeDeSchema = TypeDeSchemaEnum.Couleurs Then
                    Me.mInterval.IsSymbole = False
                    Me.OuvreSchemaCouleur(Me.mSchemaCouleur, Redessine, False)
                ElseIf Me.mTypeDeSchema = TypeDeSchemaEnum.Bordures Then
                    Me.mInterval.IsSymbole = False
                    Me.OuvreSchemaBordure(Me.mSchemaBordure, Redessine, False)
                End If

            End If
        End Sub


#Region "Schemas de bordures"
        Public Sub OuvreSchemaBordure(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaBordure
            '----Si le schéma existe, on remet l'échelle à zéro
            If Schemas.MySchemaBordures.NomExist(NomSchema) Then
                Dim S As Schemas.MySchemaBordures
                S = Schemas.MySchemaBordures.Open(NomSchema)
                If Not S Is Nothing Then
                    Intervals.IsSymbole = False
                    mTypeDeSchema = TypeDeSchemaEnum.Bordures


                    '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs

                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - I < Intervals.Count Then
                                Intervals.mLegends.Item(S.Count - 1 - I).mLeg.mBack.Back.IsBack = False
                                Intervals.mLegends.Item(S.Count - 1 - I).mLeg.mBack.Bord = DirectCast(S.Item(I).mBord.Clone, MyBordReseau)
                                Intervals.mLegends.Item(S.Count - 1 - I).IsSymbole = False
                            End If
                        Else
                            If Intervals.mLegends.Count > I Then
                                Intervals.mLegends.Item(I).mLeg.mBack.Back.IsBack = False
                                Intervals.mLegends.Item(I).mLeg.mBack.Bord = DirectCast(S.Item(I).mBord.Clone, MyBordReseau)
                                Intervals.mLegends.Item(I).IsSymbole = False
                            End If
                        End If
                    Next

                    ' When the scheme has no spare entry, classes beyond its length take the
                    ' layer's own border in both orders, and the missing style keeps its previous
                    ' border.
                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            Intervals.BackManquant.Back.IsBack = False
                            Intervals.BackManquant.Bord = DirectCast(S.Item(S.Count - Intervals.Count - 1).mBord.Clone, MyBordReseau)
                        Else
                            Intervals.BackManquant.Back.IsBack = False
                            Intervals.BackManquant.Bord = DirectCast(S.Item(Intervals.Count).mBord.Clone, MyBordReseau)
                        End If

                    Else
                        For I = S.Count To Intervals.Count - 1

                            If Inverse Then
                                Intervals.mLegends.Item(I).mLeg.mBack.Back.IsBack = False
                                Intervals.mLegends.Item(I).mLeg.mBack.Bord = DirectCast(Me.mBack.Bord.Clone, MyBordReseau)
                            Else

                                Intervals.mLegends.Item(I).mLeg.mBack.Back.IsBack = False
                                Intervals.mLegends.Item(I).mLeg.mBack.Bord = DirectCast(Me.mBack.Bord.Clone, MyBordReseau)
                            End If
                        Next
                    End If
                    ' The name actually opened is recorded, so a later SetValeurVar reopens the
                    ' same scheme.
                    Me.mSchemaBordure = S.Nom

                End If
            Else
                Me.OuvreSchemaBordure(0)
            End If
            '                     --------------------------------
            '---On remet l'échelle de couleurs à zéro
            '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs

            If Intervals.Count > 0 Then
                If Me.ValueType = TypeValeur.Numerique Then
                    '----On recalcule les intervals
                    Me.AppliquerIntervallesSansRedraw()


                ElseIf Me.ValueType = TypeValeur.Categorielle Then

                    '----On recalcule les intervals
                    Me.AppliquerCategoriesSansRedraw()

                End If
            End If

            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Me.Redraw()
                Me.oC.RedrawBMPFinal()
                oC.onFinProgress()
                Me.oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Opens the scheme at a position in the scheme list, in normal order only; an out-of-range
        ''' index does nothing. Surplus classes are left as they were and the circles are not
        ''' restyled, which the by-name caller does afterwards.
        ''' </summary>
        Public Sub OuvreSchemaBordure(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaBordure
            Dim A As ArrayList = Schemas.MySchemaBordures.GetListe(False)
            If Index >= 0 And Index < A.Count Then
                Dim S As Schemas.MySchemaBordures = Schemas.MySchemaBordures.Open(CStr(A(CInt(Index))))
                If Not S Is Nothing Then
                    Intervals.IsSymbole = False
                    mTypeDeSchema = TypeDeSchemaEnum.Bordures
                    '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs
                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Intervals.mLegends.Count > I Then
                            Intervals.mLegends.Item(I).mLeg.mBack.Back.IsBack = False
                            Intervals.mLegends.Item(I).mLeg.mBack.Bord = DirectCast(S.Item(I).mBord.Clone, MyBordReseau)
                            Intervals.mLegends.Item(I).IsSymbole = False
                        End If
                    Next

                    If S.Count > Intervals.Count Then
                        Intervals.BackManquant.Back.IsBack = False
                        Intervals.BackManquant.Bord = DirectCast(S.Item(Intervals.Count).mBord.Clone, MyBordReseau)
                    End If
                    Me.mSchemaBordure = S.Nom

                End If
            End If
        End Sub
#End Region

#Region "Schemas de Couleurs"
        ''' <summary>
        ''' Same layout as OuvreSchemaBordure with whole backgrounds: with 5 entries and 3 classes
        ''' in inverted order, classes 2, 1, 0 take entries 2, 3, 4 and BackManquant takes entry 1.
        ''' Classes beyond the scheme length get a clone of the layer template. An unknown name
        ''' falls back to the first scheme.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur
            '----Si le schéma existe, on remet l'échelle à zéro
            If Schemas.MySchemaCouleurs.NomExist(NomSchema) Then
                Dim S As Schemas.MySchemaCouleurs
                S = Schemas.MySchemaCouleurs.Open(NomSchema)
                If Not S Is Nothing Then
                    Intervals.IsSymbole = False
                    mTypeDeSchema = TypeDeSchemaEnum.Couleurs


                    '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs

                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - I < Intervals.Count Then
                                Intervals.mLegends.Item(S.Count - 1 - I).mLeg.mBack = DirectCast(S.Item(I).mBack.Clone, MyPathBackground)
                                Intervals.mLegends.Item(S.Count - 1 - I).IsSymbole = False
                            End If
                        Else
                            If Intervals.mLegends.Count > I Then
                                Intervals.mLegends.Item(I).mLeg.mBack = DirectCast(S.Item(I).mBack.Clone, MyPathBackground)
                                Intervals.mLegends.Item(I).IsSymbole = False
                            End If
                        End If
                    Next

                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            Intervals.BackManquant = DirectCast(S.Item(S.Count - Intervals.Count - 1).mBack.Clone, MyPathBackground)
                        Else
                            Intervals.BackManquant = DirectCast(S.Item(Intervals.Count).mBack.Clone, MyPathBackground)
                        End If

                    Else
                        For I = S.Count To Intervals.Count - 1

                            If Inverse Then
                                Intervals.mLegends.Item(I).mLeg.mBack = DirectCast(Me.mBack.Clone, MyPathBackground)
                            Else

                                Intervals.mLegends.Item(I).mLeg.mBack = DirectCast(Me.mBack.Clone, MyPathBackground)
                            End If
                        Next
                    End If
                    Me.mSchemaCouleur = S.Nom

                End If
            Else
                Me.OuvreSchemaCouleur(0)
            End If
            '                     --------------------------------
            '---On remet l'échelle de couleurs à zéro
            '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs

            If Intervals.Count > 0 Then
                If Me.ValueType = TypeValeur.Numerique Then
                    '----On recalcule les intervals
                    Me.AppliquerIntervallesSansRedraw()


                ElseIf Me.ValueType = TypeValeur.Categorielle Then

                    '----On recalcule les intervals
                    Me.AppliquerCategoriesSansRedraw()

                End If
            End If

            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Me.Redraw()
                Me.oC.RedrawBMPFinal()
                oC.onFinProgress()
                Me.oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' By-position variant for colours: normal order only, surplus classes untouched, circles
        ''' not restyled.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur
            Dim A As ArrayList = Schemas.MySchemaCouleurs.GetListe(False)
            If Index >= 0 And Index < A.Count Then
                Dim S As Schemas.MySchemaCouleurs = Schemas.MySchemaCouleurs.Open(CStr(A(CInt(Index))))
                If Not S Is Nothing Then
                    Intervals.IsSymbole = False
                    mTypeDeSchema = TypeDeSchemaEnum.Couleurs
                    '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs
                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Intervals.mLegends.Count > I Then
                            Intervals.mLegends.Item(I).mLeg.mBack = DirectCast(S.Item(I).mBack.Clone, MyPathBackground)
                            Intervals.mLegends.Item(I).IsSymbole = False
                        End If
                    Next

                    If S.Count > Intervals.Count Then
                        Intervals.BackManquant = DirectCast(S.Item(Intervals.Count).mBack.Clone, MyPathBackground)
                    End If
                    Me.mSchemaCouleur = S.Nom

                End If
            End If
        End Sub
#End Region

#Region "Schemas de Puces"
        ''' <summary>
        ''' Same layout with symbols: empty scheme entries are skipped, the missing-value symbol
        ''' takes its properties from the spare entry through GetProprietesFromPuce, and classes
        ''' beyond the scheme length get a new MyPuce. Sets IsSymbole on the set and on each filled
        ''' class, so AppliquerCategoriesSansRedraw also uses symbols.
        ''' </summary>
        Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            If Schemas.MySchemaPuces.NomExist(NomSchema) Then
                Dim S As Schemas.MySchemaPuces
                S = Schemas.MySchemaPuces.Open(NomSchema)
                If Not S Is Nothing Then
                    Intervals.IsSymbole = True
                    mTypeDeSchema = TypeDeSchemaEnum.Puces

                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - I < Intervals.Count Then
                                If Not S.Item(I) Is Nothing Then
                                    Intervals.mLegends.Item(S.Count - 1 - I).mSymbole = DirectCast(S.Item(I).Clone, MyPuce)

                                    Intervals.mLegends.Item(S.Count - 1 - I).IsSymbole = True
                                End If
                            End If
                        Else
                            If Intervals.mLegends.Count > I Then
                                If Not S.Item(I) Is Nothing Then
                                    Intervals.mLegends.Item(I).mSymbole = DirectCast(S.Item(I).Clone, MyPuce)
                                    Intervals.mLegends.Item(I).IsSymbole = True

                                End If
                            End If
                        End If
                    Next

                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(S.Count - Intervals.Count - 1))
                        Else
                            Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(Intervals.Count))
                        End If

                    Else
                        For I = S.Count To Intervals.Count - 1
                            If Inverse Then
                                Intervals.mLegends.Item(I).mSymbole = New MyPuce
                                Intervals.mLegends.Item(I).IsSymbole = True
                            Else
                                Intervals.mLegends.Item(I).mSymbole = New MyPuce
                                Intervals.mLegends.Item(I).IsSymbole = True
                            End If
                        Next
                    End If
                    Me.mSchemaPuce = S.Nom

                End If
            Else
                Me.OuvreSchemaPuce(0)
            End If

            If Intervals.Count > 0 Then
                If Me.ValueType = TypeValeur.Numerique Then
                    '----On recalcule les intervals
                    Me.AppliquerIntervallesSansRedraw()


                ElseIf Me.ValueType = TypeValeur.Categorielle Then

                    '----On recalcule les intervals
                    Me.AppliquerCategoriesSansRedraw()

                End If

            End If
            If Redessine Then
                oC.onInitialiseProgressBar(2)
                oC.onDemarreProgress()
                Me.Redraw()
                Me.oC.RedrawBMPFinal()
                oC.onFinProgress()
                Me.oC.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' By-position variant for symbols: normal order only, surplus classes untouched, circles
        ''' not restyled.
        ''' </summary>
        Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            Dim A As ArrayList = Schemas.MySchemaPuces.GetListe(False)
            If Index >= 0 And Index < A.Count Then
                Dim S As Schemas.MySchemaPuces = Schemas.MySchemaPuces.Open(CStr(A(CInt(Index))))
                If Not S Is Nothing Then
                    Intervals.IsSymbole = True
                    mTypeDeSchema = TypeDeSchemaEnum.Puces
                    '----Une fois que l'on est sûr que l'on a un échelle valable, on affecte les valeurs
                    Dim I As Integer
                    For I = 0 To S.Count - 1
                        If Intervals.mLegends.Count > I Then
                            If Not S.Item(I) Is Nothing Then
                                Intervals.mLegends.Item(I).mSymbole = DirectCast(S.Item(I).Clone, MyPuce)
                                Intervals.mLegends.Item(I).IsSymbole = True
                            End If
                        End If
                    Next

                    If S.Count > Intervals.Count Then
                        Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(Intervals.Count))
                    End If
                    Me.mSchemaPuce = S.Nom

                End If
            End If
        End Sub
#End Region
        ''' <summary>
        ''' Keeps the stored indexes valid when variable NomVar is removed; it must be called while
        ''' NomVar is still in Vars, since its index is looked up there. Example: value index 4 with
        ''' the removed variable at 2 becomes 3; if the removed variable is the value variable
        ''' itself, the classification is cleared. The identifier index follows the same rule.
        ''' </summary>
        Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar

            '----Si la variable était active
            If Me.mValeurIndex > -1 Then

                Dim Indice As Integer = Me.Vars.IndiceVariable(NomVar)
                '----Si c'était la variable qui était active 
                If Indice = Me.mValeurIndex Then
                    Me.mValeurIndex = -1
                    Me.ClearValeurs(Redessine)

                ElseIf Indice < Me.mValeurIndex Then
                    Me.mValeurIndex -= 1

                End If
            End If
            If Me.mIDIndex > -1 Then

                Dim Indice As Integer = Me.Vars.IndiceVariable(NomVar)
                '----Si c'était la variable qui était active 
                If Indice = Me.mIDIndex Then
                    Me.mIDIndex = -1
                ElseIf Indice < Me.mIDIndex Then
                    Me.mIDIndex -= 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Only with a table: the data panel is pointed at this layer's kind and upper-cased name
        ''' before the search is raised.
        ''' </summary>
        Public Sub Rechercher() Implements IAttributable.Rechercher
            If Me.TableSELRAZO IsNot Nothing Then
                Me.oC.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString
                Me.oC.mP.mPanelDC.NomGroupe.Text = Me.NomCouche.ToUpper
                Me.oC.mP.onRechercher()
            End If
        End Sub
        Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
            Me.oC.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString
            Me.oC.mP.mPanelDC.NomGroupe.Text = Me.NomCouche.ToUpper
        End Sub


        ''' <summary>
        ''' Adds a report with the usual summary statistics. Each entry holds three colon-separated
        ''' fields, passed unchanged with V and the position x, y to the six-argument
        ''' SetRapportStatistique.
        ''' </summary>
        Public Sub SetRapportStatistique(ByVal V As Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            Dim MA As New ArrayList
            MA.Add("Somme:somme:1")
            MA.Add("N:n:0")
            MA.Add("Minimum:min:1")
            MA.Add("Maximum:max:1")
            MA.Add("Moyenne:moyenne:1")
            MA.Add("Ecart-type:std:1")
            MA.Add("Variance:variance:1")
            Me.SetRapportStatistique("", V, MA, x, y, Redessine)
        End Sub

#End Region
#Region "Database"
        ''' <summary>
        ''' Nothing unless the attached table is backed by a database table.
        ''' </summary>
        Public ReadOnly Property Database() As Data.Database.MyDatabase Implements IRequetable.Database
            Get
                If Me.DatabaseTable IsNot Nothing Then
                    Return Me.DatabaseTable.DataBase
                End If
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property IsDatabaseTable() As Boolean Implements IRequetable.IsDatabaseTable
            Get
                Return Me.TableSELRAZO IsNot Nothing AndAlso Me.TableSELRAZO.IsDataBaseTable
            End Get
        End Property

        Public ReadOnly Property DatabaseTable() As Data.Database.MyDatabaseTable Implements IRequetable.DatabaseTable
            Get
                If Me.IsDatabaseTable Then
                    Return Me.TableSELRAZO.DataBaseTable
                End If
                Return Nothing
            End Get
        End Property


        ''' <summary>
        ''' The setter is ignored when there is no database.
        ''' </summary>
        Public Property Requetes() As Data.Database.MyDatabaseRequetes Implements IRequetable.Requetes
            Get

                If Me.Database IsNot Nothing Then
                    Return Me.Database.Requetes
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Data.Database.MyDatabaseRequetes)
                If Me.Database IsNot Nothing Then
                    Me.Database.Requetes = Value
                End If
            End Set
        End Property
        Public Property DonneesView() As DatabaseDonneeView Implements IRequetable.DonneesView
            Get
                Return Me.mDV
            End Get
            Set(ByVal Value As DatabaseDonneeView)
                Me.mDV = Value
            End Set
        End Property

        ''' <summary>
        ''' Opens the query editor for a database table; otherwise, with a table attached, offers to
        ''' create a database from the table file's directory.
        ''' </summary>
        Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
            If Me.DatabaseTable IsNot Nothing Then
                Dim F As New Data.Formes.Database.Requetes(Me.DatabaseTable, Me.Requetes)
                F.ShowDialog()
            Else
                If Me.TaSELRAZO IsNot Nothing Then
                    If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                        Dim FI As New FileInfo(Me.TaSELRAZO.Fichier)
                        Data.Declarations.DataBases.SetProprietes(FI.DirectoryName)
                    End If
                End If
            End If
        End Sub

#End Region
#Region "Projection"
        Public Property Projection() As IProjection Implements IProjectable.Projection
            Get
                Return Me.mProjection
            End Get
            Set(ByVal value As IProjection)
                Me.mProjection = value
            End Set
        End Property

        ''' <summary>
        ''' An existing projection is kept; only a layer without one takes a clone of Pr.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection) Implements IProjectable.SetProjectionBeforeProjecting
            If Me.mProjection Is Nothing Then
                Me.mProjection = CType(Pr.Clone, IProjection)
            End If
        End Sub

        ''' <summary>
        ''' Recomputes every circle's bounds with geometry open, then rebuilds the full spatial
        ''' index so queries use the new bounds.
        ''' </summary>
        Public Sub RecalculBounds() Implements IProjectable.RecalculBounds
            '---D'abord on ouvre tout
            '---Il faut recalculer le reelbounds
            Me.OpenPTS()
            For Each piliers As MyCercle In Me.List
                piliers.RecalculBounds()
            Next
            '----On reconstruit le quad spatial
            Me.ReBuildSpatialIndex()
            '---On referme le fichier
            Me.ClosePTS()
        End Sub
#End Region

#Region "Calcul des Statistiques"

        ''' <summary>
        ''' For each numeric variable in Vars, builds a MyStat from the table cells of all circles
        ''' and stores a clone of it on that variable; an empty layer leaves the statistics as they
        ''' were.
        ''' </summary>
        Public Sub CalculeSTATS() Implements ICoucheMSH.CalculeSTATS, IDiscretisable.CalculeSTATS
            If Me.Count = 0 Then Exit Sub

            Dim CD As DictionaryEntry
            Dim VB As MyVariable

            For Each CD In Me.Vars
                VB = CType(CD.Value, MyVariable)
                If Parseur.MyVariable.IsTypeNumeric(VB.mType) Then
                    Dim Var As New MyStat
                    Var.AddValue(Me.GetVecteurValeur(VB))
                    Me.Vars.Variable(VB.Nom).Stat = CType(Var.Clone, MyStat)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns the table cell text of variable Var for each circle, read at the circle's table
        ''' row; cells equal to "," are skipped. The list is empty without a table or for a
        ''' non-numeric variable.
        ''' </summary>
        Public Function GetVecteurValeur(ByVal Var As MyVariable) As ArrayList Implements ICoucheMSH.GetVecteurValeur, IDiscretisable.GetVecteurValeur
            Dim Arr As New ArrayList
            Dim VRef As MyVariable
            Dim C As MyCercle
            Dim StrV As String

            If Me.TaSELRAZO IsNot Nothing Then
                '------------------------------------------
                For Each C In Me.List
                    VRef = Me.Vars.Variable(Var.Nom)
                    If Parseur.MyVariable.IsTypeNumeric(VRef.mType) Then
                        StrV = Me.TaSELRAZO.CellCol(Var.Nom, C.IndexPostionDansFichier)
                        If StrV <> "," Then
                            Arr.Add(StrV)
                        End If
                    End If
                Next

            End If
            Return Arr
        End Function

#End Region

        ''' <summary>
        ''' Writes a new table at Path with exactly one row per circle in list order, then renumbers
        ''' each circle's row to its list position + 1 so rows and circles line up. Returns True
        ''' once written, False (the Boolean default) without a table or when its file is missing.
        ''' </summary>
        Friend Function RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
            If Me.TaSELRAZO IsNot Nothing Then
                If File.Exists(Me.TaSELRAZO.Fichier) Then
                    Dim TBS As New MyTable
                    Dim T As String = Config.Fonctions.GetFreeFile("TEMP", "_TempCercles", "selrazo")
                    TBS.NouveauFichier = T
                    Dim VT As Parseur.MyVariables = Me.TaSELRAZO.VariablesAttributs()
                    '-----
                    Dim I As Integer
                    Dim LongId As Integer
                    Dim PI As MyCercle
                    Dim LigneText() As String
                    Dim Lpil As MyCercle
                    ' The identifier column is widened to the longest ID: a stored length of 5
                    ' with a circle "CIRC-0012" becomes 9.
                    If Me.mIDIndex > -1 Then
                        LongId = VT.Item(CInt(Me.mIDIndex)).Longueur
                        For I = 0 To Me.Count - 1
                            PI = Me.Item(I)
                            If PI.ID.Length > LongId Then
                                LongId = PI.ID.Length
                            End If
                        Next
                        VT.Item(CInt(Me.mIDIndex)).Longueur = LongId
                    End If
                    '-----
                    TBS.InitTab(VT)

                    For I = 0 To Me.Count - 1
                        Lpil = Me.Item(I)
                        ' A circle flagged as drawn takes row 1 as a template with its own ID and
                        ' loses the flag; a circle with a valid row copies that row; any other
                        ' circle also copies row 1.
                        If Lpil.IsDessine Then
                            LigneText = Me.TaSELRAZO.RecupLigneTexte(1)
                            If Me.mIDIndex > -1 Then LigneText(CInt(Me.mIDIndex)) = Lpil.ID
                            Lpil.IsDessine = False

                        ElseIf Lpil.IndexPostionDansFichier <= Me.TaSELRAZO.N And Lpil.IndexPostionDansFichier > 0 Then
                            LigneText = Me.TaSELRAZO.RecupLigneTexte(Lpil.IndexPostionDansFichier)
                        Else

                            LigneText = Me.TaSELRAZO.RecupLigneTexte(1)
                        End If
                        Lpil.IndexPostionDansFichier = I + 1
                        If Me.mIDIndex > -1 Then LigneText(CInt(Me.mIDIndex)) = Lpil.ID
                        VT.SetValues(LigneText)
                        TBS.RempliTab(VT, True)
                    Next

                    '---------------------------------------------------
                    TBS.RempliFin()

                    Me.TaSELRAZO.CloseTable()


                    File.Copy(T, Path, True)
                    File.Delete(T)
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Sets the drawn flag on every circle.
        ''' </summary>
        Friend Function SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            For I As Integer = 0 To Me.Count - 1
                Me.Item(I).IsDessine = IsDraw
            Next
        End Function

        ''' <summary>
        ''' True when at least one circle is flagged as drawn; False (the Boolean default)
        ''' otherwise.
        ''' </summary>
        Friend Function IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            For I As Integer = 0 To Me.Count - 1
                If Me.Item(I).IsDessine Then Return True
            Next
        End Function

        ''' <summary>
        ''' True when every circle is flagged as drawn; an empty layer gives True.
        ''' </summary>
        Friend Function IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            For I As Integer = 0 To Me.Count - 1
                If Not Me.Item(I).IsDessine Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Records the table's current path, then derives the library name and file name from it.
        ''' </summary>
        Friend Sub SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            If Me.TaSELRAZO IsNot Nothing Then
                Me.PathTaSELRAZO = Me.TaSELRAZO.Fichier
                Me.SetLibrairieEtNom()
            End If
        End Sub

        ''' <summary>
        ''' Runs only when a table path is set. The directory before the last "\" is checked against
        ''' the configured libraries, and the user may declare it through the Library dialog. When
        ''' the directory is still undeclared, LibTaSELRAZO and NomFicTaSELRAZO keep their previous
        ''' values.
        ''' </summary>
        Friend Sub SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            If Me.PathTaSELRAZO <> Nothing Then
                '--On vérifie que la librairie est bien déclarée:
                '----------------------------------------

                If Not Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\"))) Then
                    If MsgBox(Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\")) & " n'est pas déclaré en tant que librairie." & vbCrLf & _
                              "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & vbCrLf & _
                              "avec le même nom de librairie, mais pas obligatoirement le même chemin." & vbCrLf & _
                              "Voulez-vous créer la librairie associée au chemin " & Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\")) & "?", MsgBoxStyle.YesNo, "Librairie") = MsgBoxResult.Yes Then
                        Dim FL As New Formes.Configuration.Library(Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\")))
                        FL.ShowDialog()
                    End If
                End If

                If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\"))) Then
                    Me.LibTaSELRAZO = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\")))
                    ' Example: "D:\Lib\Communes.selrazo" gives NomFicTaSELRAZO "Communes" and
                    ' FichierSourceMSH "D:\Lib\Communes.msh". The path must contain "\" and a ".".
                    Me.NomFicTaSELRAZO = Me.PathTaSELRAZO.Substring(Me.PathTaSELRAZO.LastIndexOf("\") + 1)
                    Me.NomFicTaSELRAZO = Me.NomFicTaSELRAZO.Substring(0, Me.NomFicTaSELRAZO.LastIndexOf("."))
                    Me.FichierSourceMSH = Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf("\")) & "\" & Me.NomFicTaSELRAZO & ".msh"
                End If
            End If
        End Sub

        ''' <summary>
        ''' Reopens the attribute table and checks the geometry file after loading a map; returns
        ''' False with a message when either cannot be found. The table is searched first at
        ''' PathTaSELRAZO, then as NomFicTaSELRAZO in the library LibTaSELRAZO. GR appears only in
        ''' the message.
        ''' </summary>
        Friend Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH
            '---On lui donne le path de la table SELRAZO et le path du fichier MSH
            '----Si le chemin exact existe, on essaye d'ouvrir la source SELRAZO
            '-----------------------------------------------------
            '-----On écrase TaSELRAZO
            '------------------

            If File.Exists(Me.PathTaSELRAZO) Then
                Me.TaSELRAZO = New MyTable
                Me.TaSELRAZO.Fichier = Me.PathTaSELRAZO
            ElseIf Me.LibTaSELRAZO <> Nothing Then
                'Sinon, on le reconstitue à partir de la librairie associée si elle existe
                '-------------------------------------
                If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Me.LibTaSELRAZO) Then
                    ' Example: library "BASE" whose path is E:\Cartes and file name "Villes" give
                    ' E:\Cartes\Villes.selrazo, which becomes the new PathTaSELRAZO.
                    Dim CH As String = Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(Me.LibTaSELRAZO)
                    If File.Exists(CH & "\" & Me.NomFicTaSELRAZO & ".selrazo") Then
                        Me.PathTaSELRAZO = CH & "\" & Me.NomFicTaSELRAZO & ".selrazo" 'on le met à jour
                        Me.TaSELRAZO = New MyTable
                        Me.TaSELRAZO.Fichier = Me.PathTaSELRAZO
                    Else
                        MsgBox("Le fond de carte " & Me.NomFicTaSELRAZO & " n'existe pas dans la librairie " & Me.LibTaSELRAZO & "." & vbCrLf & _
                               "Si vous disposez du fond de carte " & Me.NomFicTaSELRAZO & "," & vbCrLf & _
                               " placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If

                Else
                    MsgBox("La librairie " & Me.LibTaSELRAZO & " n'existe pas." & vbCrLf & _
                           "Si vous disposez du fond de carte " & Me.NomFicTaSELRAZO & "," & vbCrLf & _
                           " créez-la, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                    Return False
                End If
            Else
                ' sinon pas de TableSELRAZO associé ---> Ouverture impossible.
                '-----------------------------------------------------
                If Me.PathTaSELRAZO = Nothing Then
                    MsgBox("Le groupe de Cercles " & GR & " n'est pas enregistré pour le moment." & vbCrLf & _
                           "Pensez à le sauvegarder dans un fichier .msh." & vbCrLf & vbCrLf & _
                           "Cela ne perturbe pas l'ouverture de la carte.", MsgBoxStyle.Information, "Information")
                    Return False

                Else
                    MsgBox("Le fichier " & Me.PathTaSELRAZO & " est introuvable." & vbCrLf & _
                           "Si vous disposez du fichier, créez l'arborescence, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez." & vbCrLf & vbCrLf & _
                           "La carte est tout de même ouverte sans les Cercles.", MsgBoxStyle.Information, "Avertissement")
                    Return False

                End If
            End If

            '--Il faut faire attention à la gestion des variables entre la table
            '----SELRAZO et le dessin. 
            '-------------------------------------
            Dim VCR As MyVariables = CType(Me.Vars.Clone, MyVariables)
            Me.Vars = New MyVariables
            Me.Vars.AddImport(Me.TaSELRAZO.VariablesAttributs)
            Me.Vars.SetProprietes(VCR)
            VCR.Dispose()

            If Me.mIDIndex >= Me.Vars.Count Then Me.mIDIndex = -1
            '------------------------------
            'Dessin 
            '------------------------------
            If Not File.Exists(Me.FichierSourceMSH) Then
                Me.FichierSourceMSH = Me.PathTaSELRAZO.Substring(0, Me.PathTaSELRAZO.LastIndexOf(".")) & ".msh"
            End If

            If Not File.Exists(Me.FichierSourceMSH) Then
                MsgBox("La fichier " & Me.FichierSourceMSH & " n'existe pas." & vbCrLf & _
                       "Si vous disposez du fond de carte, placez le dans la librairie " & vbCrLf & _
                       "et réessayez.", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Asks for a file name and saves geometry and attributes side by side. Circle rows are
        ''' renumbered to list order whenever a new table is produced from scratch; a partly drawn
        ''' layer with an existing table file rebuilds the table with RecreerTableSELRAZO (or copies
        ''' it); a layer with nothing drawn copies its table unless it is already the target,
        ''' compared case-insensitively. Any exception shows its message and leaves the last visited
        ''' directory unchanged.
        ''' </summary>
        Friend Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheMSH.SaveAs
            Dim SF As New Librairies.SaveFile
            SF.NomFichier = NomGR
            SF.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            SF.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            SF.IsValideNameCouche = True
            If SF.ShowDialog() = DialogResult.OK Then
                Dim FNP As String
                ' FNP is the chosen path without its extension; the .msh and .selrazo are written
                ' beside each other.
                FNP = SF.FileName.Substring(0, SF.FileName.LastIndexOf("."))
                Dim XMR As New MyMIGtoMSH
                '-----WARNING
                '------------------------------
                '---On remet le chemin du .MSH qui va avec le .SELRAZO,
                '---test si le SELRAZO. est bien en place et copié 


                Try
                    If Me.IsDessine Then
                        If Me.IsAllDessine Then
                            For I As Integer = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            ' The boolean passed to Save is False exactly where a .selrazo has
                            ' already been prepared beside the new file, and True elsewhere.
                            XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Me.TaSELRAZO IsNot Nothing Then
                                If Not File.Exists(Me.TaSELRAZO.Fichier) Then
                                    For I As Integer = 0 To Me.Count - 1
                                        Me.Item(I).IndexPostionDansFichier = I + 1
                                    Next
                                    XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                                Else
                                    If Not Me.RecreerTableSELRAZO(FNP & ".selrazo") Then File.Copy(Me.TaSELRAZO.Fichier, FNP & ".selrazo", True)
                                    XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                                End If
                            Else
                                For I As Integer = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            End If
                        End If

                    Else
                        If Me.TaSELRAZO IsNot Nothing Then

                            If Not File.Exists(Me.TaSELRAZO.Fichier) Then

                                For I As Integer = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Me.TaSELRAZO.Fichier.ToLower <> FNP.ToLower & ".selrazo" Then File.Copy(Me.TaSELRAZO.Fichier, FNP & ".selrazo", True)
                                XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else

                            For I As Integer = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            XMR.Save(FNP, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                    '----Si on a pu créer un fichier associé .selrazo, on le relie à la couche
                    '-------------------------------------------
                    If File.Exists(FNP & ".selrazo") Then
                        ' Once the .selrazo sits beside the saved shapes, no circle counts as
                        ' drawn-only any more, and the layer is relinked to the new table.
                        Me.SetDessine(False)
                        Me.PathTaSELRAZO = FNP & ".selrazo"
                        Me.TaSELRAZO = New MyTable
                        Me.TaSELRAZO.Fichier = FNP & ".selrazo"

                        '--On met à jour la fiche de données
                        If IsReInitialise Then
                            ParentCarte.mP.mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString
                            ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.mP.DataBind(False)
                        End If


                    End If
                    ' After a successful save the geometry is reopened from the new .msh and the
                    ' circles, labels, legend and map are redrawn.
                    If File.Exists(SF.FileName) Then
                        '----On est sûr que l'enregistrement à été réussi
                        '---on bascule tout
                        Me.ClosePTS()
                        Me.ClosePTSItems()
                        Me.FichierSourceMSH = SF.FileName
                        Me.SetDessine(False)
                        Me.OpenPTS()
                        Me.OpenPTSItems()
                        Me.RedrawCercles()
                        Me.RedrawEtiquettes()
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                    Exit Sub
                End Try
                ' The next dialog opens in the directory just used.
                Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = SF.FileName.Substring(0, SF.FileName.LastIndexOf("\"))
            End If
        End Sub
        ''' <summary>
        ''' Same save logic as SaveAs without a dialog, for a path whose extension is replaced by
        ''' .msh and .selrazo, using the parent map's projection and bounds; does nothing without a
        ''' parent map. FichierSourceMSH is moved to the new .msh only when the current one no
        ''' longer exists, and the new table is closed after relinking.
        ''' </summary>
        Friend Sub SauverMSH(ByVal Path As String) Implements IAttributable.SauverMSH
            '----Si le jeu contient une table de données, alors il est nécessaire
            '----d'associer le fichier 
            '-----------------------------------------------
            If Me.oC Is Nothing Then Exit Sub
            'Creation calque---
            '---------------
            Dim PT As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim XMR As New MyMIGtoMSH
            '-----WARNING
            '------------------------------
            '---On remet le chemin du .SELRAZO qui va avec le .MSH,
            '---test si le SELRAZO. est bien en place et copié 


            Try
                If Me.IsDessine Then
                    If Me.IsAllDessine Then
                        'Si l'ensemble du fichier est à exporter, et si tous les Cercles sont dessinés, on ne modifie pas l'ordre du selrazo
                        For I As Integer = 0 To Me.Count - 1
                            Me.Item(I).IndexPostionDansFichier = I + 1
                        Next
                        XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Me.TaSELRAZO IsNot Nothing Then
                            If Not File.Exists(Me.TaSELRAZO.Fichier) Then
                                For I As Integer = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Not Me.RecreerTableSELRAZO(PT & ".selrazo") Then File.Copy(Me.TaSELRAZO.Fichier, PT & ".selrazo", True)
                                XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            For I As Integer = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If

                Else
                    If Me.TaSELRAZO IsNot Nothing Then

                        If Not File.Exists(Me.TaSELRAZO.Fichier) Then

                            For I As Integer = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Me.TaSELRAZO.Fichier.ToLower <> PT.ToLower & ".selrazo" Then File.Copy(Me.TaSELRAZO.Fichier, PT & ".selrazo", True)
                            XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else

                        For I As Integer = 0 To Me.Count - 1
                            Me.Item(I).IndexPostionDansFichier = I + 1
                        Next
                        XMR.Save(PT, Me, Me.oC.mProjection, Me.oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                '----Si on a pu créer un fichier associé .selrazo, on le relie à la couche
                '-------------------------------------------
                If File.Exists(PT & ".selrazo") Then
                    Me.SetDessine(False)
                    If Not File.Exists(Me.FichierSourceMSH) Then
                        If File.Exists(PT & ".msh") Then
                            Me.FichierSourceMSH = PT & ".msh"
                        End If
                    End If


                    Me.PathTaSELRAZO = PT & ".selrazo"
                    Me.TaSELRAZO = New MyTable
                    Me.TaSELRAZO.Fichier = PT & ".selrazo"


                    Me.TaSELRAZO.CloseTable()

                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "Avertissement")
                Exit Sub
            End Try
        End Sub


        ''' <summary>
        ''' Saves the selected circles as a new layer at Pref: a temporary layer gets a new table
        ''' with the same variables, and for each selected 1-based row that has a circle, the circle
        ''' object and its table row are added in table order before SauverMSH writes the files.
        ''' Rows above Count are skipped.
        ''' </summary>
        Public Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As ArrayList) Implements IAttributable.SauverMSHSelection
            If (ArrayIndexSelection.Count > 0) AndAlso (Me.TableSELRAZO IsNot Nothing) Then
                '---On ecrit d'abord le MSH, on créera le SELRAZO par la suite
                Dim GRT As New MyCercles
                GRT.oC = Me.oC
                GRT.TableSELRAZO = New MyTable
                GRT.TableSELRAZO.Fichier = Pref & ".selrazo"
                Dim V As Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
                GRT.TableSELRAZO.InitTab(V)
                GRT.FichierSourceMSH = Me.FichierSourceMSH
                GRT.mProjection = Me.mProjection
                Dim I As Integer

                For I = 1 To Me.TableSELRAZO.N
                    If ArrayIndexSelection.Contains(I) AndAlso I <= Me.Count Then

                        Dim CT As MyCercle = CType(Me.ItemByPositionDansFichier(I), MyCercle)
                        If CT IsNot Nothing Then
                            ' The circle object gets GRT as its parent, and GRT.Add gives it a
                            ' clone of GRT's background; for the first circle GRT's template is
                            ' then taken from that circle.
                            CT.oP = GRT
                            GRT.Add(CT)
                            If GRT.Count = 1 Then GRT.mBack.GetProprietesFromBackground(CT.mBack)
                            Dim LigneText() As String

                            LigneText = Me.TableSELRAZO.RecupLigneTexte(I)
                            V.SetValues(LigneText)
                            GRT.TableSELRAZO.RempliTab(V, True)
                        End If
                    End If
                Next
                GRT.TableSELRAZO.RempliFin()
                GRT.TableSELRAZO.CloseTable()
                Me.TableSELRAZO.CloseTable()

                GRT.SauverMSH(Pref & ".msh")
            End If
        End Sub
        ''' <summary>
        ''' Requires a table and an identifier variable; asks for the sort criteria and an output
        ''' prefix, then hands the work to the four-argument TriMSH. Each refusal or cancellation
        ''' shows a message.
        ''' </summary>
        Public Sub TriMSH() Implements ICoucheMSH.TriMSH
            If Me.oC Is Nothing Then Exit Sub
            '----On lui envoie le fichier de reponse après avoir été trié
            '--------------------------------
            If Me.TaSELRAZO Is Nothing Then
                MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbCrLf & _
                        "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If

            '----On vérifie que la variable de tri est définie
            '----------------------------------
            If Me.IDIndex = -1 Then
                MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbCrLf & _
                       "L'opération a été annulée !", MsgBoxStyle.Information, "Tri des données du fond de carte")
                Exit Sub
            End If

            Dim FCritere As New Formes.Variables.MMTChoixByVars(Me.TaSELRAZO.VariablesAttributs)
            If FCritere.ShowDialog() = DialogResult.OK Then
                Dim Critere As String = FCritere.ByVars
                Dim FichierRep As String = Me.oC.mP.SaveDialog_Prefixe(Me.TaSELRAZO)
                If FichierRep = Nothing Then
                    MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Tri de fond de carte")
                    Exit Sub
                End If
                Me.TriMSH(FichierRep, Critere, Me.TaSELRAZO, Me.IDIndex)
            End If
        End Sub
        ''' <summary>
        ''' Creates the MSH reader on first use and loads file information from FichierSourceMSH
        ''' with the layer's projection; does nothing when the file is missing.
        ''' </summary>
        Public Sub OpenPTS() Implements ICoucheMSH.OpenPTS
            If Not File.Exists(Me.FichierSourceMSH) Then Exit Sub
            If Me.MSH Is Nothing Then
                Me.MSH = New MyMSH
            End If
            Me.MSH.GetFileInfoAlaVolee(Me.FichierSourceMSH, Me.mProjection)
        End Sub
        Public Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems

        End Sub

        ''' <summary>
        ''' Disposes and drops the reader, but only when the geometry file still exists.
        ''' </summary>
        Public Sub ClosePTS() Implements ICoucheMSH.ClosePTS
            If Not File.Exists(Me.FichierSourceMSH) Then Exit Sub
            If Me.MSH IsNot Nothing Then
                Me.MSH.Dispose()
                Me.MSH = Nothing
            End If


        End Sub
        Public Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
        End Sub

        ''' <summary>
        ''' Union of every circle's region, each disposed after being merged; an empty layer gives
        ''' an empty region, owned by the caller.
        ''' </summary>
        Public Function GetRegion() As System.Drawing.Region
            Dim A As New System.Drawing.Region
            A.MakeEmpty()
            Dim PaC As MyCercle
            For Each PaC In Me.List
                Dim R As Region = PaC.GetRegion
                If R IsNot Nothing Then
                    A.Union(R)
                    R.Dispose()
                End If
            Next
            Return A
        End Function

        Public Sub OpenPaths() Implements ICoucheMSH.OpenPaths
        End Sub


        ''' <summary>
        ''' Clones of the circle centres, without duplicates as judged by MyTriPointArray.Contains.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim A As New MyTriPointArray

            For Each C As MyCercle In Me
                Dim D As MyTriPoint = CType(C.Coord.Clone, MyTriPoint)
                If Not A.Contains(D) Then A.Add(D)
            Next
            Return A
        End Function

        ''' <summary>
        ''' Full redraw of the layer's calques in order: circles, labels, diagrams, diagram legends,
        ''' class legend and reports. An empty layer removes its calques instead, and the map-level
        ''' circle legend is then removed too.
        ''' </summary>
        Friend Sub Redraw() Implements IAttributable.Redraw
            If Me.oC Is Nothing Then Exit Sub

            Me.oC.mCercles.SetParentCarte(Me.oC)
            Me.oC.mBackGround.Oc = Me.oC

            Dim Bb As Boolean
            Dim Nc As String = Me.NomCouche.ToUpper

            If Me.Count > 0 Then
                Bb = True

                Me.RedrawCercles()
                Me.RedrawEtiquettes()
                Me.RedrawDiagrammes()
                Me.RedrawLegendeDiagrammes()
                Me.RedrawLegende()
                Me.RedrawRapports()
            Else
                Me.RemoveCalques()
            End If
            ' The map-level legend is redrawn through oC.mCercles only when this layer has circles
            ' and that collection wants a legend.
            If Bb And Me.oC.mCercles.IsLegend Then
                Me.oC.mCercles.RedrawLegende()
            Else
                Me.oC.ListeBMP.Remove("LEGENDE DES CERCLES".ToUpper)
            End If

        End Sub

        ''' <summary>
        ''' Redraws the circle calque "CERCLES &lt;NAME&gt;" as a series of tiles covering the map.
        ''' Tiles outside the map's inset are saved as Nothing; every other tile gets a bitmap with
        ''' the map transform shifted by the tile origin, a clip to the rounded background
        ''' (intersected with the map region in clip mode), and the circles of that tile drawn in
        ''' it. An empty layer removes its calques.
        ''' </summary>
        Friend Sub RedrawCercles()
            If Me.oC Is Nothing Then Exit Sub


            Me.oC.mCercles.SetParentCarte(Me.oC)

            Dim ReelRect As Region


            '----Dans le cas ou le drawclip est coché, on dessine seulement ce qui est dans 
            '---La zone dessinée.
            '------------------------------------------------------------------
            If Me.oC.mCercles.IsDrawOnlyIntersect Then ReelRect = Me.oC.GetRegion
            '----Version ou toutes les zones sont dessinées
            '----------------------------------------------

            Dim Bb As Boolean
            Dim Nc As String = Me.NomCouche.ToUpper()
            Dim NCM As String = "CERCLES".ToUpper & " " & Nc

            If Me.Count > 0 Then
                Bb = True
                'On déclare le BMPCalque
                '------------------------
                If Not Me.oC.ListeBMP.Contains(NCM) Then
                    Me.oC.ListeBMP.Add(NCM, New MyBMPCalque(True, Me))
                End If


                Dim AL As New ArrayList
                Dim Arr As List(Of IQuadObject)
                Dim Idx As Integer

                '--Création du rectangle dans lequel doivent figurer les cercles
                '--------------------------------------------------
                Dim PTPB As New MyRectangleF(0, 0, Me.oC.mWidth, Me.oC.mHeight)
                ' RB is first the real-world rectangle of the whole view, used to gather
                ' candidates; inside the tile loop it is recomputed as the real-world rectangle of
                ' each tile.
                Dim RB As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(PTPB.ToRectangleF)


                '--On récupère la liste des cercles dans la zone visible
                Me.OpenPTS()

                ' Arr holds the candidate circles and AL their bounds at the same positions, so
                ' the list-scan path below can test each candidate by position.
                If Me.mTreeQuad IsNot Nothing Then
                    Arr = Me.mTreeQuad.Query(RB)
                    For Idx = 0 To Arr.Count - 1
                        Dim CR As MyCercle = CType(Arr(Idx), MyCercle)
                        AL.Add(CR.Bounds)

                    Next
                Else

                    Me.OpenPTSItems()
                    Arr = New List(Of IQuadObject)
                    Dim C As MyCercle
                    For Idx = 0 To Me.Count - 1
                        C = Me.Item(Idx)

                        Arr.Add(C)
                        AL.Add(C.Bounds)
                    Next
                End If


                '--Nombre d'image clipboard en vertical
                '----------------------------
                '----Le bmp est limité par rapport au rectangle encart
                Dim nVI As Integer
                nVI = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                Dim Index As Integer
                Dim BoundsImg As Rectangle
                Dim BAucuneImg As Boolean
                '------------------------------------------------------------------
                Me.oC.onProgressInfoText("Dessin du groupe de Cercles :" & Nc)
                For Index = 1 To nVI

                    Me.oC.onPerformStep()

                    ' Tiles are numbered from 1 while SaveCalque receives a 0-based position,
                    ' hence Index - 1.
                    BoundsImg = MyBMPCalques.GetBoundsImage(Index, Me.oC.mWidth, Me.oC.mHeight)

                    '--Calcul les coordonées Réele de l'image
                    '--------------------------------------------------
                    RB = Me.oC.GetReelBoundsFromPTPBox(BoundsImg)

                    BAucuneImg = False

                    If Me.oC.RectangleEncart IsNot Nothing Then
                        If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                            ' A tile outside the inset is stored as Nothing for that position.
                            Me.oC.SaveCalque(Nothing, NCM, Index - 1)
                            BAucuneImg = True
                        End If
                    End If

                    If Not BAucuneImg Then

                        '-----------------------
                        '-------------------INTitialisation de l'image en cours de dessin et du graphic associé
                        '   '-----------------POur chaque image
                        Dim I1 As New Bitmap(BoundsImg.Width, BoundsImg.Height)

                        Me.oC.onProgressInfoText("Dessin du groupe de Cercles :" & Nc & " " & Index.ToString)

                        I1.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' ModeExport stays True only while the tile is drawn and is reset before
                        ' the tile is saved.
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(I1)
                        Dim Matrx As Drawing2D.Matrix = Me.oC.GetTransformMatrix
                        Matrx.Translate(-BoundsImg.X, -BoundsImg.Y, Drawing2D.MatrixOrder.Append)
                        g.Transform = Matrx

                        g.Clear(Color.Transparent)

                        If Me.IsDrawableZoom Then
                            '----On définit la zone de clipping
                            ' 1 avec le cliptbounds et l'interfaceclip
                            ' 2 puis a l'interieur on dessine chaque objet en limitant le clip par rapport à la zone de l'objet
                            If Me.oC.mCercles.IsDrawOnlyIntersect Then
                                Dim RTile As Region = ReelRect.Clone()
                                RTile.Intersect(Me.oC.mBackGround.GetRoundedReelRect)
                                g.SetClip(RTile, Drawing2D.CombineMode.Intersect)
                                RTile.Dispose()
                            Else
                                g.SetClip(Me.oC.mBackGround.GetRoundedReelRect)
                            End If
                            Dim ExportReelRect As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                            Dim ISelect As Integer
                            ' With an index, each tile queries it again with the tile's own
                            ' real-world rectangle; without one, every candidate whose AL bounds
                            ' intersect the tile rectangle is drawn.
                            If Me.mTreeQuad IsNot Nothing Then
                                Dim V As List(Of IQuadObject) = Me.mTreeQuad.Query(RB)
                                Dim IitemGlobal As Integer
                                For ISelect = 0 To V.Count - 1
                                    '---Le cercle actif est simplement selectionné par rapport à sa position
                                    Dim Piliers As MyCercle = CType(V(ISelect), MyCercle)
                                    IitemGlobal = Arr.IndexOf(V(ISelect))
                                    Piliers.Draw(g)
                                Next
                            Else

                                For ISelect = 0 To Arr.Count - 1
                                    '---Le cercle actif est simplement selectionné par rapport à sa position
                                    Dim Piliers As MyCercle = CType(Arr(ISelect), MyCercle)
                                    If BoundsImg.IntersectsWith((CType(AL(ISelect), MyRectangleF)).ToRectangle) Then
                                        Piliers.Draw(g)
                                    End If
                                Next
                            End If
                        End If
                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        '----On termine le traçage du calque
                        '-------------------------------------
                        g.Dispose()


                        Me.oC.SaveCalque(I1, NCM, Index - 1)
                        I1.Dispose()
                    End If

                Next
            Else
                Me.RemoveCalques()
            End If
            ' The map-level circle legend is refreshed after the tiles.
            Me.oC.mCercles.RedrawLegende()
        End Sub
        ''' <summary>
        ''' Redraws the diagram calque "DIAGRAMMES DU CERCLES &lt;NAME&gt;" tile by tile with the
        ''' same inset, transform and clipping rules as RedrawCercles, passing the visible circles
        ''' to the diagrams. When the index finds nothing in view, all the layer's calques are
        ''' removed; without diagrams only the diagram calque and its legend entries are removed.
        ''' </summary>
        Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            If Me.oC Is Nothing Then Exit Sub


            Me.oC.mCercles.SetParentCarte(Me.oC)

            Dim ReelRect As Region

            '----Dans le cas ou le drawclip est coché, on dessine seulement ce qui est dans 
            '---La zone dessinée.
            '------------------------------------------------------------------
            If Me.oC.mCercles.IsDrawOnlyIntersect Then ReelRect = Me.oC.GetRegion


            Dim Nc As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then
                Dim Arr As List(Of IQuadObject)
                '--Création du rectangle dans lequel doivent figurer les cercles
                '-------------------------------------------------------------------------------
                Dim RB As New MyRectangleF(0, 0, Me.oC.mWidth, Me.oC.mHeight)
                Dim RRB As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(RB.ToRectangleF)


                Me.OpenPTS()
                If Me.mTreeQuad IsNot Nothing Then
                    Arr = Me.mTreeQuad.Query(RRB)
                    If Arr.Count = 0 Then Me.RemoveCalques() : Exit Sub

                Else
                    Me.OpenPTSItems()
                    Arr = New List(Of IQuadObject)
                    Dim C As MyCercle
                    Dim Idx As Integer
                    For Idx = 0 To Me.Count - 1
                        C = Me.Item(Idx)
                        Arr.Add(C)
                    Next
                End If
                '---On calcule la taille de la visu
                '---------------------------------------------
                Dim NomCalqueG As String = "DIAGRAMMES DU CERCLES " & Nc
                If Me.mGraphs.HasGraphs Then

                    '----Sauvegarde des images pour le traçage
                    '---------------------------------------
                    If Not Me.oC.ListeBMP.Contains(NomCalqueG) Then
                        Me.oC.ListeBMP.Add(NomCalqueG, New MyBMPCalque(True, Me.mGraphs))
                    End If
                    Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de cercles: " & Nc)
                    Dim nVI As Integer
                    nVI = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                    Dim Index As Integer
                    Dim BoundsImg As Rectangle
                    Dim BAucuneImg As Boolean
                    '------------------------------------------------------------------

                    For Index = 1 To nVI
                        Me.oC.onPerformStep()
                        BoundsImg = MyBMPCalques.GetBoundsImage(Index, Me.oC.mWidth, Me.oC.mHeight)


                        BAucuneImg = False
                        '--Test pour savoir si l'image en cours contient ou non l'encart
                        '   '-------------------------------------
                        If Me.oC.RectangleEncart IsNot Nothing Then
                            If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                                Me.oC.SaveCalque(Nothing, NomCalqueG, Index - 1)
                                BAucuneImg = True

                            End If
                        End If
                        '--Eventuellement on dessine
                        '------------------------------------
                        If Not BAucuneImg Then
                            '-----------------------
                            '-------------------INTitialisation de l'image en cours de dessin et du graphic associé
                            '   '-----------------POur chaque image
                            Dim I1 As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                            Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de cercles:" & Nc & " " & Index.ToString)

                            I1.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Config.Déclarations.CONFIG.CARTE.ModeExport = True

                            Dim g As Graphics = Graphics.FromImage(I1)

                            Dim Matrx As Drawing2D.Matrix = Me.oC.GetTransformMatrix
                            Matrx.Translate(-BoundsImg.X, -BoundsImg.Y, Drawing2D.MatrixOrder.Append)
                            g.Transform = Matrx

                            g.Clear(Color.Transparent)

                            If Me.IsDrawableZoom Then

                                If Me.oC.mCercles.IsDrawOnlyIntersect Then
                                    '----On définit la zone de clipping
                                    ' 1 avec le cliptbounds et l'interfaceclip
                                    ' 2 puis a l'interieur on dessine chaque objet en limitant le clip par rapport à la zone de l'objet

                                    Dim RTile As Region = ReelRect.Clone()
                                    RTile.Intersect(Me.oC.mBackGround.GetRoundedReelRect)
                                    g.SetClip(RTile, Drawing2D.CombineMode.Intersect)
                                    RTile.Dispose()
                                Else
                                    g.SetClip(Me.oC.mBackGround.GetRoundedReelRect)
                                End If

                                Me.mGraphs.DrawCercles(g, Arr)

                            End If

                            Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            '----On termine le traçage du calque
                            '-------------------------------------
                            g.Dispose()

                            Me.oC.SaveCalque(I1, NomCalqueG, Index - 1)
                            I1.Dispose()
                        End If
                    Next
                Else
                    Me.oC.ListeBMP.Remove(NomCalqueG)
                    Me.oC.mDockManager.Remove(Me.mGraphs.mLegend.Calque)
                    Me.oC.mDockManager.Remove(Me.mGraphs.mGraphLegend.Calque)
                End If

                '----Suppression de tous les objets de la carte
                '----------------------------------------
            Else
                Me.RemoveCalques()
            End If
        End Sub

        ''' <summary>
        ''' Redraws the report calque tile by tile; reports are drawn with only the tile offset as
        ''' transform, not the map transform, and each report is drawn only inside the zoom range.
        ''' Without reports the calque is removed.
        ''' </summary>
        Friend Sub RedrawRapports() Implements IRapportable.RedrawRapports
            If Me.oC Is Nothing Then Exit Sub


            Me.oC.mCercles.SetParentCarte(Me.oC)

            Dim Nc As String = Me.NomCouche.ToUpper
            '---On ajoute tous les rapports si il y en a
            Me.mRapportStat.SetParentCarte(Me.oC, Me)
            Dim NomCalqueG As String = "RAPPORT STAT DES CERCLES".ToUpper & " " & Nc
            If Me.mRapportStat.Count > 0 Then


                '----Sauvegarde des images pour le traçage
                '---------------------------------------
                If Not Me.oC.ListeBMP.Contains(NomCalqueG) Then
                    Me.oC.ListeBMP.Add(NomCalqueG, New MyBMPCalque(False, CObj(Nothing)))
                End If
                Me.oC.onProgressInfoText("Dessin du rapport statistique des cercles :" & Nc)

                Dim nVI As Integer
                nVI = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                Dim Index As Integer
                Dim BoundsImg As Rectangle
                Dim BAucuneImg As Boolean
                '------------------------------------------------------------------

                For Index = 1 To nVI

                    Me.oC.onPerformStep()
                    BoundsImg = MyBMPCalques.GetBoundsImage(Index, Me.oC.mWidth, Me.oC.mHeight)


                    BAucuneImg = False
                    '--Test pour savoir si l'image en cours contient ou non l'encart
                    '   '-------------------------------------
                    If Me.oC.RectangleEncart IsNot Nothing Then
                        If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                            Me.oC.SaveCalque(Nothing, NomCalqueG, Index - 1)
                            BAucuneImg = True

                        End If
                    End If
                    '--Eventuellement on dessine
                    '------------------------------------
                    If Not BAucuneImg Then
                        '-----------------------
                        '-------------------INTitialisation de l'image en cours de dessin et du graphic associé
                        '   '-----------------POur chaque image
                        Dim I1 As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                        Me.oC.onProgressInfoText("Dessin du rapport statistique des cercles :" & Nc & " " & Index.ToString)
                        I1.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(I1)
                        g.TranslateTransform(-BoundsImg.X, -BoundsImg.Y)

                        g.Clear(Color.Transparent)
                        '---------------------------------------------------------------
                        'Dessin rapport par rapport

                        For Each R As MyRapportStatistique In Me.mRapportStat
                            Dim ITEMCUR As String = R.ID.ToUpper

                            If Me.IsDrawableZoom Then
                                R.Draw(g)
                            End If
                        Next

                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()
                        Me.oC.SaveCalque(I1, NomCalqueG, Index - 1)
                        I1.Dispose()
                    End If

                Next

            Else
                Me.oC.ListeBMP.Remove(NomCalqueG)
            End If
        End Sub


#Region "Etiquettes"
        ''' <summary>
        ''' True when some circle displays label ID with a non-empty macro text; False (the Boolean
        ''' default) otherwise.
        ''' </summary>
        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            For I As Integer = 0 To Me.List.Count - 1
                Dim sert As MyCercle = Me.Item(I)
                If sert.mEtiquettes.CleExiste(ID) AndAlso sert.mEtiquettes.Item(ID).IsAffiche AndAlso sert.mEtiquettes.Item(ID).MacroTexte <> "" Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Redraws one tile, nImages (1-based), of label ID. The draw order and the label quadtree
        ''' are rebuilt for each call, so drawing a whole map tile by tile through this method
        ''' repeats that work. The calque must already exist in ListeBMP; this overload does not add
        ''' it.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes

            '----Permet de dessiner les étiquettes quand une variable est sélectionnée
            Dim ET As MyEtiquette = CType(Me.oC.mEtiquettes.Item(ID), MyEtiquette)
            Dim Nc As String = ET.ID

            Me.oC.onPerformStep()
            Dim BoundsImg As Rectangle = MyBMPCalques.GetBoundsImage(nImages, Me.oC.mWidth, Me.oC.mHeight)
            Dim BAucuneImg As Boolean = False
            '--Test pour savoir si l'image en cours contient ou non l'encart
            If Me.oC.RectangleEncart IsNot Nothing Then
                If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                    Me.oC.SaveCalque(Nothing, Nc, nImages - 1)
                    BAucuneImg = True
                End If
            End If
            '--Eventuellement on dessine
            '------------------------------------
            If Not BAucuneImg Then
                '-----------------------
                Dim ARR As List(Of Integer) = Me.GetTriArrayEtiquette(ET.ID)
                If Not Me.LTE.ContainsKey(ET.ID) Then
                    Me.LTE.Add(ET.ID, ARR)
                Else
                    Me.LTE(ET.ID) = ARR
                End If

                Dim IndexQuadDef As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(ET.ID)
                If Not Me.LQE.ContainsKey(ET.ID) Then
                    Me.LQE.Add(ET.ID, IndexQuadDef)
                Else
                    Me.LQE(ET.ID) = IndexQuadDef
                End If

                Dim BMPC As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                Me.oC.onProgressInfoText("Dessin des étiquettes :" & ET.ID & " " & nImages.ToString)
                BMPC.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                Config.Déclarations.CONFIG.CARTE.ModeExport = True

                Dim g As Graphics = Graphics.FromImage(BMPC)
                g.TranslateTransform(-BoundsImg.X, -BoundsImg.Y)
                g.Clear(Color.Transparent)
                g.SetClip(Me.oC.mBackGround.GetRoundedRectPath)
                Dim ExportReelRect As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                Me.DrawEtiquettes(g, ET.ID, ExportReelRect.ToRectangleF)

                g.Dispose()

                Config.Déclarations.CONFIG.CARTE.ModeExport = False
                Me.oC.SaveCalque(BMPC, Nc, nImages - 1)
                BMPC.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Redraws every tile of label ID when it belongs to this layer. Map-level labels
        ''' (MyCarteEtiquette) are adopted by this layer before the ownership test. A label with no
        ''' displayed text on any circle loses its calque instead of being drawn.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
            '----Permet de dessiner les étiquettes quand une variable est sélectionnée
            Dim Et As MyEtiquette

            If Me.oC Is Nothing Then Exit Sub
            Et = CType(Me.oC.mEtiquettes.Item(ID), MyEtiquette)

            '----On reteste l'appartenance de l'étiquette à la couche
            '-----------------------------------
            If TypeOf Et Is MyCarteEtiquette Then Et.ParentObjet = Me
            Dim JEG As IEtiquettable = Et.ParentObjet
            If JEG Is Me Then
                'Si on a changé de couche à la création de l'étiquette
                '-----------------------------------------
                Et.ParentObjet = Me
                Dim Nc As String = Et.ID


                If Me.HasMacroTexteItems(Et.ID) Then
                    Me.oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID)

                    If Not Me.oC.ListeBMP.Contains(Nc) Then
                        Me.oC.ListeBMP.Add(Nc, New MyBMPCalque(True, Et))
                    End If
                    Dim ARR As List(Of Integer) = Me.GetTriArrayEtiquette(Et.ID)
                    If Not Me.LTE.ContainsKey(Et.ID) Then
                        Me.LTE.Add(Et.ID, ARR)
                    Else
                        Me.LTE(Et.ID) = ARR
                    End If

                    Dim IndexQuadDef As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(Et.ID)
                    If Not Me.LQE.ContainsKey(Et.ID) Then
                        Me.LQE.Add(Et.ID, IndexQuadDef)
                    Else
                        Me.LQE(Et.ID) = IndexQuadDef
                    End If


                    Dim nVI As Integer
                    nVI = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                    Dim Index As Integer
                    Dim BoundsImg As Rectangle
                    Dim BAucuneImg As Boolean
                    '------------------------------------------------------------------
                    For Index = 1 To nVI

                        Me.oC.onPerformStep()
                        BoundsImg = MyBMPCalques.GetBoundsImage(Index, Me.oC.mWidth, Me.oC.mHeight)
                        BAucuneImg = False
                        '--Test pour savoir si l'image en cours contient ou non l'encart
                        '   '-------------------------------------
                        If Me.oC.RectangleEncart IsNot Nothing Then
                            If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                                Me.oC.SaveCalque(Nothing, Nc, Index - 1)
                                BAucuneImg = True

                            End If
                        End If
                        '--Eventuellement on dessine
                        '------------------------------------
                        If Not BAucuneImg Then
                            '-----------------------
                            '-------------------INTitialisation de l'image en cours de dessin et du graphic associé
                            '   '-----------------POur chaque image
                            Dim BMPC As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                            Me.oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID & " " & Index.ToString)
                            BMPC.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Config.Déclarations.CONFIG.CARTE.ModeExport = True

                            Dim g As Graphics = Graphics.FromImage(BMPC)
                            g.TranslateTransform(-BoundsImg.X, -BoundsImg.Y)
                            g.Clear(Color.Transparent)
                            g.SetClip(Me.oC.mBackGround.GetRoundedRectPath)
                            Dim ExportReelRect As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                            Me.DrawEtiquettes(g, Et.ID, ExportReelRect.ToRectangleF)

                            g.Dispose()

                            Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            Me.oC.SaveCalque(BMPC, Nc, Index - 1)
                            BMPC.Dispose()
                        End If
                    Next
                Else

                    Me.oC.ListeBMP.Remove(Nc)
                End If
            End If
        End Sub


        ''' <summary>
        ''' Redraws every label owned by this layer, each into its own calque named by the label ID.
        ''' Circle labels whose parent carries the same layer name are re-parented to this object
        ''' first; labels without displayed text lose their calque.
        ''' </summary>
        Friend Sub RedrawEtiquettes() Implements IEtiquettable.RedrawEtiquettes
            If Me.oC Is Nothing Then Exit Sub


            Me.oC.mCercles.SetParentCarte(Me.oC)

            Dim ReelRect As Region

            '----Dans le cas ou le drawclip est coché, on dessine seulement ce qui est dans 
            '---La zone dessinée.
            '------------------------------------------------------------------
            If Me.oC.mCercles.IsDrawOnlyIntersect Then ReelRect = Me.oC.GetRegion
            '----Version ou toutes les zones sont dessinées
            '----------------------------------------------

            Dim Nc As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then

                '-----On dessine les unes après les autres toutes les étiquettes qui appartiennent à ces cercles
                '----
                Dim IndexEt As DictionaryEntry
                Dim ET As MyEtiquette
                Dim JEG As IEtiquettable
                For Each IndexEt In Me.oC.mEtiquettes
                    ET = CType(IndexEt.Value, MyEtiquette)
                    If TypeOf ET Is MyCercleEtiquette AndAlso ET.ParentObjet.NomCouche = Me.NomCouche Then ET.ParentObjet = Me
                    JEG = ET.ParentObjet
                    If JEG Is Me Then
                        'Si on a changé de couche à la création de l'étiquette
                        '-----------------------------------------
                        ET.ParentObjet = Me

                        Dim Nce As String = ET.ID

                        If Me.HasMacroTexteItems(ET.ID) Then
                            Me.oC.onProgressInfoText("Dessin des étiquettes :" & ET.ID)
                            If Not Me.oC.ListeBMP.Contains(Nce) Then
                                Me.oC.ListeBMP.Add(Nce, New MyBMPCalque(True, ET))
                            End If
                            Dim ARR As List(Of Integer) = Me.GetTriArrayEtiquette(ET.ID)
                            If Not Me.LTE.ContainsKey(ET.ID) Then
                                Me.LTE.Add(ET.ID, ARR)
                            Else
                                Me.LTE(ET.ID) = ARR
                            End If

                            Dim IndexQuadDef As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(ET.ID)
                            If Not Me.LQE.ContainsKey(ET.ID) Then
                                Me.LQE.Add(ET.ID, IndexQuadDef)
                            Else
                                Me.LQE(ET.ID) = IndexQuadDef
                            End If

                            Dim nVI As Integer
                            nVI = MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                            Dim Index As Integer
                            Dim BoundsImg As Rectangle
                            Dim BAucuneImg As Boolean
                            '------------------------------------------------------------------
                            For Index = 1 To nVI
                                Me.oC.onPerformStep()
                                BoundsImg = MyBMPCalques.GetBoundsImage(Index, Me.oC.mWidth, Me.oC.mHeight)
                                BAucuneImg = False
                                '--Test pour savoir si l'image en cours contient ou non l'encart
                                '   '-------------------------------------
                                If Me.oC.RectangleEncart IsNot Nothing Then
                                    If Not BoundsImg.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                                        Me.oC.SaveCalque(Nothing, Nce, Index - 1)
                                        BAucuneImg = True

                                    End If
                                End If
                                '--Eventuellement on dessine
                                '------------------------------------
                                If Not BAucuneImg Then
                                    '-----------------------
                                    '-------------------INTitialisation de l'image en cours de dessin et du graphic associé
                                    '   '-----------------POur chaque image
                                    Dim BMPC As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                                    Me.oC.onProgressInfoText("Dessin des étiquettes :" & ET.ID & " " & Index.ToString)
                                    BMPC.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                                    Config.Déclarations.CONFIG.CARTE.ModeExport = True
                                    Dim g As Graphics = Graphics.FromImage(BMPC)
                                    g.TranslateTransform(-BoundsImg.X, -BoundsImg.Y)
                                    g.Clear(Color.Transparent)
                                    g.SetClip(Me.oC.mBackGround.GetRoundedRectPath)
                                    ' In clip mode the clip becomes the map region intersected
                                    ' with the rounded background, replacing the rounded clip set
                                    ' just before.
                                    If Me.oC.mCercles.IsDrawOnlyIntersect Then
                                        '----On définit la zone de clipping
                                        ' 1 avec le cliptbounds et l'interfaceclip
                                        ' 2 puis a l'interieur on dessine chaque objet en limitant le clip par rapport à la zone de l'objet
                                        Dim RTile As Region = ReelRect.Clone()
                                        RTile.Intersect(Me.oC.mBackGround.GetRoundedRectPath)
                                        g.SetClip(RTile, Drawing2D.CombineMode.Intersect)
                                        RTile.Dispose()
                                    Else
                                        g.SetClip(Me.oC.mBackGround.GetRoundedRectPath)
                                    End If
                                    Dim ExportReelRect As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                                    Me.DrawEtiquettes(g, ET.ID, ExportReelRect.ToRectangleF)

                                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                                    '----On termine le traçage du calque
                                    '-------------------------------------
                                    g.Dispose()
                                    Me.oC.SaveCalque(BMPC, Nce, Index - 1)
                                    BMPC.Dispose()
                                End If
                            Next
                        Else
                            Me.oC.ListeBMP.Remove(Nce)
                        End If
                    End If
                Next

                '----Suppression de tous les objets de la carte
                '----------------------------------------
            Else
                Me.RemoveCalques()
            End If
        End Sub
        ''' <summary>
        ''' Returned to the dock manager as the object behind both class legend entries.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return Me.mInterval.mLegends
        End Function

        ''' <summary>
        ''' Dock callback drawing the class legend, only inside the zoom range.
        ''' </summary>
        Private Sub DrawLegendeCallBack(ByVal g As Graphics)
            If Me.IsDrawableZoom Then Me.mInterval.mLegends.Draw(g)
        End Sub
        ''' <summary>
        ''' Dock callback drawing the class histogram, only inside the zoom range and when it is
        ''' enabled, after loading the current classes into it.
        ''' </summary>
        Private Sub DrawLegendeHisto(ByVal g As Graphics)
            If Me.IsDrawableZoom Then
                If Me.mInterval.mGraphLegend.IsAffiche Then
                    Me.mInterval.mGraphLegend.SetGraph(Me.mInterval)
                    Me.mInterval.DrawGraph(g)
                End If
            End If
        End Sub



#End Region

#Region "Légende des diagrammes"
        ''' <summary>
        ''' Dock callbacks for the diagram legend and its graph, drawn only inside the zoom range.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As Graphics) Implements ICoucheMSH.DrawLegende
            If Me.IsDrawableZoom Then Me.mGraphs.DrawLegende(g)
        End Sub
        Public Sub DrawGraphLegende(ByVal g As Graphics) Implements ICoucheMSH.DrawGraphLegende
            If Me.IsDrawableZoom Then Me.mGraphs.DrawGraphLegende(g)
        End Sub
        Private Function GetCalqueLegendeDiagrammeObject() As Object
            Return Me.mGraphs
        End Function

#End Region

#Region "Legende"
        ''' <summary>
        ''' Registers the class legend and its histogram with the dock manager under "ANALYSE DES
        ''' CERCLES &lt;NAME&gt;" and "ANALYSE DES CERCLES HISTO &lt;NAME&gt;". When the legend had
        ''' no calque name yet, stale entries under those names are removed first. When both share
        ''' the same non-floating anchor, only the legend's Redraw is called. An empty layer, or a
        ''' layer without classes, loses both entries.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            If Me.oC Is Nothing Then Exit Sub

            Dim Nc As String = Me.NomCouche.ToUpper
            '----On vérifie au préalabale que le nom de la couche n'a pas été modifiée par un rename.
            '-------------------------------------------
            Dim NomCalque As String = "ANALYSE DES CERCLES " & Nc.ToUpper
            Dim NomCalqueHisto As String = "ANALYSE DES CERCLES HISTO " & Nc.ToUpper
            If Me.Count > 0 Then
                '---On ajoute tout de suite une légende au tableur de légendes
                '-------------------------
                If Me.mInterval.Count > 0 Then
                    If Me.mInterval.mLegends.Calque = Nothing Then
                        Me.oC.mDockManager.Remove(NomCalque)
                        Me.oC.mDockManager.Remove(NomCalqueHisto)

                    End If
                    Me.mInterval.mLegends.Calque = NomCalque
                    Me.mInterval.mGraphLegend.Calque = NomCalqueHisto
                    Me.oC.mDockManager.Add(Me.mInterval.mLegends, AddressOf DrawLegendeCallBack, AddressOf GetCalqueLegendeObject)
                    Me.oC.mDockManager.Add(Me.mInterval.mGraphLegend, AddressOf DrawLegendeHisto, AddressOf GetCalqueLegendeObject)
                    If Me.mInterval.mLegends.Ancre = Me.mInterval.mGraphLegend.Ancre And Me.mInterval.mLegends.Ancre <> AncreEnum.Flottant Then

                        Me.oC.mDockManager.Redraw(Me.oC, Me.mInterval.mLegends)
                        Exit Sub
                    Else
                        Me.oC.mDockManager.Redraw(Me.oC, Me.mInterval.mLegends)
                        Me.oC.mDockManager.Redraw(Me.oC, Me.mInterval.mGraphLegend)
                        Exit Sub
                    End If
                End If

            Else
                Me.RemoveCalques()
                '-----On efface tout
            End If
            Me.oC.mDockManager.Remove(NomCalque)
            Me.oC.mDockManager.Remove(NomCalqueHisto)
        End Sub
        ''' <summary>
        ''' Same registration for the diagram legend and its graph under "LEGENDES DU CERCLES
        ''' &lt;NAME&gt;" and "LEGENDES DU CERCLES GRAPH &lt;NAME&gt;". Without diagrams, or for an
        ''' empty layer, the entries and the diagram calque are removed.
        ''' </summary>
        Friend Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            If Me.oC Is Nothing Then Exit Sub

            Dim Nc As String = Me.NomCouche.ToUpper
            '----On vérifie au préalabale que le nom de la couche n'a pas été modifiée par un rename.
            '-------------------------------------------
            Dim NomCalque As String = "LEGENDES DU CERCLES " & Nc
            Dim NomCalqueHisto As String = "LEGENDES DU CERCLES GRAPH " & Nc
            If Me.Count > 0 Then
                '---On ajoute tout de suite une légende au tableur de légendes
                '-------------------------
                If Me.mGraphs.HasGraphs Then
                    If Me.mGraphs.mLegend.Calque = Nothing Then
                        Me.oC.mDockManager.Remove(NomCalque)
                        Me.oC.mDockManager.Remove(NomCalqueHisto)

                    End If
                    Me.mGraphs.mLegend.Calque = NomCalque
                    Me.mGraphs.mGraphLegend.Calque = NomCalqueHisto
                    Me.mGraphs.ReinitialisationLegende()
                    Me.oC.mDockManager.Add(Me.mGraphs.mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    Me.oC.mDockManager.Add(Me.mGraphs.mGraphLegend, AddressOf DrawGraphLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    If Me.mGraphs.mLegend.Ancre = Me.mGraphs.mGraphLegend.Ancre And Me.mGraphs.mLegend.Ancre <> AncreEnum.Flottant Then

                        Me.oC.mDockManager.Redraw(Me.oC, Me.mGraphs.mLegend)
                        Exit Sub
                    Else

                        Me.oC.mDockManager.Redraw(Me.oC, Me.mGraphs.mLegend)
                        Me.oC.mDockManager.Redraw(Me.oC, Me.mGraphs.mGraphLegend)
                        Exit Sub
                    End If
                End If
            Else
                Me.RemoveCalques()
                '-----On efface tout
            End If
            Me.oC.ListeBMP.Remove("DIAGRAMMES DU CERCLES " & Nc.ToUpper)

            Me.oC.mDockManager.Remove(NomCalque)
            Me.oC.mDockManager.Remove(NomCalqueHisto)
        End Sub
#End Region

#Region "Zones dessinées car il n'y a aucun élément construit"

        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As System.Drawing.RectangleF) Implements ICoucheMSH.Draw

        End Sub

        ''' <summary>
        ''' Draws every circle directly into g, without tiles or spatial index, with geometry opened
        ''' and closed around the loop.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.Draw
            If Me.IsDrawableZoom Then
                Me.OpenPTS()
                Dim Piliers As MyCercle

                For Each Piliers In Me.List
                    Piliers.Draw(g)
                Next
                Me.ClosePTS()
            End If

        End Sub
        ''' <summary>
        ''' Draws label ID into g. Every circle's label is hidden through MyCercle's default
        ''' property, then only circles found in LQE(ID) under the clip bounds are shown and drawn.
        ''' Row in that quadtree is IndexPostionDansFichier - 1, used here as a list position, so
        ''' rows must follow list order; RecreerTableSELRAZO and the save methods renumber them that
        ''' way. LQE(ID) must have been built by a RedrawEtiquettes call.
        ''' </summary>
        Public Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.DrawEtiquettes


            '----Dessine toutes les étiquettes comprises dans le datascreen

            '----On rend toutes les étiquettes invisibles avant de sélectionner celles à afficher

            For Each C As MyCercle In Me.List
                C(ID) = False
            Next

            '-----On teste si l'étiquette dans sa globalité sort du cadre
            '------------------------------
            If Me.IsDrawableZoom Then
                '*************************Etiquettes loading ***********************

                Me.OpenPTS()
                Dim ClBounds As RectangleF = g.ClipBounds

                Dim ARR As List(Of IQuadObject)
                ARR = CType(Me.LQE(ID).Query(New MyRectangleF(ClBounds.X, ClBounds.Y, ClBounds.Width, ClBounds.Height)), List(Of IQuadObject))
                Dim IS1 As Integer
                Dim C As MyCercle
                For IS1 = 0 To ARR.Count - 1
                    C = Me.Item(ARR(IS1).Row)
                    C(ID) = True
                    C.DrawEtiquette(g, ID, RealScreenBounds)
                Next
                Me.ClosePTS()
            End If
        End Sub

        ''' <summary>
        ''' Returns the circle positions in label drawing order. When the label has a sort variable
        ''' present in the table, a script is compiled that copies the table into a temporary one
        ''' with the sort variable and Tri = _N_ - 1, sorts it by that variable (descending when not
        ''' ascending), and the Tri column is read back in sorted order; the temporary file is then
        ''' erased. Otherwise, or when the script produces no file, the order is 0 to Count - 1.
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
            Dim A As New List(Of Integer)


            If Me.oC.mEtiquettes.Item(ID).TriIndex > -1 Then
                If Me.TableSELRAZO IsNot Nothing Then
                    If Me.TableSELRAZO.mVariables.Count > Me.oC.mEtiquettes.Item(ID).TriIndex Then
                        '--On créé une table temporaire avec une variable Ordre à la fin qui récupérera l'index
                        '--On lance le tri du fichier par rapport à la bonne variable
                        '----On récupère la colonne et on renvoi ce tableau
                        '-------------------------------------------------------
                        Dim TempFile As String = Config.Fonctions.GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                        Dim VarTri As String = Me.TableSELRAZO.mVariables.Item(Me.oC.mEtiquettes.Item(ID).TriIndex).Nom
                        Dim CS As String = ""
                        CS &= "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(TempFile) & " ;" & vbCrLf
                        CS &= "  Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.TableSELRAZO.Fichier) & " ;" & vbCrLf
                        CS &= "  Tri = _N_ - 1 ;" & vbCrLf
                        CS &= "  Keep " & VarTri & " Tri ;" & vbCrLf
                        CS &= "Fintab ;"
                        CS &= "Proc TRI ;" & vbCrLf
                        CS &= "  Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(TempFile) & " ;" & vbCrLf
                        CS &= "  By " & VarTri & " ;" & vbCrLf
                        If Not Me.oC.mEtiquettes.Item(ID).IsTriAscendant Then CS &= "  Descendant ;" & vbCrLf

                        CS &= "Finproc ;"

                        SELRAZO.Utilities.Fonctions.EventRaiser.onCompile(CS, True, True)
                        If System.IO.File.Exists(TempFile) Then
                            Dim TBT As New MyTable
                            TBT.Fichier = TempFile
                            Dim VarIndex As Integer = TBT.VariablesAttributs.IndiceVariable("TRI")
                            For I As Integer = 1 To TBT.N
                                Dim LigneText() As String
                                LigneText = TBT.RecupLigneTexte(I)
                                A.Add(Integer.Parse(LigneText(VarIndex)))
                            Next
                            TBT.CloseTable()
                            TBT.EffaceFichier()
                            Return A
                        End If
                    End If
                End If
            End If
            For Indice As Integer = 0 To Me.Count - 1
                A.Add(Indice)
            Next
            Return A
        End Function

        ''' <summary>
        ''' Builds the quadtree of label rectangles for label ID, walking circles in the order
        ''' stored in LTE(ID), which must hold one entry per circle. Each label region is measured
        ''' on a scratch 100 x 100 bitmap; empty regions are skipped. Without overlap allowed, a
        ''' rectangle is inserted only when nothing already in the tree intersects it, so the label
        ''' earlier in the sort order wins: if circles A then B have overlapping labels, only A's is
        ''' kept.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            'Retourne un MyQuadTripointIndex contenant les rectangles des étiquettes
            'qui peuvent être dessinées.
            '-----------------------------------------------

            '----On commence par récupérer le vecteur de Tris (déja fait)
            '----On crée un image bmp et on calcule la zone de chaque étiquette
            '----Puis on teste si elle empiete sur celles déjà retenues dans le quad
            '-------------------------------------------------------
            '----Init de la table d'indexages
            '-------------------------------------------------------
            Dim OkChevauchement As Boolean = Me.oC.mEtiquettes.Item(ID).IsChevauchement
            Dim LC As List(Of Integer)

            Dim QUAD As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            Dim BMP As New Bitmap(100, 100)
            Dim G As Graphics = Graphics.FromImage(BMP)

            LC = CType(Me.LTE.Item(ID), List(Of Integer))
            For Ic As Integer = 0 To Me.Count - 1
                Dim C As MyCercle = Me.Item(LC(Ic))
                C.OpenPTS()

                Dim R As Region = C.GetRegionEtiquette(G, ID)

                If Not R.IsEmpty(G) Then
                    Dim RT As RectangleF = R.GetBounds(G)
                    ' Row is IndexPostionDansFichier - 1, which DrawEtiquettes and the hit tests
                    ' use as a list position.
                    Dim PX As New MyRectangleF(New MyTriPoint(RT.X, RT.Y), New MyTriPoint(RT.Right, RT.Bottom), C.IndexPostionDansFichier - 1)
                    If Not OkChevauchement Then
                        Dim array As List(Of IQuadObject) = QUAD.Query(PX)
                        If array.Count = 0 Then
                            QUAD.Insert(PX)
                        End If
                    Else
                        QUAD.Insert(PX)
                    End If
                End If
                C.ClosePTS()
            Next
            G.Dispose()
            BMP.Dispose()
            Return QUAD
        End Function
#End Region

        ''' <summary>
        ''' False outside the zoom range (the Boolean default); otherwise asks the diagram legend.
        ''' </summary>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            If Me.IsDrawableZoom Then Return Me.mGraphs.mLegend.IsOnObject(x, y)
        End Function
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            If Me.IsDrawableZoom Then Return Me.mGraphs.mGraphLegend.IsOnGraph(x, y)
        End Function
        ''' <summary>
        ''' Probes every label quadtree in LQE with a 1 x 1 rectangle centred on the mouse: x = 10
        ''' gives 9.5 to 10.5. Each candidate circle confirms the hit with its own IsOnEtiquette;
        ''' False when nothing is hit or outside the zoom range.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal PositionSouris As System.Drawing.Point) As Boolean Implements ICoucheMSH.IsOnEtiquette, IEtiquettable.IsOnEtiquette
            'Retourne true s'il y a une etiquette afichée à cet
            'endroit
            '-------------------------------------
            If Me.IsDrawableZoom Then
                Dim I As DictionaryEntry
                Dim S As String
                Dim ARR As List(Of IQuadObject)
                For Each I In Me.LQE
                    S = CStr(I.Key)
                    ARR = CType(Me.LQE(S).Query(New MyRectangleF(CDbl(PositionSouris.X - 0.5), CDbl(PositionSouris.Y - 0.5), 1, 1)), List(Of IQuadObject))
                    Dim IS1 As Integer
                    Dim C As MyCercle
                    For IS1 = 0 To ARR.Count - 1
                        C = Me.Item(ARR(IS1).Row)
                        If C.IsOnEtiquette(S, PositionSouris) Then
                            Return True
                        End If
                    Next
                Next
            End If
        End Function
        ''' <summary>
        ''' Same probe as the Point overload, for Short coordinates.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            'Retourne true s'il y a une etiquette afichée à cet
            'endroit
            '-------------------------------------
            If Me.IsDrawableZoom Then
                Dim I As DictionaryEntry
                Dim S As String
                Dim ARR As List(Of IQuadObject)

                For Each I In Me.LQE
                    S = CStr(I.Key)
                    ARR = CType(Me.LQE(S).Query(New MyRectangleF(CDbl(x - 0.5), CDbl(y - 0.5), 1, 1)), List(Of IQuadObject))
                    Dim IS1 As Integer
                    Dim C As MyCercle
                    For IS1 = 0 To ARR.Count - 1
                        C = Me.Item(ARR(IS1).Row)
                        If C.IsOnEtiquette(S, New System.Drawing.Point(x, y)) Then
                            Return True
                        End If
                    Next
                Next
            End If
        End Function
        ''' <summary>
        ''' Returns the first label confirmed under the mouse, in LQE enumeration order, or Nothing.
        ''' </summary>
        Public Function GetEtiquette(ByVal PositionSouris As System.Drawing.Point) As IEtiquettes Implements ICoucheMSH.GetEtiquette, IEtiquettable.GetEtiquette
            '-------------------------------------
            If Me.IsDrawableZoom Then
                Dim I As DictionaryEntry
                Dim S As String
                Dim ARR As List(Of IQuadObject)
                For Each I In Me.LQE
                    S = CStr(I.Key)
                    ARR = CType(Me.LQE(S).Query(New MyRectangleF(CDbl(PositionSouris.X - 0.5), CDbl(PositionSouris.Y - 0.5), 1, 1)), List(Of IQuadObject))
                    Dim IS1 As Integer
                    Dim C As MyCercle
                    For IS1 = 0 To ARR.Count - 1
                        C = Me.Item(ARR(IS1).Row)
                        If C.IsOnEtiquette(S, PositionSouris) Then
                            Return C.GetEtiquette(S, PositionSouris)
                        End If
                    Next
                Next
            End If
        End Function

        ''' <summary>
        ''' True without a parent map; otherwise True only when ZoomFactor * 100 lies strictly
        ''' between the limits, False by default. Example: ZoomFactor 0.5 gives 50, drawn with
        ''' limits 0 and 100000000 but not with a lower limit of 50.
        ''' </summary>
        Private Function IsDrawableZoom() As Boolean
            If Me.oC Is Nothing Then Return True
            If Me.oC.ZoomFactor * 100 < Me.ZoomLimiteSup And Me.oC.ZoomFactor * 100 > Me.ZoomLimiteInf Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' True when a circle lies under x, y inside the zoom range.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem
            If Me.IsDrawableZoom Then
                For Each P As MyCercle In Me.List
                    If P.IsOnObject(x, y) Then Return True
                Next
            End If
        End Function
        ''' <summary>
        ''' First circle in list order under x, y, or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            If Me.IsDrawableZoom Then
                For Each P As MyCercle In Me.List
                    If P.IsOnObject(x, y) Then Return P
                Next
            End If
        End Function

        ''' <summary>
        ''' List position of the first circle under x, y, or -1.
        ''' </summary>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            If Me.IsDrawableZoom Then
                Dim Indice As Integer
                Dim P As MyCercle
                For Indice = 0 To Me.Count - 1
                    P = Me.Item(Indice)
                    If P.IsOnObject(x, y) Then
                        Return Indice
                    End If
                Next
            End If
            Return -1
        End Function


        ''' <summary>
        ''' Returns a clone of the whole layer, not only the circles hit, as soon as one circle lies
        ''' under x, y; Nothing otherwise.
        ''' </summary>
        Public Function IsOnObjects(ByVal x As Integer, ByVal y As Integer) As MyCercles
            If Me.IsDrawableZoom Then
                For Each P As MyCercle In Me.List
                    If P.IsOnObject(x, y) Then Return CType(Me.Clone, MyCercles)
                Next
            End If
            Return CType(Nothing, MyCercles)
        End Function

        ''' <summary>
        ''' Position of R compared by reference, not by ID.
        ''' </summary>
        Public Function IndexOf(ByVal R As MyCercle) As Integer
            Dim I As Integer
            For I = 0 To Me.List.Count - 1
                If Me.Item(I) Is R Then
                    Return I
                End If
            Next
        End Function

        ''' <summary>
        ''' True when some circle uses an icon that is either a built-in one (Icone other than 99)
        ''' or an existing file.
        ''' </summary>
        Public Function HasIcones() As Boolean
            For Each C As MyCercle In Me.List
                If C.mBack.Back.mIcone.IsIcone AndAlso (C.mBack.Back.mIcone.Icone <> 99 Or File.Exists(C.mBack.Back.mIcone.Filename)) Then
                    Return True
                End If
            Next
        End Function


        ''' <summary>
        ''' The copy carries no parent map, quadtree, MSH reader, label caches (LQE, LTE) or bounds;
        ''' SetParentCarte and ReBuildSpatialIndex must run before it is drawn. Its table is a new
        ''' MyTable on the same file.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheMSH.Clone
            'On créer un nouveau groupe sans parent. On clone absolument tous les cercles
            Dim GRT As New MyCercles
            '-----------------------------------------------------
            GRT.mNom = Me.mNom
            GRT.mLabelCouche = Me.mLabelCouche
            GRT.mIsCoucheVisible = Me.mIsCoucheVisible

            GRT.FichierSourceMSH = Me.FichierSourceMSH

            GRT.mBack = CType(Me.mBack.Clone, MyPathBackground)
            GRT.Width = Me.Width
            GRT.Tension = Me.Tension
            If Not Me.TaSELRAZO Is Nothing Then
                GRT.TaSELRAZO = New MyTable
                GRT.TaSELRAZO.Fichier = Me.TaSELRAZO.Fichier
                ' Cloning also updates this layer's PathTaSELRAZO, LibTaSELRAZO and
                ' NomFicTaSELRAZO; SetLibrairieEtNom may show the library prompt.
                Me.PathTaSELRAZO = Me.TaSELRAZO.Fichier
                Me.SetLibrairieEtNom()
            End If
            GRT.PathTaSELRAZO = Me.PathTaSELRAZO
            GRT.LibTaSELRAZO = Me.LibTaSELRAZO
            GRT.NomFicTaSELRAZO = Me.NomFicTaSELRAZO
            GRT.mIDIndex = Me.mIDIndex

            GRT.mRayonIndex = Me.mRayonIndex
            If Not Me.mProjection Is Nothing Then GRT.mProjection = CType(Me.mProjection.Clone, Parseur.GeoProjections.IProjection)
            GRT.Vars = CType(Me.Vars.Clone, MyVariables)

            GRT.mGraphs = CType(Me.mGraphs.Clone, MyGraphs)

            '----on récupère les intervals
            '----------------------------------------------------------------
            GRT.mInterval = CType(Me.mInterval.Clone, MyIntervals)

            GRT.mValeurIndex = Me.mValeurIndex

            GRT.mSchemaCouleur = Me.mSchemaCouleur
            GRT.mSchemaPuce = Me.mSchemaPuce
            GRT.mSchemaBordure = Me.mSchemaBordure
            GRT.mTypeDeSchema = Me.mTypeDeSchema
            GRT.ValueType = Me.ValueType
            GRT.mRapportStat = CType(Me.mRapportStat.Clone, MyRapportStatistiques)

            GRT.mZoomLimiteInf = Me.mZoomLimiteInf
            GRT.mZoomLimiteSup = Me.mZoomLimiteSup

            '----Info bulles

            GRT.mBulle = CType(Me.mBulle.Clone, MyCarte.MyInfoBulle)

            Dim C As MyCercle

            For Each C In Me.List

                GRT.AddMSH(CType(C.Clone, MyCercle), False, False)
            Next


            Return GRT
        End Function
        ''' <summary>
        ''' Disposes every circle, closes the table, disposes Vars, empties the list, disposes the
        ''' tooltip and forces a garbage collection.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheMSH.Dispose
            For Each S As MyCercle In Me.List
                S.Dispose()
            Next

            If Me.TaSELRAZO IsNot Nothing Then Me.TaSELRAZO.CloseTable()


            Me.Vars.Dispose()
            Me.Clear()

            Me.mBulle.Dispose()

            System.GC.Collect()
        End Sub

        ''' <summary>
        ''' Serialisation constructor: fields are restored by MySerialiseur, which GetObjectData
        ''' feeds with the same arguments.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyCercle), True, False)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements ICoucheMSH.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyCercle), True, False)
        End Sub

#Region "Options de layers"

        ''' <summary>
        ''' Nine menu entries, positions 0 to 8 in CalqueOptionName and CalqueSetOption.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 9
        End Function

        ''' <summary>
        ''' Entry 7 gets a trailing " *" while some circles are flagged as drawn, marking geometry
        ''' that still needs saving.
        ''' </summary>
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Intérieur"
                Case 2
                    Return "Bordures"
                Case 3
                    Return "Etiquettes"
                Case 4
                    Return "Diagrammes"
                Case 5
                    Return "Discrétisation"
                Case 6
                    Dim A As String = "Légende"
                    Return A
                Case 7
                    Dim A As String = "Enregistrer (.msh)"
                    If Me.IsDessine Then
                        A &= " *"
                    End If
                    Return A
                Case 8
                    Return "Trier"
            End Select
        End Function

        ''' <summary>
        ''' Runs menu entry Index: each dialog that returns OK redraws only the calques it affects,
        ''' then repaints the map.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If Me.SetProprietes Then
                        Me.RedrawCercles()
                        Me.RedrawEtiquettes()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 1
                    If Me.mBack.SetInterieur Then
                        Me.ChangeProprietesItemsInterieur()
                        Me.RedrawCercles()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If

                Case 2
                    If Me.mBack.Bord.SetBordure Then
                        Me.ChangeProprietesItemsBordures()
                        Me.RedrawCercles()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 3
                    If Me.oC.mEtiquettes.SetProprietes(Me.oC) Then
                        Me.RedrawEtiquettes()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 4

                    Dim DCF As New Formes.Dessin.Diagrammes.DiagrammeVSUP(Me.oC, Me)
                    If DCF.ShowDialog() = DialogResult.OK Then

                        Me.CalculeSTATS()

                        Me.RedrawDiagrammes()
                        Me.RedrawLegendeDiagrammes()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.mP.P.Invalidate()
                    End If
                    DCF.Close()
                Case 5
                    Dim ND As IDiscretisable = Me
                    If ND.SetClasseQuartile() Then
                        Me.RedrawCercles()
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 6

                    Dim ND As IDiscretisable = Me
                    If ND.Intervals.SetLegende() Then
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 7
                    ' Geometry is opened before the save, and SaveAs is called with the layer's
                    ' own name, IsOpenPTS True and no panel reinitialisation.
                    Me.OpenPTS()
                    Me.OpenPTSItems()
                    Me.SaveAs(Me.NomCouche, Me.oC, True, False)


                Case 8
                    Me.TriMSH()
            End Select

        End Sub


        ''' <summary>
        ''' Only entries 1 (interior on a rectangle) and 2 (border on a horizontal line) draw a
        ''' preview; the others return a transparent bitmap.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim RT As New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(RT)
            g.Clear(Color.Transparent)
            Select Case Index
                Case 0


                Case 1
                    Dim RR As New Rectangle(0, 0, W, H)
                    Dim G3 As New System.Drawing.Drawing2D.GraphicsPath
                    G3.AddRectangle(RR)
                    Me.mBack.Back.Draw(g, G3)
                    G3.Dispose()
                Case 2
                    Dim R3 As New System.Drawing.Drawing2D.GraphicsPath
                    R3.AddLine(0, CType(H / 2, Single), CType(W, Single), CType(H / 2, Single))
                    Me.mBack.Bord.Draw(g, R3, False)
                    R3.Dispose()
                Case 3

                Case 4

                Case 5

                Case 6

                Case 7

                Case 8

            End Select
            g.Dispose()
            Return RT
        End Function
        ''' <summary>
        ''' Header of 36 pixels plus 16 per option: 36 + 16 * 9 = 180.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Dim Piliers As Short
            Piliers = CType(36 + 16 * Me.CalqueNbOption, Short)
            Return Piliers
        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        ''' <summary>
        ''' Inverse of the layout above, rounded down: x = 36 to 51 gives 0, x = 100 gives Int(64 /
        ''' 16) = 4, and x below 36 gives a negative index.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            Return CType(Int((x - 36) / 16), Short)
        End Function
#End Region
    End Class

End Namespace
