' Previews a symbol centred in panel P at the width and height chosen in W and H, and saves it as
' a bitmap of that size. Changing either value repaints the preview. Button1 saves and closes with
' OK, and Fermer closes with Cancel.
Namespace Formes.Proprietes
Public Class SymboleExportBMP
    Inherits Global.Selrazo.Windows.Forms.MyToolBoxStyle
#Region "MEMBRES"
    Public mSymbol As Symboles.MySymbole
#End Region

#Region "CONSTRUCTEURS"
    Public Sub New(ByVal Symbol As Symboles.MySymbole)
        InitializeComponent()
        Me.mSymbol = Symbol
    End Sub

#End Region

#Region "EVENTS"
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' With no symbol, clicking does nothing and the dialog stays open.
        If mSymbol IsNot Nothing Then
            mSymbol.SaveBMP(CInt(W.Value), CInt(H.Value))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mSymbol IsNot Nothing Then
            Try
                Dim monTest As Point = New Point(CInt(P.Width / 2), CInt(P.Height / 2))
                ' For a 200×100 panel with W=50 and H=40, the centre is (100,50), giving a
                ' rectangle at (75,30) sized 49×39.
                Dim monR As RectangleF = New RectangleF(CSng(monTest.X - W.Value / 2), CSng(monTest.Y - H.Value / 2), CSng(W.Value - 1), CSng(H.Value - 1))
                mSymbol.Draw(e.Graphics, monR, System.Drawing.Drawing2D.SmoothingMode.HighQuality)
                e.Graphics.DrawRectangle(Pens.Gray, Rectangle.Round(monR))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' W and H share this handler. Invalidating P makes P_Paint redraw the preview at the new size.
    ''' </summary>
    Private Sub H_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles H.ValueChanged, W.ValueChanged
        P.Invalidate()
    End Sub
#End Region

End Class
End Namespace
