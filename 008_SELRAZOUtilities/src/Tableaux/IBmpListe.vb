' Declares a dictionary of IBmpCalque layers keyed by calque name. OrderDraw holds the names as a
' List(Of String), with lookup and insertion of names by index. Drawing runs through DrawGROS and
' DrawGROSMovable with a file number and left/top offsets. AddCalque and RemoveCalque are raised
' as events.
Imports Selrazo.Utilities.Dessin
Imports System
Imports System.Collections
Imports System.Collections.Generic


Namespace Tableaux
Public Interface IBmpListe
    Inherits IDictionary
    Default Overloads Property Item(ByVal NomCalque As String) As IBmpCalque
    Default Overloads Property Item(ByVal Index As Int32) As IBmpCalque
    ''' <summary>
    ''' Because of this Object overload, a String or Int32 argument still binds to the narrower
    ''' indexer, and only other types reach this one.
    ''' </summary>
    Default Overloads Property Item(ByVal ParentObject As Object) As IBmpCalque
    Overloads Sub Add(ByVal StrCalque As String, ByVal BmpCalque As IBmpCalque)
    Overloads Sub Remove(ByVal StrCalque As String)
    Overloads Function Contains(ByVal StrCalque As String) As Boolean
    Property OrderDraw() As List(Of String)
    Function GetIndiceOrder(ByVal StrCalque As String) As Int32
    Sub InsertBefore(ByVal Index As Int32, ByVal StrCalque As String)
    Sub InsertAfter(ByVal Index As Int32, ByVal StrCalque As String)
    Sub InsertOrder(ByVal Index As Int32, ByVal NomCalque As String)
    Sub DrawGROS(ByVal g As Drawing.Graphics, ByVal NumFile As Int32, ByVal L As Int32, ByVal T As Int32)
    Sub DrawGROSMovable(ByVal g As Drawing.Graphics, ByVal NumFile As Int32, ByVal L As Int32, ByVal T As Int32)
    Sub Dispose()
    Sub SetParent(ByVal Parent As Object)
    Event AddCalque()
    Event RemoveCalque()
End Interface
End Namespace
