' Lets the user edit the 3D-effect settings (on/off, colour, opacity, thickness) of a map
' background held in mAP and previews the result. The constructor takes mAP from Clone on the
' map's background. Load copies those values into the controls through Init and then clears Lock.
' After that, every control change goes through ReinitProprietes, which writes back to mAP and
' repaints the preview. OK and Cancel only set DialogResult, leaving mAP for the caller.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers

Namespace Formes.Dessin
Public Class Effet3D
    Inherits Windows.Forms.MyToolBoxStyle
    Private mCC As CartesControl

    Public mAP As MyCadreBackground
    ''' <summary>
    ''' Starts True so the change events fired while Init fills the controls do not write back into
    ''' mAP.
    ''' </summary>
    Private Lock As Boolean = True

    Sub New(ByVal CC As CartesControl)

        ' cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        ' Without a CartesControl, mAP stays Nothing. Load then skips Init and never clears Lock,
        ' so edits are ignored.
        If CC Is Nothing = False Then
            mAP = mCC.mCarte.mBackGround.Clone
        End If
    End Sub

    Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mAP Is Nothing = False Then
            Init()
            Lock = False
        End If
    End Sub

    Friend Sub ReinitProprietes()
        If Lock = True Then Exit Sub
        mAP.Is3DEffect = IsEffet.Checked
        mAP.ColEffect = PEffect.BackColor
        mAP.OpaciteEffect = CType(Opacite.Value, Integer)
        mAP.EpEffect = CType(Epaisseur.Value, Integer)
        PDegCadre.Invalidate()
    End Sub

    Public Sub Init()
        IsEffet.Checked = mAP.Is3DEffect
        PEffect.BackColor = mAP.ColEffect
        Opacite.Value = mAP.OpaciteEffect
        Epaisseur.Value = mAP.EpEffect
    End Sub

    Private Sub PEffect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PEffect.Click
        Dim PColor As PictureBox = CType(sender, PictureBox)
        CDCol.Color = PColor.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        ' The colour is read whatever the dialog returns. On cancel it is still the preset colour,
        ' so nothing changes.
        PColor.BackColor = CDCol.Color
        ReinitProprietes()
    End Sub

    ''' <summary>
    ''' Shared by both numeric controls.
    ''' </summary>
    Private Sub Epaisseur_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Epaisseur.ValueChanged, Opacite.ValueChanged
        ReinitProprietes()
    End Sub

    Private Sub IsEffet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsEffet.CheckedChanged
        ReinitProprietes()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub PDegCadre_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PDegCadre.Paint
        ' The preview is drawn at the panel's current size, and only once mAP exists.
        If mAP Is Nothing = False Then mAP.DrawApercuEffet3D(e.Graphics, PDegCadre.Width, PDegCadre.Height)
    End Sub
End Class
End Namespace
