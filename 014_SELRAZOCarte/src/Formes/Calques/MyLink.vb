' Draws one line of link text, taken from an ILinkAction at a given index, centred in the control,
' and calls that action back with the same index when clicked. Init must run before any click,
' because it supplies both the action object and the index. Mouse enter and leave swap the font
' between underlined and regular and the colour between blue and black, then repaint. Each swap
' builds a new Font from the current one.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Graph.XDataGraph
Imports Selrazo.Carte.Formes.Calques.CalqueSelrazoPar
Imports Selrazo.Carte.Formes.Calques
Imports System.Drawing.Drawing2D

Namespace Formes.Calques
    Partial Public Class MyLink

        Private ActionIndex As Short
        Private oAction As ILinkAction
        Private T As String = ""
        Private F As Font = Global.SELRAZO.Config.Déclarations.CONFIG.DONNEES.Font
        Private C As Color = Color.Black

        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)


        End Sub

        ''' <summary>
        ''' The text is read once here, so a later change to the action's LinkText is not shown
        ''' until Init is called again.
        ''' </summary>
        Public Sub Init(ByVal Ob As ILinkAction, ByVal Index As Short)
            oAction = Ob
            ActionIndex = Index
            T = Ob.LinkText(ActionIndex)
            Invalidate()
            Height = 10
        End Sub

        Private Sub MyLink_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint
            Dim r As New RectangleF(0, 0, Width, Height)
            Dim sf As New StringFormat
            sf.LineAlignment = StringAlignment.Center
            sf.Alignment = StringAlignment.Center
            Dim sb As New SolidBrush(C)

            e.Graphics.DrawString(T, F, sb, r, sf)
            sb.Dispose()
            sf.Dispose()
        End Sub

        Private Sub MyLink_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
            Dim old As Font = F
            F = New Font(old, FontStyle.Underline)
            ' The shared configuration font is not owned by this control and is never disposed
            ' here; only fonts made by earlier hover swaps are released.
            If old IsNot Global.SELRAZO.Config.Déclarations.CONFIG.DONNEES.Font Then old.Dispose()
            C = Color.Blue
            Invalidate()
        End Sub

        Private Sub MyLink_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.MouseLeave
            Dim old As Font = F
            F = New Font(old, FontStyle.Regular)
            If old IsNot Global.SELRAZO.Config.Déclarations.CONFIG.DONNEES.Font Then old.Dispose()
            C = Color.Black
            Invalidate()
        End Sub


        Private Sub MyLink_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
            oAction.LinkAction(ActionIndex)
        End Sub


    End Class
End Namespace
