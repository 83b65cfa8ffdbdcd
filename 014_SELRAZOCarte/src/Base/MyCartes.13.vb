' Defines the map's layer-name constants and its shared fields, and builds the layer list with its
' change notifications. It also provides XML save and load entry points and tests whether a
' MyCarte's background or labels differ from what this map would give it. InitialiseCalques fills
' ListeBMP and wires its add/remove events to ChangeCalque, which refreshes the attached
' CartesControl. HasBackgroundChanged derives the expected fill from mValeurIndex, mValueType and
' mInterval, while HasEtiquetteChanged compares labels with mEtiquettes. SetXML and SetXMLStyle
' select every Carte node under a root path and hand each one to an iterator-based overload.
Imports System.IO
Imports SELRAZO.Carte.Base
Imports System.Xml
Imports System.Xml.XPath
Imports System.Runtime.Serialization
Imports System.Drawing
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Formats
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Data
Imports System.Data.OleDb
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Geo
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Graphiques
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Icones
Imports SELRAZO.Utilities
Imports SELRAZO.Graph
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Data.Formes.Database
Imports System.Linq
Imports SELRAZO.Carte.Formats.Externes
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Editeur
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Objets
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Isochrones
Imports SELRAZO.Carte.Couches.Carte3D
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Couches.Echelle
Imports SELRAZO.Carte.Base.Transformations
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Parseur
Imports System.Drawing.Drawing2D
Imports SELRAZO.Parseur.GeoProjections


Namespace Base
    <Serializable()> _
    Partial Public Class MyCartes
        Inherits CollectionBase
        Implements ICloneable, IDisposable, ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IDrawable, IRapportable, IRequetable, ITableauAble, ICarte

        ''' <summary>
        ''' Display names of the map's layers; Calque_ARRIEREPLAN is the key InitialiseCalques uses
        ''' when it adds the background layer to ListeBMP.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CARROYAGE As String = "CARROYAGE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ISOCHRONE As String = "ISOCHRONE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_3D As String = "REPRESENTATION 3D"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_IMAGE As String = "IMAGES DE FOND"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ECHELLE As String = "ECHELLE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ARRIEREPLAN As String = "CADRE ET ARRIERE-PLAN"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CONTOURS3D As String = "CONTOURS 3D"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_INTERIEUR As String = "INTERIEUR DES ZONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_SYMBOLE As String = "SYMBOLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_INTERIEUR_ICONES As String = "ICONES DES ZONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RESEAUX As String = "RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_TRACES_GPS As String = "TRACES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RESEAUX_ICONES As String = "ICONES DES RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RESEAUXETIQUETTES As String = "ETIQUETTES DES RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESRESEAUX As String = "LEGENDE DES RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESANALYSERESEAUX As String = "ANALYSE DES RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CONTOURS As String = "CONTOURS DES ZONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CONTOURS2 As String = "CONTOURS DE DEUXIEME NIVEAU"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_VILLES As String = "GROUPE DE POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_VILLESETIQUETTES As String = "ETIQUETTES DES POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_VILLES_ICONES As String = "ICONES DES POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESVILLES As String = "LEGENDE DES GROUPES DE POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESANALYSEVILLES As String = "ANALYSE DES POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESDIAGRAMMES As String = "LEGENDES DES DIAGRAMMES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_FLUX As String = "FLUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_FLUXETIQUETTES As String = "ETIQUETTES DES FLUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESFLUX As String = "LEGENDE DES FLUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESANALYSEFLUX As String = "ANALYSE DES FLUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ETIQUETTES As String = "ETIQUETTES DES ZONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDES As String = "LEGENDES DES CLASSES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESGROUPEES As String = "LEGENDES GROUPEES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_TITRE As String = "TITRE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_OBJETS As String = "OBJETS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_POLYGONES As String = "POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_POLYGONESETIQUETTES As String = "ETIQUETTES DES POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESPOLYGONES As String = "LEGENDE DES POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESANALYSEPOLYGONES As String = "ANALYSE DES POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_POLYGONES_ICONES As String = "ICONES DES POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RASTER As String = "RASTERS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ICONE As String = "ICONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RAPPORT_STAT As String = "RAPPORT STATISTIQUE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_MERIDIENS As String = "MERIDIENS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_PARALLELES As String = "PARALLELES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_GLOBE As String = "GLOBE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_POLYGONES_RAPPORT_STAT As String = "RAPPORT STAT DES POLYGONES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_RESEAUX_RAPPORT_STAT As String = "RAPPORT STAT DES RESEAUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_FLUX_RAPPORT_STAT As String = "RAPPORT STAT DES FLUX"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_VILLES_RAPPORT_STAT As String = "RAPPORT STAT DES POINTS"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_FLECHENORD As String = "FLECHE NORD"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_TABLEAU As String = "TABLEAU"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_GRAPHIQUE As String = "GRAPHIQUE"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_ENCART As String = "ENCART"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CERCLES As String = "CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CERCLESETIQUETTES As String = "ETIQUETTES DES CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESCERCLES As String = "LEGENDE DES CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESANALYSECERCLES As String = "ANALYSE DES CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CERCLES_ICONES As String = "ICONES DES CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_CERCLES_RAPPORT_STAT As String = "RAPPORT STAT DES CERCLES"
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_FICHES As String = "FICHES"

#Region "Attributes"



        ''' <summary>
        ''' Hosting control, kept out of serialization; ChangeCalque only notifies it when it is
        ''' set, so a map with no control still accepts layer changes silently.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public mP As CartesControl
        '=================================================================================
        '=================================================================================



        '=================================================================================
        Public mIsCoucheVisible As Boolean
        Public mLabelCouche As String
        ' Niveau de la carte(pour tous les index du niveau)



        Public IsTailleAuto2 As Boolean
        ''' <summary>
        ''' Chooses the numeric or categorical branch of HasBackgroundChanged; any other value
        ''' leaves the expected background at mBack.
        ''' </summary>
        Public mValueType As Fonctions.TypeValeur

        ''' <summary>
        ''' Undo history and current snapshot position stay runtime-only because both fields are
        ''' excluded from serialization.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Private m_UndoStack As UndoFiles
        <NonSerialized()> _
        <NonSerialisable()> _
        Private m_CurrentSnapshot As Int32
        'Bandeau IGN
        'parametres d'un schema
        Public mSchemaCouleur As String
        Public mSchemaPuce As String
        Public mSchemaBordure As String
        Public mTypeDeSchema As TypeDeSchemaEnum

        'Info d'expiration
        'Stat
        Public Stat As Variables.MyStat
        'Info de la carte au moment du decoupage
        'Bounds avec marge
        'Bounds avec marge
        'Coefficient d'agrandissement entre les bounds et la taille de l'image
        'Indique si la carte est reflechit
        '(-1 si reflechit verticalement)

        'Projection utilisée dans le cas des SHP (joue sur le repère
        Public mProjection As IProjection
        'fichier maitre
        Public PathTaSELRAZO As String
        Public LibTaSELRAZO As String
        Public NomFicTaSELRAZO As String

        <NonSerialized()> _
        <NonSerialisable()> _
        Private mDV As DatabaseDonneeView

        Public Vars As Variables.MyVariables

        'Index relatif ID
        Public mIDIndex As Integer

        <NonSerialized()> _
        <NonSerialisable()> _
        Public mIDIndexIndex As SELRAZO.Config.Index.MyIndex
        ' Index relatif valeur
        Public mValeurIndex As Integer

        'Couleur de background si plusieurs serie pour le remplissage de celle ci
        Public mBack As MyPathBackground
        'Etiquettes existantes


        'init dans SetContextArray (Cadre a dessiner)


        <NonSerialized()> _
        <NonSerialisable()> _
        Public mRectangleEncart As MyRectangleF

        ''' <summary>
        ''' The MSH data and its source file name are excluded from serialization, so they must be
        ''' rebuilt after the map is restored.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public MSH As MyMSH

        <NonSerialized()> _
        <NonSerialisable()> _
        Public mFichierSourceMSH As String

#End Region
#Region "Events"
        ' Notifie que le dessin a changé
        <NonSerialized()> _
        <NonSerialisable()> _
        Public mLockRedrawFinal As Boolean

#End Region
#Region "Constructor"

        ''' <summary>
        ''' Parameterless construction runs the Boolean constructor with True.
        ''' </summary>
        Public Sub New()
            Me.New(True)
        End Sub

#End Region
        ''' <summary>
        ''' With First set, subscribes the layer and pin handlers; otherwise empties the layer list.
        ''' In both cases the list ends with the background layer. Calling it twice with True
        ''' attaches the handlers again, so ChangeCalque would then run twice per layer event.
        ''' </summary>
        Public Sub InitialiseCalques(ByVal First As Boolean)
            If First Then
                ' Adding and removing a layer share one handler, because both need the same
                ' refresh of the control's layer view.
                AddHandler ListeBMP.AddCalque, AddressOf ChangeCalque
                AddHandler ListeBMP.RemoveCalque, AddressOf ChangeCalque
                ' Pinning a card through onFiche adds it to the map via AddFiche.
                AddHandler onFiche.Epingle, AddressOf AddFiche
            Else
                ' After clearing, only the background layer added below remains, so any other
                ' layers must be added again by the caller.
                ListeBMP.Clear()
            End If
            ' The background layer wraps mBackGround and is registered under Calque_ARRIEREPLAN.
            ListeBMP.Add(Calque_ARRIEREPLAN, New MyBMPCalque(False, mBackGround))
        End Sub


        ''' <summary>
        ''' Reinitialises the control's layer tree before raising its change notification, so
        ''' listeners see the updated tree; does nothing when no control is attached.
        ''' </summary>
        Private Sub ChangeCalque()
            If Not mP Is Nothing Then
                mP.TCalque.Initialisation()
                mP.onChangeCalque()
            End If
        End Sub
#Region "Sauvegarde/chargement XML"

        ''' <summary>
        ''' Writes the whole XML produced by GetXML(True, 0) to the path returned by RenvoiFichier;
        ''' FileMode.Create replaces any existing file.
        ''' </summary>
        Public Sub SaveXML(ByVal Path As String) Implements ICarte.SaveXML

            Path = RenvoiFichier(Path, "")
            Dim A As New FileStream(Path, FileMode.Create)
            Dim B As New StreamWriter(A)
            B.Write(GetXML(True, 0))
            ' Closing the StreamWriter flushes its buffered text and also closes the underlying
            ' FileStream, so the later A.Close has no further effect.
            B.Close()
            A.Close()
        End Sub
#End Region
        ''' <summary>
        ''' Works out which background Ob should have under this map's classification and reports
        ''' True when Ob's current background differs. When mValeurIndex is below zero, or no
        ''' interval or category matches, the expected background stays mBack. A Nothing result also
        ''' counts as changed.
        ''' </summary>
        Public Function HasBackgroundChanged(ByVal Ob As MyCarte) As Boolean
            Dim _Pat As MyPathBackground = mBack
            If mValeurIndex > -1 Then
                If mValueType = Fonctions.TypeValeur.Numerique Then
                    Dim IsSymboleBack As Boolean = False
                    ' The first legend's symbol flag alone decides how a missing numeric value is
                    ' filled.
                    If mInterval.Count > 0 Then IsSymboleBack = mInterval.mLegends(0).IsSymbole
                    If Not Ob.mIsMissing Then
                        Dim max As Double
                        Dim i As Int32
                        Dim Min As Double
                        For i = 0 To mInterval.Count - 1
                            Min = mInterval(i).Stat.VraiMin
                            max = mInterval(i).Stat.VraiMax
                            ' Intervals are closed at VraiMin and open at VraiMax. With [0,10) and
                            ' [10,20), a value of 10 takes the second legend. A value of 20
                            ' matches neither interval, so it keeps mBack.
                            If Ob.mValeur >= Min And Ob.mValeur < max Then
                                ' A legend drawn as a symbol leaves the zone fill at the map
                                ' background instead of the legend's own fill.
                                If Not mInterval.mLegends(i).IsSymbole Then
                                    _Pat = mInterval.mLegends(i).mLeg.mBack
                                    Exit For
                                Else
                                    _Pat = mBack
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' Missing values use mBack when the first legend is a symbol, and the
                        ' interval set's missing-value background otherwise.
                        If IsSymboleBack Then
                            _Pat = mBack
                        Else
                            _Pat = mInterval.BackManquant
                        End If
                    End If
                ElseIf mValueType = Fonctions.TypeValeur.Categorielle Then
                    Dim j As Integer
                    Dim IsSymboleCategorie As Boolean = False
                    ' Categorical matching has no early exit, so when several categories equal
                    ' Ob.Categorie the last one wins; empty and "," categories are never matched.
                    For j = 0 To mInterval.Count - 1
                        If Not mInterval(j).Categorie = "" And
                            Not mInterval(j).Categorie = "," Then
                            If mInterval(j).Categorie = Ob.Categorie Then
                                If Not mInterval.mLegends(j).IsSymbole Then
                                    _Pat = mInterval.mLegends(j).mLeg.mBack
                                Else
                                    ' The flag records only a matching symbol category, and it is
                                    ' read solely in the missing-value test below.
                                    IsSymboleCategorie = True
                                    _Pat = mBack
                                End If
                            End If
                        End If
                    Next
                    ' A missing value overrides any category match found in the loop.
                    If Ob.mIsMissing Then
                        If IsSymboleCategorie Then
                            _Pat = mBack
                        Else
                            _Pat = mInterval.BackManquant
                        End If
                    End If
                End If

            End If
            ' No expected pattern, for example when the missing-value background is unset, is
            ' reported as a change.
            If _Pat Is Nothing Then
                Return True
            Else
                ' Egale decides equality, so two distinct pattern objects with equal content count
                ' as unchanged.
                Return Not Ob.mBack.Egale(_Pat)
            End If
        End Function

        ''' <summary>
        ''' Looks up the stored label by name. A label is changed when Egale reports a difference or
        ''' when only its relative position moved, since Egale alone may not cover position. When no
        ''' label is stored under Nom, the answer is False.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            Dim _Eti As MyEtiquette
            _Eti = CType(mEtiquettes.Item(Nom), MyEtiquette)
            If Not _Eti Is Nothing Then
                If Not _Eti.Egale(Et) Then
                    Return True
                ElseIf Not _Eti.PositionRelative.Equals(Et.PositionRelative) Then
                    Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns True at the first of Ob's labels that differs from this map's label of the same
        ''' name. Labels that exist only in this map are not visited.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyCarte) As Boolean
            Dim E As DictionaryEntry
            For Each E In Ob.mEtiquettes
                If HasEtiquetteChanged(CType(E.Key, String), CType(E.Value, MyEtiquette)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Selects Root &amp; "/Carte" (for Root "/Projet", the path "/Projet/Carte") and applies
        ''' each match in document order to this same object, so a later Carte node can overwrite
        ''' values set by an earlier one.
        ''' </summary>
        Public Sub SetXML(ByVal xPathDoc As XPathDocument, ByVal Root As String)
            Dim A As XPathNodeIterator
            Dim B As XPathNavigator = xPathDoc.CreateNavigator()
            A = B.Select(Root & "/Carte")
            While A.MoveNext()
                SetXML(A)
            End While
        End Sub

        ''' <summary>
        ''' Same node selection as SetXML, but each match is passed to the iterator overload of
        ''' SetXMLStyle, which reads style data from it.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal xPathDoc As XPathDocument, ByVal Root As String)
            Dim A As XPathNodeIterator
            Dim B As XPathNavigator = xPathDoc.CreateNavigator()
            A = B.Select(Root & "/Carte")
            While A.MoveNext()
                SetXMLStyle(A)
            End While
        End Sub
    End Class
End Namespace
