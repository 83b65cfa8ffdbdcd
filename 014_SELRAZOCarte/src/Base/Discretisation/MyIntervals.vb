' Holds the classes of a map variable as a list of MyInterval kept index-for-index with a parallel
' MyLegends list, so each add, remove and rebuild touches both. Classes come either from the
' distinct values of a variable, one class per category with blanks last, or from the numeric
' array Tableau split by a named bound set from the MyBornes registry. After a numeric split, a
' named colour scheme from MySchemaCouleurs paints the legends and the chart legend is rebuilt
' from the new classes. GetXML writes the names of the bound set and colour scheme, the inversion
' flag and the missing-value settings, and SetXML reads them back, optionally rebuilding the
' classes from Tableau before the legend table is loaded. Clone and SetStyle copy these settings
' between collections.
Imports System.Xml
Imports System.Xml.XPath
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Couches
Imports Selrazo.Data
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Parseur
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Config
Imports Selrazo.Graph

Namespace Base.Discretisation
Public Class MyIntervals
    Inherits CollectionBase
    Implements ICloneable
    Implements IDisposable

    ''' <summary>
    ''' Kept at the same index as each interval: Add with NewLegend, AddCategorie and the rebuild
    ''' add a legend with every interval, and Remove drops both at one index.
    ''' </summary>
    Public mLegends As New MyLegends
    Public mGraphLegend As New MyGraphLegend

    ''' <summary>
    ''' The legend dialog for these classes: the legend takes the settings kept on OK, the chart
    ''' legend and the missing-value class are edited by the dialog itself.
    ''' </summary>
    Public Function SetLegende() As Boolean
        Return mLegends.SetProprietes(Me)
    End Function

    ''' <summary>
    ''' Raw numeric values being classed; the rebuild splits them among the classes and gives the
    ''' whole array to Stat.
    ''' </summary>
    Public Tableau() As Double
    Public IsSymbole As Boolean = False
    Public TEXTManquant As String = "Données manquantes"
    Public BackManquant As New MyBackground(False)
    ''' <summary>
    ''' Background for classes beyond the colour scheme's length; only the three-argument
    ''' OuvreSchemaCouleur sets it, storing a clone.
    ''' </summary>
    Public mBackDefaut As New MyBackground(False)
    Public SymboleSchemaManquant As New Utilities.Dessin.MyPuce
    Public FlecheManquant As New MyFleche(False)
    Public Stat As New MyStat()

    ''' <summary>
    ''' Key into MySchemaCouleurs.Instance; the colour pass looks the scheme up by this name.
    ''' </summary>
    Public mSchemaCouleur As String = "Defaut"
    ''' <summary>
    ''' Key into MyBornes.Instance naming the bound set; SetIntervalle ignores any name not
    ''' registered there.
    ''' </summary>
    Public mBornes As String = "Defaut"
    ''' <summary>
    ''' When True the scheme's colours are applied to the classes in reverse order, as traced in
    ''' OuvreSchemaCouleur.
    ''' </summary>
    Private IsInverse As Boolean = False

    Public Enum ProfilIntervalle
        Personalisé
        Q7
        Q6
        Q5
        Q4
    End Enum


#Region "Initialisation"

    ''' <summary>
    ''' Starts as an empty class legend with the chart legend hidden.
    ''' </summary>
    Public Sub New()
        Me.mLegends.mType = MyLegends.TypeDeLegende.Classes
        Me.mGraphLegend.IsAffiche = False
    End Sub

    Public Sub New(ByVal IA As MyCoucheFactory, _
                        ByVal NomVar As String, _
                        ByVal IsMessage As Boolean)
        InitialiseCategorie(IA, NomVar, IsMessage)
    End Sub

    ''' <summary>
    ''' Builds one class per distinct value of the named variable of IA's table. Nothing changes
    ''' when the table is missing or lacks the variable. With IsMessage set and more than 30 values
    ''' the user is asked, and Cancel returns before the collection is cleared.
    ''' </summary>
    Friend Sub InitialiseCategorie(ByVal IA As MyCoucheFactory, _
                        ByVal NomVar As String, _
                        ByVal IsMessage As Boolean)

        Dim T As ArrayList
        Dim I As Integer = -1


        If Not IA.TableSELRAZO Is Nothing Then
            If IA.TableSELRAZO.VariablesAttributs.VariableExiste(NomVar) Then
                Dim V As Parseur.MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(NomVar)

                If Not V Is Nothing Then

                    Dim MyV As New MyDistinctValues(IA.TableSELRAZO, V)
                    T = MyV.TableauDonnees

                    If T.Count > 30 And IsMessage Then
                        If MsgBox("Attention, le nombre de classes constituées est important (" & T.Count.ToString & ")." & vbCrLf & "Souhaitez-vous continuer ?", MsgBoxStyle.OkCancel, "Analyse sur variable discrète") = MsgBoxResult.Cancel Then
                            Exit Sub
                        End If
                    End If

                    Me.mLegends.mType = MyLegends.TypeDeLegende.Classes
                    Me.Clear()

                    For K As Integer = 0 To T.Count - 1
                        If T(K) = "" Or T(K) = "," Then
                            I = K
                        Else
                            Dim N As New MyInterval
                            N.Categorie = T(K)
                            Me.AddCategorie(N)
                        End If
                    Next K
                    If I > -1 Then
                        Dim N As New MyInterval
                        N.Categorie = T(I)
                        Me.AddCategorie(N)
                    End If

                    Me.mLegends.oIL = IA
                    If Not IA.Variables Is Nothing Then Me.mLegends.Var = IA.Variables.Variable(NomVar)
                    ' Discrete classes get a radar chart legend, hidden until shown.
                    Me.mGraphLegend.mTypeGraph = MyGraphLegend.TypeGraphEnum.Radar
                    Me.mGraphLegend.IsAffiche = False
                End If
            End If
        End If
    End Sub
#End Region

#Region "XML"
    ''' <summary>
    ''' Reads settings from the current node of It; each child is optional and the current value
    ''' stays when it is absent. Boolean.Parse accepts the True/False text that GetXML writes and
    ''' throws on other text.
    ''' </summary>
    Public Sub SetXML(ByVal It As XPathNodeIterator, ByVal isTableau As Boolean)


        ' Recherche du Schema de Couleur
        Dim ISchema As XPathNodeIterator = It.Current.Select("SchemaCouleur")
        If ISchema.MoveNext Then Me.mSchemaCouleur = ISchema.Current.Value

        ISchema = It.Current.Select("IsInverse")
        If ISchema.MoveNext Then Me.IsInverse = Boolean.Parse(ISchema.Current.Value)

        ISchema = It.Current.Select("IsSymbole")
        If ISchema.MoveNext Then Me.IsSymbole = Boolean.Parse(ISchema.Current.Value)

        ' RECUPERATION DE LA GRAPH/HISTOGRAMME
        ISchema = It.Current.Select("GraphLegende")
        If ISchema.MoveNext Then Me.mGraphLegend.SetXML(ISchema)

        ' RECUPERATION DES BORNES

        ISchema = It.Current.Select("Bornes")
        If ISchema.MoveNext Then Me.mBornes = ISchema.Current.Value

        ' With isTableau the classes are rebuilt from the Tableau already held, coloured with the
        ' scheme and inversion read above. The rebuild clears mLegends, so reading Legendes after
        ' it keeps what that read sets.
        If isTableau Then Me.SetIntervalle(Me.Tableau, Me.mBornes)

        'Recupere Texte manquant
        ISchema = It.Current.Select("Missing/Texte")
        If ISchema.MoveNext Then Me.TEXTManquant = ISchema.Current.Value
        ISchema = It.Current.Select("Missing/Background")
        If ISchema.MoveNext Then Me.BackManquant.SetXMLAll(ISchema)
        'Recupere la fleche 
        ISchema = It.Current.Select("Missing/Fleche")
        If ISchema.MoveNext Then Me.FlecheManquant.SetXMLAll(ISchema)

        ' Récupération des intervalles dans une table de legendes
        ISchema = It.Current.Select("Legendes")
        If ISchema.MoveNext Then mLegends.SetXML(ISchema)


    End Sub
    ''' <summary>
    ''' Writes the elements SetXML reads, under Intervalles at depth Niveau, children one level
    ''' deeper and Missing children two levels deeper; IsHeader adds an XML declaration for a
    ''' standalone document.
    ''' </summary>
    Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String

        Dim xml As New System.Text.StringBuilder
        Dim s As String = ""
        For K As Integer = 1 To Niveau
            s &= vbTab
        Next
        Dim S1 As String = s & vbTab

        If IsHeader Then
            xml.Append("<?xml version='1.0' encoding='UTF-8'?>")
            xml.Append(ControlChars.CrLf)
            xml.Append(ControlChars.CrLf)

        End If

        MyXML.SetBaliseOuvre(xml, Niveau, "Intervalles")

        MyXML.SetBalise(xml, Niveau + 1, "SchemaCouleur", Me.mSchemaCouleur.ToString)
        MyXML.SetBalise(xml, Niveau + 1, "IsInverse", Me.IsInverse.ToString)
        MyXML.SetBalise(xml, Niveau + 1, "IsSymbole", Me.IsSymbole.ToString)
        ' The bound set name is escaped so characters such as < or & in it survive as element
        ' text.
        MyXML.SetBalise(xml, Niveau + 1, "Bornes", System.Security.SecurityElement.Escape(Me.mBornes.ToString))

        MyXML.SetBaliseOuvre(xml, Niveau + 1, "Missing")
        MyXML.SetBalise(xml, Niveau + 2, "Texte", Me.TEXTManquant)
        xml.Append(Me.BackManquant.GetXML(False, Niveau + 2))
        xml.Append(Me.FlecheManquant.GetXML(False, Niveau + 2))
        MyXML.SetBaliseFerme(xml, Niveau + 1, "Missing")

        xml.Append(Me.mGraphLegend.GetXML(False, Niveau + 1))

        xml.Append(Me.mLegends.GetXML(False, Niveau + 1))

        MyXML.SetBaliseFerme(xml, Niveau, "Intervalles")
        Return xml.ToString
    End Function

#End Region


    ''' <summary>
    ''' An index outside the list makes the getter return Nothing instead of throwing.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyInterval
        Get
            Try
                Return CType(List.Item(Index), MyInterval)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As MyInterval)
            List.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' NewLegend False adds only the interval; Clone uses it because the legend list is already
    ''' cloned, and adding legends would double it.
    ''' </summary>
    Public Overloads Sub Add(ByVal Lig As MyInterval, ByVal NewLegend As Boolean)
        If NewLegend Then
            Dim L As New Legendes.MyLegend
            L.Stat = Lig.Stat
            L.Categorie = Lig.Categorie
            L.TexteOrigine = Lig.Categorie
            L.IsSymbole = Me.IsSymbole
            mLegends.Add(L)
        End If
        List.Add(Lig)
    End Sub
    Public Overloads Sub Add(ByVal Lig As MyInterval)
        Me.Add(Lig, True)
    End Sub

    ''' <summary>
    ''' Compares exact strings; returns False when no class matches, including on an empty list.
    ''' </summary>
    Public Function CategorieExiste(ByVal C As String) As Boolean

        For K As Integer = 0 To Me.Count - 1
            If Me.Item(K).Categorie = C Then Return True
        Next

    End Function

    ''' <summary>
    ''' Unlike Add, skips a category already present so each appears once, and gives the legend
    ''' category macro text; a blank or "," category is flagged as the missing-value legend.
    ''' </summary>
    Public Overloads Sub AddCategorie(ByVal Lig As MyInterval)
        ' A category that is Nothing fails this test and is not added.
        If Not Lig.Categorie Is Nothing Then
            If Not Me.CategorieExiste(Lig.Categorie) Then
                Dim L As New Legendes.MyLegend
                L.Stat = Lig.Stat
                L.Categorie = Lig.Categorie
                L.TexteOrigine = Lig.Categorie
                L.IsSymbole = Me.IsSymbole

                L.FirstMacroTexte = ""
                L.LastMacroTexte = ""
                L.MacroTexte = "&categorie &n"

                If Lig.Categorie = "" Or Lig.Categorie = "," Then L.IsManquant = True
                mLegends.Add(L)
                List.Add(Lig)
            End If
        End If
    End Sub

    ''' <summary>
    ''' An out-of-range index is ignored; otherwise the interval and the legend at that index go
    ''' together so the two lists stay aligned.
    ''' </summary>
    Public Overloads Sub Remove(ByVal Index As Integer)
        If Index > Me.Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
            mLegends.RemoveAt(Index)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Matches by reference, so an equal but distinct MyInterval gives -1.
    ''' </summary>
    Public Function IndexOf(ByVal P As MyInterval) As Integer
        For K As Integer = 0 To List.Count - 1
            If DirectCast(List.Item(K), MyInterval) Is P Then Return K
        Next
        Return -1
    End Function


    ''' <summary>
    ''' Rebuilds with new values but the current bound set; Nothing or an empty array leaves the
    ''' classes as they are.
    ''' </summary>
    Public Sub ChangeTableau(ByVal T() As Double)
        If T Is Nothing Then Exit Sub
        If T.Length > 0 Then SetIntervalle(T, mBornes)
    End Sub
    ''' <summary>
    ''' Stores T and the name only when the name is registered, so an unknown name leaves data, name
    ''' and classes untouched.
    ''' </summary>
    Public Sub SetIntervalle(ByVal T() As Double, ByVal NomBornes As String)
        If T Is Nothing Then Exit Sub
        If T.Length = 0 Then Exit Sub

        If MyBornes.Instance.ContainsKey(NomBornes) Then
            Me.Tableau = T
            Me.mBornes = NomBornes
            SetIntervalle()
        End If

    End Sub
    ''' <summary>
    ''' Turns the bound set into classes. V gets values and B the set's own positions: for a
    ''' value-type set V is the fixed bounds and B is derived from Tableau; for a percentage set B
    ''' holds the percentages and V the values they give in Tableau.
    ''' </summary>
    Private Sub SetIntervalle()
        If Not MyBornes.Instance.ContainsKey(Me.mBornes) Then Exit Sub

        ' Récupération des distributions
        Dim BTest As MyBorne = DirectCast(MyBornes.Instance.Item(Me.mBornes), MyBorne)

        Dim B(), V() As Double
        If BTest.TypeIntervalle = MyBorne.TypeIntervalleEnum.Valeur Then
            V = BTest.GetBornes()
            B = BTest.GetBornesVAL(Me.Tableau)
        ElseIf BTest.TypeIntervalle = MyBorne.TypeIntervalleEnum.PCT Then
            B = BTest.GetBornes()
            V = BTest.GetBornesVAL(Me.Tableau)
        End If
        If B.Length = 0 Then Exit Sub

        MyBase.List.Clear()
        mLegends.Clear()

        ' N bounds give N-1 classes; e.g. bounds 0, 10, 20, 50 give [0,10), [10,20), [20,50). Each
        ' class keeps its value bounds as VraiMin/VraiMax, the matching B entries as Q1/Q2, and
        ' the Tableau values inside it.
        For K As Integer = 1 To B.Length - 1
            Dim Inter As New MyInterval
            Inter.Stat.VraiMin = V(K - 1)
            Inter.Stat.VraiMax = V(K)
            Inter.Stat.Q1 = B(K - 1)
            Inter.Stat.Q2 = B(K)

            'Ajout des valeurs dans la série statistique
            Dim TV() As Double = Me.GetTableauElementDansIntervalle(V(K - 1), V(K))
            ' A class that holds no values gets Nothing back, and its Stat receives no values.
            If Not IsNothing(TV) Then Inter.Stat.AddValue(TV)

            Me.Add(Inter, True)
        Next

        ' Overall statistics use all of Tableau, including values outside every class.
        Me.Stat.TVal = Tableau
        Me.Stat.Calcule()

        'Raffectation des couleurs
        Me.OuvreSchemaCouleur()

        ' Colours and the chart come last because both read the legend list rebuilt above.
        Me.mGraphLegend.SetGraph(Me)

    End Sub

    ''' <summary>
    ''' Does nothing in symbol mode. With 7 colours and 5 classes, normal order gives classes 0-4
    ''' colours 0-4 and the missing background colour 5; inverse order sends colour K to class 6-K,
    ''' so classes 4..0 get colours 2..6 and the missing background colour 1.
    ''' </summary>
    Public Sub OuvreSchemaCouleur()

        Dim MyS As MySchemaCouleur = DirectCast(MySchemaCouleurs.Instance.Item(mSchemaCouleur), MySchemaCouleur)
        If Not MyS Is Nothing And Not IsSymbole Then
            For K As Integer = 0 To MyS.Count - 1
                If IsInverse Then
                    If MyS.Count - 1 - K < Me.Count Then
                        mLegends.Item(MyS.Count - 1 - K).mLeg.Back = DirectCast(MyS(K).Clone(), MyBackground)
                        mLegends.Item(MyS.Count - 1 - K).IsSymbole = False
                    End If
                Else
                    If mLegends.Count > K Then
                        mLegends.Item(K).mLeg.Back = DirectCast(MyS(K).Clone(), MyBackground)
                        mLegends.Item(K).IsSymbole = False
                    End If
                End If
            Next
            If MyS.Count > Me.Count Then
                'couleur manquant
                If IsInverse Then
                    BackManquant = DirectCast(MyS(MyS.Count - Me.Count - 1).Clone, MyBackground)
                Else
                    BackManquant = DirectCast(MyS(Me.Count).Clone, MyBackground)
                End If
            Else
                ' With no more colours than classes, classes past the scheme's length get a clone
                ' of mBackDefaut in either order; e.g. 3 colours and 5 classes leave classes 3 and
                ' 4 on the default, and the missing background keeps its value.
                For K As Integer = MyS.Count To Me.Count - 1

                    If IsInverse Then
                        mLegends.Item(K).mLeg.Back = DirectCast(mBackDefaut.Clone, MyBackground)
                    Else
                        mLegends.Item(K).mLeg.Back = DirectCast(mBackDefaut.Clone, MyBackground)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies a scheme only when its name is registered; a different name empties the chart
    ''' legend's mFile first, and the default background is cloned so later changes to the caller's
    ''' object do not reach it.
    ''' </summary>
    Public Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Inverse As Boolean, ByVal BackDefaut As MyBackground)
        If MySchemaCouleurs.Instance.ContainsKey(NomSchema) Then

            If mSchemaCouleur <> NomSchema Then mGraphLegend.mFile = ""

            mSchemaCouleur = NomSchema
            mBackDefaut = DirectCast(BackDefaut.Clone, MyBackground)
            IsInverse = Inverse
            OuvreSchemaCouleur()
        End If
    End Sub

    ''' <summary>
    ''' Counts values with IDeb &lt;= v &lt; IFin; with classes [0,10) and [10,20), the value 10
    ''' counts only in the second.
    ''' </summary>
    Public Function GetNbElementDansIntervalle(ByVal IDeb As Double, ByVal IFin As Double) As Integer
        Dim Nb As Integer = 0
        For K As Integer = 0 To Me.Tableau.Length - 1
            If Me.Tableau(K) >= IDeb And Me.Tableau(K) < IFin Then Nb += 1
        Next
        Return Nb
    End Function
    ''' <summary>
    ''' Counts first to size the array exactly, then copies the matching values in Tableau order;
    ''' returns Nothing when none match.
    ''' </summary>
    Public Function GetTableauElementDansIntervalle(ByVal IDeb As Double, ByVal IFin As Double) As Double()
        Dim P As Integer = 0
        Dim Nb As Integer = Me.GetNbElementDansIntervalle(IDeb, IFin)
        If Nb > 0 Then
            Dim T(Nb - 1) As Double
            For K As Integer = 0 To Me.Tableau.Length - 1
                If Me.Tableau(K) >= IDeb And Me.Tableau(K) < IFin Then
                    T(P) = Me.Tableau(K)
                    P += 1
                End If
            Next
            Return T
        End If
    End Function

    ''' <summary>
    ''' Edits missing-value settings in a dialog built on this collection; they are taken over only
    ''' on OK, and the dialog is disposed either way.
    ''' </summary>
    Public Sub SetDonneesManquantes()
        Dim F As New DonneesManquantes(Me)
        If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Me.SymboleSchemaManquant.GetProprietesFromPuce(F.mInter.SymboleSchemaManquant)
            Me.BackManquant.GetProprietesFromBackground(F.mInter.BackManquant)
            Me.TEXTManquant = F.mInter.TEXTManquant
            Me.FlecheManquant = F.mInter.FlecheManquant

        End If
        F.Dispose()
    End Sub

#Region "Graph"
    ''' <summary>
    ''' Draws only while the chart legend is shown; the hit test and bounds below pass straight to
    ''' it.
    ''' </summary>
    Public Sub DrawGraph(ByVal g As Graphics)
        If Me.mGraphLegend.IsAffiche Then Me.mGraphLegend.Draw(g)
    End Sub
    Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return Me.mGraphLegend.IsOnGraph(x, y)
    End Function
    Public Function GetGraphBounds() As Rectangle
        Return Me.mGraphLegend.GetBounds
    End Function
#End Region

    ''' <summary>
    ''' Copies another collection's presentation onto this one while keeping this one's data.
    ''' </summary>
    Public Sub SetStyle(ByVal Cl As MyIntervals)
        mLegends.SetStyle(Cl.mLegends)
        mBornes = Cl.mBornes
        mSchemaCouleur = Cl.mSchemaCouleur
        IsInverse = Cl.IsInverse
        ' Rebuilds classes from this collection's own Tableau using the copied bounds. At this
        ' point the colour scheme is already the copied one.
        SetIntervalle(Me.Tableau, mBornes)


        ' Replaced after the rebuild, so the chart SetIntervalle built is swapped for a clone of
        ' Cl's.
        mGraphLegend = DirectCast(Cl.mGraphLegend.Clone, MyGraphLegend)
        BackManquant = DirectCast(Cl.BackManquant.clone, MyBackground)
        FlecheManquant = DirectCast(Cl.FlecheManquant.clone, MyFleche)
        SymboleSchemaManquant = DirectCast(Cl.SymboleSchemaManquant.clone, Utilities.Dessin.MyPuce)
        ' Copied only after the rebuild, so that colour pass followed this collection's previous
        ' symbol setting.
        IsSymbole = Cl.IsSymbole
        TEXTManquant = Cl.TEXTManquant

    End Sub


    ''' <summary>
    ''' Legends are cloned as a whole first and intervals added with NewLegend False, so the copy
    ''' keeps one legend per interval; Tableau and the owned objects are cloned rather than
    ''' assigned.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim P As New MyIntervals
        P.mLegends = DirectCast(mLegends.Clone, MyLegends)
        P.mBornes = mBornes
        If Not Tableau Is Nothing Then
            P.Tableau = DirectCast(Tableau.Clone, Double())
        End If

        For Each D As MyInterval In List
            P.Add(DirectCast(D.Clone, MyInterval), False)
        Next

        P.Stat = DirectCast(Me.Stat.Clone, MyStat)

        P.mGraphLegend = DirectCast(mGraphLegend.Clone, MyGraphLegend)
        P.SymboleSchemaManquant = DirectCast(Me.SymboleSchemaManquant.clone, Utilities.Dessin.MyPuce)
        P.IsSymbole = Me.IsSymbole
        P.BackManquant = DirectCast(Me.BackManquant.clone, MyBackground)
        P.FlecheManquant = DirectCast(Me.FlecheManquant.clone, MyFleche)
        P.TEXTManquant = Me.TEXTManquant
        P.mBackDefaut = DirectCast(Me.mBackDefaut.Clone, MyBackground)
        P.mSchemaCouleur = Me.mSchemaCouleur
        P.IsInverse = Me.IsInverse

        Return P
    End Function

    ''' <summary>
    ''' Disposes each interval and the chart legend, then empties the interval list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each D As MyInterval In List
            D.Dispose()
            D = Nothing
        Next
        mGraphLegend.Dispose()
        Me.List.Clear()
    End Sub

End Class
''' <summary>
''' One class: its category text for discrete classes, or its statistics for numeric ones, where
''' Stat also carries the value and B-side bounds set by the rebuild.
''' </summary>
Public Class MyInterval
    Implements ICloneable
    Implements IDisposable
    Public Stat As New MyStat

    Public Sub AddValue(ByVal V() As Double)
        Stat.AddValue(V)
    End Sub


    ''' <summary>
    ''' Copies the category and clones Stat so the copy's values are held apart from the original's.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim N As New MyInterval
        N.Categorie = Categorie
        N.Stat = DirectCast(Me.Stat.Clone, MyStat)
        Return N

    End Function


    ''' <summary>
    ''' Releases the statistics and drops the reference to them.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Stat.Dispose()
        Stat = Nothing
    End Sub

    Public Categorie As String
End Class
End Namespace
