' Keeps a layer of map polygons as a list and drives everything done to the layer as a group:
' saving and restoring its style as XML, binding its attribute table, classifying polygons by an
' analysis variable, and rendering it as tiled bitmaps on the parent map. Each polygon's look
' comes from the layer background, from an interval or category legend, or from the missing-value
' style, and the Appliquer methods copy that look onto every polygon. Geometry stays in the .msh
' file and is opened on demand through OpenPTS and each polygon's own OpenPTS, so indexing and
' drawing methods open points, work, then restore the earlier open state. A quadtree in mTreeQuad
' serves viewport queries, selection and hit tests, while LTE and LQE hold one drawing order and
' one quadtree per label ID. A Redraw pass must fill LTE before LQE, and must fill LQE before
' DrawEtiquettes, IsOnEtiquette or GetEtiquette can find labels.
Imports System.Runtime.Serialization
Imports SELRAZO.Parseur.GeoProjections
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Utilities
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Data
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Config
Imports SELRAZO.Config.Index
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Formes.Dialogues
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Dessin.Diagrammes
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Carte.Formes.Configuration
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Formes.Discretisation
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Windows.Forms.Librairies
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Serialisation
Namespace Couches.Polygones
    <Serializable()> Partial Public Class MyPolygones
        Inherits System.Collections.CollectionBase
        Implements ICoucheMSH, ICalque, IDiscretisable, IAttributable, IProjectable, ILegendable, IEtiquettable, IDrawable, IRapportable, IRequetable
        ''' <summary>
        ''' Layer name. Upper-cased, it forms every bitmap and dock key built by the Redraw methods,
        ''' and labels are tied to this layer by comparing their parent's NomCouche against it.
        ''' </summary>
        Public mNom As String
        Public mLabelCouche As String
        ''' <summary>
        ''' Read and written through IsCoucheVisible, whose setter only asks for a redraw when the
        ''' value actually changes.
        ''' </summary>
        Public mIsCoucheVisible As Boolean = True
        ''' <summary>
        ''' Width and Tension are copied onto each polygon by SetProprietesTo and are read back from
        ''' another layer or polygon by the GetProprietesFrom methods.
        ''' </summary>
        Public Width As Integer = 1
        ''' <summary>
        ''' Layer default background and border. Polygons receive clones of it, and it is the look a
        ''' polygon falls back to when no analysis variable is set, when its value matches no
        ''' interval, or when its legend uses a symbol.
        ''' </summary>
        Public mBack As New MyPathBackground(False)

        Public Tension As Single = 0
        ''' <summary>
        ''' Position in Vars of the analysis variable; -1 means no analysis, in which case
        ''' HasBackgroundChanged expects every polygon to carry the plain layer background.
        ''' </summary>
        Public mValeurIndex As Integer = -1
        ''' <summary>
        ''' Chooses between the interval test on mValeur and the category test on Categorie, both
        ''' when applying legends and when checking for changed backgrounds.
        ''' </summary>
        Public mValueType As Fonctions.TypeValeur = Fonctions.TypeValeur.Numerique
        ''' <summary>
        ''' Classes, their legends and the missing-value style. A Count of zero means no
        ''' discretisation is active, which is the case where SetStyle pushes the layer look onto
        ''' every polygon.
        ''' </summary>
        Public mInterval As New MyIntervals
        Public mSchemaCouleur As String = Déclarations.CONFIG.CARTE.SchemaCouleurDefaut
        Public mSchemaPuce As String = Déclarations.CONFIG.CARTE.SchemaPuceDefaut
        ''' <summary>
        ''' With Puces, polygons keep the layer background and carry a symbol in mPuceSchema; with
        ''' any other scheme they take the class background and mPuceSchema is cleared.
        ''' </summary>
        Public mTypeDeSchema As TypeDeSchemaEnum = TypeDeSchemaEnum.Couleurs
        ''' <summary>
        ''' Attribute variables of the layer; their Stat members are filled by CalculeSTATS and
        ''' their indices are what mValeurIndex and mIDIndex point at.
        ''' </summary>
        Public Vars As New MyVariables
        ''' <summary>
        ''' Handed to MyMSH when geometry is read on demand, and set only when still empty by
        ''' SetProjectionBeforeProjecting.
        ''' </summary>
        Public mProjection As IProjection
        ''' <summary>
        ''' Full path of the attribute table. Together with the library name and bare file name
        ''' below, filled by SetLibrairieEtNom, it lets OpenPathMIGetMSH find the table again when
        ''' this exact path no longer exists.
        ''' </summary>
        Public PathTaSELRAZO As String
        Public LibTaSELRAZO As String
        Public NomFicTaSELRAZO As String

        <NonSerialized(), NonSerialisable()> _
        Public mIsOpenPTS As Boolean = False
        ''' <summary>
        ''' Attribute table of the layer, reached through TableSELRAZO. It stays Nothing until the
        ''' layer is loaded from or saved to a .msh, and TriMSH, Rechercher, GetVecteurValeur and
        ''' the save paths all branch on whether it is set.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public TaSELRAZO As MyTable

        Public mRapportStat As New MyRapportStatistiques
        ''' <summary>
        ''' Position of the identifier variable, held as Single but always read through CInt; -1
        ''' means no identifier, which TriMSH refuses to work with.
        ''' </summary>
        Public mIDIndex As Single = -1
        ''' <summary>
        ''' Geometry file; OpenPTS and ClosePTS only act when this file exists, and the save paths
        ''' point it at the newly written .msh.
        ''' </summary>
        Public FichierSourceMSH As String
        ''' <summary>
        ''' Reader created by OpenPTS and disposed and cleared by ClosePTS; whether it is set is the
        ''' layer-level open state the drawing code saves and restores.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public MSH As MyMSH
        ''' <summary>
        ''' Copy of the map bounds taken in SetParentCarte and exposed as CarteBounds.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public CBounds As MyRectangleF

        ''' <summary>
        ''' Parent map. SetParentCarte sets it; most redraw, label and selection code either exits
        ''' early or needs it to be set.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Public oC As MyCartes

        ''' <summary>
        ''' Diagrams drawn over the polygons, with their own legends registered in
        ''' RedrawLegendeDiagrammes.
        ''' </summary>
        Public mGraphs As New MyGraphs

        Public IsRecreerSelrazo As Boolean = False

        ''' <summary>
        ''' Limits in percent, compared against the map ZoomFactor times 100 in IsDrawableZoom. With
        ''' Inf 50 and Sup 400 the layer draws only for zoom factors strictly between 0.5 and 4.
        ''' </summary>
        Public mZoomLimiteSup As Double = 100000000
        Public mZoomLimiteInf As Double = 0


        '***************************************************************************************
        '      ÉNUMÉRATION DES MEMBRES
        '***************************************************************************************
        <NonSerialized(), NonSerialisable()> _
        Private mDV As DatabaseDonneeView
        ''' <summary>
        ''' Quadtree of the polygons by their bounds; Nothing until built or adopted. Drawing,
        ''' SelectRegion and the hit tests query it, and each hit's Row is what those callers
        ''' report.
        ''' </summary>
        <NonSerialized(), NonSerialisable()> _
        Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)

        ''' <summary>
        ''' One label quadtree per label ID, built by GetQuadEtiquette. Each entry's Row is the
        ''' polygon's file position minus one and is used as a list index when the labels are drawn
        ''' or hit-tested.
        ''' </summary>
        Private LQE As New Hashtable
        ''' <summary>
        ''' One drawing order per label ID, from GetTriArrayEtiquette. It must be stored before
        ''' GetQuadEtiquette runs for that ID, because that method reads the order from here.
        ''' </summary>
        Private LTE As New Hashtable

        ''' <summary>
        ''' A new layer starts with a visible black border of width 2, which SetProprietesTo then
        ''' hands to each polygon added.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            mBack.Bord.IsBord = True
            mBack.Bord.mColor1 = Color.Black
            mBack.Bord.DWidth1 = 2
        End Sub

        ''' <summary>
        ''' Works out which background the current analysis would give this polygon and reports
        ''' whether the polygon's own background differs. GetXML uses it to write only polygons
        ''' whose look was changed by hand.
        ''' </summary>
        Public Function HasBackgroundChanged(ByVal Ob As MyPolygone) As Boolean
            Dim mBlack As MyPathBackground = mBack
            'Rechercher le bon style a appliquer
            If mValeurIndex > -1 Then
                'Définir le style de base
                If mValueType = Fonctions.TypeValeur.Numerique Then
                    ' Taken from the first legend's symbol flag. It only matters for a missing
                    ' value: when set, the layer background is expected, otherwise the
                    ' missing-value background.
                    Dim IsMissing As Boolean = False
                    If mInterval.Count > 0 Then IsMissing = mInterval.mLegends.Item(0).IsSymbole
                    If Not Ob.mIsMissing Then
                        Dim i As Integer
                        Dim MaxI As Double
                        Dim MinI As Double
                        ' Classes are half-open, VraiMin included and VraiMax excluded. With
                        ' classes [0,10) and [10,20), a value of 10 falls into the second class
                        ' and a value of 20 into none.
                        For i = 0 To mInterval.Count - 1 'on boucle sur les differents intervalles
                            MinI = mInterval.Item(i).Stat.VraiMin
                            MaxI = mInterval.Item(i).Stat.VraiMax
                            If Ob.mValeur >= MinI And Ob.mValeur < MaxI Then
                                If Not mInterval.mLegends(i).IsSymbole Then
                                    mBlack = mInterval.mLegends(i).mLeg.mBack
                                Else
                                    mBlack = mBack
                                End If
                                ' The first matching class wins; a value that matches no class
                                ' leaves the expected background as the layer background.
                                Exit For
                            End If
                        Next
                    Else 'La valeur est manquante
                        If IsMissing Then
                            mBlack = mBack
                        Else
                            mBlack = mInterval.BackManquant
                        End If
                    End If
                ElseIf mValueType = Fonctions.TypeValeur.Categorielle Then
                    Dim Belem As Boolean = False
                    Dim i As Integer
                    ' There is no early exit here, so when two intervals carry the same category
                    ' the later one decides. Intervals whose category is empty or a single comma
                    ' are skipped.
                    For i = 0 To mInterval.Count - 1
                        If mInterval.Item(i).Categorie <> "" And mInterval.Item(i).Categorie <> "," Then
                            If mInterval.Item(i).Categorie = Ob.Categorie Then
                                If Not mInterval.mLegends.Item(i).IsSymbole Then
                                    mBlack = mInterval.mLegends(i).mLeg.mBack
                                Else
                                    Belem = True
                                    mBlack = mBack
                                End If
                            End If
                        End If
                    Next
                    ' Belem is set only when a matching category uses a symbol legend; otherwise a
                    ' missing polygon is expected to carry the missing-value background.
                    If Ob.mIsMissing Then
                        If Belem Then
                            mBlack = mBack
                        Else
                            mBlack = mInterval.BackManquant
                        End If
                    End If
                End If
            End If
            ' True also when no expected background could be worked out, so such polygons are
            ' always written out by GetXML.
            Return mBlack Is Nothing OrElse Not Ob.mBack.Egale(mBlack)
        End Function

        'Si cette fonction retourne FALSE, alors il n'y a pas de changement
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            Dim Eti As MyEtiquette = oC.mEtiquettes.Item(Nom)
            If Eti IsNot Nothing Then
                'Changement de proprietes 
                If Not Eti.Egale(Et) Then Return True
                'Pas de changement de proprietes mais de position relative 
                If Not Eti.PositionRelative.Equals(Et.PositionRelative) Then Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' True as soon as any of the polygon's labels differs from the map-level label of the same
        ''' key, in properties or in relative position.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyPolygone) As Boolean
            Dim DE As DictionaryEntry
            For Each DE In Ob.mEtiquettes
                If HasEtiquetteChanged(DE.Key, DE.Value) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Rebuilds the layer from a Polygones element written by GetXML. Style comes first;
        ''' geometry, table, identifier, analysis, diagrams, labels and per-polygon overrides are
        ''' only restored when the Fichier element names a .msh file that exists.
        ''' </summary>
        Public Sub SetXML(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            ' Clears the list first, so polygons from any earlier load never mix with the ones
            ' read below.
            Me.Clear()
            Dim It3 As System.Xml.XPath.XPathNodeIterator
            ' The name is read before the geometry because MSH.Lance and the removal from the
            ' map's polygon collection both use it.
            NomCouche = It2.Current.GetAttribute("Nom", "")
            mInterval.Clear()
            It3 = It2.Current.Select("Libelle")
            If It3.MoveNext Then LabelCouche = It3.Current.Value
            ' Background and SchemaCouleur are read without checking MoveNext, so both elements
            ' must be present in the XML.
            It3 = It2.Current.Select("Background")
            It3.MoveNext()
            mBack.SetXML(It3)
            It3 = It2.Current.Select("SchemaCouleur")
            It3.MoveNext()
            mSchemaCouleur = It3.Current.Value
            It3 = It2.Current.Select("SchemaPuce")
            If It3.MoveNext Then mSchemaPuce = It3.Current.Value
            It3 = It2.Current.Select("TypeSchema")
            If It3.MoveNext Then
                ' Case-insensitive parse, so the scheme type name may be written in any case.
                mTypeDeSchema = System.Enum.Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)
            End If
            It3 = It2.Current.Select("Fichier")
            If It3.MoveNext Then
                Dim SplitFile As String = It3.Current.Value
                ' The stored Fichier value goes through RenvoiFichier with the .msh extension
                ' before the existence check; if the resulting file is missing, nothing past the
                ' style is restored.
                SplitFile = RenvoiFichier(SplitFile, ".msh")
                If IO.File.Exists(SplitFile) Then
                    Dim MSH As New MyMSH
                    ' Loads the file into a separate reader under this layer's name; the polygons,
                    ' projection, source path and table are then taken from the reader's IA layer.
                    MSH.Lance(oC, SplitFile, NomCouche)
                    Dim Poly As MyPolygones = MSH.IA
                    mProjection = Poly.mProjection
                    FichierSourceMSH = Poly.FichierSourceMSH
                    TableSELRAZO = Poly.TableSELRAZO
                    Dim i As Integer
                    For i = 0 To Poly.Count - 1
                        ' Add skips duplicate IDs and overwrites each polygon's background with
                        ' the layer's; the Polygone elements read at the end put back the
                        ' backgrounds that differed when saved.
                        Me.Add(Poly.Item(i))
                    Next
                    ' The quadtree of the loaded layer is adopted as it is rather than rebuilt,
                    ' which is why SetParentCarte also walks the quadtree's objects.
                    mTreeQuad = MSH.IA.TreeQuadIndex
                    SetParentCarte(oC)
                    ChangeProprietesItems()
                    ' Removes the entry under this layer name from the map's polygon collection
                    ' once the polygons have been copied across.
                    oC.mPolygones.Remove(NomCouche)
                    'Assure la compatibilité avec les anciennes versions ou l'on ajoutait
                    'automatiquement les variables de la couche au sein des variables carte lors de la projection.
                    Vars.AddImport(TableSELRAZO.VariablesAttributs)

                    It3 = It2.Current.Select("IDIndex")
                    It3.MoveNext()
                    mIDIndex = Integer.Parse(It3.Current.Value)
                    ' Prefers binding the identifier by variable name; when no variable sits at
                    ' the stored position, only the raw index is applied.
                    Dim VarI As SELRAZO.Parseur.MyVariable = TableSELRAZO.VariablesAttributs.Item(CInt(mIDIndex))
                    If VarI IsNot Nothing Then
                        SetIDVar(VarI.Nom)
                    Else
                        SetIDIndex(CInt(mIDIndex))
                    End If

                    It3 = It2.Current.Select("ValeurType")
                    It3.MoveNext()
                    mValueType = System.Enum.Parse(GetType(Fonctions.TypeValeur), It3.Current.Value)
                    It3 = It2.Current.Select("ValeurIndex")
                    It3.MoveNext()
                    mValeurIndex = Integer.Parse(It3.Current.Value)
                    If mValeurIndex > -1 Then
                        VarI = TableSELRAZO.VariablesAttributs.Item(mValeurIndex)
                        If VarI IsNot Nothing Then
                            ' The Intervalles element is read once before binding the analysis
                            ' variable and once after, with the second flag set; legends are then
                            ' applied on the state left by the second read.
                            It3 = It2.Current.Select("Intervalles")
                            If It3.MoveNext Then
                                mInterval.SetXML(It3, False)
                                If mValueType = Fonctions.TypeValeur.Categorielle Then
                                    SetCategorieVar(VarI.Nom, False, False)
                                Else
                                    SetValeurVar(VarI.Nom, False, False)
                                End If
                                mInterval.SetXML(It3, True)
                                If mValueType = Fonctions.TypeValeur.Categorielle Then
                                    AppliquerCategoriesSansRedraw()
                                Else
                                    AppliquerIntervallesSansRedraw()
                                End If
                            End If
                        Else
                            ' The stored analysis variable no longer exists in the table, so the
                            ' analysis is reset to none and every polygon is refreshed.
                            mValeurIndex = -1
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                SetCategorieIndex(mValeurIndex)
                            Else
                                SetValeurIndex(mValeurIndex)
                            End If
                        End If
                    End If

                    'Graphs
                    It3 = It2.Current.Select("Graphs")
                    If It3.MoveNext() Then
                        ' Diagrams receive the layer variables before reading their XML, and
                        ' CalculeSTATS then fills each numeric variable's Stat from the table.
                        mGraphs.Vars = Vars
                        mGraphs.SetXML(It3)
                        CalculeSTATS()
                    End If

                    'Etiquettes
                    Dim It4 As System.Xml.XPath.XPathNodeIterator
                    It3 = It2.Current.Select("Etiquettes")
                    If It3.MoveNext() Then
                        It4 = It3.Current.Select("Etiquette")
                        ' Each label element becomes a new label owned by this layer and is added
                        ' to the map's label collection under its Nom attribute.
                        While It4.MoveNext()
                            Dim Nom As String = It4.Current.GetAttribute("Nom", "")
                            Dim Et As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                            Et.mNom = Nom
                            Et.SetXML(It4)
                            Et.ParentObjet = Me
                            oC.mEtiquettes.Add(Nom, Et)
                        End While
                    End If
                    '------
                    Dim CompteurI As Integer = 0
                    ' Polygone elements carry the list position GetXML wrote in Index; elements
                    ' without the attribute or with a position at or beyond Count are ignored.
                    It3 = It2.Current.Select("Polygone")
                    While It3.MoveNext
                        Dim Att As String = It3.Current.GetAttribute("Index", "")
                        If Att <> "" Then
                            Dim Ind As Integer = Integer.Parse(Att)
                            If Ind < Me.Count Then
                                Me.Item(Ind).SetXML(It3)
                                CompteurI += 1
                            End If
                        End If
                    End While
                End If
            End If
        End Sub
        ''' <summary>
        ''' Reapplies a style element to a layer that already has its geometry and table:
        ''' background, schemes, identifier binding, analysis intervals, diagrams and label
        ''' properties, without reloading the .msh.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It2 As System.Xml.XPath.XPathNodeIterator)
            Dim It3 As System.Xml.XPath.XPathNodeIterator
            mInterval.Clear()
            It3 = It2.Current.Select("Background")
            It3.MoveNext()
            mBack.SetXML(It3)
            It3 = It2.Current.Select("SchemaCouleur")
            It3.MoveNext()
            mSchemaCouleur = It3.Current.Value
            It3 = It2.Current.Select("SchemaPuce")
            If It3.MoveNext Then mSchemaPuce = It3.Current.Value
            It3 = It2.Current.Select("TypeSchema")
            If It3.MoveNext Then
                mTypeDeSchema = System.Enum.Parse(GetType(TypeDeSchemaEnum), It3.Current.Value, True)
            End If
            ' Pushes the new background onto every polygon before the discretisation below lays
            ' class colours over it again.
            ChangeProprietesItems()

            ' Everything that follows needs the attribute table; without one, only the background
            ' and schemes change.
            If TableSELRAZO IsNot Nothing Then
                Dim VarI As SELRAZO.Parseur.MyVariable = TableSELRAZO.VariablesAttributs.Item(CInt(mIDIndex))
                If VarI IsNot Nothing Then
                    SetIDVar(VarI.Nom)
                Else
                    SetIDIndex(CInt(mIDIndex))
                End If

                If mValeurIndex > -1 Then
                    VarI = TableSELRAZO.VariablesAttributs.Item(mValeurIndex)
                    If VarI IsNot Nothing Then
                        It3 = It2.Current.Select("Intervalles")
                        If It3.MoveNext Then
                            mInterval.SetXML(It3, False)
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                SetCategorieVar(VarI.Nom, False, False)
                            Else
                                SetValeurVar(VarI.Nom, False, False)
                            End If
                            mInterval.SetXML(It3, True)
                            If mValueType = Fonctions.TypeValeur.Categorielle Then
                                AppliquerCategoriesSansRedraw()
                            Else
                                AppliquerIntervallesSansRedraw()
                            End If
                        End If
                    Else
                        ' The stored analysis variable is gone; unlike SetXML, mValeurIndex is not
                        ' reset here before the polygons are refreshed.
                        If mValueType = Fonctions.TypeValeur.Categorielle Then
                            SetCategorieIndex(mValeurIndex)
                        Else
                            SetValeurIndex(mValeurIndex)
                        End If
                    End If
                End If
                'Graphs
                It3 = It2.Current.Select("Graphs")
                If It3.MoveNext() Then
                    mGraphs.Vars = Vars
                    mGraphs.SetXMLStyle(It3)
                    CalculeSTATS()
                End If

                'Etiquettes
                Dim It4 As System.Xml.XPath.XPathNodeIterator
                ' Label elements are paired with the labels owned by this layer in the enumeration
                ' order of the map's label collection, one element per label, until either runs
                ' out.
                It3 = It2.Current.Select("Etiquettes")
                If It3.MoveNext() Then
                    It4 = It3.Current.Select("Etiquette")
                    Dim DE As DictionaryEntry
                    Dim Eti As MyEtiquette
                    For Each DE In oC.mEtiquettes
                        Eti = DE.Value
                        If Eti.ParentObjet Is Me Then
                            If It4.MoveNext() Then
                                Dim newEti As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                                newEti.SetXML(It4)
                                ' The label text is saved and restored so that taking properties
                                ' from the style element does not replace the text already shown.
                                Dim Sauve As String = Eti.MacroTexte
                                Eti.GetProprietesFrom(newEti)
                                Eti.MacroTexte = Sauve
                                ' After the layer label is updated, its properties and then its
                                ' relative position are copied onto each polygon's label of the
                                ' same ID.
                                ChangeProprietesItemsEtiquettes(Eti.ID)
                                Dim i As Integer
                                For i = 0 To Me.CountEtiquette - 1
                                    Me.ItemEtiquette(Eti.ID, i).PositionRelative = Eti.PositionRelative
                                Next
                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Serialises the layer as a Polygones element, readable by SetXML and SetXMLStyle.
        ''' Per-polygon elements are written only for polygons whose background or labels differ
        ''' from what the layer gives them.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim sb As New System.Text.StringBuilder
            Dim Esp As String = ""
            Dim i As Integer
            ' One tab per level: with niveau 2 the Polygones tag is indented by two tabs and its
            ' child elements by three.
            For i = 1 To niveau
                Esp += vbTab
            Next
            Dim EspEl As String = Esp & vbTab 'Esp de l'element
            If IsHeader Then
                sb.Append("<?xml version='1.0' encoding='UTF-8'?>")
                sb.Append(vbNewLine)
                sb.Append(vbNewLine)
            End If
            sb.Append(Esp & "<Polygones Nom='" & mNom & "'>" & vbNewLine)

            MyXML.SetBalise(sb, niveau + 1, "Libelle", MyXML.GetXMLString(mLabelCouche))
            sb.Append(mBack.GetXML(False, 2))
            MyXML.SetBalise(sb, niveau + 1, "SchemaCouleur", mSchemaCouleur)
            MyXML.SetBalise(sb, niveau + 1, "SchemaPuce", mSchemaPuce)
            MyXML.SetBalise(sb, niveau + 1, "TypeSchema", mTypeDeSchema.ToString)
            ' The geometry reference is only written when a table is bound, in the
            ' library-and-name form returned by Get_Librairie_Dot_Nom_FromFile; without it SetXML
            ' restores style only.
            If TableSELRAZO IsNot Nothing Then
                MyXML.SetBalise(sb, niveau + 1, "Fichier", Get_Librairie_Dot_Nom_FromFile(FichierSourceMSH))
            End If
            MyXML.SetBalise(sb, niveau + 1, "IDIndex", mIDIndex.ToString)
            MyXML.SetBalise(sb, niveau + 1, "ValeurType", mValueType.ToString)
            MyXML.SetBalise(sb, niveau + 1, "ValeurIndex", mValeurIndex.ToString)
            ' An empty Intervalles element is written rather than nothing, so the element is
            ' always present.
            If mInterval IsNot Nothing Then
                If mInterval.Count > 0 Then
                    sb.Append(mInterval.GetXML(False, niveau + 1))
                Else
                    sb.Append(EspEl & "<Intervalles />" & vbNewLine)
                End If
            Else
                sb.Append(EspEl & "<Intervalles />" & vbNewLine)
            End If


            'Sauvegarde des Diagrammes
            sb.Append(mGraphs.GetXML(False, niveau + 1))
            'fin sauvegarde diagramme
            '-------------------
            'Sauvegarde des Etiquettes
            MyXML.SetBaliseOuvre(sb, niveau + 1, "Etiquettes")
            Dim DE As DictionaryEntry
            Dim Eti As MyEtiquette
            Dim ico As IEtiquettable
            ' Labels are picked by their parent's layer name, not by reference, so a label whose
            ' parent is another instance of the same name is written too.
            For Each DE In oC.mEtiquettes
                Eti = DE.Value
                ico = Eti.ParentObjet
                If ico.NomCouche = NomCouche Then
                    sb.Append(Eti.GetXML(False, niveau + 2))
                End If
            Next
            MyXML.SetBaliseFerme(sb, niveau + 1, "Etiquettes")

            Dim Pol As MyPolygone
            For i = 0 To Me.Count - 1
                Pol = Me.Item(i)
                ' Or evaluates both checks for every polygon; either difference is enough to write
                ' the polygon.
                If HasBackgroundChanged(Pol) Or HasEtiquetteChanged(Pol) Then
                    ' i is the list position, which is what SetXML reads back from the Index
                    ' attribute.
                    sb.Append(Pol.GetXML(False, niveau + 1, i))
                End If
            Next
            MyXML.SetBaliseFerme(sb, niveau, "Polygones")
            Return sb.ToString
        End Function
        '**************************************************************************************
        '   PROPRIETES DES LEGENDES
        '**************************************************************************************
        Public Property Legende() As MyLegends
            Get
                ' Legends are stored inside the intervals, so replacing mInterval also replaces
                ' the legends seen here.
                Return mInterval.mLegends
            End Get
            Set(ByVal Value As MyLegends)
                mInterval.mLegends = Value
            End Set
        End Property
        '***************************************************************************************
        '      ÉNUMÉRATION DES MEMBRES DE MyPolygones
        '***************************************************************************************
        Default Public Property ObjetByPositionDansFichier(ByVal Index As Integer) As MyPolygone
            Get
                Try
                    Dim i As Integer
                    For i = 0 To Me.Count - 1
                        If Me.Item(i).IndexPostionDansFichier = Index Then
                            Return Me.Item(i)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyPolygone)
                Me.Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Same search as the default property, typed for the discretisation interface.
        ''' </summary>
        Public Property ItemByPositionDansFichier(ByVal Index As Integer) As IItemDiscretisable
            Get
                Try
                    Dim i As Integer
                    For i = 0 To Me.Count - 1
                        If Me.Item(i).IndexPostionDansFichier = Index Then
                            Return Me.Item(i)
                        End If
                    Next
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                Me.Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Centre of the polygon's bounds. An out-of-range index gives Nothing because the Item
        ''' getter swallows the exception.
        ''' </summary>
        Public Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements IAttributable.GetPosition
            Dim Pd As MyPolygone = Me.Item(Index)
            If Not Pd Is Nothing Then
                Return Pd.GetBounds.Centre()
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' First list position whose ID matches, or -1.
        ''' </summary>
        Public Function GetIndexItem(ByVal ID As String) As Integer Implements IAttributable.GetIndexItem
            Dim i As Integer
            For i = 0 To Me.Count - 1
                If Me.Item(i).ID = ID Then
                    Return i
                End If
            Next
            Return -1
        End Function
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
        Public Property ItemDiscretisation(ByVal Index As Integer) As IItemDiscretisable
            Get
                Try
                    Return Me.List.Item(Index)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As IItemDiscretisable)
                Me.List.Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Exact, case-sensitive comparison on mCategorie, whereas GetIDByCategorie compares
        ''' upper-cased values.
        ''' </summary>
        Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
            Dim i As Integer
            For i = 0 To Me.Count - 1
                If Me.Item(i).mCategorie = Categorie Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' An out-of-range index yields Nothing instead of raising, so callers test the result for
        ''' Nothing.
        ''' </summary>
        Public Property Item(ByVal Index As Integer) As MyPolygone
            Get
                Try
                    Return Me.List.Item(Index)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyPolygone)
                Me.List.Item(Index) = Value
            End Set
        End Property
        ''' <summary>
        ''' Returns the first polygon with this ID, or Nothing; the setter replaces every polygon
        ''' carrying the ID.
        ''' </summary>
        Public Property Item(ByVal ID As String) As MyPolygone
            Get
                Dim Pol As MyPolygone
                For Each Pol In Me.List
                    If Pol.ID = ID Then
                        Return Pol
                    End If
                Next
            End Get
            Set(ByVal Value As MyPolygone)
                Dim i As Integer
                For i = 0 To Me.List.Count - 1
                    If CType(Me.List.Item(i), MyPolygone).ID = ID Then
                        Me.List.Item(i) = Value
                    End If
                Next
            End Set
        End Property
        Public Property CarteBounds() As MyRectangleF
            Get
                Return CBounds
            End Get
            Set(ByVal Value As MyRectangleF)
                CBounds = Value
            End Set
        End Property
        ''' <summary>
        ''' Reaches the label of the given ID on the polygon at this list position; the getter
        ''' yields Nothing if either lookup fails.
        ''' </summary>
        Public Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements IEtiquettable.ItemEtiquette
            Get
                Try
                    Return Me.Item(Index).mEtiquettes.Item(ID)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As IEtiquettes)
                Me.Item(Index).mEtiquettes.Item(ID) = Value
            End Set
        End Property
        ''' <summary>
        ''' One label slot per polygon, so the label count equals the polygon count.
        ''' </summary>
        Public ReadOnly Property CountEtiquette() As Integer
            Get
                Return Me.Count
            End Get
        End Property
        Public Property LabelCouche() As String
            Get
                Return mLabelCouche
            End Get
            Set(ByVal Value As String)
                mLabelCouche = Value
            End Set
        End Property
        Public Property NomCouche() As String Implements IEtiquettable.NomCouche
            Get
                Return mNom
            End Get
            Set(ByVal Value As String)
                mNom = Value
            End Set
        End Property
        Public ReadOnly Property TypeParent() As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Polygone
            End Get
        End Property
        ''' <summary>
        ''' Map-level labels are shared by all layers; this property reads and writes that shared
        ''' collection, not the per-polygon copies.
        ''' </summary>
        Public Property Etiquette(ByVal ID As String) As IEtiquettes
            Get
                Return oC.mEtiquettes.Item(ID)
            End Get
            Set(ByVal Value As IEtiquettes)
                oC.mEtiquettes.Item(ID) = Value
            End Set
        End Property
        '***************************************************************************************
        '   PROPRIETES
        '***************************************************************************************
        Public ReadOnly Property IsOpenPTS() As Boolean Implements ICoucheMSH.IsOpenPTS
            Get
                ' True only when every polygon has its points open; an empty layer gives True, so
                ' ReBuildSpatialIndex and DataBind then skip the layer-level OpenPTS.
                Dim Pd As MyPolygone
                For Each Pd In Me.List
                    If Not Pd.IsOpenPTS Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property
        Public Property RapportStatistiques() As MyRapportStatistiques
            Get
                Return Me.mRapportStat
            End Get
            Set(ByVal Value As MyRapportStatistiques)
                mRapportStat = Value
            End Set
        End Property

        '***************************************************************************************
        '      ÉNUMÉRATION DES METHODES DE MyPolygones
        '***************************************************************************************
        Public Sub Add(ByVal Lig As MyPolygone)
            ' A polygon whose ID is already present is silently ignored; otherwise it takes the
            ' layer background, width and tension before being appended.
            If Not Me.ItemExiste(Lig.ID) Then
                Me.SetProprietesTo(Lig)
                List.Add(Lig)
            End If
        End Sub
        ''' <summary>
        ''' Lets callers keep a polygon's own style, as Clone does, and optionally replace an
        ''' existing polygon of the same ID. That removal rebuilds the whole spatial index.
        ''' </summary>
        Public Sub AddMSH(ByVal Lig As MyPolygone, ByVal TestSuppression As Boolean, ByVal SetProp As Boolean)
            If TestSuppression Then Me.Remove(Lig.ID)
            If SetProp Then Me.SetProprietesTo(Lig)
            List.Add(Lig)
        End Sub
        ''' <summary>
        ''' The background is cloned so that each polygon owns its own copy and per-polygon changes
        ''' do not reach the layer or other polygons.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyPolygone)
            R.mBack = mBack.Clone
            R.Tension = Tension
            R.Width = Width
        End Sub
        ''' <summary>
        ''' Takes another layer's style, then pushes it onto every polygon, which replaces any class
        ''' colours until the intervals or categories are applied again.
        ''' </summary>
        Public Sub GetProprietesFromPolygones(ByRef R As MyPolygones)
            mBack.GetProprietesFromBackground(R.mBack)
            mLabelCouche = R.LabelCouche
            mZoomLimiteInf = R.mZoomLimiteInf
            mZoomLimiteSup = R.mZoomLimiteSup
            Width = R.Width
            Tension = R.Tension
            ChangeProprietesItems()
        End Sub

        Public Sub GetProprietesFromPolygone(ByRef R As MyPolygone)
            mBack = R.mBack.Clone
            Width = R.Width
            Tension = R.Tension
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Resets every polygon to the layer background, width and tension.
        ''' </summary>
        Public Sub ChangeProprietesItems() Implements ICoucheMSH.ChangeProprietesItems
            Dim j As Integer
            For j = 0 To List.Count - 1
                SetProprietesTo(Item(j))
            Next
        End Sub
        ''' <summary>
        ''' Only the border part is copied, so class interiors set by a discretisation stay in
        ''' place.
        ''' </summary>
        Public Sub ChangeProprietesItemsBordures()
            Dim i As Integer
            For i = 0 To List.Count - 1
                Me.Item(i).mBack.Bord.GetProprietesFromBord(mBack.Bord)
            Next
        End Sub
        ''' <summary>
        ''' Only the interior part is copied; borders stay as they are.
        ''' </summary>
        Public Sub ChangeProprietesItemsInterieur()
            Dim i As Integer
            For i = 0 To List.Count - 1
                Me.Item(i).mBack.Back.GetProprietesFromBackground(mBack.Back)
            Next
        End Sub
        ''' <summary>
        ''' Only acts on a label owned by this layer. Each polygon's label is replaced by what
        ''' CloneAvecPositionsRelative returns when given that polygon's current label.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettes
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Et As IEtiquettes = oC.mEtiquettes.Item(ID)
                If Et.ParentObjet Is Me Then
                    Dim Pol As MyPolygone
                    For Each Pol In Me.List
                        Pol.mEtiquettes.Item(ID) = Et.CloneAvecPositionsRelative(Pol.mEtiquettes.Item(ID))
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies every property except the text onto each polygon's label, so per-polygon texts
        ''' stay as they are.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsEtiquettesSansTexte
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Et As IEtiquettes = oC.mEtiquettes.Item(ID)
                If Et.ParentObjet Is Me Then
                    Dim Pol As MyPolygone
                    For Each Pol In Me.List
                        Pol.mEtiquettes.Item(ID).GetProprietesFromSansTexte(Et)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Copies the text macro onto every polygon's label and forces it visible.
        ''' </summary>
        Public Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String) Implements IEtiquettable.ChangeProprietesItemsTexteEtiquettes
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Et As IEtiquettes = oC.mEtiquettes.Item(ID)
                If Et.ParentObjet Is Me Then
                    Dim Pol As MyPolygone
                    For Each Pol In Me.List
                        Dim Et2 As IEtiquettes = Pol.mEtiquettes.Item(ID)
                        Et2.MacroTexte = Et.MacroTexte
                        Et2.IsAffiche = True
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Clears the per-polygon copies of the label before removing the label itself from the
        ''' map, and only for a label this layer owns.
        ''' </summary>
        Public Sub RemoveEtiquettes(ByVal ID As String) Implements IEtiquettable.RemoveEtiquettes
            If oC.mEtiquettes.CleExiste(ID) Then
                Dim Et As IEtiquettes = oC.mEtiquettes.Item(ID)
                If Et.ParentObjet Is Me Then
                    oC.mEtiquettes.ClearEtiquettesCouche(ID)
                    oC.mEtiquettes.Remove(ID)
                End If
            End If
        End Sub

        Public Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer) Implements IEtiquettable.RemoveEtiquette
            Me.Item(Index).mEtiquettes.RemoveSimple(ID)
        End Sub
        Public Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer) Implements IEtiquettable.AddEtiquette
            ' A clone is stored, so the polygon's label can move or change without touching the
            ' one passed in.
            Me.Item(Index).mEtiquettes.AddSimple(Et.ID, Et.Clone)
        End Sub
        ''' <summary>
        ''' Out-of-range positions are ignored. Each removal rebuilds the quadtree over all
        ''' remaining polygons, opening their points, so removing many polygons one by one rebuilds
        ''' it each time.
        ''' </summary>
        Public Sub Remove(ByVal Index As Integer) Implements ICoucheMSH.Remove
            If Index >= 0 And Index < Me.Count Then
                Try
                    List.RemoveAt(Index)
                    ReBuildSpatialIndex()
                Catch ex As Exception
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Removes only the first polygon with this ID.
        ''' </summary>
        Public Sub Remove(ByVal Nom As String) Implements ICoucheMSH.Remove
            Dim i As Integer
            Dim Lin As MyPolygone
            For i = 0 To List.Count - 1
                Lin = List.Item(i)
                If Nom = Lin.ID Then
                    Me.Remove(i)
                    Exit Sub
                End If
            Next
        End Sub
        Public Function ItemExiste(ByVal ID As String) As Boolean Implements ICoucheMSH.ItemExiste
            Dim Lin As MyPolygone
            For Each Lin In List
                If Lin.ID = ID Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Points the layer, its legends, its diagrams, every listed polygon and every object held
        ''' in the quadtree at this map. The quadtree objects are walked separately because SetXML
        ''' adopts the quadtree of another loaded layer.
        ''' </summary>
        Public Sub SetParentCarte(ByVal Cs As MyCartes) Implements ICoucheMSH.SetParentCarte
            oC = Cs
            oC.mEtiquettes.SetParentCarte(oC)
            CBounds = Cs.Bounds
            mInterval.mLegends.SetParent(Cs, Me)
            Dim Pol As MyPolygone
            For Each Pol In List
                Pol.oP = Me
                Pol.oC = Cs
            Next
            Me.mGraphs.SetParentCarte(Cs, Me)

            Dim o As IQuadObject
            If mTreeQuad IsNot Nothing Then
                For Each o In mTreeQuad.GetAllObjects
                    CType(o, MyPolygone).oP = Me
                    CType(o, MyPolygone).oC = oC
                Next
            End If

        End Sub
        ''' <summary>
        ''' Tries the given text followed by 1, 2, 3 and so on; with polygons named P1 and P2
        ''' present, GetFreeID("P") returns P3.
        ''' </summary>
        Public Function GetFreeID(ByVal Suffixe As String) As String Implements ICoucheMSH.GetFreeID
            Dim i As Integer = 1
            While ItemExiste(Suffixe & i.ToString)
                i += 1
            End While
            Return Suffixe & i.ToString
        End Function
        Public Sub Rotate(ByVal R As Fonctions.TypeRotation)
            Dim Pol As MyPolygone
            For Each Pol In List
                Pol.Rotate(R)
            Next
        End Sub
        ''' <summary>
        ''' Returns every list position, 0 to Count - 1.
        ''' </summary>
        Public Function SelectALL() As MyRowIDArray Implements IAttributable.SelectALL
            Dim IDArray As New MyRowIDArray
            Dim i As Integer
            For i = 0 To Count - 1
                IDArray.Add(i)
            Next
            Return IDArray
        End Function
        ''' <summary>
        ''' Candidates come from the quadtree when one exists, or from the whole list otherwise;
        ''' each candidate is then tested against the region by centroid, full inclusion or
        ''' intersection, and its Row is reported.
        ''' </summary>
        Public Function SelectRegion(ByVal R As Region, ByVal Inter As Fonctions.TypeIntersection) As MyRowIDArray Implements IAttributable.SelectRegion
            Dim IDArray As New MyRowIDArray
            ' A Graphics from the map's panel is needed only to measure the region bounds, and it
            ' is disposed straight after.
            Dim tg As Graphics = oC.mP.CreateGraphics
            Dim rg As RectangleF = R.GetBounds(tg)
            Dim qRegion As New MyRectangleF(rg.X, rg.Y, rg.Width, rg.Height)
            tg.Dispose()
            Dim list As List(Of IQuadObject)
            If mTreeQuad IsNot Nothing Then
                list = mTreeQuad.Query(qRegion)
            Else
                list = New List(Of IQuadObject)
                Dim i As Integer
                For i = 0 To Me.Count - 1
                    list.Add(Me.Item(i))
                Next
            End If
            Select Case Inter
                Case Fonctions.TypeIntersection.Centroid 'Si le centroïde est dedans
                    Dim j As Integer
                    For j = 0 To list.Count - 1
                        Dim Pol As MyPolygone = CType(list(j), MyPolygone)
                        ' The centroid test uses the point ring at GetMajeurPointsIndex; polygons
                        ' without that ring are skipped.
                        Dim Pa As MyPoint = Pol.mPts(Pol.GetMajeurPointsIndex())
                        If Not Pa Is Nothing Then
                            Dim Centroide As MyTriPoint = Pol.mPts(Pol.GetMajeurPointsIndex).Center
                            If MyIntersection.IsCentroid(R, Centroide.ToPointF) Then
                                IDArray.Add(list(j).Row)
                            End If
                        End If
                    Next
                Case Fonctions.TypeIntersection.Inclusion 'Si inclu dans le recangle de selection
                    Dim j As Integer
                    For j = 0 To list.Count - 1
                        Dim Pol As MyPolygone = CType(list(j), MyPolygone)
                        ' Polygons with no built path are skipped in both the inclusion and the
                        ' intersection tests.
                        If Not Pol.mPath Is Nothing Then
                            If MyIntersection.IsInclus(R, Pol.mPath) Then
                                IDArray.Add(list(j).Row)
                            End If
                        End If
                    Next
                Case Fonctions.TypeIntersection.Intersection 'Si intersection de l'objet avec le rectangle de selection
                    Dim j As Integer
                    For j = 0 To list.Count - 1
                        Dim Pol As MyPolygone = CType(list(j), MyPolygone)
                        If Not Pol.mPath Is Nothing Then
                            If MyIntersection.IsIntersect(R, Pol.mPath) Then
                                IDArray.Add(list(j).Row)
                            End If
                        End If
                    Next
            End Select
            Return IDArray
        End Function
        ''' <summary>
        ''' Opens the layer properties dialog; on OK, copies the dialog's layer style and label back
        ''' and reports True so the caller redraws.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            If oC IsNot Nothing Then
                Dim F2 As New DessinPolygonesProprietes(oC, Me)
                If F2.ShowDialog() = DialogResult.OK Then
                    Me.GetProprietesFromPolygones(F2.mPolys)
                    Me.LabelCouche = F2.LabelCouche.Text
                    F2.Close()
                    Return True
                Else
                    F2.Close()
                End If
            End If
            Return False
        End Function

        Public Property Intervals() As MyIntervals Implements IDiscretisable.Intervals
            Get
                Intervals = mInterval
            End Get
            Set(ByVal value As MyIntervals)
                mInterval = value
            End Set
        End Property

        Public Property ValeurIndex() As Integer Implements IDiscretisable.ValeurIndex
            Get
                ValeurIndex = mValeurIndex
            End Get
            Set(ByVal Value As Integer)
                mValeurIndex = Value
            End Set
        End Property

        Public Property Variables() As MyVariables Implements IDiscretisable.Variables
            Get
                Variables = Vars
            End Get
            Set(ByVal Value As MyVariables)
                Vars = Value
            End Set
        End Property

        Public Property SchemaDeCouleurs() As String Implements IDiscretisable.ShemaDeCouleurs
            Get
                SchemaDeCouleurs = mSchemaCouleur
            End Get
            Set(ByVal Value As String)
                mSchemaCouleur = Value
            End Set
        End Property

        Public Property ShemaDePuces() As String Implements IDiscretisable.ShemaDePuces
            Get
                ShemaDePuces = mSchemaPuce
            End Get
            Set(ByVal Value As String)
                mSchemaPuce = Value
            End Set
        End Property

        Public Property TypeDeSchema() As TypeDeSchemaEnum Implements IDiscretisable.TypeDeSchema
            Get
                TypeDeSchema = mTypeDeSchema
            End Get
            Set(ByVal value As TypeDeSchemaEnum)
                mTypeDeSchema = value
            End Set
        End Property
        ''' <summary>
        ''' Switches the analysis to the variable at Index. A numeric variable sets numeric mode;
        ''' any other type sets category mode; then every polygon refreshes its value from the new
        ''' index.
        ''' </summary>
        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex
            Dim VarA As MyVariable = Vars.Item(Index)
            ' The previous variable is read before mValeurIndex is overwritten, so the switch from
            ' it can be detected below.
            Dim VarP As MyVariable = Vars.Item(mValeurIndex)
            mValeurIndex = Index
            If VarA IsNot Nothing Then
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(VarA.mType) Then
                    Me.ValueType = Fonctions.TypeValeur.Numerique
                    If VarP IsNot Nothing Then
                        ' Coming from a variable of type C, whose category legends use the text
                        ' macro set in AppliquerCategoriesSansRedraw, the numeric legend texts are
                        ' restored from the configuration defaults.
                        If VarP.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                            mInterval.mLegends.FirstMacroTexte = Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            mInterval.mLegends.MacroTexte = Déclarations.CONFIG.CARTE.LegMacroTexte
                            mInterval.mLegends.LastMacroTexte = Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else
                    Me.ValueType = Fonctions.TypeValeur.Categorielle
                End If
            End If
            Dim pol As MyPolygone
            For Each pol In List
                pol.SetValeurIndex()
            Next
        End Sub
        ''' <summary>
        ''' Forces category mode for the variable at Index and refreshes each polygon; when no
        ''' variable sits there, the index is still stored but the polygons are not refreshed.
        ''' </summary>
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            Dim VarA As MyVariable = Vars.Item(Index)
            Dim VarP As MyVariable = Vars.Item(mValeurIndex)
            mValeurIndex = Index
            If VarA IsNot Nothing Then
                Me.ValueType = Fonctions.TypeValeur.Categorielle
                Dim pol As MyPolygone
                For Each pol In List
                    pol.SetCategorieIndex()
                Next
            End If
        End Sub
        ''' <summary>
        ''' True when no polygon has a value, including for an empty layer.
        ''' </summary>
        Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
            Dim Poly As MyPolygone
            For Each Poly In List
                If Not Poly.mIsMissing Then
                    Return False
                End If
            Next
            Return True
        End Function
        ''' <summary>
        ''' Drops all classes and the analysis variable. Every polygon becomes missing, with value
        ''' 0, empty category, the layer background and no symbol.
        ''' </summary>
        Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
            If mInterval IsNot Nothing Then
                mInterval.Dispose()
                mInterval = Nothing
                mInterval = New MyIntervals
            End If
            mValeurIndex = -1
            Me.ValueType = Fonctions.TypeValeur.Numerique
            Dim Pol As MyPolygone
            For Each Pol In List
                Pol.SetValeurIndex()
                Pol.mValeur = 0
                Pol.mCategorie = ""
                Pol.mIsMissing = True
                Pol.mBack.GetProprietesFromBackground(mBack)
                Pol.mPuceSchema = Nothing
            Next
            ' Redraw order matters: the layer tiles first, then the map's final bitmap built from
            ' them, then the screen invalidation.
            If Redessine Then
                Redraw()
                oC.RedrawBMPFinal()
                oC.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Gives each polygon the look of its class. A value matching no half-open class [VraiMin,
        ''' VraiMax) keeps its current background; missing values get the missing symbol or missing
        ''' background depending on the scheme.
        ''' </summary>
        Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
            mInterval.mIsGraphDrawable = True
            'On applique a l'objet l'intervalle calculé
            Dim Pol As MyPolygone
            For Each Pol In List
                If Not Pol.mIsMissing Then
                    Dim i As Integer
                    Dim MaxI As Double
                    Dim MinI As Double
                    For i = 0 To mInterval.Count - 1
                        MinI = mInterval.Item(i).Stat.VraiMin
                        MaxI = mInterval.Item(i).Stat.VraiMax
                        If Pol.mValeur >= MinI And Pol.mValeur < MaxI Then
                            ' With the Puces scheme the polygon keeps the layer background and
                            ' carries a clone of the class symbol, or an empty symbol when the
                            ' legend has none.
                            If mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                                Pol.mBack = mInterval.mLegends(i).mLeg.mBack.Clone
                                Pol.mPuceSchema = Nothing
                            Else
                                Pol.mBack.GetProprietesFromBackground(mBack)
                                If Not mInterval.mLegends(i).mSymbole Is Nothing Then
                                    Pol.mPuceSchema = mInterval.mLegends(i).mSymbole.Clone
                                Else
                                    Pol.mPuceSchema = New MyPuce
                                End If

                            End If
                            Exit For
                        End If
                    Next
                Else
                    ' The missing-value look follows the same split: symbol with the layer
                    ' background for Puces, otherwise the missing background with no symbol.
                    If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        Pol.mBack.GetProprietesFromBackground(mBack)
                        If mInterval.SymboleSchemaManquant IsNot Nothing Then
                            Pol.mPuceSchema = mInterval.SymboleSchemaManquant.Clone
                        Else
                            Pol.mPuceSchema = New MyPuce
                        End If
                    Else
                        Pol.mBack = mInterval.BackManquant.Clone
                        Pol.mPuceSchema = Nothing
                    End If
                End If
            Next

        End Sub
        ''' <summary>
        ''' IDs of non-missing polygons whose category matches, ignoring case; missing polygons are
        ''' never returned even if their category matches.
        ''' </summary>
        Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
            Dim Tab As New ArrayList
            Dim P As MyPolygone
            For Each P In List
                If Not P.mIsMissing AndAlso _
                    P.mCategorie.ToUpper = Categorie.ToUpper Then
                    Tab.Add(P.ID)
                End If
            Next
            Return Tab
        End Function

        ''' <summary>
        ''' Paints each polygon by its category legend and rebuilds the statistics the category
        ''' legends and histogram draw from; missing polygons get the missing look afterwards.
        ''' </summary>
        Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
            mInterval.mIsGraphDrawable = True
            mInterval.Stat.Clear()
            Dim i, j As Integer
            Dim Arr As ArrayList
            For i = 0 To mInterval.Count - 1
                mInterval.mLegends.Item(i).Stat.Clear()
            Next
            mInterval.mLegends.FirstMacroTexte = ""
            ' Category legends show only the category text; SetValeurIndex restores the numeric
            ' texts when the analysis later moves to a numeric variable.
            mInterval.mLegends.MacroTexte = "&categorie"
            mInterval.mLegends.LastMacroTexte = ""
            mInterval.mLegends.ChangeProprietesItems()
            For i = 0 To mInterval.Count - 1
                If mInterval.Item(i).Categorie <> "" And mInterval.Item(i).Categorie <> "," Then
                    Arr = GetIDByCategorie(mInterval.Item(i).Categorie)
                    ' With no matching polygon both arrays are empty and the statistics receive
                    ' nothing for that category.
                    Dim Tab(0 To Arr.Count - 1) As Double
                    Dim Tab2(0 To Arr.Count - 1) As Double
                    For j = 0 To Arr.Count - 1
                        ' The overall statistic gets the interval index once per polygon, and the
                        ' legend's statistic gets a 1 per polygon. A category at index 2 with
                        ' three polygons adds 2, 2, 2 and 1, 1, 1.
                        Tab(j) = i
                        Tab2(j) = 1
                        Dim Pol As MyPolygone = Me.Item(Arr(j))
                        If mInterval.mLegends(i).IsSymbole Then
                            Pol.mBack.GetProprietesFromBackground(mBack)
                            If Not mInterval.mLegends(i).mSymbole Is Nothing Then
                                Pol.mPuceSchema = mInterval.mLegends(i).mSymbole.Clone
                            Else
                                Pol.mPuceSchema = New MyPuce
                            End If
                        Else
                            Pol.mBack = mInterval.mLegends.Item(i).mLeg.mBack.Clone
                            Pol.mPuceSchema = Nothing
                        End If
                    Next
                    mInterval.Stat.AddValue(Tab)
                    mInterval.mLegends.Item(i).Stat.AddValue(Tab2)
                End If
            Next
            ' Missing polygons are handled in a second pass because GetIDByCategorie never returns
            ' them.
            Dim Pol2 As MyPolygone
            For Each Pol2 In List
                If Pol2.mIsMissing Then
                    If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                        Pol2.mBack.GetProprietesFromBackground(mBack)
                        If mInterval.SymboleSchemaManquant IsNot Nothing Then
                            Pol2.mPuceSchema = mInterval.SymboleSchemaManquant.Clone
                        Else
                            Pol2.mPuceSchema = New MyPuce
                        End If
                    Else
                        Pol2.mBack = mInterval.BackManquant.Clone
                        Pol2.mPuceSchema = Nothing
                    End If
                End If
            Next
            ' The histogram table is taken from the overall statistic just filled.
            mInterval.Tableau = mInterval.Stat.TVal
        End Sub

        ''' <summary>
        ''' Non-missing values in list order. With no value at all the result is a one-element array
        ''' holding 0, which is why the class builders below check for fewer than two values.
        ''' </summary>
        Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
            Dim NNM As Integer = GetNbNonMissing()
            Dim Tab() As Double
            If NNM > 0 Then
                ReDim Tab(0 To NNM - 1)
            Else
                ReDim Tab(0)
            End If
            Dim i As Integer = 0
            Dim Pol As MyPolygone
            For Each Pol In List
                If Not Pol.mIsMissing Then
                    Tab(i) = Pol.mValeur
                    i += 1
                End If
            Next
            Return Tab
        End Function
        Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
            Dim _N As Integer = 0
            Dim Pol As MyPolygone
            For Each Pol In List
                If Not Pol.mIsMissing Then
                    _N += 1
                End If
            Next
            Return _N
        End Function
        ''' <summary>
        ''' Builds n classes of equal share of the sorted values. For n = 4 the percentage bounds
        ''' are 0, 0.25, 0.5, 0.75 and 1.01, and the classes are then applied to the polygons.
        ''' </summary>
        Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements IDiscretisable.CreeClasseAutomatiques
            Dim Tab() As Double = GetVecteurValeur()
            Array.Sort(Tab)
            Dim BVal(0 To n) As Double
            Dim BPct(0 To n) As Double
            BVal(0) = Stats.Min(Tab)
            BPct(0) = 0
            Dim i As Integer
            For i = 1 To n - 1
                BPct(i) = i / n
                BVal(i) = Stats.Quartile(Tab, i / n)
            Next
            ' The top percentage bound is set above 1, as in the other class builders.
            BPct(n) = 1.01
            BVal(n) = Stats.Max(Tab) + 1
            mInterval.SetIntervalle(Tab, BPct, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Builds classes from percentage bounds chosen by the caller. The first and last entries
        ''' of the caller's array are overwritten with 0 and 1.01, and fewer than two values leaves
        ''' the classes unchanged.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Exit Sub
            Dim Tab() As Double = GetVecteurValeur()
            If Tab.Length < 2 Then Exit Sub
            Array.Sort(Tab)
            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(Tab, Bpct, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Same as the previous overload but also passes value bounds to SetIntervalle.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            If Bpct Is Nothing Then Exit Sub
            Dim Tab() As Double = GetVecteurValeur()
            If Tab.Length < 2 Then Exit Sub
            Array.Sort(Tab)
            Bpct(0) = 0
            Bpct(UBound(Bpct)) = 1.01
            mInterval.SetIntervalle(Tab, Bpct, BVal, MyIntervals.TypeIntervalle.PCT)
            Me.AppliquerIntervallesSansRedraw()
        End Sub
        ''' <summary>
        ''' Builds classes from a named profile; fewer than two values leaves the classes unchanged.
        ''' </summary>
        Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            Dim Tab() As Double = GetVecteurValeur()
            If Tab.Length < 2 Then Exit Sub
            Array.Sort(Tab)
            mInterval.SetIntervalle(Tab, Profil)
            Me.AppliquerIntervallesSansRedraw()
        End Sub

        ''' <summary>
        ''' Drives the classification dialog. It warns and stops when every value is missing or the
        ''' analysis variable is of type C; on OK it builds classes, opens the chosen colour or
        ''' symbol scheme and redraws.
        ''' </summary>
        Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile
            Dim Disc As IDiscretisable = Me
            Dim Msg As String = "Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbCrLf & _
            "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux du groupe de polygônes."
            Dim Msg2 As String = "Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbCrLf & _
            "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbCrLf & _
            "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbCrLf & _
            "puis resélectionner votre variable catégoriel comme variable d'analyse."
            Dim Titre As String = ""
            If Disc.IsAllMissingValues() Then
                MsgBox(Msg, MsgBoxStyle.Exclamation, "Avertissement")
            Else
                Dim C As MyVariable = Disc.Variables.Item(Disc.ValeurIndex)
                If C Is Nothing Then Return False
                ' Type C variables cannot be split into classes, so the user is told to classify a
                ' numeric variable first.
                If C.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                    MsgBox(Msg2, MsgBoxStyle.Exclamation, "Avertissement")
                Else
                    Dim Form As New NbClasses(oC.mP, Disc.Intervals, Disc.GetVecteurValeur(), _
                    Disc.ShemaDeCouleurs, Disc.ShemaDePuces, Disc.TypeDeSchema)
                    If Form.ShowDialog() = DialogResult.OK Then
                        Form.Visible = False
                        Dim Pro As MyIntervals.ProfilIntervalle = Form.mInter.Profil
                        ' A custom profile uses value bounds when the value option is checked,
                        ' otherwise percentage bounds; the four fixed profiles go through the
                        ' profile overload; any other profile builds no classes here.
                        If Pro = MyIntervals.ProfilIntervalle.Personalisé Then
                            If Form.IsValeur.Checked Then
                                Disc.CreeClasseQuartilesSansRedraw(Form.mInter.GetBornesPCT, Form.mInter.GetBornesValeurs)
                            Else
                                Disc.CreeClasseQuartilesSansRedraw(Form.mInter.GetBornesPCT)
                            End If
                        ElseIf Pro = MyIntervals.ProfilIntervalle.Q4 Or Pro = MyIntervals.ProfilIntervalle.Q5 Or Pro = MyIntervals.ProfilIntervalle.Q6 Or Pro = MyIntervals.ProfilIntervalle.Q7 Then
                            Disc.CreeClasseQuartilesSansRedraw(Pro)
                        End If
                        ' The scheme is only applied when a scheme of that name exists, and it is
                        ' opened without its own redraw because the full redraw follows.
                        Select Case Form.mTypeSchema
                            Case TypeDeSchemaEnum.Couleurs
                                If MySchemaCouleurs.NomExist(Form.SchCoul.Text) Then
                                    Disc.ShemaDeCouleurs = Form.SchCoul.Text
                                    OuvreSchemaCouleur(Form.SchCoul.Text, False, Form.IsInvCol.Checked)
                                End If
                            Case TypeDeSchemaEnum.Puces
                                If MySchemaPuces.NomExist(Form.SchCoul.Text) Then
                                    Disc.ShemaDePuces = Form.SchCoul.Text
                                    OuvreSchemaPuce(Form.SchCoul.Text, False, Form.IsInvCol.Checked)
                                End If
                        End Select
                        ' The progress bar is sized for two steps before the layer is redrawn and
                        ' the final map bitmap rebuilt.
                        oC.onInitialiseProgressBar(2)
                        oC.onDemarreProgress()
                        Redraw()
                        oC.RedrawBMPFinal()
                        oC.onFinProgress()
                        oC.Invalidate()
                        Form.Close()
                        Return True
                    Else
                        Form.Close()
                        Return False
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Replaces the quadtree with a fresh one holding every polygon. Points must be open for
        ''' insertion, so the layer and each polygon are opened only if they were closed and closed
        ''' again afterwards.
        ''' </summary>
        Public Sub ReBuildSpatialIndex() Implements IAttributable.ReBuildSpatialIndex
            mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(1, 1), 0, True)
            Dim oldState As Boolean = Me.IsOpenPTS
            If Not oldState Then Me.OpenPTS()
            Dim i As Integer
            For i = 0 To List.Count - 1
                Dim oldState2 As Boolean = Me.Item(i).mIsOpenPTS
                If Not oldState2 Then Me.Item(i).OpenPTS()
                mTreeQuad.Insert(Me.Item(i))
                If Not oldState2 Then Me.Item(i).ClosePTS()
            Next
            If Not oldState Then Me.ClosePTS()
        End Sub
        ''' <summary>
        ''' Attaches the layer to the map, then rebuilds the quadtree with only the polygons found
        ''' in VisibleReelBounds; polygons outside it are no longer in the index until a full
        ''' rebuild.
        ''' </summary>
        Public Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements IAttributable.ReBuildSpatialIndex
            SetParentCarte(Cs)
            If mTreeQuad Is Nothing Then
                ReBuildSpatialIndex()
            Else
                Dim TreeTemp As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
                ' The query runs on the old tree, so only polygons it already held can enter the
                ' new one.
                Dim List As List(Of IQuadObject) = mTreeQuad.Query(VisibleReelBounds)
                Dim oldState As Boolean = Me.IsOpenPTS
                If Not oldState Then Me.OpenPTS()
                Dim j As Integer
                For j = 0 To List.Count - 1
                    Dim Pol As MyPolygone = List(j)
                    Dim oldState2 As Boolean = Pol.mIsOpenPTS
                    If Not oldState2 Then Pol.OpenPTS()
                    Pol.oC = Cs
                    TreeTemp.Insert(Pol)
                    If Not oldState2 Then Pol.ClosePTS()
                Next
                If Not oldState Then Me.ClosePTS()
                mTreeQuad = TreeTemp
            End If
        End Sub
        Public Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject)
            Set(ByVal value As MyQuadTripointIndex(Of IQuadObject))
                mTreeQuad = value
            End Set
            Get
                Return mTreeQuad
            End Get
        End Property

        ''' <summary>
        ''' Reorients every point ring of every polygon clockwise.
        ''' </summary>
        Public Sub OrienteClockWise() Implements IAttributable.OrienteClockWise
            Dim i As Integer = 0
            Dim j As Integer = 0
            For i = 0 To Me.Count - 1
                Dim Pol As MyPolygone = Me.Item(i)
                Dim pts As MyPoints = Pol.mPts
                For j = 0 To pts.Count - 1
                    Dim Op As MyTriPointArray = pts(j).mOp
                    Op.OrientPolygonClockwise()
                Next
            Next
        End Sub

        ''' <summary>
        ''' The last four characters are assumed to be a dot and a three-letter extension:
        ''' "fond.msh" gives "fond.selrazo" and "fond.msh". Nothing changes without an attribute
        ''' table.
        ''' </summary>
        Public Sub RenameCouche(ByVal NewPath As String) Implements IAttributable.RenameCouche
            Dim NewPathSelrazo As String = NewPath.Substring(0, NewPath.Length - 4) & ".selrazo"
            Dim NewPathMsh As String = NewPath.Substring(0, NewPath.Length - 4) & ".msh"
            If Me.TableSELRAZO IsNot Nothing Then
                Me.TableSELRAZO.Fichier = NewPathSelrazo
                Me.FichierSourceMSH = NewPathMsh
                ' Closing then reopening makes the reader use the new geometry path.
                ClosePTS()
                OpenPTS()
            End If
        End Sub
        ''' <summary>
        ''' Lists every bitmap and dock key this layer can own, then the IDs of its labels. The key
        ''' texts match the ones built by the Redraw and RedrawLegende methods.
        ''' </summary>
        Public Function GetListeCalques() As MyStringArray Implements IAttributable.GetListeCalques
            Dim NomGR As String
            Dim Arr As New MyStringArray
            NomGR = Me.NomCouche.ToUpper
            Arr.Add("POLYGONES".ToUpper & " " & NomGR)
            Arr.Add("LEGENDES DU POLYGONES " & NomGR)
            Arr.Add("LEGENDES DU POLYGONES GRAPH " & NomGR)
            Arr.Add("DIAGRAMMES DU POLYGONES " & NomGR)
            Arr.Add("ANALYSE DES POLYGONES " & NomGR)
            Arr.Add("ANALYSE DES POLYGONES HISTO " & NomGR)
            Arr.Add("RAPPORT STAT DES POLYGONES " & NomGR)
            Arr.Add("ICONES DES POLYGONES " & NomGR)

            Dim DE As DictionaryEntry
            Dim Eti As MyEtiquette
            Dim ico As IEtiquettable
            For Each DE In oC.mEtiquettes
                Eti = DE.Value
                ' A polygon label whose parent has this layer's name is re-attached to this
                ' instance before ownership is tested, so labels kept by another instance of the
                ' same layer are still listed.
                If TypeOf Eti Is MyPolygoneEtiquette AndAlso Eti.ParentObjet.NomCouche = Me.NomCouche Then
                    Eti.ParentObjet = Me
                End If
                ico = Eti.ParentObjet
                If ico Is Me Then
                    Arr.Add(Eti.ID)
                End If
            Next
            Return Arr
        End Function
        Public Sub RemoveCalques() Implements IAttributable.RemoveCalques
            MyIAttributableUtilities.RemoveCalques(oC, Me)
        End Sub
        ''' <summary>
        ''' Scales border widths by R on the layer and on every polygon, then passes R to the shared
        ''' utilities; with R = 2 a border of width 2 becomes 4.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double) Implements IAttributable.ChangeRapportObjects
            'Recalibrage des bordures 
            mBack.Bord.DWidth1 *= R

            Dim logo As MyPolygone
            For Each logo In Me
                logo.mBack.Bord.DWidth1 *= R
            Next
            MyIAttributableUtilities.ChangeRapportObjects(Me, R)
        End Sub
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements IAttributable.ChangeRapportObjectsNonMovable
            MyIAttributableUtilities.ChangeRapportObjectsNonMovable(Me, R)
        End Sub

        ''' <summary>
        ''' The Redraw argument only takes effect when the visibility actually changes; SetVisible
        ''' runs in every case with the resulting flag.
        ''' </summary>
        Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements IAttributable.IsCoucheVisible
            Get
                Return Me.mIsCoucheVisible
            End Get
            Set(ByVal Value As Boolean)
                Dim Rd As Boolean = False
                If mIsCoucheVisible <> Value Then
                    mIsCoucheVisible = Value
                    If Redraw Then Rd = True
                End If
                SetVisible(Rd)
            End Set
        End Property
        Public Sub SetVisible(ByVal Redraw As Boolean) Implements IAttributable.SetVisible
            MyIAttributableUtilities.SetVisible(oC, Me, Redraw)
        End Sub
        ''' <summary>
        ''' Union of the map-space bounds of all polygons, skipping those with zero width or height;
        ''' Nothing when no map is attached or no polygon has usable bounds.
        ''' </summary>
        Public Function GetCarteBounds() As MyRectangleF Implements IAttributable.GetCarteBounds
            Dim Bounds As MyRectangleF
            If Not oC Is Nothing Then 'Cas d'un binding impossible
                Dim Pol As MyPolygone
                For Each Pol In List
                    Dim RF As MyRectangleF = Pol.GetCarteBounds
                    If Not (RF.Width = 0 Or RF.Height = 0) Then
                        If Bounds Is Nothing Then
                            Bounds = RF
                        Else
                            Bounds.Union(RF)
                        End If
                    End If
                Next
            End If
            Return Bounds
        End Function

        ''' <summary>
        ''' Same union as GetCarteBounds but over the polygons' real-coordinate bounds.
        ''' </summary>
        Public Function GetReelBounds() As MyRectangleF Implements IAttributable.GetReelBounds
            Dim Bounds As MyRectangleF
            If Not oC Is Nothing Then 'Cas d'un binding impossible
                Dim Pol As MyPolygone
                For Each Pol In List
                    Dim RF As MyRectangleF = Pol.Bounds
                    If Not (RF.Width = 0 Or RF.Height = 0) Then
                        If Bounds Is Nothing Then
                            Bounds = RF
                        Else
                            Bounds.Union(RF)
                        End If
                    End If
                Next
            End If
            Return Bounds
        End Function

        ''' <summary>
        ''' On OK, takes both zoom limits from the dialog, in the percent units IsDrawableZoom
        ''' compares against.
        ''' </summary>
        Public Function SetZoomProprietes() As Boolean Implements IAttributable.SetZoomProprietes
            Dim F As New ZoomProprietes(Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.ZoomLimiteSup = F.ZoomSup.Value
                Me.ZoomLimiteInf = F.ZoomInf.Value
                Return True
            End If
            Return False
        End Function

        Public Property ZoomLimiteSup() As Double
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal value As Double)
                Me.mZoomLimiteSup = value
            End Set
        End Property

        Public Property ZoomLimiteInf() As Double
            Get
                Return Me.mZoomLimiteInf
            End Get
            Set(ByVal value As Double)
                Me.mZoomLimiteInf = value
            End Set
        End Property

        ''' <summary>
        ''' Stored as Single in mIDIndex, exposed as Integer through CInt.
        ''' </summary>
        Public Property IDIndex() As Integer
            Get
                Return CInt(mIDIndex)
            End Get
            Set(ByVal Value As Integer)
                mIDIndex = Value
            End Set
        End Property
        Public Property TableSELRAZO() As MyTable
            Get
                TableSELRAZO = TaSELRAZO
            End Get
            Set(ByVal Value As MyTable)
                TaSELRAZO = Value
            End Set
        End Property
        Public Property Graphs() As MyGraphs Implements IDiscretisable.Graphs
            Get
                Return Me.mGraphs
            End Get
            Set(ByVal Value As MyGraphs)
                mGraphs = Value
            End Set
        End Property
        Public Property ValueType() As Fonctions.TypeValeur Implements IDiscretisable.ValueType
            Get
                ValueType = mValueType
            End Get
            Set(ByVal Value As Fonctions.TypeValeur)
                mValueType = Value
            End Set
        End Property
        Public Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements IAttributable.GetArrayIndexFromSelection
            Return MyIAttributableUtilities.GetArrayIndexFromSelection(Me, Phrase)
        End Function
        Public Sub ClearVariables() Implements IAttributable.ClearVariables
            Vars.Clear()
        End Sub
        ''' <summary>
        ''' After binding data, opens the layer reader, every polygon's points and their paths, but
        ''' only when the points were not all open already.
        ''' </summary>
        Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind
            MyIAttributableUtilities.DataBind(oC, Me, Redessine)
            If Me.IsOpenPTS = False Then
                Me.OpenPTS()
                OpenPTSItems()
                OpenPaths()
            End If
        End Sub

        Public Sub InitVariables(ByVal Vars As SELRAZO.Parseur.MyVariables) Implements IAttributable.InitVariables
            Me.Vars.AddImport(Vars)
        End Sub
        Public Sub AddVariable(ByVal Var As SELRAZO.Parseur.MyVariable) Implements IAttributable.AddVariable
            MyIAttributableUtilities.AddVariable(Me, Var)
        End Sub
        Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
            MyIAttributableUtilities.ChangeNomVariable(Me, OldVar, NewVar)
        End Sub
        Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
            MyIAttributableUtilities.ModifieVariable(oC, Me, NomVar)
        End Sub
        ''' <summary>
        ''' A negative index is stored but not passed to the polygons, so they keep their earlier
        ''' identifier binding.
        ''' </summary>
        Public Sub SetIDIndex(ByVal Index As Integer) Implements ICoucheMSH.SetIDIndex, IAttributable.SetIDIndex
            mIDIndex = Index
            Dim Poly As MyPolygone
            If Index >= 0 Then
                For Each Poly In List
                    Poly.SetIDIndex(Index)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Replaces the panel selection with the polygons whose file positions are listed in A,
        ''' then shows their data when anything was selected.
        ''' </summary>
        Public Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray) Implements IAttributable.SetResultatRechercheMultiple
            Me.oC.mP.mSelectedIDs.Clear()
            Dim i As Integer
            For i = 0 To A.Count - 1
                Dim Po As MyPolygone = Me.ItemByPositionDansFichier(A(i))
                If Not Po Is Nothing Then
                    ' The selection holds list positions, one less than the file position: file
                    ' row 5 is stored as 4.
                    Me.oC.mP.mSelectedIDs.Add(A(i) - 1)
                End If
            Next
            Me.oC.Invalidate()
            If Me.oC.mP.HasSelection Then
                Me.oC.mP.VisualiserDonneesSelection()
            End If
        End Sub

        Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
            MyIAttributableUtilities.SetIDVar(oC, Me, NomVar)
        End Sub
        Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
            MyIAttributableUtilities.SetDiagrammesVar(oC, Me, NomVar, Forced, Redessine)
        End Sub
        Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
            MyIAttributableUtilities.SetValeurVar(oC, Me, NomVar, Redessine, False, IsMessage)
        End Sub

        Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar
            MyIAttributableUtilities.SetCategorieVar(Me, NomVar, Redessine, False, IsMessage)
        End Sub
        ''' <summary>
        ''' One method serves both the colour and the border scheme interfaces, and applies the
        ''' scheme over the layer background.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur, IDiscretisable.OuvreSchemaBordure
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, mBack, NomSchema, Redessine, Inverse)
        End Sub
        Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur, IDiscretisable.OuvreSchemaBordure
            MyIAttributableUtilities.OuvreSchemaCouleur(oC, Me, mBack, Index)
        End Sub
        ''' <summary>
        ''' Symbol schemes start from a new empty symbol instead of the layer background.
        ''' </summary>
        Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, New MyPuce, NomSchema, Redessine, Inverse)
        End Sub
        Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            MyIAttributableUtilities.OuvreSchemaPuce(oC, Me, New MyPuce, Index)
        End Sub
        Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
            MyIAttributableUtilities.SetSupprimeVar(Me, NomVar, Redessine)
        End Sub
        ''' <summary>
        ''' Only with a bound table: points the data panel at this layer group, then starts a
        ''' search.
        ''' </summary>
        Public Sub Rechercher() Implements IAttributable.Rechercher
            If Not TableSELRAZO Is Nothing Then
                oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                oC.mP.mPanelDC.NomGroupe.Text = Me.NomCouche.ToUpper
                oC.mP.onRechercher()
            End If
        End Sub
        Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
            oC.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
            oC.mP.mPanelDC.NomGroupe.Text = Me.NomCouche.ToUpper
        End Sub
        ''' <summary>
        ''' Requests the standard report with seven statistics, each described by a label, a key and
        ''' a flag separated by colons, through the six-argument overload with an empty first
        ''' argument.
        ''' </summary>
        Public Sub SetRapportStatistique(ByVal V As SELRAZO.Parseur.MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean) Implements IRapportable.SetRapportStatistique
            Dim Attributs As New ArrayList
            Attributs.Add("Somme:somme:1")
            Attributs.Add("N:n:0")
            Attributs.Add("Minimum:min:1")
            Attributs.Add("Maximum:max:1")
            Attributs.Add("Moyenne:moyenne:1")
            Attributs.Add("Ecart-type:std:1")
            Attributs.Add("Variance:variance:1")
            SetRapportStatistique("", V, Attributs, x, y, Redessine)
        End Sub
        '******************************************************************
        '   NOUVELLES PROPRIETES POUR LA GESTION DE BASE DE DONNEES
        '******************************************************************
        Public ReadOnly Property Database() As MyDatabase
            Get
                ' Nothing unless the bound table is a database table.
                If Not DatabaseTable Is Nothing Then
                    Return DatabaseTable.DataBase
                End If
            End Get
        End Property
        Public ReadOnly Property IsDatabaseTable() As Boolean
            Get
                Return TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.IsDataBaseTable
            End Get
        End Property
        Public ReadOnly Property DatabaseTable() As MyDatabaseTable
            Get
                If IsDatabaseTable Then
                    Return TableSELRAZO.DataBaseTable
                End If
            End Get
        End Property
        Public Property Requetes() As MyDatabaseRequetes Implements IRequetable.Requetes
            Get
                If Not Database Is Nothing Then
                    Return Database.Requetes
                End If
            End Get
            Set(ByVal value As MyDatabaseRequetes)
                If Not Database Is Nothing Then
                    Database.Requetes = value
                End If
            End Set
        End Property
        Public Property DonneesView() As DatabaseDonneeView Implements IRequetable.DonneesView
            Get
                Return mDV
            End Get
            Set(ByVal Value As DatabaseDonneeView)
                mDV = Value
            End Set
        End Property

        ''' <summary>
        ''' Without a database table, offers to create a database in the folder of the .selrazo
        ''' file.
        ''' </summary>
        Public Sub SetProprietesRequetes() Implements IRequetable.SetProprietesRequetes
            If Not Me.DatabaseTable Is Nothing Then
                Dim Form As New SELRAZO.Data.Formes.Database.Requetes(DatabaseTable, Requetes)
                Form.ShowDialog()
            ElseIf Not Me.TaSELRAZO Is Nothing Then
                If MsgBox("Voulez-vous créer une base de données à partir du répertoire du fond de carte ?", _
                MsgBoxStyle.OkCancel, "Bases de données") = MsgBoxResult.Ok Then
                    ' The database is set up in the folder that holds the attribute table file.
                    Dim F As New IO.FileInfo(Me.TaSELRAZO.Fichier)
                    SELRAZO.Data.Declarations.DataBases.SetProprietes(F.DirectoryName)
                End If
            End If
        End Sub

        Public Property Projection() As IProjection Implements IProjectable.Projection
            Get
                Projection = mProjection
            End Get
            Set(ByVal Value As IProjection)
                mProjection = Value
            End Set
        End Property
        ''' <summary>
        ''' Keeps an existing projection; only an empty one receives a clone of the one passed in.
        ''' </summary>
        Public Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection) Implements IProjectable.SetProjectionBeforeProjecting
            If mProjection Is Nothing Then mProjection = Pr.Clone
        End Sub
        ''' <summary>
        ''' Recomputes every polygon's bounds from its points, then rebuilds the quadtree so queries
        ''' see the new bounds, before closing the reader.
        ''' </summary>
        Public Sub RecalculBounds() Implements IProjectable.RecalculBounds
            OpenPTS()
            Dim Darc As MyPolygone
            For Each Darc In List
                Darc.RecalculBounds()
            Next
            ReBuildSpatialIndex()
            ClosePTS()
        End Sub

        ''' <summary>
        ''' Empties the group list of every polygon.
        ''' </summary>
        Public Function ClearGroupes()
            Dim Po As MyPolygone
            For Each Po In List
                CType(Po.mGroupes, ArrayList).Clear()
            Next
        End Function

        ''' <summary>
        ''' True when any polygon belongs to the named group.
        ''' </summary>
        Public Function GRExiste(ByVal GR As String) As Boolean
            Dim L As MyPolygone
            For Each L In List
                If CType(L.mGroupes, ArrayList).Contains(GR) Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Distinct group names across all polygons, in order of first appearance.
        ''' </summary>
        Public Function GetListeGroupes() As MyStringArray
            Dim Arr As New MyStringArray
            Dim L As MyPolygone
            Dim i As Integer
            For Each L In List
                For i = 0 To CType(L.mGroupes, ArrayList).Count - 1
                    If Not CType(Arr, ArrayList).Contains(L.mGroupes(i)) Then
                        Arr.Add(L.mGroupes(i))
                    End If
                Next
            Next
            Return Arr
        End Function
        ''' <summary>
        ''' Maps each group name to the list positions of its polygons; a polygon at position 3 in
        ''' groups A and B is added under both keys.
        ''' </summary>
        Public Function GetListeGroupesWithPolygone() As Hashtable
            Dim HRet As New Hashtable
            Dim i As Integer = 0
            Dim ii As Integer = 0
            For i = 0 To Me.List.Count - 1
                Dim Poly As MyPolygone = Me.Item(i)
                For ii = 0 To CType(Poly.mGroupes, ArrayList).Count - 1
                    Dim GR As String = Poly.mGroupes.Item(ii)
                    If HRet.Contains(GR) = False Then
                        HRet.Add(GR, New MyRowIDArray)
                    End If
                    Dim Arr As ArrayList = CType(HRet.Item(GR), ArrayList)
                    Arr.Add(i)
                Next
            Next
            Return HRet
        End Function
        ''' <summary>
        ''' IDs of the polygons in the named group, in list order.
        ''' </summary>
        Public Function GetListeIDZonesDansGroupe(ByVal GR As String) As ArrayList
            Dim Arr As New ArrayList
            Dim i As Integer
            Dim L As MyPolygone
            For i = 0 To List.Count - 1
                L = Me.Item(i)
                If CType(L.mGroupes, ArrayList).Contains(GR) Then
                    Arr.Add(L.ID)
                End If
            Next
            Return Arr
        End Function
        ''' <summary>
        ''' Returns a new layer holding clones of the group's polygons, or Nothing when the group is
        ''' empty; Add drops duplicate IDs and gives the clones the new layer's default style.
        ''' </summary>
        <VBA(False)> _
        Public Function GetGroupeZoneClone(ByVal GR As String) As MyPolygones
            Dim Cl As New MyPolygones
            Dim L As MyPolygone
            For Each L In List
                If CType(L.mGroupes, ArrayList).Contains(GR) Then
                    Cl.Add(L.Clone)
                End If
            Next
            If Cl.Count > 0 Then
                Return Cl
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' For each numeric variable, builds a fresh statistic from the table values of every
        ''' polygon and stores a clone on the variable; an empty layer leaves the statistics as they
        ''' were.
        ''' </summary>
        Public Sub CalculeSTATS() Implements ICoucheMSH.CalculeSTATS, IDiscretisable.CalculeSTATS
            If Me.Count = 0 Then Exit Sub
            Dim DE As DictionaryEntry
            Dim V As MyVariable
            Dim stat As MyStat
            For Each DE In Vars
                V = DE.Value
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    stat = New MyStat
                    stat.AddValue(GetVecteurValeur(V))
                    Vars.Variable(V.Nom).Stat = stat.Clone
                End If
            Next
        End Sub
        ''' <summary>
        ''' Reads the variable's cell for each polygon at its file position; cells holding a single
        ''' comma are left out, and without a table the list is empty.
        ''' </summary>
        Public Function GetVecteurValeur(ByVal Var As MyVariable) As ArrayList Implements ICoucheMSH.GetVecteurValeur, IDiscretisable.GetVecteurValeur
            Dim val As New ArrayList
            If Not Me.TaSELRAZO Is Nothing Then
                Dim Pol As MyPolygone
                Dim V As MyVariable
                Dim Valeur As String
                For Each Pol In List
                    V = Me.Vars.Variable(Var.Nom)
                    If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                        Valeur = Me.TaSELRAZO.CellCol(Var.Nom, Pol.IndexPostionDansFichier)
                        If Valeur <> "," Then
                            val.Add(Valeur)
                        End If
                    End If
                Next
            End If
            Return val
        End Function

        ''' <summary>
        ''' Writes a new table with one row per polygon in list order, then renumbers each polygon's
        ''' file position to match. Returns True once the file has been copied to Path; without a
        ''' table or table file, nothing is written.
        ''' </summary>
        Friend Function RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
            If Not TaSELRAZO Is Nothing Then
                If IO.File.Exists(TaSELRAZO.Fichier) Then
                    Dim nFich As String = GetFreeFile("TEMP", "_TempPolygones", "selrazo")
                    Dim tab2 As New MyTable
                    tab2.NouveauFichier = nFich
                    Dim Vars As SELRAZO.Parseur.MyVariables = TaSELRAZO.VariablesAttributs
                    ' The identifier column is widened to the longest polygon ID so that no ID is
                    ' cut when written.
                    If mIDIndex > -1 Then
                        Dim l As Integer = Vars.Item(CInt(mIDIndex)).Longueur
                        Dim j As Integer
                        For j = 0 To Me.Count - 1
                            Dim Poly As MyPolygone = Me.Item(j)
                            If Poly.ID.Length > l Then l = Poly.ID.Length
                        Next
                        Vars.Item(CInt(mIDIndex)).Longueur = l
                    End If
                    tab2.InitTab(Vars)
                    Dim i As Integer
                    For i = 0 To Me.Count - 1
                        Dim Poly As MyPolygone = Me.Item(i)
                        Dim Texte() As String
                        ' A newly drawn polygon has no row of its own, so the first row is used as
                        ' a template with the ID overwritten; the drawn mark is cleared.
                        If Poly.IsDessine Then
                            Texte = TaSELRAZO.RecupLigneTexte(1)
                            If mIDIndex > -1 Then
                                Texte(CInt(mIDIndex)) = Poly.ID
                            End If
                            Poly.IsDessine = False
                        ElseIf Poly.IndexPostionDansFichier <= TaSELRAZO.N And Poly.IndexPostionDansFichier > 0 Then
                            Texte = TaSELRAZO.RecupLigneTexte(Poly.IndexPostionDansFichier)
                        Else
                            Texte = TaSELRAZO.RecupLigneTexte(1)
                        End If
                        ' Polygons are renumbered in list order: if the list holds file positions
                        ' 3 and 1, rows 3 then 1 are written and the positions become 1 and 2.
                        Poly.IndexPostionDansFichier = i + 1
                        If mIDIndex > -1 Then
                            Texte(CInt(mIDIndex)) = Poly.ID
                        End If
                        Vars.SetValues(Texte)
                        tab2.RempliTab(Vars, True)
                    Next
                    tab2.RempliFin()
                    ' The original table is closed before the copy so that Path may be the same
                    ' file.
                    TaSELRAZO.CloseTable()
                    IO.File.Copy(nFich, Path, True)
                    IO.File.Delete(nFich)
                    Return True
                End If
            End If
        End Function
        'Evo: [Certains toponymes apparaissent deux fois.]
        Friend Function SetDessine(ByVal IsDraw As Boolean) As Boolean Implements ICoucheMSH.SetDessine
            ' Sets or clears the drawn mark on every polygon.
            Dim i As Integer
            For i = 0 To Me.Count - 1
                Me.Item(i).IsDessine = IsDraw
            Next
        End Function
        ''' <summary>
        ''' True when at least one polygon is marked drawn, False otherwise, including for an empty
        ''' layer.
        ''' </summary>
        Friend Function IsDessine() As Boolean Implements ICoucheMSH.IsDessine
            Dim i As Integer
            For i = 0 To Me.Count - 1
                If Me.Item(i).IsDessine Then
                    Return True
                End If
            Next
        End Function
        ''' <summary>
        ''' True when every polygon is marked drawn; an empty layer also gives True.
        ''' </summary>
        Friend Function IsAllDessine() As Boolean Implements ICoucheMSH.IsAllDessine
            Dim i As Integer
            For i = 0 To Me.Count - 1
                If Not Me.Item(i).IsDessine Then
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Keeps the current table path and derives the library name, file name and .msh path from
        ''' it, so the table can be found later through its library.
        ''' </summary>
        Friend Sub SavePathSELRAZO() Implements ICoucheMSH.SavePathSELRAZO
            If TaSELRAZO IsNot Nothing Then
                Me.PathTaSELRAZO = TaSELRAZO.Fichier
                SetLibrairieEtNom()
            End If
        End Sub
        ''' <summary>
        ''' Splits the table path at the last backslash. "D\fond.selrazo" gives NomFicTaSELRAZO
        ''' "fond" and FichierSourceMSH "D\fond.msh", plus the library name declared for D.
        ''' </summary>
        Friend Sub SetLibrairieEtNom() Implements ICoucheMSH.SetLibrairieEtNom
            If PathTaSELRAZO <> Nothing Then
                ' When the table folder is not a declared library, the user is offered to declare
                ' it before the names are derived.
                If Not Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                    If MsgBox(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & " n'est pas déclaré en tant que librairie." & Chr(13) & Chr(10) & _
                    "Si la librairie est déclarée, votre carte pourra alors être ouverte d'un autre environnement" & Chr(13) & Chr(10) & _
                    "avec le même nom de librairie, mais pas obligatoirement le même chemin." & Chr(13) & Chr(10) & _
                    "Voulez-vous créer la librairie associée au chemin " & PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "?", MsgBoxStyle.YesNo, "Librairie") = MsgBoxResult.Yes Then
                        Dim Import As New Library(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                        Import.ShowDialog()
                    End If
                End If
                ' Checked again because the dialog above may have declared the library; when it
                ' still is not declared, the library name, file name and .msh path are left
                ' unchanged.
                If Déclarations.CONFIG.GENERAL.mLibs.PathExist(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\"))) Then
                    LibTaSELRAZO = Déclarations.CONFIG.GENERAL.mLibs.Nom(PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")))
                    NomFicTaSELRAZO = PathTaSELRAZO.Substring(PathTaSELRAZO.LastIndexOf("\") + 1)
                    NomFicTaSELRAZO = NomFicTaSELRAZO.Substring(0, NomFicTaSELRAZO.LastIndexOf("."))
                    FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf("\")) & "\" & NomFicTaSELRAZO & ".msh"
                End If
            End If
        End Sub
        ''' <summary>
        ''' Binds the table by its stored path, else by library name plus file name, and reports why
        ''' when neither is found. On success it rebuilds the variables from the table and makes
        ''' sure a .msh file exists.
        ''' </summary>
        Friend Function OpenPathMIGetMSH(ByVal GR As String) As Boolean Implements ICoucheMSH.OpenPathMIGetMSH
            If IO.File.Exists(PathTaSELRAZO) Then
                TaSELRAZO = New MyTable
                TaSELRAZO.Fichier = PathTaSELRAZO
            Else
                If LibTaSELRAZO <> Nothing Then
                    If Déclarations.CONFIG.GENERAL.mLibs.NomExist(LibTaSELRAZO) Then
                        Dim Repertoire As String = Déclarations.CONFIG.GENERAL.mLibs.Chemin(LibTaSELRAZO)
                        If IO.File.Exists(Repertoire & "\" & NomFicTaSELRAZO & ".selrazo") Then
                            PathTaSELRAZO = Repertoire & "\" & NomFicTaSELRAZO & ".selrazo"
                            TaSELRAZO = New MyTable
                            TaSELRAZO.Fichier = PathTaSELRAZO
                        Else
                            MsgBox("Le fond de carte " & NomFicTaSELRAZO & " n'existe pas dans la librairie " & LibTaSELRAZO & "." & Chr(13) & Chr(10) & _
                            "Si vous disposez du fond de carte " & NomFicTaSELRAZO & "," & Chr(13) & Chr(10) & _
                            " placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                            Return False
                        End If
                    Else
                        MsgBox("La librairie " & LibTaSELRAZO & " n'existe pas." & Chr(13) & Chr(10) & _
                                   "Si vous disposez du fond de carte " & NomFicTaSELRAZO & "," & Chr(13) & Chr(10) & _
                                   " créez-la, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                Else
                    If PathTaSELRAZO = Nothing Then
                        MsgBox("Le groupe de polygones " & GR & " n'est pas enregistré pour le moment." & Chr(13) & Chr(10) & _
                         "Pensez à le sauvegarder dans un fichier .msh." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                          "Cela ne perturbe pas l'ouverture de la carte.", MsgBoxStyle.Information, "Information")
                        Return False
                    Else
                        MsgBox("Le fichier " & PathTaSELRAZO & " est introuvable." & Chr(13) & Chr(10) & _
                        "Si vous disposez du fichier, créez l'arborescence, placez les fichiers (.selrazo,.msh,.msx) dedans et réessayez." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
                        "La carte est tout de même ouverte sans les polygones.", MsgBoxStyle.Information, "Avertissement")
                        Return False
                    End If
                End If
            End If

            ' The variables are rebuilt from the table found, carrying over the properties of the
            ' previous ones, which are then disposed.
            Dim V As MyVariables = Vars.Clone
            Vars = New MyVariables
            Vars.AddImport(TaSELRAZO.VariablesAttributs)
            Vars.SetProprietes(V)
            V.Dispose()
            'Controle de cohérence entre l'IDIndex mémorisé et les variables du nouveau fichier .selrazo
            If mIDIndex >= Vars.Count Then
                mIDIndex = -1
            End If

            ' When the stored .msh is gone, the .msh beside the .selrazo is tried.
            If Not IO.File.Exists(FichierSourceMSH) Then
                FichierSourceMSH = PathTaSELRAZO.Substring(0, PathTaSELRAZO.LastIndexOf(".")) & ".msh"
            End If
            ' Returns True only when both the table and a .msh file were found.
            If Not IO.File.Exists(FichierSourceMSH) Then
                MsgBox("La fichier " & FichierSourceMSH & " n'existe pas." & Chr(13) & Chr(10) & _
                "Si vous disposez du fond de carte, placez le dans la librairie " & Chr(13) & Chr(10) & _
                "et réessayez.", MsgBoxStyle.Information, "Avertissement")
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' Asks for a .msh name, then saves geometry and table by one of several paths depending on
        ''' drawn polygons and the state of the table. Afterwards it reopens the written table,
        ''' clears drawn marks, reloads geometry from the new file and redraws.
        ''' </summary>
        Friend Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean) Implements ICoucheMSH.SaveAs
            Dim FicMSH As New SaveFile
            FicMSH.NomFichier = NomGR
            FicMSH.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            FicMSH.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
            FicMSH.IsValideNameCouche = True
            If FicMSH.ShowDialog = DialogResult.OK Then
                ' Path without extension; c:\d\fond.msh gives c:\d\fond, to which .selrazo and
                ' .msh are appended.
                Dim pref As String = FicMSH.FileName.Substring(0, FicMSH.FileName.LastIndexOf("."))
                Dim CL As New MyMIGtoMSH
                Try
                    'Attention il y a ici l'usage de pointeur TaSelrazoTout ce qui complique beaucoup les choses
                    'Il faut etre vigilant pour éviter les bugs
                    If Me.IsDessine Then
                        If Me.IsAllDessine Then
                            Dim I As Integer
                            For I = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            If TaSELRAZO IsNot Nothing Then
                                If Not IO.File.Exists(TaSELRAZO.Fichier) Then
                                    Dim I As Integer
                                    For I = 0 To Me.Count - 1
                                        Me.Item(I).IndexPostionDansFichier = I + 1
                                    Next
                                    CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                                Else
                                    ' If the table could not be rebuilt, the existing table is
                                    ' copied as it stands.
                                    If Not Me.RecreerTableSELRAZO(pref & ".selrazo") Then
                                        IO.File.Copy(TaSELRAZO.Fichier, pref & ".selrazo", True)
                                    End If
                                    CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                                End If
                            Else
                                Dim I As Integer
                                For I = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            End If
                        End If
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If Not IO.File.Exists(TaSELRAZO.Fichier) Then
                                Dim I As Integer
                                For I = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                ' Nothing drawn: the table is copied unless the target is the same
                                ' file, compared without regard to case.
                                If TaSELRAZO.Fichier.ToLower <> pref.ToLower & ".selrazo" Then
                                    IO.File.Copy(TaSELRAZO.Fichier, pref & ".selrazo", True)
                                End If
                                CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim I As Integer
                            For I = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            CL.Save(pref, Me, ParentCarte.mProjection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                    ' Once a table exists at the new path, it becomes the layer's table and the
                    ' drawn marks are cleared; with IsReInitialise the data panel is pointed at
                    ' this group and rebound.
                    If IO.File.Exists(pref & ".selrazo") Then
                        SetDessine(False)
                        PathTaSELRAZO = pref & ".selrazo"
                        TaSELRAZO = New MyTable
                        TaSELRAZO.Fichier = pref & ".selrazo"
                        If IsReInitialise Then
                            ParentCarte.mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Polygone.ToString
                            ParentCarte.mP.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.mP.DataBind(False)
                        End If
                    End If
                    ' Geometry is closed and reopened on the new .msh before redrawing, so drawing
                    ' reads the file just written.
                    If IO.File.Exists(FicMSH.FileName) Then
                        ClosePTS()
                        ClosePTSItems()
                        FichierSourceMSH = FicMSH.FileName
                        SetDessine(False)
                        OpenPTS()
                        OpenPTSItems()
                        Redraw()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If

                Catch exp As Exception
                    ' Any error during saving is shown to the user and the save stops where it
                    ' failed.
                    MsgBox(exp.Message, MsgBoxStyle.Information, "Avertissement")
                    Exit Sub
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Saves with real coordinates under the given path's prefix, then binds the written table
        ''' and imports its variables.
        ''' </summary>
        Friend Sub SauverMSHWithRealCoord(ByVal Path As String)
            If oC Is Nothing Then Exit Sub
            Dim pref As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim CL As New MyMIGtoMSH
            CL.SaveWithRealCoord(pref, Me, oC.mProjection, True, IsOpenPTS)
            If IO.File.Exists(pref & ".selrazo") Then
                SetDessine(False)
                If Not IO.File.Exists(FichierSourceMSH) AndAlso IO.File.Exists(pref & ".msh") Then
                    FichierSourceMSH = pref & ".msh"
                End If
                PathTaSELRAZO = pref & ".selrazo"
                TaSELRAZO = New MyTable
                TaSELRAZO.Fichier = pref & ".selrazo"
                ' The new table is closed right after being bound, so its variables can be
                ' imported while no file stays open.
                TaSELRAZO.CloseTable()
                Vars.AddImport(TableSELRAZO.VariablesAttributs)
            End If
        End Sub
        ''' <summary>
        ''' Same decision paths as SaveAs but to a path given by the caller, using the map's
        ''' projection and bounds, and without reloading geometry or redrawing afterwards.
        ''' </summary>
        Friend Sub SauverMSH(ByVal Path As String) Implements IAttributable.SauverMSH
            If oC Is Nothing Then Exit Sub
            Dim pref As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim CL As New MyMIGtoMSH
            Try
                'Attention il y a ici l'usage de pointeur TaSelrazoTout ce qui complique beaucoup les choses
                'Il faut etre vigilant pour éviter les bugs
                If Me.IsDessine Then
                    If Me.IsAllDessine Then
                        Dim I As Integer
                        For I = 0 To Me.Count - 1
                            Me.Item(I).IndexPostionDansFichier = I + 1
                        Next
                        CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If TaSELRAZO IsNot Nothing Then
                            If Not IO.File.Exists(TaSELRAZO.Fichier) Then
                                Dim I As Integer
                                For I = 0 To Me.Count - 1
                                    Me.Item(I).IndexPostionDansFichier = I + 1
                                Next
                                CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Not Me.RecreerTableSELRAZO(pref & ".selrazo") Then
                                    IO.File.Copy(TaSELRAZO.Fichier, pref & ".selrazo", True)
                                End If
                                CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            Dim I As Integer
                            For I = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If TaSELRAZO IsNot Nothing Then
                        If Not IO.File.Exists(TaSELRAZO.Fichier) Then
                            Dim I As Integer
                            For I = 0 To Me.Count - 1
                                Me.Item(I).IndexPostionDansFichier = I + 1
                            Next
                            CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If TaSELRAZO.Fichier.ToLower <> pref.ToLower & ".selrazo" Then
                                IO.File.Copy(TaSELRAZO.Fichier, pref & ".selrazo", True)
                            End If
                            CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        Dim I As Integer
                        For I = 0 To Me.Count - 1
                            Me.Item(I).IndexPostionDansFichier = I + 1
                        Next
                        CL.Save(pref, Me, oC.mProjection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                If IO.File.Exists(pref & ".selrazo") Then
                    SetDessine(False)
                    If Not IO.File.Exists(FichierSourceMSH) AndAlso IO.File.Exists(pref & ".msh") Then
                        FichierSourceMSH = pref & ".msh"
                    End If
                    PathTaSELRAZO = pref & ".selrazo"
                    TaSELRAZO = New MyTable
                    TaSELRAZO.Fichier = pref & ".selrazo"
                    TaSELRAZO.CloseTable()
                    Vars.AddImport(TableSELRAZO.VariablesAttributs)
                End If
            Catch exp As Exception
                MsgBox(exp.Message, MsgBoxStyle.Information, "Avertissement")
                Exit Sub
            End Try
        End Sub

        ''' <summary>
        ''' Writes the polygons at the selected file rows, with their table rows, to Pref.selrazo
        ''' and Pref.msh.
        ''' </summary>
        Public Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As ArrayList) Implements IAttributable.SauverMSHSelection
            ' Nothing is written for an empty selection or a layer without a table.
            If ArrayIndexSelection.Count > 0 AndAlso TableSELRAZO IsNot Nothing Then
                Dim Msh As New MyPolygones
                Msh.oC = Me.oC
                Msh.TableSELRAZO = New MyTable
                Msh.TableSELRAZO.Fichier = Pref & ".selrazo"
                Dim Vars As SELRAZO.Parseur.MyVariables = TableSELRAZO.VariablesAttributs
                Msh.TableSELRAZO.InitTab(Vars)
                Msh.FichierSourceMSH = Me.FichierSourceMSH
                Msh.mProjection = Me.mProjection
                Dim i As Integer
                ' Walks the table rows from 1 to N; a selected row is copied only if a polygon has
                ' that file position, so geometry and table rows stay paired.
                For i = 1 To TableSELRAZO.N
                    If ArrayIndexSelection.Contains(i) = True Then
                        'Traitement objets 
                        If i <= Me.Count Then
                            Dim Pol As MyPolygone = Me.ItemByPositionDansFichier(i)
                            If Not Pol Is Nothing Then
                                ' The new layer takes its background from the first copied
                                ' polygon.
                                If Msh.Count = 0 Then
                                    Msh.mBack.GetProprietesFromBackground(Pol.mBack)
                                End If
                                Dim PolCopie As MyPolygone = CType(Pol.Clone, MyPolygone)
                                PolCopie.oP = Msh
                                PolCopie.oC = Me.oC
                                Msh.Add(PolCopie)

                                'Traitement tableaux de données 
                                Dim Tx() As String = TableSELRAZO.RecupLigneTexte(i)
                                Vars.SetValues(Tx)
                                Msh.TableSELRAZO.RempliTab(Vars, True)
                            End If
                        End If
                    End If
                Next
                Msh.TableSELRAZO.RempliFin()
                Msh.TableSELRAZO.CloseTable()
                TableSELRAZO.CloseTable()
                ' SauverMSH derives the same prefix from Pref.msh, so when none of the copies is
                ' marked drawn, the table written above is already at its target and is not copied
                ' again.
                Msh.SauverMSH(Pref & ".msh")
            End If
        End Sub
        ''' <summary>
        ''' Sorts the layer file by variables chosen in a dialog; requires a table and an
        ''' identifier, and stops when the user cancels the name prompt.
        ''' </summary>
        Public Sub TriMSH() Implements ICoucheMSH.TriMSH
            'Control fichier msh en cours à trier avant de continuer.
            If oC Is Nothing Then Exit Sub
            If TaSELRAZO Is Nothing Then
                MsgBox("Aucun tableau de données n'est associé aux formes à trier. Vous devez d'abord enregistrer les formes au format .msh" & vbCrLf & _
                "L'opération a été annulée !", _
                MsgBoxStyle.Information, _
                "Tri des données du fond de carte")
                Exit Sub
            End If
            If IDIndex = -1 Then
                MsgBox("Vous devez définir un identifiant des objets avant de procéder à cette manipulation" & vbCrLf & _
                "L'opération a été annulée !", _
                MsgBoxStyle.Information, _
                "Tri des données du fond de carte")
                Exit Sub
            End If
            Dim Dg As New MMTChoixByVars(TaSELRAZO.VariablesAttributs)
            If Dg.ShowDialog = DialogResult.OK Then
                Dim ByVars As String = Dg.ByVars
                Dim NomGr As String = oC.mP.SaveDialog_Prefixe(Me.TaSELRAZO)
                If NomGr = Nothing Then
                    MsgBox("L'opération a été annulée !", _
                    MsgBoxStyle.Information, _
                    "Tri de fond de carte")
                    Exit Sub
                End If
                ' Hands the chosen group name, sort variables, table and identifier to the
                ' four-argument overload.
                TriMSH(NomGr, ByVars, TaSELRAZO, IDIndex)
            End If
        End Sub


        ''' <summary>
        ''' Smallest of the polygons' GetLowBounds results; -1 for an empty layer.
        ''' </summary>
        Friend Function GetLowBounds() As Double
            Dim Lx As Double = -1
            Dim i As Integer
            Dim Poly As MyPolygone
            For i = 0 To Me.Count - 1
                Poly = Me.Item(i)
                If Lx = -1 Then
                    Lx = Poly.GetLowBounds()
                Else
                    Lx = Math.Min(Lx, Poly.GetLowBounds())
                End If
            Next
            Return Lx
        End Function

        ''' <summary>
        ''' True when every polygon reports HasLowBounds; an empty layer gives True.
        ''' </summary>
        Friend Function HasLowBounds() As Boolean
            Dim i As Integer
            Dim Poly As MyPolygone
            For i = 0 To Me.Count - 1
                Poly = Me.Item(i)
                If Not Poly.HasLowBounds() Then
                    Return False
                End If
            Next
            Return True
        End Function

        'Vérification des Bounds
        Friend Function IsBoundsOK() As Boolean
            ' True when every polygon's bounds pass IsBoundsOK; an empty layer gives True.
            Dim i As Integer
            Dim Poly As MyPolygone
            For i = 0 To Me.Count - 1
                Poly = Me.Item(i)
                If Not Poly.IsBoundsOK Then
                    Return False
                End If
            Next
            Return True
        End Function
        ''' <summary>
        ''' Does nothing when the geometry file does not exist; the reader is created once and then
        ''' refreshed from the file with the layer projection.
        ''' </summary>
        Public Sub OpenPTS() Implements ICoucheMSH.OpenPTS
            If System.IO.File.Exists(FichierSourceMSH) Then
                If MSH Is Nothing Then MSH = New MyMSH
                MSH.GetFileInfoAlaVolee(FichierSourceMSH, Me.mProjection)
            End If
        End Sub
        Public Sub OpenPTSItems() Implements ICoucheMSH.OpenPTSItems
            Dim Darc As MyPolygone
            For Each Darc In Me
                Darc.OpenPTS()
            Next
        End Sub
        ''' <summary>
        ''' Disposes and clears the reader only when the geometry file exists.
        ''' </summary>
        Public Sub ClosePTS() Implements ICoucheMSH.ClosePTS
            If System.IO.File.Exists(FichierSourceMSH) AndAlso Not MSH Is Nothing Then
                MSH.Dispose()
                MSH = Nothing
            End If
        End Sub
        Public Sub ClosePTSItems() Implements ICoucheMSH.ClosePTSItems
            Dim Darc As MyPolygone
            For Each Darc In Me
                Darc.ClosePTS()
            Next
        End Sub

        ''' <summary>
        ''' Union of every polygon's region; each polygon region is disposed once merged, and the
        ''' caller owns the returned region.
        ''' </summary>
        Public Function GetRegion() As Region
            Dim Reg As New Region
            Reg.MakeEmpty()
            Dim Pol As MyPolygone
            For Each Pol In List
                Dim RP As Region = Pol.GetRegion()
                If Not RP Is Nothing Then
                    Reg.Union(RP)
                    RP.Dispose()
                End If
            Next
            Return Reg
        End Function

        ''' <summary>
        ''' The layer region moved into screen space by the map transform.
        ''' </summary>
        Public Function GetRegionPBox() As Region
            Dim Rg As Region = GetRegion()
            Rg.Transform(oC.GetTransformMatrix)
            Return Rg
        End Function

        Public Sub OpenPaths() Implements ICoucheMSH.OpenPaths
            Dim Pol As MyPolygone
            For Each Pol In List
                Pol.OpenPath()
            Next
        End Sub
        'Usage pour rendre disponible une serie de données 
        Public Function GetPoints() As MyTriPointArray
            ' Collects the distinct points of every ring, as clones, opening and closing each
            ' polygon in turn; a point is skipped when Contains already reports it.
            Dim Pts As New MyTriPointArray
            OpenPTS()
            Dim Pol As MyPolygone
            For Each Pol In Me
                Pol.OpenPTS()
                Dim i As Integer
                For i = 0 To Pol.mPts.Count - 1
                    Dim P As MyPoint = Pol.mPts(i)
                    Dim j As Integer
                    For j = 0 To P.mOp.Length - 1
                        Dim Pt As MyTriPoint = P.mOp(j)
                        If Not Pts.Contains(Pt) Then
                            Pts.Add(Pt.Clone)
                        End If
                    Next
                Next
                Pol.ClosePTS()
            Next
            ClosePTS()
            Return Pts
        End Function

        ''' <summary>
        ''' Redraws every bitmap and legend of the layer in a fixed order. An empty layer drops its
        ''' bitmaps instead, and the shared polygon legend is redrawn only when the map asks for it.
        ''' </summary>
        Friend Sub Redraw() Implements IAttributable.Redraw
            If oC Is Nothing Then Exit Sub
            ' Refreshes the map links of all polygon layers before drawing.
            oC.mPolygones.SetParentCarte(oC)
            Dim DoRedrawAll As Boolean
            If Me.Count > 0 Then
                DoRedrawAll = True
                RedrawPolygones()
                RedrawLegende()
                RedrawDiagrammes()
                RedrawLegendeDiagrammes()
                RedrawEtiquettes()
                RedrawIcones()
                RedrawRapports()
            Else
                RemoveCalques()
            End If
            ' DoRedrawAll is only set for a non-empty layer, so an empty one always removes the
            ' shared polygon legend.
            If DoRedrawAll And oC.mPolygones.IsLegend Then
                oC.mPolygones.RedrawLegende()
            Else
                oC.ListeBMP.Remove("LEGENDE DES POLYGONES".ToUpper)
                oC.mDockManager.Remove("LEGENDE DES POLYGONES".ToUpper)
            End If
        End Sub
        ''' <summary>
        ''' Renders the polygons into one bitmap per map tile and stores each under the layer key.
        ''' Drawing uses the map transform, clipping to the map background, and optionally to the
        ''' map region when only intersecting parts are shown.
        ''' </summary>
        Friend Sub RedrawPolygones()
            If oC Is Nothing Then Exit Sub
            oC.mPolygones.SetParentCarte(oC)
            Dim ExcludeRegion As Region
            ' The clip region is taken once here and cloned for each tile.
            If oC.mPolygones.IsDrawOnlyIntersect Then
                ExcludeRegion = oC.GetRegion()
            End If
            Dim DoRedrawAll As Boolean
            Dim NomGr As String = Me.NomCouche.ToUpper
            Dim PolygoneKey As String = "Polygones".ToUpper & " " & NomGr
            If Me.Count > 0 Then
                DoRedrawAll = True
                If Not oC.ListeBMP.Contains(PolygoneKey) Then
                    oC.ListeBMP.Add(PolygoneKey, New MyBMPCalque(True, Me))
                End If
                Dim lc As ArrayList = New ArrayList
                Dim lr As New ArrayList
                Dim li As New ArrayList
                'CREATION D'UNE COLLECTION D'ENSEMBLE DE BOUNDS
                Dim ptp As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                ' Real-coordinate bounds of the whole view, used to pick the polygons worth
                ' preparing.
                Dim RRect As MyRectangleF = oC.GetReelBoundsFromPTPBox(ptp.ToRectangleF)
                OpenPTS()
                Dim list As List(Of IQuadObject)
                ' For each candidate, its bounds, drawing paths and exclude paths are kept in
                ' three lists with matching positions, reused for every tile.
                If mTreeQuad IsNot Nothing Then
                    list = mTreeQuad.Query(RRect)
                    Dim i As Integer
                    For i = 0 To list.Count - 1
                        Dim o As MyPolygone = CType(list(i), MyPolygone)
                        If Not o.IsOpenPTS Then
                            o.OpenPTS()
                        End If
                        Dim Bds As MyRectangleF = o.mPts.GetBounds
                        lc.Add(Bds)
                        li.Add(o.GetPath())
                        lr.Add(o.GetExcludePath())
                    Next
                Else
                    OpenPTSItems()
                    list = New List(Of IQuadObject)
                    Dim Pol As MyPolygone
                    Dim i As Integer
                    For i = 0 To Count - 1
                        Pol = Item(i)
                        list.Add(Pol)
                        Dim Bds As MyRectangleF = Pol.mPts.GetBounds
                        lc.Add(Bds)
                        li.Add(Pol.GetPath())
                        lr.Add(Pol.GetExcludePath())
                    Next
                End If
                oC.onProgressInfoText("Dessin du groupe de polygones :" & NomGr)
                Dim j As Integer
                ' Tiles are numbered from 1, while SaveCalque takes positions from 0.
                Dim NbImage As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For j = 1 To NbImage
                    oC.onPerformStep()
                    Dim R As Rectangle = MyBMPCalques.GetBoundsImage(j, oC.mWidth, oC.mHeight)
                    Dim RReelBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(R)
                    Dim ntr As Boolean = False
                    ' A tile outside the inset rectangle stores an empty entry and is not drawn.
                    If oC.RectangleEncart IsNot Nothing Then
                        If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            oC.SaveCalque(Nothing, PolygoneKey, j - 1)
                            ntr = True
                        End If
                    End If
                    If Not ntr Then
                        Dim BmpB As New Bitmap(R.Width, R.Height)
                        oC.onProgressInfoText("Dessin du groupe de polygones :" & NomGr & " " & j.ToString)
                        BmpB.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        ' Export mode is switched on while the tile is drawn and switched off
                        ' before the tile is saved.
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim Gr As Graphics = Graphics.FromImage(BmpB)
                        ' Map transform followed by a shift by the tile origin, so real
                        ' coordinates land inside this tile's bitmap.
                        Dim M As Matrix = oC.GetTransformMatrix
                        M.Translate(0 - R.X, 0 - R.Y, MatrixOrder.Append)
                        Gr.Transform = M
                        Gr.Clear(Color.Transparent)
                        If oC.mPolygones.IsDrawOnlyIntersect Then
                            Dim RgTuile As Region = ExcludeRegion.Clone()
                            RgTuile.Intersect(oC.mBackGround.GetRoundedReelRect())
                            Gr.SetClip(RgTuile, CombineMode.Intersect)
                            RgTuile.Dispose()
                        Else
                            Gr.SetClip(oC.mBackGround.GetRoundedReelRect())
                        End If
                        ' Outside the zoom limits the tile is saved transparent.
                        If IsDrawableZoom() Then
                            Dim k As Integer
                            For k = 0 To list.Count - 1
                                If RReelBounds.IntersectWith(CType(lc.Item(k), MyRectangleF)) Then
                                    Dim p As GraphicsPath() = CType(lr.Item(k), GraphicsPath())
                                    Dim l As Integer
                                    For l = 0 To p.Length - 1
                                        Dim p0 As GraphicsPath = p(l)
                                        ' The exclude path's region loses every drawing path whose
                                        ' bounds coincide with its own and are at least 1 unit
                                        ' wide and high. With exclude bounds 10 by 10, a drawing
                                        ' path of the same bounds is removed, one of 5 by 5 inside
                                        ' is not.
                                        Dim rg As New Region(p(l))
                                        Dim lp() As GraphicsPath = CType(li.Item(k), GraphicsPath())
                                        Dim l2 As Integer
                                        For l2 = 0 To lp.Length - 1
                                            Dim p20 As GraphicsPath = lp(l2)
                                            Dim R2 As RectangleF = p20.GetBounds
                                            Dim R0 As RectangleF = p0.GetBounds
                                            If R0.Contains(R2) Then
                                                Dim RT As RectangleF = R0
                                                RT.Intersect(R2)
                                                If RT.Width >= 1 And RT.Height >= 1 And R0.Width = RT.Width And R0.Height = RT.Height Then
                                                    Dim IsExclude As Boolean = False
                                                    IsExclude = True
                                                    If IsExclude Then
                                                        rg.Exclude(lp(l2))
                                                    End If
                                                End If
                                            End If
                                        Next
                                        ' The remaining region is cut out of the clip, so later
                                        ' drawing in this tile skips it.
                                        Gr.ExcludeClip(rg)
                                        rg.Dispose()
                                    Next
                                End If
                            Next
                            'AMELIORATION DES PERFORMANCES LORS DES BOUCLE
                            If mTreeQuad IsNot Nothing Then
                                ' Only polygons found in this tile's bounds are drawn, each using
                                ' the paths prepared at its position in the candidate list.
                                Dim list2 As List(Of IQuadObject)
                                list2 = mTreeQuad.Query(RReelBounds)
                                Dim i As Integer
                                For i = 0 To list2.Count - 1
                                    Dim Pol As MyPolygone = CType(list2(i), MyPolygone)
                                    Dim locj As Integer = list.IndexOf(list2(i))
                                    Pol.DrawInterieur(Gr, CType(li.Item(locj), GraphicsPath()))
                                    Pol.DrawBordures(Gr, CType(li.Item(locj), GraphicsPath()))
                                    Pol.DrawBordures(Gr, CType(lr.Item(locj), GraphicsPath()))
                                Next
                            Else
                                ' Without a quadtree, each candidate is drawn when its bounds
                                ' intersect the tile.
                                Dim j3 As Integer
                                For j3 = 0 To list.Count - 1
                                    Dim Rec As MyPolygone = list.Item(j3)
                                    If R.IntersectsWith(CType(lc.Item(j3), MyRectangleF).ToRectangle) Then
                                        Rec.DrawInterieur(Gr, CType(li.Item(j3), GraphicsPath()))
                                        Rec.DrawBordures(Gr, CType(li.Item(j3), GraphicsPath()))
                                        Rec.DrawBordures(Gr, CType(lr.Item(j3), GraphicsPath()))
                                    End If
                                Next
                            End If
                        End If
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        Gr.Dispose()
                        oC.SaveCalque(BmpB, PolygoneKey, j - 1)
                        BmpB.Dispose()
                    End If
                Next
                ' Paths are disposed from the end of the lists so that removing entries does not
                ' shift those still to be handled.
                If ExcludeRegion IsNot Nothing Then ExcludeRegion.Dispose()
                For j = list.Count - 1 To 0 Step -1
                    Dim d() As GraphicsPath = CType(li.Item(j), GraphicsPath())
                    If Not d Is Nothing Then
                        Dim s As Integer
                        For s = 0 To d.Length - 1
                            d(s).Dispose()
                        Next
                    End If
                    Dim d2() As GraphicsPath = CType(lr.Item(j), GraphicsPath())
                    If Not d2 Is Nothing Then
                        Dim s2 As Integer
                        For s2 = 0 To d2.Length - 1
                            d2(s2).Dispose()
                        Next
                    End If
                    li.RemoveAt(j)
                    lr.RemoveAt(j)
                    lc.RemoveAt(j)
                Next
            Else
                ' An empty layer removes its bitmaps and the bitmaps of every label it owns.
                RemoveCalques()
                Dim DE As DictionaryEntry
                Dim Eti As MyEtiquette
                Dim ico As IEtiquettable
                For Each DE In oC.mEtiquettes
                    Eti = DE.Value
                    If TypeOf Eti Is MyPolygoneEtiquette AndAlso Eti.ParentObjet.NomCouche = Me.NomCouche Then
                        Eti.ParentObjet = Me
                    End If
                    ico = Eti.ParentObjet
                    If ico Is Me Then
                        oC.ListeBMP.Remove(Eti.ID)
                    End If
                Next
            End If
            ' The shared polygon legend is refreshed after the layer bitmaps in every case.
            oC.mPolygones.RedrawLegende()
        End Sub
        ''' <summary>
        ''' Renders polygon icons into per-tile bitmaps, only when some polygon has an icon;
        ''' otherwise the icon bitmap is dropped.
        ''' </summary>
        Friend Sub RedrawIcones()
            If oC Is Nothing Then Exit Sub
            oC.mPolygones.SetParentCarte(oC)
            Dim ExcludeRegion As Region
            If oC.mPolygones.IsDrawOnlyIntersect Then
                ExcludeRegion = oC.GetRegion()
            End If
            Dim DoRedrawAll As Boolean
            Dim NomGr As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then
                DoRedrawAll = True
                Dim IconeKey As String = "Icones des polygones ".ToUpper & NomGr
                If HasIcones() Then
                    If Not oC.ListeBMP.Contains(IconeKey) Then
                        oC.ListeBMP.Add(IconeKey, New MyBMPCalque(True, Nothing))
                    End If
                    oC.onProgressInfoText("Dessin des icônes du groupe de polygônes: " & NomGr)
                    Dim UN As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    Dim i As Integer
                    For i = 1 To UN
                        oC.onPerformStep()
                        Dim R As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        Dim ntr As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                oC.SaveCalque(Nothing, IconeKey, i - 1)
                                ntr = True
                            End If
                        End If
                        If Not ntr Then
                            Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                            oC.onProgressInfoText("Dessin des icônes du groupe de polygônes: " & NomGr & " " & i.ToString)
                            Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                            Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim Gr As Graphics = Graphics.FromImage(Bmp)
                            ' Only a shift by the tile origin: icons are placed in screen space,
                            ' with the real bounds of the tile passed to DrawIcones.
                            Gr.TranslateTransform(0 - R.X, 0 - R.Y)
                            Gr.Clear(Color.Transparent)
                            Dim Reel As MyRectangleF = oC.GetReelBoundsFromPTPBox(Gr.VisibleClipBounds)
                            Gr.Clear(Color.Transparent)
                            If IsDrawableZoom() Then
                                If oC.mPolygones.IsDrawOnlyIntersect Then
                                    Dim RgTuile As Region = ExcludeRegion.Clone()
                                    RgTuile.Intersect(oC.mBackGround.GetRoundedRectPath())
                                    Gr.SetClip(RgTuile, CombineMode.Intersect)
                                    RgTuile.Dispose()
                                Else
                                    Gr.SetClip(oC.mBackGround.GetRoundedRectPath())
                                End If
                                ' The clip is only set when the zoom is within limits, and icons
                                ' are only drawn then.
                                DrawIcones(Gr, Reel.ToRectangleF)
                            End If
                            Déclarations.CONFIG.CARTE.ModeExport = False
                            Gr.Dispose()
                            oC.SaveCalque(Bmp, IconeKey, i - 1)
                            Bmp.Dispose()
                        End If
                    Next
                    If ExcludeRegion IsNot Nothing Then ExcludeRegion.Dispose()
                Else
                    oC.ListeBMP.Remove(IconeKey)
                End If
            Else
                ' An empty layer removes all its bitmaps by key and those of its labels.
                oC.ListeBMP.Remove("Polygones".ToUpper & " " & NomGr)
                oC.ListeBMP.Remove("Icones des polygones".ToUpper & " " & NomGr)
                oC.ListeBMP.Remove("Legendes du polygones ".ToUpper & NomGr)
                oC.ListeBMP.Remove("Diagrammes du polygones ".ToUpper & NomGr)
                oC.ListeBMP.Remove("Etiquettes des polygones".ToUpper & " " & NomGr)
                oC.ListeBMP.Remove("Analyse des polygones".ToUpper & " " & NomGr)
                oC.ListeBMP.Remove("Rapport stat des polygones".ToUpper & " " & NomGr)
                Dim DE As DictionaryEntry
                Dim Eti As MyEtiquette
                Dim ico As IEtiquettable
                For Each DE In oC.mEtiquettes
                    Eti = DE.Value
                    If TypeOf Eti Is MyPolygoneEtiquette AndAlso Eti.ParentObjet.NomCouche = Me.NomCouche Then
                        Eti.ParentObjet = Me
                    End If
                    ico = Eti.ParentObjet
                    If ico Is Me Then
                        oC.ListeBMP.Remove(Eti.ID)
                    End If
                Next
            End If
            oC.mPolygones.RedrawLegende()
        End Sub
        ''' <summary>
        ''' Renders every statistical report of the layer into per-tile bitmaps under one key; with
        ''' no report the bitmap is dropped.
        ''' </summary>
        Friend Sub RedrawRapports() Implements IRapportable.RedrawRapports
            If oC Is Nothing Then Exit Sub
            oC.mPolygones.SetParentCarte(oC)
            mRapportStat.SetParentCarte(oC, Me)
            Dim NomGr As String = Me.NomCouche.ToUpper
            Dim Key As String = "Rapport stat des polygones".ToUpper() & " " & NomGr
            If mRapportStat.Count > 0 Then
                If Not oC.ListeBMP.Contains(Key) Then
                    oC.ListeBMP.Add(Key, New MyBMPCalque(False, Nothing))
                End If
                oC.onProgressInfoText("Dessin du rapport statistique des polygônes :" & NomGr)
                Dim t As Integer
                Dim NbImage As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For t = 1 To NbImage
                    oC.onPerformStep()
                    Dim R As Rectangle = MyBMPCalques.GetBoundsImage(t, oC.mWidth, oC.mHeight)
                    Dim ntr As Boolean = False
                    Dim rap2 As MyRapportStatistique
                    If oC.RectangleEncart IsNot Nothing Then
                        If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                            oC.SaveCalque(Nothing, Key, t - 1)
                            ntr = True
                        End If
                    End If
                    If Not ntr Then
                        Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                        oC.onProgressInfoText("Dessin du rapport statistique des polygônes: " & NomGr & " " & t.ToString)
                        Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim Gr As Graphics = Graphics.FromImage(Bmp)
                        Gr.TranslateTransform(0 - R.X, 0 - R.Y)
                        Gr.Clear(Color.Transparent)
                        Dim KeyRap As String
                        ' All reports go into the same tile bitmap, each only when the zoom is
                        ' within limits.
                        For Each rap2 In mRapportStat
                            KeyRap = rap2.ID.ToUpper()
                            If IsDrawableZoom() Then
                                rap2.Draw(Gr)
                            End If
                        Next
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        Gr.Dispose()
                        oC.SaveCalque(Bmp, Key, t - 1)
                        Bmp.Dispose()
                    End If
                Next
            Else
                oC.ListeBMP.Remove(Key)
            End If
        End Sub

        ''' <summary>
        ''' True when any polygon has a visible label of this ID with a non-empty text macro; label
        ''' bitmaps are only built in that case.
        ''' </summary>
        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            Dim i As Integer
            For i = 0 To List.Count - 1
                Dim Po As MyPolygone = Me.Item(i)
                If Po.mEtiquettes.CleExiste(ID) AndAlso _
                    Po.mEtiquettes.Item(ID).IsAffiche AndAlso Po.mEtiquettes.Item(ID).MacroTexte <> "" Then
                    Return True
                End If
            Next
            Return False
        End Function
        'Attention L'etiquetage necessite une rotation 1
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes
            ' Redraws a single tile of one label's bitmap. The order list is stored before the
            ' label quadtree is built, because GetQuadEtiquette reads it from LTE.
            Dim Eti As MyEtiquette = oC.mEtiquettes.Item(ID)
            Dim IdEtiquette As String = Eti.ID
            oC.onPerformStep()
            Dim R As Rectangle = MyBMPCalques.GetBoundsImage(nImages, oC.mWidth, oC.mHeight)
            Dim ntr As Boolean = False
            If oC.RectangleEncart IsNot Nothing Then
                If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                    oC.SaveCalque(Nothing, IdEtiquette, nImages - 1)
                    ntr = True
                End If
            End If

            If Not ntr Then
                Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Eti.ID)
                If Not LTE.ContainsKey(Eti.ID) Then
                    LTE.Add(Eti.ID, TriArray)
                Else
                    LTE.Item(Eti.ID) = TriArray
                End If
                'Implémenter un arbre par etiquettes en fonction de leur style 

                Dim QuadLocal As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Eti.ID)
                ' Storing the new quadtree replaces the one used by DrawEtiquettes and the label
                ' hit tests.
                If Not LQE.ContainsKey(Eti.ID) Then
                    LQE.Add(Eti.ID, QuadLocal)
                Else
                    LQE.Item(Eti.ID) = QuadLocal
                End If

                Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & nImages.ToString)
                Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                Déclarations.CONFIG.CARTE.ModeExport = True
                Dim Gr As Graphics = Graphics.FromImage(Bmp)
                Gr.TranslateTransform(0 - R.X, 0 - R.Y)
                Gr.Clear(Color.Transparent)
                Gr.SetClip(oC.mBackGround.GetRoundedRectPath())


                Dim reel As MyRectangleF = oC.GetReelBoundsFromPTPBox(Gr.VisibleClipBounds)

                DrawEtiquettes(Gr, Eti.ID, reel.ToRectangleF)
                Gr.Dispose()
                Déclarations.CONFIG.CARTE.ModeExport = False
                oC.SaveCalque(Bmp, IdEtiquette, nImages - 1)
                Bmp.Dispose()
            End If
        End Sub
        ''' <summary>
        ''' Redraws every tile of one label's bitmap when this layer owns the label and some polygon
        ''' shows its text; otherwise the label bitmap is dropped.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
            If oC Is Nothing Then Exit Sub
            Dim Eti As MyEtiquette = oC.mEtiquettes.Item(ID)
            ' A map-level label is taken over by this layer before ownership is checked.
            If TypeOf Eti Is MyCarteEtiquette Then
                Eti.ParentObjet = Me
            End If
            Dim Obj As IEtiquettable = Eti.ParentObjet
            If Obj Is Me Then
                Eti.ParentObjet = Me
                Dim IdEtiquette As String = Eti.ID
                ' The order list and then the label quadtree are rebuilt before any tile is drawn.
                If HasMacroTexteItems(Eti.ID) Then
                    oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID)
                    If Not oC.ListeBMP.Contains(IdEtiquette) Then
                        oC.ListeBMP.Add(IdEtiquette, New MyBMPCalque(True, Eti))
                    End If
                    Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Eti.ID)
                    If Not LTE.ContainsKey(Eti.ID) Then
                        LTE.Add(Eti.ID, TriArray)
                    Else
                        LTE.Item(Eti.ID) = TriArray
                    End If
                    'Implémenter un arbre par etiquettes en fonction de leur style 

                    Dim QuadLocal As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Eti.ID)
                    If Not LQE.ContainsKey(Eti.ID) Then
                        LQE.Add(Eti.ID, QuadLocal)
                    Else
                        LQE.Item(Eti.ID) = QuadLocal
                    End If

                    Dim NbImage As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    Dim i As Integer
                    For i = 1 To NbImage
                        oC.onPerformStep()
                        Dim R As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        Dim ntr As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                oC.SaveCalque(Nothing, IdEtiquette, i - 1)
                                ntr = True
                            End If
                        End If
                        If Not ntr Then
                            Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                            oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & i.ToString)
                            Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                            Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim Gr As Graphics = Graphics.FromImage(Bmp)
                            Gr.TranslateTransform(0 - R.X, 0 - R.Y)
                            Gr.Clear(Color.Transparent)
                            Gr.SetClip(oC.mBackGround.GetRoundedRectPath())
                            Dim reel As MyRectangleF = oC.GetReelBoundsFromPTPBox(Gr.VisibleClipBounds)
                            DrawEtiquettes(Gr, Eti.ID, reel.ToRectangleF)
                            Gr.Dispose()
                            Déclarations.CONFIG.CARTE.ModeExport = False
                            oC.SaveCalque(Bmp, IdEtiquette, i - 1)
                            Bmp.Dispose()
                        End If
                    Next

                Else
                    oC.ListeBMP.Remove(IdEtiquette)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Redraws every label owned by this layer, rebuilding its order and quadtree and rendering
        ''' it tile by tile. Labels with no visible text lose their bitmap, and an empty layer
        ''' removes all its bitmaps.
        ''' </summary>
        Friend Sub RedrawEtiquettes() Implements IEtiquettable.RedrawEtiquettes
            If oC Is Nothing Then Exit Sub
            oC.mPolygones.SetParentCarte(oC)
            Dim ExcludeRegion As Region
            If Me.oC.mPolygones.IsDrawOnlyIntersect Then
                ExcludeRegion = oC.GetRegion()
            End If
            Dim NomGr As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then
                Dim DE As DictionaryEntry
                Dim Eti As MyEtiquette
                Dim ico As IEtiquettable
                For Each DE In oC.mEtiquettes
                    Eti = DE.Value

                    ' Labels whose parent has this layer's name are re-attached to this instance
                    ' before ownership is tested.
                    If TypeOf Eti Is MyPolygoneEtiquette AndAlso Eti.ParentObjet.NomCouche = Me.NomCouche Then
                        Eti.ParentObjet = Me
                    End If

                    ico = Eti.ParentObjet
                    If ico Is Me Then
                        Dim IdEtiquette As String = Eti.ID
                        If HasMacroTexteItems(Eti.ID) Then
                            oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID)
                            If Not oC.ListeBMP.Contains(IdEtiquette) Then
                                oC.ListeBMP.Add(IdEtiquette, New MyBMPCalque(True, Eti))
                            End If
                            Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Eti.ID)
                            If Not LTE.ContainsKey(Eti.ID) Then
                                LTE.Add(Eti.ID, TriArray)
                            Else
                                LTE.Item(Eti.ID) = TriArray
                            End If

                            Dim QuadLocal As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Eti.ID)
                            If Not LQE.ContainsKey(Eti.ID) Then
                                LQE.Add(Eti.ID, QuadLocal)
                            Else
                                LQE.Item(Eti.ID) = QuadLocal
                            End If
                            Dim NbImage As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                            Dim i As Integer
                            For i = 1 To NbImage
                                oC.onPerformStep()
                                Dim R As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                                Dim ntr As Boolean = False
                                If oC.RectangleEncart IsNot Nothing Then
                                    If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                        oC.SaveCalque(Nothing, IdEtiquette, i - 1)
                                        ntr = True
                                    End If
                                End If
                                If Not ntr Then
                                    Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                                    oC.onProgressInfoText("Dessin des étiquettes :" & Eti.ID & " " & i.ToString)
                                    Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                                    Déclarations.CONFIG.CARTE.ModeExport = True
                                    Dim Gr As Graphics = Graphics.FromImage(Bmp)
                                    Gr.TranslateTransform(0 - R.X, 0 - R.Y)
                                    Gr.Clear(Color.Transparent)
                                    Gr.SetClip(oC.mBackGround.GetRoundedRectPath())

                                    'Si on utilise la fonction exclusion dans le menu presentation 
                                    If oC.mPolygones.IsDrawOnlyIntersect Then
                                        ' The tile clip is narrowed to the map region, intersected
                                        ' with the map background.
                                        Dim RgTuile As Region = ExcludeRegion.Clone()
                                        RgTuile.Intersect(oC.mBackGround.GetRoundedRectPath())
                                        Gr.SetClip(RgTuile, CombineMode.Intersect)
                                        RgTuile.Dispose()
                                    Else
                                        Gr.SetClip(oC.mBackGround.GetRoundedRectPath())
                                    End If
                                    Dim reel1 As MyRectangleF = oC.GetReelBoundsFromPTPBox(Gr.VisibleClipBounds)

                                    DrawEtiquettes(Gr, Eti.ID, reel1.ToRectangleF)
                                    Déclarations.CONFIG.CARTE.ModeExport = False
                                    Gr.Dispose()
                                    oC.SaveCalque(Bmp, IdEtiquette, i - 1)
                                    Bmp.Dispose()
                                End If
                            Next
                        Else
                            oC.ListeBMP.Remove(IdEtiquette)
                        End If
                    End If
                Next
                If ExcludeRegion IsNot Nothing Then ExcludeRegion.Dispose()
            Else
                RemoveCalques()
            End If
        End Sub
        ''' <summary>
        ''' Gives the dock manager the legends as the object behind the analysis legend entries.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return Me.mInterval.mLegends
        End Function
        ''' <summary>
        ''' Draw callbacks for the dock manager; each draws only within the zoom limits.
        ''' </summary>
        Private Sub DrawLegendeCallBack(ByVal g As Graphics)
            If IsDrawableZoom() Then
                mInterval.mLegends.Draw(g)
            End If
        End Sub
        ''' <summary>
        ''' The histogram legend is rebuilt from the intervals before drawing, and only when it is
        ''' set to be shown.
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
            If IsDrawableZoom() Then
                mGraphs.DrawGraphLegende(g)
            End If
        End Sub
        Private Function GetCalqueLegendeDiagrammeObject() As Object
            Return Me.mGraphs
        End Function

        ''' <summary>
        ''' Registers the analysis legend and its histogram with the dock manager under keys built
        ''' from the layer name and redraws them; with no classes or an empty layer, both entries
        ''' are removed.
        ''' </summary>
        Friend Sub RedrawLegende() Implements ILegendable.RedrawLegende
            If oC Is Nothing Then Exit Sub
            Dim nc As String = Me.NomCouche.ToUpper
            Dim keyDLO As String = "ANALYSE DES POLYGONES " & nc.ToUpper
            Dim keyDLOHISTO As String = "ANALYSE DES POLYGONES HISTO " & nc.ToUpper
            If Me.Count > 0 Then
                If mInterval.Count > 0 Then
                    ' A legend with no key yet gets any stale entries under the same keys removed
                    ' before it is registered.
                    If mInterval.mLegends.Calque = Nothing Then
                        oC.mDockManager.Remove(keyDLO)
                        oC.mDockManager.Remove(keyDLOHISTO)
                    End If
                    'On ajoute dans la liste du docking manager la légende associée
                    mInterval.mLegends.Calque = keyDLO
                    mInterval.mGraphLegend.Calque = keyDLOHISTO
                    oC.mDockManager.Add(Me.mInterval.mLegends, New MyDockManager.DrawCallbackDelegate(AddressOf Me.DrawLegendeCallBack), New MyDockManager.GetCalqueObject(AddressOf Me.GetCalqueLegendeObject))
                    oC.mDockManager.Add(Me.mInterval.mGraphLegend, New MyDockManager.DrawCallbackDelegate(AddressOf Me.DrawLegendeHisto), New MyDockManager.GetCalqueObject(AddressOf Me.GetCalqueLegendeObject))
                    ' When both legends share the same non-floating anchor, redrawing the first is
                    ' enough; otherwise each is redrawn.
                    If mInterval.mLegends.Ancre = mInterval.mGraphLegend.Ancre And mInterval.mLegends.Ancre <> AncreEnum.Flottant Then
                        oC.mDockManager.Redraw(oC, Me.mInterval.mLegends)
                    Else
                        oC.mDockManager.Redraw(oC, Me.mInterval.mLegends)
                        oC.mDockManager.Redraw(oC, Me.mInterval.mGraphLegend)
                    End If
                    ' Exit Sub keeps the removals at the end from running for a layer that has
                    ' classes.
                    Exit Sub
                End If
            Else
                RemoveCalques()
            End If
            oC.mDockManager.Remove(keyDLO)
            oC.mDockManager.Remove(keyDLOHISTO)
        End Sub
        ''' <summary>
        ''' Same registration for the diagram legends; with no diagram or an empty layer, the
        ''' diagram bitmap and both dock entries are removed.
        ''' </summary>
        Friend Sub RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            If oC Is Nothing Then Exit Sub
            Dim nc As String = Me.NomCouche.ToUpper
            Dim keyDLD As String = "Legendes du polygones ".ToUpper & nc
            Dim keyDLDG As String = "Legendes du polygones Graph ".ToUpper & nc

            If Me.Count > 0 Then
                If mGraphs.HasGraphs Then
                    If mGraphs.mLegend.Calque = Nothing Then
                        oC.mDockManager.Remove(keyDLD)
                        oC.mDockManager.Remove(keyDLDG)
                    End If
                    mGraphs.mLegend.Calque = keyDLD
                    mGraphs.mGraphLegend.Calque = keyDLDG
                    ' The diagram legend is reset before it is registered.
                    mGraphs.ReinitialisationLegende()
                    oC.mDockManager.Add(mGraphs.mLegend, New MyDockManager.DrawCallbackDelegate(AddressOf Me.DrawLegende), New MyDockManager.GetCalqueObject(AddressOf Me.GetCalqueLegendeDiagrammeObject))
                    oC.mDockManager.Add(mGraphs.mGraphLegend, New MyDockManager.DrawCallbackDelegate(AddressOf Me.DrawGraphLegende), New MyDockManager.GetCalqueObject(AddressOf Me.GetCalqueLegendeDiagrammeObject))
                    If mGraphs.mLegend.Ancre = mGraphs.mGraphLegend.Ancre And mGraphs.mLegend.Ancre <> AncreEnum.Flottant Then
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                    Else
                        oC.mDockManager.Redraw(oC, mGraphs.mLegend)
                        oC.mDockManager.Redraw(oC, mGraphs.mGraphLegend)
                    End If
                    Exit Sub
                End If
            Else
                RemoveCalques()
            End If
            oC.ListeBMP.Remove("Diagrammes du polygones ".ToUpper & nc.ToUpper)
            oC.mDockManager.Remove(keyDLD)
            oC.mDockManager.Remove(keyDLDG)
        End Sub
        ''' <summary>
        ''' Renders the diagrams into per-tile bitmaps, using the polygons in view from the quadtree
        ''' or, without one, every polygon.
        ''' </summary>
        Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            If oC Is Nothing Then Exit Sub
            oC.mPolygones.SetParentCarte(oC)
            Dim ExcludeRegion As Region
            If oC.mPolygones.IsDrawOnlyIntersect Then
                ExcludeRegion = oC.GetRegion()
            End If
            Dim DoRedrawAll As Boolean
            Dim NomGr As String = Me.NomCouche.ToUpper

            If Me.Count > 0 Then
                DoRedrawAll = True
                'CREATION D'UNE COLLECTION D'ENSEMBLE DE BOUNDS
                Dim ptp As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                Dim RRect As MyRectangleF = oC.GetReelBoundsFromPTPBox(ptp.ToRectangleF)
                OpenPTS()

                Dim List As List(Of IQuadObject)
                If mTreeQuad IsNot Nothing Then
                    List = mTreeQuad.Query(RRect)
                Else
                    OpenPTSItems()
                    List = New List(Of IQuadObject)
                    Dim i As Integer
                    Dim Pol As MyPolygone
                    For i = 0 To Me.Count - 1
                        Pol = Me.Item(i)

                        List.Add(Pol)
                    Next
                End If

                Dim DiagrammeKey As String = "Diagrammes du polygones ".ToUpper & NomGr
                If mGraphs.HasGraphs Then
                    If Not oC.ListeBMP.Contains(DiagrammeKey) Then
                        oC.ListeBMP.Add(DiagrammeKey, New MyBMPCalque(True, mGraphs))
                    End If
                    oC.onProgressInfoText("Dessin des diagrammes du groupe de polygônes: " & NomGr)
                    Dim UN As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                    Dim i As Integer
                    For i = 1 To UN
                        oC.onPerformStep()
                        Dim R As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                        Dim ntr As Boolean = False
                        If oC.RectangleEncart IsNot Nothing Then
                            If Not R.IntersectsWith(oC.RectangleEncart.ToRectangle) Then
                                oC.SaveCalque(Nothing, DiagrammeKey, i - 1)
                                ntr = True
                            End If
                        End If
                        If Not ntr Then
                            Dim Bmp As Bitmap = New Bitmap(R.Width, R.Height)
                            oC.onProgressInfoText("Dessin des diagrammes du groupe de polygônes: " & NomGr & " " & i.ToString)
                            Bmp.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                            Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim Gr As Graphics = Graphics.FromImage(Bmp)
                            Dim M As Matrix = oC.GetTransformMatrix
                            M.Translate(0 - R.X, 0 - R.Y, MatrixOrder.Append)
                            Gr.Transform = M
                            Gr.Clear(Color.Transparent)

                            If IsDrawableZoom() Then
                                If oC.mPolygones.IsDrawOnlyIntersect Then
                                    Dim RgTuile As Region = ExcludeRegion.Clone()
                                    RgTuile.Intersect(oC.mBackGround.GetRoundedReelRect())
                                    Gr.SetClip(RgTuile, CombineMode.Intersect)
                                    RgTuile.Dispose()
                                Else
                                    Gr.SetClip(oC.mBackGround.GetRoundedReelRect())
                                End If

                                ' The same candidate list is passed for every tile, and the
                                ' diagrams draw within the tile clip.
                                mGraphs.DrawPolygones(Gr, List)
                            End If
                            Déclarations.CONFIG.CARTE.ModeExport = False
                            Gr.Dispose()
                            oC.SaveCalque(Bmp, DiagrammeKey, i - 1)
                            Bmp.Dispose()
                        End If
                    Next
                    If ExcludeRegion IsNot Nothing Then ExcludeRegion.Dispose()
                Else
                    oC.ListeBMP.Remove(DiagrammeKey)
                    oC.mDockManager.Remove(mGraphs.mLegend.Calque)
                    oC.mDockManager.Remove(mGraphs.mGraphLegend.Calque)
                End If
            Else
                RemoveCalques()
            End If
        End Sub

        Public Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.Draw

        End Sub
        Public Sub Draw(ByVal g As Graphics) Implements ICoucheMSH.Draw

        End Sub
        ''' <summary>
        ''' Draws every polygon's icon with the reader open, only within the zoom limits.
        ''' </summary>
        Public Sub DrawIcones(ByVal g As Graphics)
            If IsDrawableZoom() Then
                OpenPTS()
                Dim Darc As MyPolygone
                For Each Darc In List
                    Darc.DrawIcone(g)
                Next
                ClosePTS()
            End If
        End Sub
        Public Sub DrawIcones(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF)
            If IsDrawableZoom() Then
                OpenPTS()
                Dim Darc As MyPolygone
                For Each Darc In List
                    Darc.DrawIcone(g, RealScreenBounds)
                Next
                ClosePTS()
            End If
        End Sub


        ''' <summary>
        ''' Marks every polygon's flag for this label as off, then turns it on and draws the label
        ''' only for polygons whose label rectangle lies in the current clip. LQE must already hold
        ''' this ID, filled by a RedrawEtiquettes call.
        ''' </summary>
        Public Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.DrawEtiquettes
            Dim Darc As MyPolygone
            For Each Darc In List
                Darc(ID) = False
            Next
            If IsDrawableZoom() Then
                Dim Old As Boolean = IsOpenPTS
                If Not Old Then OpenPTS()
                Dim g_ClipBounds As RectangleF = g.ClipBounds

                Dim List As List(Of IQuadObject)

                ' Only rectangles kept in the label quadtree are drawn; with overlap disallowed,
                ' labels dropped there stay hidden.
                List = CType(LQE.Item(ID), MyQuadTripointIndex(Of IQuadObject)).Query(New MyRectangleF(g_ClipBounds.X, g_ClipBounds.Y, g_ClipBounds.Width, g_ClipBounds.Height))


                Dim i As Integer

                For i = 0 To List.Count - 1
                    ' Row holds the file position minus one and is used here as a list position,
                    ' so both must agree, as the renumbering in the save paths arranges.
                    Dim Darc2 As MyPolygone = Me.Item(List.Item(i).Row)
                    Dim Old2 As Boolean = Darc2.IsOpenPTS
                    If Not Old2 Then Darc2.OpenPTS()
                    Darc2(ID) = True
                    Darc2.DrawEtiquette(g, ID, RealScreenBounds)
                    If Not Old2 Then Darc2.ClosePTS()
                Next
                If Not Old Then ClosePTS()
            End If
        End Sub

        ''' <summary>
        ''' Returns the list positions in the order labels are placed. With a sort variable set on
        ''' the label, a generated script sorts a temporary table and its TRI column gives the
        ''' order; otherwise the order is 0 to Count - 1.
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
            Dim il As New List(Of Integer)

            ' The sort only runs when the label names a sort variable within the table's variable
            ' count.
            If oC.mEtiquettes.Item(ID).TriIndex > -1 AndAlso TableSELRAZO IsNot Nothing AndAlso TableSELRAZO.mVariables.Count > oC.mEtiquettes.Item(ID).TriIndex Then
                Dim sNomFicTemp As String = GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                Dim Vnt As String = Me.TableSELRAZO.mVariables.Item(oC.mEtiquettes.Item(ID).TriIndex).Nom
                Dim Contenu As String = ""
                Contenu &= "Tab " & Get_Librairie_Dot_Nom_FromFile(sNomFicTemp) & " ;" & vbNewLine
                Contenu &= "  Ouvre " & Get_Librairie_Dot_Nom_FromFile(TableSELRAZO.Fichier) & " ;" & vbNewLine
                Contenu &= "  Tri = _N_ - 1 ;" & vbNewLine
                Contenu &= "  Keep " & Vnt & " Tri ;" & vbNewLine
                Contenu &= "Fintab ;"
                Contenu &= "Proc TRI ;" & vbNewLine
                Contenu &= "  Table " & Get_Librairie_Dot_Nom_FromFile(sNomFicTemp) & " ;" & vbNewLine
                Contenu &= "  By " & Vnt & " ;" & vbNewLine
                If Not oC.mEtiquettes.Item(ID).IsTriAscendant Then
                    Contenu &= "  Descendant ;" & vbNewLine
                End If
                Contenu &= "Finproc ;"
                ' The script text is handed to the compiler; the order is read back only if the
                ' temporary table was written.
                EventRaiser.onCompile(Contenu, True, True)
                If IO.File.Exists(sNomFicTemp) Then
                    Dim dg As New MyTable
                    dg.Fichier = sNomFicTemp
                    Dim i As Integer = dg.VariablesAttributs.IndiceVariable("TRI")
                    Dim j As Integer
                    For j = 1 To dg.N
                        Dim Txt() As String = dg.RecupLigneTexte(j)
                        il.Add(Integer.Parse(Txt(i)))
                    Next
                    dg.CloseTable()
                    dg.EffaceFichier()
                    Return il
                End If
            End If
            ' Fallback order, and also the result when the temporary table is missing.
            Dim j2 As Integer
            For j2 = 0 To Me.Count - 1
                il.Add(j2)
            Next
            Return il
        End Function
        ''' <summary>
        ''' Builds the quadtree of label rectangles in the stored order. When overlap is not
        ''' allowed, a rectangle is kept only if no earlier one intersects it, so earlier polygons
        ''' in the order win.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            Dim ETI As Boolean = oC.mEtiquettes.Item(ID).IsChevauchement
            Dim tree As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            ' A small scratch bitmap gives the Graphics needed to measure label regions; both are
            ' disposed before returning.
            Dim Bmp As New Bitmap(100, 100)
            Dim g As Graphics = Graphics.FromImage(Bmp)
            Dim TriArray As List(Of Integer) = CType(LTE.Item(ID), List(Of Integer))
            Dim l As Boolean = Me.IsOpenPTS
            If Not l Then
                OpenPTS()
            End If
            Dim i As Integer
            For i = 0 To Me.Count - 1
                ' The order list must have at least Count entries, as both branches of
                ' GetTriArrayEtiquette give.
                Dim Darc As MyPolygone = Me.Item(TriArray(i))
                Dim oldState2 As Boolean = Darc.IsOpenPTS
                If Not oldState2 Then Darc.OpenPTS()
                Dim Reg As Region = Darc.GetRegionEtiquette(g, ID)
                If Not Reg.IsEmpty(g) Then
                    Dim RR As RectangleF = Reg.GetBounds(g)
                    ' Each rectangle's row is the file position minus one, which DrawEtiquettes
                    ' and the hit tests use as a list index.
                    Dim Rect As New MyRectangleF(New MyTriPoint(RR.X, RR.Y), New MyTriPoint(RR.Right, RR.Bottom), Darc.IndexPostionDansFichier - 1)
                    If Not ETI Then
                        Dim l2 As List(Of IQuadObject) = tree.Query(Rect)
                        If l2.Count = 0 Then
                            tree.Insert(Rect)
                        End If
                    Else
                        tree.Insert(Rect)
                    End If
                End If
                If Not oldState2 Then Darc.ClosePTS()
            Next
            If Not l Then
                ClosePTS()
            End If
            g.Dispose()
            Bmp.Dispose()
            Return tree
        End Function

        ''' <summary>
        ''' Hit test on the diagram legend, only within the zoom limits.
        ''' </summary>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            If IsDrawableZoom() Then
                Return mGraphs.mLegend.IsOnObject(x, y)
            End If
            Return False
        End Function
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            If IsDrawableZoom() Then
                Return mGraphs.mGraphLegend.IsOnGraph(x, y)
            End If
            Return False
        End Function
        ''' <summary>
        ''' Tests a 1 by 1 box around the point against every label quadtree, then asks the polygon
        ''' whether the point is on its label.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheMSH.IsOnEtiquette, IEtiquettable.IsOnEtiquette
            If IsDrawableZoom() Then
                'Rectangle de controle 1PX de large
                Dim DE As DictionaryEntry
                For Each DE In LQE
                    Dim s As String = CType(DE.Key, String)
                    Dim List As List(Of IQuadObject) = CType(LQE.Item(s), MyQuadTripointIndex(Of IQuadObject)).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To List.Count - 1
                        Dim po As MyPolygone = Me.Item(List(i).Row)
                        If po.IsOnEtiquette(s, PositionSouris) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            If IsDrawableZoom() Then
                'Rectangle de controle 1PX de large
                Dim DE As DictionaryEntry
                For Each DE In LQE
                    Dim s As String = CType(DE.Key, String)
                    Dim List As List(Of IQuadObject) = CType(LQE.Item(s), MyQuadTripointIndex(Of IQuadObject)).Query(New MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To List.Count - 1
                        Dim po As MyPolygone = Me.Item(List(i).Row)
                        If po.IsOnEtiquette(s, New Point(x, y)) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns the first label under the point, trying labels in the key order of LQE; Nothing
        ''' when none.
        ''' </summary>
        Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheMSH.GetEtiquette, IEtiquettable.GetEtiquette
            If IsDrawableZoom() Then
                Dim List As List(Of IQuadObject)
                'Rectangle de controle 1PX de large
                Dim DE As DictionaryEntry
                For Each DE In LQE
                    Dim s As String = CType(DE.Key, String)
                    List = CType(LQE.Item(s), MyQuadTripointIndex(Of IQuadObject)).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    Dim i As Integer
                    For i = 0 To List.Count - 1
                        Dim po As MyPolygone = Me.Item(List(i).Row)
                        If po.IsOnEtiquette(s, PositionSouris) Then
                            Return po.GetEtiquette(s, PositionSouris)
                        End If
                    Next
                Next
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' With no map attached the layer is always drawable; otherwise ZoomFactor times 100 must
        ''' lie strictly between the two limits. With factor 1.5 and the default limits, 150 is
        ''' inside and the layer draws.
        ''' </summary>
        Private Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then Return True
            If oC.ZoomFactor * 100 < ZoomLimiteSup And oC.ZoomFactor * 100 > ZoomLimiteInf Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' True as soon as the quadtree has any polygon whose bounds touch a 2 by 2 real-coordinate
        ''' box around the point; needs mTreeQuad to be built.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem
            If IsDrawableZoom() Then
                Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
                Dim l As List(Of IQuadObject) = mTreeQuad.Query(New MyRectangleF(Pt.X - 1, Pt.Y - 1, 2, 2))
                Dim i As Integer
                For i = 0 To l.Count - 1
                    Return True
                Next
            End If
            Return False
        End Function
        ''' <summary>
        ''' First polygon returned by the quadtree for that box, or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            If IsDrawableZoom() Then
                Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
                Dim l As List(Of IQuadObject) = mTreeQuad.Query(New MyRectangleF(Pt.X - 1, Pt.Y - 1, 2, 2))
                Dim i As Integer
                For i = 0 To l.Count - 1
                    Return l.Item(i)
                Next
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Row of the first quadtree hit, or -1.
        ''' </summary>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            If IsDrawableZoom() Then
                Dim Pt As MyTriPoint = oC.GetReelCoordonneesFromPTPBox(x, y)
                Dim l As List(Of IQuadObject) = mTreeQuad.Query(New MyRectangleF(Pt.X - 1, Pt.Y - 1, 2, 2))
                Dim i As Integer
                For i = 0 To l.Count - 1
                    Return l.Item(i).Row
                Next
            End If
            Return -1
        End Function
        ''' <summary>
        ''' Returns a clone of the whole layer when any polygon is under the point, otherwise
        ''' Nothing.
        ''' </summary>
        Public Function IsOnObjects(ByVal x As Integer, ByVal y As Integer) As MyPolygones
            If IsDrawableZoom() Then
                Dim Po As MyPolygone
                For Each Po In List
                    If Po.IsOnObject(x, y) Then
                        Return Clone()
                    End If
                Next
            End If
        End Function
        ''' <summary>
        ''' Reference identity, not ID, decides the match.
        ''' </summary>
        Public Function IndexOf(ByVal R As MyPolygone) As Integer
            Dim i As Integer
            For i = 0 To List.Count - 1
                If Item(i) Is R Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' True when some polygon has icons enabled with either a built-in icon or an existing icon
        ''' file; False otherwise.
        ''' </summary>
        Public Function HasIcones() As Boolean
            Dim Poly As MyPolygone
            For Each Poly In List
                If Poly.mBack.Back.mIcone.IsIcone AndAlso _
                    (Not Poly.mBack.Back.mIcone.Icone = MyBackIcone.TypeIcone.PasDIcone Or IO.File.Exists(Poly.mBack.Back.mIcone.Filename)) Then
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' Copies style, analysis, diagrams, reports and references to the files. The map link and
        ''' quadtree are not assigned, so the caller attaches the clone with SetParentCarte before
        ''' drawing it.
        ''' </summary>
        Public Function Clone() As Object Implements ICoucheMSH.Clone
            Dim mP As New MyPolygones
            mP.mNom = mNom
            mP.mLabelCouche = mLabelCouche
            mP.mIsCoucheVisible = mIsCoucheVisible
            mP.FichierSourceMSH = FichierSourceMSH
            mP.mBack = CType(mBack.Clone(), MyPathBackground)
            mP.Width = Width
            mP.Tension = Tension
            If TaSELRAZO IsNot Nothing Then
                mP.TaSELRAZO = New MyTable
                mP.TaSELRAZO.Fichier = TaSELRAZO.Fichier
                ' Refreshes this layer's own table path and library names first, which can show
                ' the library prompt of SetLibrairieEtNom.
                Me.PathTaSELRAZO = TaSELRAZO.Fichier
                Me.SetLibrairieEtNom()
            End If
            mP.PathTaSELRAZO = Me.PathTaSELRAZO
            mP.LibTaSELRAZO = Me.LibTaSELRAZO
            mP.NomFicTaSELRAZO = Me.NomFicTaSELRAZO
            mP.mIDIndex = mIDIndex
            If Not mProjection Is Nothing Then mP.mProjection = mProjection.Clone
            mP.Vars = CType(Vars.Clone(), MyVariables)
            mP.mGraphs = CType(mGraphs.Clone(), MyGraphs)
            mP.mInterval = CType(mInterval.Clone(), MyIntervals)
            mP.mValeurIndex = mValeurIndex
            mP.mSchemaCouleur = mSchemaCouleur
            mP.mSchemaPuce = mSchemaPuce
            mP.mTypeDeSchema = mTypeDeSchema
            mP.ValueType = ValueType
            mP.mRapportStat = CType(mRapportStat.Clone(), MyRapportStatistiques)
            mP.mZoomLimiteInf = Me.mZoomLimiteInf
            mP.mZoomLimiteSup = Me.mZoomLimiteSup
            Dim Pol As MyPolygone
            For Each Pol In List
                ' Polygons are added without the layer style so each keeps its own look.
                mP.AddMSH(Pol.Clone, False, False)
            Next
            Clone = mP
        End Function

        ''' <summary>
        ''' Releases polygons, closes the table and reader, disposes the variables, then empties the
        ''' list.
        ''' </summary>
        Public Sub Dispose() Implements ICoucheMSH.Dispose
            Dim Pol As MyPolygone
            For Each Pol In Me.List
                Pol.Dispose()
            Next
            If TaSELRAZO IsNot Nothing Then TaSELRAZO.CloseTable()
            If Not MSH Is Nothing Then MSH.Dispose()
            Vars.Dispose()
            Me.Clear()
            GC.Collect()
        End Sub
        ''' <summary>
        ''' Takes diagrams, colour scheme, intervals and background from another layer. When no
        ''' classes exist, border and interior are pushed onto every polygon; otherwise polygons
        ''' keep their class looks.
        ''' </summary>
        Public Sub SetStyle(ByVal Cl As MyPolygones)
            mGraphs.SetStyle(Cl.mGraphs)
            If Cl.mSchemaCouleur <> mSchemaCouleur Then
                mSchemaCouleur = Cl.mSchemaCouleur
                OuvreSchemaCouleur(Cl.mSchemaCouleur, False, False)
            End If
            mInterval.SetStyle(Cl.mInterval)
            mBack.GetProprietesFromBackground(Cl.mBack)
            If mInterval.Count = 0 Then
                ChangeProprietesItemsBordures()
                ChangeProprietesItemsInterieur()
            End If
        End Sub

#Region " METIER SERIALISATION "
        ' SERIALISATION
        '************************************************************
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
           ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The default constructor runs first so the border defaults exist before saved members
            ' are restored.
            MyClass.New()
            'Instancie un nouvel objet serializer et récupère les Membres sauveagardés
            Dim Obj As Object = CType(Me, Object)
            MySerialiseur.SetValues(Obj, info, GetType(MyPolygone), True, False)
        End Sub

        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
           ByVal context As System.Runtime.Serialization.StreamingContext) Implements ICoucheMSH.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyPolygone), True, False)
        End Sub
        ' End Metier serialisation
#End Region

#Region " METIER CALQUE CARTE "
        ''' <summary>
        ''' Eleven menu options, named by CalqueOptionName for indices 0 to 10 and handled by
        ''' CalqueSetOption.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 11
        End Function
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Générales"
                Case 1 : Return "Intérieur"
                Case 2 : Return "Bordures"
                Case 3 : Return "Etiquettes"
                Case 4 : Return "Diagrammes"
                Case 5 : Return "Discrétisation"
                Case 6 : Return "Légende"
                ' The save option gets a star while any polygon is marked drawn.
                Case 7
                    Dim Ch As String = "Enregistrer (.msh)"
                    If Me.IsDessine Then Ch &= " *"
                    Return Ch
                Case 8
                    Return "Trier"
                Case 9
                    Return "Modifier le dessin"
                Case 10
                    Return "Dessiner un nouveau polygone"
            End Select
        End Function

        ''' <summary>
        ''' Runs the chosen option; each dialog that returns OK is followed by the matching partial
        ''' redraw, then the final map bitmap and screen refresh.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If SetProprietes() Then
                        RedrawPolygones()
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 1
                    If mBack.SetInterieur Then
                        ChangeProprietesItemsInterieur()
                        RedrawPolygones()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 2
                    If mBack.Bord.SetBordure Then
                        ChangeProprietesItemsBordures()
                        RedrawPolygones()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 3
                    If oC.mEtiquettes.SetProprietes(oC) Then
                        RedrawEtiquettes()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 4
                    Dim DC As New DiagrammeVSUP(oC, Me)
                    If DC.ShowDialog = DialogResult.OK Then
                        CalculeSTATS()
                        RedrawDiagrammes()
                        RedrawLegendeDiagrammes()
                        oC.RedrawBMPFinal()
                        oC.mP.P.Invalidate()
                    End If
                    DC.Close()
                Case 5
                    If CType(Me, IDiscretisable).SetClasseQuartile() Then
                        RedrawPolygones()
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Case 6
                    If CType(Me, IDiscretisable).Intervals.SetLegende Then
                        RedrawLegende()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                ' Points are opened for the layer and its polygons before the save dialog.
                Case 7
                    OpenPTS()
                    OpenPTSItems()
                    SaveAs(NomCouche, oC, True, False)
                Case 8
                    TriMSH()
                Case 9
                    ModifyItem()
                Case 10
                    AddNewItem()
            End Select
        End Sub
        ''' <summary>
        ''' Preview images: option 1 fills the box with the interior, option 2 draws the border as a
        ''' horizontal line at mid-height; the others stay blank.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim bmp As New Bitmap(W, H)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Color.Transparent)
            Select Case Index
                Case 0

                Case 1
                    Dim rect As New Rectangle(0, 0, W, H)
                    Dim p As New Drawing2D.GraphicsPath
                    p.AddRectangle(rect)
                    mBack.Back.Draw(g, p)
                    p.Dispose()
                Case 2
                    Dim p As New Drawing2D.GraphicsPath
                    p.AddLine(0.0F, CSng(H / 2), CSng(W), CSng(H / 2))
                    mBack.Bord.Draw(g, p, False)
                    p.Dispose()
                Case 3
                Case 4
                Case 5
                Case 6

                Case 7

                Case 8

            End Select
            g.Dispose()
            Return bmp
        End Function
        ''' <summary>
        ''' A 36-pixel header plus 16 per option: 36 + 16 × 11 = 212.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Return 36 + 16 * Me.CalqueNbOption
        End Function
        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function
        ''' <summary>
        ''' Maps a coordinate to an option: x = 70 gives (70 - 36) / 16 = 2.125, truncated to 2, the
        ''' border option.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            Return Int((x - 36) / 16)
        End Function

#End Region
        ''' <summary>
        ''' Opens the drawing window for a new polygon in this layer.
        ''' </summary>
        Public Sub AddNewItem() Implements IDrawable.AddNewItem
            Dim PolyId As New DessinPolygonesIdentifiant(oC.mP.AppliForm, oC.mP, Me)
            PolyId.Show()
        End Sub
        ''' <summary>
        ''' Opens the drawing window on the polygon with this ID, if one exists.
        ''' </summary>
        Public Sub ModifyItem(ByVal ID As String) Implements IDrawable.ModifyItem
            If ItemExiste(ID) Then
                Dim PolyId As New DessinPolygonesIdentifiant(oC.mP.AppliForm, oC.mP, Me, Me.Item(ID))
                PolyId.Show()
            End If
        End Sub
        Public Sub ModifyItem() Implements IDrawable.ModifyItem
            If oC.mP.mSelectedIDs.Count = 0 Then
                MsgBox("Vous devez sélectionner un polygone pour modifier le dessin", MsgBoxStyle.Information, "Modification")
            Else
                If oC.mP.mSelectedIDs.Count = 1 Then
                    ' The single selected entry is used as a list position to find the polygon's
                    ' ID.
                    ModifyItem(Me.Item(oC.mP.mSelectedIDs(0)).ID)
                Else
                    MsgBox("Vous devez sélectionner un et un seul polygone pour modifier le dessin", MsgBoxStyle.Information, "Modification")
                End If
            End If
        End Sub
    End Class
End Namespace
