' Draws the buttons of one band as a vertical list, one 30-pixel row per button with its icon and
' tooltip text, and lets the user pick one. LoadSymboles stores the band and sizes the drawing
' area to the row count; painting, hit-testing and mouse handling all rely on the same row
' geometry. The hovered row and the selected row are kept separately and repainted when they
' change, and a left click on a row selects it and raises ClickButton.
Imports Selrazo.Editeur
Imports System.Drawing.Drawing2D

Namespace Symboles
Public Class MySymboleButtonListeControl
    Inherits System.Windows.Forms.UserControl

#Region "(Déclarations)"
    ''' <summary>
    ''' Band whose buttons are listed; every handler returns early while it is Nothing.
    ''' </summary>
    Private mSBB As MySymboleButtonBand
    ''' <summary>
    ''' Button under the mouse, drawn light blue.
    ''' </summary>
    Private onS As MySymboleButton
    ''' <summary>
    ''' Button chosen by the last left click, drawn light yellow.
    ''' </summary>
    Friend mSelButton As MySymboleButton

    Friend Event ClickButton(ByVal Button As MySymboleButton)

    ''' <summary>
    ''' Height of one row; painting, hit-testing and the total height are all derived from it.
    ''' </summary>
    Dim ItemHeight As Integer = 30
#End Region

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

#Region "(Chargement)"
    ''' <summary>
    ''' Has to be called before painting or mouse handling do anything, since they all return early
    ''' while no band is set.
    ''' </summary>
    Friend Sub LoadSymboles(ByVal S As MySymboleButtonBand)
        mSBB = S
        P.Height = GetHeight()
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Expects LoadSymboles to have set the band first.
    ''' </summary>
    Friend Sub ReLoadSymboles()
        P.Height = GetHeight()
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Row count times ItemHeight; a band of 5 buttons gives 150.
    ''' </summary>
    Private Function GetHeight() As Integer
        GetHeight = 0
        For j = 0 To mSBB.Count - 1
            Dim B As MySymboleButton = CType(mSBB.Item(j), MySymboleButton)
            GetHeight += ItemHeight
        Next
    End Function
#End Region

#Region "Dessin"
    ''' <summary>
    ''' Every row reuses the same rectangles: TranslateTransform moves the origin down ItemHeight
    ''' after each button, so row j is drawn at y = 30*j. The icon box is 20 by 20 at (10, 5) within
    ''' the row, and the text starts at x = 40. The selection fill comes after the hover fill, so it
    ''' wins when both apply.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mSBB Is Nothing Then Return
        Dim rect As New RectangleF(10, 5, ItemHeight - 10, ItemHeight - 10)
        Dim rect_texte As New RectangleF(10 + ItemHeight, 0, P.Width - (10 + ItemHeight + 10), ItemHeight)

        Dim rectR As New Rectangle(10, 0, P.Width - 20, ItemHeight)
        Dim F As New Font(Font.FontFamily, 9)
        ' The flag is true only while this loop draws the band's buttons.
        mSBB.mIsOnBarre = True
        For j = 0 To mSBB.Count - 1
            Dim B As MySymboleButton = CType(mSBB.Item(j), MySymboleButton)
            Dim T = e.Graphics.MeasureString(B.ToolTipText, F)
            ' Mettre en évidence....
            If onS Is B Then
                e.Graphics.FillRectangle(Brushes.LightBlue, rectR)
                e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, rectR)
            End If
            If mSelButton Is B Then
                e.Graphics.FillRectangle(Brushes.LightGoldenrodYellow, rectR)
                e.Graphics.DrawRectangle(SystemPens.ControlDarkDark, rectR)
            End If
            ' Forces the hover look for the icon and resets it at once, so the list's drawing does
            ' not change the button's hover state elsewhere.
            B.mIsHover = True ' On s'imagine qu'on passe dessus.
            B.DrawButton(e.Graphics, rect)
            B.mIsHover = False
            Dim brushText As New SolidBrush(SystemColors.WindowText)
            Dim brushTextOff As New SolidBrush(SystemColors.InfoText)
            Dim sf As New StringFormat()
            sf.Alignment = StringAlignment.Near
            sf.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(B.ToolTipText, F, brushText, rect_texte, sf)
            sf.Dispose()

            brushText.Dispose()
            brushTextOff.Dispose()
            e.Graphics.TranslateTransform(0, ItemHeight)
        Next
        mSBB.mIsOnBarre = False
        F.Dispose()

    End Sub
#End Region

#Region "Souris"
    ''' <summary>
    ''' Repaints only when the hovered button changes, not on every move.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If mSBB Is Nothing Then Return
        If IsOnButton(e.X, e.Y) Then
            If onS IsNot GetButton(e.X, e.Y) Then
                onS = GetButton(e.X, e.Y)
                P.Invalidate()
            End If
        Else
            If onS IsNot Nothing Then
                onS = Nothing
                P.Invalidate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Only the left button counts; a click between rows or below the last row clears the selection
    ''' without raising ClickButton.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If mSBB Is Nothing Then Return
        If e.Button = MouseButtons.Left Then
            If IsOnButton(e.X, e.Y) Then
                mSelButton = GetButton(e.X, e.Y)
                RaiseEvent ClickButton(GetButton(e.X, e.Y))
                P.Invalidate()
            Else
                mSelButton = Nothing
                P.Invalidate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Row j covers y from 30*j up to 30*j+29 and x from 10 to width-11. For example, y = 65 lies
    ''' in row 2, which spans 60 to 89.
    ''' </summary>
    Private Function IsOnButton(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mSBB Is Nothing Then Return False
        Dim ty As Integer = 0 ' la position y
        For j = 0 To mSBB.Count - 1
            Dim B As MySymboleButton = CType(mSBB.Item(j), MySymboleButton)

            Dim R As New Rectangle(10, ty, P.Width - 20, ItemHeight)
            If R.Contains(x, y) Then
                Return True
            End If
            ty = ty + ItemHeight
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same row geometry as IsOnButton, returning the matching button instead of a flag.
    ''' </summary>
    Private Function GetButton(ByVal x As Integer, ByVal y As Integer) As MySymboleButton
        If mSBB Is Nothing Then Return Nothing
        Dim ty As Integer = 0 ' la position y
        For j = 0 To mSBB.Count - 1
            Dim B As MySymboleButton = CType(mSBB.Item(j), MySymboleButton)
            Dim R As New Rectangle(10, ty, P.Width - 20, ItemHeight)
            If R.Contains(x, y) Then
                Return mSBB.Item(j)
            End If
            ty = ty + ItemHeight
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears the hover highlight when the mouse leaves, so no row stays lit.
    ''' </summary>
    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles P.MouseLeave
        onS = Nothing : P.Invalidate()
    End Sub
#End Region

End Class
End Namespace
