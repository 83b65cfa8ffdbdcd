' Eleven window kinds; IMyForm.TypeFenetre reports one of them for each form.
Imports System

Namespace ToolStrip
Public Enum TypeDeFenetre
   PGM
   Carte
   Donnees
   Dessin
   FondDeCarte
   Journal
   Graphique
   Projet
   BaseDeDonnees
   BaseDeDonneesData
   TraceGPS
End Enum
End Namespace
