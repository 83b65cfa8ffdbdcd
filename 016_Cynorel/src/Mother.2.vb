Imports SELRAZO.Projet
Imports SELRAZO.Data
Imports SELRAZO.Graph
Imports SELRAZO.Config
Imports SELRAZO.Traitement
Imports SELRAZO.Langage
Imports SELRAZO.Carte
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities
Imports SELRAZO.Editeur
Imports SELRAZO.Gestion.Erreurs
Imports SELRAZO.Gestion.Logs
Imports MyWinForm = SELRAZO.Windows.Forms
Imports MyEngineForm = SELRAZO.Windows.Forms.Engine
Imports MyCarteForm = SELRAZO.Carte.Formes
Imports MyGraphForm = SELRAZO.Graph.Formes
Imports MyStatForm = SELRAZO.Stat.Formes
Imports System.Threading

Partial Public Class Mother
    Inherits System.Windows.Forms.Form


#Region "COMPLEMENT DES DECLARATIONS DES CONTROLES (A la main)"

#Region "Variables privés"
#End Region
#Region "Methodes privés"
#End Region


#End Region

#Region "Declarations des contrôles (placés par le concepteur)"

#Region "Variables privés"
    'PROPRIETES
    'CARTES
    ' MENU DU BAS
    'OUTILS
    'CONTROLES
    'DOCK PANELS
#End Region

#End Region

End Class
