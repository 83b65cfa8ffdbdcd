' Returns the name of the member read by a lambda, such as "Length" from () => s.Length; both
' public overloads hand the lambda body to a private helper.
Namespace Dessin.Colors
Public NotInheritable Class MyNameOf
    Private Sub New()
    End Sub
    Public Shared Function [nameof](Of T)(accessor As System.Linq.Expressions.Expression(Of Func(Of T))) As String
        Return [nameof](accessor.Body)
    End Function
    Public Shared Function [nameof](Of T, TT)(obj As T, propertyAccessor As System.Linq.Expressions.Expression(Of Func(Of T, TT))) As String
        Return [nameof](propertyAccessor.Body)
    End Function
    Private Shared Function [nameof](expression As System.Linq.Expressions.Expression) As String
        ' Only a body that is a direct member access yields a name, so a method call like () =>
        ' s.Trim() gives Nothing.
        If expression.NodeType = System.Linq.Expressions.ExpressionType.MemberAccess Then
            Dim memberExpression As Object = TryCast(expression, System.Linq.Expressions.MemberExpression)

            If memberExpression Is Nothing Then
                Return Nothing
            Else
                ' Member.Name is resolved late-bound because memberExpression is declared As
                ' Object.
                Return CStr(memberExpression.Member.Name)
            End If
        Else
            Return Nothing
        End If
    End Function
End Class
End Namespace
