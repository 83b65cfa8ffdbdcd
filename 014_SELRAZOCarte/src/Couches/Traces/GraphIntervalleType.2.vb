' Fourteen interval kinds; PenteMaximum and PenteMinimum are 12 and 13, not beside PenteMoyenne.
Namespace Couches.Traces
Public Enum GraphIntervalleType
    Distance
    Temps
    AltitudeMinimum
    AltitudeMaximum
    AltitudeMoyenne
    PenteMoyenne
    FrequenceMinimum
    FrequenceMaximum
    FrequenceMoyenne
    VitesseMinimum
    VitesseMaximum
    VitesseMoyenne
    PenteMaximum
    PenteMinimum
End Enum
End Namespace
