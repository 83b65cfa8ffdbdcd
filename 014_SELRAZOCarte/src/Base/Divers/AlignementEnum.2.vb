' Lists three alignment choices; Centre, value 0, is the default.
Imports System.Drawing.Drawing2D

Namespace Base.Divers

Public Enum AlignementEnum
    Centre
    Gauche
    Droite
End Enum


End Namespace
