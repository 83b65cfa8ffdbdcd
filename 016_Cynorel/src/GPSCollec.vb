Imports Selrazo.Carte
Imports Selrazo.Config

''' <summary>
''' Tracks the GPS map windows inside Maman and which one is active. Reading an index that does not
''' exist opens a new map instead of failing.
''' </summary>
Public Class GPSCollec
    Inherits CollectionBase

    ''' <summary>Stoque l'index de l'objet actif</summary>
    Private mIndex As Int16 = 0

    ''' <summary>Affecte ou retourne l'index actif de la collection</summary>
    ''' <value>Index de la page dans la collection</value>
    Public Property ActiveIndex() As Int16
        Get
            Return (mIndex)
        End Get
        Set(ByVal Value As Int16)
            ' Out-of-range values are ignored, so the previous active index is kept.
            If Value >= 0 And Value < List.Count Then mIndex = Value
        End Set
    End Property

    ''' <summary>Raccourci pour affecter l'objet actif</summary>
    Public Property SelectedGPS() As GPS
        Get
            If mIndex < 0 Or mIndex >= List.Count Then Return Nothing
            Return (List(mIndex))
        End Get
        Set(ByVal Value As GPS)
            ' A map not in the list gives -1, which AfficheFenetres then skips.
            mIndex = List.IndexOf(Value)
        End Set
    End Property

    ''' <summary>Recherche de la page référencée</summary>
    ''' <param name="Index">Index de la page recherchée</param>
    Public Default Property Item(ByVal Index As Integer) As GPS
        Get
            Try
                Return (CType(List(Index), GPS))
            Catch ex As Exception
                ' Any failed lookup creates, shows and adds a new map, and Add makes it active.
                Dim MonGPS As New GPS
                MonGPS.MdiParent = Maman
                MonGPS.Show()
                Add(MonGPS)
                Return (MonGPS)
            End Try
        End Get
        Set(ByVal Value As GPS)
            ' This only replaces an existing entry. An index outside the list throws here instead
            ' of opening a window.
            List(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal mGr As GPS)
        List.Add(mGr)
        mIndex = List.IndexOf(mGr)
    End Sub

    ''' <summary>Efface un élément d'index Index</summary>
    ''' <param name="Index">Index de suppression</param>
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
            If Index < mIndex Then mIndex -= 1S
            ' Example: with 3 maps and index 2 active, removing one leaves index 1 active.
            If mIndex > List.Count - 1 Then mIndex = List.Count - 1
        Catch
            LANGMESSAGES.GetAvertissement("Mother.9")
        End Try
    End Sub

    ''' <summary>Cache tous les enfants visibles (sauf celui passé en argument)</summary>
    ''' <param name="Except">Page à laisser visible</param>
    Public Sub CacheFenetres(ByVal Except As Selrazo.Windows.Forms.IMyForm)
        Dim I As Integer

        ' Boucle de parcours de tous les objets de la collection
        For I = 0 To List.Count - 1
            If TypeOf Except Is Cartes Then
                ' The exception applies only when Except is a Cartes, and it is matched by
                ' reference.
                If Except Is Item(I) Then Continue For
            End If
            Item(I).CartesControl1.CacheFenetres()
        Next
    End Sub

    ''' <summary>Affiche les fenêtres de l'objet actif</summary>
    Public Sub AfficheFenetres()
        ' Checked first because Item would open a new map for an invalid index.
        If mIndex >= 0 And mIndex < List.Count Then _
            Item(mIndex).CartesControl1.AfficheFenetres()
    End Sub
End Class
