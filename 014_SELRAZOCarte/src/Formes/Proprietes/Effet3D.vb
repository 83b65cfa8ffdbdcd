' A dialog edits the 3D effect settings (on/off, colour, opacity, thickness) of a cloned
' MyCadreBackground held in mAP. On load, Init copies the clone's values into the checkbox, the
' colour box and the two numeric controls, and only then clears Lock. After that, every change to
' those controls calls ReinitProprietes, which writes all four values back to mAP and repaints
' PDegCadre as a preview. OK and Cancel only set DialogResult; the edited settings stay in mAP.
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Base.Divers

Namespace Formes.Proprietes
Public Class Effet3D
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Lock starts True because setting the controls in Init raises their change events; without
    ''' it, ReinitProprietes would write values that are still half-loaded back into mAP.
    ''' </summary>
    Dim Lock As Boolean = True
    Public mAP As Selrazo.Carte.Base.Divers.MyCadreBackground
    Public Sub New(ByVal AP As Selrazo.Carte.Base.Divers.MyCadreBackground)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If AP IsNot Nothing Then
            ' When AP is Nothing, mAP stays Nothing; Init, ReinitProprietes and the preview paint check for that.
            mAP = AP.Clone

        End If
    End Sub

    Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        Lock = False
    End Sub
    Friend Sub ReinitProprietes()
        If Lock OrElse mAP Is Nothing Then Exit Sub
        mAP.Is3DEffect = IsEffet.Checked
        mAP.ColEffect = PEffect.BackColor
        ' CInt rounds the Decimal value of the numeric control, so 2.5 becomes 2 by banker's
        ' rounding.
        mAP.OpaciteEffect = CInt(Opacite.Value)
        mAP.EpEffect = CInt(Epaisseur.Value)
        PDegCadre.Invalidate()

    End Sub
    Public Sub Init()
        If mAP Is Nothing Then Exit Sub
        IsEffet.Checked = mAP.Is3DEffect
        PEffect.BackColor = mAP.ColEffect
        Opacite.Value = mAP.OpaciteEffect
        Epaisseur.Value = mAP.EpEffect

    End Sub
    Private Sub PEffect_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PEffect.Click
        Dim P As PictureBox = CType(sender, PictureBox)
        ' CDCol is preloaded with the current colour, so closing the dialog without choosing one
        ' writes that same colour back.
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)

        P.BackColor = CDCol.Color
        ReinitProprietes()
    End Sub

    ''' <summary>
    ''' Opacite and Epaisseur share this handler, because ReinitProprietes always rewrites all four
    ''' settings.
    ''' </summary>
    Private Sub Epaisseur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged, Epaisseur.ValueChanged
        ReinitProprietes()
    End Sub

    Private Sub IsEffet_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsEffet.CheckedChanged
        ReinitProprietes()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub PDegCadre_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PDegCadre.Paint
        If mAP IsNot Nothing Then mAP.DrawApercuEffet3D(e.Graphics, PDegCadre.Width, PDegCadre.Height)

    End Sub
End Class
End Namespace
