' Manages a map layer made of MyCarte zones: it turns each zone's bound value or category into
' classes and gives every zone the matching background or symbol. It also computes statistics,
' manages the ID column and its lookup index, opens colour, border and symbol schemas, and
' forwards search and selection to the host control. Most variable-binding work is passed to
' MyIAttributableUtilities. The methods share mInterval, mTypeDeSchema, the layer background
' mBack, TaSELRAZO and mIDIndex/mIDIndexIndex. Zones must carry mValeur and mIsMissing before
' classes are built. The usual order is SetIntervalle on mInterval, then an Appliquer…SansRedraw
' pass, then the redraw chain ending in RedrawBMPFinal and Invalidate.
Imports SELRAZO.Carte.Base.Divers

Namespace Base
Partial Public Class MyCartes
    Inherits CollectionBase
    Implements ICloneable, IDisposable, System.Runtime.Serialization.ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IDrawable, IRapportable, IRequetable, SELRAZO.Utilities.Tableaux.ITableauAble, ICarte

#Region "Declaration"

    ''' <summary>
    ''' Host control of the layer; it supplies the selection list mSelectedIDs, the data panel and
    ''' the picture box P that several methods invalidate. Both attributes keep it out of
    ''' serialization.
    ''' </summary>
    <NonSerializedAttribute()> <NonSerialisable()> Public mP As CartesControl
    ''' <summary>
    ''' Data table behind the zones; cells are read by zone row (IndexPostionDansFichier) and column
    ''' (IndiceVar), and CloseTable is called after each batch of reads.
    ''' </summary>
    <NonSerializedAttribute()> <NonSerialisable()> Public TaSELRAZO As SELRAZO.Data.MyTable
    ''' <summary>
    ''' Index construit sur mIDIndex. Il permet un accés ultra-rapide aux donnée (accés par clé).
    ''' </summary>
    ''' <remarks></remarks>
    <NonSerializedAttribute()> <NonSerialisable()> Public mIDIndexIndex As Config.Index.MyIndex

#End Region

#Region "Calcul automatique des classes"
    ''' <summary>
    ''' Efface tout ce qui concerne les données (intervalles, schéma de couleurs, y compris les ID du fichier importé) du calque.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearValeurs(ByVal Redessine As Boolean) Implements IDiscretisable.ClearValeurs
        ' The old interval set is disposed and replaced by an empty one, so bounds and legends are
        ' dropped while mInterval stays non-null; if mInterval is already Nothing it is left
        ' Nothing.
        If mInterval IsNot Nothing Then
            mInterval.Dispose()
            mInterval = Nothing
            mInterval = New Discretisation.MyIntervals
        End If
        ' -1 marks that no value column is selected for analysis.
        mValeurIndex = -1
        ValueType = Fonctions.TypeValeur.Numerique 'Reset sur la condition par défaut
        Dim mCar As MyCarte
        ' Every zone is set back to a missing, zero-valued, uncategorised state with the layer's
        ' background and no symbol, so afterwards IsAllMissingValues returns True and
        ' GetNbNonMissing returns 0.
        For Each mCar In Me.List
            mCar.SetValeurIndex()
            mCar.mValeur = 0
            mCar.mCategorie = ""
            mCar.mIsMissing = True
            mCar.mBack.GetProprietesFromBackground(mBack)
            mCar.mPuceSchema = Nothing
        Next
        ' TaSELRAZO must be set here, even when the layer holds no data.
        TaSELRAZO.CloseTable()
        ' Each layer buffer is rebuilt (interior, outlines, symbols, legend, labels, icons) before
        ' RedrawBMPFinal composes them, and Invalidate then repaints the control.
        If Redessine Then
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawLegende()
            RedrawEtiquettes()
            RedrawInterieurIcones()
            RedrawBMPFinal()
            Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Vérifie si l'ensemble des zones du calque ne possèdent pas de données valides.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsAllMissingValues() As Boolean Implements IDiscretisable.IsAllMissingValues
        ' An empty layer also counts as all-missing, because the loop never returns False.
        Dim mCar As MyCarte
        For Each mCar In Me.List
            If Not mCar.mIsMissing Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Affecte un schéma aux cartes du calques sans jamais redessiner. Le redessin doit être réalisé par l'utilisateur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AppliquerIntervallesSansRedraw() Implements IDiscretisable.AppliquerIntervallesSansRedraw
        ' Intervals are tested as half-open ranges [VraiMin, VraiMax): with classes [0,10) and
        ' [10,20), the value 10 goes to the second class. A value outside every range keeps the
        ' background and symbol it already had. Nothing is redrawn, so callers must run the Redraw
        ' chain themselves.
        mInterval.mIsGraphDrawable = True
        Dim mCar As MyCarte
        Dim i As Integer
        Dim minf, msup As Double
        For Each mCar In Me.List
            If Not mCar.mIsMissing Then
                For i = 0 To mInterval.Count - 1
                    minf = mInterval.Item(i).Stat.VraiMin
                    msup = mInterval.Item(i).Stat.VraiMax
                    If mCar.mValeur >= minf And mCar.mValeur < msup Then
                        ' In colour mode the zone takes a clone of its legend's background and
                        ' drops any symbol. In symbol mode (Puces) it keeps a clone of the layer
                        ' background and gets the legend's symbol, or a default MyPuce when the
                        ' legend has none.
                        If mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                            mCar.mBack = CType(mInterval.mLegends.Item(i).mLeg.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                            mCar.mPuceSchema = Nothing
                        Else
                            mCar.mBack = CType(Me.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                            If mInterval.mLegends.Item(i).mSymbole IsNot Nothing Then
                                mCar.mPuceSchema = CType(mInterval.mLegends.Item(i).mSymbole.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                            Else
                                mCar.mPuceSchema = New SELRAZO.Utilities.Dessin.MyPuce
                            End If
                        End If
                        ' Stops at the first matching class, so if ranges overlap, the earlier
                        ' class in interval order wins.
                        Exit For
                    End If
                Next
            Else
                ' Missing zones get the missing-value symbol on the layer background in symbol
                ' mode, or the missing-value background BackManquant in colour mode.
                If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                    mCar.mBack = CType(mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                    If mInterval.SymboleSchemaManquant IsNot Nothing Then
                        mCar.mPuceSchema = CType(mInterval.SymboleSchemaManquant.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                    Else
                        mCar.mPuceSchema = New SELRAZO.Utilities.Dessin.MyPuce
                    End If
                Else
                    mCar.mBack = CType(mInterval.BackManquant.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                    mCar.mPuceSchema = Nothing
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Retourne un arraylist constitué des index des zones d'une catégory donnée.
    ''' </summary>
    ''' <param name="Categorie"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetIDByCategorie(ByVal Categorie As String) As ArrayList Implements IDiscretisable.GetIDByCategorie
        ' Matching ignores case through ToUpper, and missing zones are skipped. The returned zone
        ' IDs are passed back to Item by AppliquerCategoriesSansRedraw to fetch the zones.
        Dim mList As New ArrayList
        Dim mCar As MyCarte
        For Each mCar In Me.List
            If mCar.mIsMissing = False Then
                If mCar.mCategorie.ToUpper = Categorie.ToUpper Then
                    mList.Add(mCar.ID)
                End If
            End If
        Next
        Return mList
    End Function

    ''' <summary>
    ''' Affecte un schéma aux cartes du calques sans jamais redessiner. Le redessin doit être réalisé par l'utilisateur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AppliquerCategoriesSansRedraw() Implements IDiscretisable.AppliquerCategoriesSansRedraw
        ' Statistics are rebuilt from scratch on each call. The overall Stat and each legend's
        ' Stat are cleared, and the legend text is switched to the "&categorie" macro before zones
        ' are styled.
        mInterval.mIsGraphDrawable = True
        Dim mCar As MyCarte
        Dim i, j, sup2 As Integer
        Dim ST(), SL() As Double
        mInterval.Stat.Clear()
        For j = 0 To mInterval.mLegends.Count - 1 Step 1
            If mInterval.mLegends.Item(j).Stat IsNot Nothing Then mInterval.mLegends.Item(j).Stat.Clear()
        Next
        Dim myI As ArrayList
        mInterval.mLegends.FirstMacroTexte = ""
        mInterval.mLegends.MacroTexte = "&categorie"
        mInterval.mLegends.LastMacroTexte = ""
        mInterval.mLegends.ChangeProprietesItems()
        For i = 0 To mInterval.Count - 1 Step 1
            ' Categories equal to "" or "," are skipped; "," is also the missing-cell marker in
            ' GetVecteurValeur(Var).
            If Not (mInterval.Item(i).Categorie = "" Or mInterval.Item(i).Categorie = ",") Then
                myI = GetIDByCategorie(mInterval.Item(i).Categorie)
                ' SL holds the class index once per matching zone and ST holds a 1 per zone. For
                ' class 2 with three zones, SL = {2,2,2} goes into the overall Stat and ST =
                ' {1,1,1} into legend 2's Stat, giving per-category counts. With no matching zone,
                ' both arrays are ReDim'd to an upper bound of -1, which makes them empty.
                ReDim SL(myI.Count - 1), ST(myI.Count - 1)
                For sup2 = 0 To myI.Count - 1 Step 1
                    SL(sup2) = i : ST(sup2) = 1
                    mCar = Item(myI.Item(sup2))
                    If mTypeDeSchema <> TypeDeSchemaEnum.Puces Then
                        mCar.mBack = CType(mInterval.mLegends.Item(i).mLeg.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                        mCar.mPuceSchema = Nothing

                    Else
                        mCar.mBack = CType(Me.mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                        If mInterval.mLegends.Item(i).mSymbole IsNot Nothing Then
                            mCar.mPuceSchema = CType(mInterval.mLegends.Item(i).mSymbole.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                        Else
                            mCar.mPuceSchema = New SELRAZO.Utilities.Dessin.MyPuce
                        End If
                    End If

                Next
                mInterval.Stat.AddValue(SL)
                mInterval.mLegends.Item(i).Stat.AddValue(ST)
            End If
        Next
        ' A second pass styles only the missing zones, which the category loop never visits.
        For Each mCar In Me.List
            If mCar.mIsMissing Then
                If mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                    mCar.mBack = CType(mBack.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                    If mInterval.SymboleSchemaManquant IsNot Nothing Then
                        mCar.mPuceSchema = CType(mInterval.SymboleSchemaManquant.Clone, SELRAZO.Utilities.Dessin.MyPuce)
                    Else
                        mCar.mPuceSchema = New SELRAZO.Utilities.Dessin.MyPuce
                    End If
                Else
                    mCar.mBack = CType(mInterval.BackManquant.Clone, SELRAZO.Utilities.Dessin.MyPathBackground)
                    mCar.mPuceSchema = Nothing
                End If
            End If
        Next
        ' The table of the rebuilt overall statistics is copied to the interval set once every
        ' category has been counted.
        mInterval.Tableau = mInterval.Stat.TVal
    End Sub

    ''' <summary>
    ''' Retourne un vecteur contenant toutes les valeurs non Missing.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVecteurValeur() As Double() Implements IDiscretisable.GetVecteurValeur
        ' Values come in collection order. When no zone has a value, a one-element array holding 0
        ' is returned instead of an empty one, so callers cannot tell the two cases apart by
        ' length alone.
        Dim sup As Integer = GetNbNonMissing()
        Dim myV() As Double, mCar As MyCarte, i As Integer
        If sup > 0 Then
            ReDim myV(sup - 1)
        Else
            ReDim myV(0)
        End If
        i = 0
        For Each mCar In Me.List
            If Not mCar.mIsMissing Then
                myV(i) = mCar.mValeur
                i += 1
            End If
        Next
        Return myV
    End Function

    ''' <summary>
    ''' Retourne le nombre de zones contenues dans le calque et non classée missing.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNbNonMissing() As Integer Implements IDiscretisable.GetNbNonMissing
        Dim sup As Integer = 0, mCar As MyCarte
        For Each mCar In Me.List
            If Not mCar.mIsMissing Then sup += 1
        Next
        Return sup
    End Function

    ''' <summary>
    ''' The layer's analysis values are added to Stat first. Then each numeric variable gets a fresh
    ''' MyStat built from its table column and stores a clone of it. An empty layer returns before
    ''' touching any statistics.
    ''' </summary>
    Public Sub CalculeSTATS() Implements IDiscretisable.CalculeSTATS
        If Me.Count = 0 Then Exit Sub
        Stat.AddValue(GetVecteurValeur())
        Dim mV As Variables.MyVariable
        Dim mCar As MyCarte = Me.Item(0)
        For Each De As DictionaryEntry In Vars
            mV = De.Value
            If Parseur.MyVariable.IsTypeNumeric(mV.mType) Then
                Dim myStat As New Variables.MyStat
                myStat.AddValue(GetVecteurValeur(mV))
                mV.Stat = CType(myStat.Clone, Variables.MyStat)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Retourne un arrayList contenant le vecteur de la variable passée en paramètre
    ''' pour toutes les cartes du calque.
    ''' </summary>
    ''' <param name="Var"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetVecteurValeur(ByVal Var As Variables.MyVariable) As ArrayList Implements IDiscretisable.GetVecteurValeur
        ' Returns the raw cell strings, not parsed numbers, and skips cells equal to ","; a
        ' non-numeric variable yields an empty list. The table is closed after the reads.
        Dim myV As New ArrayList, val As String, mCar As MyCarte, index As Integer
        index = TaSELRAZO.IndiceVar(Var.Nom)
        For Each mCar In Me.List
            If Parseur.MyVariable.IsTypeNumeric(Var.mType) Then
                val = TaSELRAZO.Cell(mCar.IndexPostionDansFichier, index)
                If val <> "," Then  'Manquant
                    myV.Add(val)
                End If
            End If
        Next
        TaSELRAZO.CloseTable()
        Return myV
    End Function

    ''' <summary>
    ''' Builds n quantile classes from sorted values. With n = 4, the percent bounds are {0, 0.25,
    ''' 0.5, 0.75, 1.01}. A last bound above 1 makes the largest value fall inside the half-open top
    ''' class.
    ''' </summary>
    Public Sub CreeClasseAutomatiques(ByVal n As Integer) Implements IDiscretisable.CreeClasseAutomatiques
        Dim myV(), myBPCT(), myBVal() As Double, i As Integer
        myV = GetVecteurValeur()
        Array.Sort(myV)

        ReDim myBVal(n), myBPCT(n)
        myBVal(0) = Stats.Min(myV)
        myBPCT(0) = 0
        For i = 1 To n - 1
            myBPCT(i) = i / n
            myBVal(i) = Stats.Quartile(myV, i / n)
        Next
        myBPCT(n) = 1.01
        myBVal(n) = Stats.Max(myV) + 1

        mInterval.SetIntervalle(myV, myBPCT, Discretisation.MyIntervals.TypeIntervalle.PCT)
        AppliquerIntervalles()
    End Sub

    ''' <summary>
    ''' The caller's array is changed in place: its first entry becomes 0 and its last 1.01. Fewer
    ''' than two values (including the single 0 returned when all are missing) leaves the current
    ''' classes untouched.
    ''' </summary>
    Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
        If Bpct Is Nothing Then Exit Sub
        Dim myV() As Double
        myV = GetVecteurValeur()
        If myV.Length < 2 Then Exit Sub
        Array.Sort(myV)
        Bpct(0) = 0
        Bpct(UBound(Bpct, 1)) = 1.01

        mInterval.SetIntervalle(myV, Bpct, Discretisation.MyIntervals.TypeIntervalle.PCT)
        AppliquerIntervallesSansRedraw()
    End Sub

    ''' <summary>
    ''' Same as the single-array overload, except that the value bounds BVal are also passed to
    ''' SetIntervalle. Only Bpct is forced to 0 and 1.01 at its ends.
    ''' </summary>
    Public Sub CreeClasseQuartilesSansRedraw(ByVal Bpct() As Double, ByVal BVal() As Double) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
        If Bpct Is Nothing Then Exit Sub
        Dim myV() As Double
        myV = GetVecteurValeur()
        If myV.Length < 2 Then Exit Sub
        Array.Sort(myV)
        Bpct(0) = 0
        Bpct(UBound(Bpct, 1)) = 1.01

        mInterval.SetIntervalle(myV, Bpct, BVal, Discretisation.MyIntervals.TypeIntervalle.PCT)
        AppliquerIntervallesSansRedraw()
    End Sub

    ''' <summary>
    ''' The class bounds come from a predefined profile, so no bound arrays are needed; it exits
    ''' silently on fewer than two values.
    ''' </summary>
    Public Sub CreeClasseQuartilesSansRedraw(ByVal Profil As Discretisation.MyIntervals.ProfilIntervalle) Implements IDiscretisable.CreeClasseQuartilesSansRedraw
        Dim myV() As Double
        myV = GetVecteurValeur()
        If myV.Length < 2 Then Exit Sub
        Array.Sort(myV)
        mInterval.SetIntervalle(myV, Profil)
        AppliquerIntervallesSansRedraw()
    End Sub

    ''' <summary>
    ''' Interactive classification: it checks the data, opens the NbClasses dialog, builds classes
    ''' from the chosen profile, opens the chosen schema, and redraws. It returns True only when the
    ''' dialog is confirmed; every early exit returns the default False.
    ''' </summary>
    Public Function SetClasseQuartile() As Boolean Implements IDiscretisable.SetClasseQuartile

        ' Calls go through the IDiscretisable view of this layer so the interface members are
        ' used.
        Dim mISU As IDiscretisable = Me
        Dim msg, msgEx As String, mVar As Variables.MyVariable, NbC As Formes.Discretisation.NbClasses

        msg = "Toutes les valeurs des zones sont manquantes, vous devez d'abord importer un jeu de données." & vbNewLine & _
              "Si vous pensez avoir déjà importé des données, vérifiez que vous n'avez pas un problème de correspondance entre les identifiants du jeu de données et ceux des zones de la carte."
        msgEx = "Le jeu de valeurs servant à l'analyse est de type catégoriel, par conséquent," & vbNewLine & _
                "il est impossible d'effectuer une discrétisation en classes. Pour pouvoir afficher les classes liées" & vbNewLine & _
                "à votre variable, vous devez changer de variable d'analyse avec une variable numérique, produire une discrétisation," & vbNewLine & _
                "puis resélectionner votre variable catégoriel comme variable d'analyse."
        If mISU.IsAllMissingValues Then MsgBox(msg, MsgBoxStyle.Exclamation, "Avertissement") : Exit Function
        ' The analysis variable is looked up by ValeurIndex; a missing variable ends the function
        ' with False.
        mVar = mISU.Variables.Item(mISU.ValeurIndex)
        If mVar IsNot Nothing Then
            If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
                MsgBox(msgEx, MsgBoxStyle.Exclamation, "Avertissement")
                Exit Function
            End If
        Else : Exit Function
        End If

        NbC = New Formes.Discretisation.NbClasses(mP, mISU.Intervals, mISU.GetVecteurValeur, mISU.ShemaDeCouleurs, mISU.ShemaDePuces, mISU.TypeDeSchema)
        ' The dialog is closed and disposed on both the OK and cancel paths.
        If NbC.ShowDialog = DialogResult.OK Then
            NbC.Visible = False

            Dim b As Discretisation.MyIntervals.ProfilIntervalle = NbC.mInter.Profil
            ' The custom profile uses the value bounds only when the IsValeur box is checked.
            ' Profiles Q4 to Q7 are passed as is. Any other profile builds no new classes, but the
            ' schema is still opened and the layer redrawn.
            If b = Discretisation.MyIntervals.ProfilIntervalle.Personalisé Then
                If NbC.IsValeur.Checked Then
                    mISU.CreeClasseQuartilesSansRedraw(NbC.mInter.GetBornesPCT(), NbC.mInter.GetBornesValeurs())
                Else
                    mISU.CreeClasseQuartilesSansRedraw(NbC.mInter.GetBornesPCT())
                End If
            ElseIf b = Discretisation.MyIntervals.ProfilIntervalle.Q7 Or _
                    b = Discretisation.MyIntervals.ProfilIntervalle.Q6 Or _
                    b = Discretisation.MyIntervals.ProfilIntervalle.Q5 Or _
                    b = Discretisation.MyIntervals.ProfilIntervalle.Q4 Then
                mISU.CreeClasseQuartilesSansRedraw(b)
            End If
            ' The schema type chosen in the dialog is stored before the schema is opened.
            mTypeDeSchema = NbC.mTypeSchema

            Select Case NbC.mTypeSchema
                Case TypeDeSchemaEnum.Couleurs
                    ' If the chosen schema name does not exist, the current schema and zone styles
                    ' are kept.
                    If SELRAZO.Utilities.Schemas.MySchemaCouleurs.NomExist(NbC.SchCoul.Text) Then
                        mISU.ShemaDeCouleurs = NbC.SchCoul.Text
                        OuvreSchemaCouleur(NbC.SchCoul.Text, False, NbC.IsInvCol.Checked)
                    End If
                Case TypeDeSchemaEnum.Puces
                    If SELRAZO.Utilities.Schemas.MySchemaPuces.NomExist(NbC.SchCoul.Text) Then
                        mISU.ShemaDePuces = NbC.SchCoul.Text
                        OuvreSchemaPuce(NbC.SchCoul.Text, False, NbC.IsInvCol.Checked)
                    End If
            End Select

            onInitialiseProgressBar(4)
            onDemarreProgress()
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawLegende()
            RedrawBMPFinal()
            onFinProgress()
            Invalidate()
            NbC.Close()
            NbC.Dispose()
            Return True
        Else : NbC.Close() : NbC.Dispose() : Return False
        End If
    End Function

    ''' <summary>
    ''' Reverses the point order of every ring of every zone whatever its current winding, so two
    ''' calls give back the first order. Inside the loop, mP refers to the zone's point list and
    ''' hides the mP control field.
    ''' </summary>
    Public Sub ChangeClockWise()
        Dim mCar As MyCarte, i, j As Integer, mSC As Parseur.GeoProjections.MyTriPointArray

        For j = 0 To Count - 1 Step 1
            mCar = Item(j)
            Dim mP As MyPoints = mCar.mPts
            For i = 0 To mP.Count - 1 Step 1
                mSC = mP.Item(i).mOp
                mSC.Reverse()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Unlike ChangeClockWise, each ring is passed to OrientPolygonClockwise rather than reversed.
    ''' </summary>
    Public Sub OrienteClockWise() Implements IAttributable.OrienteClockWise
        Dim mCar As MyCarte, i, j As Integer, mSC As Parseur.GeoProjections.MyTriPointArray

        For j = 0 To Count - 1 Step 1
            mCar = Item(j)
            Dim mP As MyPoints = mCar.mPts
            For i = 0 To mP.Count - 1 Step 1
                mSC = mP.Item(i).mOp
                mSC.OrientPolygonClockwise()
            Next
        Next
    End Sub
#End Region

#Region "Affichage/masquage fiche de bulles"
    ''' <summary>
    ''' Switches the info-bubble sheet on or off on each call.
    ''' </summary>
    Public Sub AfficherMasquerInfosBulles()
        onFiche.IsActive = Not onFiche.IsActive
    End Sub

    Public Sub MasquerInfosBulles()
        onFiche.IsActive = False
    End Sub
#End Region

    Public Function GetCarteBounds() As Parseur.GeoProjections.MyRectangleF Implements IAttributable.GetCarteBounds
        ' Converts the layer's real-coordinate bounds into picture-box coordinates; GetReelBounds
        ' returns them unconverted.
        Dim mR As RectangleF = GetBoundsPBoxFromReelCoordonnees(OrigineBounds)
        Return New Parseur.GeoProjections.MyRectangleF(mR.X, mR.Y, mR.Width, mR.Height)
    End Function

    Public Function GetReelBounds() As Parseur.GeoProjections.MyRectangleF Implements IAttributable.GetReelBounds
        Return OrigineBounds
    End Function

    Public Function SetZoomProprietes() As Boolean Implements IAttributable.SetZoomProprietes
        ' Always returns False.
        Return False
    End Function

    Public Property ZoomLimiteSup() As Double Implements Divers.ICarte.ZoomLimiteSup
        Get
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

    Public Property ZoomLimiteInf() As Double Implements Divers.ICarte.ZoomLimiteInf
        Get
        End Get
        Set(ByVal Value As Double)
        End Set
    End Property

#Region "Proprietes"

    ''' <summary>
    ''' Setting this only stores the column number: unlike SetIDIndex, it neither updates the zones
    ''' nor rebuilds mIDIndexIndex.
    ''' </summary>
    Public Property IDIndex() As Integer Implements Divers.ICarte.IDIndex
        Get
            Return mIDIndex
        End Get
        Set(ByVal Value As Integer)
            mIDIndex = Value
        End Set
    End Property

    Public Property TableSELRAZO() As SELRAZO.Data.MyTable
        Get
            Return Me.TaSELRAZO
        End Get
        Set(ByVal Value As SELRAZO.Data.MyTable)
            Me.TaSELRAZO = Value
        End Set
    End Property

    Public Property Graphs() As Legendes.MyGraphs Implements ILegendable.Graphs
        Get
            Return Me.mGraphs
        End Get
        Set(ByVal Value As Legendes.MyGraphs)
            Me.mGraphs = Value
        End Set
    End Property

    Public Property ValueType() As Fonctions.TypeValeur Implements IDiscretisable.ValueType
        Get
            Return Me.mValueType
        End Get
        Set(ByVal Value As Fonctions.TypeValeur)
            Me.mValueType = Value
        End Set
    End Property

#End Region

#Region "Methodes heritage"

    Public Function GetArrayIndexFromSelection(ByVal Phrase As String) As ArrayList Implements IAttributable.GetArrayIndexFromSelection
        Return SELRAZO.Carte.Utilities.MyIAttributableUtilities.GetArrayIndexFromSelection(Me, Phrase)
    End Function

    ''' <summary>
    ''' Attribue à chaque zone le vecteur de données associé par l'utilisateur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DataBind(ByVal Redessine As Boolean) Implements IAttributable.DataBind
        ' Data binding is passed to the shared utility with no redraw. When asked, the interior,
        ' symbols and final bitmap are redrawn here, then the host picture box is invalidated.
        Utilities.MyIAttributableUtilities.DataBind(Me, Me, False)
        If Redessine Then Me.ReDrawIACarte() : Me.RedrawSymboles() : Me.RedrawBMPFinal() : mP.P.Invalidate()
    End Sub

    Public Sub ClearVariables() Implements IAttributable.ClearVariables
        Me.Vars.Clear()
    End Sub

    Public Sub InitVariables(ByVal Vars As Parseur.MyVariables) Implements IAttributable.InitVariables
        Me.Vars.AddImport(Vars)
    End Sub

    Public Sub AddVariable(ByVal Var As Parseur.MyVariable) Implements IAttributable.AddVariable
        Utilities.MyIAttributableUtilities.AddVariable(Me, Var)
    End Sub

    Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Implements IAttributable.ChangeNomVariable
        Utilities.MyIAttributableUtilities.ChangeNomVariable(Me, OldVar, NewVar)
    End Sub

    Public Sub ModifieVariable(ByVal NomVar As String) Implements IAttributable.ModifieVariable
        Utilities.MyIAttributableUtilities.ModifieVariable(Me, Me, NomVar)
    End Sub

    ''' <summary>
    ''' A column index of 0 or more is pushed to every zone before the index is rebuilt. A negative
    ''' index skips the zones, and ConstruitIDIndex then drops the lookup index.
    ''' </summary>
    Public Sub SetIDIndex(ByVal Index As Integer) Implements IAttributable.SetIDIndex
        mIDIndex = Index
        If Index >= 0 Then
            Dim mV As MyCarte
            For Each mV In Me.List
                mV.SetIDIndex(Index)
            Next
            TaSELRAZO.CloseTable()
        End If
        ConstruitIDIndex()
    End Sub

    ''' <summary>
    ''' Builds a string index mapping each zone ID to the zone's position i in the collection, which
    ''' gives keyed lookup of zones. With mIDIndex below 0 the index is set to Nothing.
    ''' </summary>
    Public Sub ConstruitIDIndex()
        If mIDIndex >= 0 Then
            mIDIndexIndex = New Config.Index.MyIndex(New Config.Index.MyIndexValueComparerFactory, New Config.Index.MyStringIndexValue, True)
            Dim mCar As MyCarte
            For i As Integer = 0 To Count - 1
                mCar = Item(i)
                Dim newV As New Config.Index.MyStringIndexValue(mCar.ID)
                newV.Row = i
                mIDIndexIndex.Add(newV, False)
            Next
            mIDIndexIndex.ConstruitIndex(False)
        Else
            mIDIndexIndex = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Row IDs from the search result are lowered by one before going into the host selection, so
    ''' row 1 selects position 0. The picture box is repainted and the selection's data is shown
    ''' only if something ended up selected.
    ''' </summary>
    Public Sub SetResultatRechercheMultiple(ByVal A As SELRAZO.Data.Database.Index.MyRowIDArray) Implements IAttributable.SetResultatRechercheMultiple
        mP.mSelectedIDs.Clear()
        For i As Integer = 0 To A.Count - 1
            mP.mSelectedIDs.Add(A.Item(i) - 1)
        Next
        mP.P.Invalidate()
        If mP.HasSelection Then mP.VisualiserDonneesSelection()
    End Sub

    Public Sub SetIDVar(ByVal NomVar As String) Implements IAttributable.SetIDVar
        ' Does nothing when the layer is empty, has no table, or the name is unknown; otherwise
        ' the variable's position becomes the ID column through SetIDIndex.
        If Count > 0 And TaSELRAZO IsNot Nothing Then
            If Vars.VariableExiste(NomVar) Then
                Dim index As Integer = Vars.IndiceVariable(NomVar)
                SetIDIndex(index)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With Forced, the variable is always marked as extra (diagram) data; without it, the flag is
    ''' toggled. Statistics are then recomputed for every numeric variable before the diagrams are
    ''' redrawn.
    ''' </summary>
    Public Sub SetDiagrammesVar(ByVal NomVar As String, ByVal Forced As Boolean, ByVal Redessine As Boolean) Implements IAttributable.SetDiagrammesVar
        If Count > 0 And TaSELRAZO IsNot Nothing Then
            If Vars.VariableExiste(NomVar) Then
                Dim V As Variables.MyVariable = Vars.Variable(NomVar)
                If Parseur.MyVariable.IsTypeNumeric(V.mType) Then
                    If Forced Then
                        V.IsVariableSupplementaire = True
                    Else : V.IsVariableSupplementaire = Not V.IsVariableSupplementaire
                    End If

                    CalculeSTATS()
                    If Redessine Then
                        RedrawDiagrammes()
                        RedrawBMPFinal()
                        Invalidate()
                    End If
                Else : MsgBox("La variable " + NomVar + " est de type caractère. Elle ne peut pas être représentée par des diagrammes", MsgBoxStyle.Information, "Diagrammes")
                End If
            End If
        End If
    End Sub

    Public Sub SetValeurVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetValeurVar
        ' Passed to the shared utility with True as the added fixed argument.
        Utilities.MyIAttributableUtilities.SetValeurVar(Me, Me, NomVar, Redessine, True, IsMessage)
    End Sub

    Public Sub SetCategorieVar(ByVal NomVar As String, ByVal Redessine As Boolean, ByVal IsMessage As Boolean) Implements IAttributable.SetCategorieVar
        ' Passed to the shared utility with True as the added fixed argument.
        Utilities.MyIAttributableUtilities.SetCategorieVar(Me, NomVar, Redessine, True, IsMessage)
    End Sub

    Public Sub OuvreSchemaBordure(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaBordure
        ' The utility is called with no redraw; the redraw, when asked, is done here behind a
        ' four-step progress bar.
        Utilities.MyIAttributableUtilities.OuvreSchemaBordure(Me, Me, mBack.Bord, NomSchema, False, Inverse)

        If Redessine Then
            onInitialiseProgressBar(4)
            onDemarreProgress()
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawLegende()
            RedrawBMPFinal()
            onFinProgress()
            Invalidate()
        End If
    End Sub

    Public Sub OuvreSchemaBordure(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaBordure
        Utilities.MyIAttributableUtilities.OuvreSchemaBordure(Me, Me, Index)
    End Sub

    Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur
        ' An unknown name falls back to the first listed colour schema. The current classes or
        ' categories are then applied again according to ValueType, so zone colours change even
        ' when Redessine is False.
        If SELRAZO.Utilities.Schemas.MySchemaCouleurs.NomExist(NomSchema) Then
            Intervals.IsSymbole = False
            Intervals.OuvreSchemaCouleur(NomSchema, Inverse, mBack)
            mSchemaCouleur = NomSchema
            mTypeDeSchema = TypeDeSchemaEnum.Couleurs
        Else
            Me.OuvreSchemaCouleur(0)
        End If
        If Intervals.Count > 0 Then
            If ValueType = Fonctions.TypeValeur.Numerique Then
                AppliquerIntervallesSansRedraw()
            ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                AppliquerCategoriesSansRedraw()
            End If
        End If
        If Redessine Then
            onInitialiseProgressBar(4)
            onDemarreProgress()
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawLegende()
            RedrawBMPFinal()
            onFinProgress()
            Invalidate()
        End If
    End Sub

    Public Sub OuvreSchemaCouleur(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaCouleur
        Dim mList As ArrayList = SELRAZO.Utilities.Schemas.MySchemaCouleurs.GetListe(False)
        ' An index outside the schema list leaves the schema and zone styles unchanged.
        If Index >= 0 And Index < mList.Count Then
            Dim mSch As SELRAZO.Utilities.Schemas.MySchemaCouleurs = SELRAZO.Utilities.Schemas.MySchemaCouleurs.Open(CStr(mList.Item(Index)))
            Intervals.IsSymbole = False
            mTypeDeSchema = TypeDeSchemaEnum.Couleurs
            Intervals.OuvreSchemaCouleur(mSch.Nom, False, mBack)
            mSchemaCouleur = mSch.Nom
        End If
    End Sub

    Public Sub OuvreSchemaPuce(ByVal NomSchema As String, ByVal Redessine As Boolean, ByVal Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
        ' A new default MyPuce is given to the utility as the base symbol, and the utility is
        ' called with no redraw. The redraw, when asked, uses a seven-step progress bar.
        Utilities.MyIAttributableUtilities.OuvreSchemaPuce(Me, Me, New SELRAZO.Utilities.Dessin.MyPuce, NomSchema, False, Inverse)

        If Redessine Then
            onInitialiseProgressBar(7)
            onDemarreProgress()
            RedrawInterieur()
            RedrawContours()
            RedrawSymboles()
            RedrawLegende()
            RedrawBMPFinal()
            onFinProgress()
            Invalidate()
        End If
    End Sub

    Public Sub OuvreSchemaPuce(ByVal Index As Short) Implements IDiscretisable.OuvreSchemaPuce
        Utilities.MyIAttributableUtilities.OuvreSchemaPuce(Me, Me, New SELRAZO.Utilities.Dessin.MyPuce, Index)
    End Sub

    Public Sub SetSupprimeVar(ByVal NomVar As String, ByVal Redessine As Boolean) Implements IAttributable.SetSupprimeVar
        Utilities.MyIAttributableUtilities.SetSupprimeVar(Me, NomVar, Redessine)
    End Sub

#End Region

#Region "Recherches"


    Public Sub Rechercher() Implements IAttributable.Rechercher
        ' Search runs only when a data table is attached; the panel's group list is first set to
        ' the Carte parent type so the search targets this layer.
        If TableSELRAZO IsNot Nothing Then
            mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
            mP.onRechercher()
        End If
    End Sub
#End Region

    Public Sub ActiverCouche() Implements IAttributable.ActiverCouche
        ' Selects this layer in the data panel by setting the group list to the Carte parent type.
        mP.mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
    End Sub

End Class
End Namespace
