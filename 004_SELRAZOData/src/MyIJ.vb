Public Class MyIJ
    Private mI As Integer
    Private mJ As Integer
    Private mC As Cellule
    Public Sub New(ByVal C As Cellule)
        mC = C
        mI = C.NumLigne
        mJ = C.mCol.GetIndiceColonne
    End Sub
    Public Property I() As Integer
        Get
            Return mI
        End Get
        Set(ByVal Value As Integer)
            mI = Value
        End Set
    End Property
    Public Property J() As Integer
        Get
            Return mJ
        End Get
        Set(ByVal Value As Integer)
            mJ = Value
        End Set
    End Property
    Public Property Cell() As Cellule
        Get
            Return mC
        End Get
        Set(ByVal Value As Cellule)
            mC = Value
        End Set
    End Property
End Class
Public Class MyIJArray
    Inherits System.Collections.ArrayList

    Public Overloads Property Item(ByVal Index As Integer) As MyIJ
        Get
            Return CType(MyBase.Item(Index), MyIJ)
        End Get
        Set(ByVal Value As MyIJ)
            MyBase.Item(Index) = Value
        End Set
    End Property
    Public Overloads Sub Add(ByVal T As MyIJ)
        MyBase.Add(T)
    End Sub
    ''' <summary>
    ''' Wraps the cell so its row and column are read at the moment it is added.
    ''' </summary>
    Public Overloads Sub Add(ByVal C As Cellule)
        MyBase.Add(New MyIJ(C))
    End Sub
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyIJ)
        MyBase.Insert(Index, T)
    End Sub
    Public Overloads Sub Remove(ByVal i As Integer, ByVal j As Integer)
        Dim K As Integer
        Dim M As MyIJ

        For K = Me.Count - 1 To 0 Step -1

            M = Me.Item(K)

            If M.I = i And M.J = j Then

                MyBase.Remove(M)

            End If

        Next

    End Sub
    ''' <summary>
    ''' Matches by object reference and removes only the matching entry nearest the end of the list.
    ''' </summary>
    Public Overloads Sub Remove(ByVal C As Cellule)
        Dim K As Integer
        Dim M As MyIJ
        For K = Me.Count - 1 To 0 Step -1

            M = Me.Item(K)

            If M.Cell Is C Then

                MyBase.Remove(M)
                Exit Sub

            End If

        Next
    End Sub
    ''' <summary>
    ''' Returns the default False when no entry has row L.
    ''' </summary>
    Public Function ContainsLigne(ByVal L As Integer) As Boolean
        Dim K As Integer

        For K = 0 To Me.Count - 1

            If Me.Item(K).I = L Then

                Return True

            End If

        Next
    End Function
    Public Function ContainsCellule(ByVal C As Cellule) As Boolean
        Dim K As Integer

        For K = 0 To Me.Count - 1

            If Me.Item(K).Cell Is C Then

                Return True

            End If

        Next
    End Function
    ''' <summary>
    ''' Row of the entry at the end of the list, the last one added unless Insert placed another
    ''' there; -1 when the list is empty.
    ''' </summary>
    Public Function GetLastLigne() As Integer
        If Me.Count > 0 Then
            Return Me.Item(Count - 1).I
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Distinct row numbers in list order; entries at (3, 1), (3, 2) and (7, 1) give 3 and 7.
    ''' </summary>
    Public Function GetSelectedNumlignes() As Database.Index.MyRowIDArray

        Dim K As Integer
        Dim T As New Database.Index.MyRowIDArray
        For K = 0 To Me.Count - 1
            If Not T.Contains(Me.Item(K).I) Then
                T.Add(Me.Item(K).I)
            End If
        Next

        Return T
    End Function
End Class
