' Keeps a form in step with a shared collection of titles and lets the user add, edit, delete and
' preview them. The list CL shows one positional label per title, in collection order, so its
' selected index is used directly as the item index in mTitres. Each button changes mTitres in
' place and then calls ReInitCL, which rebuilds the list and repaints the preview panel P. P_Paint
' draws the selected title.
Imports Selrazo.Config
Namespace Formes.Dessin.Titres
Partial Public Class DessinTitres
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' The collection the buttons edit in place. Its item indices match the positions of the labels
    ''' in CL.
    ''' </summary>
    Public mTitres As Selrazo.Carte.Couches.Titres.MyTitre2s
    Dim IsLock As Boolean = False
    Public Sub New(ByVal Ts As Selrazo.Carte.Couches.Titres.MyTitre2s)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Ajoutez un code d'initialisation après l'appel InitializeComponent().
        mTitres = Ts
    End Sub

    Private Sub DessinTitres_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ReInitCL()
    End Sub
    ''' <summary>
    ''' Labels are positional, so with three titles the list reads "Titre 1" to "Titre 3", and they
    ''' renumber after a deletion. The entry for P is selected if P is given, otherwise the first
    ''' entry is selected.
    ''' </summary>
    Public Function ReInitCL(Optional ByVal P As Selrazo.Carte.Couches.Titres.MyTitre2 = Nothing)
        CL.Text = ""
        CL.Items.Clear()
        If mTitres.Count <> 0 Then     'Liste des menus
            For i = 1 To mTitres.Count
                CL.Items.Add("Titre " & i.ToString)
            Next

            If Not (P Is Nothing) Then
                ' P must belong to mTitres for IndexOf to return a usable position.
                CL.Text = CL.Items(mTitres.IndexOf(P))
            Else
                CL.Text = CL.Items(0)
            End If
            ' Me is needed because the parameter P hides the panel.
            Me.P.Invalidate()
        End If
    End Function
#Region " Gestion Titre "

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim m As New Selrazo.Carte.Couches.Titres.MyTitre2
        If mTitres.Count > 0 Then
            ' A new title starts as a copy of the last one and so inherits its settings.
            m = mTitres.Item(mTitres.Count - 1).Clone
        Else
            ' The first title takes the text style of the titles' preset.
            m.mT = New Selrazo.Utilities.Dessin.MyTexte("Titre")
        End If
        ' With two titles this gives "Titre 3", which matches the label the title will get in the
        ' list.
        m.mT.mMacroTexte = "Titre " & (mTitres.Count + 1).ToString

        Dim F As New DessinTitre(m)
        If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mTitres.Add(F.mTitre)
            ReInitCL(F.mTitre)
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mTitres.Count = 0 Then
            MsgBox("Aucun titre n'est sélectionné pour être modifié !", MsgBoxStyle.Exclamation, "Titre")
            Exit Sub
        End If
        Dim T As Selrazo.Carte.Couches.Titres.MyTitre2 = mTitres.Item(CL.SelectedIndex)
        If Not (T Is Nothing) Then
            Dim F As New DessinTitre(T)
            If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The edited values are copied into the existing object, so the title keeps its
                ' place in the collection.
                T.GetProprietesFrom(F.mTitre)
                ReInitCL(mTitres.Item(CL.SelectedIndex))
            End If
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim Ti1 As Selrazo.Carte.Couches.Titres.MyTitre2 = mTitres.Item(CL.SelectedIndex)
            If Not (Ti1 Is Nothing) Then
                mTitres.Remove(Ti1.Calque)
                ReInitCL()
            End If
        Catch ex As Exception
            ' Any failure is reported and the list is rebuilt.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Titre")
            ReInitCL()
        End Try

    End Sub

    Private Sub CL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CL.SelectedIndexChanged
        P.Invalidate()
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim n As Integer = CL.SelectedIndex
        If mTitres.Count > 0 Then
            If n >= 0 And n < mTitres.Count Then
                ' Drawing uses a clone so that setting bounds to the panel, for example
                ' 10,10,280,180 for a 300x200 panel, leaves the stored title unchanged.
                Dim T As Selrazo.Carte.Couches.Titres.MyTitre2 = mTitres.Item(CL.SelectedIndex).Clone
                T.mBounds = New Rectangle(10, 10, P.Width - 20, P.Height - 20)
                T.Draw(e.Graphics)
            End If
        End If
    End Sub
#End Region


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Edits are already in mTitres, so this only closes the form with OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
