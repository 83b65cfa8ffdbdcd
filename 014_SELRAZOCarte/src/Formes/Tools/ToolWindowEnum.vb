' Eleven values numbered 0 to 10 in declaration order, with Selection as 0 and EditeurLigne as 10.
Namespace Formes.Tools

    Public Enum ToolWindowEnum
        Selection
        Diagramme
        XML
        Zoom
        Distance
        Stats
        Calques
        DonneesPanel
        RechercheDonnees
        Donnees
        EditeurLigne
    End Enum
End Namespace
