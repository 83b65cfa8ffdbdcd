Option Explicit On
Imports System.Drawing
Imports SELRAZO.Graph.GraphEch
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Base.Variables
Imports SELRAZO.Carte.Formes.Proprietes
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Data
Imports SELRAZO.Carte.Serialisation
Imports System.Runtime.Serialization
Imports System.Text
Imports SELRAZO.Config
Imports SELRAZO.Langues
Imports SELRAZO.Geocodage

Namespace Base.Discretisation

#Region "Class MyIntervals"
    ''' <summary>Représente une collection d'intervalles</summary>
    ''' <remarks>Cette classe est couplé au système de légendage MyLegends, mais conserve un traitement statistique propre aux intervalles.</remarks>
    <Serializable()> Public Class MyIntervals
        Inherits CollectionBase
        Implements ICloneable, IDisposable, System.Runtime.Serialization.ISerializable

#Region "Partie Propriétés"

#Region "Propriétés dans Legende"
        ''' <summary>Propriétés Graphique de légende</summary>
        Public mGraphLegend As New MyGraphLegend
        ''' <summary>Propriétés des légendes</summary>
        Public mLegends As New MyLegends
#End Region

#Region "Propriétés propres aux intervalles"
        ''' <summary>Profil de l'intervalle</summary>
        Public Profil As ProfilIntervalle = ProfilIntervalle.Q6
        ''' <summary>Type d'intervalle(Quartile,Valeur)</summary>
        Public mType As TypeIntervalle = TypeIntervalle.PCT
        ''' <summary>Tableau des valeurs</summary>
        Public Tableau() As Double
        ''' <summary>Liste des bornes possibles en PCT</summary>
        Public BornesPCT() As Double
        ''' <summary>Liste des bornes possibles en VAL</summary>
        Public BornesVAL() As Double
#End Region

#Region "Proprietes dans Groupe "
        ''' <summary>Indique si l'on est en symbole</summary>
        Public IsSymbole As Boolean = False
#End Region

#Region "proprietes dans ProprieteCarte"
        ''' <summary>Indique si l'on peut afficher le graphique</summary>
        Public mIsGraphDrawable As Boolean = True
#End Region

#Region "propriétés sur les données manquantes"
        ''' <summary>Texte des données manquantes</summary>
        Public TEXTManquant As String = "Données manquantes"
        ''' <summary>Couleur de fond des données manquantes</summary>
        Public BackManquant As New MyPathBackground(False)
        ''' <summary>Couleur de fond par defaut</summary>
        Public mBackDefaut As New MyPathBackground(False)
        ''' <summary>Symbole du schema des données manquantes</summary>
        Public SymboleSchemaManquant As New MyPuce
#End Region

#Region "Propriétés propres à la collection"
        ''' <summary>Statistique globale sur la collection de sous-groupes</summary>
        ''' <remarks>Facilite le calcul des moyennes,medianes ....</remarks>
        Public Stat As New MyStat
        ''' <summary>Nom du schéma de couleurs</summary>
        Public mSchemaCouleur As String = "Defaut"
        ''' <summary>Indique si le schéma de couleurs est inversé</summary>
        Private IsInverse As Boolean = False
#End Region

#End Region

#Region "Partie Constructeur"
        ''' <summary>Permet d'initialiser un nouvel intervalle</summary>
        Public Sub New()
            MyBase.New()
            mLegends.mType = MyLegends.TypeDeLegende.Classes
        End Sub
        ''' <summary>Permet d'initialiser un nouvel intervalle par rapport aux valeurs d'une variable</summary>
        Public Sub New(ByVal IA As IAttributable, ByVal NomVar As String, ByVal IsMessage As Boolean)
            MyBase.New()
            InitialiseCategorie(IA, NomVar, IsMessage)
        End Sub

        ''' <summary>Permet d'initialiser un nouvel intervalle par rapport aux valeurs d'une variable</summary>
        Friend Sub InitialiseCategorie(ByVal IA As IAttributable, ByVal NomVar As String, ByVal IsMessage As Boolean)
            ' Each of these early exits leaves the collection and mLegends.mType unchanged. This
            ' constructor does not run Sub New(), which sets Classes.
            If IA.TableSELRAZO Is Nothing Then Exit Sub
            If IA.TableSELRAZO.VariablesAttributs.VariableExiste(NomVar) = False Then Exit Sub
            Dim V As MyVariable = IA.TableSELRAZO.VariablesAttributs.Variable(NomVar)
            If V Is Nothing Then Exit Sub
            With New MyDistinctValues(IA.TableSELRAZO, V)
                Dim Arr As ArrayList = .TableauDonnees
                ' The prompt comes before Clear, so Cancel leaves the existing classes untouched.
                ' With IsMessage False there is no prompt at any count.
                If Arr.Count > 30 And IsMessage Then
                    If MsgBox("Attention, le nombre de classes constituées est important (" & Arr.Count.ToString & ")." & vbCrLf & "Souhaitez-vous continuer ?", MsgBoxStyle.OkCancel, "Analyse sur variable discrète") = MsgBoxResult.Cancel Then Exit Sub
                End If
                Dim IndexVD As Integer = -1
                Me.mLegends.mType = MyLegends.TypeDeLegende.Classes
                Me.Clear()
                For i As Integer = 0 To Arr.Count - 1
                    ' An empty string and "," both mean missing data. That value is added after
                    ' the loop so its class is always last. If both occur, only the later one in
                    ' Arr gets a class.
                    If Arr(i) = "" Or Arr(i) = "," Then
                        IndexVD = i
                    Else
                        Dim I1 As New MyInterval
                        I1.Categorie = CStr(Arr(i))
                        Me.AddCategorie(I1)
                    End If
                Next
                If IndexVD > -1 Then
                    Dim I1 As New MyInterval
                    I1.Categorie = CStr(Arr(IndexVD))
                    Me.AddCategorie(I1)
                End If
                Me.mLegends.oIL = IA
                If IA.Variables IsNot Nothing Then Me.mLegends.Var = IA.Variables.Variable(NomVar)
                ' Category mode always switches the graph to radar.
                Me.mGraphLegend.mTypeGraph = MyGraphLegend.TypeGraphEnum.Radar
            End With
        End Sub

#End Region

#Region "Partie Fichier"
        ''' <summary>Permet d'ouvrir un fichier de collection d'intervalles au format XML</summary>
        ''' <param name="Path">Chemin du fichier à ouvrir</param>
        Public Sub OpenXML(ByVal Path As String)
            Dim XR As New Xml.XPath.XPathDocument(Path)
            Dim Nav As Xml.XPath.XPathNavigator = XR.CreateNavigator
            Dim It As Xml.XPath.XPathNodeIterator = Nav.Select("/Intervalles")
            ' Only the first /Intervalles node is read. isTableau is False, so the classes are not
            ' rebuilt from the loaded bounds.
            If It.MoveNext Then SetXML(It, False)
        End Sub
        ''' <summary>Permet de sauvegarder la collection d'intervalles au format XML</summary>
        ''' <param name="Path">Chemin de sauvegarde du fichier</param>
        Public Sub SaveXML(ByVal Path As String)
            ' FileMode.Create truncates an existing file. StreamWriter writes UTF-8 by default,
            ' which matches the declaration in GetXML.
            Dim FS As New IO.FileStream(Path, IO.FileMode.Create)
            Dim SW As New IO.StreamWriter(FS)
            SW.Write(GetXML(True, 0))
            ' Closing the writer flushes its buffered text. It must come before FS.Close or the
            ' text could be lost.
            SW.Close()
            FS.Close()
        End Sub
        ''' <summary>Permet de charger une collection d'intervalles à partir d'un noeud xml</summary>
        ''' <param name="It">Noeud Xml</param>
        ''' <remarks>Le paramètre isTableau est à "True" si le tableau des valeurs a été initialisé et que l'on relance la requête pour créer le tableau d'intervalles</remarks>
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator, ByVal isTableau As Boolean)
            Dim It2 As Xml.XPath.XPathNodeIterator = It.Current.Select("Profil")
            ' Enum.Parse expects the names that GetXML writes with ToString. An unknown name
            ' throws ArgumentException.
            If It2.MoveNext Then Profil = CType([Enum].Parse(GetType(ProfilIntervalle), It2.Current.Value), ProfilIntervalle)
            It2 = It.Current.Select("Type")
            If It2.MoveNext Then mType = CType([Enum].Parse(GetType(TypeIntervalle), It2.Current.Value), TypeIntervalle)
            It2 = It.Current.Select("SchemaCouleur")
            If It2.MoveNext Then mSchemaCouleur = It2.Current.Value
            It2 = It.Current.Select("IsInverse")
            If It2.MoveNext Then IsInverse = Boolean.Parse(It2.Current.Value)
            It2 = It.Current.Select("IsSymbole")
            If It2.MoveNext Then IsSymbole = Boolean.Parse(It2.Current.Value)
            It2 = It.Current.Select("GraphLegende")
            If It2.MoveNext Then mGraphLegend.SetXML(It2)
            'récupération du tableau des bornes
            Dim ABorPCT As New ArrayList
            Dim ABorVAL As New ArrayList
            ' Each Borne element must hold both BornePCT and BorneVAL, so the two lists stay the
            ' same length and pair index by index. Parsing uses the current culture, as ToString
            ' does in GetXML, so a file reads back correctly only under the same decimal
            ' separator.
            It2 = It.Current.Select("Borne")
            While It2.MoveNext
                Dim It3 As Xml.XPath.XPathNodeIterator = It2.Current.Select("BornePCT")
                It3.MoveNext()
                ABorPCT.Add(Double.Parse(It3.Current.Value))
                It3 = It2.Current.Select("BorneVAL")
                It3.MoveNext()
                ABorVAL.Add(Double.Parse(It3.Current.Value))
            End While
            ' When the file has no Borne element, both bound arrays keep their previous contents.
            If ABorPCT.Count > 0 Then
                ReDim BornesPCT(ABorPCT.Count - 1)
                ReDim BornesVAL(ABorVAL.Count - 1)
                For i As Integer = 0 To ABorPCT.Count - 1
                    BornesPCT(i) = CType(ABorPCT(i), Double)
                Next
                For i As Integer = 0 To ABorVAL.Count - 1
                    BornesVAL(i) = CType(ABorVAL(i), Double)
                Next
            End If
            'construction de tableau
            If isTableau Then SetIntervalle()
            ' Missing data and legends are read after the optional rebuild, because SetIntervalle
            ' clears mLegends. Reading legends first would let the rebuild discard them.
            It2 = It.Current.Select("Missing/Texte")
            If It2.MoveNext Then TEXTManquant = It2.Current.Value
            It2 = It.Current.Select("Missing/Background")
            If It2.MoveNext Then BackManquant.SetXML(It2)
            It2 = It.Current.Select("Legendes")
            If It2.MoveNext Then mLegends.SetXML(It2)
        End Sub

        ''' <summary>Permet de récupérer une collection d'intervalles au format XML</summary>
        ''' <param name="IsHeader">Indique s'il s'agit du XML principal ou s'il est appelé par un autre objet (Cela corrige un bug de syntaxe XML)</param>
        ''' <param name="Niveau">Indique le niveau de la balise au niveau de la collection XML</param>
        ''' <returns>Collection XML</returns>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal Niveau As Integer) As String
            Dim SB As New StringBuilder
            Dim T As String = ""
            For i As Integer = 1 To Niveau
                T &= vbTab
            Next
            Dim T2 = T & vbTab
            ' Only a standalone file gets the XML declaration. Nested callers pass False so that
            ' the declaration appears once.
            If IsHeader Then
                SB.Append("<?xml version='1.0' encoding='UTF-8'?>")
                SB.Append(vbCrLf)
                SB.Append(vbCrLf)
            End If
            MyXML.SetBaliseOuvre(SB, Niveau, "Intervalles")
            MyXML.SetBalise(SB, Niveau + 1, "Profil", Profil.ToString)
            MyXML.SetBalise(SB, Niveau + 1, "Type", mType.ToString)
            MyXML.SetBalise(SB, Niveau + 1, "SchemaCouleur", mSchemaCouleur.ToString)
            MyXML.SetBalise(SB, Niveau + 1, "IsInverse", IsInverse.ToString)
            MyXML.SetBalise(SB, Niveau + 1, "IsSymbole", IsSymbole.ToString)
            MyXML.SetBaliseOuvre(SB, Niveau + 1, "Missing")
            MyXML.SetBalise(SB, Niveau + 2, "Texte", TEXTManquant)
            SB.Append(BackManquant.GetXML(False, Niveau + 2))
            MyXML.SetBaliseFerme(SB, Niveau + 1, "Missing")
            SB.Append(mGraphLegend.GetXML(False, Niveau + 1))
            ' BornesVAL is indexed with BornesPCT's length, so it must be at least as long.
            If BornesPCT IsNot Nothing Then
                For i As Integer = 0 To BornesPCT.Length - 1
                    MyXML.SetBaliseOuvre(SB, Niveau + 1, "Borne")
                    MyXML.SetBalise(SB, Niveau + 2, "BornePCT", BornesPCT(i).ToString)
                    MyXML.SetBalise(SB, Niveau + 2, "BorneVAL", BornesVAL(i).ToString)
                    MyXML.SetBaliseFerme(SB, Niveau + 1, "Borne")
                Next
            End If
            SB.Append(mLegends.GetXML(False, Niveau + 1))
            MyXML.SetBaliseFerme(SB, Niveau, "Intervalles")
            Return SB.ToString
        End Function

#End Region

#Region "Partie Browsable Collection"
        ''' <summary>Permet d'acceder a un intervalle de la collection.</summary>
        Default Public Property Item(ByVal Index As Integer) As MyInterval
            Get
                ' An out-of-range index returns Nothing instead of throwing.
                Try
                    Return CType(List(Index), MyInterval)
                Catch ex As Exception
                End Try
            End Get
            Set(ByVal Value As MyInterval)
                ' Replaces only the interval. The paired legend is not touched.
                List(Index) = Value
            End Set
        End Property

        ''' <summary>Permet d'ajouter un intervalle dans la collection</summary>
        ''' <param name="Lig">Elément de la collection</param>
        ''' <param name="NewLegend">Indique si la nouvelle legende doit être créée</param>
        Public Overloads Sub Add(ByVal Lig As MyInterval, ByVal NewLegend As Boolean)
            ' Interval i pairs with mLegends(i). Remove and OuvreSchemaCouleur rely on that
            ' pairing. Pass False only when the matching legend already exists, as Clone does
            ' after copying mLegends.
            If NewLegend Then
                Dim Leg As New MyLegend
                Leg.Stat = Lig.Stat
                Leg.Categorie = Lig.Categorie
                Leg.TexteOrigine = Lig.Categorie
                Leg.IsSymbole = Me.IsSymbole
                Me.mLegends.Add(Leg)
            End If
            List.Add(Lig)
        End Sub
        ''' <summary>Permet d'ajouter un intervalle dans la collection</summary>
        ''' <param name="Lig">Elément de la collection</param>
        Public Overloads Sub Add(ByVal Lig As MyInterval)
            Add(Lig, True)
        End Sub
        ''' <summary>Permet de vérifier si une categorie de valeur existe</summary>
        ''' <param name="C">Catégorie à tester</param>
        ''' <returns>Retourne un booléen qui vérifie si C est une categorie de la collection</returns>
        Public Function CategorieExiste(ByVal C As String) As Boolean
            ' Returns False for an empty collection or when no category matches.
            For i As Integer = 0 To Count - 1
                If Item(i).Categorie = C Then Return True
            Next
        End Function
        ''' <summary>Permet d'ajouter une categorie dans la collection</summary>
        ''' <param name="Lig">Classe de valeur à ajouter à la collection</param>
        ''' <remarks>Ajoute une categorie uniquement si cette derniere est diffente des autres</remarks>
        Public Sub AddCategorie(ByVal Lig As MyInterval)
            ' Nothing is ignored, but "" is accepted and marked as missing data below. Duplicates
            ' add neither an interval nor a legend.
            If Lig.Categorie Is Nothing Then Exit Sub
            If CategorieExiste(Lig.Categorie) = False Then
                Dim Leg As New MyLegend
                Leg.Stat = Lig.Stat
                Leg.Categorie = Lig.Categorie
                Leg.TexteOrigine = Lig.Categorie
                Leg.IsSymbole = Me.IsSymbole
                If Lig.Categorie = "" Or Lig.Categorie = "," Then Leg.IsManquant = True
                Me.mLegends.Add(Leg)
                List.Add(Lig)
            End If
        End Sub
        ''' <summary>Permet de retirer un intervalle dans la collection</summary>
        ''' <param name="Index">Index de l'elément à retirer de la collection</param>
        Public Sub Remove(ByVal Index As Integer)
            ' An out-of-range index is silently ignored. The interval and its legend are removed
            ' together to keep the index pairing.
            If Index > Count - 1 Or Index < 0 Then Exit Sub
            Try
                List.RemoveAt(Index)
                mLegends.RemoveAt(Index)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>Permet de retourner l'index d'un intervalle de la collection</summary>
        ''' <param name="P">Intervalle dont l'on cherche l'index</param>
        Public Function IndexOf(ByVal P As MyInterval) As Integer
            ' Compares references, not values.
            For i As Integer = 0 To List.Count - 1
                If CType(List.Item(i), MyInterval) Is P Then
                    Return i
                End If
            Next
            Return -1
        End Function
#End Region

#Region "Partie Setting des valeurs"
        ''' <summary>Permet de déclarer une liste de bornes</summary>
        ''' <param name="T">Tableau de valeurs à discretiser</param>
        ''' <param name="ListeBornes">Liste de bornes en string, séparée par ';' </param>
        ''' <param name="Typ">Type des bornes(Quantile,valeur)</param>
        Public Overloads Sub SetIntervalle(ByVal T() As Double, ByVal ListeBornes As String, ByVal Typ As TypeIntervalle)
            ' Example: "10;20" gives T2 = {"10","20"} and B = {0,10,20,Max(T)+1}. Both ends are
            ' replaced later by GetBornesVAL or GetBornesPCT. Double.Parse uses the current
            ' culture, and an empty item, such as one left by a trailing ';', throws
            ' FormatException.
            Dim T2() As String = ListeBornes.Split(CType(";", Char))
            Dim B(T2.Length + 1) As Double
            B(0) = 0.0
            For i As Integer = 0 To T2.Length - 1
                B(i + 1) = Double.Parse(T2(i))
            Next
            B(B.Length - 1) = Stats.Max(T) + 1
            SetIntervalle(T, B, Typ)
        End Sub

        ''' <summary>Permet de déclarer une liste de bornes</summary>
        ''' <param name="T">Tableau de valeurs à discretiser</param>
        ''' <param name="B">Tableau de bornes : vous devez inclure les extremum ; par exemple : pour des quantiles, le  tableau sera de la forme
        ''' [0,q1,q2,q3,1.01].De même pour des valeurs,vous devez inclure le min et le max du tableau : [VMin,V1,V2,V3,Vmax]</param>
        ''' <param name="Typ">Type des bornes(Quantile,valeur)</param>
        Public Overloads Sub SetIntervalle(ByVal T() As Double, ByVal B() As Double, ByVal Typ As TypeIntervalle)
            If T Is Nothing Then Exit Sub
            If T.Length = 0 Then Exit Sub
            Me.Tableau = T
            ' With Personalisé, a later ChangeTableau keeps these bounds instead of recomputing
            ' profile quantiles.
            Me.Profil = ProfilIntervalle.Personalisé
            If Typ = TypeIntervalle.PCT Then
                ' B is stored without copying, and GetBornesVAL rewrites its first and last
                ' entries in place.
                Me.BornesPCT = B
                GetBornesVAL()
            Else
                Me.BornesVAL = B
                GetBornesPCT()
            End If
            If Me.BornesPCT.Length > 0 Then SetIntervalle()
        End Sub
        ''' <summary>Permet de déclarer une liste de bornes</summary>
        ''' <param name="T">Tableau de valeurs à discretiser</param>
        ''' <param name="B">Tableau de bornes : vous devez inclure les extremum ; par exemple : pour des quantiles, le  tableau sera de la forme
        ''' [0,q1,q2,q3,1.01].De même pour des valeurs,vous devez inclure le min et le max du tableau : [VMin,V1,V2,V3,Vmax]</param>
        ''' <param name="BornesVal">Tableau de bornes correspondant aux bornes quantiles : vous devez inclure les extremum ; par exemple : pour des quantiles, le  tableau sera de la forme
        ''' [0,q1,q2,q3,1.01].De même pour des valeurs,vous devez inclure le min et le max du tableau : [VMin,V1,V2,V3,Vmax]</param>
        ''' <param name="Typ">Type des bornes(Quantile,valeur)</param>
        Public Overloads Sub SetIntervalle(ByVal T() As Double, ByVal B() As Double, ByVal BornesVal() As Double, ByVal Typ As TypeIntervalle)
            If T Is Nothing Then Exit Sub
            If T.Length = 0 Then Exit Sub
            Me.Tableau = T
            Me.Profil = ProfilIntervalle.Personalisé
            If Typ = TypeIntervalle.PCT Then
                Me.BornesPCT = B
                ' In PCT mode both arrays are taken exactly as given, with no recomputation. They
                ' must have the same length and must match Tableau.
                Me.BornesVAL = BornesVal
            Else
                Me.BornesVAL = B
                GetBornesPCT()
            End If
            If Me.BornesPCT.Length > 0 Then SetIntervalle()
        End Sub

        ''' <summary>Sette le tableau de valeurs à discretiser</summary>
        ''' <param name="T">Tableau à discretiser</param>
        Public Sub ChangeTableau(ByVal T() As Double)
            If T Is Nothing Then Exit Sub
            If T.Length = 0 Then Exit Sub
            SetIntervalle(T, Profil)
        End Sub

        ''' <summary>Permet de discretiser un tableau selon un profil</summary>
        '''<param name="T">Tableau de valeurs</param>
        ''' <param name="P">Profil de discretisation</param>
        Public Overloads Sub SetIntervalle(ByVal T() As Double, ByVal P As ProfilIntervalle)
            If T Is Nothing Then Exit Sub
            If T.Length = 0 Then Exit Sub
            Me.Tableau = T
            Me.Profil = P
            ' CalculeBornes acts only on the Q profiles. With Personalisé, BornesPCT must already
            ' be set before the next line reads its Length.
            CalculeBornes()
            If Me.BornesPCT.Length > 0 Then SetIntervalle()
        End Sub
        ''' <summary>Permet de discrétiser un tableau de valeurs </summary>
        Private Overloads Sub SetIntervalle()
            ' Builds one class per pair of adjacent bounds, so N bounds give N-1 classes, each
            ' spanning [BornesVAL(i-1), BornesVAL(i)). Example: Tableau {1,2,3,4} and BornesVAL
            ' {1,2.5,5} give {1,2} and {3,4}. Legends are cleared together with the list so that
            ' interval i stays paired with mLegends(i).
            If BornesPCT Is Nothing Then Exit Sub
            List.Clear()
            Me.mLegends.Clear()
            For i As Integer = 1 To BornesPCT.Length - 1
                Dim I1 As New MyInterval()
                I1.Stat.VraiMin = BornesVAL(i - 1)
                I1.Stat.VraiMax = BornesVAL(i)
                I1.Stat.Q1 = BornesPCT(i - 1)
                I1.Stat.Q2 = BornesPCT(i)
                Dim Arr() As Double = GetTableauElementDansIntervalle(BornesVAL(i - 1), BornesVAL(i))
                If Not IsNothing(Arr) Then I1.Stat.AddValue(Arr)
                Me.Add(I1, True)
            Next
            Me.Stat.TVal = Me.Tableau
            Me.Stat.Calcule()
            ' Colours are applied only after the legends are rebuilt, because the rebuilt legends
            ' replace any earlier backgrounds. The graph is set last, from the finished
            ' collection.
            OuvreSchemaCouleur()
            mGraphLegend.SetGraph(Me)
        End Sub


        ''' <summary>Permet de setter la couleur de fond des intervalles par rapport à une couleur "normale" et/ou une couleur de fin</summary>
        Public Overloads Sub OuvreSchemaCouleur()

            ' If the scheme cannot be opened, or in symbol mode, all backgrounds stay as they are.
            ' Each assignment takes a Clone rather than the scheme's own object.
            Dim C As MySchemaCouleurs = MySchemaCouleurs.Open(Me.mSchemaCouleur)
            If C Is Nothing Then Exit Sub
            If IsSymbole Then Exit Sub
            For i As Integer = 0 To C.Count - 1
                ' In inverse mode scheme colour i goes to legend C.Count-1-i, and only targets
                ' below Count are used. Example: 5 colours and 3 classes give legend 0 colour 4,
                ' legend 1 colour 3 and legend 2 colour 2.
                If Me.IsInverse Then
                    If C.Count - 1 - i < Me.Count Then
                        mLegends(C.Count - 1 - i).mLeg.mBack = CType(C.Item(i).mBack.Clone, MyPathBackground)
                        mLegends(C.Count - 1 - i).IsSymbole = False
                    End If
                Else
                    If mLegends.Count > i Then
                        mLegends(i).mLeg.mBack = CType(C.Item(i).mBack.Clone, MyPathBackground)
                        mLegends(i).IsSymbole = False
                    End If
                End If
            Next
            ' When the scheme has more colours than classes, the next unused colour becomes the
            ' missing-data background. Example with 5 colours and 3 classes: normal mode takes
            ' colour 3, inverse mode takes colour 5-3-1 = 1. With no spare colour, BackManquant is
            ' left unchanged.
            If C.Count > Count Then
                If Me.IsInverse Then
                    Me.BackManquant = CType(C.Item(C.Count - Me.Count - 1).mBack.Clone, MyPathBackground)
                Else
                    Me.BackManquant = CType(C.Item(Me.Count).mBack.Clone, MyPathBackground)
                End If
            Else
                ' Classes beyond the scheme's length get a clone of mBackDefaut.
                For i As Integer = C.Count To Me.Count - 1
                    If Me.IsInverse Then
                        mLegends(i).mLeg.mBack = CType(Me.mBackDefaut.Clone, MyPathBackground)
                    Else
                        mLegends(i).mLeg.mBack = CType(Me.mBackDefaut.Clone, MyPathBackground)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' An unknown scheme name changes nothing. A different name resets mGraphLegend.mFile to
        ''' empty; the same name keeps it.
        ''' </summary>
        Public Overloads Sub OuvreSchemaCouleur(ByVal NomSchema As String, ByVal Inverse As Boolean, ByVal BackDefaut As MyPathBackground)
            If MySchemaCouleurs.NomExist(NomSchema) = False Then Exit Sub
            If mSchemaCouleur <> NomSchema Then Me.mGraphLegend.mFile = ""
            mSchemaCouleur = NomSchema
            mBackDefaut = CType(BackDefaut.Clone, MyPathBackground)
            IsInverse = Inverse
            OuvreSchemaCouleur()
        End Sub
#End Region

#Region "Partie méthodes de Calcul pour les classes discretisées"
        ''' <summary>Permet de récupérer le nombre d'elements du tableau dans un intervalle donné</summary>
        ''' <param name="IDeb">Borne minimale de l'intervalle</param>
        ''' <param name="IFin">Borne maximale de l'intervalle</param>
        ''' <returns>Le nombre d'éléments du tableau dans l'intervalle</returns>
        Public Function GetNbElementDansIntervalle(ByVal IDeb As Double, ByVal IFin As Double) As Integer
            ' Counts on the half-open range [IDeb, IFin). Tableau must not be Nothing.
            Dim Cpt As Integer = 0
            For i As Integer = 0 To Tableau.Length - 1
                If Tableau(i) >= IDeb And Tableau(i) < IFin Then Cpt += 1
            Next
            Return Cpt
        End Function
        ''' <summary>Permet de récupérer le tableau de valeur dont les valeurs sont dans un intervalle donné</summary>
        ''' <param name="IDeb">Borne minimale de l'intervalle</param>
        ''' <param name="IFin">Borne maximale de l'intervalle</param>
        ''' <returns>Un tableau contenant les valeurs de l'intervalle ou Nothing s'il n'y en a pas</returns>
        Public Function GetTableauElementDansIntervalle(ByVal IDeb As Double, ByVal IFin As Double) As Double()
            ' Counting and filling must use the same test, or T2 would be sized wrong. Returns
            ' Nothing when the range is empty, and the caller checks for that.
            Dim Cpt As Integer = 0
            Dim NbValeur As Integer = GetNbElementDansIntervalle(IDeb, IFin)
            If NbValeur > 0 Then
                Dim T2(NbValeur - 1) As Double
                For i As Integer = 0 To Tableau.Length - 1
                    If Tableau(i) >= IDeb And Tableau(i) < IFin Then
                        T2(Cpt) = Tableau(i)
                        Cpt += 1
                    End If
                Next
                Return T2
            End If
            Return Nothing
        End Function
        ''' <summary>Retourne le nombre de classe par rapport à un profil</summary>
        ''' <param name="P">Le profil dont on cherche le nombre de classe</param>
        ''' <returns>Le nombre de classe</returns>
        Public Function GetNbClasseProfil(ByVal P As ProfilIntervalle) As Short
            ' Personalisé gives 0, the default Short value.
            Select Case P
                Case ProfilIntervalle.Q7 : Return 7
                Case ProfilIntervalle.Q6 : Return 6
                Case ProfilIntervalle.Q5 : Return 5
                Case ProfilIntervalle.Q4 : Return 4
            End Select
        End Function

        ''' <summary>Avant de déclarer les intervalles, il faut calculer les bornes en fonction d'un tableau discretisé</summary>
        Public Sub CalculeBornes()
            ' Personalisé leaves both bound arrays unchanged.
            Select Case Profil
                Case ProfilIntervalle.Q7, ProfilIntervalle.Q6, ProfilIntervalle.Q5, ProfilIntervalle.Q4
                    BornesPCT = Stats.GetProfilIntervalles(Me.Profil)
                    GetBornesVAL()
            End Select
        End Sub

        ''' <summary>Permet de récupérer la borne minimale de l'intervalle dans lequel se trouve une valeur donnée</summary>
        ''' <param name="Value">Valeur dont on cherche l'intervalle</param>
        ''' <returns>Un Double qui correspond à la borne min de l'intervalle</returns>
        Public Function GetMax(ByVal Value As Double) As Double
            For i As Integer = 1 To Tableau.Length - 1
                If Value = Tableau(i) And i > 1 And i < Tableau.Length - 1 Then
                    Return Tableau(i - 1)
                ElseIf i = Tableau.Length - 1 Then
                    Return Tableau(i)
                ElseIf i = 0 Then
                    Return Tableau(i)
                End If
            Next
        End Function

        ''' <summary>Calcule le tableau de bornes en valeur par rapport au tableau de bornes en pourcentage</summary>
        Public Sub GetBornesVAL()
            ' Both ends of BornesPCT are forced to 0 and 1.01, overwriting whatever the caller
            ' passed. Interior value bounds are quantiles of Tableau. The ends are Min and Max+1
            ' so that the maximum falls inside the last half-open class. Example: Tableau
            ' {2,4,6,8} and BornesPCT {0,0.5,1} become BornesVAL {2, Quartile(T,0.5), 9} and
            ' BornesPCT {0,0.5,1.01}.
            If Tableau Is Nothing Then Exit Sub
            ReDim BornesVAL(UBound(BornesPCT))
            BornesPCT(0) = 0
            BornesPCT(UBound(BornesPCT)) = 1.01
            For i As Integer = 1 To BornesPCT.Length - 2
                BornesVAL(i) = Stats.Quartile(Tableau, BornesPCT(i))
            Next
            BornesVAL(0) = Stats.Min(Tableau)
            BornesVAL(UBound(BornesPCT)) = Stats.Max(Tableau) + 1
        End Sub
        ''' <summary>Calcule le tableau de bornes en pourcentage par rapport au tableau de bornes en valeur</summary>
        Public Sub GetBornesPCT()
            ' The scan gives quantile positions only if Tableau is in ascending order. When a
            ' value first reaches the next bound, its index over Length-1 becomes that bound's
            ' percentage. Example: Tableau {1,2,3,4,5} and BornesVAL {1,3,6} set BornesPCT(1) =
            ' 2/4 = 0.5.
            If Tableau Is Nothing Then Exit Sub
            ReDim BornesPCT(UBound(BornesVAL))
            ' These two assignments overwrite the caller's own array, since BornesVAL holds the
            ' array passed in, not a copy.
            BornesVAL(0) = Stats.Min(Tableau)
            BornesVAL(UBound(BornesVAL)) = Stats.Max(Tableau) + 1

            BornesPCT(0) = 0.0
            Dim N As Integer = 1
            For i As Integer = 0 To Me.Tableau.Length - 1
                While N < UBound(BornesPCT) AndAlso Tableau(i) >= Me.BornesVAL(N)
                    BornesPCT(N) = CDbl(i / (Tableau.Length - 1))
                    N += 1
                End While
            Next
            For k As Integer = N To UBound(BornesPCT)
                BornesPCT(k) = 1.01
            Next
        End Sub
#End Region

#Region "Methodes sur les valeurs manquantes"
        ''' <summary>Permet de gérer les données manquantes</summary>
        Public Sub SetDonneesManquantes()
            ' Cancel leaves the missing-data settings unchanged. On OK the symbol and background
            ' are copied into the existing objects, not replaced.
            Dim Form As New DonneesManquantes(Me)
            If Form.ShowDialog() = DialogResult.OK Then
                SymboleSchemaManquant.GetProprietesFromPuce(Form.mInter.SymboleSchemaManquant)
                BackManquant.GetProprietesFromBackground(Form.mInter.BackManquant)
                TEXTManquant = Form.mInter.TEXTManquant
            End If
        End Sub
#End Region

#Region "Partie Dessin"

        ''' <summary>Draw : Permet de dessiner le graphique d'analyse</summary>
        ''' <param name="g">Graphique de sortie</param>
        Public Sub DrawGraph(ByVal g As System.Drawing.Graphics)
            If Me.mGraphLegend.IsAffiche Then mGraphLegend.Draw(g)
        End Sub
        ''' <summary>Indique si la position de la souris se positionne sur le graphique </summary>
        ''' <param name="x">Coordonnée x de la souris</param>
        ''' <param name="y">Coordonnée y de la souris</param>
        Public Function IsOnGraph(ByVal x As Integer, ByVal y As Integer) As Boolean
            Return Me.mGraphLegend.IsOnGraph(x, y)
        End Function
        ''' <summary>Permet de récuperer les limites de l'objet Graphique </summary>
        Public Function GetGraphBounds() As Rectangle
            Return Me.mGraphLegend.GetBounds()
        End Function

#End Region

#Region "Méthodes"
        ''' <summary>Permet de dupliquer le style d'une collection d'intervalles dans une autre</summary>
        ''' <param name="Cl">Collection à partir de laquelle on récupère le style</param>
        Public Sub SetStyle(ByVal Cl As MyIntervals)
            Me.Profil = Cl.Profil
            Me.mType = Cl.mType
            Me.IsSymbole = Cl.IsSymbole
            Me.mSchemaCouleur = Cl.mSchemaCouleur
            Me.IsInverse = Cl.IsInverse
            ' This call resets Profil to Personalisé and rebuilds legends from a copy of Cl's
            ' bounds. With Tableau Nothing or empty it does nothing.
            Dim BCopie() As Double = Cl.BornesPCT
            If Cl.mType = TypeIntervalle.Valeur Then BCopie = Cl.BornesVAL
            If BCopie IsNot Nothing Then BCopie = CType(BCopie.Clone, Double())
            SetIntervalle(Me.Tableau, BCopie, Cl.mType)
            Me.mLegends.SetStyle(Cl.mLegends)
            Me.mIsGraphDrawable = Cl.mIsGraphDrawable
            Me.mGraphLegend = CType(Cl.mGraphLegend.Clone, MyGraphLegend)
            Me.BackManquant = CType(Cl.BackManquant.Clone, MyPathBackground)
            Me.SymboleSchemaManquant = CType(Cl.SymboleSchemaManquant.Clone, MyPuce)
            Me.TEXTManquant = Cl.TEXTManquant
        End Sub
        ''' <summary>Permet de cloner une collection d'intervalles</summary>
        ''' <returns>Retourne la copy de la collection depuis les méthodes .clone</returns>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Cl As New MyIntervals
            ' Legends are cloned first and intervals are added with NewLegend False, so each
            ' interval keeps exactly one paired legend.
            Cl.mLegends = CType(Me.mLegends.Clone, MyLegends)
            Cl.Profil = Me.Profil
            Cl.mType = Me.mType
            Cl.mIsGraphDrawable = Me.mIsGraphDrawable
            ' Cloning a Double array copies its values, so the clone's bounds and table can change
            ' independently.
            If Me.Tableau IsNot Nothing Then Cl.Tableau = CType(Me.Tableau.Clone, Double())
            If Me.BornesPCT IsNot Nothing Then Cl.BornesPCT = CType(Me.BornesPCT.Clone, Double())
            If Me.BornesVAL IsNot Nothing Then Cl.BornesVAL = CType(Me.BornesVAL.Clone, Double())
            For Each I1 As MyInterval In List
                Cl.Add(CType(I1.Clone, MyInterval), False)
            Next
            Cl.Stat = CType(Me.Stat.Clone(), MyStat)
            Cl.mGraphLegend = CType(Me.mGraphLegend.Clone(), MyGraphLegend)
            Cl.SymboleSchemaManquant = CType(Me.SymboleSchemaManquant.Clone(), MyPuce)
            Cl.IsSymbole = Me.IsSymbole
            Cl.BackManquant = CType(Me.BackManquant.Clone(), MyPathBackground)
            Cl.TEXTManquant = Me.TEXTManquant
            Cl.mBackDefaut = CType(Me.mBackDefaut.Clone, MyPathBackground)
            Cl.mSchemaCouleur = Me.mSchemaCouleur
            Cl.IsInverse = Me.IsInverse
            Return Cl
        End Function
        ''' <summary>Permet de retirer la mémoire consacrée aux collections d'intervalles</summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Dim p As MyInterval
            For Each p In List
                p.Dispose()
                p = Nothing
            Next
            mGraphLegend.Dispose()
            List.Clear()
        End Sub

#End Region

#Region "Partie Serialisation"
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Me.New() runs first so the defaults and the Classes legend type exist before the
            ' serialiser fills the fields.
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyInterval), True, False)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyInterval), True, False)
        End Sub
#End Region

#Region "Enum"
        ''' <summary>Profil de la légende</summary>
        Public Enum ProfilIntervalle
            Personalisé = 0
            Q7 = 1
            Q6 = 2
            Q5 = 3
            Q4 = 4
        End Enum

        ''' <summary>Indique le type d'intervalle utilisé pour la légende Valeur ou Quantile</summary>
        Public Enum TypeIntervalle
            ''' <summary>Les intervalles sont définis par rapport à des quantiles</summary>
            PCT = 0
            ''' <summary>Les intervalles sont définis par rapport à des valeurs</summary>
            Valeur = 1
        End Enum
#End Region

    End Class
#End Region

#Region "Class Intervalle"
    ''' <summary>Représente une discretisation par rapport à un Tableau de valeurs</summary>
    ''' <remarks>Le système de légendage est dissocié du système de discretisation</remarks>
    <System.Serializable()> Public Class MyInterval
        Implements ICloneable, IDisposable, ISerializable
#Region "propriétés"
        ''' <summary>Stat contenant les valeurs de l'intervalle</summary>
        Public Stat As New MyStat
        ''' <summary>Catégorie de la valeur</summary>
        Public Categorie As String
#End Region
        ''' <summary>Permet d'initialiser un intervalle de valeurs</summary>
        Public Sub New()
            MyBase.New()
        End Sub
        ''' <summary>Permet d'ajouter des valeurs à l'intervalle</summary>
        ''' <param name="V">Tableau de valeurs qui sera ajouté au tableau de l'intervalle</param>
        Public Sub AddValue(ByVal V() As Double)
            Stat.AddValue(V)
        End Sub
        ''' <summary>Permet de cloner un intervalle de valeur</summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Stat is cloned rather than shared, so adding values to the copy leaves the original
            ' unchanged.
            Dim I1 As New MyInterval
            I1.Categorie = Categorie
            I1.Stat = CType(Stat.Clone, MyStat)
            Return I1
        End Function
        ''' <summary>Permet de retirer de la mémoire les valeurs de l'intervalle</summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            ' After Dispose, Stat is Nothing, so AddValue and Clone would throw.
            Stat.Dispose()
            Stat = Nothing
        End Sub
#Region "Partie Seriallisation"
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class
#End Region

End Namespace
