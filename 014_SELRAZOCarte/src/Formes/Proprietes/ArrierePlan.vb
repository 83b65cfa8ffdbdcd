' Provides a dialog for editing background, border and frame settings, held in mBack as the result
' of cloning the object passed to the constructor. Two preview panels redraw from mBack whenever
' they paint. The buttons reset one part of mBack to a simple style, or open the 3D-effect dialog,
' and then repaint the matching panel. OK and Cancel only set DialogResult.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Namespace Formes.Proprietes
Public Class ArrierePlan
    Dim Lock As Boolean = True

    Public mBack As MyCadreBackground

    Public Sub New(ByVal Back As MyCadreBackground)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        If Back IsNot Nothing Then
            Me.mBack = CType(Back.Clone, MyCadreBackground)
        End If
    End Sub


    Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


    Private Sub PDeg_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PDeg.Paint
        ' The rectangle is inset 10 pixels on every side: a 200x100 panel gives a 180x80 rectangle
        ' starting at (10,10).
        Dim R As Rectangle = New Rectangle(10, 10, PDeg.Width - 20, PDeg.Height - 20)
        ' The fill is drawn before the border, so the border stays on top of it.
        mBack.Back.DrawRectangle(e.Graphics, R)
        mBack.Bord.DrawRectangle(e.Graphics, R)
    End Sub

    Private Sub PDegCadre_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PDegCadre.Paint

        Dim R As Rectangle = New Rectangle(10, 10, PDegCadre.Width - 20, PDegCadre.Height - 20)
        mBack.BackCadre.DrawRectangle(e.Graphics, R)
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        mBack.Back.SetInterieurSimple()
        ' Invalidate makes PDeg repaint through PDeg_Paint, so the preview shows the reset style.
        PDeg.Invalidate()
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mBack.BackCadre.SetInterieurSimple()
        PDegCadre.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        mBack.Bord.SetBordureSimple()
        PDeg.Invalidate()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim frm As New Effet3D(mBack)
        ' On OK, only these four effect values are copied from frm.mAP into mBack.
        If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mBack.Is3DEffect = frm.mAP.Is3DEffect
            mBack.ColEffect = frm.mAP.ColEffect
            mBack.OpaciteEffect = frm.mAP.OpaciteEffect
            mBack.EpEffect = frm.mAP.EpEffect
        End If
        ' ShowDialog does not dispose the form when it closes, so it is released here.
        frm.Dispose()

    End Sub

End Class
End Namespace
