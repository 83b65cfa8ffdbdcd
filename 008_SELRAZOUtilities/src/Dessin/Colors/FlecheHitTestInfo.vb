' Holds three values (a MyFleche, an integer index and a ColorSource) in properties that store and
' return them with no checks or logic.
Imports Selrazo.Utilities.Dessin.Colors.ColorDialog2


Namespace Dessin.Colors
Public Class FlecheHitTestInfo

    Private mColor As MyFleche
    Private mIndex As Integer
    Private mSource As ColorSource

    ''' <summary>
    ''' Until the properties are set, Color is Nothing, Index is zero and Source holds its type's
    ''' default value.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Property Color As MyFleche
        Get
            Return mColor
        End Get
        Set(value As MyFleche)
            mColor = value
        End Set
    End Property

    ''' <summary>
    ''' Any integer is accepted, including negative ones, and nothing here ties it to Color or
    ''' Source.
    ''' </summary>
    Public Property Index As Integer
        Get
            Return mIndex
        End Get
        Set(value As Integer)
            mIndex = value
        End Set
    End Property

    Public Property Source As ColorSource
        Get
            Return mSource
        End Get
        Set(value As ColorSource)
            mSource = value
        End Set
    End Property
End Class
End Namespace
