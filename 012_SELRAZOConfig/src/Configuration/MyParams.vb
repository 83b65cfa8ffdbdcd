' List of MyParam looked up by name without regard to case, comparing upper-cased names in a
' linear scan.
Namespace Configuration
Public Class MyParams
    Inherits List(Of MyParam)

    ''' <summary>
    ''' Get returns the first match or Nothing; Set copies only value.Value onto every entry whose
    ''' name matches and adds nothing when none does.
    ''' </summary>
    Default Public Overloads Property Item(ByVal key As String) As MyParam
        Get
            For Each aPar In Me
                If aPar.Nom.ToUpper = key.ToUpper Then Return aPar
            Next
            Return Nothing
        End Get
        Set(value As MyParam)
            For Each aPar In Me
                If aPar.Nom.ToUpper = key.ToUpper Then
                    aPar.Value = value.Value
                End If
            Next
        End Set
    End Property

    Public Shadows Function ContainsKey(ByVal key As String) As Boolean
        For Each aPar In Me
            If aPar.Nom.ToUpper = key.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Updates an existing name instead of appending a second entry: Add("a","1") then Add("A","2")
    ''' leaves one entry named "a" with value "2".
    ''' </summary>
    Public Overloads Sub Add(ByVal key As String, ByVal value As String)
        If ContainsKey(key) Then
            Me.Item(key).Value = value
        Else
            MyBase.Add(New MyParam(key, value))
        End If
    End Sub

    ''' <summary>
    ''' Only names are joined and values are dropped, so entries X and Y give "X,Y".
    ''' </summary>
    Public Overrides Function ToString() As String
        If Me.Count = 0 Then Return ""
        Dim Ls As New List(Of String)
        For Each aParam As MyParam In Me
            Ls.Add(aParam.Nom)
        Next
        Return String.Join(",", Ls)
    End Function
End Class
End Namespace
