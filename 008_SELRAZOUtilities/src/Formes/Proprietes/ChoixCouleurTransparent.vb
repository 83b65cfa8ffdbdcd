' Lets the user pick a colour from a bitmap, starting from colour C shown in P. The image is drawn
' enlarged to 360 by 360 in Im, and releasing the mouse over it copies that pixel's colour into P.
' GrandB, the enlarged copy, is made on first paint and shared by the paint and mouse handlers.
Imports System.Drawing.Drawing2D

Namespace Formes.Proprietes
Partial Public Class ChoixCouleurTransparent
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Dim mB As Bitmap
    Dim GrandB As Bitmap
    Sub New(ByVal B As Bitmap, ByVal C As Color)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        mB = B
        'd'autres initialisations sont ajoutées après l'appel InitializeComponent()
        P.BackColor = C
    End Sub
    Private Sub Im_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Im.Paint
        If mB Is Nothing Then
        Else
            If GrandB Is Nothing Then
                ' Made once and reused, so picked coordinates index this copy directly; a 90 by 90
                ' source gives 4 by 4 screen pixels per source pixel.
                GrandB = New Bitmap(mB, 360, 360)
            End If
            e.Graphics.DrawImage(GrandB, 0, 0)
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If GrandB Is Nothing Then
        Else
            GrandB.Dispose()
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If GrandB Is Nothing Then
        Else
            GrandB.Dispose()
        End If
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Im_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Im.MouseUp
        If GrandB Is Nothing Then
        Else
            ' GetPixel throws outside the bitmap, and a release can fall beyond 360 or at negative
            ' coordinates.
            If e.X >= 0 AndAlso e.Y >= 0 AndAlso e.X < GrandB.Width AndAlso e.Y < GrandB.Height Then
                P.BackColor = GrandB.GetPixel(e.X, e.Y)
            End If
        End If
    End Sub
End Class
End Namespace
