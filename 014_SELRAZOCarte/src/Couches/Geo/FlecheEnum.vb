' Twelve values numbered 0 to 11; NordEst, SudEst, NordOuest and SudOuest follow RoseDesVent and
' take 8 to 11.
Namespace Couches.Geo
Public Enum FlecheEnum
    Nord
    Sud
    Est
    Ouest
    NordSud
    EstOuest
    NSEO
    RoseDesVent
    NordEst
    SudEst
    NordOuest
    SudOuest
End Enum
End Namespace
