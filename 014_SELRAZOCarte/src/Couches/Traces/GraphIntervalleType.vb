' Fourteen values numbered 0 to 13; PenteMaximum and PenteMinimum come last as 12 and 13, away
' from PenteMoyenne at 5.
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
