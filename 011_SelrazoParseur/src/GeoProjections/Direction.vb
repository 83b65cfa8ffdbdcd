' Declares four diagonal compass directions, in the order NW, NE, SW, SE.
Namespace GeoProjections
	Public Enum Direction
		NW
		NE
		SW
		SE
	End Enum
End Namespace
