' Edits a path background (fill colors, opacity, hatch, gradient and fill flags, border widths and
' spacings) in a dialog with a live preview. The constructor works on a clone, and Load fills the
' hatch and gradient lists before InitProprietes copies the model into the controls and clears
' Lock. After that, every control change runs ReInitProprietes, which copies the controls back
' into mBack and repaints PApercu. Picking a scheme copies its properties in, then relocks and
' repopulates the controls.
Namespace Formes.Proprietes
Partial Public Class BackFlux
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Starts True so that change events fired while InitProprietes fills the controls do not write
    ''' half-loaded values back into mBack.
    ''' </summary>
    Public Lock As Boolean = True
    Public mBack As New Dessin.MyPathBackground

    Public Sub New(ByVal Back As Dessin.MyPathBackground)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Edits go to the object returned by Clone, not to Back itself.
        mBack = Back.Clone()

        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub


    Private Sub P_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P1.Click, PHatch.Click
        Dim P As PictureBox = sender
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EpMax.ValueChanged, EpMin.ValueChanged, Opac.ValueChanged, Ep2.ValueChanged, Esp2.ValueChanged, Esp1.ValueChanged
        ReInitProprietes()
    End Sub
    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LHatch.SelectedIndexChanged, Degrade.SelectedIndexChanged
        ReInitProprietes()
    End Sub
    Private Sub IsPlein_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsDegrade.CheckedChanged, IsHatch.CheckedChanged, IsBack.CheckedChanged, C1Trans.CheckedChanged, C2Trans.CheckedChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        'Permet d'éviter la boucle
        If Lock Then Exit Sub

        mBack.Back.Col1 = P1.BackColor
        ' The checkbox overrides the color, but the swatch keeps its own, so unchecking brings the
        ' earlier color back.
        If C1Trans.Checked Then
            mBack.Back.Col1 = Color.Transparent
        End If
        mBack.Back.Col2 = PHatch.BackColor
        If C2Trans.Checked Then
            mBack.Back.Col2 = Color.Transparent
        End If
        mBack.Back.Opacite = Opac.Value
        mBack.Back.IsHachure = IsHatch.Checked
        mBack.Back.IsDegrade = IsDegrade.Checked
        mBack.Back.IsBack = IsBack.Checked

        mBack.Bord.DWidth1 = EpMax.Value
        mBack.Bord.DWidth2 = EpMin.Value
        mBack.Bord.Espace1 = Esp1.Value
        mBack.Bord.Espace2 = Esp2.Value
        mBack.Bord.EspaceDot = Ep2.Value

        ' Enum.Parse throws when the list text is empty or not a member name; the catch then keeps
        ' the old values. If the hatch parse fails, the gradient parse is skipped too.
        Try
            mBack.Back.TypeHachure = CType([Enum].Parse(GetType(Drawing2D.HatchStyle), LHatch.Text), Drawing2D.HatchStyle)
            mBack.Back.BackDegrade = CType([Enum].Parse(GetType(SELRAZO.Config.IBack.TypeDegrade), Degrade.Text), SELRAZO.Config.IBack.TypeDegrade)
        Catch ex As Exception

        End Try

        PApercu.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Tous les schemas
        InitSchemas()


        'Style des hachures
        LHatch.Items.Clear()
        For Each sh As String In [Enum].GetNames(GetType(Drawing2D.HatchStyle))
            LHatch.Items.Add(sh)
        Next
        Degrade.Items.Clear()
        For Each sh As String In [Enum].GetNames(GetType(SELRAZO.Config.IBack.TypeDegrade))
            Degrade.Items.Add(sh)
        Next

        InitProprietes()
    End Sub
    Private Sub InitSchemas()
        ' Clicking one of the listed Flux schemes raises Schemas.BackClick.
        Schemas.InitListeSchemasCouleurs("Defaut", SELRAZO.Utilities.MyControl.MySchemaCouleursControl.SchemaCouleurType.Flux)
    End Sub

    Public Sub InitProprietes()
        P1.BackColor = mBack.Back.Col1
        PHatch.BackColor = mBack.Back.Col2
        Opac.Value = mBack.Back.Opacite
        IsDegrade.Checked = mBack.Back.IsDegrade
        IsHatch.Checked = mBack.Back.IsHachure
        IsBack.Checked = mBack.Back.IsBack
        EpMax.Value = mBack.Bord.DWidth1
        EpMin.Value = mBack.Bord.DWidth2
        Esp1.Value = mBack.Bord.Espace1
        Esp2.Value = mBack.Bord.Espace2
        Ep2.Value = mBack.Bord.EspaceDot

        Try
            LHatch.Text = mBack.Back.TypeHachure.ToString
            Degrade.Text = mBack.Back.BackDegrade.ToString
        Catch ex As Exception

        End Try

        ' Unlocked only after all controls hold model values, so later user edits reach mBack.
        Lock = False
    End Sub

    Private Sub Schemas_BackClick(ByVal Back As Dessin.MyPathBackground) Handles Schemas.BackClick
        mBack.GetProprietesFromBackground(Back)
        ' Relocks so that setting the controls does not rebuild mBack midway. The explicit
        ' Invalidate below is needed because ReInitProprietes returns early while locked.
        Lock = True
        InitProprietes()
        PApercu.Invalidate()
    End Sub

End Class
End Namespace
