''' <summary>
''' Names three sample charts, numbered 0 to 2 in declaration order: distribution function,
''' box-and-whisker plot and histogram.
''' </summary>
Public Enum TypeGraphEchantillon
    Fonction_De_Répartition
    Boite_a_Moustaches
    Histogramme
End Enum
