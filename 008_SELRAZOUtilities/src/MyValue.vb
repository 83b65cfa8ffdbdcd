''' <summary>
''' Ensemble de valeurs
''' </summary>
Public Class MyValueArray
    Inherits ArrayList

    Public Sub New()
        MyBase.new()
    End Sub

    Default Public Overloads Property Item(ByVal Index As Integer) As MyValue
        Get
            Return MyBase.Item(Index)
        End Get
        Set(ByVal value As MyValue)
            MyBase.Item(Index) = value
        End Set
    End Property

    Overloads Sub Add(ByVal V As MyValue)
        MyBase.Add(V)
    End Sub

    ''' <summary>
    ''' Deep copy: each element goes through MyValue.Clone, so changing an element of the copy
    ''' leaves this list untouched, unlike the inherited ArrayList.Clone.
    ''' </summary>
    Public Overloads Function Clone() As Object
        Dim B As New MyValueArray
        For i As Integer = 0 To Count - 1
            B.Add(CType(Me.Item(i).Clone, MyValue))
        Next
        Return B
    End Function

End Class

''' <summary>
''' Caractérisation d'une valeur comme un couple type-valeur
''' </summary>
Public Class MyValue
    Implements ICloneable

    Public mT As Parseur.MyVariable.TypeDeVariable 'Type
    Public mValeur As Object 'Valeur
    ''' <summary>
    ''' Stays True until SetValue reads the text as type mT; when it turns True again, mValeur keeps
    ''' its previous content.
    ''' </summary>
    Public mIsMissing As Boolean = True

    Public Sub New()
    End Sub

    Public Sub New(ByVal V As String, ByVal T As Parseur.MyVariable.TypeDeVariable)
        SetValue(V, T)
    End Sub

    ''' <summary>
    ''' Dates come back as OLE Automation numbers (Date.ToOADate), so date and numeric values can
    ''' both be used as Double; other types return mValeur as stored.
    ''' </summary>
    Public ReadOnly Property Valeur() As Object
        Get
            'Retourne la valeur selon le type, renvoie double pour une valeur numérique
            If Parseur.MyVariable.IsTypeDate(mT) Then
                Return CDate(mValeur).ToOADate
            Else
                Return mValeur
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Valeur.ToString
    End Function

    Public Sub SetValue(ByVal V As String, ByVal T As Parseur.MyVariable.TypeDeVariable)
        mT = T
        ' In VB an empty string equals Nothing, so both "" and a null V mark the value missing.
        If V = Nothing Then
            mIsMissing = True
        ElseIf Parseur.MyVariable.IsTypeDate(T) Then
            'V est une date stockée au format String
            'On teste si V est une date sous sa forme longue
            If IsDate(V) Then
                ' Readable date text is parsed into mValeur as a Date; text that IsDate rejects
                ' falls to the numeric test and is read as an OLE Automation date serial.
                CDate(mValeur).TryParse(V, mValeur)
                mIsMissing = False
            ElseIf IsNumeric(V.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
                'Date OADATE
                mValeur = Date.FromOADate(CDbl(V.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)))
                mIsMissing = False
            Else
                mIsMissing = True
            End If
        ElseIf Parseur.MyVariable.IsTypeNumeric(T) Then
            'V est une valeur numérique
            If IsNumeric(V.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)) Then
                ' The dot is swapped for the current culture's decimal separator before testing
                ' and converting, so "3.5" reads as 3.5 even where that separator is a comma.
                mValeur = CDbl(V.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                mIsMissing = False
            Else
                mIsMissing = True
            End If
        Else
            'Typé STR
            mValeur = V
            mIsMissing = False
        End If
    End Sub

    ''' <summary>
    ''' Copies mValeur as is; SetValue stores only Date, Double or String there.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim T As New MyValue
        T.mT = mT
        T.mIsMissing = mIsMissing
        T.mValeur = mValeur
        Return T
    End Function
End Class
