Imports Selrazo.Langage.m_FonctionsDivers
Imports Selrazo.Config
Imports Selrazo.Data

Namespace ONE_INSTANCE_APP
 ''' <summary>
 ''' Ajout de constantes disponibles pour les librairies externes
 ''' </summary>
 Partial Public Class MyStart

 End Class

End Namespace
