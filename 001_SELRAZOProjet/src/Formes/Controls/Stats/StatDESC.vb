' Keeps two lists of names, LCla and LVar, which the host fills by calling SetCla and SetVar,
' typically after handling the GetCla and GetVar events that two buttons raise. A name is added to
' either list only if no item in both lists matches it ignoring case, so one name cannot sit in
' both. Two other buttons delete the selected items.
Imports Selrazo.Utilities

Namespace Formes.Controls.Stats
Public Class StatDESC
    Public mFile, mLib As String
    Public Event GetCla()
    Public Event GetVar()

    Public Sub New()

        ' Cet appel est requis par le Concepteur de formulaires Windows.
        InitializeComponent()
        ' The transparent style must be enabled before BackColor is set to Color.Transparent, or
        ' the assignment throws.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent GetCla()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        RaiseEvent GetVar()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Walks from the last index down so RemoveAt does not shift items not yet checked; with
        ' items 1 and 2 selected, 2 goes first, then 1.
        For I As Int16 = Me.LCla.Items.Count - 1 To 0 Step -1
            If Me.LCla.Items(I).Selected Then
                Me.LCla.Items.RemoveAt(I)
            End If
        Next
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        For I As Int16 = Me.LVar.Items.Count - 1 To 0 Step -1
            If Me.LVar.Items(I).Selected Then
                Me.LVar.Items.RemoveAt(I)
            End If
        Next
    End Sub


    Public Sub SetVar(ByVal V As String())
        For I As Int16 = 0 To V.Length - 1
            ' Compares in upper case against both lists, so "age" is skipped if LCla already holds
            ' "AGE", and a repeat inside V is skipped once its first copy is added.
            If Me.IsNewVar(V(I)) And Me.IsNewCla(V(I)) Then Me.LVar.Items.Add(V(I))
        Next
    End Sub

    Public Sub SetCla(ByVal V As String())
        For I As Int16 = 0 To V.Length - 1
            If Me.IsNewVar(V(I)) And Me.IsNewCla(V(I)) Then Me.LCla.Items.Add(V(I))
        Next
    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean
        For Each LVItm As ListViewItem In Me.LVar.Items
            If LVItm.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

    Private Function IsNewCla(ByVal V As String) As Boolean
        For Each LVItm As ListViewItem In Me.LCla.Items
            If LVItm.Text.ToUpper = V.ToUpper Then Return False
        Next
        Return True
    End Function

End Class
End Namespace
