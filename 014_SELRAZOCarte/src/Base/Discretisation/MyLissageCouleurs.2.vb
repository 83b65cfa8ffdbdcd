' Smooths the fill colours of the zones in mCarte by blending each zone's colour with its
' neighbours' colours. Neighbours are found either by a shared vertex or by centre distance under
' Rayon. The lists are cached on each MyCarte together with the settings used, so they are
' searched again only when the first zone's cache is missing or its settings differ. Each run
' fills CL with one CarteLimitrove per zone, holding the zone's own colour at weight 2 and each
' neighbour's at weight 1. CalculeCouleurs averages these, snapping to the nearest legend colour
' in Discret mode, and SetCouleurs writes the results back.
Imports System.Drawing
Imports SELRAZO.Parseur.GeoProjections.MyPointF
Imports SELRAZO.Parseur.GeoProjections
Namespace Base.Discretisation
    Public Class MyLissageCouleurs
        ''' <summary>
        ''' Maps each zone ID to its CarteLimitrove. It is cleared at the start of each run and
        ''' again before the second pass.
        ''' </summary>
        Private CL As New CarteLimitroves
        ''' <summary>
        ''' Legend colours in interval order; this is the palette the Discret mode snaps to. Every
        ''' CarteLimitrove holds a reference to this same list.
        ''' </summary>
        Private ListeCouleursDiscretes As New ArrayList

        Public mTypeRayon As RayonLissage = RayonLissage.VoisinsImmediats
        ''' <summary>
        ''' Used only in Rayon mode, where it is compared against the centre-to-centre distance in
        ''' the units of mBoundsMajeur.
        ''' </summary>
        Public Rayon As Integer = 50
        Public mType As TypeDeLissage = TypeDeLissage.FluideOnePass


        Public Sub New(ByVal Cs As MyCartes, ByVal T As TypeDeLissage, ByVal TypeDeRayon As RayonLissage, ByVal Rayon As Integer)
            mCarte = Cs
            mType = T
            mTypeRayon = TypeDeRayon
            Me.Rayon = Rayon
        End Sub

        Public Sub LissageCouleurs()
            CL.Clear()
            ' The palette is rebuilt only when intervals exist; otherwise the previous list is
            ' kept as it is.
            If mCarte.mInterval.Count > 0 Then
                CreeTableauCouleursDiscretes()
                'Mise à jour de la liste
                If mCarte(0).ZonesLimitroves Is Nothing Or Not mCarte(0).DernierRayonLissage = mTypeRayon Or Not mCarte(0).DernierTypeLissage = mType Or Not mCarte(0).DernierRayon = Rayon Then
                    CreeListe()
                Else
                    SetCouleurListe()
                End If
                CalculeCouleurs()
                SetCouleurs()
                ' The second pass starts from an empty CL and refills it from the cached neighbour
                ' lists, so no new adjacency search runs.
                If mType = TypeDeLissage.FluideTwoPass Then
                    CL.Clear()
                    SetCouleurListe()
                    CalculeCouleurs()
                    SetCouleurs()
                End If
            Else
                'Mise à jour de la liste
                If mCarte(0).ZonesLimitroves Is Nothing Or Not mCarte(0).DernierRayonLissage = mTypeRayon Or Not mCarte(0).DernierTypeLissage = mType Or Not mCarte(0).DernierRayon = Rayon Then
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

        Private Sub CreeTableauCouleursDiscretes()
            ListeCouleursDiscretes.Clear()
            For i As Integer = 0 To mCarte.mInterval.Count - 1
                ListeCouleursDiscretes.Add(mCarte.mInterval.mLegends(i).mLeg.Back.Col1)
            Next
        End Sub

        Private Sub SetCouleurs()
            ' Only zones that have an entry in CL are written; any other zone keeps its colour.
            For Each Entry As DictionaryEntry In CL
                Dim MyLim As CarteLimitrove = Entry.Value
                mCarte(CStr(Entry.Key)).mBack.Back.Col1 = MyLim.NouvelleCouleur
            Next
        End Sub

        Private Sub CalculeCouleurs()
            CL.CalculeCouleurs(mType)
        End Sub

        Private Sub SetCouleurListe()
            ' Reuses the cached ZonesLimitroves, so it costs one pass over the zones and their
            ' neighbours rather than the pairwise search. AddLimitrov is False, so the cached
            ' lists are not extended a second time.
            mCarte.onInitialiseProgressBar(mCarte.Count)
            mCarte.onDemarreProgress()
            mCarte.onProgressInfoText("Initialisation du lissage")

            For i As Integer = 0 To mCarte.Count - 1
                Dim MyCarte As MyCarte = mCarte(i)
                InitCarte(MyCarte)

                mCarte.onPerformStep()
                For j As Integer = 0 To MyCarte.ZonesLimitroves.Count - 1
                    Dim TmpCarte As MyCarte = mCarte.Item(MyCarte.ZonesLimitroves(j))
                    AddCarte(MyCarte, TmpCarte, False)
                Next
            Next
            mCarte.onFinProgress()
        End Sub

        Private Sub CreeListe()
            ' The bar is sized to about half of n squared, in line with the one step per i<j pair
            ' taken below.
            mCarte.onInitialiseProgressBar((mCarte.Count * mCarte.Count) / 2)
            mCarte.onDemarreProgress()
            mCarte.onProgressInfoText("Recherche des zones limitroves")

            'Initilisation des zones
            For i As Integer = 0 To mCarte.Count - 1
                Dim MyCarte As MyCarte = mCarte.Item(i)
                ' Each zone gets a fresh neighbour list and is stamped with the current settings,
                ' which LissageCouleurs compares on later runs to decide whether to reuse the
                ' list.
                MyCarte.ZonesLimitroves = New ArrayList
                MyCarte.DernierRayon = Rayon
                MyCarte.DernierRayonLissage = mTypeRayon
                MyCarte.DernierTypeLissage = mType
            Next
            For i As Integer = 0 To mCarte.Count - 2
                Dim C1 As MyCarte = mCarte.Item(i)
                For j As Integer = i + 1 To mCarte.Count - 1
                    mCarte.onPerformStep()
                    If i <> j Then
                        Dim C2 As MyCarte = mCarte.Item(j)
                        ' If C1 already has an entry, the pair is tested only when C2 is not yet
                        ' listed in it. Otherwise C1's entry is created first, holding its own
                        ' colour.
                        If CL.CleExiste(C1.ID) Then
                            If CL(C1.ID).Contains(C2.ID) = False Then
                                If IsLimitrof(C1, C2) Then
                                    mCarte.onProgressInfoText("Recherche des zones limitroves, croisement de " & C1.ID & " avec " & C2.ID)
                                    ' Adjacency is symmetric, so a hit records each zone in the
                                    ' other's entry and list. C2's entry is created if it has none
                                    ' yet.
                                    AddCarte(C1, C2, True)
                                    If CL.CleExiste(C2.ID) Then
                                        If CL(C2.ID).Contains(C1.ID) = False Then AddCarte(C2, C1, True)
                                    Else
                                        InitCarte(C2)
                                        AddCarte(C2, C1, True)
                                    End If
                                End If
                            End If
                        Else
                            InitCarte(C1)
                            If IsLimitrof(C1, C2) Then
                                mCarte.onProgressInfoText("Calcul du lissage, croisement de " & C1.ID & " avec " & C2.ID)
                                AddCarte(C1, C2, True)
                                If CL.CleExiste(C2.ID) Then
                                    If CL(C2.ID).Contains(C1.ID) = False Then AddCarte(C2, C1, True)
                                Else
                                    InitCarte(C2)
                                    AddCarte(C2, C1, True)
                                End If
                            End If
                        End If
                    End If
                Next
            Next
            mCarte.onFinProgress()
        End Sub

        Private Sub InitCarte(ByVal C As MyCarte)
            'Création de la carte limitrove
            Dim IDCtmp As New IDCouleur(C.ID, C.CouleurInterieure, 2)
            Dim CTmp As New CarteLimitrove(ListeCouleursDiscretes)
            ' The zone's own colour gets weight 2, twice a neighbour's, and is always the first
            ' element of A. Because CarteLimitroves.Add ignores a repeated ID, an existing entry
            ' is kept.
            CTmp.A.Add(IDCtmp)
            CL.Add(C.ID, CTmp)
        End Sub

        Private Sub AddCarte(ByVal C1 As MyCarte, ByVal C As MyCarte, ByVal AddLimitrov As Boolean)
            ' A neighbour counts with weight 1. C1 must already have an entry in CL, which
            ' InitCarte creates.
            Dim IDCTmp As New IDCouleur(C.ID, C.CouleurInterieure, 1)
            CL(C1.ID).A.Add(IDCTmp)

            If AddLimitrov Then C1.ZonesLimitroves.Add(C.ID)
        End Sub

        ''' <summary>
        ''' Boxes that only touch along an edge give zero width or height and still go on to the
        ''' vertex comparison. Adjacency then needs one exactly equal vertex. In Rayon mode the
        ''' distance must be strictly below Rayon: centres at (0,0) and (30,40) are 50 apart, so
        ''' with the default Rayon of 50 they are not neighbours.
        ''' </summary>
        Private Function IsLimitrof(ByVal C1 As MyCarte, ByVal C2 As MyCarte) As Boolean
            ' Paths are built once and cached on the zone before its bounds and points are read.
            If C1.mPath Is Nothing Then C1.mPath = C1.GetPath()
            If C2.mPath Is Nothing Then C2.mPath = C2.GetPath()

            ' If no case returns, the function returns False, the default of a Boolean function.
            Select Case mTypeRayon
                Case RayonLissage.VoisinsImmediats
                    Dim R1 As MyRectangleF = C1.mBoundsMajeur, R2 As MyRectangleF = C2.mBoundsMajeur
                    ' The box overlap test is a cheap filter before every vertex of one zone is
                    ' compared with every vertex of the other.
                    If R1.X <= R2.Right And R2.X <= R1.Right And R1.Y <= R2.Bottom And R2.Y <= R1.Bottom Then
                        Dim Points1 As MyTriPointArray = C1.mPointsMajeur
                        Dim Points2 As MyTriPointArray = C2.mPointsMajeur

                        For j As Integer = 0 To Points1.Length - 1
                            For k As Integer = 0 To Points2.Length - 1
                                If Points1(j).Equals(Points2(k)) Then Return True
                            Next
                        Next
                    End If
                Case RayonLissage.Rayon
                    Dim p1 As PointF, p2 As PointF
                    Dim distance As Double
                    Dim r1 As MyRectangleF = C1.mBoundsMajeur
                    Dim r2 As MyRectangleF = C2.mBoundsMajeur
                    ' The centres used are those of the bounding boxes.
                    p1 = New PointF(r1.X + r1.Width / 2, r1.Y + r1.Height / 2)
                    p2 = New PointF(r2.X + r2.Width / 2, r2.Y + r2.Height / 2)

                    distance = Math.Pow(p1.X - p2.X, 2) + Math.Pow(p1.Y - p2.Y, 2)
                    distance = System.Math.Sqrt(distance)
                    If distance < Rayon Then Return True
            End Select
        End Function

#Region "Objets liés"
        ''' <summary>
        ''' Discret snaps each blend to a legend colour. FluideTwoPass repeats the gather, average
        ''' and write steps a second time.
        ''' </summary>
        Public Enum TypeDeLissage
            Discret
            FluideOnePass
            FluideTwoPass
        End Enum

        ''' <summary>
        ''' VoisinsImmediats needs a shared vertex; Rayon needs box centres closer together than
        ''' Rayon.
        ''' </summary>
        Public Enum RayonLissage
            VoisinsImmediats
            Rayon
        End Enum

        ''' <summary>
        ''' Keys are uppercased on every access, so lookups ignore case. The getter returns Nothing
        ''' for an unknown key.
        ''' </summary>
        Private Class CarteLimitroves
            Inherits DictionaryBase

            Default Public Property Item(ByVal Cle As String) As CarteLimitrove
                Get
                    If Me.Dictionary.Contains(Cle.ToUpper) Then
                        Return CType(Me.Dictionary.Item(Cle.ToUpper), CarteLimitrove)
                    Else
                        Return Nothing
                    End If
                End Get
                Set(ByVal value As CarteLimitrove)
                    Me.Dictionary.Item(Cle.ToUpper) = value
                End Set
            End Property

            ''' <summary>
            ''' A second Add for the same key is ignored, and the first value stays.
            ''' </summary>
            Public Sub Add(ByVal Cle As String, ByVal V As CarteLimitrove)
                If Not Me.Dictionary.Contains(Cle.ToUpper) Then
                    Me.Dictionary.Add(Cle.ToUpper, V)
                End If
            End Sub

            Public Sub Remove(ByVal Cle As String)
                If Me.Dictionary.Contains(Cle.ToUpper) Then
                    Me.Dictionary.Remove(Cle.ToUpper)
                End If
            End Sub

            Public Function CleExiste(ByVal Cle As String) As Boolean
                Return Me.Dictionary.Contains(Cle.ToUpper)
            End Function

            Public Sub CalculeCouleurs(ByVal T As TypeDeLissage)
                For Each Entry As DictionaryEntry In Me
                    Dim MyLim As CarteLimitrove = CType(Entry.Value, CarteLimitrove)
                    MyLim.CalculeCouleurs(T)
                Next
            End Sub
        End Class

        Private Class CarteLimitrove
            Public A As New ArrayList
            Public NouvelleCouleur As Color
            ''' <summary>
            ''' It is never zero after CalculeCouleurs, since every entry is created by InitCarte
            ''' with the zone's own colour at weight 2.
            ''' </summary>
            Public SommePoids As Single
            Public ListeCouleursDiscretes As ArrayList

            Public Sub New(ByVal ListeCouleursDiscretes As ArrayList)
                Me.ListeCouleursDiscretes = ListeCouleursDiscretes
            End Sub

            ''' <summary>
            ''' Linear scan over A that includes the zone's own element; an ID that is not found
            ''' falls through to False.
            ''' </summary>
            Public Function Contains(ByVal ID As String) As Boolean
                Dim MyIDCouleur As IDCouleur
                For i As Integer = 0 To A.Count - 1
                    MyIDCouleur = CType(A.Item(i), IDCouleur)
                    If MyIDCouleur.ID = ID Then Return True
                Next
            End Function

            Public Sub CalculeCouleurs(ByVal T As TypeDeLissage)
                SommePoids = 0

                Dim MyIDCouleur As IDCouleur
                Dim NB As Integer
                Dim NV As Integer
                Dim NR As Integer
                Dim MyCol As Color
                ' Each channel is a weighted sum divided by the total weight. For example, own
                ' (200,100,0) at weight 2 with neighbours (100,100,100) and (0,100,200) at weight
                ' 1 gives (500/4, 400/4, 300/4) = (125,100,75).
                For i As Integer = 0 To A.Count - 1
                    MyIDCouleur = CType(A.Item(i), IDCouleur)
                    NV += MyIDCouleur.Couleur.R * MyIDCouleur.Poids
                    NR += MyIDCouleur.Couleur.G * MyIDCouleur.Poids
                    NB += MyIDCouleur.Couleur.B * MyIDCouleur.Poids
                    SommePoids += MyIDCouleur.Poids
                Next
                'Moyenne de la somme des poids
                MyCol = Color.FromArgb(NV / SommePoids, NR / SommePoids, NB / SommePoids)
                ' Discret replaces the blend with the closest palette colour, while both fluid
                ' modes keep the blend as it is.
                Select Case T
                    Case TypeDeLissage.Discret
                        NouvelleCouleur = GetColorDiscrete(MyCol)
                    Case TypeDeLissage.FluideOnePass, TypeDeLissage.FluideTwoPass
                        NouvelleCouleur = MyCol
                End Select
            End Sub

            ''' <summary>
            ''' Ties keep the earlier palette entry, because the test is strictly less than. For
            ''' example, the blend (125,100,75) is about 180 from (255,0,0) and about 60 from
            ''' (128,128,128), so grey wins.
            ''' </summary>
            Private Function GetColorDiscrete(ByVal C As Color) As Color
                Dim R As Double
                Dim DefCol As Integer = 0
                R = GetDistance(C, CType(ListeCouleursDiscretes.Item(0), Color))
                Dim RTmp As Double
                For i As Integer = 1 To ListeCouleursDiscretes.Count - 1
                    RTmp = GetDistance(C, CType(ListeCouleursDiscretes.Item(i), Color))
                    If RTmp < R Then
                        R = RTmp
                        DefCol = i
                    End If
                Next
                Return CType(ListeCouleursDiscretes.Item(DefCol), Color)
            End Function

            Private Function GetDistance(ByVal C1 As Color, ByVal C2 As Color) As Double
                ' Channels are widened with CInt before subtracting, since a Byte difference such
                ' as 0 - 255 would leave the Byte range.
                GetDistance = Math.Pow(CInt(C1.R) - CInt(C2.R), 2) + Math.Pow(CInt(C1.G) - CInt(C2.G), 2) + Math.Pow(CInt(C1.B) - CInt(C2.B), 2)
                GetDistance = Math.Sqrt(GetDistance)
            End Function
        End Class

        ''' <summary>
        ''' One weighted colour in a zone's blend: ID names the zone it came from, and Poids is 2
        ''' for the zone itself or 1 for a neighbour.
        ''' </summary>
        Private Class IDCouleur
            Public ID As String
            Public Couleur As Color
            Public Poids As Single
            Public Sub New(ByVal ID As String, ByVal Couleur As Color, ByVal Poids As Single)
                Me.ID = ID
                Me.Couleur = Couleur
                Me.Poids = Poids
            End Sub
        End Class
#End Region

    End Class
End Namespace
