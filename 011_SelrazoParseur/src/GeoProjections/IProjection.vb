' Contract for a map projection that converts points between longitude/latitude and projected X/Y,
' and is identified by numeric ids and names and tied to an IDatum. Its parameters live in an
' untyped ArrayList. Callers fill that list one entry at a time by index through AddParam, or all
' at once through AddParams. Callers read entries back by index, either as label text or as
' formatted value text. The nested enums name the coordinate kind and the length and angle units
' that an implementation reports.
Imports System.Collections

Namespace GeoProjections
	Public Interface IProjection
		Enum TypeCoordonnees
			CARTESIENNES
			LONGITUDES_LATITUDES
			PROJECTION_EST_NORD
		End Enum
        Enum UniteLongueur
            METRES
            KILOMETRES
            HECTOMETRES
            DECAMETRES
            DECIMETRES
            CENTIMETRES
            MILLIMETRES
            MILES
            YARDS
            PIEDS
            POUCES
            FURLONGS
            MILLES_NAUTIQUES
        End Enum
        Enum UniteAngle
            DEGRESDECIMAUX
            DEGRESDMS
            GRADES
            RADIANS
        End Enum

		Property ProjID() As Short
        Property PaysID() As Short
		Property Nom() As String
        Property Libelle() As String
        Property Datum() As IDatum
		Property TypeDeProjection() As MyTypeDeProjection
		''' <summary>
		''' Element types are not enforced here, so the index used with AddParam decides what
		''' GetTexteParam and GetFormattedValueParam find at that position.
		''' </summary>
		Property Parms() As ArrayList
		Property AngleUnite() As UniteAngle
		Property Unite() As UniteLongueur
		Property TypeCoord() As TypeCoordonnees
        Property IsCustom() As Boolean

		Function LongLattoXY(ByVal Pt As MyTriPoint) As MyTriPoint
		Function XYtoLongLat(ByVal Pt As MyTriPoint) As MyTriPoint
		Function Egale(ByVal P As IProjection) As Boolean
		Function GetString() As String
		Function GetTexteParam(ByVal Index As Integer) As String
		Function GetFormattedValueParam(ByVal Index As Integer) As String
		Sub AddParam(ByVal Index As Integer, ByVal Value As Object)
		Sub AddParams(ByVal Value As ArrayList)
		Function CloneSansParams() As Object
        Function Clone() As Object
    End Interface
End Namespace
