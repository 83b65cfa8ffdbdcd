' Real matrices held in a single two-dimensional array, whose lengths give the row and column
' counts. Add, Multiply, GetMatrix and Inverse each build and return a new matrix, leaving this
' one and their argument unchanged; only SetElement changes a matrix in place. Size mismatches and
' a singular matrix raise ArgumentException.
Namespace DotNetMatrix
    ''' <summary>
    ''' Dense real matrix with 0-based indices, as the map transforms use it: element access,
    ''' product, sum, sub-matrix and inverse.
    ''' </summary>
    Public Class GeneralMatrix
        Private A(,) As Double

        Public Sub New(ByVal m As Integer, ByVal n As Integer)
            ' The upper bounds m - 1 and n - 1 give indices 0 to m - 1 and 0 to n - 1, and every
            ' element starts at 0.
            ReDim A(m - 1, n - 1)
        End Sub

        Private ReadOnly Property RowDimension() As Integer
            Get
                Return A.GetLength(0)
            End Get
        End Property

        Private ReadOnly Property ColumnDimension() As Integer
            Get
                Return A.GetLength(1)
            End Get
        End Property

        Public Function GetElement(ByVal i As Integer, ByVal j As Integer) As Double
            Return A(i, j)
        End Function

        Public Sub SetElement(ByVal i As Integer, ByVal j As Integer, ByVal s As Double)
            A(i, j) = s
        End Sub

        ''' <summary>
        ''' Rows i0 to i1 and columns j0 to j1, bounds included.
        ''' </summary>
        Public Function GetMatrix(ByVal i0 As Integer, ByVal i1 As Integer, ByVal j0 As Integer, ByVal j1 As Integer) As GeneralMatrix
            ' Example: i0 = 1, i1 = 2, j0 = 0, j1 = 0 copies rows 1 and 2 of column 0 into a new 2
            ' by 1 matrix.
            Dim X As New GeneralMatrix(i1 - i0 + 1, j1 - j0 + 1)
            For i As Integer = i0 To i1
                For j As Integer = j0 To j1
                    X.A(i - i0, j - j0) = A(i, j)
                Next
            Next
            Return X
        End Function

        Public Function Add(ByVal B As GeneralMatrix) As GeneralMatrix
            If B.RowDimension <> RowDimension Or B.ColumnDimension <> ColumnDimension Then Throw New ArgumentException("Matrix dimensions must agree.")
            Dim X As New GeneralMatrix(RowDimension, ColumnDimension)
            For i As Integer = 0 To RowDimension - 1
                For j As Integer = 0 To ColumnDimension - 1
                    X.A(i, j) = A(i, j) + B.A(i, j)
                Next
            Next
            Return X
        End Function

        Public Function Multiply(ByVal B As GeneralMatrix) As GeneralMatrix
            If B.RowDimension <> ColumnDimension Then Throw New ArgumentException("Matrix inner dimensions must agree.")
            ' The result has this matrix's rows and B's columns: 3 by 2 times 2 by 4 gives 3 by 4,
            ' and each element is a sum over the 2 shared indices.
            Dim X As New GeneralMatrix(RowDimension, B.ColumnDimension)
            For i As Integer = 0 To RowDimension - 1
                For j As Integer = 0 To B.ColumnDimension - 1
                    Dim s As Double = 0
                    For k As Integer = 0 To ColumnDimension - 1
                        s += A(i, k) * B.A(k, j)
                    Next
                    X.A(i, j) = s
                Next
            Next
            Return X
        End Function

        ''' <summary>
        ''' Inverse of a square matrix, by Gauss-Jordan elimination with partial pivoting.
        ''' </summary>
        Public Function Inverse() As GeneralMatrix
            Dim n As Integer = RowDimension
            If ColumnDimension <> n Then Throw New ArgumentException("Matrix must be square.")
            ' Elimination works on a copy. X starts as the identity and receives every row
            ' operation applied to M, so X is the inverse once M has become the identity.
            Dim M(,) As Double = CType(A.Clone, Double(,))
            Dim X As New GeneralMatrix(n, n)
            For i As Integer = 0 To n - 1
                X.A(i, i) = 1
            Next
            ' Example for [[0,1],[2,0]]: column 0 pivots on row 1, and the swap and division by 2
            ' leave X = [[0,0.5],[1,0]]. Column 1 then needs no change, so X is the inverse.
            For c As Integer = 0 To n - 1
                Dim p As Integer = c
                For r As Integer = c + 1 To n - 1
                    If Math.Abs(M(r, c)) > Math.Abs(M(p, c)) Then p = r
                Next
                ' Only an exact zero pivot is rejected, so a nearly singular matrix still inverts,
                ' with very large entries.
                If M(p, c) = 0 Then Throw New ArgumentException("Matrix is singular.")
                For j As Integer = 0 To n - 1
                    Dim t As Double = M(c, j) : M(c, j) = M(p, j) : M(p, j) = t
                    t = X.A(c, j) : X.A(c, j) = X.A(p, j) : X.A(p, j) = t
                Next
                ' The pivot is saved because M(c, c) becomes 1 partway through the loop below.
                Dim d As Double = M(c, c)
                For j As Integer = 0 To n - 1
                    M(c, j) /= d
                    X.A(c, j) /= d
                Next
                For r As Integer = 0 To n - 1
                    If r <> c AndAlso M(r, c) <> 0 Then
                        ' This is saved for the same reason: M(r, c) becomes 0 during the row
                        ' update.
                        Dim f As Double = M(r, c)
                        For j As Integer = 0 To n - 1
                            M(r, j) -= f * M(c, j)
                            X.A(r, j) -= f * X.A(c, j)
                        Next
                    End If
                Next
            Next
            Return X
        End Function
    End Class
End Namespace
