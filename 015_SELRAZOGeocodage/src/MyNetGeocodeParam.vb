Imports Selrazo.Config
#Region "Parametres"

#End Region

#Region "Constructeurs"
#End Region

#Region "Méthodes privées"

#End Region
