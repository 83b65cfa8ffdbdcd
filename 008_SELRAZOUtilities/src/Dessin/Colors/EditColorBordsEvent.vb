' Three cancelable event-argument classes each pair an edited item (a MyBord, MyFleche or MyPuce)
' with a colour index. A handler can veto the colour edit by setting Cancel, which is inherited
' from CancelEventArgs. Each value can be read publicly but is assigned only through the public
' constructor or by a subclass through the protected setters.
Imports Selrazo.Utilities.Dessin
Imports System.ComponentModel

Namespace Dessin.Colors
Public Class EditBordsColorCancelEventArgs
    Inherits CancelEventArgs
    Public Sub New(ByVal Bord As MyBord, ByVal colorIndex As Integer)
        Me.Bord = Bord
        Me.ColorIndex = colorIndex
    End Sub
    ''' <summary>
    ''' Leaves Bord as Nothing and ColorIndex at zero until a subclass assigns them through the
    ''' protected setters.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Property Bord() As MyBord
        Get
            Return m_Bord
        End Get
        Protected Set(ByVal value As MyBord)
            m_Bord = value
        End Set
    End Property
    Private m_Bord As MyBord
    Public Property ColorIndex() As Integer
        Get
            Return m_ColorIndex
        End Get
        Protected Set(ByVal value As Integer)
            m_ColorIndex = value
        End Set
    End Property
    Private m_ColorIndex As Integer
End Class

Public Class EditFlechesColorCancelEventArgs
    Inherits CancelEventArgs
    Public Sub New(ByVal Fleche As MyFleche, ByVal colorIndex As Integer)
        Me.Fleche = Fleche
        Me.ColorIndex = colorIndex
    End Sub
    ''' <summary>
    ''' As in the border variant, Fleche stays Nothing and ColorIndex stays zero until a subclass
    ''' sets them.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Property Fleche() As MyFleche
        Get
            Return m_Fleche
        End Get
        Protected Set(ByVal value As MyFleche)
            m_Fleche = value
        End Set
    End Property
    Private m_Fleche As MyFleche
    Public Property ColorIndex() As Integer
        Get
            Return m_ColorIndex
        End Get
        Protected Set(ByVal value As Integer)
            m_ColorIndex = value
        End Set
    End Property
    Private m_ColorIndex As Integer
End Class
Public Class EditPucesColorCancelEventArgs
    Inherits CancelEventArgs
    Public Sub New(ByVal puce As MyPuce, ByVal colorIndex As Integer)
        Me.Puce = puce
        Me.ColorIndex = colorIndex
    End Sub
    ''' <summary>
    ''' Puce stays Nothing and ColorIndex stays zero until a subclass sets them through the
    ''' protected setters.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Property Puce() As MyPuce
        Get
            Return m_Puce
        End Get
        Protected Set(ByVal value As MyPuce)
            m_Puce = value
        End Set
    End Property
    Private m_Puce As MyPuce
    Public Property ColorIndex() As Integer
        Get
            Return m_ColorIndex
        End Get
        Protected Set(ByVal value As Integer)
            m_ColorIndex = value
        End Set
    End Property
    Private m_ColorIndex As Integer
End Class
End Namespace
