' Contract for a named datum record that carries an ellipsoid, seven numeric parameters, a
' Greenwich shift value, a free-text remark and a custom flag.
Namespace GeoProjections
	Public Interface IDatum
		Property Nom() As String
		Property Libelle() As String
		Property Ellipsoide() As MyEllipsoide
        Property Remarque() As String
		Property dx() As Double
		Property dy() As Double
		Property dz() As Double
		Property rx() As Double
		Property ry() As Double
		Property rz() As Double
		Property scale() As Double
		Property shiftGreenwitch() As Double
        Property IsCustom() As Boolean
    End Interface
End Namespace
