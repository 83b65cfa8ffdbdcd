' Manages a map layer of flows, each a MyFlu linking an origin object to a destination object,
' with the ids of flow, origin and destination held in three columns of an attribute table. SetXML
' loads the layer from a project node, either taking flows from a .msh file or building one flow
' per row of a .selrazo table, and GetXML writes back the origin and destination settings. Map
' rendering goes mainly through RedrawFlux, which draws the flows tile by tile into the map's
' bitmap layers and uses the quadtree index when one exists. OpenPTS and ClosePTS bracket access
' to flow coordinates, opening and closing the sources named by TypeDeFluORI/GRORI and
' TypeDeFluDEST/GRDEST. The save methods rewrite the .selrazo table and the .msh file, then point
' the layer at the new files.
Imports Selrazo.Parseur
Imports Selrazo.Carte.Base
Imports Selrazo.Graph.Base
Imports Selrazo.Parseur.GeoProjections
Imports System.Xml
Imports Selrazo.Carte.Base.Divers
Imports System.Drawing.Drawing2D
Imports Selrazo.Config
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Utilities.Dessin

Namespace Couches
    ''' <summary>
    ''' Inherits the attribute table, classes, legends and redraw helpers from MyCoucheFactory, and
    ''' implements ICalque to provide the six-entry option menu found at the end of the class.
    ''' </summary>
    Public Class MyFlux
        Inherits MyCoucheFactory
        Implements Base.Divers.ICalque
#Region "Déclarations"

        ''' <summary>
        ''' Pen settings that SetProprietesTo pushes onto each flow and that GetProprietesFromFlux
        ''' and Clone copy between layers; the start and end caps take their first values from the
        ''' map configuration.
        ''' </summary>
        Public DashStyle As System.Drawing.Drawing2D.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Public StartCap As System.Drawing.Drawing2D.LineCap = CType(Config.Déclarations.CONFIG.CARTE.FLUXStartCap, System.Drawing.Drawing2D.LineCap)
        Public EndCap As System.Drawing.Drawing2D.LineCap = CType(Config.Déclarations.CONFIG.CARTE.FLUXEndCap, System.Drawing.Drawing2D.LineCap)
        Public DashCap As System.Drawing.Drawing2D.DashCap = System.Drawing.Drawing2D.DashCap.Round
        Public LineJoin As System.Drawing.Drawing2D.LineJoin = System.Drawing.Drawing2D.LineJoin.Round

        ''' <summary>
        ''' Column positions of the origin and destination ids in TableSELRAZO, with -1 meaning
        ''' unset. SetSupprimeVar shifts them when an earlier column is deleted, and a .selrazo load
        ''' creates flows only when both of them, and IDIndex too, are at least 0.
        ''' </summary>
        Friend mIDOriIndex As Single = -1
        Friend mIDDestIndex As Single = -1

        ''' <summary>
        ''' Kind of object each end refers to. OpenPtsOri, OpenPtsDest and their Close counterparts
        ''' switch on it: Carte opens the map, Point opens nothing, and Polygone or Reseau open the
        ''' layer named by GRORI or GRDEST.
        ''' </summary>
        Public TypeDeFluORI As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte
        Public TypeDeFluDEST As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Carte

        ''' <summary>
        ''' Names of the layers looked up in the map's layer list when the matching type is Polygone
        ''' or Reseau; a name missing from that list makes the open and close steps do nothing for
        ''' that end.
        ''' </summary>
        Public GRORI As String
        Public GRDEST As String

        Public IsValeur As Boolean = False

        ''' <summary>
        ''' Zoom limits in percent. IsDrawableZoom compares them with ZoomFactor * 100 and excludes
        ''' both ends, so with these defaults a ZoomFactor of 1 (test value 100) is drawable.
        ''' </summary>
        Private mZoomLimiteSup As Double = 100000000
        Private mZoomLimiteInf As Double = 0
#End Region

        ''' <summary>
        ''' A new layer starts with an arrow symbol and no background and uses arrow diagrams;
        ''' SetLegendeType then tags its legends with the Flux legend type.
        ''' </summary>
        Public Sub New()
            Fleche = New MyFleche(True)
            Back = New MyBackground(False)
            TypeDeSchema = TypeDeSchemaEnum.Fleches
            SetLegendeType()
        End Sub

#Region "SetXML"
        ''' <summary>
        ''' Builds the arrow the item should have under the current classification and reports
        ''' whether the item's own arrow differs. The starting point is a copy of the layer arrow.
        ''' For a numeric value, the interior comes from the first class with VraiMin &lt;= value
        ''' &lt; VraiMax, so with classes [0,5) and [5,10) a value of 5 takes the second class. A
        ''' value that falls in no class keeps the layer interior, and a symbol class uses the layer
        ''' arrow itself.
        ''' </summary>
        Public Overrides Function HasBackgroundChanged(Ob As MyCoucheItemFactory) As Boolean
            Dim MyFleche As New MyFleche(True)
            MyFleche.GetProprietesFromFleche(Fleche)
            ' With no analysis variable (ValeurIndex of -1), the item is compared against the
            ' plain copy of the layer arrow.
            If ValeurIndex > -1 Then
                Select Case ValueType
                    Case Fonctions.TypeValeur.Numerique
                        ' For missing values the first class decides: if it is a symbol class the
                        ' layer arrow is used, otherwise the interior of the missing-value
                        ' background.
                        Dim isSymbolFinded As Boolean = False
                        If Intervals.Count > 0 Then
                            isSymbolFinded = Intervals.mLegends(0).IsSymbole
                        End If
                        If Not Ob.IsMissing Then
                            For i As Integer = 0 To Intervals.Count - 1
                                Dim Min As Double
                                Dim Max As Double
                                Min = Intervals(i).Stat.VraiMin
                                Max = Intervals(i).Stat.VraiMax
                                If CDbl(Ob.Valeur) >= Min And CDbl(Ob.Valeur) < Max Then
                                    If Not Intervals.mLegends(i).IsSymbole Then
                                        MyFleche.Interieur = Intervals.mLegends(i).mLeg.Back.Interieur
                                    Else
                                        MyFleche = Me.Fleche
                                    End If
                                    Exit For
                                End If
                            Next
                        Else
                            If isSymbolFinded Then
                                MyFleche = Fleche
                            Else
                                MyFleche.Interieur = Intervals.BackManquant.Interieur
                            End If
                        End If

                    ' Categories that are empty or a lone comma are skipped. Every matching class
                    ' is applied in turn, so when several classes share a category the last one
                    ' wins. A symbol match also records that missing values should use the layer
                    ' arrow.
                    Case Fonctions.TypeValeur.Categorielle
                        Dim isSymbolFinded As Boolean = False
                        For i As Integer = 0 To Intervals.Count - 1
                            If Intervals(i).Categorie <> "" And Intervals(i).Categorie <> "," Then
                                If Intervals(i).Categorie = Ob.Categorie Then
                                    If Not Intervals.mLegends(i).IsSymbole Then
                                        MyFleche.Interieur = Intervals.mLegends(i).mLeg.Back.Interieur
                                    Else
                                        isSymbolFinded = True
                                        MyFleche = Fleche
                                    End If
                                End If
                            End If
                        Next
                        ' A missing value replaces whatever category match the loop made.
                        If Ob.IsMissing Then
                            If isSymbolFinded Then
                                MyFleche = Fleche
                            Else
                                MyFleche.Interieur = Intervals.BackManquant.Interieur
                            End If
                        End If
                End Select
            End If
            ' True means the item's arrow needs updating. Egale is the only comparison made, so
            ' the pen caps and dash styles play no part in it.
            Return MyFleche Is Nothing OrElse Not Ob.Fleche.Egale(MyFleche)
        End Function
        ''' <summary>
        ''' Rebuilds the layer from its project node, and the order matters. Clear and SetXMLBase
        ''' run first. Next the flows are created from the file, the map is attached and the items
        ''' get the layer properties. Only after that are keys, classes, diagrams, labels and
        ''' per-item settings applied, because these read the table variables and look up the flows
        ''' that were just loaded.
        ''' </summary>
        Public Overrides Sub SetXML(It2 As Xml.XPath.XPathNodeIterator)
            Dim It As XPath.XPathNodeIterator
            Dim Var As MyVariable
            Dim VarSELRAZO As MyVariable
            Clear()

            SetXMLBase(It2)
            ' When the node has no Fichier child, nothing below runs and the layer stays cleared.
            It = It2.Current.Select("Fichier")
            If It.MoveNext Then
                Dim Path As String = It.Current.Value
                ' A .msh file is preferred. Its sibling with the .selrazo extension is used only
                ' when the .msh is missing. If neither exists, the method returns with the layer
                ' left empty by Clear.
                Path = Selrazo.Config.Fonctions.RenvoiFichier(Path, ".msh", False)
                ' The .selrazo name comes from the resolved .msh path, with the same folder and
                ' base name.
                Dim PathSELRAZO As String = System.IO.Path.ChangeExtension(Path, "selrazo")
                If System.IO.File.Exists(Path) Then
                    ' The .msh reader builds a temporary layer. This layer takes over its
                    ' projection, source file, table, flows and quadtree index.
                    Dim MSH As New Selrazo.Carte.Formats.MSH.MyMSH
                    MSH.Lance(Carte, Path, NomCouche)
                    Dim IA As MyCoucheFactory = MSH.IA
                    Projection = IA.Projection
                    FichierSourceMSH = IA.FichierSourceMSH
                    TableSELRAZO = IA.TableSELRAZO
                    For i As Integer = 0 To IA.Count - 1
                        Add(IA(i))
                    Next
                    Me.TreeQuadIndex = MSH.IA.TreeQuadIndex
                ElseIf System.IO.File.Exists(PathSELRAZO) Then
                    TableSELRAZO = New Selrazo.Data.MyTable
                    TableSELRAZO.Fichier = PathSELRAZO
                    ' A named key column is preferred and is resolved to its position in the
                    ' table. The numeric IDIndex element is read only when the name is missing or
                    ' does not resolve.
                    It = It2.Current.Select("KeyIndex")
                    If It.MoveNext() Then
                        Dim KeyIndex As String = It.Current.Value
                        VarSELRAZO = TableSELRAZO.VariablesAttributs.Variable(KeyIndex)
                        If VarSELRAZO IsNot Nothing Then
                            IDIndex = TableSELRAZO.VariablesAttributs.IndiceVariable(VarSELRAZO.Nom)
                        End If
                    End If
                    If VarSELRAZO Is Nothing Then
                        It = It2.Current.Select("IDIndex")
                        It.MoveNext()
                        IDIndex = Integer.Parse(It.Current.Value)
                    End If

                    ' The fallback test below checks VarSELRAZO. When KeyOriIndex is absent,
                    ' VarSELRAZO still holds the result of the earlier KeyIndex lookup. The same
                    ' applies to the destination block.
                    It = It2.Current.Select("KeyOriIndex")
                    If It.MoveNext() Then
                        Dim KeyIndex As String = It.Current.Value
                        VarSELRAZO = TableSELRAZO.VariablesAttributs.Variable(KeyIndex)
                        If VarSELRAZO IsNot Nothing Then
                            mIDOriIndex = TableSELRAZO.VariablesAttributs.IndiceVariable(VarSELRAZO.Nom)
                        End If
                    End If
                    If VarSELRAZO Is Nothing Then
                        It = It2.Current.Select("IDOriIndex")
                        It.MoveNext()
                        mIDOriIndex = Integer.Parse(It.Current.Value)
                    End If
                    It = It2.Current.Select("KeyDestIndex")
                    If It.MoveNext() Then
                        Dim KeyIndex As String = It.Current.Value
                        VarSELRAZO = TableSELRAZO.VariablesAttributs.Variable(KeyIndex)
                        If VarSELRAZO IsNot Nothing Then
                            mIDDestIndex = TableSELRAZO.VariablesAttributs.IndiceVariable(VarSELRAZO.Nom)
                        End If
                    End If
                    If VarSELRAZO Is Nothing Then
                        It = It2.Current.Select("IDDestIndex")
                        It.MoveNext()
                        mIDDestIndex = Integer.Parse(It.Current.Value)
                    End If
                    ' Enum.TryParse writes the enum's default value into the field when the text
                    ' does not parse, so unreadable text does not keep the earlier setting.
                    It = It2.Current.Select("TypeDeFluORI")
                    It.MoveNext()
                    [Enum].TryParse(Of Fonctions.TypeDeParent)(It.Current.Value, True, TypeDeFluORI)
                    It = It2.Current.Select("TypeDeFluDEST")
                    It.MoveNext()
                    [Enum].TryParse(Of Fonctions.TypeDeParent)(It.Current.Value, True, TypeDeFluDEST)
                    It = It2.Current.Select("GRORI")
                    It.MoveNext()
                    GRORI = It.Current.Value
                    It = It2.Current.Select("GRDEST")
                    It.MoveNext()
                    GRDEST = It.Current.Value
                    Dim RT() As String
                    ' Table rows are numbered from 1. Each row yields one flow that keeps its row
                    ' number, so its attributes can be read back later with RecupLigneTexte. No
                    ' flow is created when any of the three key columns is unknown.
                    For i As Integer = 1 To TableSELRAZO.N
                        RT = TableSELRAZO.RecupLigneTexte(i)
                        If IDIndex > -1 And mIDDestIndex > -1 And mIDOriIndex > -1 Then
                            Dim ID As String = RT(IDIndex)
                            Dim IDORI As String = RT(mIDOriIndex)
                            Dim IDDEST As String = RT(mIDDestIndex)
                            Dim Flux As New MyFlu
                            Flux.IndexPostionDansFichier = i
                            Flux.Identifiant = ID
                            Flux.IDOri = IDORI
                            Flux.IDDest = IDDEST
                            Me.Add(Flux)
                        End If
                    Next
                Else : Exit Sub
                End If
                ' Attaching the map and pushing layer properties to the items happens on both the
                ' .msh path and the .selrazo path, before any analysis is set up.
                SetParentCarte(Me.Carte)
                ChangeProprietesItems()
                Me.Carte.mListeCouches.Remove(NomCouche)
                ' The table's variables are imported into the layer's Variables, the same list
                ' that the Graphs block below receives.
                Variables.AddImport(Me.TableSELRAZO.VariablesAttributs())

                '************ Index de référence
                It = It2.Current.Select("KeyIndex")
                If It.MoveNext() Then
                    Dim KeyIndex1 As String = It.Current.Value
                    Var = Me.TableSELRAZO.VariablesAttributs.Variable(KeyIndex1)
                    If (Var IsNot Nothing) Then
                        Me.IDIndex = Me.TableSELRAZO.VariablesAttributs.IndiceVariable(Var.Nom)
                    End If
                End If

                If (Var Is Nothing) Then
                    It = It2.Current.Select("IDIndex")
                    It.MoveNext()
                    Me.IDIndex = Integer.Parse(It.Current.Value)
                    Var = Me.TableSELRAZO.VariablesAttributs.Item(Me.IDIndex)
                End If

                ' On met à jour la clé primaire
                If Var IsNot Nothing Then
                    Me.SetIDVar(Var.Nom)
                Else
                    Me.SetIDIndex(Me.IDIndex)
                End If
                '**************************

                'Système de classes
                It = It2.Current.Select("ValeurType")
                It.MoveNext()
                ' Unlike the TryParse calls around it, Enum.Parse throws on text that is not a
                ' TypeValeur name.
                Me.ValueType = System.[Enum].Parse(GetType(Fonctions.TypeValeur), It.Current.Value)

                'Mode d'Analyse
                It = It2.Current.Select("TypeAnalyse")
                It.MoveNext()
                [Enum].TryParse(Of MyCoucheFactory.TypeAnalyseEnum)(It.Current.Value, True, TypeAnalyse)

                It = It2.Current.Select("MaxWidthObjects")
                It.MoveNext()
                ' Single.Parse uses the current culture, so these widths must be stored with the
                ' decimal separator that the running system expects.
                Me.MaxWidthObjects = Single.Parse(It.Current.Value)
                It = It2.Current.Select("MinWidthObjects")
                It.MoveNext()
                Me.MinWidthObjects = Single.Parse(It.Current.Value)

                ' When ValeurKey is absent, Var still holds the key variable found above, so the
                ' numeric ValeurIndex element is then skipped and ValeurIndex keeps its current
                ' value.
                It = It2.Current.Select("ValeurKey")
                If It.MoveNext Then
                    Dim KeyValeur As String = It.Current.Value
                    Var = Me.TableSELRAZO.VariablesAttributs.Variable(KeyValeur)
                    If Var IsNot Nothing Then
                        ValeurIndex = TableSELRAZO.VariablesAttributs.IndiceVariable(Var.Nom)
                    End If
                End If

                If Var Is Nothing Then
                    It = It2.Current.Select("ValeurIndex")
                    It.MoveNext()
                    Me.ValeurIndex = Integer.Parse(It.Current.Value)
                End If

                '*************** index de la variable quantitative ou qualitative
                If Me.ValeurIndex > -1 Then
                    Var = TableSELRAZO.VariablesAttributs.Item(Me.ValeurIndex)
                    If Var IsNot Nothing Then
                        It = It2.Current.Select("Intervalles")
                        If It.MoveNext() Then
                            'Lecture des classes
                            Me.Intervals.SetXML(It, False)
                            If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                                'Initialise la variable comme categorielle
                                SetCategorieVar(Var.Nom, False, False)
                            Else
                                SetValeurVar(Var.Nom, False, False)
                            End If
                            'Lit la couleur des classes qualitatives
                            Me.Intervals.SetXML(It, True)
                            'Applique la construction de l'analyse
                            If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                                AppliquerCategoriesSansRedraw()
                            Else
                                AppliquerIntervallesSansRedraw()
                            End If
                        End If
                    Else
                        ' When the table has no variable at ValeurIndex, the index is still
                        ' recorded through SetCategorieIndex or SetValeurIndex, and any
                        ' Intervalles element is ignored.
                        If Me.ValueType = Fonctions.TypeValeur.Categorielle Then
                            SetCategorieIndex(Me.ValeurIndex)
                        Else : SetValeurIndex(Me.ValeurIndex)
                        End If
                    End If
                End If

                '********************* diagramme manager
                It = It2.Current.Select("Graphs")
                ' Graphs receives the layer's variables before it parses its node, and statistics
                ' are recomputed afterwards.
                If It.MoveNext() Then
                    Graphs.Vars = Variables
                    Graphs.SetXML(It)
                    CalculeSTATS()
                End If


                ' Each label is registered in the map's label collection under its Nom attribute,
                ' with this layer as its parent object.
                It = It2.Current.Select("Etiquettes")
                If It.MoveNext() Then
                    Dim Et As XPath.XPathNodeIterator = It.Current.Select("Etiquette")
                    While Et.MoveNext
                        Dim ID As String = Et.Current.GetAttribute("Nom", "")
                        Dim E As MyEtiquette
                        E = CType(MyEtiquettes.GetNewEtiquettes(Me), MyEtiquette)
                        E.mNom = ID
                        E.SetXML(Et)
                        E.ParentObjet = Me
                        Me.Carte.mEtiquettes.Add(ID, E)
                    End While
                End If
                ' Per-item settings are read from CoucheItem elements; Flu elements are used only
                ' when the node has no CoucheItem element at all.
                Dim BalID As String = "CoucheItem"
                Dim The As XPath.XPathNodeIterator = It2.Current.Select(BalID).Clone()
                If The.MoveNext = False Then
                    BalID = "Flu"
                End If
                Dim NbFaces As Integer = 0
                The = It2.Current.Select(BalID)
                ' Each element is matched to a flow by its Key attribute first and by its Index
                ' attribute otherwise. An index at or beyond Count, or a key and an index that
                ' both fail to match, makes the element be skipped without error.
                While The.MoveNext
                    Dim Fa As MyCoucheItemFactory = Nothing
                    Dim Key As String = The.Current.GetAttribute("Key", "")
                    If Key <> "" Then
                        Fa = Item(Key)
                    End If
                    If Fa Is Nothing Then
                        Dim Index As String = The.Current.GetAttribute("Index", "")
                        If Index <> "" Then
                            Dim Ind As Integer = Integer.Parse(Index)
                            If Ind < Count Then
                                Fa = Item(Ind)
                            End If
                        End If
                    End If
                    If Fa IsNot Nothing Then
                        Fa.SetXML(The)
                        NbFaces += 1
                    End If
                End While
            End If
        End Sub

#End Region

#Region "ZONE FONCTIONS D'ECRITURES"
        ''' <summary>
        ''' Writes the layer as a Couche element indented by niveau tabs (niveau 2 puts two tabs
        ''' before the tag), with its child elements one level deeper. Only the flow-specific
        ''' settings are written here; the rest comes from GetXMLBase.
        ''' </summary>
        Public Overrides Function GetXML(IsHeader As Boolean, niveau As Integer) As String
            Dim Str As New System.Text.StringBuilder
            Dim ST As String = ""
            For i As Integer = 1 To niveau
                ST &= vbTab
            Next
            Dim ST2 As String = ST & vbTab
            If IsHeader Then
                Str.Append("<?xml version='1.0' encoding='UTF-8'?>")
                Str.Append(vbCrLf)
                Str.Append(vbCrLf)
            End If
            ' SecurityElement.Escape turns quotes, ampersands and angle brackets into entities, so
            ' a layer name that contains an apostrophe does not break the single-quoted attribute.
            Str.Append(ST & "<Couche Nom='" & System.Security.SecurityElement.Escape(NomCouche) & "' Type='" & TypeParent.ToString & "'>" & vbCrLf)

            'Flu
            Dim Var As MyVariable
            ' The column name is written next to the number. SetXML resolves the name first and
            ' uses the number only when the name does not resolve, so renumbered columns still
            ' load correctly.
            Var = Me.TableSELRAZO.VariablesAttributs.Item(Me.mIDOriIndex)
            If (Var IsNot Nothing) Then
                MyXML.SetBalise(Str, niveau + 1, "KeyOriIndex", Var.Nom.ToUpper)
            End If
            MyXML.SetBalise(Str, niveau + 1, "IDOriIndex", Me.mIDOriIndex.ToString)

            Var = Me.TableSELRAZO.VariablesAttributs.Item(Me.mIDDestIndex)
            If (Var IsNot Nothing) Then
                MyXML.SetBalise(Str, niveau + 1, "KeyDestIndex", Var.Nom.ToUpper)
            End If
            MyXML.SetBalise(Str, niveau + 1, "IDDestIndex", Me.mIDDestIndex.ToString)

            'Type de l'objet origine
            MyXML.SetBalise(Str, niveau + 1, "TypeDeFluORI", TypeDeFluORI.ToString)
            'Type de l'objet destinataire
            MyXML.SetBalise(Str, niveau + 1, "TypeDeFluDEST", TypeDeFluDEST.ToString)

            'Groupe / Couche de l'objet origine
            If Me.GRORI <> Nothing Then
                MyXML.SetBalise(Str, niveau + 1, "GRORI", Me.GRORI.ToString)
            End If
            'Groupe / Couche de l'objet destinataire
            If Me.GRDEST <> Nothing Then
                MyXML.SetBalise(Str, niveau + 1, "GRDEST", Me.GRDEST.ToString)
            End If

            Str.Append(GetXMLBase(niveau + 1))
            MyXML.SetBaliseFerme(Str, niveau, "Couche")
            Return Str.ToString
        End Function
#End Region

#Region "Zone ICalque"

        ''' <summary>
        ''' The layer's background interior is the interior of its arrow.
        ''' </summary>
        Public Overrides Property BackInterieur() As MyInterieur
            Get
                Return Fleche.Interieur
            End Get
            Set(ByVal value As MyInterieur)
                Fleche.Interieur = value
            End Set
        End Property

        Private oC As MyCartes
        Public Overrides Property Carte() As MyCartes
            Get
                Return oC
            End Get
            Set(ByVal value As MyCartes)
                oC = value
            End Set
        End Property

        ''' <summary>
        ''' Both the getter and the setter go through the map. With no map, the getter returns
        ''' Nothing and the setter does nothing.
        ''' </summary>
        Public Overrides Property CarteControl() As CartesControl
            Get
                If oC IsNot Nothing Then
                    Return oC.CarteControl
                Else : Return Nothing
                End If
            End Get
            Set(ByVal value As CartesControl)
                If oC IsNot Nothing Then
                    oC.CarteControl = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Always True for this layer, which makes ReBuildSpatialIndexAsync skip the layer-level
        ''' OpenPTS and ClosePTS pair.
        ''' </summary>
        Public Overrides ReadOnly Property IsOpenPTS() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' A flow's position is its origin point; an index with no flow returns Nothing.
        ''' </summary>
        Public Overrides Function GetPosition(Index As Integer) As GeoProjections.MyTriPoint
            Dim Flu As MyFlu = Item(Index)
            If Flu IsNot Nothing Then
                Return Flu.GetPtOri
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' The setter ignores its value, because the bounds always come from the map.
        ''' </summary>
        Public Overrides Property CarteBounds As MyRectangleF
            Get
                If Me.Carte IsNot Nothing Then
                    Return Me.Carte.Bounds
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As MyRectangleF)

            End Set
        End Property

        Public Overrides ReadOnly Property TypeParent As Fonctions.TypeDeParent
            Get
                Return Fonctions.TypeDeParent.Flux
            End Get
        End Property

        ''' <summary>
        ''' Pushes the layer's arrow and pen settings onto one item through ToFlu.
        ''' </summary>
        Public Overrides Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
            R.ToFlu.Fleche.GetProprietesFromFleche(Fleche)
            R.ToFlu.StartCap = StartCap
            R.ToFlu.EndCap = EndCap
            R.ToFlu.DashCap = DashCap
            R.ToFlu.DashStyle = DashStyle
            R.ToFlu.LineJoin = LineJoin
        End Sub

        ''' <summary>
        ''' Takes every display setting from another flux layer, as SetProprietes does with the copy
        ''' edited in its dialog, and pushes these settings to the items. The classification is
        ''' rebuilt only for the two discretisation modes.
        ''' </summary>
        Public Sub GetProprietesFromFlux(ByRef R As MyFlux)
            Me.LabelCouche = R.LabelCouche
            Me.Opacite = R.Opacite
            Me.mZoomLimiteInf = R.mZoomLimiteInf
            Me.mZoomLimiteSup = R.mZoomLimiteSup
            Me.Fleche.GetProprietesFromFleche(R.Fleche)
            Me.TypeAnalyse = R.TypeAnalyse
            Me.MaxWidthObjects = R.MaxWidthObjects
            Me.MinWidthObjects = R.MinWidthObjects
            Me.StartCap = R.StartCap
            Me.EndCap = R.EndCap
            Me.DashCap = R.DashCap
            Me.DashStyle = R.DashStyle
            Me.LineJoin = R.LineJoin
            Me.TypeDeFluORI = R.TypeDeFluORI
            Me.TypeDeFluDEST = R.TypeDeFluDEST
            Me.GRORI = R.GRORI
            Me.GRDEST = R.GRDEST
            Me.ChangeProprietesItems()
            If TypeAnalyse = TypeAnalyseEnum.Discret_et_Proportionnelle Or _
                TypeAnalyse = TypeAnalyseEnum.Discretisation Then
                Me.RecreerAnalyse()
            End If
        End Sub

#End Region

        ''' <summary>
        ''' Linear scan with exact comparison of identifiers, so its cost grows with the number of
        ''' flows.
        ''' </summary>
        Public Function FluExiste(ID As String) As Boolean
            For Each Flu As MyFlu In Me
                If Flu.Identifiant = ID Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Besides storing the map, this re-parents the legends and each flow in the collection,
        ''' and then each object held in the quadtree index, each cast to MyFlu.
        ''' </summary>
        Public Overrides Sub SetParentCarte(Cs As MyCartes)
            oC = Cs
            Intervals.mLegends.SetParent(oC, Me)
            For Each Flu As MyFlu In Me
                Flu.Parent = Me
            Next
            If Me.TreeQuadIndex IsNot Nothing Then
                For Each Ob As IQuadObject In Me.TreeQuadIndex.GetAllObjects
                    CType(Ob, MyFlu).Parent = Me
                Next
            End If

        End Sub
        ''' <summary>
        ''' Sets the column that origin ids are read from and the source they refer to, then gives
        ''' each flow the new column.
        ''' </summary>
        Public Sub SetIDOriIndex(Index As Integer, Parent As Fonctions.TypeDeParent, NomGroupe As String)
            mIDOriIndex = Index
            TypeDeFluORI = Parent
            GRORI = NomGroupe
            For Each Flu As MyFlu In Me
                Flu.SetIDOriIndex(Index)
            Next
        End Sub
        Public Sub SetIDDestIndex(Index As Integer, Parent As Fonctions.TypeDeParent, NomGroupe As String)
            mIDDestIndex = Index
            TypeDeFluDEST = Parent
            GRDEST = NomGroupe
            For Each Flu As MyFlu In Me
                Flu.SetIDDestIndex(Index)
            Next
        End Sub

        ''' <summary>
        ''' Returns the rows of flows selected by a set of rectangles. The quadtree is queried once
        ''' with the union of all rectangles, and each candidate is then tested against the
        ''' rectangles one by one, so a flow lying only in a gap of the union is not selected. Exit
        ''' For adds each flow's row at most once, and an empty list selects nothing.
        ''' </summary>
        Public Overrides Function SelectRegion(RFList As System.Collections.Generic.List(Of MyRectangleF), Inter As Fonctions.TypeIntersection) As Config.Index.MyRowIDArray
            Dim ai As New Config.Index.MyRowIDArray
            Dim LstOb As List(Of IQuadObject)
            Dim R As New MyRectangleF
            If RFList.Count > 0 Then
                R = RFList(0)
            End If
            For i As Integer = 1 To RFList.Count - 1
                R.Union(RFList(i))
            Next
            If TreeQuadIndex IsNot Nothing Then
                LstOb = Me.TreeQuadIndex.Query(R)
            Else
                LstOb = New List(Of IQuadObject)
                For i As Integer = 0 To Me.Count - 1
                    LstOb.Add(Me(i))
                Next
            End If
            Select Case Inter
                ' Centroid mode tests the centre of each flow's bounds, and it is the only mode
                ' that opens the coordinate sources around its test.
                Case Fonctions.TypeIntersection.Centroid
                    Me.OpenPTS()
                    For i As Integer = 0 To LstOb.Count - 1
                        Dim Flu As MyFlu = LstOb(i)
                        Dim P As MyTriPoint = Flu.Bounds.Centre
                        For j As Integer = 0 To RFList.Count - 1
                            Dim R3 As MyRectangleF = RFList(j)
                            If R3.Contains(P) Then
                                ai.Add(LstOb(i).Row) 'Row est de type long
                                Exit For
                            End If
                        Next
                    Next
                    Me.ClosePTS()
                ' Inclusion needs a flow's whole bounds inside one rectangle; Intersection only
                ' needs the bounds to touch one.
                Case Fonctions.TypeIntersection.Inclusion
                    For i As Integer = 0 To LstOb.Count - 1
                        Dim Flu As MyFlu = LstOb(i)
                        For j As Integer = 0 To RFList.Count - 1
                            Dim R2 As MyRectangleF = RFList(j)
                            If R2.Contains(Flu.Bounds) Then
                                ai.Add(LstOb(i).Row) 'Row est de type long
                                Exit For
                            End If
                        Next
                    Next
                Case Fonctions.TypeIntersection.Intersection
                    For i As Integer = 0 To LstOb.Count - 1
                        Dim Flu As MyFlu = LstOb(i)
                        For j As Integer = 0 To RFList.Count - 1
                            Dim R3 As MyRectangleF = RFList(j)
                            If R3.IntersectWith(Flu.Bounds) Then
                                ai.Add(LstOb(i).Row) 'Row est de type long
                                Exit For
                            End If
                        Next
                    Next
            End Select
            Return ai
        End Function

        ''' <summary>
        ''' The maximum starts at 0, so when every value is negative, for example -3 and -1, the
        ''' result is 0 rather than -1.
        ''' </summary>
        Public Function GetValMax() As Single
            Dim Val As Single = 0
            For Each F As MyFlu In Me
                If F.Valeur > Val Then
                    Val = F.Valeur
                End If
            Next
            Return Val
        End Function

        ''' <summary>
        ''' The first flow's value is the starting point. With no flows, the function ends without a
        ''' Return and gives the Single default, 0.
        ''' </summary>
        Public Function GetValMin() As Single
            If Me.Count Then
                Dim Val As Single = Me(0).Valeur
                For Each F As MyFlu In Me
                    If F.Valeur < Val Then
                        Val = F.Valeur
                    End If
                Next
                Return Val
            End If
        End Function

        ''' <summary>
        ''' Opens the properties dialog on this layer and copies the edited settings back on OK.
        ''' With no map, no dialog is shown and the result is the Boolean default, False.
        ''' </summary>
        Public Overrides Function SetProprietes() As Boolean
            If Me.Carte IsNot Nothing Then
                Dim FP As New Formes.Dessin.Flux.DessinFluxProprietes(Me.Carte, Me)
                If FP.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    GetProprietesFromFlux(FP.mFlux)
                    FP.Close()
                    Return True
                Else
                    FP.Close()
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Tags the legend collection with the Flux legend type; the constructor calls this method.
        ''' </summary>
        Friend Overrides Sub SetLegendeType()
            Me.Intervals.mLegends.mType = Legendes.MyLegends.TypeDeLegende.Flux
        End Sub

        ''' <summary>
        ''' Builds a full quadtree over all flows. The reference cell is 100 by 100 for projected or
        ''' longitude-latitude maps and 1 by 1 otherwise. Each flow is opened while it is inserted,
        ''' and the layer's origin and destination sources stay open around the whole loop.
        ''' </summary>
        Public Overrides Sub ReBuildSpatialIndex()
            Dim RectRef As New MyTriPoint(1, 1)
            If Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing AndAlso (Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then RectRef = New MyTriPoint(100, 100)
            Me.TreeQuadIndex = New MyQuadTripointIndex(Of IQuadObject)(RectRef, 0, True) 'Initialisation de l'index spatial mis à jour et mis à jour toute seule
            Me.OpenPTS()
            For i As Integer = 0 To Me.Count - 1
                Me(i).OpenPTS()
                Me.TreeQuadIndex.Insert(Me(i))
                Me(i).ClosePTS()
            Next i
            Me.ClosePTS()
        End Sub

        Public Overrides Sub LoadAsyncSpatialIndex()
            ReBuildSpatialIndex()
        End Sub

        ''' <summary>
        ''' Set while ReBuildSpatialIndexAsync is running, so that ReBuildSpatialIndex(Cs, ...) does
        ''' not start a second build.
        ''' </summary>
        Private IsTreeQuadLoading As Boolean = False
        ''' <summary>
        ''' Builds the quadtree into a local variable and assigns it only after every flow has been
        ''' inserted. If an insert throws, the method returns with the flag cleared and
        ''' TreeQuadIndex left unchanged.
        ''' </summary>
        Public Sub ReBuildSpatialIndexAsync()
            Dim RectRef As New MyTriPoint(1, 1)
            If Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing AndAlso (Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then RectRef = New MyTriPoint(100, 100)
            IsTreeQuadLoading = True
            Dim TreeQ As New MyQuadTripointIndex(Of IQuadObject)(RectRef, 0, True) 'Initialisation de l'index spatial mis à jour et mis à jour toute seule
            Dim IsOpened As Boolean
            IsOpened = IsOpenPTS
            If Not IsOpened Then
                Me.OpenPTS()
            End If
            For i As Integer = 0 To Me.Count - 1
                Try
                    Me(i).OpenPTS()
                    TreeQ.Insert(Me(i))
                    Me(i).ClosePTS()
                Catch ex As Exception
                    IsTreeQuadLoading = False
                    Exit Sub
                End Try
            Next i
            If Not IsOpened Then
                Me.ClosePTS()
            End If
            IsTreeQuadLoading = False
            Me.TreeQuadIndex = TreeQ
        End Sub

        ''' <summary>
        ''' With no index yet, this only starts a full build, unless one is already running, and
        ''' returns without narrowing to the visible area. With an index, the index is replaced by a
        ''' new one that holds only the flows inside VisibleReelBounds, so later queries outside
        ''' that area find nothing until a full rebuild.
        ''' </summary>
        Public Overrides Sub ReBuildSpatialIndex(Cs As ICarte, VisibleReelBounds As MyRectangleF, IsAsync As Boolean)
            Me.SetParentCarte(Cs)
            If Me.TreeQuadIndex Is Nothing Then
                If Not IsTreeQuadLoading Then
                    If IsAsync Then
                        Me.LoadAsyncSpatialIndex()
                    Else
                        Me.ReBuildSpatialIndexAsync()
                    End If
                End If
                Exit Sub
            End If
            Dim LstFlu As List(Of IQuadObject)

            Dim RectRef As New MyTriPoint(1, 1)
            If Me.oC IsNot Nothing AndAlso Me.oC.Projection IsNot Nothing AndAlso (Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD Or Me.oC.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES) Then RectRef = New MyTriPoint(100, 100)
            Dim TreeQ As New MyQuadTripointIndex(Of IQuadObject)(RectRef, 0, True) 'Initialisation de l'index spatial mis à jour et mis à jour toute seule
            LstFlu = Me.TreeQuadIndex.Query(VisibleReelBounds)
            Me.OpenPTS()
            For i As Integer = 0 To LstFlu.Count - 1
                Dim Flu As MyFlu = LstFlu(i)
                Flu.OpenPTS()
                TreeQ.Insert(Flu)
                Flu.ClosePTS()
            Next
            Me.ClosePTS()
            Me.TreeQuadIndex = TreeQ
        End Sub

        ''' <summary>
        ''' Shares the quadtree of the flux layer with the same name in another map, and keeps the
        ''' current index when that map has no such layer.
        ''' </summary>
        Public Overrides Sub GetTreeQuadIndex(Cs As MyCartes)
            Dim Cq As MyFlux = Cs.Flux(NomCouche)
            If Cq IsNot Nothing Then
                TreeQuadIndex = Cq.TreeQuadIndex
            End If
        End Sub

        Public Overrides Sub OrienteClockWise()

        End Sub

        ''' <summary>
        ''' Lists the names of the bitmap layers this layer owns, followed by its labels. A label
        ''' whose parent has this layer's name and the Flux type is first re-pointed to this
        ''' instance, so labels attached to another instance of the same layer are listed too.
        ''' </summary>
        Public Overrides Function GetListeCalques() As Config.MyStringArray
            Dim MSl As New Config.MyStringArray
            Dim CouchePoint As String = NomCouche.ToUpper
            MSl.Add(("FLUX".ToUpper & " " & CouchePoint))
            MSl.Add(("ETIQUETTES DES FLUX " & CouchePoint))
            MSl.Add(("RAPPORT STAT DES FLUX " & CouchePoint))
            MSl.Add(GetCalqueDiagrammes)
            MSl.Add(GetCalqueLegendeAnalyse)
            MSl.Add(GetCalqueLegendeAnalyseHisto)
            MSl.Add("LEGENDES DU " & GetCalqueLegendeDiagramme)
            MSl.Add("LEGENDES DU " & GetCalqueLegendeDiagrammeGraph)
            For Each Et As DictionaryEntry In oC.mEtiquettes
                Dim E As MyEtiquette = Et.Value
                If E.ParentObjet.NomCouche = NomCouche And _
                   E.ParentObjet.TypeParent = Fonctions.TypeDeParent.Flux Then
                    E.ParentObjet = Me
                End If
                Dim Ob As Base.Divers.IEtiquettable = E.ParentObjet
                If Ob Is Me Then
                    MSl.Add(E.ID)
                End If
            Next
            Return MSl
        End Function

        ''' <summary>
        ''' Union of the map-space boxes of all flows, skipping boxes with zero width or height. The
        ''' result is Nothing when there is no map or when every box is flat.
        ''' </summary>
        Public Overrides Function GetCarteBounds() As MyRectangleF
            Dim R As MyRectangleF
            If oC IsNot Nothing Then
                For Each F As MyFlu In Me
                    Dim Box As MyRectangleF = F.GetCarteBounds
                    If Box.Width = 0 Or Box.Height = 0 Then Continue For
                    If R Is Nothing Then
                        R = Box
                    Else : R.Union(Box)
                    End If
                Next
                Return R
            End If
        End Function

        ''' <summary>
        ''' Same rule as GetCarteBounds, applied to each flow's real-coordinate Bounds.
        ''' </summary>
        Public Overrides Function GetReelBounds() As MyRectangleF
            Dim R As MyRectangleF
            If oC IsNot Nothing Then
                For Each F As MyFlu In Me
                    Dim Box As MyRectangleF = F.Bounds
                    If Box.Width = 0 Or Box.Height = 0 Then Continue For
                    If R Is Nothing Then
                        R = Box
                    Else : R.Union(Box)
                    End If
                Next
                Return R
            End If
        End Function

        ''' <summary>
        ''' The dialog's values are stored only when it is closed with OK.
        ''' </summary>
        Public Overrides Function SetZoomProprietes() As Boolean
            Dim FP As New Formes.Proprietes.ZoomProprietes(Me)
            If FP.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ZoomLimiteSup = FP.ZoomSup.Value
                ZoomLimiteInf = FP.ZoomInf.Value
                Return True
            Else
                Return False
            End If
        End Function
        Public Overrides Property ZoomLimiteSup As Double
            Get
                Return mZoomLimiteSup
            End Get
            Set(ByVal value As Double)
                mZoomLimiteSup = value
            End Set
        End Property

        Public Overrides Property ZoomLimiteInf As Double
            Get
                Return mZoomLimiteInf
            End Get
            Set(ByVal value As Double)
                mZoomLimiteInf = value
            End Set
        End Property

        ''' <summary>
        ''' Declared Shadows rather than Overrides, so only calls made through a MyFlux reference
        ''' reach this version. The index is looked up before the base call. Afterwards a deleted
        ''' origin or destination column is reset to -1 and any column after it moves down by one,
        ''' so deleting column 2 turns 5 into 4 and leaves 1 unchanged.
        ''' </summary>
        Public Shadows Sub SetSupprimeVar(NomVar As String, Redessine As Boolean)
            Dim Index As Integer = Variables.IndiceVariable(NomVar)
            MyBase.SetSupprimeVar(NomVar, Redessine)
            If mIDOriIndex > -1 Then
                If Index = mIDOriIndex Then
                    mIDOriIndex = -1
                ElseIf Index < mIDOriIndex Then
                    mIDOriIndex -= 1
                End If
            End If
            If mIDDestIndex > -1 Then
                If Index = mIDDestIndex Then
                    mIDDestIndex = -1
                ElseIf Index < mIDDestIndex Then
                    mIDDestIndex -= 1
                End If
            End If
        End Sub

        ''' <summary>
        ''' Opens the sources that both ends depend on and, when the layer's .msh source exists on
        ''' disk, a reader on that file. ClosePTS closes the same sources in the same way; when both
        ''' ends are of type Carte, the map is opened twice and closed twice.
        ''' </summary>
        Public Overrides Sub OpenPTS()
            OpenPtsOri()
            OpenPtsDest()
            If System.IO.File.Exists(Me.FichierSourceMSH) Then
                If MSH Is Nothing Then
                    MSH = New Formats.MSH.MyMSH
                End If
                MSH.GetFileInfoAlaVolee(Me.FichierSourceMSH, Me.Projection)
            End If
        End Sub

        ''' <summary>
        ''' The .msh reader is disposed and cleared only while the source file still exists.
        ''' </summary>
        Public Overrides Sub ClosePTS()
            ClosePtsOri()
            ClosePtsDest()
            If System.IO.File.Exists(Me.FichierSourceMSH) Then
                If MSH IsNot Nothing Then
                    MSH.Dispose()
                    MSH = Nothing
                End If
            End If
        End Sub

        Public Overrides Sub OpenPaths()

        End Sub
        Public Overrides Sub ClosePaths()

        End Sub

        ''' <summary>
        ''' Gathers the point arrays of all flows into one array, in collection order.
        ''' </summary>
        Public Function GetPoints() As MyTriPointArray
            Dim PA As New MyTriPointArray
            For Each F As MyFlu In Me
                PA.Add(F.GetTriPointArray)
            Next
            Return PA
        End Function

#Region "Support WEB"
        ''' <summary>
        ''' Rewrites the current table file in place. It returns False when there is no table or
        ''' when Forced is False, because the function then ends without a Return.
        ''' </summary>
        Friend Function CreerTableSELRAZO(Forced As Boolean) As Boolean
            If Me.TableSELRAZO IsNot Nothing And Forced Then
                Return CreerTableSELRAZO(Me.TableSELRAZO.Fichier, True)
            End If
        End Function

        ''' <summary>
        ''' Builds a new three-column table (IDFLUX, IDORI, IDDEST) from the flows and copies it
        ''' over Path. This happens when there is no table or when Forced is True; otherwise the
        ''' method returns False. The key positions are reset to 0, 1 and 2, and the flows are
        ''' renumbered 1..Count to match the rows written.
        ''' </summary>
        Friend Function CreerTableSELRAZO(Path As String, Forced As Boolean) As Boolean
            If Me.TableSELRAZO Is Nothing Or Forced Then
                ' The width carries over from one column to the next and never shrinks. With
                ' identifiers of up to 4 characters, origins of up to 3 and destinations of up to
                ' 6, the widths are 4, 4 and 6. Starting at 1 gives every column a width of at
                ' least 1.
                Dim LongMAXIDFLUX As Integer = 1
                Dim Fichier As String = Config.Fonctions.GetFreeFile("TEMP", "_TempFlux", "selrazo")
                Dim TMP1 As New Data.MyTable
                TMP1.NouveauFichier = Fichier
                Dim Vs As New Parseur.MyVariables
                For i As Integer = 0 To Me.Count - 1
                    Dim Flu As MyFlu = Me(i)
                    If Flu.Identifiant.Length > LongMAXIDFLUX Then
                        LongMAXIDFLUX = Flu.Identifiant.Length
                    End If
                Next
                Vs.Add("IDFLUX", Parseur.MyVariable.TypeDeVariable.C, "", "", LongMAXIDFLUX)
                For i As Integer = 0 To Me.Count - 1
                    Dim Flu As MyFlu = Me(i)
                    If Flu.IDOri.Length > LongMAXIDFLUX Then
                        LongMAXIDFLUX = Flu.IDOri.Length
                    End If
                Next
                Vs.Add("IDORI", Parseur.MyVariable.TypeDeVariable.C, "", "", LongMAXIDFLUX)
                For i As Integer = 0 To Me.Count - 1
                    Dim Flu As MyFlu = Me(i)
                    If Flu.IDDest.Length > LongMAXIDFLUX Then
                        LongMAXIDFLUX = Flu.IDDest.Length
                    End If
                Next
                Vs.Add("IDDEST", Parseur.MyVariable.TypeDeVariable.C, "", "", LongMAXIDFLUX)
                TMP1.InitTab(Vs)
                Me.IDIndex = 0
                mIDOriIndex = 1
                mIDDestIndex = 2
                For i As Integer = 0 To Me.Count - 1
                    Dim Flu As MyFlu = Me(i)
                    Flu.IndexPostionDansFichier = i + 1
                    Dim RT(2) As String
                    If Me.IDIndex > -1 Then
                        RT(Me.IDIndex) = Flu.Identifiant
                    End If
                    If mIDOriIndex > -1 Then
                        RT(mIDOriIndex) = Flu.IDOri
                    End If
                    If mIDDestIndex > -1 Then
                        RT(mIDDestIndex) = Flu.IDDest
                    End If
                    Flu.IsDessine = False
                    Vs.SetValues(RT)
                    TMP1.RempliTab(Vs, True)
                Next
                TMP1.RempliFin()
                ' The old table is closed before its file can be overwritten by the copy below.
                If Me.TableSELRAZO IsNot Nothing Then
                    Me.TableSELRAZO.CloseTable()
                End If

                ' Rows are written to a free temporary file, which is only then copied over Path,
                ' so Path is untouched while the rows are being written.
                System.IO.File.Copy(Fichier, Path, True)
                System.IO.File.Delete(Fichier)
                Return True
            End If
        End Function


        ''' <summary>
        ''' Rewrites the current table to Path with the same variables, widens each key column to
        ''' its longest current value, and renumbers the flows 1..Count in their current order. When
        ''' there is no table, or its file is missing, CreerTableSELRAZO builds a new three-column
        ''' table instead.
        ''' </summary>
        Public Overrides Function RecreerTableSELRAZO(Path As String) As Boolean
            If Me.TableSELRAZO IsNot Nothing Then
                If System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                    Dim Fichier As String = Config.Fonctions.GetFreeFile("TEMP", "_TempFlux", "selrazo")
                    Dim TMP As New Data.MyTable
                    TMP.NouveauFichier = Fichier
                    Dim Vs As MyVariables = Me.TableSELRAZO.VariablesAttributs()
                    ' A width can only grow: a column of width 5 whose ids have at most 3
                    ' characters stays at 5.
                    If Me.IDIndex > -1 Then
                        Dim MaxLong As Integer = Vs(Me.IDIndex).Longueur
                        For i As Integer = 0 To Me.Count - 1
                            Dim Flu As MyFlu = Me(i)
                            If Flu.Identifiant.Length > MaxLong Then
                                MaxLong = Flu.Identifiant.Length
                            End If
                        Next
                        Vs(Me.IDIndex).Longueur = MaxLong
                    End If
                    If mIDOriIndex > -1 Then
                        Dim MaxLong As Integer = Vs(mIDOriIndex).Longueur
                        For i As Integer = 0 To Me.Count - 1
                            Dim Flu As MyFlu = Me(i)
                            If Flu.IDOri.Length > MaxLong Then
                                MaxLong = Flu.IDOri.Length
                            End If
                        Next
                        Vs(mIDOriIndex).Longueur = MaxLong
                    End If
                    If mIDDestIndex > -1 Then
                        Dim MaxLong As Integer = Vs(mIDDestIndex).Longueur
                        For i As Integer = 0 To Me.Count - 1
                            Dim Flu As MyFlu = Me(i)
                            If Flu.IDDest.Length > MaxLong Then
                                MaxLong = Flu.IDDest.Length
                            End If
                        Next
                        Vs(mIDDestIndex).Longueur = MaxLong
                    End If
                    TMP.InitTab(Vs)
                    For i As Integer = 0 To Me.Count - 1
                        Dim Flu As MyFlu = Me(i)
                        Flu.IndexPostionDansFichier = i + 1
                        Dim RT() As String
                        ' A flow with IsDessine set takes row 1 as the template for its non-key
                        ' attributes and then gets its own ids.
                        If Flu.IsDessine Then
                            RT = Me.TableSELRAZO.RecupLigneTexte(1)
                            If Me.IDIndex > -1 Then
                                RT(Me.IDIndex) = Flu.Identifiant
                            End If
                            If mIDOriIndex > -1 Then
                                RT(mIDOriIndex) = Flu.IDOri
                            End If
                            If mIDDestIndex > -1 Then
                                RT(mIDDestIndex) = Flu.IDDest
                            End If
                            Flu.IsDessine = False
                        ElseIf Flu.IndexPostionDansFichier <= Me.TableSELRAZO.N And Flu.IndexPostionDansFichier > 0 Then
                            RT = Me.TableSELRAZO.RecupLigneTexte(Flu.IndexPostionDansFichier)
                        Else
                            RT = Me.TableSELRAZO.RecupLigneTexte(1)
                        End If
                        If Me.IDIndex > -1 Then
                            RT(Me.IDIndex) = Flu.Identifiant
                        End If
                        If mIDOriIndex > -1 Then
                            RT(mIDOriIndex) = Flu.IDOri
                        End If
                        If mIDDestIndex > -1 Then
                            RT(mIDDestIndex) = Flu.IDDest
                        End If
                        Vs.SetValues(RT)

                        TMP.RempliTab(Vs, True)
                    Next
                    TMP.RempliFin()
                    Me.TableSELRAZO.CloseTable()
                    System.IO.File.Copy(Fichier, Path, True)
                    System.IO.File.Delete(Fichier)
                    Return True
                Else
                    Return CreerTableSELRAZO(Path, True)
                End If
            Else
                Return CreerTableSELRAZO(Path, True)
            End If
        End Function
#End Region

#Region "Sauver"
        ''' <summary>
        ''' Asks the user for a destination, writes the .msh file and a matching .selrazo table,
        ''' then points the layer at the new files and redraws it. Errors raised inside are shown as
        ''' a warning rather than thrown.
        ''' </summary>
        Public Overrides Sub SaveAs(NomGR As String, ParentCarte As MyCartes, IsOpenPTS As Boolean, IsReInitialise As Boolean)
            Dim SCD As New Windows.Forms.Librairies.SaveFile
            SCD.NomFichier = NomGR
            SCD.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
            SCD.IsValideNameCouche = True
            If SCD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim NomFichierSMIF As String = SCD.FileNameWithoutExtension
                Dim MSHW As New Selrazo.Carte.Formats.MSH.MyMIGtoMSH 'sortie (table MIF ou SMIF) (modification de la couche)
                Try
                    ' The fifth argument to Save is True exactly when the positions have just been
                    ' renumbered 1..Count (all drawn, no table, or no table file). It is False
                    ' when an existing or rebuilt .selrazo is placed beside the output.
                    If Me.IsDessine Then
                        If Me.IsAllDessine Then
                            For i As Integer = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        Else
                            ' When IsDessine is set but IsAllDessine is not, and the table file
                            ' exists, the table at the destination is rebuilt from the flows. If
                            ' RecreerTableSELRAZO returns False, the old file is copied as it is.
                            If Me.TableSELRAZO IsNot Nothing Then
                                If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                                    For i As Integer = 0 To Me.Count - 1
                                        Me(i).IndexPostionDansFichier = i + 1
                                    Next
                                    MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                                Else
                                    If Not Me.RecreerTableSELRAZO(NomFichierSMIF & ".selrazo") Then
                                        System.IO.File.Copy(Me.TableSELRAZO.Fichier, NomFichierSMIF & ".selrazo", True)
                                    End If
                                    MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                                End If
                            Else
                                For i As Integer = 0 To Me.Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            End If
                        End If
                    Else
                        If Me.TableSELRAZO IsNot Nothing Then
                            If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                                For i As Integer = 0 To Me.Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                            Else
                                ' When IsDessine is not set, the table file is copied only if the
                                ' destination differs from it, compared without regard to case, so
                                ' saving under the same name does not copy a file onto itself.
                                If Me.TableSELRAZO.Fichier.ToLower <> NomFichierSMIF.ToLower & ".selrazo" Then
                                    System.IO.File.Copy(Me.TableSELRAZO.Fichier, NomFichierSMIF & ".selrazo", True)
                                End If
                                MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            For i As Integer = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            MSHW.Save(NomFichierSMIF, Me, ParentCarte.Projection, ParentCarte.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If

                    ' The layer switches to the new table only if a table file now exists at the
                    ' destination. IsReInitialise also selects the new group in the map control's
                    ' panel and rebinds its data.
                    If System.IO.File.Exists(NomFichierSMIF & ".selrazo") Then
                        Me.SetDessine(False)
                        'Mise à jour de la couche avec le nouveau fichier
                        Me.PathTableSELRAZO = NomFichierSMIF & ".selrazo"
                        Me.TableSELRAZO = New Selrazo.Data.MyTable()
                        Me.TableSELRAZO.Fichier = NomFichierSMIF & ".selrazo"
                        'Mise à jour de la cartecontrol
                        If IsReInitialise Then
                            ParentCarte.CarteControl.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Flux.ToString
                            ParentCarte.CarteControl.mPanelDC.NomGroupe.Text = NomGR
                            ParentCarte.CarteControl.DataBind(False)
                        End If
                    End If
                    ' The sources are closed before FichierSourceMSH changes, because ClosePTS
                    ' disposes the reader only while the file the field names still exists. They
                    ' are then reopened on the new file for the redraw.
                    If System.IO.File.Exists(SCD.FileName) Then
                        ClosePTS()
                        ClosePTSItems()
                        Me.FichierSourceMSH = SCD.FileName
                        Me.SetDessine(False)

                        OpenPTS()
                        OpenPTSItems()

                        Me.RedrawFlux()
                        Me.RedrawEtiquettes()
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()

                    End If
                Catch ex As Exception
                    Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Saves the layer beside Path without a dialog, handling the table the same way as SaveAs.
        ''' Path must contain a dot, since it is cut at the last one: data\flux.msh gives data\flux.
        ''' A path without a dot makes Substring throw before the Try block is reached.
        ''' </summary>
        Public Overrides Sub SauverMSH(ByVal Path As String)
            If Me.oC Is Nothing Then Exit Sub
            Dim NomFichierSMIF As String = Path.Substring(0, Path.LastIndexOf("."))
            Dim MSHW As New Selrazo.Carte.Formats.MSH.MyMIGtoMSH 'sortie (table MIF ou SMIF) (modification de la couche)
            Try
                If Me.IsDessine Then
                    If Me.IsAllDessine Then
                        For i As Integer = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    Else
                        If Me.TableSELRAZO IsNot Nothing Then
                            If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                                For i As Integer = 0 To Me.Count - 1
                                    Me(i).IndexPostionDansFichier = i + 1
                                Next
                                MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                            Else
                                If Not RecreerTableSELRAZO(NomFichierSMIF & ".selrazo") Then
                                    System.IO.File.Copy(Me.TableSELRAZO.Fichier, NomFichierSMIF & ".selrazo", True)
                                End If
                                MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                            End If
                        Else
                            For i As Integer = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                        End If
                    End If
                Else
                    If Me.TableSELRAZO IsNot Nothing Then
                        If Not System.IO.File.Exists(Me.TableSELRAZO.Fichier) Then
                            For i As Integer = 0 To Me.Count - 1
                                Me(i).IndexPostionDansFichier = i + 1
                            Next
                            MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                        Else
                            If Me.TableSELRAZO.Fichier.ToLower <> NomFichierSMIF.ToLower & ".selrazo" Then
                                System.IO.File.Copy(Me.TableSELRAZO.Fichier, NomFichierSMIF & ".selrazo", True)
                            End If
                            MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, False, IsOpenPTS)
                        End If
                    Else
                        For i As Integer = 0 To Me.Count - 1
                            Me(i).IndexPostionDansFichier = i + 1
                        Next
                        MSHW.Save(NomFichierSMIF, Me, oC.Projection, oC.OrigineBounds, True, IsOpenPTS)
                    End If
                End If
                ' FichierSourceMSH moves to the new .msh only when the current source file no
                ' longer exists. The new table object is closed right after it is pointed at its
                ' file.
                If System.IO.File.Exists(NomFichierSMIF & ".selrazo") Then
                    Me.SetDessine(False)
                    'Mise à jour de la couche avec le nouveau fichier
                    If Not System.IO.File.Exists(Me.FichierSourceMSH) AndAlso System.IO.File.Exists(NomFichierSMIF & ".msh") Then
                        Me.FichierSourceMSH = NomFichierSMIF & ".msh"
                    End If
                    Me.PathTableSELRAZO = NomFichierSMIF & ".selrazo"
                    Me.TableSELRAZO = New Selrazo.Data.MyTable()
                    Me.TableSELRAZO.Fichier = NomFichierSMIF & ".selrazo"
                    Me.TableSELRAZO.CloseTable()
                End If
            Catch ex As Exception
                Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Exports the selected flows to Pref.selrazo and Pref.msh through a temporary MyFlux that
        ''' takes this layer's variables, projection and source file. Selection entries are row
        ''' indices starting at 0. Each flow that is added gets the temporary layer as its Parent,
        ''' and its attribute row is read at its own file position.
        ''' </summary>
        Public Overrides Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As Selrazo.Config.Index.MyRowIDArray)
            If ArrayIndexSelection.Count > 0 Then 'DOIT ETRE DEJA CREE A PARTIR DU TABL SELRAZO
                If TableSELRAZO IsNot Nothing Then
                    Dim IA As New MyFlux
                    IA.oC = oC
                    IA.TableSELRAZO = New Selrazo.Data.MyTable()
                    IA.TableSELRAZO.Fichier = Pref & ".selrazo"
                    'mets les definitions de variable du create.sql du fichier source
                    Dim Vs As MyVariables = Me.TableSELRAZO.VariablesAttributs()
                    IA.TableSELRAZO.InitTab(Vs)
                    IA.FichierSourceMSH = Me.FichierSourceMSH
                    IA.Projection = Me.Projection

                    For i As Integer = 0 To ArrayIndexSelection.Count - 1 'Construction fichier SELRAZO +
                        ' With N rows in the table, index N - 1 is kept and any index of N or more
                        ' is skipped; an index for which Item returns Nothing is skipped too.
                        If ArrayIndexSelection(i) + 1 > Me.TableSELRAZO.N Then
                            Continue For
                        End If
                        Dim Flu As MyFlu = Me.Item(ArrayIndexSelection(i))
                        If Flu IsNot Nothing Then
                            Flu.Parent = IA
                            IA.Add(Flu)
                            ' met ses tables dans le create.sql de SELRAZO
                            Dim RT() As String = Me.TableSELRAZO.RecupLigneTexte(Flu.IndexPostionDansFichier)
                            Vs.SetValues(RT)
                            IA.TableSELRAZO.RempliTab(Vs, True)
                        End If
                    Next

                    IA.TableSELRAZO.RempliFin()
                    IA.TableSELRAZO.CloseTable()
                    Me.TableSELRAZO.CloseTable()
                    IA.SauverMSH(Pref & ".msh")
                End If
            End If
        End Sub

#End Region

        Public Overrides Sub RedrawIABase()
            RedrawFlux()
        End Sub
        ''' <summary>
        ''' Redraws the flows, labels and diagrams. With MovableOnly, the layer legend, diagram
        ''' legend and reports are left as they are.
        ''' </summary>
        Friend Overrides Sub ReDrawIA(MovableOnly As Boolean)
            RedrawIABase()
            RedrawEtiquettes()
            RedrawDiagrammes()
            If MovableOnly Then Exit Sub
            RedrawLegende()
            RedrawLegendeDiagrammes()
            RedrawRapports()
        End Sub
        ''' <summary>
        ''' Full redraw. An empty layer removes its bitmap layers instead of drawing. The shared
        ''' layer legend is redrawn only when something was drawn and legends are enabled; otherwise
        ''' its bitmap is removed.
        ''' </summary>
        Friend Overrides Sub ReDrawIA()
            If oC IsNot Nothing Then
                oC.mListeCouches.SetParentCarte(oC)
                Dim DrawFlu As Boolean
                Dim RG As Region
                If oC.mListeCouches.IsDrawOnlyIntersect Then
                    RG = oC.GetRegion
                End If

                Dim CouchePoint As String = NomCouche.ToUpper
                If Me.Count > 0 Then
                    DrawFlu = True
                    ReDrawIA(False)
                Else
                    RemoveCalques()
                End If
                If DrawFlu And oC.mListeCouches.IsLegend Then
                    oC.mListeCouches.RedrawLegende()
                Else
                    oC.ListeBMP.Remove(("LEGENDE DES COUCHES").ToUpper)
                End If
                If RG IsNot Nothing Then RG.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Draws every flow into the bitmap layer named by GetCalquesBase, one tile at a time, and
        ''' saves each tile into that layer. With a quadtree, each tile queries the index again;
        ''' without one, each tile tests the flow bounds collected beforehand. An empty layer has
        ''' its bitmap layers removed instead.
        ''' </summary>
        Private Sub RedrawFlux()
            If oC Is Nothing Then Exit Sub
            oC.mListeCouches.SetParentCarte(oC)
            Dim RG As Region
            ' When drawing is limited to the intersection, the map region is fetched once and, for
            ' each tile, narrowed to the background's rounded rectangle before it clips the tile.
            If oC.mListeCouches.IsDrawOnlyIntersect Then
                RG = oC.GetRegion
            End If
            Dim CouchePoint As String = NomCouche.ToUpper
            '******************* CALQUE FLUX
            Dim CalqueFlux As String = GetCalquesBase()(0)
            If Me.Count > 0 Then
                If Not (oC.ListeBMP.Contains(CalqueFlux)) Then
                    oC.ListeBMP.Add(CalqueFlux, New MyBMPCalque(True, Me, mOpacite))
                End If
                'Découpage de la fenêtre en deux => Dessin du contenu des calques dans un bitmap
                Dim ListRectReaux As New List(Of MyRectangleF)
                Dim Objects As List(Of IQuadObject)
                Dim FW_Reel As New MyRectangleF(0, 0, oC.mWidth, oC.mHeight)
                Dim FW_Reel2 As MyRectangleF = oC.GetReelBoundsFromPTPBox(FW_Reel.ToRectangleF)
                Me.OpenPTS()
                ' With a quadtree, only the flows in the visible real area are opened, one by one,
                ' and they are closed the same way after the tiles. Without one, all items are
                ' opened together by OpenPTSItems and closed by ClosePTSItems.
                If Me.TreeQuadIndex IsNot Nothing Then
                    Objects = Me.TreeQuadIndex.Query(FW_Reel2)
                    For i As Integer = 0 To Objects.Count - 1
                        Dim F As MyFlu = Objects(i)
                        F.OpenPTS()
                        Dim RF As MyRectangleF = F.Bounds
                        ListRectReaux.Add(RF)
                    Next
                Else : Me.OpenPTSItems()
                    Objects = New List(Of IQuadObject)
                    For i As Integer = 0 To Me.Count - 1
                        Dim F As MyFlu = Me(i)
                        Objects.Add(F)
                        Dim RF As MyRectangleF = F.Bounds
                        ListRectReaux.Add(RF)
                    Next
                End If
                oC.onProgressInfoText("Dessin du flux :" & CouchePoint)
                ' GetNbImages splits the map's pixel size into tiles, and GetBoundsImage gives the
                ' pixel rectangle of each tile.
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For ImageIndex As Integer = 1 To NbImages
                    oC.onPerformStep()
                    Dim BoundsImg As Rectangle = MyBMPCalques.GetBoundsImage(ImageIndex, oC.mWidth, oC.mHeight)
                    Dim ReelImageBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(BoundsImg)
                    Dim BMP As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                    oC.onProgressInfoText("Dessin du flux :" & CouchePoint & " " & ImageIndex.ToString)
                    BMP.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    ' ModeExport is on only while the tile is being drawn and is switched off
                    ' before the bitmap is saved.
                    Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim G2 As Graphics = Graphics.FromImage(BMP)
                    ' The map transform is shifted by the tile's origin so that pixel (0, 0) of
                    ' the tile is map pixel (X, Y): a flow at map pixel x = 1030 lands at x = 6 in
                    ' a tile that starts at 1024.
                    Dim M As Drawing2D.Matrix = oC.GetTransformMatrix()
                    M.Translate(-BoundsImg.X, -BoundsImg.Y, MatrixOrder.Append)
                    G2.Transform = M
                    G2.Clear(Color.Transparent)
                    If oC.mListeCouches.IsDrawOnlyIntersect Then
                        RG.Intersect(oC.mBackGround.GetRoundedReelRect)
                        G2.SetClip(RG, CombineMode.Intersect)
                    End If
                    If Me.TreeQuadIndex IsNot Nothing Then
                        Dim LstFlu As List(Of IQuadObject)
                        LstFlu = Me.TreeQuadIndex.Query(ReelImageBounds)
                        For i As Integer = 0 To LstFlu.Count - 1
                            Dim Flu As MyFlu = LstFlu(i)
                            Flu.Draw(G2, True)
                        Next
                    Else
                        For i As Integer = 0 To Objects.Count - 1
                            Dim F As MyFlu = Objects(i)
                            ' A flow whose ends share an X or a Y has bounds of no width or height, which meet no
                            ' tile by IntersectWith: it is drawn in each tile, as MyFlu.IsDrawable lets it.
                            If ListRectReaux(i).IsEmpty OrElse ReelImageBounds.IntersectWith(ListRectReaux(i)) Then
                                F.Draw(G2, True)
                            End If
                        Next
                    End If
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    G2.Dispose()
                    ' Tiles are numbered from 1 in the loop but stored from index 0.
                    oC.SaveCalque(BMP, CalqueFlux, ImageIndex - 1)
                    BMP.Dispose()
                Next
                If Me.TreeQuadIndex IsNot Nothing Then
                    For i As Integer = 0 To Objects.Count - 1
                        Dim F As MyFlu = Objects(i)
                        F.ClosePTS()
                    Next
                Else : Me.ClosePTSItems()
                End If
                Me.ClosePTS()
            Else
                RemoveCalques()
            End If
            If RG IsNot Nothing Then RG.Dispose()
            ' The layer legend is redrawn whether or not the layer had flows to draw.
            oC.mListeCouches.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Holds one name, FLUX followed by the upper-case layer name, or no name when the layer
        ''' has none; RedrawFlux draws into the first entry.
        ''' </summary>
        Public Overrides Function GetCalquesBase() As List(Of String)
            Dim Ls As New List(Of String)
            If NomCouche = Nothing Then Return Ls
            Ls.Add(("FLUX " & NomCouche.ToUpper))
            Return Ls
        End Function

        Public Overrides Function GetCalqueLegendeAnalyse() As String
            Return ("ANALYSE DES FLUX " & NomCouche.ToUpper)
        End Function
        Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
            Return ("ANALYSE DES FLUX HISTO " & NomCouche.ToUpper)
        End Function
        Public Overrides Function GetCalqueLegendeDiagramme() As String
            Return ("FLUX " & NomCouche.ToUpper)
        End Function

        Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
            Return ("FLUX GRAPH " & NomCouche.ToUpper)
        End Function

        ''' <summary>
        ''' Reports are drawn on each tile with only a translation, so they are placed in map pixels
        ''' rather than real coordinates, and each report is drawn only when the zoom lies within
        ''' the layer's limits.
        ''' </summary>
        Public Overrides Sub RedrawRapports()
            If oC Is Nothing Then Exit Sub
            oC.mListeCouches.SetParentCarte(oC)
            RapportStatistiques.SetParentCarte(oC, Me)
            Dim CouchePoint As String = NomCouche.ToUpper
            If RapportStatistiques.Count > 0 Then
                If Not oC.ListeBMP.Contains(("RAPPORT STAT DES FLUX".ToUpper & " " & CouchePoint)) Then
                    oC.ListeBMP.Add(("RAPPORT STAT DES FLUX".ToUpper & " " & CouchePoint), New MyBMPCalque(False, Nothing))
                End If
                oC.onProgressInfoText("Dessin du rapport statistique des flux :" & CouchePoint)
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)
                For ImageIndex As Integer = 1 To NbImages
                    oC.onPerformStep()
                    Dim BoundsImg As Rectangle = MyBMPCalques.GetBoundsImage(ImageIndex, oC.mWidth, oC.mHeight)

                    Dim BMP As New Bitmap(BoundsImg.Width, BoundsImg.Height)
                    oC.onProgressInfoText("Dessin du rapport statistique des flux :" & ImageIndex.ToString)
                    BMP.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)

                    Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim G2 As Graphics = Graphics.FromImage(BMP)

                    G2.TranslateTransform(-BoundsImg.X, -BoundsImg.Y)

                    G2.Clear(Color.Transparent)

                    Dim ID As String
                    For Each Graph As MyRapportStatistique In Me.RapportStatistiques
                        ID = Graph.ID.ToUpper
                        If IsDrawableZoom() Then
                            Graph.Draw(G2)
                        End If
                    Next
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    G2.Dispose()

                    oC.SaveCalque(BMP, ("RAPPORT STAT DES FLUX".ToUpper & " " & CouchePoint), ImageIndex - 1)
                    BMP.Dispose()
                Next
            Else
                oC.ListeBMP.Remove(("RAPPORT STAT DES FLUX").ToUpper & " " & CouchePoint)
            End If
        End Sub

        ''' <summary>
        ''' Unlike the overload below, this one recomputes statistics first and draws each flow with
        ''' the second argument True.
        ''' </summary>
        Public Overrides Sub Draw(g As System.Drawing.Graphics)
            If IsDrawableZoom() Then
                CalculeSTATS()
                Me.OpenPTS()
                For Each F As MyFlu In Me
                    F.Draw(g, True)
                Next
                Me.ClosePTS()
            End If
        End Sub

        Public Overrides Sub Draw(g As System.Drawing.Graphics, RealScreenBounds As System.Drawing.RectangleF)
            If IsDrawableZoom() Then
                Me.OpenPTS()
                For Each F As MyFlu In Me
                    F.Draw(g, RealScreenBounds)
                Next
                Me.ClosePTS()
            End If
        End Sub

        ''' <summary>
        ''' Clears the label flag of every flow, then sets it again only for the flows that the
        ''' label index LQE(ID) reports inside the image bounds, and draws their labels. Outside the
        ''' zoom limits every flag stays False. The Row of each indexed object is used as the flow's
        ''' position in this collection.
        ''' </summary>
        Public Overrides Sub DrawEtiquettes(g As System.Drawing.Graphics, ID As String, RealScreenBounds As System.Drawing.RectangleF, BoundsImage As System.Drawing.Rectangle)
            For Each Flu As MyFlu In Me
                Flu(ID) = False
            Next
            If IsDrawableZoom() Then
                Me.OpenPTS()
                Dim LOb As List(Of IQuadObject) = Me.LQE(ID).Query(New MyRectangleF(BoundsImage.X, BoundsImage.Y, _
                      BoundsImage.Width, BoundsImage.Height))
                For i As Integer = 0 To LOb.Count - 1
                    Dim Flu As MyFlu = Me(LOb(i).Row)
                    Flu(ID) = True
                    Flu.DrawEtiquette(g, ID, RealScreenBounds)
                Next
                Me.ClosePTS()
            End If
        End Sub

        ''' <summary>
        ''' Drawable when ZoomFactor * 100 lies strictly between the two limits: at a ZoomFactor of
        ''' 1.5 the test value is 150, so a lower limit of 150 hides the layer while 149 shows it.
        ''' With no map the layer is always drawable.
        ''' </summary>
        Public Overrides Function IsDrawableZoom() As Boolean
            If oC Is Nothing Then Return True
            If (oC.ZoomFactor * 100 < ZoomLimiteSup) And (oC.ZoomFactor * 100 > ZoomLimiteInf) Then Return True
            Return False
        End Function

#Region "Methodes Internes"

        ''' <summary>
        ''' A Point end opens nothing here. A Polygone or Reseau end opens its named layer only when
        ''' that name is in the map's layer list.
        ''' </summary>
        Private Sub OpenPtsOri()
            Select Case TypeDeFluORI
                Case Fonctions.TypeDeParent.Carte
                    oC.OpenPTS()
                Case Fonctions.TypeDeParent.Point
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mListeCouches.CleExiste(Me.GRORI) = False Then Exit Sub
                    oC.mListeCouches(Me.GRORI).OpenPTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mListeCouches.CleExiste(Me.GRORI) = False Then Exit Sub
                    oC.mListeCouches(Me.GRORI).OpenPTS()
            End Select
        End Sub

        Private Sub OpenPtsDest()
            Select Case TypeDeFluDEST
                Case Fonctions.TypeDeParent.Carte
                    oC.OpenPTS()
                Case Fonctions.TypeDeParent.Point
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mListeCouches.CleExiste(Me.GRDEST) = False Then Exit Sub
                    oC.mListeCouches(Me.GRDEST).OpenPTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mListeCouches.CleExiste(Me.GRDEST) = False Then Exit Sub
                    oC.mListeCouches(Me.GRDEST).OpenPTS()
            End Select
        End Sub

        ''' <summary>
        ''' Mirrors OpenPtsOri, so each source it opened is closed by the same rule.
        ''' </summary>
        Private Sub ClosePtsOri()
            Select Case TypeDeFluORI
                Case Fonctions.TypeDeParent.Carte
                    oC.ClosePTS()
                Case Fonctions.TypeDeParent.Point
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mListeCouches.CleExiste(Me.GRORI) = False Then Exit Sub
                    oC.mListeCouches(Me.GRORI).ClosePTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mListeCouches.CleExiste(Me.GRORI) = False Then Exit Sub
                    oC.mListeCouches(Me.GRORI).ClosePTS()
            End Select
        End Sub

        Private Sub ClosePtsDest()
            Select Case TypeDeFluDEST
                Case Fonctions.TypeDeParent.Carte
                    oC.ClosePTS()
                Case Fonctions.TypeDeParent.Point
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mListeCouches.CleExiste(Me.GRDEST) = False Then Exit Sub
                    oC.mListeCouches(Me.GRDEST).ClosePTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mListeCouches.CleExiste(Me.GRDEST) = False Then Exit Sub
                    oC.mListeCouches(Me.GRDEST).ClosePTS()
            End Select
        End Sub

#End Region

        ''' <summary>
        ''' Adds to the base clone the pen settings, the end types and group names, the key columns
        ''' and the zoom limits, then adds a clone of each flow through AddMSH.
        ''' </summary>
        Public Overrides Function Clone() As MyCoucheFactory
            Dim That As MyFlux = CType(MyBase.Clone, MyFlux)
            That.DashCap = DashCap
            That.DashStyle = DashStyle
            That.LineJoin = LineJoin
            That.StartCap = StartCap
            That.EndCap = EndCap

            That.IsValeur = IsValeur
            That.GRORI = GRORI
            That.TypeDeFluORI = TypeDeFluORI
            That.GRDEST = GRDEST
            That.TypeDeFluDEST = TypeDeFluDEST
            That.mIDOriIndex = mIDOriIndex
            That.mIDDestIndex = mIDDestIndex
            That.mZoomLimiteInf = mZoomLimiteInf
            That.mZoomLimiteSup = mZoomLimiteSup
            For Each Flu As MyFlu In Me
                That.AddMSH(Flu.Clone, False, False)
            Next
            Return That
        End Function

        ''' <summary>
        ''' Disposes each flow and then closes the attribute table, if there is one.
        ''' </summary>
        Public Overrides Sub Dispose()
            For Each Flu As MyFlu In Me
                Flu.Dispose()
            Next
            If Me.TableSELRAZO IsNot Nothing Then Me.TableSELRAZO.CloseTable()
        End Sub

#Region "Les 5 pour options du calque"

        ''' <summary>
        ''' Six entries, numbered 0 to 5, matching the cases handled by CalqueOptionName,
        ''' CalqueSetOption and CalqueOptionVignette.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Base.Divers.ICalque.CalqueNbOption
            Return 6
        End Function

        ''' <summary>
        ''' An index outside 0..5 returns Nothing.
        ''' </summary>
        Public Function CalqueOptionName(Index As Integer) As String Implements Base.Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    Return "Générales"
                Case 1
                    Return "Opacité (" & mOpacite.ToString & " %)"
                Case 2
                    Return "Flèches"
                Case 3
                    Return "Etiquettes"
                Case 4
                    Return "Discrétisation"
                Case 5
                    Return "Légende"
            End Select
        End Function

        ''' <summary>
        ''' Each option opens its own dialog and redraws only what that dialog affects, and a
        ''' cancelled dialog redraws nothing. Option 3 leaves any redrawing to SetEtiquettes.
        ''' </summary>
        Public Sub CalqueSetOption(Index As Integer) Implements Base.Divers.ICalque.CalqueSetOption
            Select Case Index
                Case 0
                    If Me.SetProprietes Then
                        'Recalcul des cartes
                        Me.RedrawFlux()
                        Me.RedrawEtiquettes()
                        'Redessin des cartes
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 1
                    If Me.SetOpacite() Then
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 2
                    If Me.Fleche.SetFlecheSimple() Then
                        Me.ChangeProprietesItems()
                        Me.RedrawFlux()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 3
                    Me.SetEtiquettes(True)
                Case 4
                    If Me.SetClasseQuartile() Then
                        Me.RedrawFlux()
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
                Case 5
                    If Me.Intervals.SetLegende() Then
                        Me.RedrawLegende()
                        Me.oC.RedrawBMPFinal()
                        Me.oC.Invalidate()
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Récupère la vignette du bouton par défaut
        ''' </summary>
        ''' <param name="Index">Index dans le tableau des vignettes</param>
        ''' <param name="W">Width of the Button</param>
        ''' <param name="H">Height of the Button</param>
        Public Function CalqueOptionVignette(Index As Integer, W As Short, H As Short) As Bitmap Implements Base.Divers.ICalque.CalqueOptionVignette
            ' The drawing area is 4 pixels narrower than the button. Option 2 shows a rectangle
            ' filled with the arrow's interior instead of a symbol.
            Dim BMP As New Bitmap(W, H)
            Dim G As Graphics = Graphics.FromImage(BMP)
            G.Clear(Color.Transparent)
            Dim R As New RectangleF(0, 0, W - 4, H)
            Select Case Index
                Case 0
                    Config.Symboles.MySymbole.DrawMIS(G, "Flux", True, R)
                Case 1
                    Config.Symboles.MySymbole.DrawMIS(G, "Loupe", True, R)
                Case 2
                    Dim GP As New Drawing2D.GraphicsPath
                    GP.AddRectangle(R)
                    Me.Fleche.Interieur.Draw(G, GP)
                    GP.Dispose()
                Case 3
                    Config.Symboles.MySymbole.DrawMIS(G, "Texte", True, R)
                Case 4
                    Config.Symboles.MySymbole.DrawMIS(G, "Discretisation", True, R)
                Case 5
                    Config.Symboles.MySymbole.DrawMIS(G, "Legende", True, R)
            End Select
            G.Dispose()
            Return BMP
        End Function

        ''' <summary>
        ''' A 36-pixel header plus 16 pixels per option: 36 + 16 * 6 = 132.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements Base.Divers.ICalque.CalqueHeight
            Return 36 + 16 * CalqueNbOption()
        End Function
        Public Function CalqueOptionHeight() As Short Implements Base.Divers.ICalque.CalqueOptionHeight
            Return 16
        End Function

        ''' <summary>
        ''' Inverse of the layout in CalqueHeight: x from 36 to 51 gives 0, and 60 gives Int(24 /
        ''' 16) = 1. Int rounds down, so x = 30 gives -1 and every position inside the header gives
        ''' a negative index.
        ''' </summary>
        Public Function CalqueIndexFromX(x As Short) As Short Implements Base.Divers.ICalque.CalqueIndexFromX
            Return Int((x - 36) / 16)
        End Function
#End Region
    End Class
End Namespace
