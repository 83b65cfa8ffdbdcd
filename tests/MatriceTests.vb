Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Xunit
Imports Xunit.Abstractions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: TestCollectionOrderer("Selrazo.Tests.CynorelEnDernier", "Tests")>

Public Class MatriceTests
    Private Shared Function Matrice(ByVal ParamArray Lignes()() As Double) As ClasseMatrice
        Dim M As New ClasseMatrice
        M.N = Lignes.Length
        M.P = Lignes(0).Length
        For i = 1 To M.N
            For j = 1 To M.P
                M.T(i, j) = Lignes(i - 1)(j - 1)
            Next
        Next
        Return M
    End Function

    <Fact>
    Public Sub InverseDeterminantEtValeursPropres()
        ' A = [[2,1],[1,2]]: det 3, inverse [[2,-1],[-1,2]]/3, eigenvalues 3 and 1.
        Dim A = Matrice({2, 1}, {1, 2})
        Assert.Equal(3.0, Det_tab(A), 6)
        Dim Inv As New ClasseMatrice
        Inv_Tab(A, Inv)
        Assert.Equal(2 / 3, Inv.T(1, 1), 6)
        Assert.Equal(-1 / 3, Inv.T(1, 2), 6)
        Assert.Equal(2 / 3, Inv.T(2, 2), 6)
        Dim VP As New ClasseMatrice, Err As Integer
        Val_Propre_Tab(A, VP, Err)
        Assert.Equal(0, Err)
        Assert.Equal(3.0, VP.T(1, 1), 6)
        Assert.Equal(1.0, VP.T(2, 1), 6)
    End Sub

    <Fact>
    Public Sub ResoudSystemeLineaire()
        ' 2x + y = 5, x + 3y = 10 gives x = 1, y = 3.
        Dim A = Matrice({2, 1}, {1, 3})
        Dim B = Matrice({5}, {10})
        Dim X As New ClasseMatrice
        Resoud_Ax_b(A, B, X)
        Assert.Equal(1.0, X.T(1, 1), 6)
        Assert.Equal(3.0, X.T(2, 1), 6)
    End Sub
End Class

''' <summary>
''' The program's start (collection "Cynorel") attaches its handlers to the shared libraries for the rest of the
''' process: its collection runs after the others, which call the parts as a library's caller does.
''' </summary>
Public Class CynorelEnDernier : Implements ITestCollectionOrderer
    Public Function OrderTestCollections(Collections As IEnumerable(Of ITestCollection)) As IEnumerable(Of ITestCollection) Implements ITestCollectionOrderer.OrderTestCollections
        Return Collections.OrderBy(Function(c) c.DisplayName.Contains("Cynorel")).ThenBy(Function(c) c.DisplayName)
    End Function
End Class
