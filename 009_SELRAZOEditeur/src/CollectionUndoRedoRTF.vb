Imports Selrazo.Config.Déclarations

Public Class CollectionUndoRedoRTF
    Inherits System.Collections.CollectionBase
    ' Cette instance de <see cref="T:System.Collections.CollectionBase"/>  contient les différentes implémentations RTF 
    Public Sub New()
        ' Contructeur
    End Sub
    Default Public ReadOnly Property Item(ByVal Index As Int32) As String
        Get
            ' Retourne l'objet <see cref="T:System.String"/>  à l'index demandé
            Try
                Return CStr(List.Item(Index))
            Catch ex As Exception
            End Try
            ' An invalid index or a failed conversion returns Nothing instead of throwing.
            Return Nothing
        End Get
    End Property

    Public Sub Add(ByVal mStr As String)
        ' Ajoute un objet <see cref="T:System.String"/>  à la collection
        Me.List.Add(mStr)
        ' Adding a 31st entry removes index 0, the oldest, so the history never holds more than
        ' thirty entries.
        If Me.List.Count > 30 Then Me.Remove(0)
    End Sub
    ''' <summary>
    ''' An index outside 0 to Count - 1 is ignored without error.
    ''' </summary>
    Public Sub Remove(ByVal Index As Int32)
        ' Supprime l'élément a l'index donné
        ' Vérifie la validité de l'index passé
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        ' Enlève
        Try
            List.RemoveAt(Index)
        Catch
            LANGMESSAGES.GetAvertissement("Mother.9")
        End Try
    End Sub
End Class
