' A dialog that edits a fill style with a live preview, either a whole MyBackground (interior plus
' border) or only a MyInterieur, chosen by the constructor used. Control events feed
' ReInitProprietes, which copies every control into mBack, refreshes the two colour swatches and
' repaints the preview; InitProprietes goes the other way and then releases Lock. The side list
' shows the named entries of the MyBackgrounds or MyInterieurs library: picking one loads it into
' mBack, and the buttons save, delete, simplify the border or set an icon. The caller reads mBack
' after the dialog returns OK.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Namespace Formes.Proprietes
Partial Public Class BackZones
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Starts True so that control events raised while InitProprietes fills the controls do not
    ''' write half-loaded values back into mBack; only the end of InitProprietes sets it to False,
    ''' and callers that reload set it to True again first.
    ''' </summary>
    Public Lock As Boolean = True

    ''' <summary>
    ''' The background being edited, and the result for the caller; in interior-only mode only its
    ''' Interieur is saved and drawn.
    ''' </summary>
    Public mBack As New MyBackground(False)

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez tout code d'initialisation après l'appel InitializeComponent().

        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub
    ''' <summary>
    ''' Edits a clone, so the caller's object stays unchanged if the dialog is cancelled.
    ''' </summary>
    Public Sub New(ByVal Back As MyBackground)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        mBack = Back.Clone()
        IsInterieurOnly = False
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub
    Public Sub New(ByVal Back As MyInterieur)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' Wraps the interior in a fresh background so that all later code can work through
        ' mBack.Interieur in both modes.
        mBack = New MyBackground(False)
        mBack.Interieur.GetProprietesFromBackground(Back)
        IsInterieurOnly = True
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    Private Sub P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P1.Click, PHatch.Click

        With CType(sender, Selrazo.Windows.Forms.Button)


            Using ColorPicker As New Cyotek.Windows.Forms.ColorPickerDialog()
            ' Opacity is kept as 0–100 and scaled to an alpha of 0–255: an Opacite of 50 gives
            ' Int(127.5) = 127.
            ColorPicker.Color = System.Drawing.Color.FromArgb(Int(.Back.Background.Opacite / 100 * 255), .Back.Background.Col1)
            If ColorPicker.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                .BackColor = ColorPicker.Color
                ' Alpha goes back to percent: 127 gives Int(49.8) = 49, so one round trip can
                ' lower the opacity by a point.
                Opac.Value = Int(ColorPicker.Color.A / 255 * 100)
                ' Needed because ReInitProprietes reads the new colour from the button's
                ' BackColor; setting Opac may already have run it through ValueChanged.
                ReInitProprietes()
            End If
            End Using
        End With
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opac.ValueChanged, CX.ValueChanged, CY.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub ListeType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Degrade.SelectedIndexChanged, LHatch.SelectedIndexChanged
        ' The centre fields only apply to a radial gradient, so they are hidden for every other
        ' gradient type.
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

    Private Sub IsPlein_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsBord.CheckedChanged, IsBack.CheckedChanged, IsDegrade.CheckedChanged, IsHatch.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        ' Does nothing while Lock is set, which keeps control events from firing during loading.
        If Lock = True Then Exit Sub

        mBack.Interieur.Col1 = P1.BackColor
        mBack.Interieur.Col2 = PHatch.BackColor
        mBack.Interieur.Opacite = Opac.Value
        mBack.Interieur.IsHachure = IsHatch.Checked
        mBack.Interieur.IsDegrade = IsDegrade.Checked
        mBack.Interieur.IsBack = IsBack.Checked
        mBack.Bord.IsBord = IsBord.Checked
        Try
            ' Both enum names are parsed in one Try, so if the hatch text is not a valid name, the
            ' gradient is skipped too and the previous values stay.
            mBack.Interieur.TypeHachure = CType(System.Enum.Parse(GetType(System.Drawing.Drawing2D.HatchStyle), LHatch.Text), Int32)
            mBack.Interieur.BackDegrade = CType(System.Enum.Parse(GetType(IInterieur.TypeDegrade), Degrade.Text), Int32)
        Catch ex As Exception
        End Try
        mBack.Interieur.Centre = New System.Drawing.Point(CX.Value, CY.Value)
        InvalidateBoutons()
        PApercu.Invalidate()
    End Sub
    Private Sub InvalidateBoutons()
        ' Each swatch gets its own single-colour background, so P1 shows Col1 and PHatch shows
        ' Col2, both using the edited IsBack flag.
        Dim mB As New MyBackground(False)
        mB.Interieur.Col1 = mBack.Interieur.Col1
        mB.Interieur.IsBack = mBack.Interieur.IsBack
        P1.Back = mB
        P1.IsBack = True
        Dim H As New MyBackground(False)
        H.Interieur.Col1 = mBack.Interieur.Col2
        H.Interieur.IsBack = mBack.Interieur.IsBack
        PHatch.Back = H
        PHatch.IsBack = True
        P1.Invalidate()

        PHatch.Invalidate()
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' An unnamed background leaves with an empty Nom.
        If Not mBack.IsNamed Then
            Me.mBack.Nom = ""
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub PApercu_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseUp
        If Degrade.Text = "Radial" Then
            ' The click position becomes a percentage of the panel size: X = 75 on a
            ' 150-pixel-wide panel gives 50. The panel's full size is used, not the inset preview
            ' rectangle.
            CX.Value = Int(e.X / Me.PApercu.Width * 100)
            CY.Value = Int(e.Y / Me.PApercu.Height * 100)
            ' Setting CX and CY already raises ValueChanged, but that change is skipped while Lock
            ' is True, so this call makes sure the new centre is applied.
            ReInitProprietes()
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The border button has no meaning when only an interior is edited.
        If IsInterieurOnly Then Button3.Visible = False
        LHatch.Items.Clear()
        For Each s In System.Enum.GetNames(GetType(System.Drawing.Drawing2D.HatchStyle))
            LHatch.Items.Add(s)
        Next
        Degrade.Items.Clear()
        For Each s In System.Enum.GetNames(GetType(IInterieur.TypeDegrade))
            Degrade.Items.Add(s)
        Next
        ' Controls are filled before the list is built, which unlocks editing; the list then
        ' starts on the current name.
        InitProprietes()
        If IsInterieurOnly Then
            If Not mBack.Interieur.IsNamed Then
                Me.mBack.Interieur.Nom = ""
            End If
            InitListeBackGround(mBack.Interieur.Nom)
        Else
            If Not mBack.IsNamed Then
                Me.mBack.Nom = ""
            End If
            InitListeBackGround(mBack.Nom)
        End If

    End Sub

    Public Sub InitProprietes()
        With Me
            .P1.BackColor = .mBack.Interieur.Col1
            .PHatch.BackColor = .mBack.Interieur.Col2
            .Opac.Value = .mBack.Interieur.Opacite
            .IsDegrade.Checked = .mBack.Interieur.IsDegrade
            .IsHatch.Checked = .mBack.Interieur.IsHachure
            .IsBack.Checked = .mBack.Interieur.IsBack
            If Not IsInterieurOnly Then .IsBord.Checked = .mBack.Bord.IsBord
            Try
                ' Failures to set these texts are ignored, and the combo boxes keep their previous
                ' text.
                .LHatch.Text = .mBack.Interieur.TypeHachure.ToString
                .Degrade.Text = .mBack.Interieur.BackDegrade.ToString
            Catch ex As Exception

            End Try

            .CX.Value = .mBack.Interieur.Centre.X
            .CY.Value = .mBack.Interieur.Centre.Y
            .InvalidateBoutons()
            .PApercu.Invalidate()
            ' Only from here on do control changes write into mBack.
            .Lock = False
        End With
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' A delete only happens when the name in NomFic is in the background library and the user
        ' confirms; the list is rebuilt only if Remove reports success.
        If MyBackgrounds.Instance.ContainsKey(NomFic.Text) Then
            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOuiNon("Utilities.24", "BACK", NomFic.Text) = DialogResult.Yes Then
                If MyBackgrounds.Instance.Remove(NomFic.Text) Then
                    InitListeBackGround(NomFic.Text)
                End If
            End If
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' Only when SetBordureSimple returns True is the border changed, so only then are the
        ' controls reloaded, with Lock set so that the reload does not write back.
        If mBack.Bord.SetBordureSimple Then
            Me.Lock = True
            InitProprietes()
            PApercu.Invalidate()
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        mBack.Interieur.mIcone.SetIcone(mBack)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The name is saved before the list is rebuilt, so that the list starts on the entry just
        ' saved.
        Dim LastBack As String = NomFic.Text
        If SaveXML() Then
            InitListeBackGround(LastBack)
        End If
    End Sub

    Private Function SaveXML() As Boolean
        ' An empty name shows a warning and saves nothing. Otherwise the entry goes into the
        ' library of the current mode under the NomFic name.
        If NomFic.Text = "" Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Utilities.18")
            Return False
        Else
            If IsInterieurOnly Then
                MyInterieurs.Instance.Add(NomFic.Text, mBack.Interieur)
            Else
                MyBackgrounds.Instance.Add(NomFic.Text, mBack)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Set by the constructors. It selects which library is listed and saved, hides Button3 and
    ''' leaves the border checkbox unchanged.
    ''' </summary>
    Public IsInterieurOnly As Boolean = False
    Public Sub InitListeBackGround(ByVal Defaut As String)
        Dim lstString As New List(Of String)
        Dim lstNewImageList As New List(Of Bitmap)

        If IsInterieurOnly Then
            lstString = MyInterieurs.Instance.ToStrings
            lstNewImageList = MyInterieurs.Instance.Images
        Else
            lstString = Selrazo.Utilities.Dessin.MyBackgrounds.Instance.ToStrings
            lstNewImageList = Selrazo.Utilities.Dessin.MyBackgrounds.Instance.Images
        End If
        ' The names and their preview images are passed as two parallel lists, with Defaut as the
        ' entry to start on.
        lbBack.Initialize(lstString, lstNewImageList, Defaut)

    End Sub

    Private Sub lbBack_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbBack.SelectedIndexChanged
        If IsInterieurOnly Then
            ' A name missing from the library yields Nothing, and then the selection is ignored.
            Dim BackTmp As MyInterieur = CType(Selrazo.Utilities.Dessin.MyInterieurs.Instance(lbBack.Text), MyInterieur)
            If BackTmp IsNot Nothing Then
                mBack.Interieur.GetProprietesFromBackground(BackTmp)
                ' In interior mode the name is still stored on mBack, not on mBack.Interieur.
                mBack.Nom = BackTmp.Nom
                NomFic.Text = lbBack.Text
                ' Lock is set before reloading, because InitProprietes would otherwise fire
                ' ReInitProprietes for each control it sets.
                Lock = True
                InitProprietes()
                PApercu.Invalidate()
            End If
        Else
            Dim BackTmp As MyBackground = CType(Selrazo.Utilities.Dessin.MyBackgrounds.Instance(lbBack.Text), MyBackground)
            If BackTmp IsNot Nothing Then
                mBack.GetProprietesFromBackground(BackTmp)
                mBack.Nom = BackTmp.Nom
                NomFic.Text = lbBack.Text
                Lock = True
                InitProprietes()
                PApercu.Invalidate()
            End If
        End If
    End Sub

    Private Sub Label20_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label20.Click

    End Sub

    Private Sub Label12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label12.Click

    End Sub

    Private Sub NomFic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomFic.Load

    End Sub
    ''' <summary>
    ''' Preview of the edited fill, redrawn after each change.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' A 10-pixel margin on each side keeps the drawn fill and border clear of the panel's
        ' edges.
        Dim r As New Rectangle(10, 10, PApercu.Width - 20, PApercu.Height - 20)
        If IsInterieurOnly Then
            mBack.Interieur.DrawRectangle(e.Graphics, r)
        Else
            ' A full background is drawn through a rectangular path so that its border is drawn as
            ' well; the path is disposed after drawing.
            Using gp As New Drawing2D.GraphicsPath
                gp.AddRectangle(r)
                mBack.Draw(e.Graphics, gp, True)
            End Using
        End If
    End Sub
End Class
End Namespace
