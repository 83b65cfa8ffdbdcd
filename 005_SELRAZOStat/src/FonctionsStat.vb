' Provides standalone statistical helpers: a probability-law enumeration and a parser that maps
' names and aliases onto it, a timespan formatter, and in-place insertion sorts for 1-based
' arrays. It also provides an ordinary least-squares regression built from chained matrix
' routines. The helpers share no state.
Option Strict Off
Option Explicit On

Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Stat.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Data
Imports System.Drawing
Imports System


''' <summary>
''' Values follow declaration order, so NORMALE is 0. That is the value ConvertLoiFromString returns
''' for an unrecognised name.
''' </summary>
Public Enum NomLoiProba

    ' Lois continues

    NORMALE
    UNIF
    T
    F
    KHI2
    EXPO
    LOGNORMALE
    WEIBULL
    GUMBEL
    BETA1
    BETA2
    GAMMA
    CAUCHY

    ' Lois discretes

    UNID
    BERNOUILLI
    BINOMIALE

End Enum

Namespace Fonctions
Public Module FonctionsStat
 

#Region "Declaration"

    Public Sub AddCode(ByRef St As String, ByVal Code As String)
        St = St & Code & vbCrLf
    End Sub

#End Region

#Region "Methodes"
#Region "Format"
    ''' <summary>
    ''' Formats total elapsed time as hh:mm:ss,mmm, without wrapping hours at 24. For example,
    ''' 3723.045 s gives hr=1, mn=62−60=2, sc=3723−3600−120=3, ms=45, producing "01:02:03,045".
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim hr, mn, sc As Short
        Dim ms As Short
        Dim shr, smn, ssc, sms As String
        hr = Math.Floor(TSpan.TotalHours)
        mn = Math.Floor(TSpan.TotalMinutes) - 60 * hr
        sc = Math.Floor(TSpan.TotalSeconds) - (3600 * hr) - (60 * mn)
        ms = Math.Floor(TSpan.TotalMilliseconds) - (3600000L * hr) - (60000 * mn) - (1000 * sc)
        shr = hr.ToString
        smn = mn.ToString
        ssc = sc.ToString
        sms = ms.ToString
        If shr.Length = 1 Then shr = "0" & shr
        If smn.Length = 1 Then smn = "0" & smn
        If ssc.Length = 1 Then ssc = "0" & ssc
        ' Milliseconds are padded to three digits, so 5 becomes "005" and 45 becomes "045".
        If sms.Length = 1 Then sms = "00" & sms
        If sms.Length = 2 Then sms = "0" & sms
        FormatIntervalTemps = shr & ":" & smn & ":" & ssc & "," & sms
    End Function
#End Region
#Region "Tri"
    ''' <summary>
    ''' Sorts elements 1..UBound in ascending order by insertion and never reads index 0. Arrays
    ''' with UBound below 2 are left unchanged.
    ''' </summary>
    Public Sub TriDouble(ByRef U() As Double)
        Dim X As Double
        Dim j As Integer
        For i As Integer = 2 To UBound(U, 1)
            j = i
            Do While U(j) < U(j - 1)
                X = U(j - 1)
                U(j - 1) = U(j)
                U(j) = X
                If j = 2 Then Exit Do
                j = j - 1
            Loop
            If U(2) < U(1) Then
                X = U(1)
                U(1) = U(2)
                U(2) = X
                j = j - 1
            End If
        Next
    End Sub
    ''' <summary>
    ''' Uses the same scheme as TriDouble, but the &lt; comparison is resolved at run time, so the
    ''' elements must be mutually comparable.
    ''' </summary>
    Public Sub TriObject(ByRef U() As Object)
        Dim X As Object
        Dim j As Integer
        For i As Integer = 2 To UBound(U, 1)
            j = i
            Do While U(j) < U(j - 1)
                X = U(j - 1)
                U(j - 1) = U(j)
                U(j) = X
                If j = 2 Then Exit Do
                j = j - 1
            Loop
            If U(2) < U(1) Then
                X = U(1)
                U(1) = U(2)
                U(2) = X
                j = j - 1
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Ordinary least squares: BHat = Tabinv·Xᵀ·Y, YHat = X·BHat, residuals ui = Y − YHat, and R² =
    ''' 1 − SSres/SStot.
    ''' </summary>
    Public Sub RegressionLinéaire(ByVal Y As ClasseMatrice, _
                                  ByVal X As ClasseMatrice, _
                                  ByRef BHat As ClasseMatrice, _
                                  ByRef YHat As ClasseMatrice, _
                                  ByRef H As ClasseMatrice, _
                                  ByRef ui As ClasseMatrice, _
                                  ByRef Tabinv As ClasseMatrice, _
                                  ByRef R2 As Double, _
                                  ByRef Sigma As Double)
        '----------------------------------------------------------------------------------------------------------------
        ' Regression d'un vecteur Y par de vecteurs X
        '----------------------------------------------------------------------------------------------------------------
        'X : Coordonnee des vecteurs
        'Y : Coordonnee du vecteurs attente
        'H : Matrice de projection
        'BHat : Vecteur parametre
        'YHat : Vecteurs estime
        'ui : Residus
        'R2 : Lindice de confiance est compris entre 0 et 1; Plus il est grand, plus cela signifie que lajusterment est bon.
        '     Plus il est proche de zero, pire est lajustement.
        'Sigma : Ecart-type residuel ,on estime en general que lajustement est bon si lecart-type residuel est inférieur a 10%
        '----------------------------------------------------------------------------------------------------------------

        Dim V_i As Long

        Dim b As Double
        Dim SomCarr_Res As Double
        Dim SomCarr_Exp As Double

        Dim TabX As New ClasseMatrice
        Dim TabXm As New ClasseMatrice
        Dim TabY As New ClasseMatrice

        Dim variD As Double

        Dim TabPXY As New ClasseMatrice


        covar_Tab_Non_Centrée(X, TabX)
        cXTab(CDbl(Format(X.N, "")), TabX, TabXm)
        Inv_Tab(TabXm, Tabinv, False)

        Transpo_Tab(X, TabY)
        ' TabY holds Xᵀ here, and TabX is reused to hold Tabinv·Xᵀ. Its earlier contents are no
        ' longer needed.
        Prod_Tab(Tabinv, TabY, TabX)
        Prod_Tab(TabX, Y, BHat)

        ' This must run after TabX holds Tabinv·Xᵀ, so that H = X·Tabinv·Xᵀ.
        Prod_Tab(X, TabX, H)
        Prod_Tab(X, BHat, YHat)
        Dif_Tab(Y, YHat, ui)

        SomCarr_Res = Var_Vec(ui) * X.N
        ' Divides by the residual degrees of freedom N−P. When N equals P this is a Double
        ' division by zero, so Sigma becomes Infinity or NaN.
        variD = SomCarr_Res / (X.N - X.P)
        Sigma = Math.Sqrt(variD)

        b = Moy_Vec(Y)

        TabPXY.N = Y.N
        TabPXY.P = 1
        For V_i = 1 To X.N
            TabPXY.T(V_i, 1) = Y.T(V_i, 1) - b
        Next

        SomCarr_Exp = Var_Vec(TabPXY) * X.N
        ' For example, SSres 2 and SStot 10 give R² = 0.8. A constant Y makes SStot zero.
        R2 = 1 - (SomCarr_Res / SomCarr_Exp)

    End Sub

    ''' <summary>
    ''' Matching ignores case and accepts several aliases per law. An unmatched name falls through
    ''' with no Return, so the function yields the enum default, NORMALE.
    ''' </summary>
    Public Function ConvertLoiFromString(ByVal NomLoi As String) As NomLoiProba
        Select Case NomLoi.ToUpper
            Case "BERNOUILLI" : Return NomLoiProba.BERNOUILLI
            Case "BETA1" : Return NomLoiProba.BETA1
            Case "BETA2" : Return NomLoiProba.BETA2
            Case "BINOMIALE" : Return NomLoiProba.BINOMIALE
            Case "CAUCHY" : Return NomLoiProba.CAUCHY
            Case "EXPO", "EXPONENTIELLE" : Return NomLoiProba.EXPO
            Case "F", "FISHER" : Return NomLoiProba.F
            Case "GAMMA" : Return NomLoiProba.GAMMA
            Case "GUMBEL" : Return NomLoiProba.GUMBEL
            Case "KHI2" : Return NomLoiProba.KHI2
            Case "LOGNORMALE" : Return NomLoiProba.LOGNORMALE
            Case "NORMALE", "N", "GAUSS", "LG" : Return NomLoiProba.NORMALE
            Case "T", "STUDENT" : Return NomLoiProba.T
            Case "UNID", "UNIFORMEDISCRETE" : Return NomLoiProba.UNID
            Case "UNIF", "U", "UNIFORME" : Return NomLoiProba.UNIF
            Case "WEIBULL", "W" : Return NomLoiProba.WEIBULL
        End Select
    End Function
#End Region
End Module
End Namespace
