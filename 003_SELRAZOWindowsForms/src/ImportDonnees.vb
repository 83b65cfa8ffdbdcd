' Draws delimited text as a table directly on the control's surface. The Paint handler passes the
' Graphics to DessineTableau, which re-parses Tableau on every repaint: it splits rows on line
' feeds and cells on Separateur, then draws grid lines and 15-pixel text rows clipped to the
' control's size.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class ImportDonnees
    Inherits PictureBox

    Public Tableau As String
    Public Separateur As String = ";"
    Public NomsDansPremiereLigne As Boolean = True
    Private mF As New Font("Arial", 9, FontStyle.Regular)
    Private mFGras As New Font(mF, FontStyle.Bold)

    Sub New(ByVal Container As IContainer)
        Me.New()
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        Container.Add(Me)
    End Sub

    Sub New()
        Me.BackColor = Color.White
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        InitializeComponent()
    End Sub

    Private Sub ImportDonnees_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' With no text there is nothing to parse, so painting stops here.
        If Tableau = Nothing Then
            Exit Sub
        End If
        DessineTableau(e.Graphics)
    End Sub

    Private Sub DessineTableau(ByVal g As Graphics)
        Dim Tableau As String = Me.Tableau
        Dim i, j, m As Integer
        Dim Lignes() As String = Tableau.Split(vbLf)
        Dim Colonnes() As String = Lignes(0).Split(Separateur)
        ' Column width comes from the first line's cell count and is never below 20 pixels. A
        ' 300-pixel-wide control with 4 cells gives 75.
        Dim LargeurColonne As Int16 = Math.Max(20, CInt(Me.Width / Colonnes.Length))
        Dim CurX As Integer = LargeurColonne
        Dim YLigneNoms As Integer
        Dim RecNoms, RecValeurs As RectangleF

        ' A line is drawn at the right edge of each column, and drawing stops once the next line
        ' would pass the control's width.
        For j = 0 To Colonnes.Length - 1
            g.DrawLine(Pens.Black, CurX, 0, CurX, Me.Height)
            CurX += LargeurColonne
            If CurX > Me.Width Then Exit For
        Next

        YLigneNoms = 0
        Dim mSF As New StringFormat : mSF.LineAlignment = StringAlignment.Center : mSF.Alignment = StringAlignment.Near


        For i = 0 To Lignes.Length - 1
            Colonnes = Lignes(i).Split(Separateur)
            CurX = 0
            For m = 0 To Colonnes.Length - 1
                RecNoms = New RectangleF(CurX + 3, YLigneNoms, LargeurColonne - 3, 15)
                RecValeurs = New RectangleF(CurX + 3, YLigneNoms + 15, LargeurColonne - 3, 15)


                ' With names in the first line, row i sits at y = 15*i, and only row 0 is bold and
                ' upper-cased.
                If NomsDansPremiereLigne = True Then
                    If i = 0 Then
                        g.DrawString(Colonnes(m).ToUpper, mFGras, Brushes.Black, RecNoms, mSF)
                    Else
                        g.DrawString(Colonnes(m), mF, Brushes.Black, RecNoms, mSF)
                    End If
                ElseIf NomsDansPremiereLigne = False Then
                    ' Otherwise the top row holds COL1, COL2… headers, one per cell of the first
                    ' line. Every data row, the first line included, is drawn one row lower in
                    ' RecValeurs.
                    If i = 0 Then
                        g.DrawString("COL" & (m + 1).ToString, mFGras, Brushes.Black, RecNoms, mSF)
                    End If
                    g.DrawString(Colonnes(m), mF, Brushes.Black, RecValeurs, mSF)
                End If

                CurX += LargeurColonne
                If CurX > Me.Width Then Exit For
            Next
            YLigneNoms += 15
            ' Rows stop once the next row's top reaches the control's height.
            If YLigneNoms >= Me.Height Then Exit For

        Next
    End Sub
End Class
