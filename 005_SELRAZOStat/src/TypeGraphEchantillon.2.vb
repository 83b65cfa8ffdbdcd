''' <summary>
''' Numbers three sample chart kinds from 0, so an unset value means distribution-function chart.
''' </summary>
Public Enum TypeGraphEchantillon
    Fonction_De_Répartition = 0
    Boite_a_Moustaches = 1
    Histogramme = 2
End  Enum
