' Provides a dialog for editing one MyTexte: the constructor takes a clone of the caller's text,
' the Load handler fills the option lists and copies the clone's values into the controls, and
' each control change copies them back and redraws the preview panel P. The Lock flag keeps those
' change handlers from writing into mTexte while the controls are being filled. Named presets can
' be loaded, saved and deleted through the shared MyTextes.Instance collection. OK and Cancel only
' set DialogResult, and the edited text stays in the public mTexte field.
Imports System.Drawing.Drawing2D
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config

Namespace Formes.Proprietes
Partial Public Class TexteSimple
    ''' <summary>
    ''' Working copy that every handler edits. When the constructor gets a text, this holds its
    ''' Clone, so the caller's object is not the one changed here.
    ''' </summary>
    Public mTexte As New MyTexte
    ''' <summary>
    ''' Passed to IsNamed and GetProprietesFromOpen. It decides whether the text keeps its preset
    ''' name and how preset properties are copied in.
    ''' </summary>
    Public mCheckPos As Boolean = True
    ''' <summary>
    ''' When True, OK is refused while the label box is empty.
    ''' </summary>
    Public mNeedTexte As Boolean = True

    ''' <summary>
    ''' Starts True so control events raised while Load fills the form do not overwrite mTexte with
    ''' half-set values. Load clears it at its end.
    ''' </summary>
    Private Lock As Boolean = True

#Region "Init formes"
    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Style As String
        Panel1.Visible = False

        ' Opens in the collapsed state, only as wide as Panel2, with Panel1 hidden.
        ClientSize = New Size(Panel2.Width, ClientSize.Height)

        Alignement.Items.Clear()
        For Each Style In [Enum].GetNames(GetType(StringAlignment))
            Alignement.Items.Add(Style)
        Next
        ' These first-item defaults only matter if InitProprietes below does not match an item. It
        ' sets each list from mTexte right after.
        Alignement.Text = Alignement.Items(0)

        Macros.Items.Clear()
        ' Macros has no default selection because choosing an item appends that macro to the
        ' label.
        For Each Style In [Enum].GetNames(GetType(MyTexte.ListeMacrosVariables))
            Macros.Items.Add(Style)
        Next

        TPos.Items.Clear()
        For Each Style In [Enum].GetNames(GetType(MyTexte.TypePositionTexte))
            TPos.Items.Add(Style)
        Next
        TPos.Text = TPos.Items(0)

        LForme.Items.Clear()
        For Each Style In [Enum].GetNames(GetType(MyTexte.TypeBackground))
            LForme.Items.Add(Style)
        Next
        LForme.Text = LForme.Items(0)

        P.Invalidate()

        InitProprietes()

        ' A text that IsNamed rejects loses its name, so the preset list opens with no preset
        ' selected.
        If mTexte.IsNamed(mCheckPos) = False Then
            mTexte.Nom = ""
        End If
        InitListeTexte(mTexte.Nom)

        Button8.IsBack = True
        Button8.Back = mTexte.Back.Clone

        Button2.IsBack = True
        Button2.Back = mTexte.BackTexte.Clone

        Button8.Invalidate()
        Button2.Invalidate()

        Lock = False

    End Sub

    Sub New(ByVal T As MyTexte, ByVal CheckPos As Boolean, ByVal NeedTexte As Boolean)
        InitializeComponent()

        ' With no text given, the flags keep their True defaults and mTexte stays a new MyTexte.
        If T Is Nothing Then Exit Sub
        mCheckPos = CheckPos
        mNeedTexte = NeedTexte

        mTexte = T.Clone
    End Sub


    ''' <summary>
    '''  Initialisation du panel des propriétés
    ''' </summary>
    Private Sub InitProprietes()

        Libelle.Text = mTexte.MacroTexte
        TFormat.Text = mTexte.mFormat
        TPos.Text = mTexte.mPosText.ToString()
        LForme.Text = mTexte.mBackType.ToString()
        Alignement.Text = mTexte.Align.ToString()
        Angle.Value = mTexte.Angle
        WrapCount.Value = mTexte.WrapCount
        IsWrap.Checked = mTexte.IsWrap
        MargeX.Value = mTexte.mMarge.Width
        MargeY.Value = mTexte.mMarge.Height
        OffsetX.Value = mTexte.mOffset.X
        OffsetY.Value = mTexte.mOffset.Y
        IsArc.Checked = mTexte.IsArc
        ArcEspace.Value = mTexte.Arc.Espace
        ' Tension is shown as a percentage: 0.5 becomes 50, and ReInitProprietes divides by 100
        ' again.
        ArcTension.Value = mTexte.Arc.Tension * 100
        ' Signe 1 means the arc bows upwards. Any other value shows as unchecked.
        If mTexte.Arc.Signe = 1 Then
            ArcHaut.Checked = True
        Else
            ArcHaut.Checked = False
        End If

        Button8.IsBack = True
        Button8.Back = mTexte.Back.Clone

        Button2.IsBack = True
        Button2.Back = mTexte.BackTexte.Clone

        Button8.Invalidate()
        Button2.Invalidate()

        ' Button2 and Button10 both show BackTexte, the text's own fill, while Button8 shows the
        ' background Back.
        Button10.IsBack = True
        Button10.Back = mTexte.BackTexte.Clone
        Button10.Invalidate()

        FD.Font = mTexte.F

    End Sub

#End Region

#Region "Formes diverses"

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim TextBrush As Brush

        Dim R As Rectangle = e.ClipRectangle
        ' Tiles the clip area with the cell background image as a checkerboard-style backdrop,
        ' then frees the brush and bitmap on every paint.
        Dim TextImage As New Bitmap(My.Resources.cellbackground)
        TextBrush = New TextureBrush(TextImage, WrapMode.Tile)
        e.Graphics.FillRectangle(TextBrush, R)
        TextBrush.Dispose()
        TextImage.Dispose()

        If mTexte.MacroTexte <> "" Then
            ' Draws a clone centred in P, so a 200x100 panel draws at (100, 50), and mTexte is
            ' untouched by anything Draw does to its argument.
            Dim Texte As MyTexte = mTexte.Clone
            Texte.Draw(e.Graphics, P.Width / 2, P.Height / 2)
        End If


    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Deletes the preset named in NomFic only if it exists and the user confirms. Then it
        ' reloads the list.
        If MyTextes.Instance.ContainsKey(NomFic.Text) = True Then
            If Déclarations.LANGMESSAGES.GetOuiNon("Utilities.12", "TEXTE", NomFic.Text) = DialogResult.Yes Then
                If MyTextes.Instance.Remove(NomFic.Text) = True Then
                    InitListeTexte(NomFic.Text)
                End If
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Redraws only when the arrow editor reports a change.
        If mTexte.Fleche.SetFlecheSimple = True Then
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Modifie la police du texte
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Hides the dialog while the font dialog is shown. The font dialog is seeded with the
        ' current font, and its font is copied back.
        Visible = False
        FD.Font = mTexte.F
        If FD.ShowDialog <> DialogResult.None Then mTexte.F = FD.Font
        Visible = True

        ReInitProprietes()
    End Sub

    ''' <summary>
    ''' Modifie l'aspect du fond
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The button swatch is refreshed only when the background editor returns True. The preview
        ' redraw comes from ReInitProprietes.
        If mTexte.Back.SetBackgroundSimple = True Then

            ReInitProprietes()

            Button8.IsBack = True
            Button8.Back = mTexte.Back.Clone
            Button8.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Modifie la couleur du texte
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim NewColor As Cyotek.Windows.Forms.ColorPickerDialog = New Cyotek.Windows.Forms.ColorPickerDialog
        NewColor.Color = mTexte.BackTexte.Interieur.Col1
        If NewColor.ShowDialog() = DialogResult.OK Then
            mTexte.BackTexte.Interieur.Col1 = NewColor.Color
            ' Picking a colour turns the fill on and the border off, so the text shows as a plain
            ' solid colour.
            mTexte.BackTexte.Interieur.IsBack = True
            mTexte.BackTexte.Bord.IsBord = False

            Button2.IsBack = True
            Button2.Back = mTexte.BackTexte.Clone
            Button2.Invalidate()

            Button10.IsBack = True
            Button10.Back = mTexte.BackTexte.Clone
            Button10.Invalidate()

            P.Invalidate()
        End If
        ' The picker is disposed whether or not the user confirmed.
        NewColor.Dispose()
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        If mTexte.BackTexte.SetBackgroundSimple = True Then

            ReInitProprietes()

            Button2.IsBack = True
            Button2.Back = mTexte.BackTexte.Clone
            Button2.Invalidate()

            Button10.IsBack = True
            Button10.Back = mTexte.BackTexte.Clone
            Button10.Invalidate()

            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' All of these handlers route to ReInitProprietes, which does nothing while Lock is set.
    ''' </summary>
    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged, TFormat.TextChanged
        ReInitProprietes()
    End Sub

    Private Sub Angle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Angle.ValueChanged, MargeX.ValueChanged, MargeY.ValueChanged, OffsetX.ValueChanged, OffsetY.ValueChanged, ArcEspace.ValueChanged, ArcTension.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub TPos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Alignement.SelectedIndexChanged, TPos.SelectedIndexChanged, LForme.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub ArcHaut_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ArcHaut.CheckedChanged, IsArc.CheckedChanged, IsWrap.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Macros_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Macros.SelectedIndexChanged
        ' Lock stops Libelle.TextChanged from copying during the append. One explicit copy
        ' follows. Each choice adds "&" plus the macro name, so choosing two macros appends both.
        Lock = True
        Libelle.Text &= "&" & Macros.Text
        Lock = False
        ReInitProprietes()
    End Sub

    Private Sub WrapCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WrapCount.ValueChanged
        ReInitProprietes()
    End Sub
#End Region

    ''' <summary>
    ''' Copies the controls back into mTexte, the reverse of InitProprietes, and redraws the preview.
    ''' Nothing is copied while Lock is set. ArcHaut unchecked turns the arc downwards (Signe -1).
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mTexte.MacroTexte = Libelle.Text
        mTexte.mFormat = TFormat.Text
        ' The lists contain only enum names, so the text normally parses back into the matching
        ' value.
        [Enum].TryParse(TPos.Text, mTexte.mPosText)
        [Enum].TryParse(LForme.Text, mTexte.mBackType)
        [Enum].TryParse(Alignement.Text, mTexte.Align)
        mTexte.Angle = CShort(Angle.Value)
        mTexte.WrapCount = CInt(WrapCount.Value)
        mTexte.IsWrap = IsWrap.Checked
        mTexte.mMarge = New Size(CInt(MargeX.Value), CInt(MargeY.Value))
        mTexte.mOffset = New Point(CInt(OffsetX.Value), CInt(OffsetY.Value))
        mTexte.IsArc = IsArc.Checked
        mTexte.Arc.Espace = ArcEspace.Value
        mTexte.Arc.Tension = CSng(ArcTension.Value / 100)
        ' Inverse of the mapping in InitProprietes: checked gives 1, unchecked gives -1.
        mTexte.Arc.Signe = CShort(If(ArcHaut.Checked, 1, -1))
        P.Invalidate()
    End Sub

    Private Function IsValide() As Boolean
        ' Fails only when a text is required and the label is empty. A non-empty label or
        ' mNeedTexte False always passes.
        If Libelle.Text = "" And mNeedTexte = True Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Valider les données saisies
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() = True Then
            ' Applies the same name rule as Load before closing with OK.
            If mTexte.IsNamed(mCheckPos) = False Then
                mTexte.Nom = ""
            End If
            DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Aucun texte n'a été saisi pour le texte", MsgBoxStyle.Information, "Texte")
        End If
    End Sub

    ''' <summary>
    ''' Fermer la fenetre
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Enregistrer le texte dans la liste des textes prédéfinis
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Reads the name before saving so the refreshed list reselects the preset just stored.
        Dim NomID As String = NomFic.Text

        If SaveXML() = True Then
            InitListeTexte(NomID)
        End If
    End Sub
    Private Function SaveXML() As Boolean
        ' An empty name shows a warning and saves nothing.
        If NomFic.Text = "" Then
            Déclarations.LANGMESSAGES.GetAvertissement("Utilities.3")
            Return False
        End If
        ' Stores mTexte itself under the name typed in NomFic.
        MyTextes.Instance.Add(NomFic.Text, mTexte)

        Return True
    End Function
    Public Sub InitListeTexte(ByVal Defaut As String)
        Dim L As List(Of String) = MyTextes.Instance.ToStrings
        Dim I As List(Of Bitmap) = MyTextes.Instance.Images
        ' Fills the preset picker with the names and preview images from MyTextes.Instance, and
        ' preselects Defaut.
        SchCoul.Initialize(L, I, Defaut)
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ' An unknown name returns Nothing and changes nothing.
        Dim T As MyTexte = MyTextes.Instance.Item(SchCoul.Text)
        If T Is Nothing Then Exit Sub

        mTexte.GetProprietesFromOpen(T, mCheckPos)
        mTexte.Nom = T.Nom

        ' Copies the preset name into NomFic, so Save and Delete then act on this preset.
        NomFic.Text = SchCoul.Text

        ' Reloads the controls under Lock so their change events do not write back during the
        ' reload.
        Lock = True
        InitProprietes()
        Lock = False

        P.Invalidate()
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If Panel1.Visible = False Then
            Button9.Text = "<< Reduire"
            Panel1.Visible = True
            ' Expanding doubles the client width to show Panel1 beside Panel2. For example, a
            ' 300-pixel Panel2 gives 600.
            ClientSize = New Size(2 * Panel2.Width, ClientSize.Height)
        Else
            Button9.Text = "Plus >>"
            Panel1.Visible = False
            Width = Panel1.Width
            ' Collapsing returns to the width of Panel2 alone, as at load.
            ClientSize = New Size(Panel2.Width, ClientSize.Height)
        End If
    End Sub

End Class
End Namespace
