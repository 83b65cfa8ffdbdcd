' Provides a dialog that edits a working border object built from the caller's border by `Clone`.
' It offers a combo of saved borders that can be loaded into that object, saved under a name or
' deleted. Load fills the style combos from enum names, and `InitProprietes` copies the border's
' values into the controls. Each control change calls `ReInitProprietes`, which writes every
' control back into the border and repaints the preview. The shared `Lock` flag stops those writes
' while `InitProprietes` is filling the controls after a saved border is chosen.
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Dessin
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Formes.Proprietes
Partial Public Class BordReseau
    Inherits MyToolBoxStyle

    Sub New(ByVal B As MyBordReseau)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' All edits go to the object returned by `Clone`, not to `B` itself, and the preview panel
        ' draws that object through `PApercu_Paint`.
        Me.mBord = CType(B.Clone, MyBordReseau)
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Private Sub Bord_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim s As String
        DashStyle.Items.Clear()
        For Each s In System.Enum.GetNames(GetType(IBord.TypeBordure))
            DashStyle.Items.Add(s)
        Next
        Pointille.Items.Clear()
        For Each s In System.Enum.GetNames(GetType(DashCap))
            Pointille.Items.Add(s)
        Next
        InitProprietes()
        ' An unnamed border gets an empty name, so the list built next is given empty default text
        ' rather than a stale name.
        If Not mBord.IsNamed Then mBord.Nom = ""
        InitListeBackGround(mBord.Nom)
        Lock = False
    End Sub
    Public Sub InitProprietes()
        P.BackColor = mBord.Color1
        P2.BackColor = mBord.Color2

        Ep1.Value = CDec(mBord.DWidth1)
        Ep2.Value = CDec(mBord.DWidth2)
        Esp1.Value = CDec(mBord.Espace1)
        Esp2.Value = CDec(mBord.Espace2)
        EspT.Value = CDec(mBord.EspaceDot)
        LongT.Value = CDec(mBord.LongueurDot)
        Tension.Value = CDec(mBord.Tension)
        Opacite.Value = CDec(mBord.Opacite)
        IsBord.Checked = mBord.IsBord

        ' Any exception from these two assignments is swallowed, and the combos keep whatever text
        ' they had.
        Try

            DashStyle.Text = mBord.mType.ToString
            Pointille.Text = mBord.Pointille.ToString

        Catch ex As Exception

        End Try
        Lock = False
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Both colour boxes share this handler, and the sender decides which box, and so which colour,
    ''' is edited.
    ''' </summary>
    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P.Click, P2.Click
        Dim Pic As PictureBox = CType(sender, PictureBox)
        CDCol.Color = Pic.BackColor

        CDCol.ShowDialog()
        Me.Invalidate(True)
        Pic.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ep1.ValueChanged, Ep2.ValueChanged, Esp1.ValueChanged, Esp2.ValueChanged, Opacite.ValueChanged, LongT.ValueChanged, EspT.ValueChanged, Tension.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub DashStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DashStyle.SelectedIndexChanged, Pointille.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub IsBord_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBord.CheckedChanged
        ReInitProprietes()
    End Sub
    Public Sub ReInitProprietes()
        If Lock Then Exit Sub
        mBord.Color1 = P.BackColor
        mBord.Color2 = P2.BackColor
        mBord.DWidth1 = CSng(Ep1.Value)
        mBord.DWidth2 = CSng(Ep2.Value)
        mBord.Espace1 = CSng(Esp1.Value)
        mBord.Espace2 = CSng(Esp2.Value)
        mBord.EspaceDot = CSng(EspT.Value)
        mBord.LongueurDot = CSng(LongT.Value)
        mBord.IsBord = IsBord.Checked

        ' `CInt` rounds a Decimal to the nearest even integer on halves, so a value of 2.5 is
        ' stored as 2.
        mBord.Tension = CInt(Tension.Value)
        mBord.Opacite = CInt(Opacite.Value)

        Try
            ' `Enum.Parse` accepts a member name or numeric text. An empty or unknown entry
            ' throws, the exception is swallowed, and the previous style values are kept.
            mBord.mType = CInt(System.Enum.Parse(GetType(IBord.TypeBordure), DashStyle.Text))
            mBord.Pointille = CInt(System.Enum.Parse(GetType(Drawing2D.DashCap), Pointille.Text))
        Catch ex As Exception

        End Try
        PApercu.Invalidate()

    End Sub


    ''' <summary>
    ''' Deletes the named border after confirmation, refuses names that `IsAssembly` reports as
    ''' built in, and rebuilds the list once the delete succeeds.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        With NomFic
            If MyBordReseau.NomExist(.Text) Then
                If MyBordReseau.IsAssembly(.Text) Then
                    MsgBox(.Text & " est un texte interne Cynorel, vous ne pouvez pas le supprimer.", MsgBoxStyle.Information, "Texte")
                    Exit Sub
                End If
                If MsgBox("Voulez-vous supprimer le texte " & .Text & " ?", MsgBoxStyle.OkCancel, "Texte") = MsgBoxResult.Ok Then

                    If MyBordReseau.Delete(NomFic.Text) Then
                        InitListeBackGround(NomFic.Text)
                    End If

                End If
            End If
        End With
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The name is captured before saving, so the rebuilt list shows the name that was just
        ' saved.
        Dim StrDefaut As String = NomFic.Text
        If SaveXML() Then
            InitListeBackGround(StrDefaut)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when a non-empty name that is not built in has been saved, and shows a
    ''' message for each of the three cases.
    ''' </summary>
    Private Function SaveXML() As Boolean
        With NomFic
            If .Text = "" Then
                MsgBox("Vous devez choisir un nom pour la bordure", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
            If Not MyBordReseau.IsAssembly(.Text) Then
                mBord.SaveXML(.Text)
                MsgBox("L'arrière plan " & .Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("La bordure " & .Text & " est une bordure interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds the saved-border combo. Name i is paired with image i by index, so the image list
    ''' needs an entry for every name, and item 0 must exist to size the images.
    ''' </summary>
    Public Sub InitListeBackGround(ByVal Defaut As String)
        Dim i As Integer
        Dim Col As ArrayList = MyBordReseau.GetListe(False)
        Dim Images As ArrayList = MyBordReseau.ImageListeImages

        Dim MyImageList As New ImageList
        MyImageList.ImageSize = CType(Images.Item(0), Bitmap).Size
        MyImageList.ColorDepth = ColorDepth.Depth32Bit
        Dim OldImageList As ImageList = SchCoul.ImageList
        SchCoul.ImageList = MyImageList
        SchCoul.Items.Clear()
        ' The old image list is disposed only after the combo has been given the new list and
        ' cleared, so the combo never refers to a disposed list.
        If OldImageList IsNot Nothing Then OldImageList.Dispose()
        For i = 0 To Col.Count - 1
            MyImageList.Images.Add(Images.Item(i))
            SchCoul.Items.Add(New MyComboBoxItem(CStr(Col.Item(i)), i))
        Next
        SchCoul.Text = Defaut
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim Fond As MyBordReseau
        ' When `Open` returns Nothing, the working border and the controls stay unchanged.
        Fond = MyBordReseau.Open(SchCoul.Text)
        If Fond IsNot Nothing Then
            mBord.GetProprietesFromBord(Fond)


            mBord.Nom = Fond.Nom
            NomFic.Text = SchCoul.Text


            ' `InitProprietes` sets `Lock` back to False when it finishes. Until then, the change
            ' events raised by filling the controls leave `mBord` untouched.
            Lock = True
            InitProprietes()

            PApercu.Invalidate()
        End If
    End Sub
    Private Sub SchRadar_DropDown(sender As Object, e As System.EventArgs) Handles SchCoul.DropDown
        Dim s As MyComboBox = CType(sender, MyComboBox)
        If s.ImageList Is Nothing Then Exit Sub
        ' Rows grow to the image height while the list is open, and `DropDownClosed` restores them
        ' to 16.
        s.ItemHeight = s.ImageList.ImageSize.Height

        ' The open list is twice the image height but at least 300, so 64-pixel images give 300
        ' and 200-pixel images give 400.
        s.DropDownHeight = Math.Max(2 * s.ImageList.ImageSize.Height, 300)
        s.DropDownWidth = s.ImageList.ImageSize.Width + 100
        s.Height = 16
    End Sub
    Private Sub SchRadar_DropDownClosed(sender As Object, e As System.EventArgs) Handles SchCoul.DropDownClosed
        CType(sender, MyComboBox).ItemHeight = 16
    End Sub

End Class
End Namespace
