' Holds the entries of one map legend as a list of MyLegend and carries the settings they share:
' style, title, macro texts, orientation, anchor and sort. Shared settings live on the collection
' and reach each entry only through SetProprietesTo, which Add and ChangeProprietesItems call, so
' every change to mLeg or the macro texts must be followed by ChangeProprietesItems. Draw builds
' the title text with GetTexteGlobal, sizes the legend with SetBounds, orders the entries into
' OrderDraw with TriDessin, then lays them out by Orientation in coordinates translated to the
' legend's position. GetBounds, the dock interface and the hit tests reuse the sizes SetBounds
' computes. The legend is saved and restored through XML, a layer command syntax, BinaryFormatter
' bytes and Clone, and edited through modal property dialogs that work on a copy.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Legendes
    Partial Public Class MyLegends
        Inherits System.Collections.Generic.List(Of MyLegend)

        Implements Selrazo.Carte.Base.Divers.ICalque
        Implements ICloneable
        Implements IDisposable
        Implements Selrazo.Carte.Base.Divers.IDockable

        Public mID As String
        ''' <summary>
        ''' Dock manager for anchored legends: the Bounds setter asks it for the anchored location
        ''' and SetAncrage asks it to recompute placements.
        ''' </summary>
        Public mManager As Selrazo.Carte.Base.Divers.MyDockManager
        ''' <summary>
        ''' Edge or corner the legend is docked to; with Flottant the Bounds setter leaves the
        ''' legend where it is put.
        ''' </summary>
        Public mAncre As Selrazo.Carte.Base.Divers.AncreEnum = Selrazo.Carte.Base.Divers.AncreEnum.HautDroite
        Public mCalque As String
        ''' <summary>
        ''' When set, Draw paints the frame (background, then border) over GetBounds before the
        ''' title and the entries.
        ''' </summary>
        Public mIsCadre As Boolean = True
        Public mCadreDispo As Rectangle
        ''' <summary>
        ''' Kind of layer the legend describes; SetProprietesTo copies it into each entry, and
        ''' GetTexteGlobal looks up a label only for some kinds.
        ''' </summary>
        Public mType As TypeDeLegende = TypeDeLegende.Classes

        'Position
        Public Enum TypeOrientationLegende
            Horizontale = 0
            Verticale = 1
            ''' <summary>
            ''' DeuxLignes through SixLignes carry their row count as their value (2 to 6);
            ''' SetBounds and GetBounds use that number directly.
            ''' </summary>
            DeuxLignes = 2
            TroisLignes = 3
            QuatreLignes = 4
            CinqLignes = 5
            SixLignes = 6
            ContinueVerticale = 7
            ContinueHorizontale = 8
            ''' <summary>
            ''' Libre draws each entry at its own PositionRelative, in list order, ignoring
            ''' OrderDraw.
            ''' </summary>
            Libre = 9
        End Enum
        Public Enum TypeDeLegende As Integer
            Classes
            Villes
            Reseaux
            Flux
            Diagrammes
            Polygones
            Icones
            Cercles
            Couches
        End Enum

        ''' <summary>
        ''' The starting orientation comes from the application configuration; Draw may switch it to
        ''' ContinueHorizontale when there are more than 40 entries.
        ''' </summary>
        Public Orientation As TypeOrientationLegende = CType(Selrazo.Config.Déclarations.CONFIG.CARTE.LegOrientation, TypeOrientationLegende)
        ''' <summary>
        ''' Style shared by all entries; each entry gets its own clone through SetProprietesTo, so
        ''' edits here reach the entries only after ChangeProprietesItems.
        ''' </summary>
        Public mLeg As Selrazo.Graph.MyLegend = New Selrazo.Graph.MyLegend(Selrazo.Config.Déclarations.CONFIG.CARTE.Legende)
        Public Categorie As String
        ''' <summary>
        ''' Macro texts that SetProprietesTo copies into every entry, together with IsTextePerso.
        ''' </summary>
        Public MacroTexte As String = Selrazo.Config.Déclarations.CONFIG.CARTE.LegMacroTexte
        Public FirstMacroTexte As String = Selrazo.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
        Public LastMacroTexte As String = Selrazo.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
        Public IsTextePerso As Boolean = False
        ''' <summary>
        ''' Automatic layout: Draw stacks every entry as a row of Size.Height, and SetBounds sets
        ''' that height to a single line.
        ''' </summary>
        Public mIsLegendAuto As Boolean = False
        ''' <summary>
        ''' Length in points of the continuous layouts: Draw and SetBounds use it as the width for
        ''' ContinueHorizontale and as the height for ContinueVerticale.
        ''' </summary>
        Public HauteurDegrade As Integer = Selrazo.Config.Déclarations.CONFIG.CARTE.LegHauteurDegrade
        ''' <summary>
        ''' Size of one column, recomputed by SetBounds on each Draw and each GetBounds; the
        ''' anchored Bounds setter keeps it unchanged.
        ''' </summary>
        Public Size As Size = Nothing
        ''' <summary>
        ''' Text put in place of &amp;label in the title; GetTexteGlobal fills it from a variable
        ''' only while it is empty and keeps it afterwards.
        ''' </summary>
        Public LabelValeur As String
        Public Titre As MyTitreLegend = New MyTitreLegend
        ''' <summary>
        ''' Statistics whose macros GetTexteGlobal substitutes into the title text.
        ''' </summary>
        Public Stat As Selrazo.Carte.Base.Variables.MyStat = New Selrazo.Carte.Base.Variables.MyStat
        Public oC As Selrazo.Carte.Base.Divers.ICarte 'Carte associé à la legende
        Public oIL As Selrazo.Carte.Base.Divers.ILegendable 'Classe de dessin des objets legendable
        Public Var As Selrazo.Carte.Base.Variables.MyVariable 'Variable 
        ''' <summary>
        ''' Set by SetTriVariable; GetIndexFrom and GetProprietesFromObjets take another list's
        ''' reference, while Clone takes a copy.
        ''' </summary>
        Public VarTri As Selrazo.Parseur.MyVariable 'Variable de tri des legende à partir des tuiles
        Public Const LegendeCategorie As String = "&categorie &n"

#Region "//// Tris légende"
        ''' <summary>
        ''' Sort keys used by TriDessin: Aucun keeps list order, Categorie uses each entry's
        ''' category, NObs its Stat.N, Max its Stat.Moyenne, and Indice and Variable its Index as
        ''' set by the order dialogs or SetTriVariable.
        ''' </summary>
        Public Enum TypeDeTri
            Aucun = 0
            Categorie = 1
            NObs = 2
            Max = 3
            Indice = 4
            Variable = 5
        End Enum
        Public Enum TypeOrdreTri
            Ascendant = 0
            Descendant = 1
        End Enum
        ''' <summary>
        ''' Sort kind and direction read by TriDessin; GetArrayValeur can switch Tri to Aucun on its
        ''' own when a category is missing.
        ''' </summary>
        Public Tri As TypeDeTri = TypeDeTri.Aucun
        Public OrdreTri As TypeOrdreTri = TypeOrdreTri.Ascendant

        ''' <summary>
        ''' Entry positions in drawing order, filled by TriDessin; Draw reads OrderDraw(I) for the
        ''' I-th drawn entry, so the list must hold Count items before drawing.
        ''' </summary>
        Public OrderDraw As New ArrayList
        ''' <summary>
        ''' Hidden legend: Draw, IsOnObject and the syntax writers treat it as absent; IsAffiche is
        ''' its negation.
        ''' </summary>
        Public IsMasquer As Boolean = False
#End Region

#Region "///  Serialisation en XML"
        ''' <summary>
        ''' Each child node is optional, and a missing node keeps the current value. Reading follows
        ''' a fixed order, and a malformed Boolean or enum name throws, leaving the fields read
        ''' before it already set. The list must already hold its entries, because this only
        ''' restores their texts and positions.
        ''' </summary>
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim Its As System.Xml.XPath.XPathNodeIterator

            'Legende
            Dim itP As System.Xml.XPath.XPathNodeIterator

            Its = It.Current.Select("IsMasquer")
            If Its.MoveNext Then IsMasquer = Boolean.Parse(Its.Current.Value)

            ' Enum.TryParse ignores case; on text that names no member it writes the enum's zero
            ' value into mAncre instead of keeping the old one.
            Its = It.Current.Select("Ancre")
            If Its.MoveNext Then
                [Enum].TryParse(Its.Current.Value, True, mAncre)
            End If


            Its = It.Current.Select("Legende")
            ' mLeg reads its own sub-tree; the entries keep the old style until
            ' ChangeProprietesItems runs at the end.
            If Its.MoveNext Then mLeg.SetXML(Its)

            Its = It.Current.Select("Position")
            If Its.MoveNext Then mLeg.mPosition = Selrazo.Config.MyXML.GetPointFromXML(Its.Current.Value)

            ' Enum.Parse here is case-sensitive and throws on an unknown name, unlike the TryParse
            ' used for the anchor.
            Its = It.Current.Select("Type") : If Its.MoveNext Then mType = CType([Enum].Parse(GetType(TypeDeLegende), Its.Current.Value), TypeDeLegende)
            Its = It.Current.Select("Orientation") : If Its.MoveNext Then Orientation = CType([Enum].Parse(GetType(TypeOrientationLegende), Its.Current.Value), TypeOrientationLegende)
            Its = It.Current.Select("Categorie") : If Its.MoveNext Then Categorie = Its.Current.Value
            Its = It.Current.Select("Texte") : If Its.MoveNext Then MacroTexte = Its.Current.Value
            Its = It.Current.Select("FirstTexte") : If Its.MoveNext Then FirstMacroTexte = Its.Current.Value
            Its = It.Current.Select("LastTexte") : If Its.MoveNext Then LastMacroTexte = Its.Current.Value
            Its = It.Current.Select("IsTextePerso") : If Its.MoveNext Then IsTextePerso = Boolean.Parse(Its.Current.Value)
            Its = It.Current.Select("IsLegendAuto") : If Its.MoveNext Then Me.mIsLegendAuto = Boolean.Parse(Its.Current.Value)
            Its = It.Current.Select("Titre") : If Its.MoveNext Then Titre.SetXML(Its)

            ' Item nodes are matched to the existing entries by position: none are created,
            ' surplus nodes are dropped once the list runs out, and entries with no node keep
            ' their texts and positions.
            Dim I As Integer = 0
            Its = It.Current.Select("Item")
            Do While Its.MoveNext
                If Me.Count <= I Then Exit Do
                Dim R As MyLegend = Me(I)
                If R IsNot Nothing Then
                    itP = Its.Current.Select("TexteOrigine") : If itP.MoveNext Then R.TexteOrigine = itP.Current.Value
                    itP = Its.Current.Select("TextePerso") : If itP.MoveNext Then R.TextePerso = itP.Current.Value
                    itP = Its.Current.Select("PositionRelative") : If itP.MoveNext Then R.PositionRelative = Selrazo.Config.MyXML.GetPointFromXML(itP.Current.Value)
                End If
                I += 1
            Loop
            ' Pushes the loaded style and macro texts into every entry.
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Reads the same settings as SetXML but leaves the entries' texts and positions alone and
        ''' reads the title through its style reader, so a saved style fits a legend whose entries
        ''' differ.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim Its As System.Xml.XPath.XPathNodeIterator

            Its = It.Current.Select("IsMasquer")
            If Its.MoveNext Then IsMasquer = Boolean.Parse(Its.Current.Value)

            Its = It.Current.Select("Ancre")
            If Its.MoveNext Then
                [Enum].TryParse(Its.Current.Value, True, mAncre)
            End If


            Its = It.Current.Select("Legende")
            If Its.MoveNext Then mLeg.SetXML(Its)

            Its = It.Current.Select("Position")
            If Its.MoveNext Then mLeg.mPosition = Selrazo.Config.MyXML.GetPointFromXML(Its.Current.Value)

            Its = It.Current.Select("Type") : If Its.MoveNext Then mType = CType([Enum].Parse(GetType(TypeDeLegende), Its.Current.Value), TypeDeLegende)
            Its = It.Current.Select("Orientation") : If Its.MoveNext Then Orientation = CType([Enum].Parse(GetType(TypeOrientationLegende), Its.Current.Value), TypeOrientationLegende)
            Its = It.Current.Select("Categorie") : If Its.MoveNext Then Categorie = Its.Current.Value
            Its = It.Current.Select("Texte") : If Its.MoveNext Then MacroTexte = Its.Current.Value
            Its = It.Current.Select("FirstTexte") : If Its.MoveNext Then FirstMacroTexte = Its.Current.Value
            Its = It.Current.Select("LastTexte") : If Its.MoveNext Then LastMacroTexte = Its.Current.Value
            Its = It.Current.Select("IsTextePerso") : If Its.MoveNext Then IsTextePerso = Boolean.Parse(Its.Current.Value)
            Its = It.Current.Select("IsLegendAuto") : If Its.MoveNext Then Me.mIsLegendAuto = Boolean.Parse(Its.Current.Value)
            Its = It.Current.Select("Titre") : If Its.MoveNext Then Titre.SetXMLStyle(Its)
            ChangeProprietesItems()
        End Sub
        ''' <summary>
        ''' Writes a Legendes element whose child names are the ones SetXML and SetXMLStyle read.
        ''' Niveau sets the indentation depth of each tag, and IsHeader puts an XML declaration in
        ''' front for a standalone file.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
            Dim D As New System.Text.StringBuilder
            Dim T, T2 As String : T = ""
            For I As Integer = 1 To Niveau : T &= vbTab : Next
            T2 = T & vbTab

            If IsHeader = True Then
                D.Append("<?xml version='1.0' encoding='UTF-8'?>")
                D.Append(vbCrLf)
                D.Append(vbCrLf)
            End If
            'Legende
            Selrazo.Config.MyXML.SetBaliseOuvre(D, Niveau, "Legendes")
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "IsMasquer", IsMasquer.ToString)
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Ancre", mAncre.ToString)
            ' A named style is written through GetXMLNamed; otherwise the full style is written.
            If mLeg.IsNamed() Then
                D.Append(mLeg.GetXMLNamed(Niveau + 1))
            Else
                D.Append(mLeg.GetXML(False, Niveau + 1))
            End If
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Position", Selrazo.Config.MyXML.GetXMLPoint(mLeg.mPosition))
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Type", mType.ToString)
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Orientation", Orientation.ToString)
            ' Free texts go through GetXMLString before they are placed in a tag.
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Categorie", Selrazo.Config.MyXML.GetXMLString(Categorie))
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Ancre", mAncre.ToString)
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "Texte", Selrazo.Config.MyXML.GetXMLString(MacroTexte))
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "FirstTexte", Selrazo.Config.MyXML.GetXMLString(FirstMacroTexte))
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "LastTexte", Selrazo.Config.MyXML.GetXMLString(LastMacroTexte))
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "IsTextePerso", IsTextePerso.ToString)
            Selrazo.Config.MyXML.SetBalise(D, Niveau + 1, "IsLegendAuto", Me.mIsLegendAuto.ToString)
            D.Append(Me.Titre.GetXML(False, Niveau + 1))

            'Items
            Dim R As MyLegend
            ' One Item per entry, in list order, which is the order SetXML matches them back by.
            For J As Integer = 0 To Count - 1
                R = Me(J)
                Selrazo.Config.MyXML.SetBaliseOuvre(D, Niveau + 1, "Item")
                Selrazo.Config.MyXML.SetBalise(D, Niveau + 2, "TexteOrigine", Selrazo.Config.MyXML.GetXMLString(R.TexteOrigine))
                Selrazo.Config.MyXML.SetBalise(D, Niveau + 2, "TextePerso", Selrazo.Config.MyXML.GetXMLString(R.TextePerso))
                Selrazo.Config.MyXML.SetBalise(D, Niveau + 2, "PositionRelative", Selrazo.Config.MyXML.GetXMLPoint(R.PositionRelative))
                Selrazo.Config.MyXML.SetBaliseFerme(D, Niveau + 1, "Item")
            Next

            Selrazo.Config.MyXML.SetBaliseFerme(D, Niveau, "Legendes")
            Return D.ToString
        End Function

#End Region

#Region "/// Test "
        ''' <summary>
        ''' Shadows the list indexer: reading at or past Count gives Nothing instead of throwing,
        ''' and writing there is ignored. A negative index still reaches List(Of T), which throws
        ''' ArgumentOutOfRangeException. The Get*From methods rely on the Nothing result when the
        ''' two lists differ in length.
        ''' </summary>
        Default Public Overloads Property Item(ByVal Index As Integer) As MyLegend
            Get
                If Index >= Count Then Return Nothing
                Return MyBase.Item(Index)
            End Get
            Set(ByVal value As MyLegend)
                If Index < Count Then MyBase.Item(Index) = value
            End Set
        End Property
        ''' <summary>
        ''' Looks up by sort rank, not list position: it returns the first entry whose Index equals
        ''' the argument, or Nothing. Example: entries with Index 2, 0 and 1 give the list's second
        ''' entry for 0.
        ''' </summary>
        Public ReadOnly Property ItemByPosition(ByVal Index As Integer) As MyLegend
            Get
                For I As Integer = 0 To Count - 1
                    If Item(I).Index = Index Then Return Item(I)
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Gives the entry the shared settings and the next rank: the first entry added gets Index
        ''' 0 and the next gets 1, so new entries rank after existing ones until a sort renumbers
        ''' them.
        ''' </summary>
        Public Overloads Sub Add(ByVal Lig As MyLegend)
            SetProprietesTo(Lig)
            Lig.Index = Count
            MyBase.Add(Lig)
        End Sub
        ''' <summary>
        ''' Positions outside 0..Count-1 are ignored. The entry is disposed before it leaves the
        ''' list.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Index As Integer)
            If Index > Count - 1 Or Index < 0 Then Exit Sub
            ' Any exception from Dispose or from the removal is caught and dropped, so the call
            ' returns normally.
            Try

                Item(Index).Dispose()
                RemoveAt(Index)

                ' Entries whose Index is greater than the removed position move down by one.
                ' Example: Index 0,1,2,3 in list order and Remove(1) leave 0,2,3, which become
                ' 0,1,2.
                For I As Integer = 0 To Count - 1
                    If Item(I).Index > Index Then Item(I).Index -= 1
                Next

            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Stores the map and the drawing object that Redraw, GetTexteGlobal and CalqueSetOption
        ''' use, and points each entry back at this collection; entries added later get oParent
        ''' through SetProprietesTo.
        ''' </summary>
        Public Sub SetParent(ByVal oC As Selrazo.Carte.Base.Divers.ICarte, ByVal IL As Selrazo.Carte.Base.Divers.ILegendable)
            Me.oC = oC
            Me.oIL = IL
            For J As Integer = 0 To Count - 1
                Item(J).oParent = Me
            Next
        End Sub

#End Region

#Region "/// Gestion des Textes "
        ''' <summary>
        ''' Resolves the title macro in three passes: &amp;label first, then the statistics macros
        ''' through Stat.GetTexte, then the formatting codes through Fonctions.RemplaceFormat.
        ''' </summary>
        Public Function GetTexteGlobal() As String

            ' In VB a string compared = Nothing is also true when it is empty, so a blank title
            ' macro returns an empty string.
            If Titre.mTexte.MacroTexte = Nothing Then
                Return ""
            Else

                Dim S As String = Titre.mTexte.MacroTexte

                'Label Valeur

                If LabelValeur = "" And (mType = TypeDeLegende.Classes Or mType = TypeDeLegende.Flux Or mType = TypeDeLegende.Reseaux) Then
                    ' Label source: the legend's own variable first, otherwise the map's current
                    ' value variable when oC is a MyCartes with at least one element and a
                    ' ValeurIndex of 0 or more. The variable's Label wins over its Nom unless the
                    ' Label is empty.
                    If Var IsNot Nothing Then
                        If Var.Label <> "" Then LabelValeur = Var.Label Else LabelValeur = Var.Nom
                    Else
                        If oC.Count > 0 AndAlso TypeOf oC Is Selrazo.Carte.Base.MyCartes AndAlso CType(oC, Selrazo.Carte.Base.MyCartes).ValeurIndex >= 0 Then
                            Dim V As Selrazo.Carte.Base.Variables.MyVariable = CType(oC, Selrazo.Carte.Base.MyCartes).Variables(CType(oC, Selrazo.Carte.Base.MyCartes).ValeurIndex)
                            If V.Label <> "" Then LabelValeur = V.Label Else LabelValeur = V.Nom
                        End If
                    End If
                End If

                ' Example: the title macro "&label" with a variable labelled "Population" becomes
                ' "Population" before the statistics and formatting passes.
                S = S.Replace("&label", LabelValeur)

                'Stat
                S = Stat.GetTexte(S)

                'Formatage
                S = Fonctions.RemplaceFormat(S)

                Return S
            End If

        End Function

        ''' <summary>
        ''' Resolves an arbitrary text the same way and returns Nothing for Nothing or an empty
        ''' string.
        ''' </summary>
        Public Function GetTexteGlobal(ByVal Texte As String) As String

            If Texte = Nothing Then
                Return Nothing
            Else

                Dim S As String = Texte

                ' Unlike the parameterless form, only Classes legends fill the label, only from
                ' the map's current variable, and every condition is chained with AndAlso, so a
                ' missing map leaves LabelValeur as it is.
                If LabelValeur = "" AndAlso mType = TypeDeLegende.Classes AndAlso oC IsNot Nothing AndAlso oC.Count > 0 AndAlso TypeOf oC Is Selrazo.Carte.Base.MyCartes AndAlso CType(oC, Selrazo.Carte.Base.MyCartes).ValeurIndex >= 0 Then
                    Dim V As Selrazo.Carte.Base.Variables.MyVariable = CType(oC, Selrazo.Carte.Base.MyCartes).Variables(CType(oC, Selrazo.Carte.Base.MyCartes).ValeurIndex)
                    If V.Label <> "" Then LabelValeur = V.Label Else LabelValeur = V.Nom
                End If

                S = S.Replace("&label", LabelValeur)
                S = Stat.GetTexte(S)
                S = Fonctions.RemplaceFormat(S)
                Return S
            End If

        End Function
#End Region

#Region "/// Categorie : La categorie est une notion en plus . doit on la laisser à ce niveau ? Non "


        ''' <summary>
        ''' True as soon as one entry is flagged IsManquant; an empty list gives False.
        ''' </summary>
        Public Function IsManquant() As Boolean

            For Each R As MyLegend In Me
                If R.IsManquant Then Return True
            Next

            Return False
        End Function
        ''' <summary>
        ''' Removes only the first entry flagged IsManquant and reports whether one was found; call
        ''' it until it returns False to remove them all. Returning at once also keeps the loop from
        ''' running past the shortened list.
        ''' </summary>
        Public Function RemoveManquant() As Boolean
            Dim R As MyLegend
            For I As Integer = 0 To Count - 1
                R = Me.Item(I)
                If R.IsManquant Then
                    Remove(I)
                    Return True
                End If
            Next
            Return False
        End Function
        Public Function GetManquant() As MyLegend
            For Each R As MyLegend In Me
                If R.IsManquant Then Return R
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Compares through ToUpper, so the match ignores case; entries whose Categorie is Nothing
        ''' or empty never match, because &lt;&gt; Nothing is false for both.
        ''' </summary>
        Public Function CategorieExist(ByVal Cat As String) As Boolean

            For Each R As MyLegend In Me
                If R.Categorie <> Nothing AndAlso R.Categorie.ToUpper = Cat.ToUpper Then Return True
            Next
            Return False
        End Function

#End Region


#Region "/// Tri"
        ''' <summary>
        ''' Opens an order dialog only for the Indice and Variable sorts; every other sort, and an
        ''' empty list, returns False, since those orders come from values at draw time.
        ''' </summary>
        Friend Function SetTri() As Boolean
            If Count > 0 Then
                Select Case Tri
                    Case TypeDeTri.Indice
                        Return SetTriIndice()
                    Case TypeDeTri.Variable
                        Return SetTriVariable()
                    Case Else
                End Select
            End If
            Return False
        End Function
        Friend Function SetTriIndice() As Boolean
            ' The dialog edits a working list (F.mLs), and only on OK are its Index values copied
            ' back by position. The form is closed and disposed on both outcomes.
            Dim F As New Selrazo.Carte.Formes.Proprietes.SetOrderLegende(Me)
            If F.ShowDialog = DialogResult.OK Then
                GetIndexFrom(F.mLs)
                F.Close() : F.Dispose()
                Return True
            Else
                F.Close() : F.Dispose()
                Return False
            End If
        End Function
        Friend Function SetTriVariable() As Boolean
            ' Same flow as SetTriIndice, with the variable-based order dialog.
            Dim F As New Selrazo.Carte.Formes.Proprietes.SetOrderLegendeVariable(Me)
            If F.ShowDialog = DialogResult.OK Then
                GetIndexFrom(F.mLs)
                F.Close() : F.Dispose()
                Return True
            Else
                F.Close() : F.Dispose()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Ranks the entries by a second table variable: each entry's TexteOrigine is looked up
        ''' among the values of column VarIndexOri, and the value of column VarIndex2 on the same
        ''' row sets its rank.
        ''' </summary>
        Friend Sub SetTriVariable(ByVal Ta As Selrazo.Data.MyTable, ByVal VarIndexOri As Integer, ByVal VarIndex2 As Integer)
            Dim htVarO2 As New Hashtable
            Dim TabVarO2 As ArrayList
            Dim ListVarO2 As New ArrayList
            Dim DataVarO2 As Selrazo.Data.MyDistinctValues
            Dim ID As Integer
            Dim VarTri As Selrazo.Parseur.MyVariable

            ' The local VarTri shadows the field, so the field is set through Me.
            VarTri = Ta.VariablesAttributs()(VarIndex2)
            Me.VarTri = VarTri


            'Valeur de correspondance
            DataVarO2 = New Selrazo.Data.MyDistinctValues(Ta, VarTri)
            ' TabVarO2 lists the distinct values of the sort variable; a value's position in that
            ' list is its rank.
            TabVarO2 = DataVarO2.TableauDonnees

            Dim T() As String
            Dim VO As String
            Dim V2 As String
            ' Rows run from 1 to N. Only the first row of each original value counts: its sort
            ' value is kept in htVarO2 and its rank is added once to ListVarO2. A sort value
            ' missing from the distinct list gives rank -1, which sorts first.
            For I As Integer = 1 To Ta.N
                T = Ta.RecupLigneTexte(I)
                VO = T(VarIndexOri)
                V2 = T(VarIndex2)
                If htVarO2.Contains(VO) = False Then
                    htVarO2.Add(VO, V2)
                    Dim IListVar2 As Integer = TabVarO2.IndexOf(V2)
                    If ListVarO2.Contains(IListVar2) = False Then ListVarO2.Add(IListVar2)
                End If
            Next
            ' The table is closed once read; the ranks are sorted ascending so that numbering
            ' starts from the lowest rank.
            Ta.CloseTable()
            ListVarO2.Sort()


            ' -1 marks the entries not yet numbered.
            For I As Integer = 0 To Count - 1
                Item(I).Index = -1
            Next


            Dim Vor As String

            ID = 0
            ' Entries get consecutive Index values, rank by rank and in list order within a rank.
            ' Example: rows A→"2", B→"1", C→"2" with the distinct list ("1","2") give B 0, then A
            ' 1 and C 2.
            For J As Integer = 0 To ListVarO2.Count - 1
                For I As Integer = 0 To Count - 1
                    Vor = Me.Item(I).TexteOrigine
                    If htVarO2.Contains(Vor) Then
                        If TabVarO2.IndexOf(htVarO2.Item(Vor)) = ListVarO2(J) Then
                            Me.Item(I).Index = ID
                            ID += 1
                        End If
                    End If
                Next
            Next


            ' Entries whose TexteOrigine never appeared in the table go last, numbered in list
            ' order.
            For I As Integer = 0 To Count - 1
                If Item(I).Index = -1 Then
                    Item(I).Index = ID
                    ID += 1
                End If
            Next

        End Sub


        ''' <summary>
        ''' Rebuilds OrderDraw from scratch on each call; Draw, Redraw and RedrawLegendeDiagrammes
        ''' call it before any layout.
        ''' </summary>
        Public Sub TriDessin()

            OrderDraw.Clear()

            ' UseI marks entries already placed, so equal keys map to distinct entries in list
            ' order.
            Dim UseI As New System.Collections.ArrayList
            For I As Integer = 0 To Count - 1
                UseI.Add(False)
            Next

            For I As Integer = 0 To Count - 1
                Select Case Tri
                    Case TypeDeTri.Aucun
                        Select Case OrdreTri
                            ' Without a sort, ascending is list order and descending is reverse
                            ' list order.
                            Case TypeOrdreTri.Ascendant : OrderDraw.Add(I)
                            Case TypeOrdreTri.Descendant : OrderDraw.Add(Count - 1 - I)
                        End Select
                    Case TypeDeTri.Indice, TypeDeTri.Variable
                        Dim Val As ArrayList = GetArrayValeurTri()
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Index = Val(I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Index = Val(Count - 1 - I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                        End Select
                    Case TypeDeTri.Categorie
                        ' The category keys are compared as strings; GetArrayValeurTri can set Tri
                        ' to Aucun during this call, and later steps then take the Aucun branch.
                        Dim Val As ArrayList = GetArrayValeurTri()
                        ' An entry with no category has turned the sort off (Tri Aucun): list order.
                        If Tri = TypeDeTri.Aucun Then OrderDraw.Add(If(OrdreTri = TypeOrdreTri.Descendant, Count - 1 - I, I)) : Continue For
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Categorie = Val(I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Categorie = Val(Count - 1 - I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                        End Select
                    Case TypeDeTri.NObs
                        ' Example: Stat.N values 5, 2, 5 sort to 2, 5, 5; ascending OrderDraw is
                        ' 1,0,2 and descending is 0,2,1.
                        Dim Val As ArrayList = GetArrayValeurTri()
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Stat.N = Val(I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Stat.N = Val(Count - 1 - I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                        End Select
                    Case TypeDeTri.Max
                        ' The Max sort keys on each entry's Stat.Moyenne.
                        Dim Val As ArrayList = GetArrayValeurTri()
                        Select Case OrdreTri
                            Case TypeOrdreTri.Ascendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Stat.Moyenne = Val(I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                            Case TypeOrdreTri.Descendant
                                For J As Integer = 0 To Count - 1
                                    If Me.Item(J).Stat.Moyenne = Val(Count - 1 - I) And Not UseI(J) Then
                                        UseI(J) = True
                                        OrderDraw.Add(J)
                                        Exit For
                                    End If
                                Next
                        End Select
                End Select


            Next

        End Sub
        ''' <summary>
        ''' Returns one key per entry, in list order, for the current Tri; an empty list gives an
        ''' empty result.
        ''' </summary>
        Public Function GetArrayValeur() As System.Collections.ArrayList
            Dim V As New ArrayList
            Select Case Tri
                Case TypeDeTri.Aucun
                    For I As Integer = 0 To Count - 1
                        V.Add(I)
                    Next
                Case TypeDeTri.Indice, TypeDeTri.Variable
                    For I As Integer = 0 To Count - 1
                        V.Add(Me.Item(I).Index)
                    Next
                Case TypeDeTri.Categorie
                    For I As Integer = 0 To Count - 1
                        ' Any entry with no category switches Tri to Aucun for good, and the
                        ' recursive call then returns the positions 0..Count-1; the change stays
                        ' in the field after this call.
                        If Me.Item(I).Categorie = Nothing Then
                            Tri = TypeDeTri.Aucun
                            V.Clear()
                            V = GetArrayValeur()
                            Exit For
                        Else
                            V.Add(Me.Item(I).Categorie)
                        End If
                    Next
                Case TypeDeTri.NObs
                    For I As Integer = 0 To Count - 1
                        V.Add(Me.Item(I).Stat.N)
                    Next
                Case TypeDeTri.Max
                    For I As Integer = 0 To Count - 1
                        V.Add(Me.Item(I).Stat.Moyenne)
                    Next
            End Select
            Return V
        End Function
        ''' <summary>
        ''' Sorted with ArrayList's default comparer: numbers by value, categories as strings.
        ''' </summary>
        Public Function GetArrayValeurTri() As ArrayList
            Dim V As ArrayList = GetArrayValeur()
            V.Sort()
            Return V
        End Function

#End Region 


#Region "/// Proprietes"
        ''' <summary>
        ''' Opens the properties dialog on this legend and the optional class intervals; on OK the
        ''' dialog's edited copy is applied in steps, and on Cancel nothing changes.
        ''' </summary>
        Public Function SetProprietes(Optional ByVal Inter As Base.Discretisation.MyIntervals = Nothing) As Boolean
            Dim F As New Selrazo.Carte.Formes.Proprietes.LegendesProprietes(Inter, Me)
            If F.ShowDialog = DialogResult.OK Then
                ' Global settings are copied first, so the Libre and sort tests below see the
                ' orientation and sort kind chosen in the dialog.
                GetProprietesFromObjets(F.mLegend)

                GetTextePersoFrom(F.mLegend)

                If Orientation = TypeOrientationLegende.Libre Then GetPositionsFrom(F.mLegend)

                'Tri
                If Tri = TypeDeTri.Indice Or Tri = TypeDeTri.Variable Then
                    GetIndexFrom(F.mLegend)
                End If


                F.Close() : F.Dispose()
                Return True
            Else
                F.Close() : F.Dispose()
                Return False
            End If
        End Function
        ''' <summary>
        ''' Does nothing and returns False for an empty legend.
        ''' </summary>
        Public Function SetTextePerso() As Boolean
            If Count > 0 Then
                Dim F As New Selrazo.Carte.Formes.Proprietes.LegendesTextePersonnalise(Me)
                If F.ShowDialog = DialogResult.OK Then
                    ' Set on the dialog's copy, so GetProprietesFromObjets carries it into this
                    ' legend and ChangeProprietesItems into every entry.
                    F.mLegends.IsTextePerso = True
                    GetProprietesFromObjets(F.mLegends)

                    GetTextePersoFrom(F.mLegends)

                    F.Close() : F.Dispose()
                    Return True
                Else
                    F.Close() : F.Dispose()
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' On OK the orientation switches to Libre, so Draw places each entry at the relative
        ''' position edited in the dialog.
        ''' </summary>
        Public Function SetPositions() As Boolean
            Dim F As New Selrazo.Carte.Formes.Proprietes.LegendesPositionsRelatives(Me)
            If F.ShowDialog = DialogResult.OK Then
                Me.Orientation = TypeOrientationLegende.Libre
                GetPositionsFrom(F.mLegend)
                F.Close() : F.Dispose()
                Return True
            Else
                F.Close() : F.Dispose()
                Return False
            End If
        End Function
        Public Sub SetProprietesTo(ByRef R As MyLegend)
            ' The entry's own background and arrow are cloned before its style is replaced by a
            ' clone of the shared style, then put back, so these two stay per entry.
            Dim B As Selrazo.Utilities.Dessin.MyBackground = DirectCast(R.mLeg.Back.Clone, Selrazo.Utilities.Dessin.MyBackground)
            Dim F As Selrazo.Utilities.Dessin.MyFleche = DirectCast(R.mLeg.Fleche.Clone, Selrazo.Utilities.Dessin.MyFleche)
            R.mLeg = CType(Me.mLeg.Clone, Selrazo.Graph.MyLegend)
            R.mLeg.Back = B
            R.mLeg.Fleche = F

            R.MacroTexte = MacroTexte
            R.FirstMacroTexte = FirstMacroTexte
            R.LastMacroTexte = LastMacroTexte
            R.IsTextePerso = IsTextePerso
            R.oParent = Me
            R.mType = Me.mType
        End Sub

        ''' <summary>
        ''' Copies by list position; positions past the end of the other list read Nothing through
        ''' Item and are skipped.
        ''' </summary>
        Public Sub GetPositionsFrom(ByVal R As MyLegends)
            Dim L1, L2 As MyLegend
            For I As Integer = 0 To Count - 1
                L1 = Me.Item(I)
                L2 = R.Item(I)
                If Not L1 Is Nothing And Not L2 Is Nothing Then
                    L1.PositionRelative = L2.PositionRelative
                End If
            Next
        End Sub
        ''' <summary>
        ''' Copies the custom texts by list position, with the same handling of unequal lengths.
        ''' </summary>
        Public Sub GetTextePersoFrom(ByVal R As MyLegends)

            Dim L1, L2 As MyLegend
            For I As Integer = 0 To Count - 1
                L1 = Me.Item(I)
                L2 = R.Item(I)
                If Not L1 Is Nothing And Not L2 Is Nothing Then
                    L1.TextePerso = L2.TextePerso
                End If
            Next
        End Sub

        ''' <summary>
        ''' Copies ranks by list position and also takes the other list's VarTri as a shared
        ''' reference.
        ''' </summary>
        Public Sub GetIndexFrom(ByVal R As MyLegends)
            VarTri = R.VarTri
            Dim L1, L2 As MyLegend
            For I As Integer = 0 To Count - 1
                L1 = Me.Item(I)
                L2 = R.Item(I)
                If Not L1 Is Nothing And Not L2 Is Nothing Then
                    L1.Index = L2.Index
                End If
            Next
        End Sub
#End Region

#Region "/// Syntaxe "
        ''' <summary>
        ''' Builds the legend clause of a layer command: escaped macro texts in single quotes, the
        ''' orientation and anchor names, then the style and font clauses only when they are named,
        ''' and the top-left position on request. A hidden legend writes only the Masquer clause.
        ''' </summary>
        Public Function GetSyntaxeCOUCHEMSH(ByVal WithPosition As Boolean) As String
            Dim S As String = ""

            If IsMasquer = False Then
                S &= "  Legende Texte = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(MacroTexte) & "'" & _
                " TexteDeb = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(FirstMacroTexte) & "'" & _
                " TexteFin = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(LastMacroTexte) & "'" & _
                " Orientation = " & Orientation.ToString & _
                " Ancre = '" & Me.Ancre.ToString & "' "

                'Propriétés géométriques
                If Me.mLeg.IsNamed() Then
                    S &= " " & mLeg.GetSyntaxeCOUCHEMSH("") & " "
                End If
                'Police
                If Me.mLeg.mT.IsNamed(False) Then
                    S &= " " & mLeg.mT.GetSyntaxeCOUCHEMSH("TEXTE", False) & " "
                End If


                If WithPosition = True Then
                    S &= " Left = " & mLeg.mPosition.X.ToString & " Top = " & mLeg.mPosition.Y.ToString
                End If
            Else
                S &= "  Legende Masquer"
            End If

            Return S
        End Function

        ''' <summary>
        ''' Group form: the texts are left out and IsGroupe is added, while style, font and position
        ''' follow the same rules.
        ''' </summary>
        Public Function GetSyntaxeGroupeCOUCHEMSH(ByVal WithPosition As Boolean) As String
            Dim S As String = ""
            If IsMasquer = False Then
                S &= "  Legende IsGroupe" &
                " Orientation = " & Orientation.ToString & _
                " Ancre = '" & Me.Ancre.ToString & "' "

                'Propriétés géométriques
                If Me.mLeg.IsNamed() Then S &= " " & mLeg.GetSyntaxeCOUCHEMSH("") & " "
                'Police
                If Me.mLeg.mT.IsNamed(False) Then S &= " " & mLeg.mT.GetSyntaxeCOUCHEMSH("TEXTE", False) & " "


                If WithPosition = True Then
                    S &= " Left = " & mLeg.mPosition.X.ToString & " Top = " & mLeg.mPosition.Y.ToString
                End If
            Else
                S &= "  Legende IsGroupe Masquer"
            End If

            Return S
        End Function
#End Region 'OK


#Region "/// Property"
        ''' <summary>
        ''' Adopts a dialog copy's style and title (both cloned), orientation, gradient length,
        ''' texts, sort and visibility; VarTri is taken by reference. The entries' texts, positions
        ''' and ranks are not touched here, only restyled by ChangeProprietesItems.
        ''' </summary>
        Public Sub GetProprietesFromObjets(ByRef R As Selrazo.Carte.Legendes.MyLegends)

            mLeg = CType(R.mLeg.Clone, Selrazo.Graph.MyLegend)
            Titre = CType(R.Titre.Clone, MyTitreLegend)

            Orientation = R.Orientation
            HauteurDegrade = R.HauteurDegrade
            MacroTexte = R.MacroTexte
            FirstMacroTexte = R.FirstMacroTexte
            LastMacroTexte = R.LastMacroTexte
            IsTextePerso = R.IsTextePerso
            ' The type stays this legend's own: a legend file loaded on another kind of layer keeps it.
            mType = mType

            'Tri
            OrdreTri = R.OrdreTri
            ' Sort kind and direction are taken together, so TriDessin on the next draw follows
            ' the dialog's choice.
            Tri = R.Tri

            VarTri = R.VarTri

            IsMasquer = R.IsMasquer

            ChangeProprietesItems()
        End Sub

        ''' <summary>
        ''' Entries hold clones of the shared style, so this must run after any change to mLeg or
        ''' the macro texts for the entries to show it.
        ''' </summary>
        Public Sub ChangeProprietesItems()
            For I As Integer = 0 To Count - 1
                SetProprietesTo(Item(I))
            Next
        End Sub

        ''' <summary>
        ''' Replaces the three macro texts and pushes them to every entry.
        ''' </summary>
        Public Sub SetLegende(ByVal MacroTexte As String, ByVal FirstMacroTexte As String, ByVal LastMacroTexte As String)
            Me.MacroTexte = MacroTexte
            Me.FirstMacroTexte = FirstMacroTexte
            Me.LastMacroTexte = LastMacroTexte

            ChangeProprietesItems()
        End Sub

#End Region


#Region "/// Serialization"
        ''' <summary>
        ''' Serializes the whole collection, entries and referenced objects included, with
        ''' BinaryFormatter, rewinds the stream and returns its full content.
        ''' </summary>
        Friend Function ByteSerialization() As Byte()
            Dim BinaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            Dim MStream As New System.IO.MemoryStream
            BinaryFormatter.Serialize(MStream, Me)
            MStream.Seek(0, IO.SeekOrigin.Begin)

            Dim Br As New IO.BinaryReader(MStream)
            Br.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim R(CInt(Br.BaseStream.Length)) As Byte
            Return Br.ReadBytes(CInt(Br.BaseStream.Length))
        End Function
        ''' <summary>
        ''' Builds a new MyLegends from bytes written by ByteSerialization; this instance is left
        ''' unchanged.
        ''' </summary>
        Friend Function ByteDeSerialization(ByVal Value() As Byte) As MyLegends

            Dim BinaryFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter

            Dim MStream As New System.IO.MemoryStream
            Dim ImageFile As New IO.BinaryWriter(MStream)
            ImageFile.Write(Value)
            ImageFile.Flush()
            MStream.Seek(0, IO.SeekOrigin.Begin)
            Return DirectCast(BinaryFormatter.Deserialize(MStream), MyLegends)

        End Function
#End Region

#Region "/// Interface mCalque"
        ''' <summary>
        ''' One layer option, Propriétés, at index 0; every other index gives an empty name.
        ''' </summary>
        Public Function CalqueNbOption() As Integer Implements Selrazo.Carte.Base.Divers.ICalque.CalqueNbOption
            Return 1
        End Function
        Public Function CalqueOptionName(ByVal Index As Integer) As String Implements Selrazo.Carte.Base.Divers.ICalque.CalqueOptionName
            Select Case Index
                Case 0 : Return "Propriétés"
                Case Else : Return ""
            End Select
        End Function
        Public Sub CalqueSetOption(ByVal Index As Integer) Implements Selrazo.Carte.Base.Divers.ICalque.CalqueSetOption
            Dim Redefined As Boolean = False
            Select Case Index
                ' After an accepted dialog the legend is re-sorted and redrawn, then the map's
                ' final image is rebuilt and repainted.
                Case 0 : If SetProprietes() Then Redraw() : oC.RedrawBMPFinal() : oC.Invalidate()
            End Select
        End Sub
        Public Function CalqueOptionVignette(ByVal Index As Integer, ByVal W As Int16, ByVal H As Int16) As System.Drawing.Bitmap Implements Selrazo.Carte.Base.Divers.ICalque.CalqueOptionVignette
            ' Returns a transparent W×H bitmap; nothing is drawn for option 0.
            Dim B As New Bitmap(W, H)
            Dim G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.Transparent)
            Select Case Index
                Case 0
            End Select
            G.Dispose()
            Return B
        End Function

        Public Function CalqueHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueHeight
            ' Two 18-point header rows plus 16 per option: 18*2 + 16*1 = 52.
            Return 18 * 2 + 16 * CalqueNbOption()
        End Function
        Public Function CalqueOptionHeight() As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueOptionHeight
            Return 16
        End Function
        Public Function CalqueIndexFromX(ByVal x As Short) As Short Implements Selrazo.Carte.Base.Divers.ICalque.CalqueIndexFromX
            ' Maps a coordinate to an option row below the two 18-point headers, flooring with
            ' Int: x = 40 gives 0, x = 60 gives 1 and x = 20 gives -1.
            Return CType(Int((x - 18 - 18) / 16), Short)
        End Function
#End Region

        ''' <summary>
        ''' Recomputes OrderDraw, then asks the drawing object to redraw the legend; without oIL
        ''' nothing happens.
        ''' </summary>
        Public Sub Redraw()
            If oIL IsNot Nothing Then
                TriDessin()
                oIL.RedrawLegende()
            End If

        End Sub
        ''' <summary>
        ''' Same as Redraw, but through the drawing object's diagram legend routine.
        ''' </summary>
        Public Sub RedrawLegendeDiagrammes()

            If oIL IsNot Nothing Then
                TriDessin()
                oIL.RedrawLegendeDiagrammes()
            End If
        End Sub

#Region "/// Draw"
        Public Sub DrawEMF(ByVal g As System.Drawing.Graphics)

        End Sub
        Public Sub Draw(ByVal g As System.Drawing.Graphics)

            ' A hidden legend draws nothing.
            If IsMasquer = True Then Exit Sub

            Dim Center As PointF
            Dim index As Integer
            Dim p As New Point(mLeg.mPosition.X, mLeg.mPosition.Y)
            Dim Gs As Drawing2D.GraphicsState

            Dim X, Y As Integer

            'Titre
            Titre.mTexte.MacroTexte = GetTexteGlobal()
            Titre.mTexte.Texte = Titre.mTexte.GetTexte(Titre.mTexte.MacroTexte)
            Titre.S = Titre.mTexte.GetSize(g)
            X = 0
            Y = 0
            ' Room for the title: with a title 20 high, InHaut starts the entries at Y = 30,
            ' OnHaut at Y = 15, and InVerticalGauche shifts them right by X = 25.
            If Titre.mTitrePos = MyTitreLegend.TitrePosition.InHaut Then
                Y = CInt(Titre.S.Height + 10)
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.OnHaut Then
                Y = CInt(Titre.S.Height / 2 + 5)
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.InVerticalGauche Then
                X = CInt(Titre.S.Height + 5)
            End If

            SetBounds()
            ' An empty legend draws nothing, neither frame nor title.
            If Count = 0 Then Exit Sub
            ' The drawing order follows the entries the classes were just rebuilt with.
            TriDessin()

            ' Past 40 entries the legend switches to the horizontal gradient; the change stays in
            ' Orientation, so later bounds, syntax and XML use it.
            If Count > 40 AndAlso Not (Orientation = TypeOrientationLegende.ContinueHorizontale Or Orientation = TypeOrientationLegende.ContinueVerticale) Then Orientation = TypeOrientationLegende.ContinueHorizontale

            'Distance entre les puces
            Dim lW As Integer = mLeg.mSizePuce.Width                    'Largeur puce en point
            Dim lH As Integer = mLeg.mSizePuce.Height                   'Hauteur puce en point
            Dim lE As Integer = mLeg.mEspacePuce                        'Espace entre les puces
            Dim IsFirst, IsLast As Boolean


            'Center Legend
            Center = CType(New Point(CInt(p.X + Size.Width / 2), CInt(p.Y + Size.Height / 2)), PointF)
            If mIsCadre Then DrawCadre(g, Center)


            ' Title and entries are drawn in legend-local coordinates, and the saved graphics
            ' state is restored at the end.
            Gs = g.Save
            g.TranslateTransform(p.X, p.Y)
            Titre.Draw(g, New Rectangle(0, 0, Size.Width, Size.Height))


            If Not mIsLegendAuto Then

                If Orientation = TypeOrientationLegende.Verticale Then
                    'Draw
                    For I As Integer = 0 To Count - 1
                        index = OrderDraw(I)
                        IsFirst = index = 0
                        IsLast = index = Count - 1

                        Me.Item(index).DrawLegende(g, CType(X, Int16), CType(Y + I * (lE + lH), Int16), CType(Me.Size.Width + lW, Int16), CType(lH + lE, Int16), IsFirst, IsLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.Libre Then
                    ' Libre ignores OrderDraw; each entry places itself from its PositionRelative.
                    For index = 0 To Count - 1
                        IsFirst = index = 0
                        IsLast = index = Count - 1
                        Item(index).DrawLibre(g, CType(Me.Size.Width + lW, Int16), CType(lE, Int16), IsFirst, IsLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.Horizontale Then
                    ' Columns step by Size.Width + lW, the same step GetBounds uses for the total
                    ' width.
                    For I As Integer = 0 To Count - 1
                        index = OrderDraw(I)
                        IsFirst = index = 0
                        IsLast = index = Me.Count - 1
                        Me.Item(index).DrawHorizontale(g, CType(X + I * (Me.Size.Width + lW), Int16), CType(Me.Size.Width + lW, Int16), CType(Me.Size.Height, Int16), IsFirst, IsLast)
                    Next
                ElseIf Orientation = TypeOrientationLegende.DeuxLignes Then
                    For I As Integer = 0 To Count - 1
                        index = OrderDraw(I)
                        IsFirst = index = 0
                        IsLast = index = Count - 1
                        If CInt(I / 2) = I / 2 Then
                            Me.Item(index).DrawC3L2(g, CType(X + (I / 2) * (Me.Size.Width + lW), Short), CType(Y, Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                        Else
                            Me.Item(index).DrawC3L2(g, CType(X + (I - 1) / 2 * (Me.Size.Width + lW), Short), CType(Y + (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                        End If
                    Next
                Else
                    If Orientation = TypeOrientationLegende.TroisLignes Then
                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            IsFirst = index = 0
                            IsLast = index = Count - 1
                            ' I Mod 3 picks the row and the whole part of I/3 the column: I = 7
                            ' gives row index 1 and column index 2.
                            If I Mod 3 = 0 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I / 3) * (Me.Size.Width + lW), Short), CType(Y, Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 3 = 1 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 1) / 3 * (Me.Size.Width + lW), Short), CType(Y + (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 3 = 2 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 2) / 3 * (Me.Size.Width + lW), Short), CType(Y + 2 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            End If
                        Next
                    ElseIf Orientation = TypeOrientationLegende.QuatreLignes Then
                        ' Same scheme with four rows: I = 9 gives row index 1 and column index 2.
                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            IsFirst = index = 0
                            IsLast = index = Count - 1
                            If I Mod 4 = 0 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I / 4) * (Me.Size.Width + lW), Short), CType(Y, Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 4 = 1 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 1) / 4 * (Me.Size.Width + lW), Short), CType(Y + (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 4 = 2 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 2) / 4 * (Me.Size.Width + lW), Short), CType(Y + 2 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 4 = 3 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 3) / 4 * (Me.Size.Width + lW), Short), CType(Y + 3 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            End If
                        Next
                    ElseIf Orientation = TypeOrientationLegende.CinqLignes Then
                        ' Same scheme with five rows: I = 12 gives row index 2 and column index 2.
                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            IsFirst = index = 0
                            IsLast = index = Count - 1
                            If I Mod 5 = 0 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I / 5) * (Me.Size.Width + lW), Short), CType(Y, Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 5 = 1 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 1) / 5 * (Me.Size.Width + lW), Short), CType(Y + (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 5 = 2 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 2) / 5 * (Me.Size.Width + lW), Short), CType(Y + 2 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 5 = 3 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 3) / 5 * (Me.Size.Width + lW), Short), CType(Y + 3 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 5 = 4 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 4) / 5 * (Me.Size.Width + lW), Short), CType(Y + 4 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            End If
                        Next
                    ElseIf Orientation = TypeOrientationLegende.SixLignes Then
                        ' Same scheme with six rows: I = 13 gives row index 1 and column index 2.
                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            IsFirst = index = 0
                            IsLast = index = Count - 1
                            If I Mod 6 = 0 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I / 6) * (Me.Size.Width + lW), Short), CType(Y, Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 6 = 1 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 1) / 6 * (Me.Size.Width + lW), Short), CType(Y + (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 6 = 2 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 2) / 6 * (Me.Size.Width + lW), Short), CType(Y + 2 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 6 = 3 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 3) / 6 * (Me.Size.Width + lW), Short), CType(Y + 3 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 6 = 4 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 4) / 6 * (Me.Size.Width + lW), Short), CType(Y + 4 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            ElseIf I Mod 6 = 5 Then
                                Me.Item(index).DrawC3L2(g, CType(X + (I - 5) / 6 * (Me.Size.Width + lW), Short), CType(Y + 5 * (lE + lH), Short), CType((Me.Size.Width + lW), Short), CType(lH + lE, Short), IsFirst, IsLast)
                            End If
                        Next
                    ElseIf Orientation = TypeOrientationLegende.ContinueHorizontale Then
                        ' Each gradient step is L = CInt(width / Count + 2) wide and starts at M =
                        ' CInt(I / Count * width). With HauteurDegrade 200 and 50 entries, L = 6
                        ' and the eleventh step starts at 40, so neighbouring steps overlap by a
                        ' little.
                        Me.Size.Width = HauteurDegrade
                        Dim L As Integer = CInt(Me.Size.Width / Count + 2)
                        If L < 1 Then L = 1
                        Dim IsExtreme As Boolean
                        Dim M As Integer
                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            ' The extremes are the first, last and middle list positions: for 50
                            ' entries they are 0, 49 and 25, since (Count+1)/2 = 25.5 matches no
                            ' index; for 41 entries they are 0, 40 and 21.
                            IsExtreme = (index = 0 Or index = Count - 1 Or index = Count / 2 Or index = (Count + 1) / 2)
                            M = CInt(I / (Count) * Me.Size.Width)
                            Me.Item(index).DrawContinueHorizontal(g, CType(X + M, Int16), CType(Y, Int16), CType(L, Int16), CType(lH, Int16), IsExtreme, False)
                        Next
                    ElseIf Orientation = TypeOrientationLegende.ContinueVerticale Then
                        ' Vertical gradient: the same stepping along the height, each step lW
                        ' wide, drawn through the same per-entry routine.
                        Me.Size.Height = HauteurDegrade
                        Dim L As Integer = CInt(Me.Size.Height / Count + 2)
                        If L < 1 Then L = 1
                        Dim IsExtreme As Boolean
                        Dim M As Integer

                        For I As Integer = 0 To Count - 1
                            index = OrderDraw(I)
                            IsExtreme = (index = 0 Or index = Count - 1 Or index = Count / 2 Or index = (Count + 1) / 2)
                            M = CInt(I / (Count) * Me.Size.Height)
                            Me.Item(index).DrawContinueHorizontal(g, CType(X, Int16), CType(Y + M, Int16), CType(lW, Int16), CType(L, Int16), IsExtreme, False)
                        Next
                    End If
                End If
            Else
                ' Automatic legend: each entry is one row of Size.Height, which SetBounds set to a
                ' single line.
                For I As Integer = 0 To Count - 1
                    index = OrderDraw(I)
                    IsFirst = index = 0
                    IsLast = index = Count - 1
                    Me.Item(index).DrawLegende(g, CType(X, Int16), CType(Y + I * Me.Size.Height, Int16), CType(Me.Size.Width + lW, Int16), CType(Me.Size.Height, Int16), IsFirst, IsLast)
                Next
            End If

            g.Restore(Gs)

        End Sub

        ''' <summary>
        ''' Covers the legend rectangle, all its columns (GetBounds). The fill is drawn before the
        ''' border so the border stays on top, stroked on the rectangle's last column and row (a pen's
        ''' rectangle W wide covers W + 1 columns): at a right or bottom anchor it stays on the map.
        ''' </summary>
        Private Sub DrawCadre(ByVal g As System.Drawing.Graphics, ByVal Center As System.Drawing.PointF)

            Dim Rec As RectangleF = GetBounds()
            mLeg.Back.Interieur.DrawRectangle(g, Rec)
            mLeg.Back.Bord.DrawRectangle(g, New RectangleF(Rec.X, Rec.Y, Rec.Width - 1, Rec.Height - 1))


        End Sub
        ''' <summary>
        ''' Adopts the dock group's anchor and style, gives the entries clones of the group's text
        ''' background and font, then re-applies the shared style to every entry.
        ''' </summary>
        Public Sub GetProprietesFromGroupe(ByVal g As Selrazo.Carte.Base.Divers.MyDockManager) Implements Selrazo.Carte.Base.Divers.IDockable.GetProprietesFromGroupe
            mAncre = g.mAncre
            mLeg = CType(g.mLeg.Clone, Selrazo.Graph.MyLegend)
            For I As Integer = 0 To Count - 1
                Item(I).mLeg.mT.BackTexte = DirectCast(g.mLeg.mT.BackTexte.Clone, Selrazo.Utilities.Dessin.MyBackground)
                Item(I).mLeg.mT.F = DirectCast(g.mLeg.mT.F.Clone, System.Drawing.Font)
            Next
            ChangeProprietesItems()
        End Sub


        ''' <summary>
        ''' Leaving a top or bottom edge for another side divides the width by 3 (300 becomes 100);
        ''' leaving a left or right edge divides the height by 3. The test reads the anchor being
        ''' left, because mAncre changes only afterwards, and the resize goes through the Bounds
        ''' setter.
        ''' </summary>
        Public Sub SetAncrage(ByVal A As Selrazo.Carte.Base.Divers.AncreEnum) Implements Selrazo.Carte.Base.Divers.IDockable.SetAncrage
            Select Case mAncre
                Case Selrazo.Carte.Base.Divers.AncreEnum.Haut, Selrazo.Carte.Base.Divers.AncreEnum.Bas
                    If Not (A = Selrazo.Carte.Base.Divers.AncreEnum.Bas Or A = Selrazo.Carte.Base.Divers.AncreEnum.Haut) Then
                        Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, CInt(Me.Bounds.Width / 3), Me.Bounds.Height)
                    End If
                Case Selrazo.Carte.Base.Divers.AncreEnum.Gauche, Selrazo.Carte.Base.Divers.AncreEnum.Droite
                    If Not (A = Selrazo.Carte.Base.Divers.AncreEnum.Gauche Or A = Selrazo.Carte.Base.Divers.AncreEnum.Droite) Then
                        Me.Bounds = New Rectangle(Me.Bounds.X, Me.Bounds.Y, Me.Bounds.Width, CInt(Me.Bounds.Height / 3))
                    End If
            End Select

            mAncre = A
            ' The dock manager then recomputes all placements, so DockManager must be set before
            ' this call.
            DockManager.RecalculAncrage()
        End Sub


        ''' <summary>
        ''' Visible when not IsMasquer; writing sets IsMasquer to the opposite.
        ''' </summary>
        Public Property IsAffiche() As Boolean Implements Selrazo.Carte.Base.Divers.IDockable.IsAffiche
            Get
                Return Not IsMasquer
            End Get
            Set(ByVal value As Boolean)
                IsMasquer = Not value
            End Set
        End Property
        Public Property IsCadre() As Boolean Implements Selrazo.Carte.Base.Divers.IDockable.IsCadre
            Get
                Return mIsCadre
            End Get
            Set(ByVal value As Boolean)
                mIsCadre = value
            End Set
        End Property
        Public Property Carte() As Selrazo.Carte.Base.Divers.ICarte Implements Selrazo.Carte.Base.Divers.IDockable.Carte
            Get
                Return oC
            End Get
            Set(ByVal value As Selrazo.Carte.Base.Divers.ICarte)
                oC = value
            End Set
        End Property
        Public Property CadreDispo() As Rectangle Implements Selrazo.Carte.Base.Divers.IDockable.CadreDispo
            Get
                Return mCadreDispo
            End Get
            Set(ByVal value As Rectangle)
                mCadreDispo = value
            End Set
        End Property

        Public Property DockManager() As Selrazo.Carte.Base.Divers.MyDockManager Implements Selrazo.Carte.Base.Divers.IDockable.DockManager
            Get
                Return mManager
            End Get
            Set(ByVal value As Selrazo.Carte.Base.Divers.MyDockManager)
                mManager = value
            End Set
        End Property

        Public Property Id() As String
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                mID = value
            End Set
        End Property

        Public Property Calque() As String Implements Selrazo.Carte.Base.Divers.IDockable.Calque
            Get
                Return mCalque
            End Get
            Set(ByVal value As String)
                mCalque = value
            End Set
        End Property

        Public Property Ancre() As Selrazo.Carte.Base.Divers.AncreEnum Implements Selrazo.Carte.Base.Divers.IDockable.Ancre
            Get
                Return mAncre
            End Get
            Set(ByVal value As Selrazo.Carte.Base.Divers.AncreEnum)
                mAncre = value
            End Set
        End Property

        ''' <summary>
        ''' Reading recomputes the size through GetBounds. Writing moves the legend: anchored, where
        ''' the dock manager places it; floating, where it is put (a drag).
        ''' </summary>
        Public Property Bounds() As System.Drawing.Rectangle Implements Selrazo.Carte.Base.Divers.IDockable.Bounds
            Get
                Return GetBounds()
            End Get
            Set(ByVal value As System.Drawing.Rectangle)
                ' An anchored legend with a manager takes the manager's location for its measured
                ' size and keeps its current Size, so only a floating legend, or one without a
                ' manager, is resized by the value written.
                If mAncre <> Selrazo.Carte.Base.Divers.AncreEnum.Flottant AndAlso mManager IsNot Nothing Then value = New Rectangle(mManager.GetBoundsAncre(Me, GetBounds.Size).Location, Size)
                mLeg.mPosition = value.Location
                Size = value.Size
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Puts the legend's top-left corner at P (the position its entries are drawn from).
        ''' </summary>
        Public Sub SetPosition(ByVal P As Point)
            mLeg.mPosition = P
        End Sub

        ''' <summary>
        ''' Scales the legend's texts, bullets and margins by R (the title, the legend style and each
        ''' entry), as the map does for its placed objects when its scale changes.
        ''' </summary>
        Public Sub ChangeRapportObjects(ByVal R As Double)
            ' The title text, the shared style and each entry's own style are scaled; entries that
            ' read Nothing are skipped.
            If Titre IsNot Nothing AndAlso Titre.mTexte IsNot Nothing Then Titre.mTexte.ChangeRapportObjects(R)
            ChangeRapportLegende(mLeg, R)
            For i As Integer = 0 To Count - 1
                Dim Lg As MyLegend = Item(i)
                If Lg IsNot Nothing Then ChangeRapportLegende(Lg.mLeg, R)
            Next
        End Sub

        Private Shared Sub ChangeRapportLegende(ByVal L As Selrazo.Graph.MyLegend, ByVal R As Double)
            If L Is Nothing Then Exit Sub
            If L.mT IsNot Nothing Then L.mT.ChangeRapportObjects(R)
            ' CInt rounds half to even, so a 5-point bullet at R = 0.5 becomes 2, and a 12-point
            ' one at R = 2 becomes 24.
            L.mSizePuce = New Size(CInt(L.mSizePuce.Width * R), CInt(L.mSizePuce.Height * R))
            L.mEspacePuce = CShort(L.mEspacePuce * R)
            L.mMargeHautBas = New Point(CInt(L.mMargeHautBas.X * R), CInt(L.mMargeHautBas.Y * R))
            L.mMargeGaucheDroite = New Point(CInt(L.mMargeGaucheDroite.X * R), CInt(L.mMargeGaucheDroite.Y * R))
        End Sub

        Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
            ' Hidden legends are never hit; otherwise the test uses GetBounds, which re-measures
            ' every entry on each call.
            If IsMasquer = True Then Return False
            Return GetBounds.Contains(x, y)

        End Function
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim R As MyLegend
            Dim b As Rectangle
            For I As Integer = 0 To Count - 1
                R = Item(I)
                ' Each entry's box is the legend position plus its PositionRelative, mWidth ×
                ' mHeight; IsMasquer is not consulted and the first hit in list order decides.
                b = New Rectangle(mLeg.mPosition.X + R.PositionRelative.X, mLeg.mPosition.Y + R.PositionRelative.Y, CInt(R.mWidth), CInt(R.mHeight))
                If b.Contains(x, y) Then Return True
            Next
            Return False

        End Function
        ''' <summary>
        ''' Uses the same boxes as IsOnItem and returns the first entry in list order whose box
        ''' holds the point, or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As MyLegend
            Dim R As MyLegend
            Dim b As Rectangle
            For I As Integer = 0 To Count - 1
                R = Item(I)
                b = New Rectangle(mLeg.mPosition.X + R.PositionRelative.X, mLeg.mPosition.Y + R.PositionRelative.Y, CInt(R.mWidth), CInt(R.mHeight))
                If b.Contains(x, y) Then Return R
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets Size from the entries as Draw lays them out. The width is one column: the room of
        ''' a vertical title, the symbol and the widest entry text (Draw steps the columns of the
        ''' horizontal and multi-line layouts by it). The height is the room of a title above and
        ''' one row of symbol and text per line; the continuous layouts take their gradient length.
        ''' The automatic legend's height is one row.
        ''' </summary>
        Public Sub SetBounds()
            Dim lW As Integer = mLeg.mSizePuce.Width
            Dim lH As Integer = mLeg.mSizePuce.Height
            Dim lE As Integer = mLeg.mEspacePuce
            Dim X As Integer = 0
            Dim Y As Integer = 0
            ' Titre.S is measured by Draw just before it calls SetBounds; other callers get the
            ' size from the last Draw.
            If Titre.mTitrePos = MyTitreLegend.TitrePosition.InHaut Then
                Y = CInt(Titre.S.Height + 10)
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.OnHaut Then
                Y = CInt(Titre.S.Height / 2 + 5)
            ElseIf Titre.mTitrePos = MyTitreLegend.TitrePosition.InVerticalGauche Then
                X = CInt(Titre.S.Height + 5)
            End If
            Dim Tw, Th As Single
            ' A 1×1 bitmap supplies a Graphics for measuring text outside painting; the first and
            ' last entries are measured with their flags set, as Draw passes them.
            Using B As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(B)
                For I As Integer = 0 To Count - 1
                    Dim S As SizeF = Item(I).MeSureString(g, I = 0, I = Count - 1)
                    Tw = Math.Max(Tw, S.Width)
                    Th = Math.Max(Th, S.Height)
                Next
            End Using
            ' Example: a bullet 12 high, spacing 4 and tallest text 14 give rows of 16; a bullet
            ' 25 wide and text 80 wide with no vertical title give a column 10 + 25 + 80 = 115
            ' wide.
            Dim Ligne As Integer = CInt(Math.Max(lH + lE, Th))
            Dim Largeur As Integer = CInt(X + 10 + lW + Tw)
            Dim Hauteur As Integer
            Select Case Orientation
                Case TypeOrientationLegende.Horizontale
                    Hauteur = Ligne
                Case TypeOrientationLegende.DeuxLignes To TypeOrientationLegende.SixLignes
                    ' These orientations' values are their row counts: TroisLignes with 2 entries
                    ' gives 2 rows, and with 7 entries 3 rows.
                    Hauteur = Math.Min(Count, CInt(Orientation)) * Ligne
                Case TypeOrientationLegende.ContinueHorizontale
                    Largeur = HauteurDegrade
                    Hauteur = CInt(lH + Th)
                Case TypeOrientationLegende.ContinueVerticale
                    Hauteur = HauteurDegrade + lH
                Case TypeOrientationLegende.Libre
                    ' Libre: the box grows to hold every entry at its relative position.
                    For I As Integer = 0 To Count - 1
                        Largeur = Math.Max(Largeur, CInt(Item(I).PositionRelative.X + 10 + lW + Tw))
                        Hauteur = Math.Max(Hauteur, Item(I).PositionRelative.Y + Ligne)
                    Next
                Case Else
                    Hauteur = Count * Ligne
            End Select
            ' The column is never narrower than the title plus 10.
            Largeur = Math.Max(Largeur, CInt(Titre.S.Width) + 10)
            ' The automatic legend steps its rows by Size.Height.
            If mIsLegendAuto Then
                Size = New Size(Largeur, Ligne)
            Else
                ' Example: an InHaut title 20 high (Y = 30), a vertical layout of 4 rows of 16 and
                ' spacing 4 give a height of 30 + 64 + 4 = 98.
                Size = New Size(Largeur, Y + Hauteur + lE)
            End If
        End Sub

        ''' <summary>
        ''' SetBounds runs first so Size matches the current entries. The horizontal and multi-line
        ''' layouts reach over all the columns Draw steps by Size.Width plus the bullet's width.
        ''' </summary>
        Public Function GetBounds() As System.Drawing.Rectangle
            Dim p As Point = mLeg.mPosition
            SetBounds()
            Dim Colonnes As Integer = 1
            If Not mIsLegendAuto AndAlso Orientation = TypeOrientationLegende.Horizontale Then Colonnes = Count
            ' Example: 7 entries in TroisLignes make 3 columns; with Size.Width 100 and a bullet
            ' 12 wide the box is 100 + 2*112 = 324 wide.
            If Not mIsLegendAuto AndAlso Orientation >= TypeOrientationLegende.DeuxLignes AndAlso Orientation <= TypeOrientationLegende.SixLignes Then Colonnes = CInt(Math.Ceiling(Count / CInt(Orientation)))
            Dim rr As New Rectangle(p.X, p.Y, Size.Width + Math.Max(0, Colonnes - 1) * (Size.Width + mLeg.mSizePuce.Width), Size.Height)
            Return Rectangle.Round(rr)
        End Function

#Region "/// Clone / Style "
        ''' <summary>
        ''' Copies Cl's style and settings, then rebuilds the list from Cl's own entry objects: Add
        ''' does not clone them, so afterwards both collections hold them, and each entry's oParent
        ''' and shared style are this legend's. GetIndexFrom then copies Index values from Cl by
        ''' position. Title, statistics and variables are not copied.
        ''' </summary>
        Public Sub SetStyle(ByVal Cl As MyLegends)
            mLeg = CType(Cl.mLeg.Clone, Selrazo.Graph.MyLegend)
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
            For I As Integer = 0 To Cl.Count - 1
                Add(Cl.Item(I))
            Next
            GetIndexFrom(Cl)


            IsMasquer = Cl.IsMasquer
        End Sub
        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Settings and owned objects are copied before the entries are added, because Add
            ' applies the new collection's style to each entry clone; the map, drawing object and
            ' dock manager stay shared references.
            Dim NewT As New MyLegends

            NewT.mID = mID
            NewT.mManager = mManager
            NewT.mAncre = mAncre
            NewT.mCalque = mCalque
            NewT.mIsCadre = mIsCadre

            NewT.mLeg = CType(mLeg.Clone, Selrazo.Graph.MyLegend)
            NewT.Stat = CType(Stat.Clone, Selrazo.Carte.Base.Variables.MyStat)
            NewT.Titre = CType(Titre.Clone, MyTitreLegend)
            NewT.mIsLegendAuto = mIsLegendAuto
            NewT.Size = Size
            NewT.Orientation = Orientation
            NewT.Stat = CType(Stat.Clone, Selrazo.Carte.Base.Variables.MyStat)
            NewT.LabelValeur = LabelValeur
            NewT.MacroTexte = MacroTexte
            NewT.FirstMacroTexte = FirstMacroTexte
            NewT.LastMacroTexte = LastMacroTexte

            NewT.IsTextePerso = IsTextePerso
            NewT.HauteurDegrade = HauteurDegrade
            NewT.mType = mType

            NewT.oC = oC
            NewT.oIL = oIL

            NewT.OrderDraw = CType(OrderDraw.Clone, ArrayList)
            NewT.Tri = Tri
            NewT.OrdreTri = OrdreTri

            If Var IsNot Nothing Then NewT.Var = CType(Var.Clone, Selrazo.Carte.Base.Variables.MyVariable)
            If VarTri IsNot Nothing Then NewT.VarTri = CType(VarTri.Clone, Selrazo.Parseur.MyVariable)

            For I As Integer = 0 To Count - 1
                NewT.Add(CType(Me.Item(I).Clone, MyLegend))
            Next
            ' Add numbers Index by position, so the original ranks are copied back afterwards.
            NewT.GetIndexFrom(Me)

            NewT.IsMasquer = IsMasquer

            Return NewT
        End Function
#End Region


        ''' <summary>
        ''' Disposes the statistics and every entry, then empties the list; the entries are
        ''' disposed, not just removed.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose

            Stat.Dispose()

            For Each R As MyLegend In Me
                R.Dispose()
            Next

            Clear()
        End Sub

    End Class
End Namespace
