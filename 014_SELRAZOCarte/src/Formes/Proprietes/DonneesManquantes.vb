' Dialog for editing how missing data is shown: a transparency switch, a legend text and a preview
' panel, all working on the MyIntervals held in mInter. The constructor stores the result of
' Inter.Clone, and Load calls Init to fill the controls from it. Only then is Lock cleared, so
' control events from then on write back into mInter. The style editors behind the Polygone and
' Bordure choices refresh the controls under Lock and repaint the preview.
Imports Selrazo.Carte.Base.Discretisation
Imports Selrazo.Config

Namespace Formes.Proprietes
Public Class DonneesManquantes

    ''' <summary>
    ''' Set from Inter.Clone; stays Nothing when the constructor receives Nothing, a case the Paint
    ''' handler checks for.
    ''' </summary>
    Public mInter As MyIntervals

    Sub New(ByVal Inter As MyIntervals)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Inter Is Nothing Then
            mInter = Inter.Clone
        End If
        ' Paint is attached here by hand because PApercu_Paint has no Handles clause.
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub

    ''' <summary>
    ''' Starts True so that events raised while Init sets the checkbox and text do not write back
    ''' into mInter before Load clears it.
    ''' </summary>
    Public Lock As Boolean = True

    Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
        Lock = False
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult on a form shown with ShowDialog closes it with that result.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Transparency is all or nothing: unchecking resets both opacities to 100, even if one was set
    ''' to a value such as 40 in an editor.
    ''' </summary>
    Private Sub ChangeBackGroundProprietes()
        If Lock = True Then Exit Sub
        If IsTransparent.Checked = True Then
            mInter.BackManquant.Interieur.Opacite = 0
            mInter.BackManquant.Interieur.IsBack = False
            mInter.BackManquant.Bord.Opacite = 0
            mInter.BackManquant.Bord.IsBord = False
        Else
            mInter.BackManquant.Interieur.Opacite = 100
            mInter.BackManquant.Interieur.IsBack = True
            mInter.BackManquant.Bord.Opacite = 100
            mInter.BackManquant.Bord.IsBord = True
        End If
        mInter.TEXTManquant = Me.TextManquant.Text
    End Sub

    Public Sub Init()
        ' The box is checked only when both the interior and the border are off; if either one is
        ' on, it is cleared.
        If mInter.BackManquant.Interieur.IsBack = False And mInter.BackManquant.Bord.IsBord = False Then
            IsTransparent.Checked = True
        Else
            IsTransparent.Checked = False
        End If
        TextManquant.Text = mInter.TEXTManquant
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The choice follows the text shown in TP; "Flux" does nothing.
        Select Case Me.TP.Text
            Case "Polygone"
                ' The controls reload and the preview repaints only when the editor call returns
                ' True.
                If mInter.BackManquant.SetBackgroundSimple = True Then
                    ' Lock is held while Init runs, so the checkbox event keeps the opacities set
                    ' in the editor.
                    Lock = True
                    Init()
                    Lock = False
                    PApercu.Invalidate()
                End If
            Case "Bordure"
                If mInter.BackManquant.SetBorduresSimple = True Then
                    Lock = True
                    Init()
                    Lock = False
                    PApercu.Invalidate()
                End If
            Case "Flux"
        End Select
    End Sub

    Private Sub TextManquant_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextManquant.TextChanged
        ' Ignored while Init is loading the controls.
        If Lock = True Then Exit Sub
        mInter.TEXTManquant = Me.TextManquant.Text

    End Sub

    Private Sub IsTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTransparent.CheckedChanged
        ChangeBackGroundProprietes()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TP.SelectedIndexChanged
        ' Repaints so the preview switches between a border stroke and a filled box.
        PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' Preview of the missing-data style as the kind chosen in TP shows it: a stroke of its border
    ''' for borders, a filled box otherwise, with the legend text beside it.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mInter Is Nothing Then Exit Sub
        ' Square side is panel height minus 20, at least 1: a 60-pixel panel gives 40x40 at
        ' (10,10).
        Dim R As New Rectangle(10, 10, Math.Max(1, PApercu.Height - 20), Math.Max(1, PApercu.Height - 20))
        If TP.Text = "Bordure" Then
            ' With that square, the stroke runs at y = 10 + 20 = 30 from x 10 to 50.
            mInter.BackManquant.Bord.DrawLine(e.Graphics, R.Left, R.Top + R.Height \ 2, R.Right, R.Top + R.Height \ 2)
        Else
            Using gp As New Drawing2D.GraphicsPath
                gp.AddRectangle(R)
                mInter.BackManquant.Draw(e.Graphics, gp, True)
            End Using
        End If
        ' The text starts 10 pixels right of the square, with its top at R.Top + (R.Height -
        ' Font.Height) / 2, which centres it vertically.
        e.Graphics.DrawString(mInter.TEXTManquant, Me.Font, Brushes.Black, R.Right + 10, R.Top + (R.Height - Me.Font.Height) / 2)
    End Sub
End Class
End Namespace
