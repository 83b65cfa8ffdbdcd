' Smooths the fill colours of a set of map zones by replacing each zone's colour with a weighted
' average of its own colour and its neighbours' colours. Neighbours are zones that share an
' outline point, or zones whose bounding-box centres are closer than a radius. Each zone stores
' its neighbour list, so a later run with the same settings skips the pairwise search. A
' dictionary keyed by upper-cased zone identifier holds the colours to average for each zone. All
' averages are computed before any is written back, and the two-pass mode repeats the whole cycle
' on the first pass's result.
Imports Selrazo.Parseur

Namespace Base.Discretisation
Partial Public Class MyLissageCouleurs
    Public mCarte As MyCartes
    ''' <summary>
    ''' Maps each zone identifier to its averaging entry; it is cleared at the start of each run and
    ''' again before a second pass.
    ''' </summary>
    Private CL As New CarteLimitroves()
    ''' <summary>
    ''' Legend colours of the intervals, shared by reference with every averaging entry and used
    ''' only to snap colours in discrete mode.
    ''' </summary>
    Private ListeCouleursDiscretes As New ArrayList()
    Public mTypeRayon As RayonLissage = RayonLissage.VoisinsImmediats
    ''' <summary>
    ''' Distance threshold used only in radius mode, in the same units as the zones' bounding boxes.
    ''' </summary>
    Public Rayon As Integer = 50
    Public mType As TypeDeLissage = TypeDeLissage.FluideOnePass
    Public Enum RayonLissage
        VoisinsImmediats
        Rayon
    End Enum
    Public Enum TypeDeLissage
        Discret
        FluideOnePass
        FluideTwoPass
    End Enum
    Public Sub New(ByVal Cs As MyCartes, ByVal T As TypeDeLissage, ByVal TypeDeRayon As RayonLissage, ByVal Rayon As Integer)
        MyBase.New()
        mCarte = Cs
        mType = T
        mTypeRayon = TypeDeRayon
        Me.Rayon = Rayon
    End Sub
    Public Sub LissageCouleurs()
        CL.Clear()
        ' The two branches run the same smoothing steps; only the branch with intervals rebuilds
        ' the legend colour table first.
        If mCarte.Intervals.Count > 0 Then
            'Dans ce cas il y a un discrétisation, on doit donc à la fin de l'opération attribuer une couleur discrète
            CreeTableauCouleursDiscretes()

            ' The cached neighbour lists are judged from the first zone alone: they are rebuilt
            ' when that zone has none or when its recorded radius mode, smoothing type or radius
            ' differs from the current settings.
            If mCarte(0).ToCarte.ZonesLimitroves Is Nothing Or mCarte(0).ToCarte.DernierRayonLissage <> mTypeRayon Or mCarte(0).ToCarte.DernierTypeLissage <> mType Or mCarte(0).ToCarte.DernierRayon <> Rayon Then
                CreeListe()
            Else
                SetCouleurListe()
            End If
            CalculeCouleurs()
            SetCouleurs()
            ' The second pass rebuilds the entries from the colours the first pass wrote back, so
            ' each zone is averaged again with already smoothed neighbours.
            If mType = TypeDeLissage.FluideTwoPass Then
                CL.Clear()
                SetCouleurListe()
                CalculeCouleurs()
                SetCouleurs()
            End If
        Else
            'Dans ce cas il n'y a pas de discrétisation, chaque carte aura sa couleur personnelle
            If mCarte(0).ToCarte.ZonesLimitroves Is Nothing Or mCarte(0).ToCarte.DernierRayonLissage <> mTypeRayon Or mCarte(0).ToCarte.DernierTypeLissage <> mType Or mCarte(0).ToCarte.DernierRayon <> Rayon Then
                CreeListe()
            Else
                SetCouleurListe()
            End If
            CalculeCouleurs()
            SetCouleurs()
            If mType = TypeDeLissage.FluideTwoPass Then
                CL.Clear()
                SetCouleurListe()
                CalculeCouleurs()
                SetCouleurs()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills the table in interval order, one interior legend colour per interval.
    ''' </summary>
    Private Sub CreeTableauCouleursDiscretes()
        ListeCouleursDiscretes.Clear()
        For i As Integer = 0 To mCarte.Intervals.Count - 1
            ListeCouleursDiscretes.Add(mCarte.Intervals.mLegends(i).mLeg.Back.Interieur.Col1)
        Next
    End Sub
    Private Sub SetCouleurs()
        'Applique les couleurs calculées
        Dim Dico As DictionaryEntry
        Dim CarteLimit As CarteLimitrove
        ' Only zones with an entry in CL are recoloured. In CreeListe every zone gets an entry.
        For Each Dico In CL
            CarteLimit = Dico.Value
            mCarte.Item(CStr(Dico.Key)).Back.Interieur.Col1 = CarteLimit.NouvelleCouleur
        Next
    End Sub
    ''' <summary>
    ''' Computes every new colour before SetCouleurs writes any back, so each zone is averaged with
    ''' its neighbours' original colours whatever the dictionary's order.
    ''' </summary>
    Private Sub CalculeCouleurs()
        CL.CalculeCouleurs(mType)
    End Sub
    ''' <summary>
    ''' Rebuilds the averaging entries from each zone's cached neighbour list without searching
    ''' again. AddCarte is called with False so the cached lists do not grow.
    ''' </summary>
    Private Sub SetCouleurListe()
        mCarte.onInitialiseProgressBar(mCarte.Count)
        mCarte.onDemarreProgress()
        mCarte.onProgressInfoText("Initialisation du lissage")

        Dim C, Cc As MyCarte
        Dim i, j As Integer
        For i = 0 To mCarte.Count - 1
            mCarte.onPerformStep()

            C = mCarte.Item(i)
            InitCarte(C)
            For j = 0 To C.ZonesLimitroves.Count - 1
                Cc = mCarte.Item(C.ZonesLimitroves(j))
                AddCarte(C, Cc, False)
            Next
        Next
        mCarte.onFinProgress()
    End Sub
    ''' <summary>
    ''' Tests each unordered pair of zones once, that is n(n-1)/2 pairs, so 4 zones give 6 tests. A
    ''' match is recorded in both directions, in the dictionary entries and in both zones' neighbour
    ''' lists.
    ''' </summary>
    Private Sub CreeListe()
        mCarte.onInitialiseProgressBar(mCarte.Count * mCarte.Count / 2)
        mCarte.onDemarreProgress()
        mCarte.onProgressInfoText("Recherche des zones limitroves")

        Dim C, Cc As MyCarte
        For i As Integer = 0 To mCarte.Count - 1
            C = mCarte.Item(i)
            ' Resets the cache on every zone and stamps it with the current settings; the check in
            ' LissageCouleurs compares against these values.
            C.ZonesLimitroves = New ArrayList()
            C.DernierRayon = Rayon
            C.DernierRayonLissage = mTypeRayon
            C.DernierTypeLissage = mType
            InitCarte(C)
        Next
        For i As Integer = 0 To mCarte.Count - 2
            C = mCarte.Item(i)
            For j As Integer = i + 1 To mCarte.Count - 1
                mCarte.onPerformStep()
                If i <> j Then
                    Cc = mCarte.Item(j)
                    If CL.CleExiste(C.Identifiant) Then
                        ' Skips a pair whose neighbour is already in the entry, so no neighbour is
                        ' counted twice in the average.
                        If Not CL.Item(C.Identifiant).Contains(Cc.Identifiant) Then
                            If IsLimitrof(C, Cc) Then
                                mCarte.onProgressInfoText("Recherche des zones limitroves, croisement de " & C.Identifiant & " avec " & Cc.Identifiant)
                                AddCarte(C, Cc, True)
                                If CL.CleExiste(Cc.Identifiant) Then
                                    If Not CL.Item(Cc.Identifiant).Contains(C.Identifiant) Then
                                        AddCarte(Cc, C, True)
                                    End If
                                Else
                                    InitCarte(Cc)
                                    AddCarte(Cc, C, True)
                                End If
                            End If
                        End If
                    Else
                        InitCarte(C)

                        If IsLimitrof(C, Cc) Then
                            mCarte.onProgressInfoText("Calcul du lissage, croisement de " & C.Identifiant & " avec " & Cc.Identifiant)
                            AddCarte(C, Cc, True)
                            If CL.CleExiste(Cc.Identifiant) Then
                                If Not CL.Item(Cc.Identifiant).Contains(C.Identifiant) Then
                                    AddCarte(Cc, C, True)
                                End If
                            Else
                                InitCarte(Cc)
                                AddCarte(Cc, C, True)
                            End If
                        End If
                    End If
                End If
            Next
        Next
        mCarte.onFinProgress()
    End Sub
    Private Sub InitCarte(ByVal C As MyCarte)
        Dim CarteLimit As CarteLimitrove, IDC As IDCouleur
        CarteLimit = New CarteLimitrove(ListeCouleursDiscretes)
        ' The zone's own colour goes first with weight 2; each neighbour later adds weight 1. If
        ' the key already exists, CarteLimitroves.Add keeps the earlier entry.
        IDC = New IDCouleur(C.Identifiant, C.CouleurInterieure, 2)
        CarteLimit.A.Add(IDC)
        CL.Add(C.Identifiant, CarteLimit)
    End Sub
    Private Sub AddCarte(ByVal C1 As MyCarte, ByVal C As MyCarte, ByVal AddLimitrov As Boolean)
        Dim IDC As IDCouleur
        ' Stores the neighbour's current colour at weight 1 in C1's entry, which must already
        ' exist because the dictionary returns Nothing for a missing key.
        IDC = New IDCouleur(C.Identifiant, C.CouleurInterieure, 1)
        CL.Item(C1.Identifiant).A.Add(IDC)
        If AddLimitrov Then C1.ZonesLimitroves.Add(C.Identifiant)
    End Sub
    ''' <summary>
    ''' Returns False when no case returns True.
    ''' </summary>
    Private Function IsLimitrof(ByVal C1 As MyCarte, ByVal C2 As MyCarte) As Boolean
        If C1.mPath Is Nothing Then C1.mPath = C1.GetPath()
        If C2.mPath Is Nothing Then C2.mPath = C2.GetPath()

        Select Case mTypeRayon
            Case RayonLissage.VoisinsImmediats
                Dim r1 As Geoprojections.MyRectangleF = C1.mBoundsMajeur, r2 As Geoprojections.MyRectangleF = C2.mBoundsMajeur
                ' Overlapping boxes only pre-filter the pairs. Zones count as touching only when
                ' one point of the first equals a point of the second. Boxes that meet only along
                ' a line still pass.
                If r1.X <= r2.Right And r2.X <= r1.Right And r1.Y <= r2.Bottom And r2.Y <= r1.Bottom Then
                    'Si l'intersection de la maxibox des deux cartes n'est pas vide,alors, alors c'est qu'il y a un croisement entre les points majeurs des deux cartes
                    'Tester chacun des points de C
                    'Si un point est commun avec un point de Cc, alors les cartes sont limitrophes
                    Dim p1 As Geoprojections.MyTriPointArray = C1.mPointsMajeur
                    Dim p2 As Geoprojections.MyTriPointArray = C2.mPointsMajeur

                    ' Compares every point with every other point, so the cost grows with the
                    ' product of the two point counts.
                    For i1 As Integer = 0 To p1.Length - 1
                        For i2 As Integer = 0 To p2.Length - 1
                            If p1(i1).Equals(p2(i2)) Then
                                Return True
                            End If
                        Next
                    Next
                End If
            Case RayonLissage.Rayon
                Dim r1 As Geoprojections.MyRectangleF = C1.mBoundsMajeur
                Dim r2 As Geoprojections.MyRectangleF = C2.mBoundsMajeur
                Dim Pt1 As PointF = New PointF(r1.X + r1.Width / 2, r1.Y + r1.Height / 2)
                Dim Pt2 As PointF = New PointF(r2.X + r2.Width / 2, r2.Y + r2.Height / 2)
                ' Example: centres (0,0) and (30,40) give a distance of 50, which is not below a
                ' radius of 50, so the zones do not count as neighbours.
                Dim Dist As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2)
                Dist = Math.Sqrt(Dist)
                If Dist < Rayon Then
                    Return True
                End If
        End Select
    End Function
    Private Class CarteLimitroves
        Inherits System.Collections.DictionaryBase

        ' lors de l'affectation Cl.item("ENV_20091201") = CL
        ' ou de la lecture d'une valeur Cl.item("ENV_20091201")
        ' la clé étant de type String on peut la passer en majuscules
        Default Public Property Item(ByVal Cle As String) As CarteLimitrove
            Get
                If Me.Dictionary.Contains(Cle.ToUpper()) Then
                    Return CType(Me.Dictionary.Item(Cle.ToUpper()), CarteLimitrove)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As CarteLimitrove)
                Me.Dictionary.Item(Cle.ToUpper()) = Value
            End Set
        End Property

        ''' <summary>
        ''' A duplicate key is ignored, and the existing value is kept.
        ''' </summary>
        Public Sub Add(ByVal Cle As String, ByVal V As CarteLimitrove)
            If Not Me.Dictionary.Contains(Cle.ToUpper()) Then
                Me.Dictionary.Add(Cle.ToUpper(), V)
            End If
        End Sub

        Public Sub Remove(ByVal Cle As String)
            If Me.Dictionary.Contains(Cle.ToUpper) Then
                Me.Dictionary.Remove(Cle.ToUpper())
            End If
        End Sub

        Public Function CleExiste(ByVal Cle As String) As Boolean
            Return Me.Dictionary.Contains(Cle.ToUpper())
        End Function
        Public Sub CalculeCouleurs(ByVal T As TypeDeLissage)
            Dim Dico As DictionaryEntry
            Dim CarteLimit As CarteLimitrove
            For Each Dico In Me
                CarteLimit = Dico.Value
                CarteLimit.CalculeCouleurs(T)
            Next
        End Sub
    End Class
    Private Class CarteLimitrove
        ''' <summary>
        ''' Colours and weights to average, with the zone's own colour first.
        ''' </summary>
        Public A As New ArrayList()
        Public NouvelleCouleur As System.Drawing.Color
        Public SommePoids As Single
        Public ListeCouleursDiscretes As ArrayList
        Public Sub New(ByVal ListeCouleursDiscretes As ArrayList)
            MyBase.New()
            Me.ListeCouleursDiscretes = ListeCouleursDiscretes
        End Sub
        Public Function Contains(ByVal ID As String) As Boolean
            Dim I As IDCouleur
            For i2 As Integer = 0 To A.Count - 1
                I = A.Item(i2)
                If I.ID = ID Then Return True
            Next
        End Function
        ''' <summary>
        ''' Example: own colour (200,0,0) at weight 2 and one neighbour (50,100,0) at weight 1 give
        ''' R = 450/3 = 150 and G = 100/3 ≈ 33.3, which becomes 33 on conversion to Integer. A zone
        ''' with no neighbours keeps its own colour.
        ''' </summary>
        Public Sub CalculeCouleurs(ByVal T As TypeDeLissage)
            SommePoids = 0
            Dim I As IDCouleur
            Dim R As Integer
            Dim G As Integer
            Dim B As Integer
            For i2 As Integer = 0 To A.Count - 1
                I = A.Item(i2)
                R = R + I.Couleur.R * I.Poids
                G = G + I.Couleur.G * I.Poids
                B = B + I.Couleur.B * I.Poids
                SommePoids = SommePoids + I.Poids
            Next
            Dim Cc As Drawing.Color
            ' The three-argument FromArgb gives an opaque colour.
            Cc = Drawing.Color.FromArgb(R / SommePoids, G / SommePoids, B / SommePoids)

            Select Case T
                Case TypeDeLissage.Discret
                    NouvelleCouleur = GetColorDiscrete(Cc)
                Case TypeDeLissage.FluideOnePass, TypeDeLissage.FluideTwoPass
                    NouvelleCouleur = Cc
            End Select

        End Sub
        ''' <summary>
        ''' Returns the legend colour nearest in RGB space. Because the comparison is strict, the
        ''' first of equally near colours wins.
        ''' </summary>
        Private Function GetColorDiscrete(ByVal C As Color) As Color
            Dim Index As Integer = 0
            Dim D As Double = GetDistance(C, ListeCouleursDiscretes.Item(0))
            Dim Dr As Double
            For i As Integer = 1 To ListeCouleursDiscretes.Count - 1
                Dr = GetDistance(C, ListeCouleursDiscretes.Item(i))
                If Dr < D Then
                    D = Dr
                    Index = i
                End If
            Next
            Return ListeCouleursDiscretes.Item(Index)
        End Function
        Private Function GetDistance(ByVal C1 As Color, C2 As Color) As Double
            ' CInt keeps the subtraction in Integer arithmetic, so a negative difference such as
            ' 10 - 200 = -190 is representable before squaring.
            Dim D As Double = Math.Pow(CInt(C1.R) - C2.R, 2) + Math.Pow(CInt(C1.G) - C2.G, 2) + Math.Pow(CInt(C1.B) - C2.B, 2)
            D = Math.Sqrt(D)
            Return D
        End Function
    End Class
    Private Class IDCouleur
        Public ID As String
        Public Couleur As Drawing.Color
        ''' <summary>
        ''' Weight in the average: 2 for the zone itself and 1 for each neighbour.
        ''' </summary>
        Public Poids As Single
        Public Sub New(ByVal ID As String, ByVal Couleur As Drawing.Color, ByVal Poids As Single)
            MyBase.New()
            Me.ID = ID
            Me.Couleur = Couleur
            Me.Poids = Poids
        End Sub
    End Class
End Class
End Namespace
