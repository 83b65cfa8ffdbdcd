' Keeps the open MyProjet forms and an active index for SelectProjet. Add makes each new form
' active, and Remove keeps the active index on the same form or clamps it. Reading an index that
' is not held creates a MyProjet form, shows it as an MDI child of Champs.Maman and adds it, so
' the indexer returns a form in every case.
Imports Selrazo.Config

Public Class ProjetCollec
    Inherits CollectionBase

    Private mIndex As Short = 0

    Public ReadOnly Property ActiveIndex() As Short
        Get
            ActiveIndex = mIndex
        End Get
    End Property

    Public Property SelectProjet() As Cynorel.Formes.MyProjet
        Get

            SelectProjet = CType(List.Item(mIndex), Cynorel.Formes.MyProjet)

        End Get
        Set(ByVal Value As Cynorel.Formes.MyProjet)

            mIndex = CShort(List.IndexOf(Value))

        End Set
    End Property

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Cynorel.Formes.MyProjet
        Get
            Try
                Item = CType(List.Item(Index), Cynorel.Formes.MyProjet)
            Catch ex As Exception

                Dim mGr As Cynorel.Formes.MyProjet

                mGr = New Cynorel.Formes.MyProjet
                mGr.MdiParent = Champs.Maman
                mGr.Show()

                Add(mGr)
                Item = mGr

            End Try
        End Get
    End Property

    Public Sub Add(ByVal mGr As Cynorel.Formes.MyProjet)


        List.Add(mGr)
        ' CShort throws OverflowException once a position passes 32767.
        mIndex = CShort(List.IndexOf(mGr))

    End Sub

    Public Sub Remove(ByVal Index As Integer)

        If Index > Count - 1 Or Index < 0 Then Exit Sub

        Try
            List.RemoveAt(Index)

            ' Shifting down keeps the active form the same when an earlier form is removed.
            If Index < mIndex Then mIndex = CShort(mIndex - 1)

            'Put cursor on next item
            If mIndex > List.Count - 1 Then
                ' Example: forms 0..2 with mIndex 2; removing 2 leaves Count 2, so mIndex becomes
                ' 1.
                mIndex = CShort(List.Count - 1)
            End If

        Catch
            LANGMESSAGES.GetAvertissement("Mother.9")
        End Try

    End Sub

End Class
