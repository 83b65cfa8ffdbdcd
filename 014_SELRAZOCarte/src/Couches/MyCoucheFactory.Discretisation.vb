' Maps each item of a map layer to a display style, using either its numeric value or its text
' category. Numeric values are placed in half-open intervals, text values are matched to the
' category of each interval, and items flagged missing get the interval set's fallback styles.
' TypeDeSchema picks what is styled: arrows, bullets, fills, label text backgrounds or label
' backgrounds. The label-based modes use the label whose ID is kept in mEtiquetteInterval.
' SetValeurIndex or SetCategorieIndex choose the source variable, the Appliquer methods restyle
' the items, and the wrappers without SansRedraw then repaint the map. ClearValeurs rebuilds an
' empty interval set and marks every item missing.
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin

Imports Selrazo.Parseur
Imports Selrazo.Carte.Base.ExtensionMethods
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Base.Fonctions

Namespace Couches
    Partial Public MustInherit Class MyCoucheFactory
        Inherits List(Of MyCoucheItemFactory)
        Implements ICoucheMSH, IAttributable, IEtiquettable, IRequetable

#Region "Méthodes"


        '********************************************************************************

        Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur
            ' Scheme names come from the MySchemaCouleurs singleton, and Index is a position in
            ' that name list. An index outside the list, or a name with no scheme behind it,
            ' leaves the layer unchanged.
            Dim lesNomsDeSchema As List(Of String) = MySchemaCouleurs.Instance.ToStrings
            If (Index >= 0 And Index < lesNomsDeSchema.Count) Then

                Dim mySchema As MySchemaCouleur = CType(MySchemaCouleurs.Instance.Item(lesNomsDeSchema.Item(Index)), MySchemaCouleur)
                If Not mySchema Is Nothing Then
                    ' Symbol mode is switched off before the scheme's colours are loaded into the
                    ' interval set, and the layer background is passed along to that call.
                    Intervals.IsSymbole = False
                    Intervals.OuvreSchemaCouleur(mySchema.Nom, False, Me.Back)
                    ' The two label-based modes keep their type, so the new colours apply to label
                    ' backgrounds. Every other mode, including arrows and bullets, becomes plain
                    ' colour filling.
                    If Me.TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Or Me.TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes Then
                    Else
                        Me.TypeDeSchema = TypeDeSchemaEnum.Couleurs
                    End If

                    ' The scheme name is recorded only when a scheme was found and applied.
                    SchemaDeCouleurs = mySchema.Nom
                End If

            End If
        End Sub

        '********************************************************************************



#End Region

#Region "Implémentation de TypeVariable"

        Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
            Dim ItemCouche As MyCoucheItemFactory
            Dim mi, mx As Double
            Dim MyEtiq As MyEtiquette

            ' When no label is found, the label-based modes cannot run, so the type falls back by
            ' parent geometry: flows become arrows, points become bullets, networks become borders
            ' and anything else becomes colours. Because of this, the TexteEtiquettes and
            ' FondEtiquettes branches below, which use MyEtiq without a check, only run when a
            ' label exists.
            MyEtiq = Etiquettes.FirstOrNothing(Me, mEtiquetteInterval)
            If MyEtiq Is Nothing Then
                Select Case TypeParent
                    Case TypeDeParent.Flux
                        Me.TypeDeSchema = TypeDeSchemaEnum.Fleches
                    Case TypeDeParent.Point
                        Me.TypeDeSchema = TypeDeSchemaEnum.Puces
                    Case TypeDeParent.Reseau
                        Me.TypeDeSchema = TypeDeSchemaEnum.Bordures
                    Case Else
                        Me.TypeDeSchema = TypeDeSchemaEnum.Couleurs
                End Select
            Else
                ' The ID of the label found is written back, so the field matches the label used
                ' in the loop below.
                mEtiquetteInterval = MyEtiq.ID
            End If

            For Each ItemCouche In Me
                If ItemCouche.IsMissing Then
                    ' Missing items first copy the layer's bullet and arrow settings. The branch
                    ' below then overrides whatever the current mode controls.
                    If Not Me.Puce Is Nothing Then
                        ItemCouche.Puce.GetProprietesFromPuce(Me.Puce)
                    End If
                    If Not Me.Fleche Is Nothing Then
                        ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                    End If
                    ' Bordures has no branch of its own in either loop, so it falls into the final
                    ' colour branch.
                    If Me.TypeDeSchema = TypeDeSchemaEnum.Puces Then
#Region "Puce"
                        If Not Me.Back Is Nothing Then
                            ItemCouche.Back = CType(Me.Back.Clone, MyBackground)
                        End If
                        ' A missing item's bullet symbol is a copy of the interval set's
                        ' missing-value symbol when one is defined, otherwise a default MyPuce.
                        If Not Me.Intervals.SymboleSchemaManquant Is Nothing Then
                            ItemCouche.PuceSchema = CType(Me.Intervals.SymboleSchemaManquant.Clone, Utilities.Dessin.MyPuce)

                        Else
                            ItemCouche.PuceSchema = New Utilities.Dessin.MyPuce
                        End If

                        ' The item's label backgrounds are reset from the layer label, so colours
                        ' left by an earlier label-based classification do not remain.
                        If Not MyEtiq Is Nothing Then
                            ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                            ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                        End If
#End Region
                    ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Fleches Then
#Region "Fleches"
                        If Not Me.Fleche Is Nothing Then
                            ' In arrow mode, a missing item's arrow takes the interval set's
                            ' missing-value arrow, but only when the layer itself has an arrow.
                            ItemCouche.Fleche.GetProprietesFromFleche(Me.Intervals.FlecheManquant)
                        End If

                        ' PuceSchema is filled only in bullet mode; every other mode clears it.
                        ItemCouche.PuceSchema = Nothing

                        If Not MyEtiq Is Nothing Then
                            ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                            ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                        End If
#End Region
                    ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes Then
#Region "Fonds Puces"
                        ' MyEtiq cannot be Nothing here because of the type fallback above. The
                        ' missing fill goes to the label's text background.
                        ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(Me.Intervals.BackManquant.Clone, MyBackground)

                        ItemCouche.PuceSchema = Nothing
#End Region
                    ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Then
                        ' The missing fill goes to the label background, and the text background
                        ' is left as it is.
                        ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(Me.Intervals.BackManquant.Clone, MyBackground)

                        ItemCouche.PuceSchema = Nothing

                    Else
#Region "Couleur"
                        If Not Me.Puce Is Nothing Then
                            ' In colour mode, the missing fill goes to both the bullet background
                            ' and the item background, each only when the layer has that element.
                            ItemCouche.Puce.mPuce.Back = CType(Me.Intervals.BackManquant.Clone, MyBackground)
                        End If

                        If Not Me.Back Is Nothing Then
                            ItemCouche.Back = CType(Me.Intervals.BackManquant.Clone, MyBackground)

                        End If

                        ItemCouche.PuceSchema = Nothing

                        If Not MyEtiq Is Nothing Then
                            ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                            ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                        End If
#End Region
                    End If

                Else
                    ' Intervals are checked in order, and the first whose range [VraiMin, VraiMax)
                    ' holds the value wins. With ranges [0,10) and [10,20), a value of 10 goes to
                    ' the second range. A value of 20 matches neither, so the item keeps its
                    ' current style.
                    For i As Integer = 0 To Me.Intervals.Count - 1
                        mi = Me.Intervals.Item(i).Stat.VraiMin
                        mx = Me.Intervals.Item(i).Stat.VraiMax
                        ' Valeur is held as text and is converted with CDbl on each comparison.
                        If CDbl(ItemCouche.Valeur) >= mi And CDbl(ItemCouche.Valeur) < mx Then

                            ' mLegends is indexed with the same i as Intervals, so it needs at
                            ' least as many entries, in the same order.
                            If Me.TypeDeSchema = TypeDeSchemaEnum.Puces Then
#Region "Puces"
                                If Not Me.Fleche Is Nothing Then
                                    ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                                End If

                                If Not Me.Puce Is Nothing Then
                                    ItemCouche.Puce.GetProprietesFromPuce(Me.Puce)
                                End If

                                If Not Me.Back Is Nothing Then
                                    ItemCouche.Back = CType(Me.Back.Clone, MyBackground)
                                End If

                                ' The legend's symbol is cloned when present; otherwise the item
                                ' gets a default MyPuce.
                                If Not Me.Intervals.mLegends.Item(i).mSymbole Is Nothing Then
                                    ItemCouche.PuceSchema = CType(Me.Intervals.mLegends.Item(i).mSymbole.Clone, Utilities.Dessin.MyPuce)
                                Else
                                    ItemCouche.PuceSchema = New Utilities.Dessin.MyPuce
                                End If
#End Region
                            ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Fleches Then
#Region "Fleche"
                                If Not Me.Fleche Is Nothing Then
                                    ' In arrow mode, the item's arrow comes from legend i, again
                                    ' only when the layer has an arrow.
                                    ItemCouche.Fleche.GetProprietesFromFleche(Me.Intervals.mLegends.Item(i).mLeg.Fleche)
                                End If

                                ItemCouche.PuceSchema = Nothing

                                If Not MyEtiq Is Nothing Then
                                    ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                                    ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                                End If
#End Region
                            ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes Then
#Region "FondPuce"
                                If Not Me.Fleche Is Nothing Then
                                    ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                                End If
                                If Not Me.Puce Is Nothing Then
                                    ItemCouche.Puce.GetProprietesFromPuce(Me.Puce)
                                End If
                                If Not Me.Back Is Nothing Then
                                    ItemCouche.Back = CType(Me.Back.Clone, MyBackground)
                                End If
                                ' Legend i's background becomes the label text background with its
                                ' border switched off, so the class colour shows as a borderless
                                ' fill behind the text.
                                ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                                ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte.Bord.IsBord = False
                                ItemCouche.PuceSchema = Nothing
#End Region
                            ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Then
#Region "Fond"
                                If Not Me.Fleche Is Nothing Then
                                    ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                                End If
                                If Not Me.Puce Is Nothing Then
                                    ItemCouche.Puce.GetProprietesFromPuce(Me.Puce)
                                End If
                                If Not Me.Back Is Nothing Then
                                    ItemCouche.Back = CType(Me.Back.Clone, MyBackground)
                                End If
                                ' FondEtiquettes colours only the label background and leaves the
                                ' text background untouched.
                                ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)


                                ItemCouche.PuceSchema = Nothing
#End Region
                            Else
#Region "Couleur"
                                If Not Me.Fleche Is Nothing Then
                                    ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                                End If

                                If Not Me.Puce Is Nothing Then
                                    ' In colour mode, legend i's background is copied into both
                                    ' the item's bullet background and its fill.
                                    ItemCouche.Puce.mPuce.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                                End If
                                If Not Me.Back Is Nothing Then
                                    ItemCouche.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                                End If

                                ItemCouche.PuceSchema = Nothing

                                If Not MyEtiq Is Nothing Then
                                    ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                                    ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                                End If
#End Region
                            End If
                            ' Stopping at the first match means overlapping intervals resolve to
                            ' the lowest index.
                            Exit For
                        End If
                    Next i

                End If
            Next
        End Sub

        '********************************************************************************

        Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
            Dim MyEtiq As MyEtiquette
            Dim NeedCreateSymbole As Boolean
            Dim MacroTexte As String

            ' The legend text template is saved before the statistics and the first and last
            ' templates are reset.
            MacroTexte = Intervals.mLegends.MacroTexte

            ' The statistics are cleared because the loop below rebuilds them from scratch, one
            ' array per category.
            Intervals.Stat.Clear()
            For i As Integer = 0 To Intervals.mLegends.Count - 1
                If Not Intervals.mLegends.Item(i).Stat Is Nothing Then Intervals.mLegends.Item(i).Stat.Clear()
            Next

            ' This uses the same label lookup and type fallback as AppliquerIntervallesSansRedraw,
            ' so the label-based branches below only run with a label.
            MyEtiq = Etiquettes.FirstOrNothing(Me, mEtiquetteInterval)
            If MyEtiq Is Nothing Then
                Select Case TypeParent
                    Case TypeDeParent.Flux
                        Me.TypeDeSchema = TypeDeSchemaEnum.Fleches
                    Case TypeDeParent.Point
                        Me.TypeDeSchema = TypeDeSchemaEnum.Puces
                    Case TypeDeParent.Reseau
                        Me.TypeDeSchema = TypeDeSchemaEnum.Bordures
                    Case Else
                        Me.TypeDeSchema = TypeDeSchemaEnum.Couleurs
                End Select
            Else
                mEtiquetteInterval = MyEtiq.ID
            End If

            ' The template must show the category. A saved template that already holds &categorie
            ' is kept. A bound template such as "&borneinf - &bornesup" becomes "&categorie &n".
            ' Any other text gets " &categorie" appended, so "Total" becomes "Total &categorie".
            Intervals.mLegends.FirstMacroTexte = ""
            Intervals.mLegends.LastMacroTexte = ""
            If MacroTexte.Contains("&categorie") Then
                Intervals.mLegends.MacroTexte = MacroTexte
            Else
                If Intervals.mLegends.MacroTexte.Contains("&borneinf") Or Intervals.mLegends.MacroTexte.Contains("&bornesup") Then
                    Intervals.mLegends.MacroTexte = "&categorie &n"
                End If

                If Not Intervals.mLegends.MacroTexte.Contains("&categorie") Then
                    Intervals.mLegends.MacroTexte &= " &categorie"
                End If
            End If

            ' This runs only once the template text is final.
            Intervals.mLegends.ChangeProprietesItems()

            NeedCreateSymbole = False
            For i As Integer = 0 To Intervals.Count - 1
                ' An empty category and "," are skipped. "," is also the cell value that
                ' GetVecteurValeur(Var) treats as missing.
                If Not (Intervals.Item(i).Categorie = "" Or Intervals.Item(i).Categorie = ",") Then

                    ' GetIDByCategorie ignores case and skips missing items, so every index
                    ' returned belongs to a non-missing item.
                    Dim LstIndex As List(Of Integer) = GetIDByCategorie(Intervals.Item(i).Categorie)
                    Dim mStat() As Double = New Double(LstIndex.Count - 1) {}
                    Dim mStatleg() As Double = New Double(LstIndex.Count - 1) {}
                    For j As Integer = 0 To LstIndex.Count - 1
                        ' For a category at i = 2 matching 3 items, mStat becomes {2,2,2} and
                        ' mStatleg becomes {1,1,1}. Intervals.Stat therefore collects one interval
                        ' index per item, and each legend's Stat collects one unit per item. With
                        ' no match, both arrays are empty.
                        mStat(j) = i
                        mStatleg(j) = 1
                        Dim itm As MyCoucheItemFactory = Item(LstIndex.Item(j))
                        If Me.TypeDeSchema = TypeDeSchemaEnum.Puces Then
                            If Not Me.Fleche Is Nothing Then
                                itm.Fleche.GetProprietesFromFleche(Me.Fleche)
                            End If

                            If Not Me.Puce Is Nothing Then
                                itm.Puce.GetProprietesFromPuce(Me.Puce)
                            End If

                            If Not Me.Back Is Nothing Then
                                itm.Back = CType(Me.Back.Clone, MyBackground)
                            End If

                            ' NeedCreateSymbole is raised as soon as one category lacks a symbol.
                            ' Only then do missing items receive SymboleSchemaManquant in the
                            ' second pass.
                            If Not Me.Intervals.mLegends.Item(i).mSymbole Is Nothing Then
                                itm.PuceSchema = CType(Me.Intervals.mLegends.Item(i).mSymbole.Clone, Utilities.Dessin.MyPuce)
                            Else
                                NeedCreateSymbole = True
                                ' The new symbol takes the layer bullet's properties when the
                                ' layer has a bullet.
                                itm.PuceSchema = New Utilities.Dessin.MyPuce
                                If Not Me.Puce Is Nothing Then
                                    itm.PuceSchema.GetProprietesFromPuce(Me.Puce.mPuce)
                                End If
                            End If
                        ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Fleches Then
                            If Not Me.Fleche Is Nothing Then
                                itm.Fleche.GetProprietesFromFleche(Me.Intervals.mLegends.Item(i).mLeg.Fleche)
                            End If

                            itm.PuceSchema = Nothing

                            If Not MyEtiq Is Nothing Then
                                itm.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                                itm.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                            End If
                        ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes Then
                            If Not Me.Fleche Is Nothing Then
                                itm.Fleche.GetProprietesFromFleche(Me.Fleche)
                            End If
                            If Not Me.Puce Is Nothing Then
                                itm.Puce.GetProprietesFromPuce(Me.Puce)
                            End If
                            If Not Me.Back Is Nothing Then
                                itm.Back = CType(Me.Back.Clone, MyBackground)
                            End If
                            ' Unlike the interval version, this also resets the label background
                            ' from the layer label, so only the text background carries the
                            ' category colour.
                            itm.Etiquettes(MyEtiq.ID).T.BackTexte = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                            itm.Etiquettes(MyEtiq.ID).T.BackTexte.Bord.IsBord = False
                            itm.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                            itm.PuceSchema = Nothing
                        ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Then
                            If Not Me.Fleche Is Nothing Then
                                itm.Fleche.GetProprietesFromFleche(Me.Fleche)
                            End If
                            If Not Me.Puce Is Nothing Then
                                itm.Puce.GetProprietesFromPuce(Me.Puce)
                            End If
                            If Not Me.Back Is Nothing Then
                                itm.Back = CType(Me.Back.Clone, MyBackground)
                            End If
                            ' This is the reverse of the previous branch: the label background
                            ' carries the category colour, and the text background is reset from
                            ' the layer label.
                            itm.Etiquettes(MyEtiq.ID).T.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                            itm.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)


                            itm.PuceSchema = Nothing
                        Else
                            If Not Me.Fleche Is Nothing Then
                                itm.Fleche.GetProprietesFromFleche(Me.Fleche)
                            End If

                            If Not Me.Puce Is Nothing Then
                                itm.Puce.mPuce.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                            End If
                            If Not Me.Back Is Nothing Then
                                itm.Back = CType(Me.Intervals.mLegends.Item(i).mLeg.Back.Clone, MyBackground)
                            End If

                            itm.PuceSchema = Nothing

                            If Not MyEtiq Is Nothing Then
                                itm.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                                itm.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                            End If
                        End If
                    Next
                    Intervals.Stat.AddValue(mStat)
                    Intervals.mLegends.Item(i).Stat.AddValue(mStatleg)
                End If
            Next
            ' This second pass styles the missing items. Unlike the interval version, the
            ' label-based modes fall into the last branch here. Items whose category matched no
            ' interval were touched by neither pass and keep their earlier style.
            For Each ItemCouche As MyCoucheItemFactory In Me
                If ItemCouche.IsMissing Then
                    If Not Me.Fleche Is Nothing Then
                        ItemCouche.Fleche.GetProprietesFromFleche(Me.Fleche)
                    End If
                    If Not Me.Puce Is Nothing Then
                        ItemCouche.Puce.GetProprietesFromPuce(Me.Puce)
                    End If

                    If TypeDeSchema = TypeDeSchemaEnum.Puces Then
                        If Not Me.Back Is Nothing Then
                            ItemCouche.Back = CType(Me.Back.Clone, MyBackground)
                        End If
                        ' A missing bullet starts as a default MyPuce. It is replaced by the
                        ' missing-value symbol only when some category lacked a symbol and such a
                        ' symbol exists.
                        ItemCouche.PuceSchema = New Utilities.Dessin.MyPuce
                        If NeedCreateSymbole Then
                            If Not Intervals.SymboleSchemaManquant Is Nothing Then
                                ItemCouche.PuceSchema = CType(Intervals.SymboleSchemaManquant.Clone, Utilities.Dessin.MyPuce)
                            End If
                        End If
                    ElseIf Me.TypeDeSchema = TypeDeSchemaEnum.Fleches Then
                        If Not Me.Fleche Is Nothing Then
                            ' The missing-value arrow is cloned before its properties are copied
                            ' to the item.
                            ItemCouche.Fleche.GetProprietesFromFleche(CType(Me.Intervals.FlecheManquant.Clone, MyFleche))
                        End If

                        If Not MyEtiq Is Nothing Then
                            ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                            ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                        End If
                    Else

                        If Not Me.Puce Is Nothing Then
                            ItemCouche.Puce.mPuce.Back = CType(Me.Intervals.BackManquant.Clone, MyBackground)
                        End If

                        If Not Me.Back Is Nothing Then
                            ItemCouche.Back = CType(Me.Intervals.BackManquant.Clone, MyBackground)

                        End If

                        ItemCouche.PuceSchema = Nothing

                        If Not MyEtiq Is Nothing Then
                            ItemCouche.Etiquettes(MyEtiq.ID).T.BackTexte = CType(MyEtiq.T.BackTexte.Clone, MyBackground)
                            ItemCouche.Etiquettes(MyEtiq.ID).T.Back = CType(MyEtiq.T.Back.Clone, MyBackground)
                        End If
                    End If

                End If
            Next
            ' Tableau takes the rebuilt statistics, which hold the interval index of every matched
            ' item.
            Me.Intervals.Tableau = Me.Intervals.Stat.TVal

        End Sub

        '********************************************************************************

        Public Overridable Sub AppliquerIntervalles()
            ' The styles are computed first, and repainting starts only afterwards.
            Call AppliquerIntervallesSansRedraw()

            ' The progress bar is set up with 7 steps around ReDrawIA and closed once the final
            ' bitmap is rebuilt. Invalidate comes last so the control repaints with that bitmap.
            Me.Carte.onInitialiseProgressBar(7)
            Me.Carte.onDemarreProgress()
            Me.ReDrawIA(False)
            Me.Carte.RedrawBMPFinal()
            Me.Carte.onFinProgress()
            Me.Carte.Invalidate()

        End Sub

        '********************************************************************************

        Public Overridable Sub AppliquerCategories()
            ' This follows the same restyle-then-repaint sequence as AppliquerIntervalles, but
            ' classifies items by category.
            AppliquerCategoriesSansRedraw()
            Me.Carte.onInitialiseProgressBar(7)
            Me.Carte.onDemarreProgress()
            Me.ReDrawIA(False)
            Me.Carte.RedrawBMPFinal()
            Me.Carte.onFinProgress()
            Me.Carte.Invalidate()

        End Sub

        '********************************************************************************

        Public Function CategorieExiste(ByVal Categorie As String) As Boolean Implements IDiscretisable.CategorieExiste
            For i As Integer = 0 To Me.Count - 1
                ' The comparison is exact and case-sensitive, and it includes missing items,
                ' unlike GetIDByCategorie. "nord" and "NORD" count as different here.
                If CType(Me.Item(i), IItemDiscretisable).Categorie = Categorie Then
                    Return True
                End If
            Next
            Return False
        End Function

        '********************************************************************************
        Public Sub SetValeurIndex(ByVal Index As Integer) Implements IDiscretisable.SetValeurIndex

            Dim mVar As Base.Variables.MyVariable
            Dim mVarAvant As Base.Variables.MyVariable
            ' Both variables are read before mValeurIndex changes, so mVarAvant is the previously
            ' selected variable.
            mVar = Variables(Index)
            mVarAvant = Variables.Item(Me.mValeurIndex)
            Me.mValeurIndex = Index

            If Not mVar Is Nothing Then
                If Parseur.MyVariable.IsTypeNumeric(mVar.mType) Then
                    'Valeur numérique
                    ValueType = TypeValeur.Numerique
                    If Not mVarAvant Is Nothing Then
                        ' Moving from a character (C) variable to a numeric one restores the
                        ' configured legend templates, undoing the &categorie text that
                        ' categorical styling writes into them.
                        If mVarAvant.mType = Parseur.MyVariable.TypeDeVariable.C Then
                            mInterval.mLegends.FirstMacroTexte = Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte
                            mInterval.mLegends.MacroTexte = Config.Déclarations.CONFIG.CARTE.LegMacroTexte
                            mInterval.mLegends.LastMacroTexte = Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte
                            mInterval.mLegends.ChangeProprietesItems()
                        End If
                    End If
                Else
                    'Valeur caractère (categorielle)
                    ValueType = TypeValeur.Categorielle
                End If
            End If

            ' Each item is linked back to this layer and then re-reads its value, whether or not
            ' the variable was found.
            For Each itm As ICoucheItemMSH In Me
                itm.Parent = Me
                itm.SetValeurIndex()
            Next

            ' The table is closed once, after every item has read from it.
            Me.TableSELRAZO.CloseTable()

        End Sub

        '********************************************************************************
        Public Sub SetCategorieIndex(ByVal Index As Integer) Implements IDiscretisable.SetCategorieIndex
            Dim mVar As Base.Variables.MyVariable
            Dim mVarAvant As Base.Variables.MyVariable
            mVar = Variables(Index)
            mVarAvant = Variables.Item(Me.mValeurIndex)
            ' This shares mValeurIndex with SetValeurIndex. Unlike it, items are not re-linked to
            ' Parent here, and the table is closed only when the variable exists.
            Me.mValeurIndex = Index

            If Not mVar Is Nothing Then
                ValueType = TypeValeur.Categorielle

                For Each itm As ICoucheItemMSH In Me
                    itm.SetCategorieIndex()
                Next
                Me.TableSELRAZO.CloseTable()

            End If


        End Sub

        '********************************************************************************

        Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
            ' An empty layer returns True.
            For Each itm As ICoucheItemMSH In Me
                If Not itm.IsMissing Then Return False
            Next
            Return True
        End Function

        '********************************************************************************

        Public Function GetIDByCategorie(ByVal Categorie As String) As List(Of Integer) Implements IDiscretisable.GetIDByCategorie
            Dim lst As New List(Of Integer)
            Dim itm As ICoucheItemMSH
            For i As Integer = 0 To Me.Count - 1
                itm = Me.Item(i)
                ' Both sides are upper-cased, so "Nord" matches "NORD". The results are positions
                ' in this list, ready for Item(i).
                If Not itm.IsMissing AndAlso itm.Categorie.ToUpper = Categorie.ToUpper Then
                    lst.Add(i)
                End If
            Next
            Return lst
        End Function

        '********************************************************************************

        Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
            Dim itm As ICoucheItemMSH
            Dim NbNotMissing As Integer = 0

            For Each itm In Me
                If Not itm.IsMissing Then
                    NbNotMissing += 1
                End If
            Next
            Return NbNotMissing
        End Function

        '********************************************************************************

        Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur

            Dim itm As ICoucheItemMSH
            Dim i As Integer
            Dim vec() As Double
            ' The non-missing items are counted first, so the array can be sized exactly.
            Dim NbNotMissing As Integer = GetNbNonMissing()

            If NbNotMissing > 0 Then
                vec = New Double(NbNotMissing - 1) {}
            Else
                ' With no value, the array still has one element holding 0, so it is never empty.
                vec = New Double(0) {}
            End If
            i = 0
            For Each itm In Me
                If Not itm.IsMissing Then
                    ' Values follow list order, and each text Valeur is converted to Double.
                    vec(i) = CType(itm.Valeur, Double)
                    i += 1
                End If
            Next
            Return vec
        End Function

        '********************************************************************************

        Public Sub CalculeSTATS() Implements IDiscretisable.CalculeSTATS
            ' A layer with no items adds nothing to its own statistics or to any variable's.
            If Me.Count = 0 Then
                'Inutile de calculer les stats car aucun element visible
                Return
            End If

            ' If every item is missing, this adds the single-zero array from GetVecteurValeur.
            Me.Stat.AddValue(Me.GetVecteurValeur())

            Dim Valc As DictionaryEntry
            Dim mVar As Base.Variables.MyVariable
            Dim mStat As Base.Variables.MyStat
            ' Variables is enumerated as dictionary entries. Only numeric variables get
            ' statistics, each built from a fresh MyStat and stored as a clone.
            For Each Valc In Me.Variables
                mVar = CType(Valc.Value, Base.Variables.MyVariable)
                If Parseur.MyVariable.IsTypeNumeric(mVar.mType) Then

                    mStat = New Base.Variables.MyStat

                    ' Each call reads the raw table column and closes the table before returning.
                    mStat.AddValue(Me.GetVecteurValeur(mVar))
                    mVar.Stat = CType(mStat.Clone, Base.Variables.MyStat)
                End If
            Next
        End Sub

        '********************************************************************************

        Public Function GetVecteurValeur(ByVal Var As Base.Variables.MyVariable) As ArrayList Implements IDiscretisable.GetVecteurValeur
            Dim itm As ICoucheItemMSH
            Dim Arl As New ArrayList
            Dim i As Integer
            Dim v As String
            ' The column is found by variable name, and the row comes from each item's position in
            ' the file.
            i = Me.TableSELRAZO.IndiceVar(Var.Nom)

            For Each itm In Me
                ' For a non-numeric variable no cell is read, so the list stays empty.
                If Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                    v = Me.TableSELRAZO.Cell(itm.IndexPostionDansFichier, i)
                    ' "," marks an empty cell. Values are returned as unparsed strings, and the
                    ' item's IsMissing flag is not consulted.
                    If v <> "," Then
                        Arl.Add(v)
                    End If
                End If

            Next
            Me.TableSELRAZO.CloseTable()
            Return Arl
        End Function

        '********************************************************************************

        Public Sub CreeClasseQuartilesSansRedraw(ByVal NomBornes As String) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
            Dim mStat As Double() = Me.GetVecteurValeur
            ' With fewer than two values the intervals stay unchanged. This also covers the
            ' single-zero array returned when no value exists.
            If mStat.Length < 2 Then Exit Sub
            ' The array is a fresh copy from GetVecteurValeur, so sorting it ascending in place
            ' leaves the items untouched.
            Array.Sort(mStat)

            Me.mInterval.SetIntervalle(mStat, NomBornes)

            ' The items are restyled with the new intervals, without repainting.
            Call Me.AppliquerIntervallesSansRedraw()

        End Sub

        Friend Overridable Sub SetLegendeType()
            ' The default legend type is Classes. ClearValeurs calls this after replacing the
            ' interval set, so an override sets the type for the new set.
            Me.Intervals.mLegends.mType = MyLegends.TypeDeLegende.Classes
        End Sub

        Public Sub ClearAnalyseEtiquettes(ByVal ID As String, ByVal Redessine As Boolean)
            ' An unknown ID does nothing. Otherwise every item's backgrounds for that label,
            ' missing or not, are reset from the layer label.
            Dim mEtq As MyEtiquette = Etiquettes.FirstOrNothing(Me, ID)

            If Not mEtq Is Nothing Then
                For Each itm As MyCoucheItemFactory In Me
                    itm.Etiquettes(mEtq.ID).T.BackTexte = CType(mEtq.T.BackTexte.Clone, MyBackground)
                    itm.Etiquettes(mEtq.ID).T.Back = CType(mEtq.T.Back.Clone, MyBackground)
                Next
                ' Only that label is redrawn before the final bitmap is rebuilt.
                If Redessine Then
                    Me.RedrawEtiquettes(mEtq.ID)
                    Me.Carte.RedrawBMPFinal()
                    Me.Carte.Invalidate()
                End If
            End If

        End Sub

        Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
            Dim itm As MyCoucheItemFactory
            Dim MyEtiquette As MyEtiquette
            ' The label is looked up only in the label-based modes. In other modes it stays
            ' Nothing, and the label backgrounds below are left as they are.
            If Me.TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Or Me.TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes Then
                MyEtiquette = Etiquettes.FirstOrNothing(Me, Me.EtiquetteInterval)
            End If


            If Not Me.Intervals Is Nothing Then
                ' The old interval set is disposed before being replaced by an empty one. When
                ' Intervals is already Nothing, it stays Nothing.
                Me.Intervals.Dispose()
                Me.Intervals = Nothing
                Me.Intervals = New MyIntervals
                Me.SetLegendeType()
            End If
            ' -1 selects no variable, and each item re-reads its value with that index below.
            Me.ValeurIndex = -1
            Me.ValueType = TypeValeur.Numerique
            For Each itm In Me
                itm.SetValeurIndex()
                ' Afterwards every item holds "0", an empty category and the missing flag.
                ' IsAllMissingValues then returns True, and GetVecteurValeur returns {0}.
                itm.Valeur = CType(0, String)
                itm.Categorie = ""
                itm.IsMissing = True
                If Not itm.Back Is Nothing Then
                    ' Each item's background, bullet background and arrow are copied back from the
                    ' layer's own styles.
                    itm.GetProprietesFrom(Me.Back)
                End If
                If Not itm.Puce Is Nothing Then
                    itm.Puce.mPuce.Back.GetProprietesFromBackground(Me.Puce.mPuce.Back)
                End If
                If Not itm.Fleche Is Nothing Then
                    itm.Fleche.GetProprietesFrom(Me.Fleche)
                End If
                If Not MyEtiquette Is Nothing Then
                    itm.Etiquettes(MyEtiquette.ID).T.BackTexte = CType(MyEtiquette.T.BackTexte.Clone, MyBackground)
                    itm.Etiquettes(MyEtiquette.ID).T.Back = CType(MyEtiquette.T.Back.Clone, MyBackground)
                End If
                ' The bullet symbol is cleared, so no classification symbol remains.
                itm.PuceSchema = Nothing
            Next
            If Redessine Then
                ' This repaint shows no progress bar and calls ReDrawIA without an argument.
                Me.ReDrawIA()
                Me.Carte.RedrawBMPFinal()
                Me.Carte.Invalidate()
            End If
        End Sub
#End Region

    End Class

End Namespace
