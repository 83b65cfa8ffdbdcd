Namespace GeoProjections
''' <summary>
''' Implémente un rectangle avec un Z
''' </summary>
Public Class MyRectangleZ
    Inherits MyRectangleF

    ''' <summary>
    ''' Z defaults to 0 and is only stored. Position and size come from MyRectangleF.
    ''' </summary>
    Private mZ As Double = 0
    Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Width As Double, ByVal Height As Double, ByVal Z As Double)
        MyBase.New(X, Y, Width, Height)
        mZ = Z
    End Sub

    ''' <summary>
    ''' Z du rectangle
    ''' </summary>
    Public Property Z() As Double
        Get
            Return mZ
        End Get
        Set(ByVal Value As Double)
            mZ = Value
        End Set
    End Property

End Class
End Namespace
