' A disposable host holding an IBmpListe and row IDs, with redraw calls for everything, one ID, or
' the final bitmap.
Imports Selrazo.Config.Index
Namespace Tableaux
Public Interface ITableauAble
    Inherits IDisposable
    Property BmpListe() As IBmpListe
    Property FilesID() As MyRowIDArray
    Sub AddFilesID(ByVal R As Rectangle)
    Sub RedrawTableaux()
    Sub RedrawTableaux(ByVal ID As String)
    Sub RedrawBMPFinal()
    Sub RedrawBMPFinalPartiel()
    Sub Invalidate()
End Interface
End Namespace
