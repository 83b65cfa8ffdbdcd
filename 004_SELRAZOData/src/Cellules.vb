''' <summary>
''' Keeps the cells of one column in insertion order and lays them out vertically. Add builds each
''' cell with the column and the PictureBox held here, so P must be set before adding. Setting
''' WidthCell or LeftCell pushes that value to every current cell. Draw and ChangeLigne then stack
''' cells downward from TopCells, giving each one its Rect. Cells are looked up by their NumLigne,
''' not by position.
''' </summary>
Public Class Cellules
    Inherits System.Collections.CollectionBase

    Implements IDisposable

    Private mCol As Colonne

    Private mDeb As Integer

    Private mHeight As Short
    Private mP As PictureBox
    ''' <summary>
    ''' Stored as Short while the properties take Integer, so assigned values must fit in a Short.
    ''' </summary>
    Private mTop, mLeft, mWidth As Short
    Private mOffSet As Short
    Public Sub New(ByVal Col As Colonne)
        MyBase.New()
        mCol = Col
    End Sub

    ''' <summary>
    ''' Indexed by row number through GetCellule, not by position in the list.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal NumLigne As Integer) As Cellule
        Get
            Return GetCellule(NumLigne)
        End Get
    End Property

    Public Property P() As PictureBox
        Get
            Return mP
        End Get
        Set(ByVal Value As PictureBox)
            mP = Value
        End Set
    End Property
    Public Property TopCells() As Integer
        Get
            Return mTop
        End Get
        Set(ByVal Value As Integer)
            mTop = Value
        End Set
    End Property
    Public Property WidthCell() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
            SetWidthCellule()
        End Set
    End Property
    Public Property LeftCell() As Integer
        Get
            Return mLeft
        End Get
        Set(ByVal Value As Integer)
            mLeft = Value
            SetLeftCellules()
        End Set
    End Property
    Public Property OffSet() As Short
        Get
            Return mOffSet
        End Get
        Set(ByVal Value As Short)
            mOffSet = Value
        End Set
    End Property


    Public ReadOnly Property DebutPlage() As Integer
        Get
            Return mDeb
        End Get
    End Property

    ''' <summary>
    ''' Each new cell keeps the PictureBox set at this moment; a later change of P does not reach
    ''' it.
    ''' </summary>
    Public Sub Add(ByVal Text As String, ByVal V As Selrazo.Parseur.MyVariable, ByVal NumLigne As Integer)
        List.Add(New Cellule(mCol, Text, V, NumLigne, mP))
    End Sub
    ''' <summary>
    ''' Removing a row number that has no cell is ignored, because any error is swallowed.
    ''' </summary>
    Public Sub Remove(ByVal NumLigne As Integer)
        Dim C As Cellule

        Try

            List.Remove(GetCellule(NumLigne))

        Catch ex As Exception

        End Try
    End Sub
    Public Function SetWidthCellule()
        Dim C As Cellule


        For Each C In List
            C.Width = mWidth
        Next

    End Function
    Public Function SetLeftCellules()
        Dim C As Cellule


        For Each C In List
            C.Left = mLeft
        Next

    End Function


    ''' <summary>
    ''' Linear search for the first cell with this row number; it returns Nothing when none matches.
    ''' </summary>
    Private Function GetCellule(ByVal numligne As Integer) As Cellule
        Dim C As Cellule

        For Each C In List
            If C.NumLigne = numligne Then
                Return C
            End If
        Next

    End Function
    ''' <summary>
    ''' Records the first line, then stacks every cell, whatever its NumLigne, below TopCells.
    ''' Example: heights 20, 20 and 25 with TopCells 30 give tops 30, 50 and 70.
    ''' </summary>
    Public Sub ChangeLigne(ByVal PremiereLigne As Integer)
        Dim Top As Integer
        Dim C As Cellule

        mDeb = PremiereLigne

        Top = 0

        For Each C In List

            C.Top = Top
            C.Rect = New Rectangle(C.Left, Top + mTop, C.Width, C.Height)
            Top = Top + C.Height

        Next

    End Sub
    Public Sub ReDraw()
        Dim C As Cellule
        For Each C In List
            C.ReDraw()
        Next
    End Sub
    ''' <summary>
    ''' Only cells at or after FirstLine are placed, stacked as in ChangeLigne; earlier cells keep
    ''' their old Rect. Each placed cell is drawn when its bottom lies below TopCells, and
    ''' Cellule.Draw still checks IsDrawable.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal FirstLine As Integer)

        Dim Top As Integer
        Dim C As Cellule

        mDeb = FirstLine

        Top = 0

        For Each C In List

            If C.NumLigne >= FirstLine Then

                C.Top = Top
                C.Rect = New Rectangle(C.Left, Top + mTop, C.Width, C.Height)
                Top = Top + C.Height


                If C.Top + C.Height > mTop Then
                    C.Draw(g)
                End If

            End If

        Next
    End Sub
    ''' <summary>
    ''' Stops at the first hit, so later cells keep their Selected flag; it returns the default
    ''' False when no cell is hit.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean
        Dim C As Cellule
        For Each C In List
            If C.IsOnObject(x, y) Then
                Return True
            End If
        Next
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Releases each cell's bitmap; the cells stay in the list.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim C As Cellule

        For Each C In List
            C.Dispose()
        Next

    End Sub
#End Region

  
End Class
