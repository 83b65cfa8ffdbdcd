''' <summary>Types de prévision.</summary>
Public Enum TypeDePrevision
    ''' <summary>
    ''' HoltWinters is 0, so it is the default. Values follow declaration order up to 3.
    ''' </summary>
    HoltWinters
    RegressionLineaire
    RegressionParabolique
    Arima
End Enum
