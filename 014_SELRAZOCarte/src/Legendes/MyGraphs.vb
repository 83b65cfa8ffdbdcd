' Keeps one diagram per supplementary variable of a map layer, keyed by the variable name, and
' draws, hit-tests, saves and restores them as a group. A SetParentCarte overload attaches the
' collection to the map and to one layer (cities, networks, polygons, circles, flows or any
' attributable source). It then empties the collection, colours the variables from the named
' colour scheme, pools their values into Stat and calls Add for each one. Add copies the shared
' type, map, bounds and variables into the new diagram and adds a matching legend entry. Drawing
' goes through GetOrderDraw so taller diagrams are painted first, GetXML and SetXML round-trip the
' settings, and the ICalque members expose two legend options.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Utilities.Schemas
Imports System.Xml
Imports System.Xml.XPath
Imports System.Runtime.Serialization

Namespace Legendes
''' <summary>
''' The dictionary holds MyGraph values under string keys, the variable names; the layer references
''' below are marked not to be serialised and are only set by SetParentCarte.
''' </summary>
<Serializable()> _
Public Class MyGraphs
    Inherits DictionaryBase
    Implements ICloneable, IDisposable, ISerializable, SELRAZO.Carte.Base.Divers.ICalque 'Stocke les objets MyGraph

    ''' <summary>
    ''' Replaced by the layer's supplementary variables in SetParentCarte; Add clones it into each
    ''' new diagram, or takes a clone of the diagram's own set while it is still empty.
    ''' </summary>
    Public Vars As New MyVariables                                                    'Les variables supplémentaires utilisées
    ''' <summary>
    ''' Cleared once per SetParentCarte call and then fed every variable's values, so it pools all
    ''' variables rather than one.
    ''' </summary>
    Public Stat As New MyStat                                                           'La statistique permettant de discrétiser

    'Les espaces auquels sont attachés les graphes
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public Oc As MyCartes
    ''' <summary>
    ''' Each reference is set only by its own SetParentCarte overload and none is reset by the
    ''' others; the matching Draw method exits while its reference is Nothing.
    ''' </summary>
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public OV As MyVilles
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public ORs As MyReseaux
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public OP As MyPolygones
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public OCs As MyCercles
    <NonSerialized(), SELRAZO.Carte.Base.NonSerialisable()> Public OFl As MyFlux

    'La légende
    Public Bounds As MyRectangleF
    ''' <summary>
    ''' One entry per diagram, added by Add and rebuilt by ReinitialisationLegende and DrawLegende.
    ''' </summary>
    Public mLegend As New MyLegends                                                     '...sa propre légende

    ''' <summary>
    ''' Copied into each diagram by Add; it also decides which value legend DrawGraphLegende builds.
    ''' </summary>
    Public mType As MyGraph.TypeDiagramme = MyGraph.TypeDiagramme.Disques
    ''' <summary>
    ''' Name passed to MySchemaCouleurs.Open; variable i takes the i-th colour of that scheme.
    ''' </summary>
    Public SchemaCouleur As String = "RVB"

    'Liste des éléments composant la légende des graphes : disques de rayon proportionnel...
    Public mGraphLegend As New MyGraphDiagrammeLegend

    ''' <summary>
    ''' Sets the shape legend to the diagram kind, with the same "&amp;label" text for its first,
    ''' middle and last entries; the serialisation constructor calls this too, so these defaults
    ''' exist before stored values are applied.
    ''' </summary>
    Sub New()
        mLegend.mType = MyLegends.TypeDeLegende.Diagrammes
        mLegend.FirstMacroTexte = "&label"
        mLegend.MacroTexte = "&label"
        mLegend.LastMacroTexte = "&label"
    End Sub

    ''' <summary>
    ''' Builds the Graphs element at depth niveau, optionally preceded by the XML declaration and a
    ''' blank line. With diagrams it writes Type, SchemaCouleur, both legends at depth niveau + 1
    ''' and only the supplementary variables. With none it writes an empty element indented by
    ''' niveau tabs, e.g. niveau 2 gives two tabs before "&lt;Graphs /&gt;".
    ''' </summary>
    Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
        Dim mb As New System.Text.StringBuilder
        Dim sTabFirst As String = "", sTab As String
        For j As Integer = 1 To niveau
            sTabFirst &= vbTab
        Next
        sTab = sTabFirst & vbTab

        If IsHeader = True Then
            mb.Append("<?xml version='1.0' encoding='UTF-8'?>")
            mb.Append(vbCrLf)
            mb.Append(vbCrLf)
        End If

        ' True as soon as one diagram exists, so an empty collection skips type, scheme and
        ' legends entirely.
        If Me.HasGraphs = True Then
            SELRAZO.Config.MyXML.SetBaliseOuvre(mb, niveau, "Graphs")

            SELRAZO.Config.MyXML.SetBalise(mb, niveau + 1, "Type", mType.ToString)
            SELRAZO.Config.MyXML.SetBalise(mb, niveau + 1, "SchemaCouleur", SchemaCouleur.ToString)

            mb.Append(mLegend.GetXML(False, niveau + 1) & vbCrLf)

            mb.Append(mGraphLegend.GetXML(False, niveau + 1) & vbCrLf)

            For j As Integer = 0 To Vars.Count - 1
                If Vars(j).IsVariableSupplementaire = True Then
                    mb.Append(Vars(j).GetXML(False, niveau + 1) & vbCrLf)
                End If
            Next

            SELRAZO.Config.MyXML.SetBaliseFerme(mb, niveau, "Graphs")
        Else
            mb.Append(sTabFirst & "<Graphs />" & vbCrLf)
        End If

        Return mb.ToString
    End Function

    ''' <summary>
    ''' Reads a Graphs element back; each child is optional and a missing one keeps the current
    ''' value. Graph nodes are matched to variables by their Nom attribute, so a node naming a
    ''' variable absent from Vars is ignored; Vars must therefore be filled first, e.g. by
    ''' SetParentCarte.
    ''' </summary>
    Sub SetXML(ByVal It As XPathNodeIterator)
        Dim sIt As XPathNodeIterator

        sIt = It.Current.Select("Type")
        If sIt.MoveNext = True Then
            ' Enum.Parse throws on a name that is not a TypeDiagramme member, so an unknown type
            ' stops the read here.
            mType = [Enum].Parse(GetType(MyGraph.TypeDiagramme), sIt.Current.Value)
        End If
        sIt = It.Current.Select("SchemaCouleur")
        If sIt.MoveNext = True Then
            SchemaCouleur = sIt.Current.Value
        End If

        sIt = It.Current.Select("Legendes")
        If sIt.MoveNext = True Then mLegend.SetXML(sIt)

        sIt = It.Current.Select("GraphLegende")
        If sIt.MoveNext = True Then mGraphLegend.SetXML(sIt)

        sIt = It.Current.Select("Graph")
        Dim Nom As String
        While sIt.MoveNext = True
            Nom = sIt.Current.GetAttribute("Nom", "")
            Dim Var As MyVariable = Vars.Variable(Nom)
            If Var Is Nothing = False Then
                Var.SetXML(sIt)
            End If
        End While
    End Sub

    ''' <summary>
    ''' Applies the style of another Graphs element to this collection, whose variables may carry
    ''' other names, so Graph nodes are matched by position. The k-th Graph node goes to the k-th
    ''' supplementary variable, and i keeps the search from reusing one. Example: Vars = [A sup, B
    ''' not sup, C sup] with two Graph nodes gives A the first and C the second; a third node finds
    ''' no variable and is skipped.
    ''' </summary>
    Sub SetXMLStyle(ByVal It As XPathNodeIterator)
        Dim sIt As XPathNodeIterator

        sIt = It.Current.Select("Type")
        If sIt.MoveNext = True Then
            mType = [Enum].Parse(GetType(MyGraph.TypeDiagramme), sIt.Current.Value)
        End If

        sIt = It.Current.Select("SchemaCouleur")
        If sIt.MoveNext = True Then
            SchemaCouleur = sIt.Current.Value
        End If

        sIt = It.Current.Select("Legendes")
        ' Uses the legend's style reader here, where SetXML calls its full reader.
        If sIt.MoveNext = True Then mLegend.SetXMLStyle(sIt)

        sIt = It.Current.Select("GraphLegende")
        If sIt.MoveNext = True Then mGraphLegend.SetXML(sIt)

        Dim i As Integer = 0
        Dim Var As MyVariable
        Dim j As Integer

        sIt = It.Current.Select("Graph")
        While sIt.MoveNext = True
            For j = i To Vars.Count - 1
                Var = Vars(j)
                If Var.IsVariableSupplementaire = True Then
                    Var.SetXML(sIt)
                    i = j + 1
                    Exit For
                End If
            Next
        End While
    End Sub

    ''' <summary>
    ''' Returns Nothing for an unknown key instead of throwing. The setter stores the value as
    ''' given, without the type, map, variable and legend setup that Add performs.
    ''' </summary>
    Default Public Property Item(ByVal Cle As String) As MyGraph
        Get
            If Me.Dictionary.Contains(Cle) Then Return CType(Me.Dictionary(Cle), MyGraph)
            Return Nothing
        End Get
        Set(ByVal value As MyGraph)
            Me.Dictionary(Cle) = value
        End Set
    End Property

    ''' <summary>
    ''' Hides the base Clear so the shape legend is emptied along with the diagrams; Vars and Stat
    ''' are left for SetParentCarte to reset.
    ''' </summary>
    Public Shadows Sub Clear()
        Dictionary.Clear()
        mLegend.Clear()
    End Sub

    ''' <summary>
    ''' Attaches to the map and to an attributable layer. The collection is emptied before the data
    ''' check, so a layer with no rows or no variables leaves it empty and keeps the previous Vars.
    ''' For each supplementary variable, the scheme colour is written to the layer's own variable
    ''' and its values go into Stat before its diagram is added under its name.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal IA As Divers.IAttributable)
        Oc = Cs
        Bounds = Oc.Bounds

        mLegend.SetParent(Cs, IA)

        Clear()
        If IA.TableSELRAZO Is Nothing = False AndAlso IA.TableSELRAZO.N > 0 AndAlso IA.Variables Is Nothing = False Then
            Vars = IA.Variables.GetVarsSup

            ' When Open gives Nothing no colours change. A three-colour scheme with five variables
            ' colours variables 0 to 2, and 3 and 4 keep their own colours.
            Dim sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)

            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If sc Is Nothing = False AndAlso i < sc.Count Then
                    IA.Variables.Variable(Vars(i).Nom).mBack = sc(i).mBack
                End If

                ' The layer is cast to IDiscretisable to read the value vector, so an attributable
                ' layer passed here must also implement that interface.
                Stat.AddValueSansClear(CType(IA, Divers.IDiscretisable).GetVecteurValeur(Vars(i)))

                ' Add copies type, map, bounds and variables into the diagram, so Bounds and Vars
                ' must already be set above.
                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as the attributable overload, for a city layer, which then becomes the source
    ''' for DrawVilles.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal Vs As MyVilles)
        Oc = Cs
        OV = Vs

        mLegend.SetParent(Cs, Vs)

        Bounds = Oc.Bounds

        Clear()
        If OV.Count > 0 AndAlso OV.Vars Is Nothing = False Then
            Vars = OV.Vars.GetVarsSup

            Dim sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)

            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If sc Is Nothing = False AndAlso i < sc.Count Then
                    OV.Variables.Variable(Vars(i).Nom).mBack = sc(i).mBack
                End If

                Stat.AddValueSansClear(OV.GetVecteurValeur(Vars(i)))

                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for a flow layer, which then becomes the source for DrawFlux.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal Fs As MyFlux)
        Oc = Cs
        OFl = Fs

        mLegend.SetParent(Cs, Fs)

        Bounds = Oc.Bounds

        Clear()
        If OFl.Count > 0 AndAlso OFl.Vars Is Nothing = False Then
            Vars = OFl.Vars.GetVarsSup

            Dim sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)

            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If sc Is Nothing = False AndAlso i < sc.Count Then
                    Fs.Variables.Variable(Vars(i).Nom).mBack = sc(i).mBack
                End If

                Stat.AddValueSansClear(OFl.GetVecteurValeur(Vars(i)))

                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same sequence for a network layer, which then becomes the source for DrawReseaux.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal Rs As MyReseaux)
        Oc = Cs
        ORs = Rs

        mLegend.SetParent(Cs, Rs)

        Bounds = Oc.Bounds

        Clear()
        If ORs.Count > 0 AndAlso ORs.Vars Is Nothing = False Then
            Vars = ORs.Vars.GetVarsSup

            Dim sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)
            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If sc Is Nothing = False AndAlso i < sc.Count Then
                    Rs.Variables.Variable(Vars(i).Nom).mBack = sc(i).mBack
                End If

                Stat.AddValueSansClear(ORs.GetVecteurValeur(Vars(i)))

                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for a polygon layer, which then becomes the source for DrawPolygones.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal Ps As MyPolygones)
        Oc = Cs
        OP = Ps

        mLegend.SetParent(Cs, Ps)

        Bounds = Oc.Bounds

        Clear()
        If OP.Count > 0 AndAlso OP.Vars Is Nothing = False Then
            Vars = OP.Vars.GetVarsSup

            Dim Sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)

            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If Sc Is Nothing = False AndAlso i < Sc.Count Then
                    OP.Variables.Variable(Vars(i).Nom).mBack = Sc(i).mBack
                End If

                Stat.AddValueSansClear(OP.GetVecteurValeur(Vars(i)))

                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same sequence for a circle layer, which then becomes the source for DrawCercles.
    ''' </summary>
    Sub SetParentCarte(ByVal Cs As MyCartes, ByVal Crs As MyCercles)
        Oc = Cs
        OCs = Crs

        mLegend.SetParent(Cs, Crs)

        Bounds = Oc.Bounds

        Clear()
        If Crs.Count > 0 AndAlso Crs.Vars Is Nothing = False Then
            Vars = Crs.Vars.GetVarsSup

            Dim Sc As MySchemaCouleurs = MySchemaCouleurs.Open(Me.SchemaCouleur)

            Stat.Clear()
            For i As Integer = 0 To Vars.Count - 1
                If Sc Is Nothing = False AndAlso i < Sc.Count Then
                    Crs.Variables.Variable(Vars(i).Nom).mBack = Sc(i).mBack
                End If

                Stat.AddValueSansClear(Crs.GetVecteurValeur(Vars(i)))

                Me.Add(Vars(i).Nom, New MyGraph)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds V only when the key is new; a duplicate key is ignored, and the result is always
    ''' Nothing. V receives the collection's type, map and bounds. The first diagram added while
    ''' Vars is empty donates a clone of its variables, and later ones get a clone of Vars, so each
    ''' diagram holds its own copy. V.Var is replaced only when the key names a variable, and the
    ''' legend entry gets a further clone of it.
    ''' </summary>
    Public Function Add(ByVal Cle As String, ByVal V As MyGraph) As Object
        If Me.Dictionary.Contains(Cle) = False Then

            V.mType = Me.mType
            V.oC = Me.Oc

            V.Bounds = Bounds

            If Vars.Count = 0 Then
                Vars = CType(V.Vars.Clone, MyVariables)
            Else
                V.Vars = CType(Vars.Clone, MyVariables)
            End If
            If Vars.VariableExiste(Cle) Then
                V.Var = CType(Vars.Variable(Cle).Clone, MyVariable)
            End If

            Me.Dictionary.Add(Cle, V)

            Dim L As New MyLegend
            L.mGraph = V
            If V.Var Is Nothing = False Then
                L.Var = CType(V.Var.Clone, MyVariable)
            End If
            mLegend.Add(L)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' True when at least one diagram is stored.
    ''' </summary>
    Public Function HasGraphs() As Boolean
        If Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Draws every diagram for each map in L, whose items are taken as MyCarte. Point data of the
    ''' main map and of each listed map are opened only if closed and closed again afterwards, so a
    ''' caller that already opened them keeps them open.
    ''' </summary>
    Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal L As List(Of IQuadObject))
        Dim oco As Boolean = Oc.IsOpenPTS
        If oco = False Then Oc.OpenPTS()

        For j As Integer = 0 To L.Count - 1
            Dim cs As MyCarte = CType(CObj(L(j)), MyCarte)
            Dim ocso As Boolean = cs.IsOpenPTS
            If ocso = False Then cs.OpenPTS()

            Draw(g, cs)

            If ocso = False Then cs.ClosePTS()
        Next

        If oco = False Then Oc.ClosePTS()
    End Sub

    ''' <summary>
    ''' Sets each city's back-reference to the city layer before drawing it; nothing is drawn while
    ''' no city layer is attached.
    ''' </summary>
    Sub DrawVilles(ByVal g As Graphics, ByVal L As List(Of IQuadObject))
        If OV Is Nothing Then Exit Sub
        For j As Integer = 0 To L.Count - 1
            Dim V As MyVille = CType(CObj(L(j)), MyVille)
            V.oVs = OV
            Draw(g, V)
        Next
    End Sub

    ''' <summary>
    ''' Takes no list, unlike the other layer methods, and draws diagrams for every flow of the
    ''' attached layer.
    ''' </summary>
    Sub DrawFlux(ByVal g As Graphics)
        If OFl Is Nothing Then Exit Sub
        For j As Integer = 0 To OFl.Count - 1
            Dim F As MyFlu = OFl(j)
            F.oFs = OFl
            Draw(g, F)
        Next
    End Sub

    ''' <summary>
    ''' Opens layer and network point data only when closed, as Draw does, and links each network to
    ''' the layer before drawing.
    ''' </summary>
    Sub DrawReseaux(ByVal g As Graphics, ByVal L As List(Of IQuadObject))
        If ORs Is Nothing Then Exit Sub

        Dim oco As Boolean = ORs.IsOpenPTS
        If oco = False Then ORs.OpenPTS()

        For j As Integer = 0 To L.Count - 1
            Dim Or1 As MyReseau = CType(CObj(L(j)), MyReseau)
            Dim oco1 As Boolean = Or1.IsOpenPTS
            If oco1 = False Then Or1.OpenPTS()

            Or1.oRs = Me.ORs
            Draw(g, Or1)

            If oco1 = False Then Or1.ClosePTS()
        Next

        If oco = False Then ORs.ClosePTS()
    End Sub

    ''' <summary>
    ''' Same open and close pattern for polygons, each one linked to the polygon layer first.
    ''' </summary>
    Sub DrawPolygones(ByVal g As Graphics, ByVal L As List(Of IQuadObject))
        If OP Is Nothing Then Exit Sub

        Dim oco As Boolean = OP.IsOpenPTS
        If oco = False Then OP.OpenPTS()

        For j As Integer = 0 To L.Count - 1
            Dim Op1 As MyPolygone = CType(CObj(L(j)), MyPolygone)
            Dim oco1 As Boolean = Op1.IsOpenPTS
            If oco1 = False Then Op1.OpenPTS()

            Op1.oP = Me.OP
            Draw(g, Op1)

            If oco1 = False Then Op1.ClosePTS()
        Next

        If oco = False Then OP.ClosePTS()
    End Sub

    ''' <summary>
    ''' Same pattern for circles; each circle's oP is pointed at the circle layer.
    ''' </summary>
    Sub DrawCercles(ByVal g As Graphics, ByVal L As List(Of IQuadObject))
        If OCs Is Nothing Then Exit Sub

        Dim oco As Boolean = OCs.IsOpenPTS
        If oco = False Then OCs.OpenPTS()

        For j As Integer = 0 To L.Count - 1
            Dim Cs1 As MyCercle = CType(CObj(L(j)), MyCercle)
            Dim oco1 As Boolean = Cs1.IsOpenPTS
            If oco1 = False Then Cs1.OpenPTS()

            Cs1.oP = Me.OCs
            Draw(g, Cs1)

            If oco1 = False Then Cs1.ClosePTS()
        Next

        If oco = False Then OCs.ClosePTS()
    End Sub

    ''' <summary>
    ''' Returns the keys ordered by GetHauteurVariable, highest first, so smaller diagrams drawn
    ''' later paint over larger ones. Example: heights A 10, B 30, C 10 give B, then A and C; keys
    ''' of equal height come in Hashtable enumeration order, which is not fixed.
    ''' </summary>
    Private Function GetOrderDraw() As ArrayList
        Dim h As New Hashtable

        Dim lH As New ArrayList
        For Each de As DictionaryEntry In Me
            Dim G As MyGraph = CType(de.Value, MyGraph)
            Dim H1 As Integer = G.GetHauteurVariable

            h.Add(de.Key, H1)

            ' lH keeps each height once, so the outer loop below visits each level one time and no
            ' key is added twice.
            If lH.Contains(H1) = False Then
                lH.Add(H1)
            End If
        Next
        lH.Sort()

        Dim LR As New ArrayList
        For i As Integer = lH.Count - 1 To 0 Step -1
            For Each de As DictionaryEntry In h
                If de.Value = lH(i) Then
                    LR.Add(de.Key)
                End If
            Next
        Next

        Return LR
    End Function

    ''' <summary>
    ''' All element Draw overloads share this pattern: high-quality smoothing on the shared
    ''' Graphics, then each diagram in GetOrderDraw order for that one element, with the order
    ''' recomputed on every call.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal C As MyCarte)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, C)
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal V As MyVille)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, V)
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal F As MyFlu)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, F)
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal R As MyReseau)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, R)
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal P As MyPolygone)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, P)
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal P As MyCercle)
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        Dim L As ArrayList = Me.GetOrderDraw
        For i As Integer = 0 To L.Count - 1
            Me(CStr(L(i))).Draw(g, P)
        Next
    End Sub

    ''' <summary>
    ''' Draws each diagram at the given point, still tallest first; an empty collection draws
    ''' nothing.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        If Count > 0 Then
            Dim L As ArrayList = Me.GetOrderDraw
            For i As Integer = 0 To L.Count - 1
                Me(CStr(L(i))).Draw(g, x, y)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same order for the design drawing at a point.
    ''' </summary>
    Public Sub DrawDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        If Count > 0 Then
            Dim L As ArrayList = Me.GetOrderDraw
            For i As Integer = 0 To L.Count - 1
                Me(CStr(L(i))).DrawDesign(g, x, y)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Linear search for the diagram whose variable has the given index, giving Nothing when none
    ''' matches; a diagram with no variable raises an exception here.
    ''' </summary>
    Private Function GetGraphByVarIndex(ByVal Index As Integer) As MyGraph
        For Each de As DictionaryEntry In Me
            Dim G As MyGraph = CType(de.Value, MyGraph)
            If G.Var.Index = Index Then
                Return G
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds the shape legend in variable-index order 0 to Count - 1, pointing each diagram at
    ''' the current map. Any failure, such as no diagram for an index or a diagram with no variable,
    ''' is swallowed and that entry is left out. With indexes 0, 2 and 3 among three diagrams, only
    ''' 0 and 2 appear.
    ''' </summary>
    Public Sub ReinitialisationLegende()
        mLegend.Clear()
        For i As Integer = 0 To Count - 1
            Dim G As MyGraph = GetGraphByVarIndex(i)
            Dim L As New MyLegend
            Try
                L.mGraph = G
                L.mGraph.oC = Oc
                L.Var = CType(L.mGraph.Var.Clone, MyVariable)
                mLegend.Add(L)
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the legend exactly as ReinitialisationLegende does, then draws it only when at
    ''' least one entry remains.
    ''' </summary>
    Public Sub DrawLegende(ByVal g As Graphics)
        mLegend.Clear()
        For i As Integer = 0 To Count - 1
            Dim Gr As MyGraph = GetGraphByVarIndex(i)
            Dim L As New MyLegend
            Try
                L.mGraph = Gr
                L.mGraph.oC = Oc
                L.Var = CType(L.mGraph.Var.Clone, MyVariable)
                mLegend.Add(L)
            Catch ex As Exception

            End Try
        Next

        If mLegend.Count > 0 Then mLegend.Draw(g)
    End Sub

    ''' <summary>
    ''' Builds the value legend from the diagrams for disks, bars and opposed sectors, then draws
    ''' it; any other type marks it hidden and draws nothing. An empty collection returns before
    ''' either step.
    ''' </summary>
    Public Sub DrawGraphLegende(ByVal g As Graphics)
        If Me.Count = 0 Then Exit Sub

        Select Case mType
            Case MyGraph.TypeDiagramme.Disques
                mGraphLegend.GraphDisques(Me)
                mGraphLegend.Draw(g)
            Case MyGraph.TypeDiagramme.Batons
                mGraphLegend.GraphBatons(Me)
                mGraphLegend.Draw(g)
            Case MyGraph.TypeDiagramme.SecteursAffrontes
                mGraphLegend.GraphSecteursAffrontes(Me)
                mGraphLegend.Draw(g)
            Case Else
                mGraphLegend.IsMasquer = True
        End Select
    End Sub

    ''' <summary>
    ''' Hit test over all diagrams; returns True as soon as one of them contains the point.
    ''' </summary>
    Function IsOnDiagramme(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each de As DictionaryEntry In Me
            Dim G As MyGraph = CType(de.Value, MyGraph)
            If G.IsOnDiagramme(x, y) = True Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the first diagram in dictionary order that contains the point; where diagrams
    ''' overlap, the choice follows that order, not the drawing order.
    ''' </summary>
    Function GetDiagramme(ByVal x As Integer, ByVal y As Integer) As MyGraph
        For Each de As DictionaryEntry In Me
            Dim G As MyGraph = CType(de.Value, MyGraph)
            If G.IsOnDiagramme(x, y) = True Then
                Return G
            End If
        Next

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies presentation only: type, scheme name and both legend styles. Diagrams, variables and
    ''' layer links are untouched, and existing diagrams keep their own mType.
    ''' </summary>
    Public Sub SetStyle(ByVal G As MyGraphs)
        mType = G.mType
        SchemaCouleur = G.SchemaCouleur
        mLegend.SetStyle(G.mLegend)
        mGraphLegend.SetStyle(G.mGraphLegend)
    End Sub

    ''' <summary>
    ''' The copy carries the settings, Stat, Vars and both legends, but no diagrams and no layer
    ''' references; it gets diagrams only through Add or SetParentCarte.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim G As New MyGraphs
        G.mType = mType
        G.SchemaCouleur = SchemaCouleur
        G.Stat = CType(Me.Stat.Clone, MyStat)
        G.Vars = CType(Vars.Clone, MyVariables)
        G.mLegend = CType(mLegend.Clone, MyLegends)
        G.mGraphLegend = CType(mGraphLegend.Clone, MyGraphDiagrammeLegend)

        Return G
    End Function

    ''' <summary>
    ''' Releases both legends and the variable set.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        mGraphLegend.Dispose()
        mLegend.Dispose()
        Vars.Dispose()
    End Sub
#Region "Serialisation XML"
    ''' <summary>
    ''' Runs the default constructor first so the legend defaults exist, then lets MySerialiseur
    ''' fill the fields from info; GetObjectData calls the same helper with the same arguments, so
    ''' both directions agree.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        Dim o As Object = Me
        Serialisation.MySerialiseur.SetValues(o, info, GetType(MyGraph), False, True)
    End Sub
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyGraph), False, True)
    End Sub
#End Region
#Region "Affichage des options des calques"
    ''' <summary>
    ''' Option 0 is the shape legend and option 1 the value legend; CalqueHeight depends on this
    ''' count.
    ''' </summary>
    Function CalqueNbOption() As Integer Implements Divers.ICalque.CalqueNbOption
        Return 2
    End Function
    ''' <summary>
    ''' Any other index gives Nothing.
    ''' </summary>
    Function CalqueOptionName(ByVal Index As Integer) As String Implements Divers.ICalque.CalqueOptionName
        Select Case Index
            Case 0
                Return "Légende des formes"
            Case 1
                Return "Légende des valeurs"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Calls SetProprietes on the chosen legend. When it returns True, the diagram legend is
    ''' redrawn on the first attached layer among cities, networks and polygons, or else on the map.
    ''' The map's final bitmap is then rebuilt and the map repainted.
    ''' </summary>
    Sub CalqueSetOption(ByVal Index As Integer) Implements Divers.ICalque.CalqueSetOption
        Dim NeedRecalcul As Boolean = False

        Select Case Index
            Case 0
                If mLegend.SetProprietes = True Then NeedRecalcul = True
            Case 1
                If mGraphLegend.SetProprietes = True Then NeedRecalcul = True
        End Select

        If NeedRecalcul = True Then
            If OV Is Nothing = False Then
                OV.RedrawLegendeDiagrammes()
            ElseIf ORs Is Nothing = False Then
                ORs.RedrawLegendeDiagrammes()
            ElseIf OP Is Nothing = False Then
                OP.RedrawLegendeDiagrammes()
            Else
                Oc.RedrawLegendeDiagrammes()
            End If

            Oc.RedrawBMPFinal()
            Oc.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Returns a transparent W by H bitmap with nothing drawn for either option; the Graphics is
    ''' disposed, but the bitmap goes to the caller.
    ''' </summary>
    Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements Divers.ICalque.CalqueOptionVignette
        Dim b As New Bitmap(W, H)
        Dim g As Graphics = Graphics.FromImage(b)
        g.Clear(Color.Transparent)

        Select Case Index
            Case 0

            Case 1

        End Select

        g.Dispose()

        Return b
    End Function
    ''' <summary>
    ''' 36 plus 16 per option: 36 + 16 × 2 = 68.
    ''' </summary>
    Function CalqueHeight() As Short Implements Divers.ICalque.CalqueHeight
        Return CShort(36 + (16 * CalqueNbOption))
    End Function

    Function CalqueOptionHeight() As Short Implements Divers.ICalque.CalqueOptionHeight
        Return 16
    End Function
    ''' <summary>
    ''' Removes the 36 offset and divides by the 16-unit option height; Int rounds down, so x = 60
    ''' gives 1.5, then 1, x = 40 gives 0, and x = 30 gives -0.375, then -1.
    ''' </summary>
    Function CalqueIndexFromX(ByVal x As Short) As Short Implements Divers.ICalque.CalqueIndexFromX
        Return CShort(Int((x - 36) / 16))
    End Function

#End Region
End Class

End Namespace
