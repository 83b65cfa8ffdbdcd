' Holds one diagram item per supplementary variable of a map layer, keyed by variable name,
' together with the settings, value statistics and two legends that size and describe those items.
' SetParentCarte rebuilds everything from a layer. It takes the layer's supplementary variables,
' gives them colours from the named colour scheme, gathers per-variable and global statistics, and
' creates one item of the current diagram type for each variable. The height properties map a
' variable's value onto a height range, measured either against all variables or against that
' variable alone. GetOrderDraw uses those heights so the tallest diagrams are drawn first. GetXML
' and SetXML persist the settings, SetStyle and SetXMLStyle transfer only presentation, and the
' ICalque members expose the two legends as options.
Imports Selrazo.Utilities
Imports System.Xml
Imports System.Text
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Carte.Couches.Symboles
Imports Selrazo.Config
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.TableSELRAZO
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Couches.Etiquettes
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches.Legendes
Imports Selrazo.Carte.Configs

Namespace Couches.Diagrammes
    ''' <summary>
    ''' The dictionary key is a variable name; Add keeps keys unique and pairs each new item with a
    ''' legend entry in mLegend, so items and legend entries grow together until a legend rebuild
    ''' replaces the entries.
    ''' </summary>
    Public Class MyGraphs
        Inherits Dictionary(Of String, MyGraphItemFactory)
        Implements ICloneable, IDisposable, ICalque

        ''' <summary>
        ''' Values run from 0 for Batons to 4 for Icones; Symboles is pinned to 6, so 5 is unused
        ''' and TailleEtiquettes and CouleurEtiquettes become 7 and 8. The two label types mark
        ''' diagrams applied to labels, tested by HasGraphsEtiquette and IsGarphEtiquette.
        ''' </summary>
        Public Enum TypeDiagramme
            Batons
            Disques
            Secteurs
            SecteursAffrontes
            Icones
            Symboles = 6
            TailleEtiquettes
            CouleurEtiquettes
        End Enum

        ''' <summary>
        ''' Proportion is 0 and Valeur is 1; a failed parse in SetXML stores Proportion, although
        ''' the field default is Valeur.
        ''' </summary>
        Public Enum TypeRepartition
            Proportion
            Valeur
        End Enum

        ''' <summary>
        ''' Starts as a disk diagram with empty statistics and a diagram-type legend whose first,
        ''' middle and last entries all print the &amp;label macro; the graph legend receives this
        ''' instance as its owner.
        ''' </summary>
        Public Sub New()
            mVars = New MyVariables
            mStats = New List(Of MyStat)
            mStatGlobale = New MyStat
            mType = TypeDiagramme.Disques
            mGraphLegend = New MyGraphDiagrammeLegend(Me)
            mLegend = New MyLegends
            mLegend.mType = MyLegends.TypeDeLegende.Diagrammes
            mLegend.FirstMacroTexte = "&label"
            mLegend.MacroTexte = "&label"
            mLegend.LastMacroTexte = "&label"
        End Sub

        ''' <summary>
        ''' Returns the Graphs element as text, optionally preceded by an XML declaration and a
        ''' blank line. Settings and both legends are written only when at least one diagram item
        ''' exists; otherwise a self-closing Graphs element indented by niveau tabs is returned, so
        ''' settings of an instance without items are not persisted.
        ''' </summary>
        Public Function GetXML(IsHeader As Boolean, niveau As Integer) As String

            Dim xml As New StringBuilder

            '<Graphs>
            Dim SP = ""
            ' The tab indentation is used only by the empty-element branch; the other branch lets
            ' MyXML indent from niveau.
            For i = 1 To niveau
                SP = SP & vbTab
            Next
            Dim spp = SP & vbTab

            If IsHeader Then
                xml.Append("<?xml version='1.0' encoding='UTF-8'?>")
                xml.Append(vbCrLf)
                xml.Append(vbCrLf)
            End If

            If HasGraphs() = True Then
                MyXML.SetBaliseOuvre(xml, niveau, "Graphs")

                MyXML.SetBalise(xml, niveau + 1, "Type", mType.ToString)
                MyXML.SetBalise(xml, niveau + 1, "Repartition", mRepartition.ToString)
                MyXML.SetBalise(xml, niveau + 1, "Etiquette", mEtiquetteID.ToString)
                MyXML.SetBalise(xml, niveau + 1, "IsValueComparable", mIsValueComparable.ToString)
                MyXML.SetBalise(xml, niveau + 1, "IsSameHeight", mIsSameHeight.ToString)
                MyXML.SetBalise(xml, niveau + 1, "SchemaCouleur", SchemaCouleur.ToString)

                '<Legendes>
                xml.Append(mLegend.GetXML(False, niveau + 1) & vbCrLf)
                xml.Append(mGraphLegend.GetXML(False, niveau + 1) & vbCrLf)

                ' Only supplementary variables are written, one level deeper than Graphs; SetXML
                ' later looks for per-variable data in Graph children matched by their Nom
                ' attribute.
                For i = 0 To Vars.Count - 1
                    If Vars(i).IsVariableSupplementaire Then
                        xml.Append(Vars(i).GetXML(False, niveau + 1) & vbCrLf)
                    End If
                Next

                MyXML.SetBaliseFerme(xml, niveau, "Graphs")
            Else
                xml.Append(SP & "<Graphs />" & vbCrLf)
            End If

            Return xml.ToString
        End Function

        ''' <summary>
        ''' Reads settings from the current node of It; each child element is optional and a missing
        ''' one keeps the current value. Enum.TryParse ignores case and stores the enum's zero value
        ''' on unknown text, so a bad Type gives Batons; Boolean.Parse accepts only true or false in
        ''' any case and throws otherwise.
        ''' </summary>
        Public Sub SetXML(It As XPath.XPathNodeIterator)
            Dim afc As XPath.XPathNodeIterator

            afc = It.Current.Select("Type")
            If afc.MoveNext Then
                [Enum].TryParse(Of TypeDiagramme)(afc.Current.Value, True, mType)
            End If
            afc = It.Current.Select("Repartition")
            If afc.MoveNext Then
                [Enum].TryParse(Of TypeRepartition)(afc.Current.Value, True, mRepartition)
            End If
            ' The label identifier is read here but not by SetXMLStyle, so a style transfer keeps
            ' the target's own label binding.
            afc = It.Current.Select("Etiquette")
            If afc.MoveNext Then
                mEtiquetteID = afc.Current.Value
            End If
            afc = It.Current.Select("IsValueComparable")
            If afc.MoveNext Then
                mIsValueComparable = Boolean.Parse(afc.Current.Value)
            End If
            afc = It.Current.Select("IsSameHeight")
            If afc.MoveNext Then
                mIsSameHeight = Boolean.Parse(afc.Current.Value)
            End If
            afc = It.Current.Select("SchemaCouleur")
            If afc.MoveNext Then
                SchemaCouleur = afc.Current.Value
            End If

            afc = It.Current.Select("Legendes")
            If afc.MoveNext Then
                mLegend.SetXML(afc)
            End If

            afc = It.Current.Select("GraphLegende")
            If afc.MoveNext Then
                mGraphLegend.SetXML(afc)
            End If

            ' Each Graph child goes to the variable whose name equals its Nom attribute; names
            ' absent from Vars are skipped, so Vars must already hold the layer's variables, as
            ' after SetParentCarte.
            afc = It.Current.Select("Graph")
            While afc.MoveNext
                Dim Nom = afc.Current.GetAttribute("Nom", "")
                Dim V As MyVariable = Vars.Variable(Nom)
                If V IsNot Nothing Then
                    V.SetXML(afc)
                End If
            End While
        End Sub

        ''' <summary>
        ''' Applies only presentation settings from a stored style and leaves the label identifier
        ''' untouched; the main legend goes through its own style reader, while the graph legend
        ''' uses its full reader.
        ''' </summary>
        Public Sub SetXMLStyle(It As XPath.XPathNodeIterator)
            Dim t As XPath.XPathNodeIterator

            t = It.Current.Select("Type")
            If t.MoveNext Then
                [Enum].TryParse(Of TypeDiagramme)(t.Current.Value, True, mType)
            End If
            t = It.Current.Select("Repartition")
            If t.MoveNext Then
                [Enum].TryParse(Of TypeRepartition)(t.Current.Value, True, mRepartition)
            End If

            t = It.Current.Select("IsValueComparable")
            If t.MoveNext Then
                mIsValueComparable = Boolean.Parse(t.Current.Value)
            End If
            t = It.Current.Select("IsSameHeight")
            If t.MoveNext Then
                mIsSameHeight = Boolean.Parse(t.Current.Value)
            End If
            t = It.Current.Select("SchemaCouleur")
            If t.MoveNext Then
                SchemaCouleur = t.Current.Value
            End If


            t = It.Current.Select("Legendes")
            If t.MoveNext Then
                mLegend.SetXMLStyle(t)
            End If

            t = It.Current.Select("GraphLegende")
            If t.MoveNext Then
                mGraphLegend.SetXML(t)
            End If

            ' Graph children are matched by position rather than by name: each one goes to the
            ' next supplementary variable after the last one used. With supplementary variables at
            ' indices 1 and 3, the first Graph element styles Vars(1), the second styles Vars(3),
            ' and any further elements find no variable and are ignored.
            Dim index = 0
            t = It.Current.Select("Graph")
            While t.MoveNext
                For i = index To Vars.Count - 1
                    Dim V = Vars(i)
                    If V.IsVariableSupplementaire Then
                        V.SetXML(t)
                        index = i + 1
                        Exit For
                    End If
                Next
            End While
        End Sub

        ''' <summary>
        ''' Filled by SetParentCarte with one statistic per variable, in the same order as Vars;
        ''' cloned entry by entry in Clone and only emptied in Dispose.
        ''' </summary>
        Private mStats As New List(Of MyStat)
        Public Property Stats As List(Of MyStat)
            Get
                Return mStats
            End Get
            Set(ByVal value As List(Of MyStat))
                mStats = value
            End Set
        End Property

        ''' <summary>
        ''' Accumulates the values of every variable; ValeurMax and ValeurMin without an argument
        ''' read its extremes.
        ''' </summary>
        Private mStatGlobale As New MyStat
        Public Property StatGlobale As MyStat
            Get
                Return mStatGlobale
            End Get
            Set(ByVal value As MyStat)
                mStatGlobale = value
            End Set
        End Property

        ''' <summary>
        ''' Replaced by the layer's supplementary variables in SetParentCarte; Add and the XML
        ''' readers look variables up here by name or by position.
        ''' </summary>
        Private mVars As New MyVariables
        Public Property Vars As MyVariables
            Get
                Return mVars
            End Get
            Set(ByVal value As MyVariables)
                mVars = value
            End Set
        End Property

        Private mLegend As MyLegends
        Public Property Legend As MyLegends
            Get
                Return mLegend
            End Get
            Set(ByVal value As MyLegends)
                mLegend = value
            End Set
        End Property

        Private mGraphLegend As MyGraphDiagrammeLegend
        Public Property GraphLegend As MyGraphDiagrammeLegend
            Get
                Return mGraphLegend
            End Get
            Set(ByVal value As MyGraphDiagrammeLegend)
                mGraphLegend = value
            End Set
        End Property

        ''' <summary>
        ''' Scheme name looked up in MySchemaCouleurs when SetParentCarte assigns colours to the
        ''' variables.
        ''' </summary>
        Private mSchemaCouleur As String = "RVB"
        Public Property SchemaCouleur() As String
            Get
                Return mSchemaCouleur
            End Get
            Set(ByVal value As String)
                mSchemaCouleur = value
            End Set
        End Property

        ''' <summary>
        ''' Identifier of the label that a label diagram applies to; compared by HasGraphsEtiquette.
        ''' </summary>
        Private mEtiquetteID As String = ""
        Public Property EtiquetteID() As String
            Get
                Return mEtiquetteID
            End Get
            Set(ByVal value As String)
                mEtiquetteID = value
            End Set
        End Property

        ''' <summary>
        ''' Read by SetParentCarte when it creates items; setting it later does not change the type
        ''' of items already in the dictionary.
        ''' </summary>
        Private mType As TypeDiagramme
        Public Property TypeGraph() As TypeDiagramme
            Get
                Return mType
            End Get
            Set(ByVal value As TypeDiagramme)
                mType = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the first value in the dictionary's enumeration order, or Nothing when the
        ''' dictionary is empty.
        ''' </summary>
        Public ReadOnly Property FirstOrNothing As MyGraphItemFactory
            Get
                If Me.Count > 0 Then
                    For Each GIF In Me
                        Return GIF.Value
                    Next
                End If
                Return Nothing
            End Get
        End Property

        Private mRepartition As TypeRepartition = TypeRepartition.Valeur
        Public Property Repartition() As TypeRepartition
            Get
                Return mRepartition
            End Get
            Set(ByVal value As TypeRepartition)
                mRepartition = value
            End Set
        End Property

        Private mIsValueComparable As Boolean = True
        ''' <summary>
        ''' Les echelles des stats sont identiques et donc on obtiend les hauteurs en fonction du max general
        ''' </summary>
        Public Property IsValueComparable() As Boolean
            Get
                Return mIsValueComparable
            End Get
            Set(ByVal value As Boolean)
                mIsValueComparable = value
            End Set
        End Property

        Private mIsSameHeight As Boolean = True
        ''' <summary>
        ''' Toutes les graphs seront affichés avec la même hauteur
        ''' </summary>
        Public Property IsSameHeight() As Boolean
            Get
                Return mIsSameHeight
            End Get
            Set(ByVal value As Boolean)
                mIsSameHeight = value
            End Set
        End Property

        ''' <summary>
        ''' Layer set by SetParentCarte; CalqueSetOption needs it to trigger a redraw and refreshes
        ''' nothing without it.
        ''' </summary>
        Private mCouche As MyCoucheFactory
        Public Property Couche() As MyCoucheFactory
            Get
                Return mCouche
            End Get
            Set(ByVal value As MyCoucheFactory)
                mCouche = value
            End Set
        End Property

        ''' <summary>
        ''' Maps V's value linearly from the value range onto V's own HauteurMin to HauteurMax,
        ''' rounding with CInt. With range 0 to 100, heights 10 to 50 and value 25, the result is 10
        ''' + 0.25 × 40 = 20. A value of a single comma, or a range of zero width, gives 0. The
        ''' range is shared by all variables when IsValueComparable is set, but the heights always
        ''' come from V, not from the IsSameHeight overloads. Any other value must convert with
        ''' CDbl.
        ''' </summary>
        Default Public ReadOnly Property GetHauteurVariable(ByVal V As MyVariable) As Integer
            Get
                If V.Valeur <> "," Then
                    Dim ValMax = ValeurMax(V)
                    Dim ValMin = ValeurMin(V)

                    If ValMax - ValMin > 0 Then
                        Dim Haut = CInt(V.HauteurMin + ((CDbl(V.Valeur) - ValMin) / (ValMax - ValMin)) * (V.HauteurMax - V.HauteurMin))
                        Return Haut
                    End If
                End If
                Return 0
            End Get
        End Property

        ''' <summary>
        ''' Retourne la hauteur max des graphs
        ''' </summary>
        Public ReadOnly Property GetHauteur() As Integer
            Get
                ' Returns the largest computed height over all variables, starting from 0, so it
                ' is 0 when Vars is empty or every height is 0 or less.
                Dim Max As Integer = 0
                For i = 0 To Vars.Count - 1
                    Dim val = GetHauteurVariable(Vars(i))
                    If val > Max Then
                        Max = val
                    End If
                Next
                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Extremes of the global statistic, independent of IsValueComparable; the per-variable
        ''' overloads below compute their own range.
        ''' </summary>
        Public ReadOnly Property ValeurMax() As Double
            Get
                Return StatGlobale.Max
            End Get
        End Property

        Public ReadOnly Property ValeurMin() As Double
            Get
                Return StatGlobale.Min
            End Get
        End Property

        ''' <summary>
        ''' With IsValueComparable set, this is the largest Stat.Max among all variables, so V
        ''' matters only when the flag is off, in which case V's own maximum is used. Returns 0 if
        ''' Vars is Nothing or empty, even when V has its own statistic.
        ''' </summary>
        Public ReadOnly Property ValeurMax(ByVal V As MyVariable) As Double
            Get
                If Me.Vars Is Nothing Then Return 0
                If Me.Vars.Count = 0 Then Return 0

                Dim valeur As Double = 0
                If Me.IsValueComparable Then
                    valeur = Vars(0).Stat.Max
                    For i = 1 To Vars.Count - 1
                        If Vars(i).Stat.Max > valeur Then
                            valeur = Vars(i).Stat.Max
                        End If
                    Next
                Else
                    valeur = V.Stat.Max
                End If

                Return valeur
            End Get
        End Property

        ''' <summary>
        ''' Mirrors the overload above for minimums and gives the same 0 result when Vars is missing
        ''' or empty.
        ''' </summary>
        Public ReadOnly Property ValeurMin(ByVal V As MyVariable) As Double
            Get
                If Me.Vars Is Nothing Then Return 0
                If Me.Vars.Count = 0 Then Return 0

                Dim valeur As Double = 0
                If Me.IsValueComparable Then
                    valeur = Vars(0).Stat.Min
                    For i = 1 To Vars.Count - 1
                        If Vars(i).Stat.Min < valeur Then
                            valeur = Vars(i).Stat.Min
                        End If
                    Next
                Else
                    valeur = V.Stat.Min
                End If

                Return valeur
            End Get
        End Property

        ''' <summary>
        ''' Largest HauteurMax over all variables, seeded with the first value so that negative
        ''' values still count; 0 when there are no variables. Each value is rounded by CInt before
        ''' the comparison.
        ''' </summary>
        Public ReadOnly Property HauteurMax As Integer
            Get
                Dim Max As Integer = 0

                For i = 0 To Vars.Count - 1
                    Dim val = CInt(Vars(i).HauteurMax)
                    If i = 0 Then
                        Max = val
                    End If
                    If val > Max Then
                        Max = val
                    End If
                Next

                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Despite the local name, this returns the smallest HauteurMin over all variables, seeded
        ''' with the first value; 0 when there are no variables.
        ''' </summary>
        Public ReadOnly Property HauteurMin As Integer
            Get
                Dim Max As Integer = 0

                For i = 0 To Vars.Count - 1
                    Dim val = CInt(Vars(i).HauteurMin)
                    If i = 0 Then
                        Max = val
                    End If
                    If val < Max Then
                        Max = val
                    End If
                Next

                Return Max
            End Get
        End Property


        ''' <summary>
        ''' With IsSameHeight set, returns the largest HauteurMax of all variables, so every diagram
        ''' shares one ceiling; otherwise returns V's own value. For example, maxima of 40 and 60
        ''' give 60 for both variables when heights are shared.
        ''' </summary>
        Public ReadOnly Property HauteurMax(ByVal V As MyVariable) As Integer
            Get
                Dim Max As Integer = 0

                If IsSameHeight Then
                    For i = 0 To Vars.Count - 1
                        Dim val = CInt(Vars(i).HauteurMax)
                        If i = 0 Then
                            Max = val
                        End If
                        If val > Max Then
                            Max = val
                        End If
                    Next
                Else
                    Max = CInt(V.HauteurMax)
                End If

                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Makes the same choice as HauteurMax(V) but takes the smallest HauteurMin when heights
        ''' are shared.
        ''' </summary>
        Public ReadOnly Property HauteurMin(ByVal V As MyVariable) As Integer
            Get
                Dim Max As Integer = 0

                If IsSameHeight Then
                    For i = 0 To Vars.Count - 1
                        Dim val = CInt(Vars(i).HauteurMin)
                        If i = 0 Then
                            Max = val
                        End If
                        If val < Max Then
                            Max = val
                        End If
                    Next
                Else
                    Max = CInt(V.HauteurMin)
                End If

                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Width follows the same IsSameHeight switch as the heights: the widest LargeurMax of all
        ''' variables, or V's own.
        ''' </summary>
        Public ReadOnly Property LargeurMax(ByVal V As MyVariable) As Integer
            Get
                Dim Max As Integer = 0

                If IsSameHeight Then
                    For i = 0 To Vars.Count - 1
                        Dim val = CInt(Vars(i).LargeurMax)
                        If i = 0 Then
                            Max = val
                        End If
                        If val > Max Then
                            Max = val
                        End If
                    Next
                Else
                    Max = CInt(V.LargeurMax)
                End If

                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Widest LargeurMax over all variables regardless of IsSameHeight; 0 when Vars is empty.
        ''' </summary>
        Public ReadOnly Property LargeurMax As Integer
            Get
                Dim Max As Integer = 0

                For i = 0 To Vars.Count - 1
                    Dim val = CInt(Vars(i).LargeurMax)
                    If i = 0 Then
                        Max = val
                    End If
                    If val > Max Then
                        Max = val
                    End If
                Next

                Return Max
            End Get
        End Property

        ''' <summary>
        ''' Hides the base Clear so that the legend entries created by Add are removed with the
        ''' items. A call made through a Dictionary-typed reference reaches only the base method and
        ''' leaves the legend filled. Vars and the statistics are kept.
        ''' </summary>
        Public Overloads Sub Clear()
            MyBase.Clear()
            mLegend.Clear()
        End Sub

        ''' <summary>
        ''' Adds V under Cle only if the key is new; a duplicate key is silently ignored, and the
        ''' result is always Nothing. V gets this instance as its parent and, when a variable of
        ''' that name exists, the result of that variable's Clone. A legend entry referring to V is
        ''' then appended with a Clone of V's variable, or with no variable if V has none.
        ''' </summary>
        Public Overloads Function Add(ByVal Cle As String, ByVal V As MyGraphItemFactory) As Object
            If Not Me.ContainsKey(Cle) Then
                V.Parent = Me
                If Me.Vars.VariableExiste(Cle) = True Then
                    V.Var = Me.Vars.Variable(Cle).Clone
                End If
                MyBase.Add(Cle, V)

                Dim l As New MyLegend
                l.mGraph = V
                If V.Var IsNot Nothing Then
                    l.Var = V.Var.Clone()
                End If
                mLegend.Add(l)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Rebuilds the diagrams for layer IA; items exist only after this call or after Add. Items
        ''' and legends are always cleared first. Vars and the statistics are replaced only when the
        ''' layer has a table with rows and has variables; otherwise the instance ends with no items
        ''' and HasGraphs returns False.
        ''' </summary>
        Public Sub SetParentCarte(IA As MyCoucheFactory)
            mCouche = IA

            mLegend.SetParent(mCouche.Carte, IA)

            ' Clear runs after the parent is set and empties both the items and the legend before
            ' new items are added.
            Me.Clear()
            If IA.TableSELRAZO IsNot Nothing Then
                If IA.TableSELRAZO.N > 0 Then
                    If IA.Variables IsNot Nothing Then

                        Me.Vars = IA.Variables.GetVarsSup

                        ' When this lookup yields Nothing, the variables' colours are left as they
                        ' were.
                        Dim SC As MySchemaCouleur = MySchemaCouleurs.Instance.Item(SchemaCouleur)

                        StatGlobale.Clear()
                        Stats.Clear()

                        For i = 0 To Vars.Count - 1
                            If SC IsNot Nothing Then
                                'Gestion des Vars sup
                                If i < SC.Count Then
                                    ' Colours are assigned by position: variable i takes the
                                    ' scheme's i-th colour, and variables beyond the scheme's size
                                    ' keep their previous background. The colour is written to the
                                    ' layer's own variable of the same name.
                                    IA.Variables.Variable(Vars(i).Nom).mBack = SC(i)
                                End If
                            End If

                            ' Stats(i) stays aligned with Vars(i). The global statistic
                            ' accumulates every variable's values without being reset between
                            ' them, giving the overall extremes used by ValeurMax and ValeurMin.
                            Dim S As New MyStat
                            S.AddValue(IA.GetVecteurValeur(Vars(i)))
                            Stats.Add(S)
                            StatGlobale.AddValueSansClear(IA.GetVecteurValeur(Vars(i)))

                            ' Each item is created for the diagram type current at this moment and
                            ' keyed by variable name, so Add also clones that variable and appends
                            ' the item's legend entry.
                            Add(Vars(i).Nom, MyGraphItemFactory.GetNewGraphItem(mType))
                        Next
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' True when at least one diagram item exists; GetXML and the drawing methods use this
        ''' count to decide whether to emit anything.
        ''' </summary>
        Public Function HasGraphs() As Boolean
            If Me.Count > 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' True only for a non-empty label diagram, of either the size or the colour type, bound to
        ''' the given label ID.
        ''' </summary>
        Public Function HasGraphsEtiquette(ID As String) As Boolean
            If Me.Count > 0 AndAlso (mType = TypeDiagramme.CouleurEtiquettes Or mType = TypeDiagramme.TailleEtiquettes) AndAlso mEtiquetteID = ID Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks the type alone, so it returns True even while no items exist, unlike
        ''' HasGraphsEtiquette.
        ''' </summary>
        Public Function IsGarphEtiquette() As Boolean
            If mType = TypeDiagramme.CouleurEtiquettes Or mType = TypeDiagramme.TailleEtiquettes Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Draws the diagrams of every map item in L. The layer and each item are opened only if
        ''' they were not already open, and closed only by the call that opened them, so a caller
        ''' that holds them open keeps them open. Each element of L must be a MyCoucheItemFactory,
        ''' or the cast fails.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, Couche As MyCoucheFactory, L As List(Of IQuadObject))
            Dim AlreadyOpen = Couche.IsOpenPTS
            If AlreadyOpen = False Then
                Couche.OpenPTS()
            End If
            For i = 0 To L.Count - 1
                Dim O = CType(L(i), MyCoucheItemFactory)
                Dim DejaOuvert = O.IsOpenPTS
                If DejaOuvert = False Then
                    O.OpenPTS()
                End If
                Draw(g, O, Couche)
                If DejaOuvert = False Then
                    O.ClosePTS()
                End If
            Next
            If AlreadyOpen = False Then
                Couche.ClosePTS()
            End If
        End Sub

        ''' <summary>
        ''' Afin de déssiner les plus grosses en premiers
        '''   en déssinant les Gif dans l'ordre inverse
        ''' </summary>
        Private Function GetOrderDraw() As ArrayList
            ' Maps each key to its height, computed through the default property
            ' GetHauteurVariable, and collects the distinct heights. That list is sorted ascending
            ' and walked from the end, so keys come out tallest first. With A at 30, B at 10 and C
            ' at 30, the heights are 10 and 30 and the order is A and C, then B. Keys with equal
            ' heights follow the Hashtable's enumeration order, which is unspecified.
            Dim htNameVal As New Hashtable
            Dim al As New ArrayList

            'Stockage des noms des Gitf dans l'ordre décroissant des
            '  valeurs présentes dans htNameVal
            For Each De As KeyValuePair(Of String, MyGraphItemFactory) In Me
                '  Hauteur d'affichage du Gif
                Dim HaVal As Integer = Me(De.Value.Var)
                '  Stockage dans htNameVal
                htNameVal.Add(De.Key, HaVal)
                ' Only distinct heights are kept; otherwise the inner loop below would add each
                ' tied key once per duplicate.
                If Not (al.Contains(HaVal)) Then
                    al.Add(HaVal)
                End If
            Next
            '  Trier al dans l'ordre croissant
            al.Sort()

            Dim alGifTrie As New ArrayList

            '  Trouver l'ordre des Gif
            Dim NameAlI As Integer
            For NameAlI = al.Count - 1 To 0 Step -1
                For Each De As DictionaryEntry In htNameVal
                    ' The boxed Integer values are compared through late binding.
                    If De.Value = al.Item(NameAlI) Then
                        alGifTrie.Add(De.Key)
                    End If
                Next
            Next
            Return alGifTrie
        End Function

        ''' <summary>
        ''' Draws every diagram item for one map item, tallest first so that smaller ones stay
        ''' visible on top; the order is recomputed on each call from the current values.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal It As MyCoucheItemFactory, Couche As MyCoucheFactory)
            g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

            Dim al = GetOrderDraw()

            For i = 0 To al.Count - 1
                Me.Item(al.Item(i)).Draw(g, It, Couche)
            Next
        End Sub

        ''' <summary>
        ''' Draws the items at a fixed point in the same tallest-first order; nothing is drawn when
        ''' there are no items.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            If Me.Count > 0 Then
                Dim al = GetOrderDraw()

                For i = 0 To al.Count - 1
                    Me.Item(al.Item(i)).Draw(g, x, y)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Design-mode counterpart of the fixed-point drawing, using the same order.
        ''' </summary>
        Public Sub DrawDesign(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            If Me.Count > 0 Then
                Dim al = GetOrderDraw()

                For i = 0 To al.Count - 1
                    Me.Item(al.Item(i)).DrawDesign(g, x, y)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Linear search for the item whose variable Index equals Index; returns Nothing when no
        ''' item matches. Every item is expected to hold a variable.
        ''' </summary>
        Private ReadOnly Property GetGraphByVarIndex(ByVal Index As Integer) As MyGraphItemFactory
            Get
                For Each GIF As KeyValuePair(Of String, MyGraphItemFactory) In Me
                    If GIF.Value.Var.Index = Index Then
                        Return GIF.Value
                    End If
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Rebuilds legend entries in variable Index order from 0 to Count − 1; items whose
        ''' variable Index falls outside that range get no entry.
        ''' </summary>
        Public Sub ReinitialisationLegende()
            mLegend.Clear()

            For i = 0 To Me.Count - 1
                Dim GIF As MyGraphItemFactory = Me.GetGraphByVarIndex(i)
                Dim l As New MyLegend
                If GIF IsNot Nothing Then
                    l.mGraph = GIF
                    l.Var = l.mGraph.Var.Clone()
                    mLegend.Add(l)
                End If
            Next
            ' The drawing order follows the rebuilt entries.
            mLegend.TriDessin()
        End Sub

        ''' <summary>
        ''' Dessin des legendes des variables
        ''' </summary>
        ''' <param name="g"></param>
        Public Sub DrawLegende(ByVal g As Graphics)
            ' The legend is rebuilt from the items on every call, discarding the previous entries,
            ' and is drawn only when at least one item matched. Unlike ReinitialisationLegende,
            ' this method does not call TriDessin.
            mLegend.Clear()

            For i = 0 To Me.Count - 1
                Dim GIF As MyGraphItemFactory = Me.GetGraphByVarIndex(i)
                Dim l As New MyLegend
                If GIF IsNot Nothing Then
                    l.mGraph = GIF
                    l.Var = l.mGraph.Var.Clone()
                    mLegend.Add(l)
                End If
            Next

            If mLegend.Count > 0 Then
                mLegend.Draw(g)
            End If
        End Sub

        ''' <summary>
        ''' The value legend is drawn only while diagram items exist.
        ''' </summary>
        Public Sub DrawGraphLegende(ByVal g As Graphics)
            If Me.Count = 0 Then Exit Sub
            mGraphLegend.Draw(g)
        End Sub

        ''' <summary>
        ''' True if any item reports the point as lying on its diagram.
        ''' </summary>
        Public Function IsOnDiagramme(ByVal x As Integer, ByVal y As Integer) As Boolean
            For Each GIF As KeyValuePair(Of String, MyGraphItemFactory) In Me
                If GIF.Value.IsOnDiagramme(x, y) = True Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the first hit in dictionary order, which need not be the diagram drawn on top
        ''' where diagrams overlap; Nothing when no item is hit.
        ''' </summary>
        Public Function GetDiagramme(ByVal x As Integer, ByVal y As Integer) As MyGraphItemFactory
            For Each GIF As KeyValuePair(Of String, MyGraphItemFactory) In Me
                If GIF.Value.IsOnDiagramme(x, y) = True Then
                    Return GIF.Value
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies the presentation settings and legend styles from G, including the label ID.
        ''' Items, variables and statistics stay as they are, and existing items keep their type
        ''' until SetParentCarte rebuilds them.
        ''' </summary>
        Public Sub SetStyle(G As MyGraphs)
            mType = G.mType
            SchemaCouleur = G.SchemaCouleur
            EtiquetteID = G.EtiquetteID
            Repartition = G.Repartition
            IsValueComparable = G.IsValueComparable
            IsSameHeight = G.IsSameHeight
            mLegend.SetStyle(G.mLegend)
            mGraphLegend.SetStyle(G.mGraphLegend)
        End Sub

        ''' <summary>
        ''' Creates a new instance whose statistics, variables and both legends are taken through
        ''' Clone. Dictionary items and the layer are not carried over, so the copy has no graphs
        ''' until SetParentCarte or Add is called. The graph legend's parent is pointed at the copy,
        ''' replacing the legend made by the constructor.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim m = New MyGraphs
            m.TypeGraph = mType
            m.SchemaCouleur = SchemaCouleur
            m.Repartition = Repartition
            m.EtiquetteID = EtiquetteID
            m.IsValueComparable = IsValueComparable
            m.IsSameHeight = IsSameHeight

            m.StatGlobale = Me.StatGlobale.Clone()
            For i = 0 To Me.Stats.Count - 1
                m.Stats.Add(Me.Stats(i).Clone)
            Next
            m.Vars = Me.Vars.Clone()
            m.mLegend = DirectCast(mLegend.Clone(), MyLegends)
            m.mGraphLegend = CType(Me.mGraphLegend.Clone, MyGraphDiagrammeLegend)
            m.mGraphLegend.Parent = m

            Return m
        End Function

        ''' <summary>
        ''' Disposes the legend, the variables and the global statistic and empties the per-variable
        ''' statistics list; the items and the value legend are not disposed here.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            mLegend.Dispose()
            Vars.Dispose()
            StatGlobale.Dispose()
            Me.Stats.Clear()
        End Sub

        ''' <summary>
        ''' Two options: index 0 is the shape legend and index 1 is the value legend; any other
        ''' index has no name and returns Nothing.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 2
        End Function

        Public Function CalqueOptionName(Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0
                    Return "Légende des formes"
                Case 1
                    Return "Légende des valeurs"
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Opens the property editor of the chosen legend. Only when the editor reports a change
        ''' and a layer is attached are the layer's embedded diagram legend, the map's final bitmap
        ''' and its display refreshed, in that order.
        ''' </summary>
        Public Sub CalqueSetOption(Index As Integer) Implements ICalque.CalqueSetOption
            Dim BoolChanged = False

            Select Case Index
                Case 0
                    Dim retour = mLegend.SetProprietes() = True
                    If retour Then BoolChanged = True
                Case 1
                    Dim retour = mGraphLegend.SetProprietes() = True
                    If retour Then BoolChanged = True
            End Select
            If BoolChanged Then
                '  Régénérer la legende des diagrammes embarqués 
                '      dans la légendes elle-même
                If mCouche IsNot Nothing Then
                    mCouche.RedrawLegendeDiagrammes()
                    Me.mCouche.Carte.RedrawBMPFinal()
                    Me.mCouche.Carte.Invalidate()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns a cleared, transparent bitmap of W by H pixels for either index; the caller owns
        ''' the bitmap and is responsible for disposing it.
        ''' </summary>
        Public Function CalqueOptionVignette(Index As Integer, W As Short, H As Short) As Bitmap Implements ICalque.CalqueOptionVignette
            Dim v = New Bitmap(W, H)

            Dim g = Graphics.FromImage(v)
            g.Clear(Color.Transparent)

            Select Case Index
                Case 0
                Case 1
            End Select

            g.Dispose()

            Return v
        End Function

        ''' <summary>
        ''' Height is a title band of 36 plus 16 per option: 36 + 16 × 2 = 68.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Const titre As Short = 36

            Return (titre + (16 * (CalqueNbOption())))
        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        ''' <summary>
        ''' Converts an offset into an option index by removing the 36-pixel title band, dividing by
        ''' the 16-pixel option height and rounding down with Int. For example, x = 60 gives 24 / 16
        ''' = 1.5, hence 1, and x = 20 gives −1 for the title area.
        ''' </summary>
        Public Function CalqueIndexFromX(x As Short) As Short Implements ICalque.CalqueIndexFromX
            Return Int((x - 36) / 16)
        End Function

    End Class

End Namespace
