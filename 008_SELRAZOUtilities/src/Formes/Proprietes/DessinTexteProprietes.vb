' Provides a dialog for editing a cloned text-drawing object: the user edits its label, format,
' position, background, alignment, angle, margins, offsets, arc and font, and sees a live preview.
' Load fills the choice lists from enum names, copies the object's values into the controls, and
' builds a picture list of saved texts. Every control change routes through ReInitProprietes,
' while Lock is raised during code-driven updates. The same panel can save, delete or load named
' texts, and the caller reads mTexte once the dialog returns OK.
Option Explicit On

Imports SELRAZO.Utilities.Dessin

Namespace Formes.Proprietes
Partial Class DessinTexteProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Works on a clone of the object passed to the constructor, so Cancel leaves the caller's
    ''' original untouched.
    ''' </summary>
    Public mTexte As SELRAZO.Utilities.Dessin.MyTexte
    Public mCheckPos As Boolean = True
    Public mNeedTexte As Boolean = True


    ''' <summary>
    ''' Starts True and is cleared only at the end of Load; it is raised again around updates that
    ''' fill controls from code rather than from the user.
    ''' </summary>
    Private Lock As Boolean = True

    Public Sub New(ByVal T As MyTexte, ByVal CheckPos As Boolean, ByVal NeedTexte As Boolean)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCheckPos = CheckPos
        mNeedTexte = NeedTexte
        ' Cloning here means every later edit, preview and load changes only this dialog's copy.
        mTexte = CType(T.Clone(), MyTexte)
    End Sub

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim V As String
        'Alignement paragraphe
        Alignement.Items.Clear()
        For Each V In [Enum].GetNames(GetType(System.Drawing.StringAlignment))
            Alignement.Items.Add(V)
        Next
        ' Each list is filled before its Text is set so the first enum name is a valid default;
        ' InitProprietes below replaces it with the object's own value.
        Alignement.Text = CStr(Alignement.Items.Item(0))
        Macros.Items.Clear()
        For Each V In [Enum].GetNames(GetType(MyTexte.ListeMacrosVariables))
            Macros.Items.Add(V)
        Next
        TPos.Items.Clear()
        For Each V In [Enum].GetNames(GetType(MyTexte.TypePositionTexte))
            TPos.Items.Add(V)
        Next
        TPos.Text = CStr(TPos.Items.Item(0))

        LForme.Items.Clear()
        For Each V In [Enum].GetNames(GetType(MyTexte.TypeBackground))
            LForme.Items.Add(V)
        Next
        LForme.Text = CStr(LForme.Items.Item(0))

        P.Invalidate()


        InitProprietes()

        ' Clears the name when the object does not count as named for the current position check,
        ' so no saved entry is preselected.
        If Not mTexte.IsNamed(mCheckPos) Then mTexte.Nom = ""
        InitListeTexte(mTexte.Nom)

        Button8.IsBack = True
        ' The button shows a clone of the background, so its preview cannot alter the object's own
        ' background.
        Button8.Back = CType(mTexte.Back.Clone(), SELRAZO.Config.IBackground)

        Button2.IsBack = True
        Button2.Back = CType(mTexte.BackTexte.Clone(), SELRAZO.Config.IBackground)


        Lock = False
    End Sub


    Private Sub InitProprietes()
        Libelle.Text = mTexte.MacroTexte
        TFormat.Text = mTexte.mFormat
        TPos.Text = mTexte.mPosText.ToString
        LForme.Text = mTexte.mBackType.ToString
        Alignement.Text = mTexte.Align.ToString
        Angle.Value = CDec(mTexte.Angle)
        MargeX.Value = CDec(mTexte.mMarge.Width)
        MargeY.Value = CDec(mTexte.mMarge.Height)
        OffsetX.Value = CDec(mTexte.mOffset.X)
        OffsetY.Value = CDec(mTexte.mOffset.Y)

        IsArc.Checked = mTexte.IsArc
        ArcEspace.Value = CDec(mTexte.Arc.Espace)
        ' Tension is shown as a percentage, so 0.5 displays as 50.
        ArcTension.Value = CDec(mTexte.Arc.Tension * 100)
        ' The "upper" box is ticked only when the arc sign is exactly 1; any other value unticks
        ' it.
        If mTexte.Arc.Signe = 1 Then ArcHaut.Checked = True Else ArcHaut.Checked = False

        FD.Font = mTexte.F

    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim TTemp As MyTexte
        ' An empty label draws nothing, leaving the panel blank.
        If mTexte.MacroTexte <> "" Then
            TTemp = CType(mTexte.Clone(), MyTexte)
            ' Draws a clone at the panel centre. For a 201 by 100 panel, 201/2 = 100.5 and CInt
            ' rounds to even, giving (100, 50).
            TTemp.Draw(e.Graphics, CInt(P.Width / 2), CInt(P.Height / 2))
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Deletion happens only for an existing name that is not built in, and only after the user
        ' confirms; the list is then rebuilt.
        If Dessin.MyTexte.NomExist(NomFic.Text) Then
            If Not Dessin.MyTexte.IsAssembly(NomFic.Text) Then
                If MsgBox("Voulez-vous supprimer le texte " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Texte") = MsgBoxResult.Ok Then
                    If Dessin.MyTexte.Delete(NomFic.Text) Then
                        InitListeTexte(NomFic.Text)
                    End If
                End If
            Else
                MsgBox(NomFic.Text & " est un texte interne Cynorel, vous ne pouvez pas le supprimer.", MsgBoxStyle.Information, "Texte")
                Exit Sub
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        mTexte.mFleche.SetFleche()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        FD.Font = mTexte.F
        If FD.ShowDialog Then mTexte.F = FD.Font
        ReInitProprietes()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The object, the preview and the button are refreshed only when the background editor
        ' reports a change.
        If mTexte.Back.SetBackground() Then
            ReInitProprietes()
            Button8.IsBack = True
            Button8.Back = CType(mTexte.Back.Clone(), SELRAZO.Config.IBackground)
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If mTexte.BackTexte.SetBackground() Then
            ReInitProprietes()
            Button2.IsBack = True
            Button2.Back = CType(mTexte.BackTexte.Clone(), SELRAZO.Config.IBackground)
        End If
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged, TFormat.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub Angle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Angle.ValueChanged, MargeX.ValueChanged, MargeY.ValueChanged, OffsetX.ValueChanged, OffsetY.ValueChanged, ArcEspace.ValueChanged, ArcTension.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub TPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Alignement.SelectedIndexChanged, TPos.SelectedIndexChanged, LForme.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub ArcHaut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsArc.CheckedChanged, ArcHaut.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Macros_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Macros.SelectedIndexChanged
        Lock = True
        ' Choosing macro X appends "&X" to the label, so macros can be chained one after another.
        Libelle.Text &= "&" & Macros.Text
        Lock = False
        ReInitProprietes()
    End Sub
    Private Function IsValide() As Boolean
        ' An empty label is rejected only when the caller required text; otherwise any label
        ' passes.
        If CStr(Libelle.Text) = "" And mNeedTexte Then Return False
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            ' Applies the same name rule as Load, so an OK result never carries a name that fails
            ' the position check.
            If Not mTexte.IsNamed(mCheckPos) Then mTexte.Nom = ""
            ' Setting DialogResult closes a modally shown dialog and reports OK to the caller.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Aucun texte n'a été saisi pour le texte", MsgBoxStyle.Information, "Texte")
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Nom As String

        ' The name is read before saving so the rebuilt list can reselect the text just saved.
        Nom = NomFic.Text
        If SaveXML() Then InitListeTexte(Nom)
    End Sub

    Private Function SaveXML() As Boolean
        If CStr(NomFic.Text) = "" Then
            MsgBox("Vous devez choisir un nom pour le texte", MsgBoxStyle.Information, "Couleurs")
            Return False
        Else
            ' Built-in names cannot be overwritten; the user must choose another name.
            If Not Dessin.MyTexte.IsAssembly(NomFic.Text) Then
                mTexte.SaveXML(NomFic.Text)
                MsgBox("Le texte " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Le texte " & NomFic.Text & " est un texte interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End If
    End Function

    Public Sub InitListeTexte(ByVal Defaut As String)
        Dim List As ArrayList = Dessin.MyTexte.GetListe(False)
        Dim ImageList As ArrayList = Dessin.MyTexte.ImageListeImages
        Dim ILC As New ImageList
        ' The first image sets the size of every list image, so at least one image must exist and
        ' the image list must be at least as long as the name list.
        Dim BMS As Bitmap = CType(ImageList.Item(0), Bitmap) ' Image 
        Dim i As Integer

        ILC.ImageSize = BMS.Size
        ILC.ColorDepth = ColorDepth.Depth32Bit
        Dim OldILC As ImageList = SchCoul.ImageList
        SchCoul.ImageList = ILC
        ' Disposes the previous picture list only after the combo has switched to the new one.
        If OldILC IsNot Nothing AndAlso OldILC IsNot ILC Then OldILC.Dispose()
        SchCoul.Items.Clear()
        For i = 0 To List.Count - 1
            ILC.Images.Add(ImageList.Item(i))
            ' Each item stores its index i, which pairs it with the image added at the same index.
            SchCoul.Items.Add(New SELRAZO.Windows.Forms.MyComboBoxItem(CStr(List.Item(i)), i))
        Next
        SchCoul.Text = Defaut
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        Dim Item As Dessin.MyTexte = Dessin.MyTexte.Open(SchCoul.Text)
        If Item IsNot Nothing Then
            ' Loading a saved text copies its properties into the working clone, then refreshes
            ' the controls under Lock and repaints the preview.
            mTexte.GetProprietesFromOpen(Item, mCheckPos)
            mTexte.Nom = Item.Nom
            NomFic.Text = SchCoul.Text

            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub

    Private Sub SchRadar_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDown
        Dim Box As SELRAZO.Windows.Forms.MyComboBox = CType(sender, SELRAZO.Windows.Forms.MyComboBox)
        If Box.ImageList IsNot Nothing Then
            Box.ItemHeight = Box.ImageList.ImageSize.Height
            ' The drop-down is twice the image height but never under 300, so a 64-pixel image
            ' gives 300 and a 200-pixel image gives 400.
            Box.DropDownHeight = Math.Max(2 * Box.ImageList.ImageSize.Height, 300)
            Box.DropDownWidth = Box.ImageList.ImageSize.Width + 100
            Box.Height = 16
        End If
    End Sub

    Private Sub SchRadar_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDownClosed
        ' Restores the compact item height once the picture-sized drop-down closes.
        CType(sender, SELRAZO.Windows.Forms.MyComboBox).ItemHeight = 16
    End Sub
End Class
End Namespace
