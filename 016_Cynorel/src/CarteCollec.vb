' Manages the open Cartes map windows, tracking an active index that Add sets to each new window
' and Remove shifts or clamps. Reading an out-of-range index creates a map window and shows it as
' an MDI child of Champs.Maman. It then loads the default map into that window and adds it, which
' also makes it active. CacheFenetres and AfficheFenetres pass hide and show requests to each
' window's CartesControl1.
Option Strict Off
Option Explicit On

Imports Selrazo.Config
Imports Selrazo.Windows.Forms

<Serializable()> Public Class CarteCollec
    Inherits CollectionBase

    Private mIndex As Short = 0

    Public Property ActiveIndex() As Short
        Get
            ActiveIndex = mIndex
        End Get
        Set(ByVal Value As Short)
            ' Out-of-range values are ignored, so mIndex keeps its previous value.
            If Value >= 0 And Value < List.Count Then
                mIndex = Value
            End If
        End Set
    End Property

    Public Property SelectedCarte() As IMyForm
        Get

            SelectedCarte = CType(List.Item(mIndex), Cartes)

        End Get
        Set(ByVal Value As IMyForm)

            mIndex = CShort(List.IndexOf(Value))

        End Set
    End Property

    Default Public Property Item(ByVal Index As Integer) As Cartes
        Get
            Try
                Item = List.Item(Index)
            Catch ex As Exception

                Dim mGr As Cartes

                mGr = New Cartes
                mGr.MdiParent = Champs.Maman
                mGr.Show()
                ' The default map loads after Show, so the window already exists when it fills.
                mGr.CartesControl1.LoadCarteDefaut()

                Add(mGr)
                Item = mGr

            End Try
        End Get
        Set(ByVal Value As Cartes)
            List.Item(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal mGr As Cartes)


        List.Add(mGr)
        mIndex = CShort(List.IndexOf(mGr))

    End Sub

    Public Sub Remove(ByVal Index As Integer)

        If Index > Count - 1 Or Index < 0 Then Exit Sub

        Try
            List.RemoveAt(Index)

            ' Example: windows 0..3 with mIndex 2; removing 1 sets mIndex to 1, the same window.
            If Index < mIndex Then
                mIndex = CShort(mIndex - 1)
            End If

            'Put cursor on next item
            If mIndex > List.Count - 1 Then
                ' Removing the last window gives mIndex -1, which AfficheFenetres checks before
                ' use.
                mIndex = CShort(List.Count - 1)
            End If

        Catch
            LANGMESSAGES.GetAvertissement("Mother.9")
        End Try

    End Sub

    Public Sub CacheFenetres(ByVal Except As IMyForm)
        Dim i As Integer

        For i = 0 To List.Count - 1
            ' A Cartes argument is spared from hiding; any other form, or Nothing, hides every
            ' map's windows.
            If TypeOf Except Is Cartes Then
                If Except IsNot item(i) Then
                    item(i).CartesControl1.CacheFenetres()
                End If
            Else
                item(i).CartesControl1.CacheFenetres()
            End If
        Next i

    End Sub

    Public Sub AfficheFenetres()
        ' Only the active map's windows are shown; the check skips the call when the list is
        ' empty.
        If ActiveIndex >= 0 And ActiveIndex < List.Count Then
            Item(ActiveIndex).CartesControl1.AfficheFenetres()
        End If
    End Sub

End Class
