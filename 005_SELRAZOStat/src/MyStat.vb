' Holds a set of values in TVal and the descriptive statistics derived from them. Every AddValue
' overload fills or extends TVal and then calls Calcule, which refreshes Min, Max, mean,
' population variance, standard deviation, N and median. Quantiles sort the array they are given
' in place, so TVal is reordered whenever the median is computed. Clone shares TVal rather than
' copying it.
Imports Selrazo.Data
Imports Microsoft.VisualBasic


Public Class MyStat
    Implements ICloneable, IDisposable

    Public Q1 As Double = 0
    Public Q2 As Double = 1
    Public Min As Double
    Public VraiMin As Double
    Public Max As Double
    Public VraiMax As Double
    Public N As Integer = 0
    Public Moyenne As Double = 0
    Public Variance As Double = 0
    Public Mediane As Double = 0
    Public Std As Double = 0

    ''' <summary>
    ''' Holds the reference it was given; it is not copied.
    ''' </summary>
    Public TVal() As Double

    Sub Clear()
        TVal = Nothing
    End Sub

    Sub AddValue(ByVal Ta As MyTable, ByVal index As Integer)
        Dim Ts() As String
        Dim V As New ArrayList
        Dim i As Integer
        For i = 1 To Ta.N
            Ts = Ta.RecupLigneTexte(i)
            ' Rows 1 to Ta.N are read. Dots become commas before the numeric test, and text that
            ' does not pass the test is skipped.
            If IsNumeric(Ts(index).Replace(".", ",")) Then V.Add(Ts(index).Replace(".", ","))
        Next
        AddValue(V)
    End Sub

    Sub AddValue(ByVal V() As Double)
        If Not IsNothing(V) Then
            ' The caller's array is kept by reference, so the later sort also reorders the
            ' caller's data.
            TVal = V
        Else
            ' Nothing becomes a one-element array of 0, so the stats become N 1 and Min = Max = 0.
            ReDim TVal(0)
        End If
        Me.Calcule()
    End Sub

    Sub AddValue(ByVal V As ArrayList)
        Dim Ta() As Object = V.ToArray
        ' An empty list gives a zero-length array. Calcule then exits and leaves the previous
        ' stats unchanged.
        ReDim TVal(Ta.Length - 1)
        Dim i As Integer
        For i = 0 To TVal.Length - 1
            TVal(i) = Ta(i)
        Next
        Me.Calcule()
    End Sub

    Sub AddValueSansClear(ByVal V As ArrayList)
        If TVal Is Nothing Then
            AddValue(V)
        Else
            Dim Ta() As Object = V.ToArray
            ReDim Preserve TVal(TVal.Length - 1 + Ta.Length)
            Dim i As Integer
            For i = 0 To Ta.Length - 1
                ' After the resize, TVal.Length minus Ta.Length is the old length. For example, 3
                ' old values plus 2 new ones are written at indices 3 and 4.
                TVal(i + TVal.Length - Ta.Length) = Ta(i)
            Next
            Me.Calcule()
        End If
    End Sub

    Function Quartile(ByVal Pct As Double) As Double
        If TVal Is Nothing Then Return 0
        If TVal.Length = 0 Then Return 0
        Return Me.GetQuartile(TVal, Pct)
    End Function

    Sub Calcule()
        If TVal Is Nothing Then Exit Sub
        If TVal.Length = 0 Then Exit Sub
        Me.Min = Me.GetMin(TVal)
        Me.Max = Me.GetMax(TVal)
        Me.Moyenne = Me.GetMoyenne(TVal)
        Me.Std = Me.GetEcartType(TVal)
        Me.Variance = Me.GetVariance(TVal)
        Me.N = TVal.Length
        ' Computed last because Quartile sorts TVal in place.
        Me.Mediane = Me.Quartile(0.5)
    End Sub

    Function GetMax(ByVal Ta() As Double) As Double
        GetMax = Ta(0)
        Dim i As Integer
        For i = 1 To UBound(Ta)
            If Ta(i) > GetMax Then GetMax = Ta(i)
        Next
    End Function

    Function GetMin(ByVal Ta() As Double) As Double
        Dim i As Integer
        GetMin = Ta(0)
        i = 2
        For i = 1 To UBound(Ta)
            If Ta(i) < GetMin Then GetMin = Ta(i)
        Next
    End Function

    Function GetMoyenne(ByVal Ta() As Double) As Double
        GetMoyenne = 0
        Dim i As Integer
        For i = 0 To Ta.Length - 1
            GetMoyenne += Ta(i)
        Next
        GetMoyenne = GetMoyenne / Ta.Length
    End Function

    Function GetEcartType(ByVal Ta() As Double) As Double
        Dim D As Double
        D = GetVariance(Ta)
        GetEcartType = Math.Sqrt(D)
    End Function

    Function GetVariance(ByVal Ta() As Double) As Double
        Dim i As Integer
        Dim M As Double
        M = GetMoyenne(Ta)
        GetVariance = 0
        For i = 0 To Ta.Length - 1
            ' Divides by the count, not the count minus 1, which makes this a population variance.
            ' For example, [1,2,3] gives 2/3.
            GetVariance += (Ta(i) - M) ^ 2
        Next
        GetVariance = GetVariance / Ta.Length
    End Function

    Function TriVecteur(ByVal U() As Double) As Double()
        Array.Sort(U)
        Return U
    End Function

    Function GetQuartile(ByVal U() As Double, ByVal Pct As Double) As Double
        U = Me.TriVecteur(U)
        Dim N As Integer = UBound(U) + 1
        Dim P As Integer
        ' CInt rounds half to even, and the rounded value is raised when it falls below N*Pct.
        ' With N 5 and Pct 0.5, 2.5 becomes 2, then 3, which selects the middle value U(2). With N
        ' 4 and Pct 0.5, P is 2, which selects U(1).
        P = CInt(N * Pct)
        Dim PP As Double = Math.Round(N * Pct, 3)
        If P < PP Then P += 1
        If P > U.Length - 1 Then
            Return U(U.Length - 1)
        End If
        GetQuartile = U(P - 1)
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first sorted value greater than or equal to Value,
    ''' divided by N. With U [1,2,3,4], Value 2.5 gives 0.75, Value 0 gives 0 and Value 5 gives 1.
    ''' </summary>
    Function GetQuartileFromValue(ByVal U() As Double, ByVal Value As Double) As Double
        U = Me.TriVecteur(U)
        Dim i As Integer
        Dim N As Integer = UBound(U) + 1
        For i = 0 To UBound(U)
            If Value <= U(i) Then
                Exit For
            End If
        Next
        i = i + 1
        If i > N Then i = N
        If Value < U(0) Then i = 0

        Return i / N
    End Function

    Function Clone() As Object Implements System.ICloneable.Clone
        Dim M As New MyStat

        M.Q1 = Q1
        M.Q2 = Q2
        M.N = Me.N
        M.Min = Me.Min
        M.Max = Me.Max
        M.VraiMax = Me.VraiMax
        M.VraiMin = Me.VraiMin
        M.Variance = Me.Variance
        M.Moyenne = Me.Moyenne
        M.Mediane = Me.Mediane
        M.Std = Me.Std

        ' The same array is shared, so sorting or editing it affects both instances.
        If Not Me.TVal Is Nothing Then M.TVal = Me.TVal

        Return M
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        TVal = Nothing
    End Sub

End Class
