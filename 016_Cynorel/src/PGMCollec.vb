Imports Selrazo.Config
Imports Selrazo.Editeur

''' <summary>
''' Tracks the program editor windows and which one is active. Reading an index that does not exist
''' opens a new editor instead of failing.
''' </summary>
Public Class PGMCollec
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
    Public Property SelectPgm() As PgmEdit
        Get
            Return (Item(mIndex))
        End Get
        Set(ByVal Value As PgmEdit)
            ' An editor not in the list gives -1, which AfficheFenetres then skips.
            mIndex = List.IndexOf(Value)
        End Set
    End Property

    ''' <summary>Recherche de la page référencée</summary>
    ''' <param name="Index">Index de la page recherchée</param>
    Public Default ReadOnly Property Item(ByVal Index As Int32) As PgmEdit
        Get
            Try
                Return (CType(List(Index), PgmEdit))
            Catch ex As Exception
                ' Any failed lookup, such as an out-of-range index, creates, shows and adds a new
                ' editor, and Add makes it the active one.
                Dim MonPGM As New PgmEdit
                MonPGM.MdiParent = Maman
                MonPGM.Show()
                Add(MonPGM)
                Return (MonPGM)
            End Try
        End Get
    End Property

    Public Sub Add(ByVal mPgm As PgmEdit)
        List.Add(mPgm)
        mIndex = List.IndexOf(mPgm)
    End Sub

    ''' <summary>Efface un élément d'index Index</summary>
    ''' <param name="Index">Index de suppression</param>
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
            If Index < mIndex Then mIndex -= 1S
            ' Keeps the active index within the list. Emptying the list leaves it at -1.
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
            Item(I).RT.CacheFenetres()
        Next
    End Sub

    ''' <summary>Affiche les fenêtres de l'objet actif</summary>
    Public Sub AfficheFenetres()
        ' Checked first because Item would open a new window for an invalid index.
        If mIndex >= 0 And mIndex < List.Count Then _
            Item(mIndex).RT.AfficheFenetres()
    End Sub
End Class
