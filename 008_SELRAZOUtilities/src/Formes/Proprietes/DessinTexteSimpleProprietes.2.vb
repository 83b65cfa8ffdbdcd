' Dialog for editing a MyTexteSimple: it edits the object returned by Clone on the text passed in,
' and exposes it through mTexte. Load fills the controls while Lock is set, then clears Lock so
' that later edits to the label or font are written back to mTexte by ReInitProprietes, which then
' repaints the preview panel P. The SchCoul combo lists the saved texts with their thumbnails.
' Picking one loads its properties, Button5 saves under the name in NomFic, and Button7 deletes
' that name. Button3 closes with OK only when the label is not empty.
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Windows.Forms

Namespace Formes.Proprietes

    Public Class DessinTexteSimpleProprietes

        ''' <summary>
        ''' Public so that the caller can read the edited text after the dialog returns OK.
        ''' </summary>
        Public mTexte As MyTexteSimple

        ''' <summary>
        ''' Starts True so that setting Libelle.Text during loading does not fire ReInitProprietes
        ''' and overwrite mTexte with half-initialised values.
        ''' </summary>
        Private Lock As Boolean = True

        Public Sub New(ByVal T As MyTexteSimple)

            ' Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
            mTexte = DirectCast(T.Clone, MyTexteSimple)

        End Sub

        Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

            ' Initialise les propriétés
            InitProprietes()
            P.Invalidate()

            ' An unnamed text gets an empty name, so the combo opens with no saved text shown.
            If Not mTexte.IsNamed Then
                mTexte.Nom = ""
            End If
            InitListeTexte(mTexte.Nom)

            Button2.IsBack = True
            Button2.Back = DirectCast(mTexte.BackTexte.Clone, IBackground)

            Lock = False

        End Sub

        Private Sub InitProprietes()

            ' Initialise les propriétés
            If mTexte.MacroTexte = "" Then
                ' An empty MacroTexte puts the default word in the box rather than leaving it
                ' blank.
                Libelle.Text = "Texte"
            Else
                Libelle.Text = mTexte.MacroTexte
            End If

            ' Font
            FD.Font = mTexte.F

        End Sub

        Private Sub ReInitProprietes()

            ' Skipped while loading, and while a saved text is copied in by
            ' SchCoul_SelectedIndexChanged.
            If Lock Then
                Exit Sub

            End If

            ' Initialise le texte de la MyTexteSimple
            mTexte.MacroTexte = Libelle.Text
            ' The same label feeds both MacroTexte and Texte.
            mTexte.Texte = Libelle.Text

            ' Font
            mTexte.F = DirectCast(FD.Font.Clone, Font)

            ' A non-empty name that IsNamed rejects is cleared from both mTexte and the file-name
            ' box.
            If mTexte.Nom <> "" Then
                If Not mTexte.IsNamed Then
                    mTexte.Nom = ""
                    NomFic.Text = ""

                End If

            End If
            P.Invalidate()

        End Sub

        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint

            ' Dessine dans la minature

            ' Texte
            Dim T As MyTexteSimple = DirectCast(mTexte.Clone, MyTexteSimple)
            ' The preview draws a clone carrying the current label, so it reflects typing even
            ' while Lock is set. For example, a 200×80 panel centres the drawing at (100, 40).
            T.MacroTexte = Libelle.Text

            T.Draw(e.Graphics, P.Width / 2, P.Height / 2)
        End Sub

        Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click

            ' Deletion needs an existing name that IsAssembly does not flag, plus an OK
            ' confirmation. The list is then rebuilt with the deleted name as the default.
            If MyTexte.NomExist(NomFic.Text) Then
                If Not MyTexte.IsAssembly(NomFic.Text) Then
                    If MsgBox("Voulez-vous supprimer le texte " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Texte") = MsgBoxResult.Ok Then
                        If MyTexte.Delete(NomFic.Text) Then
                            InitListeTexte(NomFic.Text)

                        End If
                    End If
                Else
                    MsgBox(NomFic.Text & " est un texte interne Cynorel, vous ne pouvez pas le supprimer.", MsgBoxStyle.Information, "Texte")
                    Exit Sub

                End If
            End If

        End Sub

        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click

            ' Police
            FD.Font = mTexte.F
            ' The new font is kept only when CInt of the dialog result is non-zero.
            ' ReInitProprietes then runs either way.
            If CInt(FD.ShowDialog) Then
                mTexte.F = FD.Font

            End If
            ReInitProprietes()

        End Sub

        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' The background changes, and the rest is refreshed, only when SetInterieur returns
            ' True.
            If mTexte.BackTexte.SetInterieur() Then
                ReInitProprietes()
                Button2.IsBack = True
                Button2.Back = DirectCast(mTexte.BackTexte.Clone, IBackground)

            End If
        End Sub

        Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged

            If Lock Then
                Exit Sub

            End If
            ReInitProprietes()

        End Sub

        Private Function IsValide() As Boolean

            ' The only check is that the label is not empty.
            If Libelle.Text = "" Then Return False

            Return True

        End Function
        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

            If IsValide() Then
                If Not mTexte.IsNamed Then
                    mTexte.Nom = ""
                End If

                ' Setting DialogResult closes the modal dialog, and the caller then reads mTexte.
                DialogResult = DialogResult.OK
            Else
                MsgBox("Aucun texte n'a été saisi pour le texte", MsgBoxStyle.Information, "Texte")
            End If
        End Sub

        Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click

            DialogResult = DialogResult.Cancel

        End Sub

        Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click

            ' Créer un nouveau texte
            Dim Nom As String = NomFic.Text

            ' The name is taken before saving so that the rebuilt list can select the new entry.
            If SaveXML() Then
                ' Rappel de la listeNom
                InitListeTexte(Nom)

            End If
        End Sub
        Private Function SaveXML() As Boolean

            If NomFic.Text = "" Then
                MsgBox("Vous devez choisir un nom pour le texte", MsgBoxStyle.Information, "Couleurs")
                Return False

            End If

            ' Names that IsAssembly flags are refused, so internal texts are never overwritten.
            If MyTexte.IsAssembly(NomFic.Text) Then
                MsgBox("Le texte " & NomFic.Text & " est un texte interne Cynorel." & vbCrLf & _
                        "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")

                Return False

            Else
                ' Sauvegarde locale
                mTexte.SaveXML(NomFic.Text)
                MsgBox("Le texte " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")

                Return True

            End If

        End Function

        Public Sub InitListeTexte(ByVal Defaut As String)

            ' Initialise l'affichage des Images
            Dim Liste As ArrayList = MyTexteSimple.GetListe(False)
            Dim ListeImage As ArrayList = MyTexteSimple.ImageListeImages
            Dim Lst As New ImageList

            ' Needs at least one thumbnail, and at least as many thumbnails as names, because the
            ' item at index Pt uses image Pt.
            Lst.ImageSize = DirectCast(ListeImage(0), Bitmap).Size
            Lst.ColorDepth = ColorDepth.Depth32Bit
            ' The old ImageList is disposed only after the combo has been given the new one.
            Dim Ancienne As ImageList = SchCoul.ImageList
            SchCoul.ImageList = Lst
            If Ancienne IsNot Nothing Then Ancienne.Dispose()
            SchCoul.Items.Clear()

            For Pt As Integer = 0 To Liste.Count - 1
                Lst.Images.Add(ListeImage(Pt))
                SchCoul.Items.Add(New MyComboBoxItem(CStr(Liste(Pt)), Pt))

            Next Pt

            SchCoul.Text = Defaut

        End Sub

        Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged

            Dim Couleurs As MyTexteSimple = MyTexteSimple.Open(SchCoul.Text)
            ' Nothing from Open leaves the current text unchanged.
            If Couleurs Is Nothing Then Exit Sub

            ' Initialise les propriétés
            mTexte.GetProprietesFromOpen(Couleurs)
            mTexte.Nom = Couleurs.Nom
            NomFic.Text = SchCoul.Text
            ' Lock wraps InitProprietes so that filling the label does not write it back into
            ' mTexte.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()

        End Sub

        Private Sub SchRadar_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDown

            ' Change la taille
            Dim MyMClb As MyComboBox = CType(sender, MyComboBox)

            If MyMClb.ImageList IsNot Nothing Then
                MyMClb.ItemHeight = MyMClb.ImageList.ImageSize.Height
                ' Items take the thumbnail height. The drop-down is twice that height but at least
                ' 300, so 64 gives 300 and 200 gives 400. The width is the thumbnail width plus
                ' 100.
                MyMClb.DropDownHeight = Math.Max(2 * MyMClb.ImageList.ImageSize.Height, 300)
                MyMClb.DropDownWidth = MyMClb.ImageList.ImageSize.Width + 100
                MyMClb.Height = 16

            End If
        End Sub

        Private Sub SchRadar_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDownClosed

            ' Change la taille
            Dim MyMClb As MyComboBox = CType(sender, MyComboBox)
            ' Brings the item height back to 16 once the list closes.
            MyMClb.ItemHeight = 16

        End Sub

    End Class

End Namespace
