' Fills SchCoul with one image-only entry per variable of Vars, taking names and preview images
' from MyListeVariables. It resizes the control as the list opens and closes. Assigning Variables
' rebuilds the list with no selection.
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Windows.Forms

Public Class MyDropDownVariables

    Public Vars As MyVariables

    Public Property Variables() As MyVariables
        Get
            Return Me.Vars
        End Get
        Set(ByVal Value As MyVariables)
            Vars = Value
            InitListe("")
        End Set
    End Property

    Public Sub InitListe(ByVal Defaut As String)

        Dim Liste As New ArrayList
        Dim ListeImg As New ArrayList
        ' With no Vars, both lists stay empty and the combo ends up with no items.
        If Vars IsNot Nothing Then
            Liste = MyListeVariables.GetListe(Vars)
            ListeImg = MyListeVariables.GetListeImages(Vars)
        End If
        Dim imgListe As New ImageList
        Dim B As System.Drawing.Bitmap
        ' The first image sets the ImageList size; with no images the ImageList keeps its default
        ' size.
        If ListeImg.Count > 0 Then
            B = ListeImg(0)
            imgListe.ImageSize = B.Size
        End If
        imgListe.ColorDepth = ColorDepth.Depth32Bit
        Dim AncienneListe As ImageList = SchCoul.ImageList
        ' The new list is attached before the old one is disposed, so SchCoul never holds a
        ' disposed ImageList.
        SchCoul.ImageList = imgListe
        SchCoul.Items.Clear()
        If AncienneListe IsNot Nothing AndAlso AncienneListe IsNot imgListe Then
            AncienneListe.Dispose()
        End If
        Me.SchCoul.ShowText = False

        For J = 0 To Liste.Count - 1
            ' Image J pairs with item J, so the image list must hold at least as many entries as
            ' the name list.
            imgListe.Images.Add(ListeImg(J))
            SchCoul.Items.Add(New MyComboBoxItem(Liste(J), J))
        Next

        SchCoul.Text = Defaut
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged

    End Sub
    Private Sub SchRadar_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDown
        Dim s As MyComboBox
        s = sender
        If s.ImageList IsNot Nothing Then
            s.ItemHeight = s.ImageList.ImageSize.Height
            ' The drop-down is at least 300 pixels tall: a 40-pixel image gives max(80, 300) =
            ' 300, and a 200-pixel image gives 400.
            s.DropDownHeight = Math.Max(2 * s.ImageList.ImageSize.Height, 300)
            s.DropDownWidth = s.ImageList.ImageSize.Width
            s.Height = 16
        End If

        Me.Height = SchCoul.Height
    End Sub
    Private Sub SchRadar_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDownClosed
        Dim s As MyComboBox
        s = CType(sender, MyComboBox)
        ' Returns to the 16-pixel closed item height, and the control shrinks back to the combo's
        ' height.
        s.ItemHeight = 16
        Me.Height = SchCoul.Height
    End Sub
End Class
