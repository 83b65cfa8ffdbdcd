''' <summary>
''' Names seven series views, numbered 0 to 6 in declaration order, including autocorrelation, PACF,
''' periodogram, and the raw, differenced and smoothed series.
''' </summary>
Public Enum TypeGraphKro
    SérieAutoCorr
    SériePACF
    SériePeriodogramme
    SérieChroBrute
    SérieDifférenciée
    SérieChroLisse
    SérieChrocoeff
End Enum
