' Keeps at most one BaseDeDonnees window and tracks which position is active. Add stores a window
' only while the collection is empty, so the indexer falls back to that one window, or creates it
' and shows it as an MDI child of Champs.Maman when none is held. SelectBDD reads or moves the
' active position, and Remove clamps it to the shortened list.
Imports Selrazo.Config

Public Class BDDCollec
    Inherits CollectionBase

    Private mIndex As Short = 0

    Public ReadOnly Property ActiveIndex() As Short
        Get
            ActiveIndex = mIndex
        End Get
    End Property

    Public Property SelectBDD() As BaseDeDonnees
        Get

            SelectBDD = CType(List.Item(mIndex), BaseDeDonnees)

        End Get
        Set(ByVal Value As BaseDeDonnees)

            ' IndexOf gives -1 for a window that is not held, and mIndex then takes that value.
            mIndex = CShort(List.IndexOf(Value))

        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As BaseDeDonnees
        Get
            ' When the index is out of range, a new database window opens inside Champs.Maman and
            ' is returned. If a window is already held, that window is returned instead.
            Try
                Item = CType(List.Item(Index), BaseDeDonnees)
            Catch ex As Exception

                If Count > 0 Then Return CType(List.Item(mIndex), BaseDeDonnees)

                Dim mGr As BaseDeDonnees

                mGr = New BaseDeDonnees
                mGr.MdiParent = Champs.Maman
                mGr.Show()

                Add(mGr)
                Item = mGr

            End Try
        End Get
    End Property

    Public Sub Add(ByVal mGr As BaseDeDonnees)

        ' A second window passed here is silently ignored, which keeps the single-window rule.
        If Count = 0 Then
            List.Add(mGr)
            ' Because the list was empty before the add, this always sets mIndex to 0.
            mIndex = CShort(List.IndexOf(mGr))
        End If

    End Sub

    Public Sub Remove(ByVal Index As Integer)

        If Index > Count - 1 Or Index < 0 Then Exit Sub

        Try
            List.RemoveAt(Index)

            'Put cursor on next item
            If mIndex > List.Count - 1 Then
                ' Example: removing the only window leaves Count 0, so mIndex becomes -1 until Add
                ' sets it back to 0.
                mIndex = CShort(List.Count - 1)
            End If

        Catch
            LANGMESSAGES.GetAvertissement("Mother.9")
        End Try

    End Sub

    Public Sub CacheFenetres(ByVal Except As Selrazo.Windows.Forms.IMyForm)
    End Sub

    Public Sub AfficheFenetres()
    End Sub
End Class
