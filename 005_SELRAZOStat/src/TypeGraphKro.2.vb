''' <summary>
''' Numbers seven series views from 0 to 6; an unset value selects the autocorrelation view.
''' </summary>
Public Enum TypeGraphKro
    SérieAutoCorr = 0
    SériePACF = 1
    SériePeriodogramme = 2
    SérieChroBrute = 3
    SérieDifférenciée = 4
    SérieChroLisse = 5
    SérieChrocoeff = 6
End  Enum
