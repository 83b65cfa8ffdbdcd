' Contract for an object with a row index and rectangular bounds that raises BoundsChanged.
Namespace GeoProjections
	Public Interface IQuadObject
        Event BoundsChanged As EventHandler

        ReadOnly Property Row() As Integer

        Property Bounds() As MyRectangleF
    End Interface
End Namespace
