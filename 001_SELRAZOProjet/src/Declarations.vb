' Enumerations shared across the project classify each tool by its kind, by its group, by the
' current interaction effect and by which handle of an object is being dragged. A module-level
' help object and a helper that appends one line of generated code complete the module.
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Définit un groupe d'outil qui vont donc de devoirs partagés des propriétés
''' </summary>
''' <remarks></remarks>
Public Module Declarations
    Public Enum GroupeOutil
        Discretisable
        Jointurable
        CarteItem
        Positionnable
        Selectionnable
        LegendeDiagramme
        Legende
        Aucun
        LegendeCouche
        Code
    End Enum




    Public Enum ModeDeplacementObjet
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
        NullePart
    End Enum
    Public Enum ModeEffet
        Aucun
        OutilSelected
        LienSelected
        OutilSurvol
        Selection
        MultipleOutilSelected
        SelectionEnCours
        DessinLienEnCours
        DessinLienFin
        OutilBoundable
    End Enum

    ''' <summary>
    ''' Members take implicit values from 0 upward in declaration order, so inserting a member in
    ''' the middle shifts the value of every later one.
    ''' </summary>
    Public Enum TypeOutil
        FondDeCarte
        Geocodage
        CoucheMSH
        FichierDonnees
        Aggregation
        Discretisation
        RemplissageCouleurs
        MiseEnPage
        Export
        Jointure
        ImportXLS
        Code
        ACP
        AFC
        AFD
        Regression
        Copie
        Texte
        Fusion
        Etiquettes
        Annotations
        Positions
        Disques
        ImportPoints
        Oursins
        Selection
        Attributs
        Batons
        Secteurs
        SecteursAffrontes
        LegendeDiagramme
        Legende
        RapportStatistique
        GraphExterne
        Image
        AttributsCarte
        AffecteValeur
        AjouteVariable
        LegendeCouche
        Points
        Zoom
        LabelCouche
        Symboles
        PlageZoomCouche
        SetID
        Filtre
        RayonCercles
        ArrierePlan
        Boucle
    End Enum

    Friend HelpOutils As New Aide.MyHelps()

    ''' <summary>
    ''' St is passed ByRef and grows in place, so repeated calls build multi-line text; starting
    ''' from "a", AddCode(St, "b") leaves "ab" followed by CRLF.
    ''' </summary>
    Public Sub AddCode(ByRef St As String, ByVal Code As String)
        St &= Code + vbCrLf
    End Sub
End Module
