' A dialog for editing a background fill: solid colour, hatch, gradient, opacity and radial
' centre, with a live preview in PApercu. It runs in one of two modes, a full MyPathBackground
' with a border, or only an interior MyBackPathInterieur, and IsInterieurOnly selects the classes
' used for listing, opening and saving named backgrounds. InitProprietes copies mBack into the
' controls, and then every control event calls ReInitProprietes to copy the controls back into
' mBack and repaint. Lock keeps ReInitProprietes from running while InitProprietes is filling the
' controls. The caller reads mBack after a DialogResult of OK.
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Editeur.XmlModuleConfigCst
Imports SELRAZO.Config
Imports SELRAZO.Utilities.MyControl

Namespace Formes.Proprietes
Public Class BackZones

    ''' <summary>
    ''' Starts True so that events raised while the form loads its values do not overwrite mBack.
    ''' InitProprietes sets it to False when it finishes.
    ''' </summary>
    Public Lock As Boolean = True
    Public mBack As New MyPathBackground(False)

    Public Sub New(ByVal Back As MyPathBackground)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mBack = Back.Clone
        IsInterieurOnly = False
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Public IsInterieurOnly As Boolean = False

    ''' <summary>
    ''' Used for interior-only editing. The given interior is wrapped in a fresh MyPathBackground,
    ''' and all later reads and writes go through mBack.Back.
    ''' </summary>
    Public Sub New(ByVal Back As MyBackPathInterieur)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mBack = New MyPathBackground(False)
        mBack.Back.GetProprietesFromBackground(Back)
        IsInterieurOnly = True
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    ''' <summary>
    ''' Both colour swatches share this handler. The clicked PictureBox is found from sender, and
    ''' its BackColor serves as both the dialog's starting colour and the stored result.
    ''' </summary>
    Private Sub P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P1.Click, PHatch.Click
        Dim s As PictureBox
        s = CType(sender, System.Windows.Forms.PictureBox)
        CDCol.Color = s.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        s.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opac.ValueChanged, CY.ValueChanged, CX.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub ListeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LHatch.SelectedIndexChanged, _
                Degrade.SelectedIndexChanged
        ' The centre inputs only apply to a radial gradient, so they are hidden for every other
        ' gradient type. PApercu_MouseUp checks the same text.
        If Degrade.Text = "Radial" Then
            CX.Visible = True
            LCX.Visible = True
            CY.Visible = True
            LCY.Visible = True
        Else
            CX.Visible = False
            LCX.Visible = False
            CY.Visible = False
            LCY.Visible = False
        End If

        ReInitProprietes()
    End Sub

    Private Sub IsPlein_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBack.CheckedChanged, IsDegrade.CheckedChanged, _
                C2Trans.CheckedChanged, C1Trans.CheckedChanged, IsHatch.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        ' Returns at once while Lock is True, because InitProprietes sets checkboxes and values
        ' that would otherwise fire this method halfway through loading.
        If Lock Then Exit Sub

        mBack.Back.Col1 = P1.BackColor
        ' The transparency checkboxes override the colour shown in the swatch, so the swatch keeps
        ' its colour while the stored colour is Transparent.
        If C1Trans.Checked Then mBack.Back.Col1 = Color.Transparent

        mBack.Back.Col2 = PHatch.BackColor
        If C2Trans.Checked Then mBack.Back.Col2 = Color.Transparent

        mBack.Back.Opacite = Opac.Value
        mBack.Back.IsHachure = IsHatch.Checked
        mBack.Back.IsDegrade = IsDegrade.Checked
        mBack.Back.IsBack = IsBack.Checked

        Try
            ' Both parses share one Try. If the hatch text is not a valid HatchStyle name, the
            ' gradient type is not updated either, and both keep their previous values without any
            ' message.
            mBack.Back.TypeHachure = [Enum].Parse(GetType(Drawing2D.HatchStyle), LHatch.Text)
            mBack.Back.BackDegrade = [Enum].Parse(GetType(IBack.TypeDegrade), Degrade.Text)
        Catch obj As Exception
        End Try

        ' The centre is built from CX and CY. PApercu_MouseUp fills those from the click position
        ' as percentages of the preview size.
        mBack.Back.Centre = New Point(CX.Value, CY.Value)
        PApercu.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An unnamed background has its name cleared before the dialog returns OK.
        If mBack.IsNamed = False Then
            mBack.Nom = ""
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub PApercu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseUp
        If Degrade.Text = "Radial" Then
            ' Maps the click position to a percentage of the preview size. For example, a click at
            ' X=50 in a preview 200 pixels wide gives Int(0.25*100) = 25.
            CX.Value = Int((e.X / PApercu.Width) * 100)
            CY.Value = Int((e.Y / PApercu.Height) * 100)
            ReInitProprietes()
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The combo lists are filled before InitProprietes so that setting LHatch.Text and
        ' Degrade.Text can match an existing item.
        InitSchemas()
        If IsInterieurOnly Then
            ' Interior-only mode has no border, so these buttons are hidden. Button3 is the one
            ' that edits mBack.Bord.
            Button2.Visible = False
            Button3.Visible = False
        End If

        Dim s As String

        LHatch.Items.Clear()
        For Each s In [Enum].GetNames(GetType(Drawing2D.HatchStyle))
            LHatch.Items.Add(s)
        Next

        Degrade.Items.Clear()
        For Each s In [Enum].GetNames(GetType(IBack.TypeDegrade))
            Degrade.Items.Add(s)
        Next

        InitProprietes()

        If IsInterieurOnly Then
            ' In interior mode the name is read from mBack.Back, because the wrapper built in the
            ' constructor has no name of its own.
            If mBack.Back.IsNamed = False Then
                mBack.Back.Nom = ""
            End If
            InitListeBackGround(mBack.Back.Nom)
        Else
            If mBack.IsNamed = False Then
                mBack.Nom = ""
            End If
            InitListeBackGround(mBack.Nom)
        End If
    End Sub

    Private Sub InitSchemas()
        Schemas.InitListeSchemasCouleurs("Defaut", MySchemaCouleursControl.SchemaCouleurType.Back)
    End Sub

    Public Sub InitProprietes()
        P1.BackColor = mBack.Back.Col1
        PHatch.BackColor = mBack.Back.Col2
        Opac.Value = mBack.Back.Opacite
        IsDegrade.Checked = mBack.Back.IsDegrade
        IsHatch.Checked = mBack.Back.IsHachure
        IsBack.Checked = mBack.Back.IsBack

        Try
            ' As in ReInitProprietes, a failure on the first assignment skips the second, and the
            ' exception is swallowed.
            LHatch.Text = mBack.Back.TypeHachure.ToString
            Degrade.Text = mBack.Back.BackDegrade.ToString
        Catch obj As Exception
        End Try

        CX.Value = mBack.Back.Centre.X
        CY.Value = mBack.Back.Centre.Y
        ' Unlocks only after every control holds mBack's values, so from this point user edits
        ' flow back into mBack.
        Lock = False
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button6.Click
        ' Deletion needs three things: the name must exist, it must not be a built-in (assembly)
        ' background, and the user must confirm. The list is rebuilt after a successful Delete.
        If MyPathBackground.NomExist(NomFic.Text) Then
            If MyPathBackground.IsAssembly(NomFic.Text) Then
                MsgBox(NomFic.Text & " est un arrière plan interne Cynorel, vous ne pouvez pas le supprimer.", MsgBoxStyle.Information, "Arrière plan")
            Else
                If MsgBox("Voulez-vous supprimer l'arrière plan " & NomFic.Text & " ?", MsgBoxStyle.OkCancel, "Arrière plan") = MsgBoxResult.Ok Then
                    If MyPathBackground.Delete(NomFic.Text) Then
                        InitListeBackGround(NomFic.Text)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mBack.Bord.SetBordure()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mBack.Back.mIcone.SetIcone(mBack)
    End Sub

    Private Sub Schemas_BackClick(ByVal Back As SELRAZO.Utilities.Dessin.MyPathBackground) Handles Schemas.BackClick
        mBack.GetProprietesFromBackground(Back)
        ' Locks before reloading the controls from the chosen scheme, so their change events do
        ' not write partial values back. InitProprietes unlocks again at the end.
        Lock = True
        InitProprietes()
        PApercu.Invalidate()
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button5.Click
        ' The name is read before saving so that the rebuilt list can show the saved entry.
        Dim nom As String = NomFic.Text
        If SaveXML() Then
            InitListeBackGround(nom)
        End If
    End Sub

    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour l'arrière plan", MsgBoxStyle.Information, "Couleurs")
            ' Exit Function leaves the default return value, False, so the list is not rebuilt.
            Exit Function
        End If

        If IsInterieurOnly Then
            If Not MyBackPathInterieur.IsAssembly(NomFic.Text) Then
                ' Interior mode saves only the fill held in mBack.Back. The other branch saves the
                ' whole mBack, border included.
                mBack.Back.SaveXML(NomFic.Text)
                MsgBox("L'arrière plan " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("L'arrière plan " & NomFic.Text & " est un arrière plan interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        Else
            If Not MyPathBackground.IsAssembly(NomFic.Text) Then
                mBack.SaveXML(NomFic.Text)
                MsgBox("L'arrière plan + bordure " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("L'arrière plan + bordure " & NomFic.Text & " est un arrière plan interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End If
    End Function

    Public Sub InitListeBackGround(ByVal Defaut As String)
        Dim listeNoms As New ArrayList
        Dim ListeImgs As New ArrayList
        If IsInterieurOnly Then
            listeNoms = MyBackPathInterieur.GetListe(False)
            listeImgs = MyBackPathInterieur.ImageListeImages
        Else
            listeNoms = MyPathBackground.GetListe(False)
            listeImgs = MyPathBackground.ImageListeImages
        End If

        Dim img As Bitmap
        Dim l As New ImageList

        ' The first image sets the ImageList size used for every entry.
        img = CType(listeImgs.Item(0), Bitmap)
        l.ImageSize = img.Size
        l.ColorDepth = ColorDepth.Depth32Bit

        SchCoul.ImageList = l
        SchCoul.Items.Clear()

        For r As Integer = 0 To listeNoms.Count - 1
            ' Image r and name r are added together, so each combo item's index r points to the
            ' image at the same position.
            CObj(l.Images).Add(listeImgs.Item(r))
            SchCoul.Items.Add(New SELRAZO.Windows.Forms.MyComboBoxItem(listeNoms.Item(r), r))
        Next

        ' Setting Text selects the matching entry, if there is one. That raises
        ' SelectedIndexChanged, which loads that background into the form.
        SchCoul.Text = Defaut
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsInterieurOnly Then
            ' Open may return Nothing. In that case the form keeps its current values.
            Dim mb As MyBackPathInterieur = MyBackPathInterieur.Open(SchCoul.Text)
            If mb IsNot Nothing Then
                mBack.Back.GetProprietesFromBackground(mb)
                mBack.Nom = mb.Nom
                NomFic.Text = SchCoul.Text
                Lock = True
                InitProprietes()
                PApercu.Invalidate()
            End If
        Else
            Dim mb As MyPathBackground = MyPathBackground.Open(SchCoul.Text)
            If mb IsNot Nothing Then
                mBack.GetProprietesFromBackground(mb)
                mBack.Nom = mb.Nom
                NomFic.Text = SchCoul.Text
                Lock = True
                InitProprietes()
                PApercu.Invalidate()
            End If
        End If
    End Sub

    Private Sub SchRadar_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDown
        Dim cb As SELRAZO.Windows.Forms.MyComboBox = sender
        If cb.ImageList Is Nothing = False Then
            cb.ItemHeight = cb.ImageList.ImageSize.Height
            ' Each row is as tall as one image, and the drop-down is at least 300 pixels tall. For
            ' example, images 64 pixels high give Max(128, 300) = 300, while images 200 pixels
            ' high give 400.
            cb.DropDownHeight = Math.Max(2 * cb.ImageList.ImageSize.Height, 300)
            cb.DropDownWidth = cb.ImageList.ImageSize.Width + 100
            cb.Height = 16
        End If
    End Sub

    Private Sub SchRadar_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.DropDownClosed
        Dim cb As SELRAZO.Windows.Forms.MyComboBox = sender
        ' Returns to the compact row height when the list closes. The drop-down handler sets it
        ' back to the image height the next time the list opens.
        cb.ItemHeight = 16
    End Sub
End Class
End Namespace
