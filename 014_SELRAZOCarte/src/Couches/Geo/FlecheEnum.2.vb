' Arrow kinds; despite the blank line, RoseDesVent is 7, right after NSEO (6).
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
