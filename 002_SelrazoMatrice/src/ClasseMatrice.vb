''' <summary>
''' Stores a table of doubles with optional row and column labels. N and P set the dimensions, and
''' the table is allocated only once both are nonzero. After that the default property T reads and
''' writes single cells, and Tableau exposes the whole array.
''' </summary>
Public Class ClasseMatrice


    Private Indiv() As String
    Private Vari() As String
    Private NLig As Integer
    Private NCol As Integer
    Default Public Property T(ByVal i As Integer, ByVal j As Integer) As Double
        Get
            Return Temp(i, j)
        End Get
        Set(ByVal Value As Double)
            ' Writes are silently dropped while either dimension is zero, but reads are not
            ' checked.
            If NLig = 0 Or NCol = 0 Then Exit Property
            Temp(i, j) = Value
        End Set
    End Property

    Private Temp(,) As Double
    Public Property Tableau() As Double(,)
        Get
            Return Temp
        End Get
        Set(ByVal Value As Double(,))
            Temp = Value
        End Set
    End Property

    Public Property N() As Integer
        Get
            Return NLig
        End Get
        Set(ByVal Value As Integer)
            NLig = Value
            ' ReDim to NLig gives indices 0 to NLig and discards existing labels, and reallocating
            ' Temp clears every stored value.
            ReDim Indiv(NLig)
            If NCol <> 0 Then
                ReDim Temp(NLig, NCol)
            End If
        End Set
    End Property
    Public Property P() As Integer
        Get
            Return NCol
        End Get
        Set(ByVal Value As Integer)
            NCol = Value
            ReDim Vari(NCol)
            If NLig <> 0 Then
                ReDim Temp(NLig, NCol)
            End If
        End Set
    End Property
    Public Property Individus(ByVal i As Long) As String
        Get
            If i > NLig Then Return ""
            ' An unset label falls back to the index as text: row 3 gives "3", and column 3 gives
            ' "V3".
            If Indiv(CInt(i)) = "" Then Return Format(i, "")
            Return Indiv(CInt(i))
        End Get
        Set(ByVal Value As String)
            Indiv(CInt(i)) = Value
        End Set
    End Property
    Public Property Variables(ByVal j As Long) As String
        Get
            If j > NCol Then Return ""
            If Vari(CInt(j)) = "" Then Return "V" & Format(j, "")
            Return Vari(CInt(j))
        End Get
        Set(ByVal Value As String)
            Vari(CInt(j)) = Value
        End Set
    End Property
    Public Sub EcraseMat()
        Temp = Nothing
    End Sub
End Class
