Namespace Database.Solver

''' <summary>
''' Typed ArrayList of MyIndexVariableConditions. Item casts every element back to that type, so
''' only that type may be stored, including through the base Object Add.
''' </summary>
Public Class MyIndexVariableConditionsArray
    Inherits ArrayList

    ''' <summary>
    ''' Indexeur Par default
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Default Property Item(ByVal Index As Integer) As MyIndexVariableConditions
        Get
            Return CType(MyBase.Item(Index), MyIndexVariableConditions)
        End Get
        Set(ByVal Value As MyIndexVariableConditions)
            MyBase.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Ajout d'un element à la Collection
    ''' </summary>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByVal T As MyIndexVariableConditions)
        MyBase.Add(T)
    End Sub

    ''' <summary>
    ''' Insertion d'un element dans à la Collection
    ''' </summary>
    ''' <param name="Index">Index de l'element à inseret</param>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyIndexVariableConditions)
        MyBase.Insert(Index, T)
    End Sub

End Class
End Namespace
