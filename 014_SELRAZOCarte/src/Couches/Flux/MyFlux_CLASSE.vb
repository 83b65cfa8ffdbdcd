' Adds classification, spatial indexing, layer handling, bounds and attribute-table support to the
' MyFlux flow collection. Class boundaries are taken from the sorted value vector and handed to
' mInterval, then applied without a redraw; SetClasseQuartile drives this from a dialog and
' redraws afterwards. Most methods share the attribute table TaSELRAZO and the map host oC. Table
' edits are written to a temporary file that is copied over the table's file, and DataBind looks
' up the ID and value columns again by name after the table changes. The quadtree is filled one
' flow at a time, and visibility and removal act on the layer names that GetListeCalques builds.
Imports System.IO
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Data
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Utilities
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Base.Discretisation
Imports System.Drawing
Imports SELRAZO.Config.Fonctions
Imports System.Runtime.InteropServices

Namespace Couches.Flux
Partial Public Class MyFlux
    Inherits CollectionBase
#Region "IDiscrétisable Support"

    'Variables

    <NonSerialized()> <SELRAZO.Carte.Base.NonSerialisable()> _
    Public TaSELRAZO As SELRAZO.Data.MyTable
    ''' <summary>
    ''' Both fields are excluded from serialization, so they hold Nothing after deserialization
    ''' until they are set again. Most methods below use oC directly for redraws, progress and the
    ''' layer list, so it must be set before they run.
    ''' </summary>
    <NonSerialized()> <SELRAZO.Carte.Base.NonSerialisable()> _
    Public oC As SELRAZO.Carte.Base.MyCartes
#End Region
#Region "Général"

    'Création de classes statistiques (automatiques)
    Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements SELRAZO.Carte.Base.Divers.IDiscretisable.CreeClasseAutomatiques
        ' Splits the sorted values into n classes of equal share. With n = 4 the percentage bounds
        ' are 0, 0.25, 0.5, 0.75 and 1.01. The last bound lies above 1, so the top boundary sits
        ' past the full range.
        Dim Vec() As Double
        Dim bpct() As Double
        Dim BVal() As Double
        Dim i As Integer
        Vec = GetVecteurValeur()
        ' The values are sorted in ascending order before the minimum, percentiles and maximum are
        ' read from them.
        Array.Sort(Vec)
        ReDim BVal(n)
        ReDim bpct(n)
        BVal(0) = Stats.Min(Vec)
        bpct(0) = 0
        ' Each inner bound i is the fraction i/n. Only the first and last bounds are set outside
        ' this loop.
        For i = 1 To n - 1
            bpct(i) = i / n
            BVal(i) = Stats.Quartile(Vec, i / n)
        Next
        bpct(n) = 1.01
        BVal(n) = Stats.Max(Vec) + 1
        ' The percentage bounds go to mInterval with the PCT type, and the classes are then
        ' applied to the flows without redrawing the map.
        mInterval.SetIntervalle(Vec, bpct, MyIntervals.TypeIntervalle.PCT)

        AppliquerIntervallesSansRedraw()
    End Sub

    Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements SELRAZO.Carte.Base.Divers.IDiscretisable.CreeClasseQuartilesSansRedraw
        ' The caller's array is changed in place. Its first entry is forced to 0 and its last to
        ' 1.01, so {0.1, 0.5, 0.9} becomes {0, 0.5, 1.01}.
        If Bpct Is Nothing Then Exit Sub
        Dim V() As Double
        V = GetVecteurValeur()
        'On trie les valeurs
        If V.Length < 2 Then Exit Sub
        Array.Sort(V)

        Bpct(0) = 0
        Bpct(UBound(Bpct)) = 1.01

        mInterval.SetIntervalle(V, Bpct, MyIntervals.TypeIntervalle.PCT)
        AppliquerIntervallesSansRedraw()

    End Sub
    ''' <summary>
    ''' Works like the overload above, except that explicit value boundaries BVal are passed along
    ''' with the percentages. Bpct is still clamped to 0 and 1.01 in place.
    ''' </summary>
    Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements SELRAZO.Carte.Base.Divers.IDiscretisable.CreeClasseQuartilesSansRedraw
        If Bpct Is Nothing Then Exit Sub
        Dim V() As Double
        V = GetVecteurValeur()
        'On trie les valeurs
        If V.Length < 2 Then Exit Sub
        Array.Sort(V)

        Bpct(0) = 0
        Bpct(UBound(Bpct)) = 1.01

        mInterval.SetIntervalle(V, Bpct, BVal, MyIntervals.TypeIntervalle.PCT)

        AppliquerIntervallesSansRedraw()

    End Sub

    ''' <summary>
    ''' Builds the classes from a predefined profile such as Q6 instead of explicit bounds. Fewer
    ''' than two values leaves the intervals unchanged.
    ''' </summary>
    Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As MyIntervals.ProfilIntervalle) Implements SELRAZO.Carte.Base.Divers.IDiscretisable.CreeClasseQuartilesSansRedraw
        Dim V() As Double

        V = GetVecteurValeur


        'On trie les valeurs
        If V.Length < 2 Then Exit Sub
        Array.Sort(V)

        mInterval.SetIntervalle(V, Profil)
        AppliquerIntervallesSansRedraw()
    End Sub

    ''' <summary>
    ''' Returns False on every path that does not end with the dialog accepted and the map redrawn.
    ''' This covers all-missing values, no variable at ValeurIndex, a categorical variable and a
    ''' cancelled dialog. The all-missing case falls through to the end of the function, which
    ''' yields the Boolean default False.
    ''' </summary>
    Public Function SetClasseQuartile() As Boolean Implements SELRAZO.Carte.Base.Divers.IDiscretisable.SetClasseQuartile
        Dim ProfilI As SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle

        With Me
            ' This string holds the all-missing-values warning, and the next one holds the
            ' categorical warning. They are shown in that order by the checks below.
            Dim VariableIsCategorial As String = "Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbNewLine & _
            "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux du groupe de flux."

            Dim VariableAmbigues As String = "Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbNewLine & _
                "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbNewLine & _
                "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbNewLine & _
                "puis resélectionner votre variable catégoriel comme variable d'analyse."

            Dim VariableNonAmbiguNonAnalysable As String = ""


            If .IsAllMissingValues Then
                MsgBox(VariableIsCategorial, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Avertissement")
            Else


                Dim V1 As Formes.Discretisation.NbClasses
                Dim vari As SELRAZO.Carte.Base.Variables.MyVariable = .Variables(.ValeurIndex)
                If vari Is Nothing Then
                    Exit Function
                End If
                ' A variable of type C cannot be split into numeric classes, so the dialog is
                ' never opened for it.
                If vari.mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
                    MsgBox(VariableAmbigues, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "Avertissement")
                    Exit Function
                End If
                ' The dialog receives the current intervals, the value vector and both scheme
                ' names, so it opens on the current classification.
                V1 = New Formes.Discretisation.NbClasses(oC.mP, .Intervals, .GetVecteurValeur, .ShemaDeCouleurs, .ShemaDePuces, .TypeDeSchema)

                If V1.ShowDialog = Windows.Forms.DialogResult.OK Then

                    V1.Visible = False


                    ProfilI = V1.mInter.Profil

                    ' A custom profile uses the dialog's percentage bounds. When the dialog's
                    ' value option is checked, its value bounds are used as well. Profiles Q4 to
                    ' Q7 are rebuilt from the profile itself. Any other profile leaves the classes
                    ' untouched, but the scheme below is still applied.
                    If ProfilI = SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle.Personalisé Then
                        If V1.IsValeur.Checked Then
                            .CreeClasseQuartilesSansRedraw(V1.mInter.GetBornesPCT, V1.mInter.GetBornesValeurs)

                        Else
                            .CreeClasseQuartilesSansRedraw(V1.mInter.GetBornesPCT)
                        End If
                    ElseIf ProfilI = SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle.Q7 Or ProfilI = SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle.Q6 Or ProfilI = SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle.Q5 Or ProfilI = SELRAZO.Carte.Base.Discretisation.MyIntervals.ProfilIntervalle.Q4 Then
                        .CreeClasseQuartilesSansRedraw(ProfilI)
                    End If

                    Select Case V1.mTypeSchema
                        Case SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Couleurs
                            ' A scheme is applied only if a scheme with the typed name exists, so
                            ' an unknown name keeps the current colours or symbols.
                            If MySchemaCouleurs.NomExist(V1.SchCoul.Text) Then
                                .ShemaDeCouleurs = V1.SchCoul.Text
                                .OuvreSchemaCouleur(V1.SchCoul.Text, False, V1.IsInvCol.Checked)
                            End If

                        Case SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Puces
                            If MySchemaPuces.NomExist(V1.SchCoul.Text) Then
                                .ShemaDePuces = V1.SchCoul.Text
                                .OuvreSchemaPuce(V1.SchCoul.Text, False, V1.IsInvCol.Checked)
                            End If
                    End Select
                    ' The progress bar is initialised with 2 before the layer redraw and the
                    ' composite redraw, and closed after them.
                    oC.onInitialiseProgressBar(2)
                    oC.onDemarreProgress()

                    Redraw()
                    oC.RedrawBMPFinal()
                    oC.onFinProgress()
                    oC.Invalidate()

                    V1.Close()
                    Return True

                Else
                    V1.Close()
                    Return False

                End If

            End If
        End With
    End Function
#End Region

    'fonction de rebuild de l'index spatial
#Region "Index Spatial"
    Public Sub ReBuildSpatialIndex() Implements SELRAZO.Carte.Base.Divers.IAttributable.ReBuildSpatialIndex
        ' Rebuilds the whole quadtree from scratch. Each flow's points are opened only for its
        ' insertion and closed right after it.
        Dim CurrentFlux As MyFlu
        Dim i As Integer
        mTreeQuad = New SELRAZO.Parseur.GeoProjections.MyQuadTripointIndex(Of SELRAZO.Parseur.GeoProjections.IQuadObject)(New SELRAZO.Parseur.GeoProjections.MyTriPoint(100, 100), 0, True)

        Me.OpenPTS()
        For i = 0 To Me.Count - 1
            CurrentFlux = Item(i)
            CurrentFlux.OpenPTS()
            mTreeQuad.Insert(CurrentFlux)
            CurrentFlux.ClosePTS()
        Next
        Me.OpenPTS()
    End Sub

    ''' <summary>
    ''' When an index already exists, only the flows that the old index returns for
    ''' VisibleReelBounds are put into the new tree. Flows outside that rectangle are then missing
    ''' from mTreeQuad until the parameterless overload rebuilds it completely.
    ''' </summary>
    Public Sub ReBuildSpatialIndex(ByVal Cs As SELRAZO.Carte.Base.Divers.ICarte, ByVal VisibleReelBounds As MyRectangleF) Implements SELRAZO.Carte.Base.Divers.IAttributable.ReBuildSpatialIndex
        Me.SetParentCarte(Cs)
        If Me.mTreeQuad Is Nothing Then
            Me.ReBuildSpatialIndex()
        Else
            Dim VisibleFlux As List(Of IQuadObject)
            Dim CurrentFlux As MyFlu
            Dim i As Integer
            Dim Tree As New SELRAZO.Parseur.GeoProjections.MyQuadTripointIndex(Of SELRAZO.Parseur.GeoProjections.IQuadObject)(New SELRAZO.Parseur.GeoProjections.MyTriPoint(100, 100), 0, True)
            VisibleFlux = Me.mTreeQuad.Query(VisibleReelBounds)
            Me.OpenPTS()
            For i = 0 To VisibleFlux.Count - 1
                CurrentFlux = VisibleFlux.Item(i)
                CurrentFlux.OpenPTS()
                Tree.Insert(CurrentFlux)
                CurrentFlux.ClosePTS()
            Next
            Me.mTreeQuad = Tree
        End If
    End Sub

    Public Property TreeQuadIndex() As SELRAZO.Parseur.GeoProjections.MyQuadTripointIndex(Of SELRAZO.Parseur.GeoProjections.IQuadObject)
        Get
            Return mTreeQuad
        End Get
        Set(ByVal value As SELRAZO.Parseur.GeoProjections.MyQuadTripointIndex(Of SELRAZO.Parseur.GeoProjections.IQuadObject))
            mTreeQuad = value
        End Set
    End Property
#End Region

    Public Sub OrienteClockWise() Implements SELRAZO.Carte.Base.Divers.IAttributable.OrienteClockWise
    End Sub

    ''' <summary>
    ''' Strips the last four characters, which assumes a dot and a three-letter extension:
    ''' "zone.shp" gives "zone.selrazo" and "zone.msh". A path shorter than four characters throws.
    ''' Nothing changes when no table is attached.
    ''' </summary>
    Public Sub RenameCouche(ByVal NewPath As String) Implements SELRAZO.Carte.Base.Divers.IAttributable.RenameCouche

        Dim FileSELRAZO, FileMSH As String
        FileSELRAZO = String.Concat(NewPath.Substring(0, NewPath.Length - 4), ".selrazo")
        FileMSH = String.Concat(NewPath.Substring(0, NewPath.Length - 4), ".msh")
        If Not TableSELRAZO Is Nothing Then
            TableSELRAZO.Fichier = FileSELRAZO
            Me.FichierSourceMSH = FileMSH
            Me.ClosePTS()
            Me.OpenPTS()
        End If
    End Sub
    'Fonction liées au calques
#Region "Fonctions liées aux calques"
    ''' <summary>
    ''' Returns six fixed layer names built from the upper-cased layer name, followed by the IDs of
    ''' this layer's labels. For a layer named "Europe" the first entry is "FLUX EUROPE" and the
    ''' last fixed one is "LEGENDES DU FLUX EUROPE".
    ''' </summary>
    Public Function GetListeCalques() As MyStringArray Implements SELRAZO.Carte.Base.Divers.IAttributable.GetListeCalques
        Dim S As String
        Dim LstCal As New MyStringArray
        Dim Arr As DictionaryEntry

        S = Me.NomCouche.ToUpper
        LstCal.Add(String.Concat("FLUX".ToUpper, " ", S))
        LstCal.Add(String.Concat("ANALYSE DES FLUX ", S))
        LstCal.Add(String.Concat("ETIQUETTES DES FLUX ", S))
        LstCal.Add(String.Concat("RAPPORT STAT DES FLUX ", S))
        LstCal.Add(String.Concat("DIAGRAMMES DU FLUX ", S))
        LstCal.Add(String.Concat("LEGENDES DU FLUX ", S))
        For Each Arr In oC.mEtiquettes
            Dim Etq As MyEtiquette = Arr.Value

            ' A flow label whose parent has the same layer name is pointed back at this instance.
            ' Labels linked by name thus end up attached to this object and listed below. This
            ' changes the labels' ParentObjet as a side effect.
            If TypeOf Etq Is MyFluxEtiquette Then
                If Etq.ParentObjet.NomCouche = Me.NomCouche Then
                    Etq.ParentObjet = Me

                End If
            End If


            If Etq.ParentObjet Is Me Then
                LstCal.Add(Etq.ID)
            End If
        Next

        Return LstCal
    End Function

    ''' <summary>
    ''' Every listed layer present in oC.ListeBMP is removed. Names that are not present are
    ''' skipped.
    ''' </summary>
    Public Sub RemoveCalques() Implements SELRAZO.Carte.Base.Divers.IAttributable.RemoveCalques

        Dim S As String
        Dim Fils As MyStringArray
        Dim i As Integer

        S = Me.NomCouche.ToUpper
        Fils = Me.GetListeCalques()
        For i = 0 To Fils.Count - 1
            If oC.ListeBMP.Contains(Fils(i)) Then
                oC.ListeBMP.Remove(Fils(i))
            End If
        Next


    End Sub

    ''' <summary>
    ''' Scales the border width of the collection and of each flow by R, so R = 2 turns a width of
    ''' 1.5 into 3. The shared utility then rescales everything else.
    ''' </summary>
    Public Sub ChangeRapportObjects(ByVal R As Double) Implements SELRAZO.Carte.Base.Divers.IAttributable.ChangeRapportObjects
        Dim Unite As MyFlu
        mBack.Bord.DWidth1 *= R
        For Each Unite In Me
            Unite.mBack.Bord.DWidth1 *= R
        Next
        SELRAZO.Carte.Utilities.MyIAttributableUtilities.ChangeRapportObjects(Me, R)
    End Sub
    Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double) Implements SELRAZO.Carte.Base.Divers.IAttributable.ChangeRapportObjectsNonMovable
        SELRAZO.Carte.Utilities.MyIAttributableUtilities.ChangeRapportObjectsNonMovable(Me, R)
    End Sub
    ''' <summary>
    ''' The setter calls SetVisible on every assignment. A full redraw happens only when the value
    ''' actually changes and the Redraw index argument is True. Assigning the same value only
    ''' re-applies visibility to the layers.
    ''' </summary>
    Public Property IsCoucheVisible(ByVal Redraw As Boolean) As Boolean Implements SELRAZO.Carte.Base.Divers.IAttributable.IsCoucheVisible
        Get
            Return mIsCoucheVisible

        End Get
        Set(ByVal Value As Boolean)
            Dim Visible As Boolean
            Visible = False
            If Me.mIsCoucheVisible <> Value Then
                Me.mIsCoucheVisible = Value

                If Redraw Then
                    Visible = True
                End If

            End If

            Me.SetVisible(Visible)

        End Set
    End Property
    ''' <summary>
    ''' Copies mIsCoucheVisible to each listed layer found in ListeBMP. Each such layer ends with
    ''' RedrawChanged set to True, whatever its state before. The composite is redrawn and the
    ''' control invalidated only when Redraw is True.
    ''' </summary>
    Public Sub SetVisible(ByVal Redraw As Boolean) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetVisible


        Dim S As String
        Dim Fils As MyStringArray
        Dim i As Integer

        S = Me.NomCouche.ToUpper
        Fils = Me.GetListeCalques()
        For i = 0 To Fils.Count - 1
            If oC.ListeBMP.Contains(Fils(i)) Then

                oC.ListeBMP(Fils(i)).RedrawChanged = False

                oC.ListeBMP(Fils(i)).Visible = Me.mIsCoucheVisible
                oC.ListeBMP(Fils(i)).RedrawChanged = True

            End If
        Next


        If Redraw Then
            oC.RedrawBMPFinal()
            oC.Invalidate()
        End If

    End Sub
#End Region

    'Calcule la boite englobante du projet
    Public Function GetCarteBounds() As MyRectangleF Implements SELRAZO.Carte.Base.Divers.IAttributable.GetCarteBounds
        ' Merges the map-space boxes of all flows, skipping any box with zero width or zero
        ' height. The first kept box seeds the result and later ones are unioned into it. Nothing
        ' is returned when oC is Nothing, the collection is empty or every box is degenerate.
        Dim CurrentFlux As MyFlu
        Dim Retour As MyRectangleF
        Dim Bounds As MyRectangleF
        If Not oC Is Nothing Then

            'On quadrille l'espace par l'intermédiaire de la boite englobante de chaque groupe
            For Each CurrentFlux In Me.List

                Bounds = CurrentFlux.GetCarteBounds()
                If Bounds.Width = 0 Or Bounds.Height = 0 Then Continue For
                If Retour Is Nothing Then
                    Retour = Bounds
                Else
                    Retour.Union(Bounds)
                End If
            Next
        End If
        Return Retour
    End Function
    Public Function GetReelBounds() As MyRectangleF Implements SELRAZO.Carte.Base.Divers.IAttributable.GetReelBounds
        ' Same merge as GetCarteBounds, but over each flow's real-world bounds. It has the same
        ' skipping rule for boxes with zero width or height and the same Nothing result.
        Dim CurrentFlux As MyFlu
        Dim Retour As MyRectangleF
        Dim Bounds As MyRectangleF
        If Not oC Is Nothing Then

            'On quadrille l'espace par l'intermédiaire de la boite englobante de chaque groupe
            For Each CurrentFlux In Me.List

                Bounds = CurrentFlux.GetReelBounds()
                If Bounds.Width = 0 Or Bounds.Height = 0 Then Continue For
                If Retour Is Nothing Then
                    Retour = Bounds
                Else
                    Retour.Union(Bounds)
                End If

            Next
        End If
        Return Retour
    End Function
#Region "Chargement des propriétés du projet"

    ''' <summary>
    ''' The zoom limits are copied from the dialog only when it closes with OK, and the return value
    ''' tells whether that happened.
    ''' </summary>
    Public Function SetZoomProprietes() As Boolean Implements SELRAZO.Carte.Base.Divers.IAttributable.SetZoomProprietes
        Dim V As New Formes.Proprietes.ZoomProprietes(Me)
        If V.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.ZoomLimiteSup = V.ZoomSup.Value
            Me.ZoomLimiteInf = V.ZoomInf.Value

            Return True
        Else
            Return False

        End If
    End Function

#End Region
#Region "Projets"

    Public Property ZoomLimiteSup As Double
        Get
            Return mZoomLimiteSup
        End Get
        Set(ByVal Value As Double)
            mZoomLimiteSup = Value
        End Set
    End Property
    Public Property ZoomLimiteInf As Double
        Get
            Return mZoomLimiteInf
        End Get
        Set(ByVal Value As Double)
            mZoomLimiteInf = Value
        End Set
    End Property


#End Region
#Region "IAttributaleSupport"

    Public Property IDIndex As Integer
        Get
            Return Me.mIDIndex
        End Get
        Set(ByVal Value As Integer)
            Me.mIDIndex = Value
        End Set
    End Property
    Public Property TableSELRAZO As MyTable
        Get
            Return Me.TaSELRAZO
        End Get
        Set(ByVal Value As MyTable)
            Me.TaSELRAZO = Value
        End Set
    End Property

#End Region
#Region "IDiscrétisable Support"

    'Graphique
    Public Property Graphs As MyGraphs
        Get
            Return Nothing
        End Get
        Set(ByVal o As MyGraphs)

        End Set
    End Property
    'Intervals
    Public Property ValueType As Fonctions.TypeValeur
        Get
            Return mValueType
        End Get
        Set(ByVal Value As Fonctions.TypeValeur)
            mValueType = Value
        End Set
    End Property

#End Region

#Region "IRequetable"

    ''' <summary>
    ''' Evaluates the expression Phrase against each table row and collects the 1-based numbers of
    ''' the rows for which the parser result equals 1. With no table it returns an empty list. The
    ''' table is closed afterwards.
    ''' </summary>
    Public Overloads Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements SELRAZO.Carte.Base.Divers.IAttributable.GetArrayIndexFromSelection
        Dim j As Integer
        Dim Retour As ArrayList
        Dim Parseur As ClasseParseur
        If TableSELRAZO Is Nothing Then Return New ArrayList
        Dim Var As SELRAZO.Parseur.MyVariables = TableSELRAZO.VariablesAttributs

        Dim Valeurs() As String

        Parseur = New ClasseParseur()

        ' The parser receives the table's variable definitions and encoding once. Each row's text
        ' values are then passed in before each evaluation.
        Parseur.PasseVariables(Var, TableSELRAZO.EncodeIN)
        Parseur.Phrase = Phrase
        Retour = New ArrayList

        For j = 1 To TableSELRAZO.N
            Valeurs = TableSELRAZO.RecupLigneTexte(j)
            Parseur.PasseValues(Valeurs)
            Parseur.Calcule()
            If Parseur.Resultat = 1 Then
                Retour.Add(j)
            End If
        Next
        TableSELRAZO.CloseTable()
        Return Retour

    End Function
#End Region

#Region "IAttrubute"
    Public Sub ClearVariables() Implements SELRAZO.Carte.Base.Divers.IAttributable.ClearVariables
        Vars.Clear()
    End Sub
    ''' <summary>
    ''' Attaches the layer to the current state of its table. The ID and value columns are looked up
    ''' again by name, the variable list is rebuilt from the table while the old per-variable
    ''' settings are kept, and the classification is applied again. Without a table it does nothing.
    ''' </summary>
    Public Sub DataBind(ByVal Redessine As Boolean) Implements SELRAZO.Carte.Base.Divers.IAttributable.DataBind
        Dim i As Integer
        Dim V As SELRAZO.Carte.Base.Variables.MyVariables
        Dim IdName, ValuName As String
        Dim ValuType As TypeValeur
        Dim ValeurI As Integer

        If TaSELRAZO Is Nothing Then Return


        TaSELRAZO.CloseTable()
        ' Assigning Fichier its own value runs the property setter again with the same path after
        ' the table was closed.
        TaSELRAZO.Fichier = TaSELRAZO.Fichier

        ' The old indexes are saved first, because mIDIndex and mValeurIndex are replaced below by
        ' the positions of the same names in the table's variables.
        i = mIDIndex

        ValeurI = mValeurIndex

        ValuType = ValueType
        IdName = ""
        ValuName = ""
        If i >= 0 And Vars.Count > i Then

            IdName = Vars(i).Nom
            ' The notifications to oC.mP are best-effort. Any exception they raise is ignored, so
            ' the index lookup below still runs.
            Try
                oC.mP.onChangeID(IdName)
            Catch ex As Exception

            End Try

            mIDIndex = TaSELRAZO.mVariables.IndiceVariable(IdName)
        End If

        If ValeurI >= 0 And Vars.Count > ValeurI Then

            ValuName = Vars(ValeurI).Nom
            Try
                oC.mP.onChangeValeur(ValuName)
            Catch ex As Exception

            End Try

            mValeurIndex = TaSELRAZO.mVariables.IndiceVariable(ValuName)
        End If


        ' The old list is cloned before being replaced, so its properties can be copied onto the
        ' variables freshly imported from the table. The clone is disposed right after.
        V = Vars.Clone
        Vars.Clear()
        Vars = New SELRAZO.Carte.Base.Variables.MyVariables
        Vars.AddImport(TaSELRAZO.VariablesAttributs())
        Vars.SetProprietes(V)
        V.Dispose()

        SetIDIndex(mIDIndex)


        ' A valid value index is applied as numeric or categorical according to ValueType. The
        ' value -1 goes through SetValeurIndex.
        If mValeurIndex > -1 Then
            If ValuType = Fonctions.TypeValeur.Numerique Then

                SetValeurIndex(mValeurIndex)
            Else
                SetCategorieIndex(mValeurIndex)
            End If
        Else
            SetValeurIndex(mValeurIndex)

        End If

        ' Intervals are applied again only if some exist. Numeric and categorical value types use
        ' different apply paths.
        If mInterval.Count > 0 Then
            If Me.ValueType = Fonctions.TypeValeur.Numerique Then
                AppliquerIntervallesSansRedraw()
            ElseIf Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                AppliquerCategoriesSansRedraw()
            End If
        End If

        TaSELRAZO.CloseTable()

        If Redessine Then
            Redraw()
            oC.RedrawBMPFinal()
        End If
        ' The control is invalidated every time, but the layer and composite redraws happen only
        ' when Redessine is True.
        oC.Invalidate()
    End Sub

    Public Sub InitVariables(ByVal Vars As SELRAZO.Parseur.MyVariables) Implements SELRAZO.Carte.Base.Divers.IAttributable.InitVariables
        Me.Vars.AddImport(Vars)


    End Sub
    ''' <summary>
    ''' Adds a column by rewriting the whole table. Every row is copied into a temporary file with
    ''' the new variable, and that file then replaces the table's file. Without a table nothing
    ''' happens.
    ''' </summary>
    Public Sub AddVariable(ByVal Var As SELRAZO.Parseur.MyVariable) Implements SELRAZO.Carte.Base.Divers.IAttributable.AddVariable
        If TableSELRAZO Is Nothing Then Exit Sub
        Dim V As SELRAZO.Parseur.MyVariables
        Dim T1 As MyTable
        Dim Ts() As String
        Dim i As Integer

        V = TableSELRAZO.VariablesAttributs
        ' V is the table's variable list with Var appended. It also serves as the row buffer
        ' passed to RempliTab.
        V.Add(Var)
        T1 = New MyTable

        T1.NouveauFichier = GetFreeFile("TEMP", "_TempModif", "selrazo")
        T1.InitTab(V)

        T1.mVariables = V.Clone


        For i = 1 To TableSELRAZO.N

            Ts = TableSELRAZO.RecupLigneTexte(i)

            ' Each row is widened to the new column count while its values are kept. With five
            ' columns and one added, Ts grows to indices 0 to 5, and the new last entry is
            ' Nothing.
            ReDim Preserve Ts(V.Count - 1)



            V.SetValues(Ts)


            T1.RempliTab(V, True)


        Next i

        T1.RempliFin()
        T1.CloseTable()
        TableSELRAZO.CloseTable()


        ' The table is closed before its file is overwritten by the temporary file, which is then
        ' deleted.
        IO.File.Copy(T1.Fichier, TableSELRAZO.Fichier, True)
        IO.File.Delete(T1.Fichier)

        TableSELRAZO.CloseTable()
        TableSELRAZO.Fichier = TableSELRAZO.Fichier


        ' The layer's variables are disposed and filled again from the rewritten table, so they
        ' include the new column.
        Variables.Dispose()
        Variables.AddImport(TableSELRAZO.VariablesAttributs())
    End Sub
    ''' <summary>
    ''' Renames the variable only in this layer's variable list. An unknown old name, or no table at
    ''' all, changes nothing.
    ''' </summary>
    Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements SELRAZO.Carte.Base.Divers.IAttributable.ChangeNomVariable
        Dim i As Integer

        If Not TaSELRAZO Is Nothing Then
            TaSELRAZO.Fichier = TaSELRAZO.Fichier

            If Vars.VariableExiste(OldVar) Then
                i = Vars.IndiceVariable(OldVar)
                Vars(i).Nom = NewVar

            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies format, type, label and length from the table's definition into the layer's variable
    ''' of the same name. The map is redrawn only when both variables were found.
    ''' </summary>
    Public Sub ModifieVariable(ByVal NomVar As String) Implements SELRAZO.Carte.Base.Divers.IAttributable.ModifieVariable
        If Not TaSELRAZO Is Nothing Then
            TaSELRAZO.Fichier = TaSELRAZO.Fichier
            If Vars.VariableExiste(NomVar) Then
                Dim VarIn As SELRAZO.Parseur.MyVariable
                Dim VarOut As SELRAZO.Carte.Base.Variables.MyVariable
                VarOut = Vars.Variable(NomVar)
                Dim V1 As SELRAZO.Parseur.MyVariables = Me.TableSELRAZO.VariablesAttributs
                VarIn = V1.Variable(NomVar)

                If Not VarIn Is Nothing And Not VarOut Is Nothing Then
                    VarOut.mFormat = VarIn.mFormat
                    VarOut.mType = VarIn.mType
                    VarOut.Label = VarIn.Label
                    VarOut.Longueur = VarIn.Longueur

                    Redraw()
                    oC.RedrawBMPFinal()
                    oC.Invalidate()
                End If
            End If

        End If

    End Sub
    ''' <summary>
    ''' The index is always stored. It is passed down to every flow only when it is 0 or more, so a
    ''' negative index leaves the flows' own indexes unchanged.
    ''' </summary>
    Public Sub SetIDIndex(ByVal Index As Integer) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetIDIndex, ICoucheMSH.SetIDIndex
        mIDIndex = Index
        If Index >= 0 Then
            Dim CF As MyFlu
            For Each CF In Me
                CF.SetIDIndex(Index)

            Next
        End If
    End Sub
    Public Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetResultatRechercheMultiple

        Dim i As Integer
        Dim CF As MyFlu
        ' The selection is cleared first. It then receives the rows of A that match a flow, 0-based.
        ' Rows with no flow are skipped.
        oC.mP.mSelectedIDs.Clear()

        For i = 0 To A.Count - 1
            CF = Me.ItemByPositionDansFichier(A.Item(i))
            If Not CF Is Nothing Then
                oC.mP.mSelectedIDs.Add(A.Item(i) - 1)
            End If
        Next

        oC.Invalidate()
        ' The selection viewer opens only if at least one row matched a flow.
        If oC.mP.HasSelection Then
            oC.mP.VisualiserDonneesSelection()
        End If


    End Sub


#End Region
#Region "IAttributableMSHSupport"

    Public Sub SetIDVar(ByVal NomVar As String) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetIDVar
        Dim i As Integer
        ' Requires at least one flow and an attached table. A variable name that does not exist is
        ' ignored.
        If Me.Count > 0 And Not Me.TaSELRAZO Is Nothing Then
            If Vars.VariableExiste(NomVar) Then
                i = Vars.IndiceVariable(NomVar)
                Me.SetIDIndex(i)

            End If
        End If
    End Sub

    Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetDiagrammesVar
        Dim V As SELRAZO.Carte.Base.Variables.MyVariable
        If Me.Count > 0 And Not Me.TaSELRAZO Is Nothing Then
            If Vars.VariableExiste(NomVar) Then

                V = Vars.Variable(NomVar)
                If SELRAZO.Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    ' When Forced is True the variable is always marked as supplementary.
                    ' Otherwise its flag is toggled, so two calls in a row restore it. Statistics
                    ' are recomputed in both cases.
                    If Forced Then
                        V.IsVariableSupplementaire = True
                    Else
                        V.IsVariableSupplementaire = Not V.IsVariableSupplementaire
                    End If
                    Me.CalculeSTATS()
                    If Redessine Then
                        Redraw()
                        oC.RedrawBMPFinal()
                        oC.Invalidate()
                    End If
                Else
                    MsgBox("La variable " & NomVar & " est de type caractère. Elle ne peut pas être représentée par des diagrammes", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Diagrammes")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' The value index is set before the existence check, using whatever IndiceVariable returns for
    ''' the name.
    ''' </summary>
    Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetValeurVar
        Dim IVar As Integer
        IVar = Vars.IndiceVariable(NomVar)
        Me.SetValeurIndex(IVar)
        If Not Vars.VariableExiste(NomVar) Then Exit Sub
        If SELRAZO.Parseur.MyVariable.IsTypeNumeric(Vars.Variable(NomVar).mType) Then
            ValueType = Fonctions.TypeValeur.Numerique
            mInterval.mLegends.Var = Vars(IVar).Clone
            mInterval.mLegends.LabelValeur = mInterval.mLegends.Var.Label
            ' Existing classes keep their bounds and receive the new value vector. A layer with no
            ' classes yet gets the Q6 quantile profile.
            If mInterval.Count > 0 Then
                mInterval.ChangeTableau(GetVecteurValeur())
            Else
                CreeClasseQuartilesSansRedraw(MyIntervals.ProfilIntervalle.Q6)
            End If


            ' The scheme is opened again according to mTypeDeSchema. IsSymbole is True only for
            ' symbol schemes.
            If mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Puces Then
                mInterval.IsSymbole = True
                Me.OuvreSchemaPuce(Me.mSchemaPuce, Redessine, False)
            ElseIf mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Couleurs Then
                mInterval.IsSymbole = False
                Me.OuvreSchemaCouleur(Me.mSchemaCouleur, Redessine, False)
            ElseIf mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Bordures Then
                mInterval.IsSymbole = False
                Me.OuvreSchemaBordure(Me.mSchemaBordure, Redessine, False)
            End If
        ElseIf Vars.Variable(NomVar).mType = SELRAZO.Parseur.MyVariable.TypeDeVariable.C Then
            Me.SetCategorieVar(NomVar, Redessine, IsMessage)

        End If

    End Sub

    Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements SELRAZO.Carte.Base.Divers.IAttributable.SetCategorieVar

        Dim IVar As Integer
        IVar = Vars.IndiceVariable(NomVar)
        Me.SetCategorieIndex(IVar)
        If Not Vars.VariableExiste(NomVar) Then Exit Sub

        Me.ValueType = Fonctions.TypeValeur.Categorielle

        ' Unlike the numeric path, which keeps existing bounds, the current intervals are
        ' discarded. New ones are built from the named variable, and IsMessage is passed to their
        ' constructor.
        mInterval.Clear()

        mInterval = New MyIntervals(Me, NomVar, IsMessage)

        mInterval.mLegends.Var = Vars(IVar).Clone


        mInterval.mLegends.LabelValeur = mInterval.mLegends.Var.Label

        ' The scheme is chosen by the same rule as in SetValeurVar, with symbols for Puces and
        ' colours or borders otherwise.
        If mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Puces Then
            mInterval.IsSymbole = True
            Me.OuvreSchemaPuce(Me.mSchemaPuce, Redessine, False)
        ElseIf mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Couleurs Then
            mInterval.IsSymbole = False
            Me.OuvreSchemaCouleur(Me.mSchemaCouleur, Redessine, False)
        ElseIf mTypeDeSchema = SELRAZO.Carte.Base.Divers.TypeDeSchemaEnum.Bordures Then
            mInterval.IsSymbole = False
            Me.OuvreSchemaBordure(Me.mSchemaBordure, Redessine, False)
        End If
    End Sub


#End Region
#Region "New Structure"

#End Region

End Class
End Namespace
