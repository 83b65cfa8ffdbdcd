' Manages a map legend as an ordered collection of MyLegend items that share one appearance
' template (mLeg), a set of macro texts and a title, and lays them out as rows, columns, a
' gradient strip or free positions. Shared settings reach the items through SetProprietesTo, which
' ChangeProprietesItems runs after each load, dialog or restyle. Drawing order is kept apart from
' storage order: each item's Index and the chosen sort (Tri, OrdreTri) become OrderDraw in
' TriDessin, Redraw rebuilds it before the owning layer repaints, and Draw then reads it. State is
' saved as XML, with items matched by position, and through binary serialization, and the class
' also serves the layer panel (ICalque) and the dock manager (IDockable).
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Graph
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Graph.MyDraw
Imports SELRAZO.Utilities.MyConvert
Imports SELRAZO.Carte.Base.Variables
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Objets
Imports SELRAZO.Carte.Base.Variables.InterpolationClasse
Imports SELRAZO.Config
Imports SELRAZO.Carte.Formes.Proprietes
Imports System.Windows.Forms
Imports SELRAZO.Editeur
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Button
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.StartPanel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Carte.Serialisation

Namespace Legendes
    <Serializable()> _
    Partial Public Class MyLegends : Inherits CollectionBase : Implements ICloneable : Implements IDisposable : Implements ISerializable : Implements ICalque : Implements IDockable
        ''' <summary>
        ''' Anchor used by the dock manager. It defaults to top right, and SetXML reads it back
        ''' without regard to case.
        ''' </summary>
        Public mAncre As AncreEnum = AncreEnum.HautDroite
        ''' <summary>
        ''' Layout mode chosen by Draw. Like the other configuration-based fields, its default is
        ''' read from the global map configuration when the object is built, and that also happens
        ''' when the serialization constructor calls Me.New.
        ''' </summary>
        Public Orientation As TypeOrientationLegende = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegOrientation
        ''' <summary>
        ''' Appearance template shared by all items: position, bullet size and spacing, background,
        ''' border and text style. SetProprietesTo gives every item its own clone, so a change here
        ''' reaches the items only when ChangeProprietesItems runs.
        ''' </summary>
        Public mLeg As SELRAZO.Graph.MyLegend = New SELRAZO.Graph.MyLegend(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Legende)
        ''' <summary>
        ''' Macro text applied to every item. FirstMacroTexte and LastMacroTexte below are the
        ''' variants passed on for the items that Draw flags as first and last.
        ''' </summary>
        Public MacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
        Public FirstMacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
        Public LastMacroTexte As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
        ''' <summary>
        ''' Length in pixels of the continuous gradient strip. Draw copies it into Size.Width or
        ''' Size.Height for the two continuous layouts.
        ''' </summary>
        Public HauteurDegrade As Integer = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegHauteurDegrade
        ''' <summary>
        ''' Box size of the whole legend. Draw uses Size.Width as the column step and Size.Height
        ''' for the frame and for automatic rows, and GetBounds returns it together with the legend
        ''' position.
        ''' </summary>
        Public Size As Size = New Size
        ''' <summary>
        ''' Statistics whose values Stat.GetTexte substitutes into the title text.
        ''' </summary>
        Public Stat As MyStat = New MyStat
        ''' <summary>
        ''' Parent map and owning layer, both tagged for exclusion from serialized state. SetParent
        ''' sets them, and Redraw does nothing while oIL is Nothing.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oC As ICarte
        <NonSerialized()> _
        <NonSerialisable()> _
        Public oIL As ILegendable
        ''' <summary>
        ''' Variable whose label or name fills the "&amp;label" placeholder of the title for class,
        ''' flow and network legends.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Var As SELRAZO.Carte.Base.Variables.MyVariable
        ''' <summary>
        ''' Attribute variable used by the variable-based sort. GetIndexFrom and Clone carry it
        ''' along with the item ranks.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public VarTri As SELRAZO.Parseur.MyVariable

        ''' <summary>
        ''' Legend kinds. XML stores the member name and SetXML reads it back with Enum.Parse, so
        ''' renaming a member makes that parse throw for XML that uses the old name.
        ''' </summary>
        Enum TypeDeLegende
            Classes = 0
            Villes = 1
            Reseaux = 2
            Flux = 3
            Diagrammes = 4
            Polygones = 5
            Icones = 6
            Cercles = 7
        End Enum

        ''' <summary>
        ''' Layouts handled by Draw: a single row or column, two to six rows filled column by
        ''' column, continuous gradient strips, and Libre, which uses per-item relative positions.
        ''' They are stored by name in XML.
        ''' </summary>
        Enum TypeOrientationLegende
            Horizontale = 0
            Verticale
            DeuxLignes
            TroisLignes
            QuatreLignes
            CinqLignes
            SixLignes
            ContinueVerticale
            ContinueHorizontale
            Libre
        End Enum

        ''' <summary>
        ''' Sort keys produced by GetArrayValeur: Indice and Variable use each item's Index,
        ''' Categorie the category text, NObs Stat.N and Max Stat.Moyenne. Aucun keeps collection
        ''' order.
        ''' </summary>
        Enum TypeDeTri
            Aucun
            Categorie
            NObs
            Max
            Indice
            Variable
        End Enum

        ''' <summary>
        ''' Direction applied by TriDessin. Descendant reads the sorted keys from the end.
        ''' </summary>
        Enum TypeOrdreTri
            Ascendant
            Descendant
        End Enum

        ''' <summary>
        ''' Empty constructor. All defaults come from the field initialisers, which the
        ''' serialization constructor also relies on.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Récupère les propriétés du projet au format XML
        ''' </summary>
        ''' <param name="It">iterateur représentant la sections XML</param>
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            ' Each element is optional, and a missing element leaves the current value in place. A
            ' malformed Boolean or an unknown enum name makes Parse throw, which stops the load
            ' partway through.
            Dim tmpIt As Xml.XPath.XPathNodeIterator
            'Propriétés génériques
            tmpIt = It.Current.Select("IsMasquer")
            If tmpIt.MoveNext = True Then Me.IsMasquer = Boolean.Parse(tmpIt.Current.Value)
            tmpIt = It.Current.Select("Ancre")
            ' Enum.TryParse ignores case and does not throw, but when it fails it still writes the
            ' enum's default value into mAncre.
            If tmpIt.MoveNext = True Then [Enum].TryParse(tmpIt.Current.Value, True, mAncre)
            'Propriétées de la classe Legend (Position, texte, police)
            tmpIt = It.Current.Select("Legende")
            If tmpIt.MoveNext = True Then mLeg.SetXML(tmpIt)
            ' Position relative
            tmpIt = It.Current.Select("Position")
            ' Read after Legende so that an explicit Position element overrides any position
            ' mLeg.SetXML may have set.
            If tmpIt.MoveNext = True Then mLeg.mPosition = MyXML.GetPointFromXML(tmpIt.Current.Value)
            tmpIt = It.Current.Select("Type")
            ' Unlike Ancre, Type and Orientation go through Enum.Parse, which is case-sensitive
            ' here and throws on an unknown name.
            If tmpIt.MoveNext = True Then mType = System.Enum.Parse(GetType(TypeDeLegende), tmpIt.Current.Value)
            tmpIt = It.Current.Select("Orientation")
            If tmpIt.MoveNext = True Then Orientation = System.Enum.Parse(GetType(TypeOrientationLegende), tmpIt.Current.Value)
            tmpIt = It.Current.Select("Categorie")
            If tmpIt.MoveNext = True Then
                Categorie = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("Texte")
            If tmpIt.MoveNext = True Then
                MacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("FirstTexte")
            If tmpIt.MoveNext = True Then
                FirstMacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("LastTexte")
            If tmpIt.MoveNext = True Then
                LastMacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("IsTextePerso")
            If tmpIt.MoveNext = True Then
                IsTextePerso = Boolean.Parse(tmpIt.Current.Value)
            End If
            tmpIt = It.Current.Select("IsLegendAuto")
            If tmpIt.MoveNext = True Then
                mIsLegendAuto = Boolean.Parse(tmpIt.Current.Value)
            End If
            tmpIt = It.Current.Select("Titre")
            If tmpIt.MoveNext = True Then Titre.SetXML(tmpIt)
            ' Item elements are matched to existing legends by position: the n-th element updates
            ' Item(n). Nothing is created here, and surplus elements are skipped because Item
            ' returns Nothing out of range. For example, three elements for two legends update
            ' items 0 and 1 and ignore the third.
            Dim Index As Integer = 0
            tmpIt = It.Current.Select("Item")
            'Propriétés spécifiques
            While tmpIt.MoveNext = True
                Dim cV As MyLegend = Me.Item(Index)
                If cV IsNot Nothing Then
                    Dim itBis As Xml.XPath.XPathNodeIterator
                    itBis = tmpIt.Current.Select("TexteOrigine")
                    If itBis.MoveNext = True Then cV.TexteOrigine = itBis.Current.Value
                    itBis = tmpIt.Current.Select("TextePerso")
                    If itBis.MoveNext = True Then cV.TextePerso = itBis.Current.Value
                    itBis = tmpIt.Current.Select("PositionRelative")
                    If itBis.MoveNext = True Then cV.PositionRelative = MyXML.GetPointFromXML(itBis.Current.Value)
                End If
                Index = Index + 1
            End While
            ' Pushes the freshly read template and macro texts into every item. It only copies
            ' shared fields, so the TexteOrigine, TextePerso and PositionRelative read just above
            ' are kept.
            ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' Récupère les propriétés du projet au format XML
        ''' </summary>
        ''' <param name="It">iterateur représentant la sections XML</param>
        Public Sub SetXMLStyle(ByVal It As Xml.XPath.XPathNodeIterator)
            ' Reads the same shared elements as SetXML but no Item elements, and the title goes
            ' through SetXMLStyle, so the texts and positions of individual items are left
            ' untouched.
            Dim tmpIt As Xml.XPath.XPathNodeIterator
            'Propriétés génériques
            tmpIt = It.Current.Select("IsMasquer")
            If tmpIt.MoveNext = True Then Me.IsMasquer = Boolean.Parse(tmpIt.Current.Value)
            tmpIt = It.Current.Select("Ancre")
            If tmpIt.MoveNext = True Then [Enum].TryParse(tmpIt.Current.Value, True, mAncre)
            'Propriétées de la classe Legend (Position, texte, police)
            tmpIt = It.Current.Select("Legende")
            If tmpIt.MoveNext = True Then mLeg.SetXML(tmpIt)
            ' Position relative
            tmpIt = It.Current.Select("Position")
            If tmpIt.MoveNext = True Then mLeg.mPosition = MyXML.GetPointFromXML(tmpIt.Current.Value)
            tmpIt = It.Current.Select("Type")
            If tmpIt.MoveNext = True Then mType = System.Enum.Parse(GetType(TypeDeLegende), tmpIt.Current.Value)
            tmpIt = It.Current.Select("Orientation")
            If tmpIt.MoveNext = True Then Orientation = System.Enum.Parse(GetType(TypeOrientationLegende), tmpIt.Current.Value)
            tmpIt = It.Current.Select("Categorie")
            If tmpIt.MoveNext = True Then
                Categorie = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("Texte")
            If tmpIt.MoveNext = True Then
                MacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("FirstTexte")
            If tmpIt.MoveNext = True Then
                FirstMacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("LastTexte")
            If tmpIt.MoveNext = True Then
                LastMacroTexte = tmpIt.Current.Value
            End If
            tmpIt = It.Current.Select("IsTextePerso")
            If tmpIt.MoveNext = True Then
                IsTextePerso = Boolean.Parse(tmpIt.Current.Value)
            End If
            tmpIt = It.Current.Select("IsLegendAuto")
            If tmpIt.MoveNext = True Then
                mIsLegendAuto = Boolean.Parse(tmpIt.Current.Value)
            End If
            tmpIt = It.Current.Select("Titre")
            If tmpIt.MoveNext = True Then Titre.SetXMLStyle(tmpIt)
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Retourne les propriété de la carte au format XML
        ''' </summary>
        ''' <param name="IsHeader">Inclus l'entête XML de version et encoding</param>
        ''' <param name="Niveau">Spécifie le niveau de profondeur de l'arborerscence XML</param>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
            ' Builds the element as text. Indentation comes from the Niveau value passed to the
            ' SetBalise helpers.
            Dim sText As System.Text.StringBuilder = New StringBuilder
            Dim Tab As String = ""
            Dim TabIns As String
            Dim i, IdxLeg As Integer

            For i = 1 To Niveau
                Tab = Tab & vbTab
            Next
            TabIns = Tab & vbTab
            ' When requested, the header is followed by two CR LF pairs.
            If IsHeader = True Then sText.Append("<?xml version='1.0' encoding='UTF-8'?>" & Chr(13) & Chr(10) & Chr(13) & Chr(10))
            'Propriétés génériques
            SetBaliseOuvre(sText, Niveau, "Legendes")
            SetBalise(sText, Niveau + 1, "IsMasquer", Me.IsMasquer.ToString)
            SetBalise(sText, Niveau + 1, "Ancre", mAncre.ToString)
            ' A named legend style is written as a reference through GetXMLNamed; otherwise its
            ' full properties are written.
            If mLeg.IsNamedLegende() = True Then
                sText.Append(mLeg.GetXMLNamed(Niveau + 1))
            Else
                sText.Append(mLeg.GetXML(False, Niveau + 1))
            End If
            SetBalise(sText, Niveau + 1, "Position", GetXMLPoint(mLeg.mPosition))
            SetBalise(sText, Niveau + 1, "Type", mType.ToString)
            SetBalise(sText, Niveau + 1, "Orientation", Orientation.ToString)
            SetBalise(sText, Niveau + 1, "Categorie", GetXMLString(Categorie))
            SetBalise(sText, Niveau + 1, "Ancre", mAncre.ToString)
            SetBalise(sText, Niveau + 1, "Texte", GetXMLString(MacroTexte))
            SetBalise(sText, Niveau + 1, "FirstTexte", GetXMLString(FirstMacroTexte))
            SetBalise(sText, Niveau + 1, "LastTexte", GetXMLString(LastMacroTexte))
            SetBalise(sText, Niveau + 1, "IsTextePerso", IsTextePerso.ToString)
            SetBalise(sText, Niveau + 1, "IsLegendAuto", mIsLegendAuto.ToString)
            sText.Append(Titre.GetXML(False, Niveau + 1))
            'Propriétés spécifiques
            For IdxLeg = 0 To Me.Count - 1
                Dim Lg As MyLegend = Me.Item(IdxLeg)
                SetBaliseOuvre(sText, Niveau + 1, "Item")
                SetBalise(sText, Niveau + 2, "TexteOrigine", GetXMLString(Lg.TexteOrigine))
                SetBalise(sText, Niveau + 2, "TextePerso", GetXMLString(Lg.TextePerso))
                SetBalise(sText, Niveau + 2, "PositionRelative", GetXMLPoint(Lg.PositionRelative))
                SetBaliseFerme(sText, Niveau + 1, "Item")
            Next
            SetBaliseFerme(sText, Niveau, "Legendes")
            Return sText.ToString
        End Function

        Default Public Overloads Property Item(ByVal Index As Integer) As MyLegend
            Get
                ' Any failing lookup, such as an index out of range, is swallowed and returns
                ' Nothing. GetPositionsFrom, GetTextePersoFrom and GetIndexFrom rely on this to
                ' skip missing pairs. The setter has no such guard.
                Try
                    Return List.Item(Index)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
            Set(ByVal Value As MyLegend)
                List.Item(Index) = Value
            End Set
        End Property

        ''' <summary>
        ''' Linear search by each item's Index (its sort rank), not by collection position. Returns
        ''' Nothing when no item has that rank.
        ''' </summary>
        ReadOnly Property ItemByPosition(ByVal Index As Integer) As MyLegend
            Get
                For i As Integer = 0 To List.Count - 1
                    If Me.Item(i).Index = Index Then Return Me.Item(i)
                Next
                Return Nothing
            End Get
        End Property

        Public Overloads Sub Add(ByVal Lig As MyLegend)
            ' Shared properties are applied before the item is appended. Index takes the current
            ' count, so a new item ranks last; adding to a three-item list gives Index 3.
            SetProprietesTo(Lig)
            Lig.Index = List.Count
            List.Add(Lig)
        End Sub

        Public Overloads Sub Remove(ByVal Index As Integer)
            ' Out-of-range positions are ignored, and any exception during dispose or removal is
            ' swallowed.
            If Index > Count - 1 Or Index < 0 Then Exit Sub
            Try
                Item(Index).Dispose()
                List.RemoveAt(Index)
                ' Closes the gap in ranks: items ranked above the removed position move down by
                ' one. For example, ranks 0, 1, 2, 3 with position 1 removed leave the items
                ' ranked 2 and 3 at 1 and 2. The comparison uses the removed collection position,
                ' not the removed item's Index.
                For i As Integer = 0 To List.Count - 1
                    If Item(i).Index > Index Then Item(i).Index -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Attaches the parent map and owning layer. Redraw needs the layer, and CalqueSetOption
        ''' and the label lookup in GetTexteGlobal use the map.
        ''' </summary>
        Public Sub SetParent(ByVal oC As ICarte, ByVal IL As ILegendable)
            Me.oC = oC
            Me.oIL = IL
        End Sub

        ''' <summary>
        ''' Rescales the title text, the template and each item's own mLeg by the same ratio R.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double)
            Titre.mTexte.ChangeRapportObjects(R)
            mLeg.ChangeRapportObjects(R)
            For i As Integer = 0 To Count - 1
                Dim Lg As MyLegend = Item(i)
                Lg.mLeg.ChangeRapportObjects(R)
            Next
        End Sub

        Public Function GetTexteGlobal() As String
            ' VB string equality treats an empty macro text like Nothing, so both give an empty
            ' title.
            If Titre.mTexte.MacroTexte = Nothing Then Return ""
            Dim Texte As String = Titre.mTexte.MacroTexte
            ' LabelValeur is looked up only while it is empty, so after the first successful
            ' lookup the label stays cached even if the variable changes.
            If LabelValeur = "" AndAlso (mType = TypeDeLegende.Classes Or mType = TypeDeLegende.Flux Or mType = TypeDeLegende.Reseaux) Then
                ' Prefers the legend's own variable. Otherwise it falls back to the parent map's
                ' current value variable, but only when the parent is a MyCartes with at least one
                ' element and a non-negative mValeurIndex. In both cases Label wins over Nom when
                ' Label is non-empty.
                If Var IsNot Nothing Then
                    If Var.Label <> "" Then LabelValeur = Var.Label Else LabelValeur = Var.Nom
                ElseIf oC IsNot Nothing AndAlso oC.Count > 0 AndAlso TypeOf oC Is MyCartes AndAlso CType(oC, MyCartes).mValeurIndex >= 0 Then
                    Dim V As SELRAZO.Carte.Base.Variables.MyVariable = CType(oC, MyCartes).Vars.Item(CType(oC, MyCartes).mValeurIndex)
                    If V.Label <> "" Then LabelValeur = V.Label Else LabelValeur = V.Nom
                End If
            End If
            ' Substitution order: "&label" first, then statistics placeholders through
            ' Stat.GetTexte, then formatting through Fonctions.RemplaceFormat. For example,
            ' "Population (&label)" with the label "Habitants" becomes "Population (Habitants)"
            ' before the other two passes.
            Texte = Texte.Replace("&label", LabelValeur)
            Texte = Stat.GetTexte(Texte)
            Texte = Fonctions.RemplaceFormat(Texte)
            Return Texte
        End Function

        ''' <summary>
        ''' Same pipeline applied to a caller-supplied text. Here the label lookup covers only class
        ''' legends and uses only the parent map's variable, never Var. An empty text returns
        ''' Nothing.
        ''' </summary>
        Public Function GetTexteGlobal(ByVal Texte As String) As String
            If Texte = Nothing Then Return Nothing
            If LabelValeur = "" AndAlso mType = TypeDeLegende.Classes AndAlso oC IsNot Nothing AndAlso oC.Count > 0 AndAlso TypeOf oC Is MyCartes AndAlso CType(oC, MyCartes).mValeurIndex >= 0 Then
                Dim V As SELRAZO.Carte.Base.Variables.MyVariable = CType(oC, MyCartes).Vars.Item(CType(oC, MyCartes).mValeurIndex)
                If V.Label <> "" Then LabelValeur = V.Label Else LabelValeur = V.Nom
            End If
            Texte = Texte.Replace("&label", LabelValeur)
            Texte = Stat.GetTexte(Texte)
            Texte = Fonctions.RemplaceFormat(Texte)
            Return Texte
        End Function

        ''' <summary>
        ''' True as soon as one item reports IsManquant.
        ''' </summary>
        Public Function IsManquant() As Boolean
            For Each Lg As MyLegend In List
                If Lg.IsManquant = True Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Removes only the first missing item and returns True. A caller wanting every missing
        ''' item removed has to call again until it returns False, because positions shift after
        ''' each removal.
        ''' </summary>
        Public Function RemoveManquant() As Boolean
            For i As Integer = 0 To Count - 1
                Dim Lg As MyLegend = Item(i)
                If Lg.IsManquant = True Then
                    Remove(i)
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetManquant() As MyLegend
            For Each Lg As MyLegend In List
                If Lg.IsManquant = True Then Return Lg
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The comparison ignores case through ToUpper, and items with an empty or missing category
        ''' are skipped. Cat itself must not be Nothing, since ToUpper is called on it.
        ''' </summary>
        Public Function CategorieExist(ByVal Cat As String) As Boolean
            For Each LG As MyLegend In List
                If LG.Categorie = Nothing Then Continue For
                If LG.Categorie.ToUpper = Cat.ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Only the Indice and Variable sorts open a dialog. Any other sort, or an empty legend,
        ''' returns False with nothing changed.
        ''' </summary>
        Friend Function SetTri() As Boolean
            If Count > 0 Then
                If Tri = TypeDeTri.Indice Then
                    Return SetTriIndice()
                ElseIf Tri = TypeDeTri.Variable Then
                    Return SetTriVariable()
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' The dialog edits its own MyLegends (mLs). On OK, only the item ranks and VarTri are
        ''' copied back through GetIndexFrom.
        ''' </summary>
        Friend Function SetTriIndice() As Boolean
            Dim F As New SetOrderLegende(Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.GetIndexFrom(F.mLs)
                F.Close()
                Return True
            Else
                F.Close()
                Return False
            End If
        End Function

        ''' <summary>
        ''' Same flow as SetTriIndice, using the variable-based ordering dialog.
        ''' </summary>
        Friend Function SetTriVariable() As Boolean
            Dim F As New SetOrderLegendeVariable(Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.GetIndexFrom(F.mLs)
                F.Close()
                Return True
            Else
                F.Close()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Ranks items by an associated attribute. For each distinct value of column VarIndexOri
        ''' (the first row wins), it takes the value in column VarIndex2 and that value's position
        ''' in the column's distinct-value list, then numbers the items in increasing order of that
        ''' position. Items whose TexteOrigine never appears in the table are ranked after all
        ''' others, in collection order.
        ''' </summary>
        Friend Sub SetTriVariable(ByVal Ta As MyTable, ByVal VarIndexOri As Integer, ByVal VarIndex2 As Integer)
            Dim H As New Hashtable
            Dim Index As Integer
            Dim VDV As MyDistinctValues
            Dim V2 As SELRAZO.Parseur.MyVariable = Ta.VariablesAttributs(VarIndex2)
            VarTri = V2
            VDV = New MyDistinctValues(Ta, V2)
            Dim Arl As ArrayList = VDV.TableauDonnees
            Dim ValTri As New ArrayList
            Dim CurrentLig() As String
            ' Rows are read from 1 to Ta.N, and the table is closed once the scan ends.
            For i As Integer = 1 To Ta.N
                CurrentLig = Ta.RecupLigneTexte(i)
                Dim ValOrigine As String = CurrentLig(VarIndexOri)
                Dim ValAssociation As String = CurrentLig(VarIndex2)
                If Not H.Contains(ValOrigine) Then
                    H.Add(ValOrigine, ValAssociation)
                    ' IndexOf returns -1 for an associated value missing from the distinct list,
                    ' and -1 sorts before every other position.
                    Dim tmpIdx As Integer = Arl.IndexOf(ValAssociation)
                    If Not ValTri.Contains(tmpIdx) Then ValTri.Add(tmpIdx)
                End If
            Next
            Ta.CloseTable()
            ValTri.Sort()
            ' Every rank is reset to -1 so that unmatched items can be recognised in the final
            ' loop.
            For i As Integer = 0 To Count - 1
                Item(i).Index = -1
            Next
            Index = 0
            ' Worked example: rows (A,x), (B,z), (C,x) with the distinct list [x, z] give ValTri
            ' [0, 1]. Pass 0 ranks A and C as 0 and 1 in collection order, and pass 1 ranks B as
            ' 2.
            For i As Integer = 0 To ValTri.Count - 1
                For j As Integer = 0 To Count - 1
                    Dim ValMyLeg As String = Item(j).TexteOrigine
                    If H.Contains(ValMyLeg) AndAlso (Arl.IndexOf(H.Item(ValMyLeg)) = ValTri.Item(i)) Then
                        Me.Item(j).Index = Index
                        Index = Index + 1
                    End If
                Next
            Next
            For i As Integer = 0 To Count - 1
                If Item(i).Index = -1 Then
                    Item(i).Index = Index
                    Index = Index + 1
                End If
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds OrderDraw, the list of collection positions in drawing order. For each rank i
        ''' it takes the i-th sorted key (the (Count-1-i)-th when descending) and picks the first
        ''' item with that key not yet used; the Order flags stop tied keys from selecting the same
        ''' item twice. For example, NObs keys [5, 2, 5] sort to [2, 5, 5] and give OrderDraw [1, 0,
        ''' 2].
        ''' </summary>
        Public Sub TriDessin()
            OrderDraw.Clear()
            Dim Order As New ArrayList
            For i As Integer = 0 To Count - 1
                Order.Add(False)
            Next
            For i As Integer = 0 To Count - 1
                Select Case Tri
                    Case TypeDeTri.Aucun
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant : OrderDraw.Add(i)
                            Case TypeOrdreTri.Descendant : OrderDraw.Add(Me.Count - 1 - i)
                        End Select
                    Case TypeDeTri.Indice, TypeDeTri.Variable
                        Dim Arr As ArrayList = Me.GetArrayValeurTri
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Index = Arr.Item(i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Index = Arr.Item(Count - 1 - i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                        End Select
                    Case TypeDeTri.Categorie
                        Dim Arr As ArrayList = Me.GetArrayValeurTri
                        ' GetArrayValeurTri switches Tri to Aucun when any item lacks a category.
                        ' This test catches that switch and falls back to plain collection order
                        ' for this rank and every later one.
                        If Tri = TypeDeTri.Aucun Then
                            If OrdreTri = TypeOrdreTri.Ascendant Then OrderDraw.Add(i) Else OrderDraw.Add(Me.Count - 1 - i)
                            Continue For
                        End If
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Categorie = Arr.Item(i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Categorie = Arr.Item(Count - 1 - i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                        End Select
                    ' Keyed on the observation count Stat.N.
                    Case TypeDeTri.NObs
                        Dim Arr As ArrayList = Me.GetArrayValeurTri
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Stat.N = Arr.Item(i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Stat.N = Arr.Item(Count - 1 - i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                        End Select
                    ' Keyed on Stat.Moyenne.
                    Case TypeDeTri.Max
                        Dim Arr As ArrayList = Me.GetArrayValeurTri
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Stat.Moyenne = Arr.Item(i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For j As Integer = 0 To Count - 1
                                    If Item(j).Stat.Moyenne = Arr.Item(Count - 1 - i) And Order.Item(j) = False Then
                                        Order.Item(j) = True
                                        OrderDraw.Add(j)
                                        Exit For
                                    End If
                                Next
                        End Select
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns each item's sort key, unsorted and in collection order. For Aucun the keys are
        ''' simply 0 to Count-1.
        ''' </summary>
        Public Function GetArrayValeur() As ArrayList
            Dim Arr As ArrayList = New ArrayList
            Select Case Tri
                Case TypeDeTri.Aucun
                    For i As Integer = 0 To Me.Count - 1
                        Arr.Add(i)
                    Next
                Case TypeDeTri.Indice, TypeDeTri.Variable
                    For i As Integer = 0 To Me.Count - 1
                        Arr.Add(Me.Item(i).Index)
                    Next
                Case TypeDeTri.Categorie
                    For i As Integer = 0 To Me.Count - 1
                        ' A single item without a category is enough to abandon category sorting:
                        ' Tri is set to Aucun for good, and the recursive call returns positions 0
                        ' to Count-1.
                        If Me.Item(i).Categorie = Nothing Then
                            Tri = TypeDeTri.Aucun
                            Arr.Clear()
                            Arr = GetArrayValeur()
                            Exit Select
                        Else
                            Arr.Add(Me.Item(i).Categorie)
                        End If
                    Next
                Case TypeDeTri.NObs
                    For i As Integer = 0 To Me.Count - 1
                        Arr.Add(Me.Item(i).Stat.N)
                    Next
                Case TypeDeTri.Max
                    For i As Integer = 0 To Me.Count - 1
                        Arr.Add(Me.Item(i).Stat.Moyenne)
                    Next
            End Select
            Return Arr
        End Function

        ''' <summary>
        ''' Sorted copy of the keys. ArrayList.Sort needs mutually comparable values, and each Tri
        ''' case adds only one kind of value.
        ''' </summary>
        Public Function GetArrayValeurTri() As ArrayList
            Dim Arr As ArrayList = GetArrayValeur()
            Arr.Sort()
            Return Arr
        End Function

        ''' <summary>
        ''' The dialog works on its own MyLegends. On OK, the shared properties and custom texts
        ''' come back, then positions only for the free layout and ranks only for the Indice and
        ''' Variable sorts. GetProprietesFromObjets runs first, so the orientation and sort tested
        ''' here are already the ones chosen in the dialog.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            Dim F As New LegendesProprietes(Nothing, Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.GetProprietesFromObjets(F.mLegend)
                Me.GetTextePersoFrom(F.mLegend)
                If Orientation = TypeOrientationLegende.Libre Then Me.GetPositionsFrom(F.mLegend)
                If Tri = TypeDeTri.Indice Or Tri = TypeDeTri.Variable Then Me.GetIndexFrom(F.mLegend)
                F.Close()
                Return True
            Else
                F.Close()
                Return False
            End If
        End Function

        ''' <summary>
        ''' IsTextePerso is forced on the dialog's copy before copying back, so
        ''' GetProprietesFromObjets, through ChangeProprietesItems, turns custom text on for every
        ''' item.
        ''' </summary>
        Public Function SetTextePerso() As Boolean
            If Count > 0 Then
                Dim F As New LegendesTextePersonnalise(Me)
                If F.ShowDialog = DialogResult.OK Then
                    F.mLegends.IsTextePerso = True
                    Me.GetProprietesFromObjets(F.mLegends)
                    Me.GetTextePersoFrom(F.mLegends)
                    F.Close()
                    Return True
                Else
                    F.Close()
                    Return False
                End If
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Accepting custom positions also switches the layout to Libre, the only branch of Draw
        ''' that calls DrawLibre instead of placing items by rank.
        ''' </summary>
        Public Function SetPositions() As Boolean
            Dim F As New LegendesPositionsRelatives(Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.Orientation = TypeOrientationLegende.Libre
                Me.GetPositionsFrom(F.mLegend)
                F.Close()
                Return True
            Else
                F.Close()
                Return False
            End If
        End Function

        ''' <summary>
        ''' Clones the template into the item but keeps the item's own background object, so
        ''' per-item fills survive any restyle. The macro texts, the custom-text flag and the legend
        ''' type are copied as well. R must already have an mLeg.
        ''' </summary>
        Public Sub SetProprietesTo(ByRef R As MyLegend)
            Dim bck As MyPathBackground = R.mLeg.mBack
            R.mLeg = mLeg.Clone
            R.mLeg.mBack = bck
            R.MacroTexte = MacroTexte
            R.FirstMacroTexte = FirstMacroTexte
            R.LastMacroTexte = LastMacroTexte
            R.IsTextePerso = IsTextePerso
            R.mType = mType
        End Sub

        ''' <summary>
        ''' Copies position by position. Pairs where either side is Nothing, including positions
        ''' past the end of R, are skipped.
        ''' </summary>
        Public Sub GetPositionsFrom(ByVal R As MyLegends)
            For i As Integer = 0 To Count - 1
                Dim L As MyLegend = Item(i)
                Dim RL As MyLegend = R.Item(i)
                If L Is Nothing Or RL Is Nothing Then Continue For
                L.PositionRelative = RL.PositionRelative
            Next
        End Sub

        Public Sub GetTextePersoFrom(ByVal R As MyLegends)
            For i As Integer = 0 To Count - 1
                Dim L As MyLegend = Item(i)
                Dim RL As MyLegend = R.Item(i)
                If L Is Nothing Or RL Is Nothing Then Continue For
                L.TextePerso = RL.TextePerso
            Next
        End Sub

        ''' <summary>
        ''' Besides copying the ranks position by position, this also takes R's VarTri.
        ''' </summary>
        Public Sub GetIndexFrom(ByVal R As MyLegends)
            VarTri = R.VarTri
            For i As Integer = 0 To Count - 1
                Dim L As MyLegend = Item(i)
                Dim RL As MyLegend = R.Item(i)
                If L Is Nothing Or RL Is Nothing Then Continue For
                L.Index = RL.Index
            Next
        End Sub

        ''' <summary>
        ''' Emits one line of the layer script: the three macro texts escaped with SetEchappement
        ''' inside single quotes, orientation and anchor by name, then any named legend or text
        ''' style, and Left/Top of the legend position when WithPosition is set. A hidden legend is
        ''' written only as "Legende Masquer".
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal WithPosition As Boolean) As String
            Dim Text As String = ""
            If IsMasquer = False Then
                Text = "  Legende Texte = '" + MyCodeFonctions.SetEchappement(MacroTexte) + "' TexteDeb = '" + MyCodeFonctions.SetEchappement(FirstMacroTexte) + "' TexteFin = '" + MyCodeFonctions.SetEchappement(LastMacroTexte) + "' Orientation = " + Orientation.ToString + " Ancre = '" + Ancre.ToString + "' "
                If mLeg.IsNamedLegende = True Then Text &= " " & mLeg.GetSyntaxeCOUCHEMSH("") + " "
                If mLeg.mT.IsNamed Then Text &= " " & mLeg.mT.GetSyntaxeCOUCHEMSH("TEXTE", False) + " "
                If WithPosition = True Then
                    Text = Text & " Left = " & mLeg.mPosition.X.ToString & " Top = " & mLeg.mPosition.Y.ToString
                End If
            Else
                Text &= "  Legende Masquer"
            End If
            Return Text
        End Function
        ''' <summary>
        ''' Group variant: the same keywords prefixed by IsGroupe, without the macro texts.
        ''' </summary>
        Public Function GetSyntaxeGroupeCOUCHEMSH(ByVal WithPosition As Boolean) As String
            Dim Text As String = ""
            If IsMasquer = False Then
                Text = "  Legende IsGroupe Orientation = " + Orientation.ToString + " Ancre = '" + Ancre.ToString + "' "
                If mLeg.IsNamedLegende = True Then Text &= " " & mLeg.GetSyntaxeCOUCHEMSH("") + " "
                If mLeg.mT.IsNamed Then Text &= " " & mLeg.mT.GetSyntaxeCOUCHEMSH("TEXTE", False) + " "

                If WithPosition = True Then
                    Text = Text & " Left = " & mLeg.mPosition.X.ToString & " Top = " & mLeg.mPosition.Y.ToString
                End If
            Else
                Text &= "  Legende IsGroupe Masquer"
            End If
            Return Text
        End Function
        ''' <summary>
        ''' Takes another legend's shared settings (cloned template and title, texts, gradient
        ''' length, sort and visibility), then reapplies them to every item.
        ''' </summary>
        Public Sub GetProprietesFromObjets(ByRef R As MyLegends)
            mLeg = R.mLeg.Clone
            Titre = R.Titre.Clone
            Orientation = R.Orientation
            HauteurDegrade = R.HauteurDegrade
            MacroTexte = R.MacroTexte
            FirstMacroTexte = R.FirstMacroTexte
            LastMacroTexte = R.LastMacroTexte
            IsTextePerso = R.IsTextePerso
            ' The type stays this legend's own: a legend file loaded on another kind of layer keeps it.
            mType = mType
            OrdreTri = R.OrdreTri
            Tri = R.Tri
            VarTri = R.VarTri
            IsMasquer = R.IsMasquer
            ' Must come last: items hold their own template clones, so they see the new values
            ' only once SetProprietesTo runs again for each of them.
            Me.ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' Reapplies the shared settings to each item. Call it after any change to mLeg or the
        ''' macro texts.
        ''' </summary>
        Public Sub ChangeProprietesItems()
            For i As Integer = 0 To List.Count - 1
                SetProprietesTo(Item(i))
            Next
        End Sub

        ''' <summary>
        ''' Sets the three macro texts together and propagates them to the items.
        ''' </summary>
        Public Sub SetLegende(ByVal MacroTexte As String, ByVal FirstMacroTexte As String, ByVal LastMacroTexte As String)
            Me.MacroTexte = MacroTexte
            Me.FirstMacroTexte = FirstMacroTexte
            Me.LastMacroTexte = LastMacroTexte
            ChangeProprietesItems()
        End Sub

#Region "Serialization"

        ''' <summary>
        ''' Serializes the whole legend into memory with BinaryFormatter, which goes through
        ''' GetObjectData below, and returns the stream's bytes.
        ''' </summary>
        Friend Function ByteSerialization() As Byte()
            Dim SerializationFormatter As BinaryFormatter = New BinaryFormatter
            Dim strm As MemoryStream = New MemoryStream
            SerializationFormatter.Serialize(strm, Me)
            strm.Seek(0, IO.SeekOrigin.Begin)
            Dim reader As BinaryReader = New BinaryReader(strm)
            reader.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim bytes(reader.BaseStream.Length) As Byte
            Return reader.ReadBytes(reader.BaseStream.Length)
        End Function

        ''' <summary>
        ''' Builds a new MyLegends from bytes produced by ByteSerialization; this instance is left
        ''' unchanged. The stream must be rewound after writing because Deserialize reads from the
        ''' current position.
        ''' </summary>
        Friend Function ByteDeSerialization(ByVal Value() As Byte) As MyLegends
            Dim SerializationFormatter As BinaryFormatter = New BinaryFormatter
            Dim strm As MemoryStream = New MemoryStream
            Dim writer As BinaryWriter = New BinaryWriter(strm)
            writer.Write(Value)
            writer.Flush()
            strm.Seek(0, IO.SeekOrigin.Begin)
            Return SerializationFormatter.Deserialize(strm)
        End Function

#End Region

#Region "ICalque"

        ''' <summary>
        ''' The layer panel gets one option, "Propriétés", at index 0.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements ICalque.CalqueNbOption
            Return 1
        End Function

        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Propriétés"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' The single-line If makes all three calls conditional. After the properties dialog
        ''' returns OK, the legend, the map's final bitmap and the map display are refreshed in that
        ''' order. oC must be set for this to work.
        ''' </summary>
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements ICalque.CalqueSetOption
            Dim N As Boolean = False
            Select Case Index
                Case 0 : If SetProprietes() = True Then Redraw() : Me.oC.RedrawBMPFinal() : Me.oC.Invalidate()
            End Select
        End Sub

        ''' <summary>
        ''' Returns a transparent W×H bitmap; no option draws anything on it.
        ''' </summary>
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Short, ByVal H As Short) As System.Drawing.Bitmap Implements ICalque.CalqueOptionVignette
            Dim B As Bitmap
            B = New Bitmap(W, H)
            Dim G As Graphics
            G = Graphics.FromImage(B)
            G.Clear(Color.Transparent)
            Select Case Index
                Case 0
            End Select
            G.Dispose()
            Return B
        End Function

        ''' <summary>
        ''' A header of 36 pixels plus 16 per option, which gives 52 with the single option.
        ''' </summary>
        Public Function CalqueHeight() As Short Implements ICalque.CalqueHeight
            Return 36 + 16 * CalqueNbOption()
        End Function

        Public Function CalqueOptionHeight() As Short Implements ICalque.CalqueOptionHeight
            Return 16
        End Function

        ''' <summary>
        ''' Maps an x offset to an option index. Int rounds down, so x = 40 gives 0, x = 60 gives 1
        ''' (past the only option, where CalqueOptionName returns ""), and x = 30 gives -1.
        ''' </summary>
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements ICalque.CalqueIndexFromX
            Return Int(((x) - 36) / 16)
        End Function

#End Region

        ''' <summary>
        ''' OrderDraw is rebuilt before the owning layer redraws, because Draw reads it rank by
        ''' rank. With no layer attached, nothing happens.
        ''' </summary>
        Public Sub Redraw()
            If oIL IsNot Nothing Then
                TriDessin()
                oIL.RedrawLegende()
            End If
        End Sub
        ''' <summary>
        ''' Same as Redraw, but asks the layer for its diagram legend redraw.
        ''' </summary>
        Public Sub RedrawLegendeDiagrammes()
            If oIL IsNot Nothing Then
                TriDessin()
                oIL.RedrawLegendeDiagrammes()
            End If
        End Sub

        Public Sub DrawEMF(ByVal g As Graphics)
        End Sub

        ''' <summary>
        ''' Draws the frame, title and items at mLeg.mPosition, placing items relative to that point
        ''' through a translate and restoring the graphics state at the end. Coordinates pass
        ''' through CShort, so a value outside the Short range throws an overflow exception.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)
            Dim PtCentre As PointF
            Dim W, H, PosX, PosY As Integer
            If IsMasquer = True Then Exit Sub
            'Rectangle de la légende
            Dim Rec As Point = New Point(mLeg.mPosition.X, mLeg.mPosition.Y)
            ' The title text is rebuilt from its macro on every draw, then measured so that
            ' Titre.S holds its size for the offsets below.
            Titre.mTexte.MacroTexte = GetTexteGlobal()
            Titre.mTexte.GetSize(g)
            Dim DX, DY As Integer
            DX = 0
            DY = 0
            ' Moves the item area clear of the title. For a title 20 pixels high, InHaut gives DY
            ' = 30, OnHaut gives DY = 15 and InVerticalGauche gives DX = 25.
            If Titre.mTitrePos = MyTitreLegend.TitrePosition.InHaut Then
                DY = Titre.S.Height + 10
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.OnHaut Then
                DY = Titre.S.Height / 2 + 5
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.InVerticalGauche Then
                DX = Titre.S.Height + 5
            End If

            SetBounds()
            If List.Count = 0 Then Exit Sub
            ' More than 40 items force the horizontal gradient layout, and the change stays in
            ' Orientation.
            If List.Count > 40 And Not (Orientation = TypeOrientationLegende.ContinueHorizontale Or Orientation = TypeOrientationLegende.ContinueVerticale) Then
                Orientation = TypeOrientationLegende.ContinueHorizontale
            End If
            Dim tmpW As Integer = mLeg.mSizePuce.Width
            Dim tmpH As Integer = mLeg.mSizePuce.Height
            Dim tmpP As Integer = mLeg.mEspacePuce
            Dim isFirst, isLast As Boolean
            Dim Idx, IdxL As Integer
            ' Centre of the legend box; DrawCadre rebuilds the same box from it. For example,
            ' position (100, 50) with Size 80×40 gives the centre (140, 70).
            Dim Center As Point = New Point(CInt(Rec.X + Size.Width / 2), CInt(Rec.Y + Size.Height / 2))
            PtCentre = Center
            If Me.IsCadre Then DrawCadre(g, PtCentre)
            Dim gs As GraphicsState = g.Save()
            ' From here on, all coordinates are relative to the legend position.
            g.TranslateTransform(Rec.X, Rec.Y)
            Titre.Draw(g, New Rectangle(0, 0, Size.Width, Size.Height))
            If mIsLegendAuto = False Then
                If Orientation = TypeOrientationLegende.Verticale Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        ' First and last are judged by collection position, not drawing rank. The
                        ' first and last macro texts therefore follow items 0 and Count-1 wherever
                        ' the sort places them.
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        ' Row i starts at DY + i × (spacing + bullet height). With a bullet height
                        ' of 12 and spacing of 4, rows start at 0, 16 and 32.
                        Me.Item(Idx).DrawLegende(g, CShort(DX), CShort(DY + i * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.Libre Then
                    ' The free layout walks the collection directly and ignores OrderDraw.
                    For Idx = 0 To List.Count - 1
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        Me.Item(Idx).DrawLibre(g, CShort(Size.Width + tmpW), CShort(tmpP), isFirst, isLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.Horizontale Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        ' Each column advances by Size.Width plus the bullet width.
                        Me.Item(Idx).DrawHorizontale(g, CShort(DX + i * (Size.Width + tmpW)), CShort(Size.Width + tmpW), CShort(Size.Height), isFirst, isLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.DeuxLignes Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        ' Even ranks go to the top row and odd ranks to the second, filling column
                        ' by column; CInt(i / 2) equals i / 2 only for even i. For example, rank 3
                        ' lands in column 1 of the second row.
                        If CInt(i / 2) = i / 2 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + (i / 2) * (Size.Width + tmpW)), CShort(DY), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        Else
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 1) / 2) * (Size.Width + tmpW)), CShort(DY + (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        End If
                    Next
                ElseIf Orientation = TypeOrientationLegende.TroisLignes Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        ' The row is i Mod 3 and the column is (i - row) / 3, which divides
                        ' exactly; rank 7 gives row 1, column 2. The four-, five- and six-row
                        ' layouts follow the same rule with their own divisor.
                        If i Mod 3 = 0 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + (i / 3) * (Size.Width + tmpW)), CShort(DY), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 3) = 1 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 1) / 3) * (Size.Width + tmpW)), CShort(DY + 1 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 3) = 2 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 2) / 3) * (Size.Width + tmpW)), CShort(DY + 2 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        End If
                    Next
                ElseIf Orientation = TypeOrientationLegende.QuatreLignes Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        If i Mod 4 = 0 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + (i / 4) * (Size.Width + tmpW)), CShort(DY), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 4) = 1 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 1) / 4) * (Size.Width + tmpW)), CShort(DY + 1 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 4) = 2 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 2) / 4) * (Size.Width + tmpW)), CShort(DY + 2 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 4) = 3 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 3) / 4) * (Size.Width + tmpW)), CShort(DY + 3 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        End If
                    Next
                ElseIf Orientation = TypeOrientationLegende.CinqLignes Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        If i Mod 5 = 0 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + (i / 5) * (Size.Width + tmpW)), CShort(DY), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 5) = 1 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 1) / 5) * (Size.Width + tmpW)), CShort(DY + 1 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 5) = 2 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 2) / 5) * (Size.Width + tmpW)), CShort(DY + 2 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 5) = 3 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 3) / 5) * (Size.Width + tmpW)), CShort(DY + 3 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 5) = 4 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 4) / 5) * (Size.Width + tmpW)), CShort(DY + 4 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        End If
                    Next
                ElseIf Orientation = TypeOrientationLegende.SixLignes Then
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0)
                        isLast = (Idx = List.Count - 1)
                        If i Mod 6 = 0 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + (i / 6) * (Size.Width + tmpW)), CShort(DY), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 6) = 1 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 1) / 6) * (Size.Width + tmpW)), CShort(DY + 1 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 6) = 2 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 2) / 6) * (Size.Width + tmpW)), CShort(DY + 2 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 6) = 3 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 3) / 6) * (Size.Width + tmpW)), CShort(DY + 3 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 6) = 4 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 4) / 6) * (Size.Width + tmpW)), CShort(DY + 4 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        ElseIf (i Mod 6) = 5 Then
                            Me.Item(Idx).DrawC3L2(g, CShort(DX + ((i - 5) / 6) * (Size.Width + tmpW)), CShort(DY + 5 * (tmpP + tmpH)), CShort(Size.Width + tmpW), CShort(tmpH + tmpP), isFirst, isLast)
                        End If
                    Next
                ElseIf Orientation = TypeOrientationLegende.ContinueHorizontale Then
                    ' The gradient length overwrites Size.Width. Each cell is about two pixels
                    ' wider than the step between cells, so neighbouring cells overlap. For
                    ' example, a length of 200 with 50 items gives a step of 4 and W = 6.
                    Size.Width = HauteurDegrade
                    W = CInt(Size.Width / List.Count + 2)
                    If W < 1 Then W = 1
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        ' Here isFirst marks the two ends and the middle item: positions 0, 5 and
                        ' 9 for 10 items, or 0, 5 and 8 for 9 items. isLast is always passed as
                        ' False.
                        isFirst = (Idx = 0 Or Idx = List.Count - 1 Or Idx = List.Count / 2 Or Idx = (List.Count + 1) / 2)
                        PosX = CInt(i / List.Count * Size.Width)
                        Me.Item(Idx).DrawContinueHorizontal(g, CShort(DX + PosX), CShort(DY), CShort(W), CShort(tmpH), isFirst, False)
                    Next
                ElseIf Orientation = TypeOrientationLegende.ContinueVerticale Then
                    ' Vertical strip: the same rules applied to Size.Height, drawn by the same
                    ' routine with the bullet width and cell height H.
                    Size.Height = HauteurDegrade
                    H = CInt(Size.Height / List.Count + 2)
                    If H < 1 Then H = 1
                    For i As Integer = 0 To List.Count - 1
                        Idx = CInt(Me.OrderDraw.Item(i))
                        isFirst = (Idx = 0 Or Idx = List.Count - 1 Or Idx = List.Count / 2 Or Idx = (List.Count + 1) / 2)
                        PosY = CInt(i / List.Count * Size.Height)
                        Me.Item(Idx).DrawContinueHorizontal(g, CShort(DX), CShort(DY + PosY), CShort(tmpW), CShort(H), isFirst, False)
                    Next
                End If

            Else
                ' Automatic legend: one row per item, each Size.Height tall, whatever the
                ' orientation.
                For IdxL = 0 To List.Count - 1
                    Idx = CInt(Me.OrderDraw.Item(IdxL))
                    isFirst = (Idx = 0)
                    isLast = (Idx = List.Count - 1)
                    Me.Item(Idx).DrawLegende(g, CShort(DX), CShort(DY + IdxL * Size.Height), CShort(Size.Width + tmpW), CShort(Size.Height), isFirst, isLast)
                Next
            End If
            g.Restore(gs)
        End Sub

        ''' <summary>
        ''' Fills the legend box centred on Center, then outlines it, so the border is painted over
        ''' the background.
        ''' </summary>
        Private Sub DrawCadre(ByVal g As Graphics, ByVal Center As PointF)
            Dim R As RectangleF = New RectangleF(CSng(Center.X - Size.Width / 2), CSng(Center.Y - Size.Height / 2), CSng(Size.Width), CSng(Size.Height))
            mLeg.Back.DrawRectangle(g, R)
            mLeg.Bord.DrawRectangle(g, R)
        End Sub

        ''' <summary>
        ''' Takes the anchor and appearance from the dock group, gives each item a copy of the
        ''' group's text style, then reapplies the shared settings to all items.
        ''' </summary>
        Public Sub GetProprietesFromGroupe(ByVal g As MyDockManager) Implements IDockable.GetProprietesFromGroupe
            Me.mAncre = g.mAncre
            Me.mLeg = g.mLeg.Clone
            For i As Integer = 0 To Count - 1
                Item(i).mLeg.mT = g.mLeg.mT.Clone
            Next
            Me.ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' Compares the previous anchor mAncre with the new anchor A before overwriting it. Moving
        ''' from the top or bottom edge to another anchor builds a rectangle a third as wide (300
        ''' becomes 100), moving from a side builds one a third as tall, and either rectangle goes
        ''' to the Bounds setter. mAncre is updated before RecalculAncrage so that the manager sees
        ''' the new anchor.
        ''' </summary>
        Public Sub SetAncrage(ByVal A As AncreEnum) Implements IDockable.SetAncrage
            Select Case mAncre
                Case AncreEnum.Haut, AncreEnum.Bas
                    If Not (A = AncreEnum.Bas Or A = AncreEnum.Haut) Then
                        Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, CInt(Bounds.Width / 3), Bounds.Height)
                    End If
                Case AncreEnum.Gauche, AncreEnum.Droite
                    If Not (A = AncreEnum.Gauche Or A = AncreEnum.Droite) Then
                        Me.Bounds = New Rectangle(Bounds.X, Bounds.Y, Bounds.Width, CInt(Bounds.Height / 3))
                    End If
            End Select
            mAncre = A
            Me.DockManager.RecalculAncrage()
        End Sub

        ''' <summary>Procéde à l'affichage de la Légende</summary>
        Public Property IsAffiche() As Boolean Implements IDockable.IsAffiche
            Get
                Return Not IsMasquer
            End Get
            Set(ByVal value As Boolean)
                Me.IsMasquer = Not value
            End Set
        End Property

        ''' <summary>Procéde à l'affichage du cadre de fond de la Légende</summary>
        Public Property IsCadre() As Boolean Implements IDockable.IsCadre
            Get
                Return mIsCadre
            End Get
            Set(ByVal value As Boolean)
                mIsCadre = value
            End Set
        End Property

        ''' <summary>Retourne ou définit le parent de type Carte de la Légende</summary>
        Public Property Carte() As ICarte Implements IDockable.Carte
            Get
                Return oC
            End Get
            Set(ByVal value As ICarte)
                oC = value
            End Set
        End Property

        ''' <summary>Retourne ou définit le cadre de dessin de la Légende</summary>
        Public Property CadreDispo() As Rectangle Implements IDockable.CadreDispo
            Get
                Return mCadreDispo
            End Get
            Set(ByVal value As Rectangle)
                mCadreDispo = value
            End Set
        End Property

        ''' <summary>Retourne ou définit le gestionnaire de positionelment de la Légende</summary>
        Public Property DockManager() As MyDockManager Implements IDockable.DockManager
            Get
                Return Me.mManager
            End Get
            Set(ByVal value As MyDockManager)
                Me.mManager = value
            End Set
        End Property

        ''' <summary>Retourne ou définit l'Identifiant (sa clé d'accéder dans la collection "Legendes" de la Carte) de la Légende </summary>
        Public Property Id() As String
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                Me.mID = value
            End Set
        End Property

        ''' <summary>Retourne ou définit le nom du calque requis pour affiché la légende et où doit se positionner la Légende</summary>
        Public Property Calque() As String Implements IDockable.Calque
            Get
                Return Me.mCalque
            End Get
            Set(ByVal value As String)
                Me.mCalque = value
            End Set
        End Property

        ''' <summary>Retourne ou définit le type d'ancrage sur la cadre normal d'affichage carte de la Légende</summary>
        Public Property Ancre() As AncreEnum Implements IDockable.Ancre
            Get
                Return Me.mAncre
            End Get
            Set(ByVal value As AncreEnum)
                Me.mAncre = value
            End Set
        End Property

        ''' <summary>Retourne les coordonnées (absolues) dans un rectangle de la Légende</summary>
        Public Property Bounds() As Rectangle Implements IDockable.Bounds
            Get
                ' Recomputed from the legend position and SetBounds on every read.
                Return GetBounds()
            End Get
            Set(ByVal value As Rectangle)
            End Set
        End Property

        ''' <summary>Retourne un Booléen de vérification de la présence du pointeur sur la Légende ou ses items, a des coordonnées (x,y) données en paramétre</summary>
        ''' <remarks>a utiliser  pour savoir si le pointeur est situer sur la Légende ou ses items</remarks>
        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' A hidden legend never reports a hit.
            If IsMasquer = False Then
                Return (GetBounds.Contains(x, y))
            End If
            Return False
        End Function
        ''' <summary>
        ''' Hit test on items: each item's box sits at the legend position plus its
        ''' PositionRelative, with size mWidth × mHeight, and the first item in collection order
        ''' containing the point wins. For example, a legend at (100, 50) with an item offset of (0,
        ''' 20) and size 60×16 covers x from 100 to 159 and y from 70 to 85.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
            'Vérification de la position
            For i As Integer = 0 To Count - 1
                Dim Itm As MyLegend = Item(i)
                Dim R As Rectangle = New Rectangle(mLeg.mPosition.X + Itm.PositionRelative.X, mLeg.mPosition.Y + Itm.PositionRelative.Y, CInt(Itm.mWidth), CInt(Itm.mHeight))
                If R.Contains(x, y) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Same test as IsOnItem, returning the item found or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As MyLegend
            'Vérification de la position
            For i As Integer = 0 To Count - 1
                Dim Itm As MyLegend = Item(i)
                Dim R As Rectangle = New Rectangle(mLeg.mPosition.X + Itm.PositionRelative.X, mLeg.mPosition.Y + Itm.PositionRelative.Y, CInt(Itm.mWidth), CInt(Itm.mHeight))
                If R.Contains(x, y) Then Return Itm
            Next
            Return Nothing
        End Function

        ''' <summary>retourne les coordonnnées brute de la Légende</summary>
        Public Function GetBounds() As Rectangle
            ' The position is read before SetBounds and the size after it.
            Dim P As Point = mLeg.mPosition
            SetBounds()
            Dim R As Rectangle = New Rectangle(P.X, P.Y, Size.Width, Size.Height)
            Return Rectangle.Round(R)
        End Function

        ''' <summary>applique un style à une Légende d'une carte</summary>
        Public Sub SetStyle(ByVal Cl As MyLegends)
            ' Copies the style legend's settings, including its sort and drawing order, then
            ' rebuilds the items from Cl's items through Add, so each one gets this legend's
            ' template and a rank; GetIndexFrom then copies Cl's ranks position by position. Titre
            ' and Stat are not taken from Cl.
            mLeg = Cl.mLeg.Clone
            mIsLegendAuto = Cl.mIsLegendAuto
            Size = Cl.Size
            mAncre = Cl.mAncre
            mIsCadre = Cl.mIsCadre
            Orientation = Cl.Orientation
            MacroTexte = Cl.MacroTexte
            FirstMacroTexte = Cl.FirstMacroTexte
            LastMacroTexte = Cl.LastMacroTexte
            IsTextePerso = Cl.IsTextePerso
            HauteurDegrade = Cl.HauteurDegrade
            mType = Cl.mType
            OrderDraw = CType(Cl.OrderDraw.Clone, ArrayList)
            Tri = Cl.Tri
            OrdreTri = Cl.OrdreTri
            Me.Clear()
            For i As Integer = 0 To Cl.Count - 1
                Add(Cl.Item(i))
            Next
            Me.GetIndexFrom(Cl)
            IsMasquer = Cl.IsMasquer
        End Sub

        ''' <summary>retourne une copie d'une Légende</summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Shared settings are set before the item loop because Add applies them to each cloned
            ' item. The parent map, the layer and the dock manager are shared with the source.
            Dim C As MyLegends = New MyLegends()
            C.mID = mID
            C.mManager = mManager
            C.mAncre = mAncre
            C.mCalque = mCalque
            C.mIsCadre = mIsCadre
            C.mLeg = mLeg.Clone
            C.Stat = CType(Stat.Clone, MyStat)
            C.Titre = Titre.Clone
            C.mIsLegendAuto = mIsLegendAuto
            C.Size = Size
            C.Orientation = Orientation
            C.Stat = Stat.Clone
            C.LabelValeur = LabelValeur
            C.MacroTexte = MacroTexte
            C.FirstMacroTexte = FirstMacroTexte
            C.LastMacroTexte = LastMacroTexte
            C.IsTextePerso = IsTextePerso
            C.HauteurDegrade = HauteurDegrade
            C.mType = mType
            C.oC = oC
            C.oIL = oIL
            C.OrderDraw = CType(OrderDraw.Clone, ArrayList)
            C.Tri = Tri
            C.OrdreTri = OrdreTri
            If Var IsNot Nothing Then
                C.Var = CType(Me.Var.Clone, SELRAZO.Carte.Base.Variables.MyVariable)
            End If
            If VarTri IsNot Nothing Then
                C.VarTri = VarTri.Clone
            End If

            For i As Integer = 0 To Count - 1
                C.Add(CType(Item(i).Clone, MyLegend))
            Next
            ' Add numbers the clones from 0 to Count-1, so the source ranks are copied back
            ' afterwards.
            C.GetIndexFrom(Me)
            C.IsMasquer = IsMasquer
            Return C
        End Function

        ''' <summary>Dispose de la Légende</summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' Disposes the statistics and every item before emptying the collection.
            Stat.Dispose()
            For Each Lg As MyLegend In Me
                Lg.Dispose()
            Next
            Me.Clear()
        End Sub

#Region "Serialiable"

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs the ordinary constructor first so that every field gets its configured default,
            ' then MySerialiseur fills in the values found in info.
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyLegend), True, False)
        End Sub

        ''' <summary>
        ''' Hands the fields to MySerialiseur with the same arguments the constructor above uses for
        ''' reading.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyLegend), True, False)
        End Sub

#End Region

    End Class

End Namespace
