' Holds a sorted numeric sample, either supplied as a MyStat or drawn from a chosen probability
' law, and derives three things from it: an empirical distribution function, a histogram scaled as
' a density, and a kernel density estimate. It renders these as distribution-function, box-plot
' and histogram bitmaps through MyGraph. Data flows from TVal, which must stay sorted ascending,
' into Repart, Histo and Epanach, and the graph methods only read those arrays, so they must be
' built first. The plot range mDeb/mFin is shared state: Histogramme, GraphRepart and
' BoiteaMoustache each rewrite it. GraphRepart, Densité and Répartition can also overwrite the law
' fields mLoi, mP1 and mP2 from the graph parameters, so the last call decides what the next graph
' uses.
Imports System.Drawing
Imports System.Math
Imports Selrazo.Config.Déclarations
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Fonctions
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Stat
Imports MyStat = Selrazo.Carte.Base.Variables.MyStat

Namespace Couches.Rapports
<Serializable()> Public Class ClasseECH

    ''' <summary>
    ''' Sorted ascending by every path that fills it; quartiles, bounds and the Min/Max labels all
    ''' index it assuming that order.
    ''' </summary>
    Dim Stat As Base.Variables.MyStat 'Echantillon
    ''' <summary>
    ''' Last error text from the parsing setters; they only ever write it, so a stale message stays
    ''' until Erreur is assigned.
    ''' </summary>
    Dim mErreur As String = ""
    ''' <summary>
    ''' Empirical distribution values indexed 0..mN, with Repart(i) = i/mN and Repart(0) left at 0.
    ''' </summary>
    Dim Repart() As Double
    ''' <summary>
    ''' Histogram heights indexed from 1 by class, with slot 0 left at 0; heights are densities, not
    ''' counts.
    ''' </summary>
    Dim Histo() As Double
    ''' <summary>
    ''' Kernel estimate shifted by one: Epanach(i+1) belongs to TVal(i), and Epanach(0) stays 0.
    ''' </summary>
    Dim Epanach() As Double
    Dim mLoi As Selrazo.Stat.NomLoiProba
    Dim mIsLoi As Boolean = False
    Dim mP1 As Object
    Dim mP2 As Object
    Dim mIsParam As Boolean = False
    ''' <summary>
    ''' Sample size; every loop over TVal uses it as the count, so it must equal TVal.Length.
    ''' </summary>
    Dim mN As Integer = 1000
    Dim mNbCl As Integer = 20
    Dim mClassesHomogenes As Boolean = True
    ''' <summary>
    ''' User class bounds; Nothing selects equal-width classes. When set, index 0 is reserved for
    ''' the lower plot bound.
    ''' </summary>
    Dim mTClasses() As Double

    Dim mq025 As Double
    Dim mq975 As Double


    ''' <summary>
    ''' Mean and variance of the sample, used to clip plot bounds to mean ± 3 standard deviations.
    ''' </summary>
    Dim mMoy As Double
    Dim mVar As Double
    ''' <summary>
    ''' Plot range shared by Histogramme, the three graph builders, Densité and Répartition;
    ''' whichever method wrote it last decides it.
    ''' </summary>
    Dim mDeb As Double
    Dim mFin As Double
    Dim GrTyp As TypeGraphEchantillon

    ''' <summary>
    ''' Kernel name; only the exact strings "Parabolique" and "Gaussien" produce non-zero estimates.
    ''' </summary>
    Dim mNoy As String = "Parabolique"
    ''' <summary>
    ''' Bandwidth, set by Noyau to mN ^ mCste.
    ''' </summary>
    Dim mHi As Object
    ''' <summary>
    ''' First sorted index of the sliding window used by the parabolic kernel.
    ''' </summary>
    Dim mFenDeb As Integer
    ''' <summary>
    ''' Bandwidth exponent. With the default -0.2 and mN = 1000, mHi = 1000^-0.2 ≈ 0.251, so the
    ''' bandwidth depends only on sample size, not on the spread of the values.
    ''' </summary>
    Dim mCste As Object = -0.2


    Sub New(ByVal S As Base.Variables.MyStat)
        'Cette routine crée la classe statistique de variables indicées pour le calcul des modèles
        Echantillon = S
    End Sub

    WriteOnly Property Echantillon As Base.Variables.MyStat
        Set(ByVal value As Base.Variables.MyStat)
            ' Only a reference is kept, and the sort below works on that same TVal array, so the
            ' caller's MyStat ends up sorted too.
            Stat = value
            TriDouble(Stat.TVal)
            ' Mean and variance are taken as already computed on the MyStat. This setter builds
            ' neither Repart nor Histo nor Epanach, so RefaitRepart, RefaitHist and RefaitNoyau
            ' must run before the graphs read them.
            mMoy = value.Moyenne
            mVar = value.Variance
            mN = value.N
            ' Any class count set earlier is reset to 20 when a new sample arrives.
            mNbCl = 20
        End Set
    End Property
    WriteOnly Property Classes As String
        Set(ByVal value As String)
            Dim A() As String
            Dim i As Integer
            ' An empty string only records an error; mTClasses keeps its previous contents.
            If value = "" Then
                mErreur = "Erreur: Les Classes doivent être numériques séparés par des ,"
                Exit Property
            End If
            Try
                ' Values are separated by commas, so decimals must be written with a dot. The dot
                ' is swapped for a comma before CDbl, which therefore parses as intended only
                ' under a culture whose decimal separator is a comma.
                A = Split(value, ",")
                ' Bounds are stored from index 1, and one slot is left at 0 for the plot start
                ' that Histogramme fills later. Example: "1,2.5" gives 0, 1, 2.5.
                ReDim mTClasses(0 To UBound(A) + 1)
                For i = 0 To A.Length - 1
                    mTClasses(i + 1) = CDbl(Replace(A(i), ".", ","))
                Next
            Catch ex As Exception
                ' A non-numeric entry leaves mTClasses already resized, holding the values parsed
                ' before it and zeros after.
                mErreur = "Erreur: Les Classes doivent être numériques séparés par des ,"
            End Try
        End Set
    End Property
    WriteOnly Property ListeParametres As String
        Set(ByVal value As String)
            Dim A() As String
            If value = "" Then
                mErreur = "Erreur: Les paramètres doivent être numériques séparés par des ,"
                Exit Property
            End If
            Try
                ' Only the first two entries are read; a single value leaves mP2 unchanged.
                A = Split(value, ",")
                ' mIsParam is set only after the first value parses.
                mP1 = CDbl(Replace(A(0), ".", ","))
                mIsParam = True
                If UBound(A) > 0 Then
                    mP2 = CDbl(Replace(A(1), ".", ","))
                End If
            Catch ex As Exception
                mErreur = "Erreur: Les paramètres doivent être numériques séparés par des ,"
            End Try
        End Set
    End Property
    Property Erreur() As String
        Get
            Return mErreur
        End Get
        Set(ByVal value As String)
            mErreur = value
        End Set
    End Property
    Property LoiDeProba() As NomLoiProba
        'Cette routine définit la loi de probabilité si on veut générer un échantillon
        Get
            Return mLoi
        End Get
        Set(ByVal value As NomLoiProba)
            mIsLoi = True
            mLoi = value
        End Set
    End Property
    ''' <summary>
    ''' Untyped property: the value is returned as Object and converted with CInt on assignment, so
    ''' non-integral input is rounded.
    ''' </summary>
    Property Taille
        'Cette routine définit la taille de l'échantillon si on veut générer
        Get
            Return mN
        End Get
        Set(ByVal value)
            mN = CInt(value)
        End Set
    End Property
    ''' <summary>
    ''' The stored count is used by GenereLoi; RefaitHist takes its own count instead.
    ''' </summary>
    Property NombreClasses

        Get
            Return mNbCl
        End Get
        Set(ByVal value)
            mClassesHomogenes = True
            mNbCl = CInt(value)
        End Set
    End Property
    Property TypeNoyau As String
        Get
            Return mNoy
        End Get
        Set(ByVal value As String)
            mNoy = value
        End Set
    End Property
    ''' <summary>
    ''' Read by Noyau as the exponent of mN; a negative value makes the bandwidth shrink as the
    ''' sample grows.
    ''' </summary>
    Property ConstanteLissage
        Get
            Return mCste
        End Get
        Set(ByVal value)
            mCste = value
        End Set
    End Property

    ''' <summary>
    ''' First law parameter, passed as Object to the generators and to the density and distribution
    ''' functions. Densité, Répartition and GraphRepart can replace it from the graph parameters.
    ''' </summary>
    Property Param1
        Get
            Return mP1
        End Get
        Set(ByVal Valeur)
            mIsParam = True
            mP1 = Valeur
        End Set
    End Property
    Property Param2
        Get
            Return mP2
        End Get
        Set(ByVal Valeur)
            mP2 = Valeur
        End Set
    End Property

    Public Sub GenereLoi()
        'Génère un échantillon à partir des lois de probabilités existantes
        Dim i As Long
        ' A fresh MyStat replaces any sample set through Echantillon, and TVal receives mN draws
        ' indexed 0..mN-1.
        Stat = New Base.Variables.MyStat
        ReDim Stat.TVal(0 To mN - 1)
        For i = 0 To mN - 1
            ' A law outside the listed cases leaves its draw at 0. One-parameter laws read only
            ' mP1, while UNIF, Gumbel and Cauchy read no parameter.
            Select Case mLoi
                Case Selrazo.Stat.NomLoiProba.UNIF
                    Stat.TVal(i) = RanUni()
                Case Selrazo.Stat.NomLoiProba.Normale
                    Stat.TVal(i) = RanNor(mP1, mP2)
                Case Selrazo.Stat.NomLoiProba.T
                    Stat.TVal(i) = RanT(mP1)
                Case Selrazo.Stat.NomLoiProba.F
                    Stat.TVal(i) = RanF(mP1, mP2)
                Case Selrazo.Stat.NomLoiProba.Khi2
                    Stat.TVal(i) = RanKhi2(mP1)
                Case Selrazo.Stat.NomLoiProba.EXPO
                    Stat.TVal(i) = RanExpo(mP1)
                Case Selrazo.Stat.NomLoiProba.LogNormale
                    Stat.TVal(i) = RanLogNor(mP1, mP2)
                Case Selrazo.Stat.NomLoiProba.Weibull
                    Stat.TVal(i) = RanWeibull(mP1)
                Case Selrazo.Stat.NomLoiProba.Gumbel
                    Stat.TVal(i) = RanGumbel()
                Case Selrazo.Stat.NomLoiProba.Beta1
                    Stat.TVal(i) = RanBeta1(mP1, mP2)
                Case Selrazo.Stat.NomLoiProba.Beta2
                    Stat.TVal(i) = RanBeta2(mP1, mP2)
                Case Selrazo.Stat.NomLoiProba.Gamma
                    Stat.TVal(i) = RanGamma(mP1)
                Case Selrazo.Stat.NomLoiProba.Cauchy
                    Stat.TVal(i) = RanCauchy()
                Case Selrazo.Stat.NomLoiProba.UNID
                    Stat.TVal(i) = RanUnid(mP1)
                Case Selrazo.Stat.NomLoiProba.BERNOUILLI
                    Stat.TVal(i) = RanBernouilli(mP1)
                Case Selrazo.Stat.NomLoiProba.BINOMIALE
                    Stat.TVal(i) = RanBinom(mP1, mP2)

            End Select
        Next
        ' Draws arrive unsorted; sorting must come before Calcule and before the quartile, bound
        ' and cumulative steps that assume ascending order.
        TriDouble(Stat.TVal)

        ' Mean and variance are read back from Stat after Calcule and feed the histogram bounds.
        Stat.Calcule()
        mMoy = Stat.Moyenne
        mVar = Stat.Variance
        ' Order matters: Histogramme sets mDeb/mFin and Histo before the graphs read them, and
        ' Noyau walks the sorted TVal.
        RepartitionEchantillon()
        Histogramme(mNbCl)
        Noyau()
        ' The three bitmaps are built and discarded here. GraphRepart and BoiteaMoustache each
        ' rewrite mDeb/mFin, so the histogram drawn last uses the box-plot range, q1 - 2·IQR to q3
        ' + 2·IQR.
        VBGraph(TypeGraphEchantillon.Fonction_De_Répartition, New Size(200, 200), New MyRapportBoxPlot.MyParamGraph)
        VBGraph(TypeGraphEchantillon.Boite_a_Moustaches, New Size(200, 200), New MyRapportBoxPlot.MyParamGraph)
        VBGraph(TypeGraphEchantillon.Histogramme, New Size(200, 200), New MyRapportBoxPlot.MyParamGraph)
    End Sub
    ''' <summary>
    ''' Insertion sort in place: each new element is swapped leftwards while it is smaller than its
    ''' neighbour, stopping after it reaches slot 0. Example: 3,1,2 becomes 1,3,2 at i = 1, then
    ''' 1,2,3 at i = 2. Arrays with fewer than two elements are left untouched.
    ''' </summary>
    Sub TriDouble(ByRef U() As Double)
        Dim i As Integer
        Dim j As Integer
        Dim memo As Double

        For i = 1 To U.Length - 1
            j = i
            ' Equal values stop the shift, so duplicates keep their relative order.
            While U(j) < U(j - 1)
                memo = U(j - 1)
                U(j - 1) = U(j)
                U(j) = memo
                If j = 1 Then Exit While
                j = j - 1
            End While
            If U(1) < U(0) Then
                memo = U(0)
                U(0) = U(1)
                U(1) = memo
                j = j - 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Public entry points that rebuild one derived array after the sample or the settings change;
    ''' they draw nothing.
    ''' </summary>
    Sub RefaitRepart()
        RepartitionEchantillon()
    End Sub
    Sub RefaitHist(ByVal NbCla As Integer)
        Histogramme(NbCla)
    End Sub
    Sub RefaitNoyau()
        Noyau()
    End Sub
    Private Sub RepartitionEchantillon()
        'Calcule la fonction de répartition de l'échantillon
        Dim i As Integer
        ' Builds Repart(i) = i/mN by running sums; for mN = 4 the array is 0, 0.25, 0.5, 0.75, 1.
        ' The result depends only on mN, not on the values.
        ReDim Repart(0 To mN)

        Repart(1) = 1 / mN
        For i = 2 To mN
            Repart(i) = Repart(i - 1) + 1 / mN
        Next
    End Sub
    Private Sub Histogramme(ByVal NbCla As Integer)
        'Calcule l'histogramme des fréquences de l'échantillons sur NbCla classes
        Dim i, j As Integer
        Dim Pas As Double, Limite As Double
        ' The range starts at the sample minimum and maximum (TVal is sorted), each clipped to
        ' mean ± 3 standard deviations. Example: mean 10, variance 4 and values from 1 to 20 give
        ' mDeb = 4 and mFin = 16.
        mDeb = Stat.TVal(0)
        If Stat.TVal(0) < mMoy - 3 * Sqrt(mVar) Then mDeb = mMoy - 3 * Sqrt(mVar)
        mFin = Stat.TVal(mN - 1)
        If Stat.TVal(mN - 1) > mMoy + 3 * Sqrt(mVar) Then mFin = mMoy + 3 * Sqrt(mVar)
        ' For the F law the upper bound is replaced, without clipping, by the value Quartile
        ' returns at 0.5 plus three times that value. This line calls the unqualified Quartile,
        ' while the other lines call Stats.Quartile.
        If mLoi = NomLoiProba.F Then mFin = Quartile(Stat.TVal, 0.5) + 3 * Stats.Quartile(Stat.TVal, 0.5)
        ' For the T and normal laws each side is clipped further, to the mean minus three times
        ' the gap between the 0.5 and 0.25 values, and to the mean plus three times the gap
        ' between the 0.75 and 0.5 values.
        If mLoi = NomLoiProba.T Or mLoi = NomLoiProba.Normale Then
            If mDeb < mMoy - 3 * (Stats.Quartile(Stat.TVal, 0.5) - Stats.Quartile(Stat.TVal, 0.25)) Then mDeb = mMoy - 3 * (Stats.Quartile(Stat.TVal, 0.5) - Stats.Quartile(Stat.TVal, 0.25))
            If mFin > mMoy + 3 * (Stats.Quartile(Stat.TVal, 0.75) - Stats.Quartile(Stat.TVal, 0.5)) Then mFin = mMoy + 3 * (Stats.Quartile(Stat.TVal, 0.75) - Stats.Quartile(Stat.TVal, 0.5))
        End If

        ' Equal-width classes: class j ends at Limite, and each value adds 1/(mN·Pas), so a bar's
        ' area equals the share of the sample in it. Example: mN = 100, Pas = 0.5 and ten values
        ' in a class give a height of 10/(100·0.5) = 0.2.
        If mTClasses Is Nothing Then
            ReDim Histo(NbCla)
            Pas = (mFin - mDeb) / NbCla
            Limite = mDeb + Pas
            j = 1
            ' Relies on TVal being sorted: values are walked once while Limite only moves up. A
            ' value past Limite advances j by just one class.
            For i = 0 To mN - 1
                If Stat.TVal(i) < Limite Then
                    Histo(j) = Histo(j) + 1 / (mN * Pas)
                ElseIf j < NbCla Then
                    j = j + 1
                    Limite = Limite + Pas
                    Histo(j) = Histo(j) + 1 / (mN * Pas)
                ElseIf j = NbCla And Stat.TVal(i) > mFin Then
                    ' In the last class, a value above mFin is added and the walk stops. Values
                    ' below mDeb were counted in class 1, because they are below its limit, so
                    ' class 1 is zeroed when mDeb lies above the sample minimum.
                    Histo(j) = Histo(j) + 1 / (mN * Pas)
                    If mDeb > Stat.TVal(0) Then Histo(1) = 0
                    Exit For
                End If
            Next
        Else

            ' The user bounds are framed by the plot range: index 0 becomes mDeb, and a new last
            ' slot gets mFin. Example: bounds 1 and 2.5 with mDeb = 0.2 and mFin = 4 give 0.2, 1,
            ' 2.5, 4, which is three classes, and Histo is sized to match.
            ReDim Preserve mTClasses(0 To UBound(mTClasses) + 1)
            mTClasses(UBound(mTClasses)) = mFin
            mTClasses(0) = mDeb
            ReDim Histo(UBound(mTClasses))


            Limite = mTClasses(1)
            ' Widths differ per class, so each value is divided by its own class width to keep the
            ' bars as densities.
            Pas = mTClasses(1) - mTClasses(0)

            j = 1
            For i = 0 To mN - 1
                If Stat.TVal(i) < Limite Then
                    Histo(j) = Histo(j) + 1 / (mN * Pas)
                ElseIf j < UBound(mTClasses) Then
                    j = j + 1
                    Limite = mTClasses(j)
                    Pas = mTClasses(j) - mTClasses(j - 1)
                    Histo(j) = Histo(j) + 1 / (mN * Pas)

                ElseIf j = UBound(mTClasses) And Stat.TVal(i) > mFin Then
                    ' In the last class the weight (mN - i + 1)/(mN·Pas) is added in one step and
                    ' the walk stops, with the same first-class reset as above.
                    Histo(j) = Histo(j) + (mN - i + 1) / (mN * Pas)
                    If mDeb > Stat.TVal(0) Then Histo(1) = 0
                    Exit For
                End If
            Next
        End If

    End Sub
    Private Sub Noyau()
        'Calcule la densité de Noyau
        Dim i, j As Integer

        Dim u, X As Double

        ' Estimates f(x_i) = Σ K((x_i - x_j)/h) / (mN·h) at each sorted value and stores it at
        ' Epanach(i+1), with h = mN ^ mCste. The window start is reset to 1 on every run.
        ReDim Epanach(0 To mN)
        mFenDeb = 1
        mHi = mN ^ mCste



        ' Any other mNoy leaves every estimate at 0.
        Select Case mNoy
            Case "Gaussien"
                ' Gaussian: the sum starts from index 0 for each point. It stops once j > i and
                ' exp(-u²/2) < 0.005, that is |u| above about 3.26, because later sorted values
                ' only lie farther away.
                For i = 0 To mN - 1
                    X = Stat.TVal(i)
                    For j = 0 To mN - 1
                        u = (X - Stat.TVal(j)) / mHi
                        Epanach(i + 1) = Epanach(i + 1) + FK(u)
                        If Math.Exp(-u ^ 2 / 2) < 0.005 And j > i Then Exit For
                    Next
                    ' Dividing by mN·h turns the kernel sum into a density.
                    Epanach(i + 1) = Epanach(i + 1) / (mN * mHi)
                    If i < mN - 1 Then
                        Do While Math.Exp(-((Stat.TVal(i + 1) - Stat.TVal(mFenDeb)) / mHi) ^ 2 / 2) < 0.0001
                            mFenDeb += 1
                        Loop
                    End If
                Next
            Case "Parabolique"
                ' Parabolic: the sum runs from the window start mFenDeb and stops at the first |u|
                ' above √5, outside the kernel's support. The window keeps the left end within
                ' reach, so the stop happens once the values pass √5 bandwidths above x.
                For i = 0 To mN - 1
                    X = Stat.TVal(i)
                    For j = mFenDeb To mN - 1
                        u = (X - Stat.TVal(j)) / mHi

                        Epanach(i + 1) = Epanach(i + 1) + FK(u)
                        If Math.Abs(u) > Sqrt(5) Then Exit For
                    Next
                    Epanach(i + 1) = Epanach(i + 1) / (mN * mHi)
                    ' Before the next point, mFenDeb moves past values more than √5 bandwidths
                    ' below it. It stops at i + 1 at the latest, because that value gives a
                    ' distance of 0.
                    If i < mN - 1 Then
                        Do While Math.Abs((Stat.TVal(i + 1) - Stat.TVal(mFenDeb)) / mHi) > Sqrt(5)
                            mFenDeb = mFenDeb + 1
                        Loop
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' The parabolic kernel 3/(4√5)·(1 - u²/5) on |u| &lt; √5 integrates to 1 and peaks at about
    ''' 0.335 for u = 0. The Gaussian kernel is the standard normal density, and any other name
    ''' returns 0.
    ''' </summary>
    Private Function FK(ByVal ui As Double) As Double
        Dim Res As Double
        Res = 0
        If mNoy = "Parabolique" Then
            If Math.Abs(ui) < Sqrt(5) Then Res = 3 / (4 * Sqrt(5)) * (1 - (ui ^ 2) / 5)
        End If
        If mNoy = "Gaussien" Then
            Res = 1 / Math.Sqrt(2 * Math.PI) * Math.Exp(-ui ^ 2 / 2)
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Theoretical density of the current law and parameters, sampled by Densité.
    ''' </summary>
    Private Function fx(ByVal xi) As Double
        Dim Res As Double

        Res = FonctionsDensité(xi, mLoi, mP1, mP2)

        Return Res
    End Function

    ''' <summary>
    ''' Theoretical distribution function sampled by Répartition. Laws not listed here, such as
    ''' LogNormale, Gamma or the Beta laws, give 0 at every point.
    ''' </summary>
    Private Function Fy(ByVal xi) As Double
        Dim Res As Double

        Select Case mLoi
            Case Selrazo.Stat.NomLoiProba.UNIF, Selrazo.Stat.NomLoiProba.EXPO, Selrazo.Stat.NomLoiProba.Gumbel, Selrazo.Stat.NomLoiProba.Normale, Selrazo.Stat.NomLoiProba.Weibull, Selrazo.Stat.NomLoiProba.Cauchy
                Res = FonctionsDeRépart(xi, mLoi, mP1, mP2)
            ' Below mP1 the value comes from ProbN at the point mirrored about mP1, 2·mP1 - x,
            ' taken as a complement.
            Case Selrazo.Stat.NomLoiProba.BINOMIALE
                If xi >= Val(mP1) Then
                    Res = ProbN(xi, mP1, mP2)
                Else
                    Res = (1 - ProbN(2 * mP1 - xi, mP1, mP2))
                End If
            Case Selrazo.Stat.NomLoiProba.F
                Res = (ProbF(xi, mP1, mP2))
            ' A negative x uses the mirror about 0: 1 - ProbT(-x).
            Case Selrazo.Stat.NomLoiProba.T
                If xi >= 0 Then

                    Res = (ProbT(xi, mP1))
                Else
                    Res = (1 - ProbT(-xi, mP1))
                End If
            Case Selrazo.Stat.NomLoiProba.Khi2
                Res = (ProbKhi2(xi, mP1))

        End Select
        Return Res
    End Function

    ''' <summary>
    ''' Records the requested type and builds one bitmap. Any exception during drawing, such as
    ''' reading Repart or Histo before they are built, is swallowed and Nothing is returned, as it
    ''' also is for an unknown type.
    ''' </summary>
    Public Function VBGraph(ByVal GTyp As TypeGraphEchantillon, ByVal S As Size, ByVal GrParams As MyRapportBoxPlot.MyParamGraph) As Bitmap
        GrTyp = GTyp
        If GTyp = TypeGraphEchantillon.Fonction_De_Répartition Then
            Try
                Return GraphRepart(S, GrParams)
            Catch ex As Exception
                Return Nothing
            End Try

        ElseIf GTyp = TypeGraphEchantillon.Boite_a_Moustaches Then
            Try
                Return BoiteaMoustache(S, GrParams)
            Catch ex As Exception
                Return Nothing
            End Try


        ElseIf GTyp = TypeGraphEchantillon.Histogramme Then
            Try
                Return GraphHisto(S, GrParams)
            Catch ex As Exception
                Return Nothing
            End Try

        Else
            Return Nothing

        End If
    End Function
    ''' <summary>
    ''' Draws Histo as bars over mDeb..mFin, optionally adds reference lines and the law's density
    ''' curve, and returns the bitmap.
    ''' </summary>
    Private Function GraphHisto(ByVal S As Size, ByVal GrParams As MyRapportBoxPlot.MyParamGraph) As Bitmap
        Dim MyGr As New MyGraph

        Dim Pas As Single, Limite As Single

        Dim i As Integer
        Dim x As ArrayList
        Dim Y As ArrayList
        Dim z As ArrayList
        Dim Ba As MyBarre
        Dim B As ArrayList
        Dim T As ArrayList
        Dim V As ArrayList
        Dim W As ArrayList
        Dim Bar As MyBarre

        Dim Bm As Bitmap
        Dim C As MyCadre
        MyGr.BMP_WIDTH = S.Width
        MyGr.BMP_HEIGHT = S.Height
        MyGr.Clear()
        C = New MyCadre(MyGr, GrParams.Cadre)
        MyGr.Cadre(C)
        ' The vertical range adds 10% of the tallest bar above it and below zero. Example: a
        ' tallest bar of 0.4 gives -0.04 to 0.44.
        MyGr.InitMinMax(mDeb, -0.1 * max(Histo), mFin, max(Histo) + 0.1 * max(Histo))
        MyGr.Axes()
        If mTClasses Is Nothing Then
            ' Uses GrParams.NbClasses rather than the count Histogramme used. Both must match, or
            ' the bar widths differ from the classes, or Histo is indexed past its end.
            Pas = (mFin - mDeb) / GrParams.NbClasses
            Limite = mDeb
            Y = New ArrayList
            z = New ArrayList
            x = New ArrayList
            For i = 1 To GrParams.NbClasses
                ' Each bar is placed by its left edge, Limite; the height series and the label
                ' series both carry the density.
                Y.Add(Limite)
                z.Add(Histo(i))
                x.Add(Histo(i))
                Limite = Limite + Pas
            Next

            Ba = New MyBarre(GrParams.Barres)
            Ba.Groupe = 1
            Ba.mIsSchema = False
            Ba.Width = Pas
            Ba.IsSchema = False
            Ba.mSeries.Clear()
            Ba.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Y)
            Ba.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0.0 %", "", z))
            If GrParams.IsText Then
                Ba.mSeries.mLabel = New MySerie("LABEL", Parseur.MyVariable.TypeDeVariable.[Double], "0.0 %", "", x)
            End If
            MyGr.AddItem(Ba)
        Else
            ' User classes: one bar item per class, each with its own group, its left bound, its
            ' height and a BOUNDS series that carries the class width.
            For i = 1 To mTClasses.Length - 1
                W = New ArrayList 'Bornes
                V = New ArrayList
                T = New ArrayList
                B = New ArrayList 'Hauteur
                W.Add(mTClasses(i - 1))
                B.Add(Histo(i))
                T.Add(mTClasses(i) - mTClasses(i - 1))
                V.Add(Histo(i))
                Bar = New MyBarre(GrParams.Barres)
                Bar.Groupe = i
                Bar.mIsSchema = False
                Bar.mSeries.Clear()
                Bar.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", W)
                Bar.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0.0 %", "", B))
                Bar.mSeries.mBounds = New MySerie("BOUNDS", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", T)
                If GrParams.IsText Then
                    Bar.mSeries.mLabel = New MySerie("LABEL", Parseur.MyVariable.TypeDeVariable.[Double], "0.0 %", "", V)
                End If

                MyGr.AddItem(Bar)
            Next
        End If
        ' Densité, when requested, replaces mLoi, mP1 and mP2 from GrParams, and they stay changed
        ' afterwards.
        TraitementReferencesVerticales(MyGr, GrParams)
        If GrParams.IsDensite = True Then Densité(MyGr, GrParams)
        MyGr.ReDraw()

        Bm = MyGr.getBitmap(MyGr.BMP_WIDTH, MyGr.BMP_HEIGHT)
        ' The resolution comes from the map configuration. The MyGraph is disposed after the
        ' bitmap is taken, so only the bitmap outlives the call.
        Bm.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        MyGr.Dispose()
        Return Bm
    End Function
    ''' <summary>
    ''' Draws the empirical distribution function as a staircase, optionally over the theoretical
    ''' one, and returns the bitmap.
    ''' </summary>
    Private Function GraphRepart(ByVal S As Size, ByVal GrParams As MyRapportBoxPlot.MyParamGraph) As Bitmap

        Dim MyGr As New MyGraph
        Dim i As Integer


        Dim Bm As Bitmap
        Dim L As MyLigne
        Dim C As MyCadre
        Dim xl As ArrayList
        Dim yl As ArrayList
        MyGr.BMP_WIDTH = S.Width
        MyGr.BMP_HEIGHT = S.Height

        ' Recomputes mDeb/mFin as Histogramme does but without the T and normal quartile clipping,
        ' which overwrites the range the histogram graph uses.
        mDeb = Stat.TVal(0)
        If Stat.TVal(0) < mMoy - 3 * Sqrt(mVar) Then mDeb = mMoy - 3 * Sqrt(mVar)
        mFin = Stat.TVal(mN - 1)
        If Stat.TVal(mN - 1) > mMoy + 3 * Sqrt(mVar) Then mFin = mMoy + 3 * Sqrt(mVar)
        If mLoi = NomLoiProba.F Then mFin = Stats.Quartile(Stat.TVal, 0.5) + 3 * Quartile(Stat.TVal, 0.5)
        MyGr.Clear()
        C = New MyCadre(MyGr, GrParams.Cadre)
        MyGr.Cadre(C)
        ' The vertical range runs from -0.2 to the last cumulative value, which is 1.
        MyGr.InitMinMax(mDeb, -0.2, mFin, Repart(Repart.Length - 1))
        ' When a density is requested, the law fields are replaced by the graph parameters before
        ' the theoretical curve is added.
        If GrParams.IsDensite = True Then
            mLoi = GrParams.Loi
            mP1 = GrParams.ParamLoi1
            mP2 = GrParams.ParamLoi2
            Répartition(MyGr, GrParams)
        End If

        MyGr.Axes()

        L = New MyLigne(GrParams.Trait)
        L.Groupe = 1
        L.mIsSchema = False
        L.mIsPoint = False
        xl = New ArrayList
        yl = New ArrayList

        ' Each value in range adds a vertical step at x = TVal(i), from Repart(i-1) to Repart(i);
        ' joined as one line, these form the staircase. Example: values 1, 2, 3, 4 give
        ' (2,0)-(2,0.25), (3,0.25)-(3,0.5) and (4,0.5)-(4,0.75). TVal(0) and Repart(mN) are never
        ' drawn.
        For i = 1 To Repart.Length - 1
            If Stat.TVal.Length > i Then
                If Stat.TVal(i) <= mFin AndAlso Stat.TVal(i) >= mDeb Then
                    xl.Add(Stat.TVal(i))
                    xl.Add(Stat.TVal(i))
                    yl.Add(Repart(i - 1))
                    yl.Add(Repart(i))
                End If
            End If
        Next
        L.mSeries.mX.Clear()

        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", xl)

        L.mSeries.mSeries.Clear()
        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", yl))
        MyGr.AddItem(L)

        TraitementReferencesVerticales(MyGr, GrParams)
        MyGr.ReDraw()
        Bm = MyGr.getBitmap(MyGr.BMP_WIDTH, MyGr.BMP_HEIGHT)
        Bm.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        MyGr.Dispose()
        Return Bm

    End Function
    ''' <summary>
    ''' Draws a box plot: a box from q1 to q3, a median line, whiskers of 1.5·IQR with caps, and
    ''' diamonds at the clipped extremes and at the values beyond the whiskers.
    ''' </summary>
    Private Function BoiteaMoustache(ByVal S As Size, ByVal GrParams As MyRapportBoxPlot.MyParamGraph) As Bitmap

        ' The quartiles are held as Single, so they lose precision relative to TVal.
        Dim q(3) As Single
        Dim i As Integer
        Dim Y As ArrayList
        Dim X As ArrayList
        Dim z As ArrayList
        Dim Bar As MyBarre
        Dim L As MyLigne
        Dim Po As Graph.MyPoint
        Dim Bm As Bitmap
        Dim CA As MyCadre
        Dim V1, V2 As Single
        Dim MyGr As New MyGraph

        MyGr.BMP_WIDTH = S.Width
        MyGr.BMP_HEIGHT = S.Height
        q(1) = Stats.Quartile(Stat.TVal, 0.25)
        q(2) = Stats.Quartile(Stat.TVal, 0.5)
        q(3) = Stats.Quartile(Stat.TVal, 0.75)
        ' Sets the shared range to two IQR beyond each quartile, then clips it to the sample
        ' extremes for the axes. Example: q1 = 2, q2 = 3 and q3 = 5 give IQR 3, mDeb = -4, mFin =
        ' 11, and whisker ends at 0.5 and 9.5.
        mDeb = q(1) - (q(3) - q(1)) * 2
        mFin = q(3) + (q(3) - q(1)) * 2
        V1 = mDeb
        V2 = mFin
        If V1 < Stat.Min Then V1 = Stat.Min
        If Stat.Max < V2 Then V2 = Stat.Max
        MyGr.Clear()
        CA = New MyCadre(MyGr, GrParams.Cadre)
        MyGr.Cadre(CA)
        ' The box is drawn around 0 on a fixed -1..1 cross axis, and the value axis gets 10%
        ' padding beyond V1..V2. The vertical and horizontal layouts swap the X and Y roles.
        If GrParams.IsVerticaleBox Then
            MyGr.InitMinMax(-1, V1 - 0.1 * (V2 - V1), 1, V2 + 0.1 * (V2 - V1))
        Else
            MyGr.InitMinMax(V1 - 0.1 * (V2 - V1), -1, V2 + 0.1 * (V2 - V1), 1)
        End If
        MyGr.Axes()
        Bar = New MyBarre(GrParams.Barres)
        Bar.Groupe = 1
        X = New ArrayList
        z = New ArrayList
        Y = New ArrayList
        ' Vertical: the box starts at x = -0.4, is 0.8 wide and has height q3 - q1. Horizontal: it
        ' starts at q1, runs q3 - q1 long and is 0.8 thick.
        If GrParams.IsVerticaleBox Then
            X.Add(-0.4)
            Y.Add(0.8)
            z.Add(q(3) - q(1))
        Else
            X.Add(q(1))
            z.Add(0.8)
            Y.Add(q(3) - q(1))
        End If
        Bar.mSeries.Clear()
        Bar.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        Bar.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))
        Bar.mSeries.mBounds = New MySerie("WIDTH", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Y)

        MyGr.AddItem(Bar)
        ''Ligne du milieu

        L = New MyLigne(GrParams.Trait)
        L.Groupe = 1
        ' The median line spans the full box width, -0.4 to 0.4, at q2.
        X.Clear()
        z.Clear()
        If GrParams.IsVerticaleBox Then
            X.Add(-0.4)
            X.Add(0.4)
            z.Add(q(2))
            z.Add(q(2))
        Else

            X.Add(q(2))
            X.Add(q(2))
            z.Add(-0.4)
            z.Add(0.4)
        End If
        L.mSeries.Clear()
        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)

        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))

        MyGr.AddItem(L)
        ''Ligne du haut
        L = New MyLigne(GrParams.Trait)
        L.Groupe = 2
        X.Clear()
        z.Clear()
        ' Whiskers are fixed at 1.5·IQR from the box; they are not shortened to the farthest value
        ' inside that limit.
        If GrParams.IsVerticaleBox Then
            X.Add(0)
            X.Add(0)
            z.Add(q(3))
            z.Add(q(3) + 1.5 * (q(3) - q(1)))
        Else
            z.Add(0)
            z.Add(0)
            X.Add(q(3))
            X.Add(q(3) + 1.5 * (q(3) - q(1)))
        End If
        L.mSeries.Clear()
        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)

        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))

        MyGr.AddItem(L)
        ''Ligne du bas
        L = New MyLigne(GrParams.Trait)
        L.Groupe = 3
        X.Clear()
        z.Clear()
        If GrParams.IsVerticaleBox Then
            X.Add(0)
            X.Add(0)
            z.Add(q(1))
            z.Add(q(1) - 1.5 * (q(3) - q(1)))
        Else
            z.Add(0)
            z.Add(0)
            X.Add(q(1))
            X.Add(q(1) - 1.5 * (q(3) - q(1)))
        End If
        L.mSeries.Clear()
        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))

        MyGr.AddItem(L)
        ''Ligne du dessus segment
        L = New MyLigne(GrParams.Trait)
        L.Groupe = 4
        X.Clear()
        z.Clear()
        If GrParams.IsVerticaleBox Then
            X.Add(-0.1)
            X.Add(0.1)
            z.Add(q(3) + 1.5 * (q(3) - q(1)))
            z.Add(q(3) + 1.5 * (q(3) - q(1)))
        Else
            z.Add(-0.1)
            z.Add(0.1)
            X.Add(q(3) + 1.5 * (q(3) - q(1)))
            X.Add(q(3) + 1.5 * (q(3) - q(1)))

        End If
        L.mSeries.Clear()
        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))

        MyGr.AddItem(L)
        ''ligne du bas segment
        L = New MyLigne(GrParams.Trait)
        L.Groupe = 5
        X.Clear()
        z.Clear()
        If GrParams.IsVerticaleBox Then
            X.Add(-0.1)
            X.Add(0.1)
            z.Add(q(1) - 1.5 * (q(3) - q(1)))
            z.Add(q(1) - 1.5 * (q(3) - q(1)))
        Else
            z.Add(-0.1)
            z.Add(0.1)
            X.Add(q(1) - 1.5 * (q(3) - q(1)))
            X.Add(q(1) - 1.5 * (q(3) - q(1)))
        End If
        L.mSeries.Clear()
        L.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        L.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))

        MyGr.AddItem(L)
        Po = New Graph.MyPoint
        X.Clear()
        z.Clear()
        ' The first two points mark the clipped minimum V1 and maximum V2. After them, every value
        ' outside the 1.5·IQR fences is added as an outlier, all on the centre line.
        If GrParams.IsVerticaleBox Then
            X.Add(0)
            X.Add(0)
            z.Add(V1)
            z.Add(V2)
            For i = 0 To Stat.TVal.Length - 1
                If Stat.TVal(i) < q(1) - 1.5 * (q(3) - q(1)) Or Stat.TVal(i) > q(3) + 1.5 * (q(3) - q(1)) Then
                    X.Add(0)
                    z.Add(Stat.TVal(i))
                End If
            Next
        Else
            z.Add(0)
            z.Add(0)
            X.Add(V1)
            X.Add(V2)
            For i = 0 To Stat.TVal.Length - 1
                If Stat.TVal(i) < q(1) - 1.5 * (q(3) - q(1)) Or Stat.TVal(i) > q(3) + 1.5 * (q(3) - q(1)) Then
                    z.Add(0)
                    X.Add(Stat.TVal(i))
                End If
            Next
        End If
        Po.Groupe = 1
        ' Diamonds 10 units across, centred on each point.
        Po.Puce.Bounds = New Rectangle(-5, -5, 10, 10)

        Po.Puce.Puce = Selrazo.Utilities.Dessin.MyPuce.TypeDePuce.Diamant

        Po.mSeries.Clear()
        Po.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        Po.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", z))
        MyGr.AddItem(Po)
        ' The Min and Max labels sit at the clipped V1 and V2 but show the true first and last
        ' sorted values, which differ from V1 and V2 when the extremes lie beyond two IQR.
        If GrParams.IsText Then
            If GrParams.IsVerticaleBox = True Then
                MyGr.AddLabel(0, q(2), "Q2= " & Format(q(2), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(0, q(1), "Q1= " & Format(q(1), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(0, q(3), "Q3= " & Format(q(3), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(0, V2, "Max= " & Format(Stat.TVal(mN - 1), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(0, V1, "Min= " & Format(Stat.TVal(0), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
            Else
                MyGr.AddLabel(q(2), 0, "Q2= " & Format(q(2), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)

                MyGr.AddLabel(q(1), 0, "Q1= " & Format(q(1), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(q(3), 0, "Q3= " & Format(q(3), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(V2, 0, "Max= " & Format(Stat.TVal(mN - 1), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)
                MyGr.AddLabel(V1, 0, "Min= " & Format(Stat.TVal(0), GrParams.FormatValeur), "", GrParams.CouleurPolice, 1, GrParams.F, Color.Transparent, 0)

            End If
        End If
        MyGr.ReDraw()
        Bm = MyGr.getBitmap(MyGr.BMP_WIDTH, MyGr.BMP_HEIGHT)
        Bm.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        MyGr.Dispose()
        Return Bm

    End Function
    ''' <summary>
    ''' Adds reference lines from ListeHRef. The text returned by Stat.GetTexte is split on ";", and
    ''' each numeric entry is passed to AxeY and, when text is on, labelled at that x. Empty and
    ''' non-numeric entries are skipped, and callers ignore the return value.
    ''' </summary>
    Private Function TraitementReferencesVerticales(ByVal MyGr As MyGraph, ByVal GRParams As MyRapportBoxPlot.MyParamGraph)
        If GRParams.ListeHRef = "" Then Exit Function
        Dim Rp As String = Stat.GetTexte(GRParams.ListeHRef)
        If Rp = Nothing Then Exit Function
        Dim Liste() As String = Rp.Split(";")
        Dim j As Integer
        For j = 0 To Liste.Length - 1
            If Liste(j) <> Nothing Then
                ' The dot is replaced by a comma, which relies on the same comma-decimal culture
                ' as the parsing setters.
                Dim S As String = CStr(Liste(j)).Replace(".", ",")
                If IsNumeric(S) Then
                    Dim Valeur As Double = CDbl(S)
                    MyGr.AxeY(0, Valeur)
                    If GRParams.IsText Then MyGr.AddLabel(CSng(Valeur), 0, Format(Valeur, GRParams.FormatValeur), "", GRParams.CouleurPolice, 2, GRParams.F.Name, GRParams.F.Size, CShort(GRParams.F.Bold), CShort(GRParams.F.Italic), Color.Transparent, 0)
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Adds the kernel estimate as an orange spline with tension 0.5. It keeps only the indices i
    ''' &gt; 1 where both Epanach(i) and Epanach(i-1) exceed 0.01, and pairs each with TVal(i).
    ''' </summary>
    Private Sub GraphNoyau(ByVal MyGr As MyGraph)
        Dim i As Integer
        Dim Sp As MySpline
        Dim X As ArrayList
        Dim Y As ArrayList

        Sp = New MySpline

        Sp.Groupe = 1
        Sp.Bord.IsBord = True
        Sp.Bord.Color1 = Color.Orange
        Sp.mBack.Interieur.IsBack = False
        Sp.Tension = 0.5
        Sp.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        Sp.mIsSchema = False
        Sp.mIsPoint = False
        X = New ArrayList
        Y = New ArrayList
        For i = 1 To mN
            If Epanach(i) > 0.01 And Epanach(i - 1) > 0.01 Then
                If i > 1 Then X.Add(Stat.TVal(i))
                If i > 1 Then Y.Add(Epanach(i))
            End If
        Next
        Sp.mSeries.Clear()
        Sp.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        Sp.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Y))
        MyGr.AddItem(Sp)
    End Sub

    ''' <summary>
    ''' Samples the theoretical density at 1001 evenly spaced points from mDeb to mFin, with step
    ''' (mFin - mDeb)/1000, and adds them as a spline in group 2. Example: a range of 0..10 gives a
    ''' step of 0.01.
    ''' </summary>
    Sub Densité(ByVal MyGr As MyGraph, ByVal GrParams As MyRapportBoxPlot.MyParamGraph)
        Dim i As Integer, Pas As Single, Limite As Single

        Dim Y As ArrayList
        Dim X As ArrayList
        Dim Sp As MySpline

        ' The step and the position are Single, so rounding accumulates over the 1000 additions,
        ' and the last x can miss mFin slightly.
        Pas = (mFin - mDeb) / 1000
        Limite = mDeb
        mP1 = GrParams.ParamLoi1
        mP2 = GrParams.ParamLoi2
        mLoi = GrParams.Loi
        Sp = New MySpline(GrParams.SplineLoi)
        Sp.Groupe = 2
        Sp.mIsSchema = False

        Sp.mIsPoint = False
        Sp.Groupe = 2
        X = New ArrayList
        Y = New ArrayList
        For i = 0 To 1000
            Dim Valeury As Single
            Valeury = fx(Limite)
            X.Add(Limite)
            Y.Add(Valeury)
            Limite = Limite + Pas
        Next
        Sp.mSeries.Clear()
        Sp.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        Sp.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Y))
        MyGr.AddItem(Sp)

    End Sub
    ''' <summary>
    ''' Same sampling as Densité but with the distribution function Fy, in group 3. It too
    ''' overwrites mLoi, mP1 and mP2, and they stay changed after the call.
    ''' </summary>
    Sub Répartition(ByVal MyGr As MyGraph, ByVal GrParams As MyRapportBoxPlot.MyParamGraph)
        Dim i As Integer, Pas As Single, Limite As Single
        Dim Sp As MySpline

        Pas = (mFin - mDeb) / 1000
        Limite = mDeb
        Sp = New MySpline(GrParams.SplineLoi)
        Sp.Groupe = 3
        Sp.mIsSchema = False
        Sp.mIsPoint = False
        Dim X As ArrayList
        Dim Y As ArrayList
        X = New ArrayList
        Y = New ArrayList
        mP1 = GrParams.ParamLoi1
        mP2 = GrParams.ParamLoi2
        mLoi = GrParams.Loi
        For i = 0 To 1000
            Dim Valeury As Single
            Valeury = Fy(Limite)

            X.Add(Limite)
            Y.Add(Valeury)
            Limite = Limite + Pas
        Next
        Sp.mSeries.Clear()
        Sp.mSeries.mX = New MySerie("X", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", X)
        Sp.mSeries.mSeries.Add(New MySerie("Y", Parseur.MyVariable.TypeDeVariable.[Double], "0", "", Y))
        MyGr.AddItem(Sp)

    End Sub
    ''' <summary>
    ''' Largest element of V, which must not be empty. For Histo, slot 0 is 0, so the result is
    ''' never below 0.
    ''' </summary>
    Private Function max(ByVal V() As Double) As Double
        Dim i As Integer
        Dim Res As Double = V(0)
        For i = 1 To V.Length - 1
            If V(i) > Res Then Res = V(i)
        Next
        Return Res
    End Function

    ''' <summary>
    ''' Mean recomputed from TVal over mN values, independently of mMoy.
    ''' </summary>
    Private Function Moyenne() As Double
        Dim i As Integer
        Dim Res As Double = 0
        For i = 0 To mN - 1
            Res += Stat.TVal(i)
        Next
        Res /= mN
        Return Res
    End Function
    ''' <summary>
    ''' Central moment divided by mN (population form). Example: values 1, 2, 3 have mean 2 and
    ''' Moment(2) = (1 + 0 + 1)/3 ≈ 0.667.
    ''' </summary>
    Private Function Moment(ByVal ordre As Integer) As Double
        'Cette fonctionc calcule le moment d'ordre n du tableau des mValeurs
        Dim i As Integer
        Dim Res = Moyenne()
        Dim s As Double = 0
        For i = 0 To mN - 1
            s = s + ((Stat.TVal(i) - Res) ^ ordre)
        Next
        s = s / mN
        Moment = s
    End Function
    Private Function Variance() As Double
        'Cette fonction calcule la variance du tableau des mValeurs
        Dim Res As Double
        Res = Moment(2)
        Return Res
    End Function


    Private Function EcartType() As Double
        Dim Res As Double
        Res = Math.Sqrt(Variance)
        Return Res
    End Function

    ''' <summary>
    ''' Third central moment over σ³; a constant sample makes σ = 0 and the result NaN.
    ''' </summary>
    Private Function Skewness() As Double
        'Cette fonction calcule l'asymétrie sur les mValeurs
        Dim Res As Double
        Res = Moment(3) / (Math.Pow(EcartType, 3))
        Return Res
    End Function
    ''' <summary>
    ''' Fourth central moment over σ⁴ without subtracting 3, so a normal sample gives about 3.
    ''' </summary>
    Private Function Kurtosis() As Double
        'Cette fonction calcule l'aplatissement sur les mValeurs
        Dim Res As Double
        Res = Moment(4) / (Math.Pow(EcartType, 4))
        Return Res
    End Function

End Class
End Namespace
