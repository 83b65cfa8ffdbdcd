' Edits how missing data is drawn. The transparency check box and the text box are loaded from,
' and written back to, mInter, which holds the result of Inter.Clone. Lock is True from
' construction until Load finishes, so the change handlers do not write while Init fills the
' controls. Button2 opens the background, border or flow editor chosen in TP, then reloads the
' controls and repaints PApercu. OK and Cancel only set DialogResult, leaving the caller to read
' mInter.
Imports SELRAZO.Carte.Base.Discretisation

Namespace Formes.Proprietes
Public Class DonneesManquantes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public mInter As MyIntervals
    ''' <summary>
    ''' Starts True so that change events raised inside InitializeComponent, before mInter is
    ''' assigned, return before touching it.
    ''' </summary>
    Public Lock As Boolean = True


    Public Sub New(ByVal Inter As MyIntervals)

        ' Cet appel est requis par le Concepteur Windows Form.

        InitializeComponent()
        mInter = Inter.Clone
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub
    Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Init()
        Lock = False
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ChangeBackGroundProprietes()
        If Lock = True Then Exit Sub

        ' Checked clears both IsBack and IsBord, and unchecked sets both True. A style with a back
        ' but no border is shown unchecked by Init, so it gains a border if the box is toggled on
        ' and off again.
        If IsTransparent.Checked = True Then
            mInter.BackManquant.Back.IsBack = False
            mInter.BackManquant.Bord.IsBord = False
        Else
            mInter.BackManquant.Back.IsBack = True
            mInter.BackManquant.Bord.IsBord = True
        End If
        mInter.TEXTManquant = TextManquant.Text
    End Sub

    Public Sub Init()
        ' Lock is restored rather than cleared. Init called during Load keeps the handlers silent
        ' until Load unlocks them, and a later call leaves them active.
        Dim OldLock As Boolean = Lock
        Lock = True
        If mInter.BackManquant.Back.IsBack = False And mInter.BackManquant.Bord.IsBord = False Then
            IsTransparent.Checked = True
        Else
            IsTransparent.Checked = False
        End If
        TextManquant.Text = mInter.TEXTManquant
        Lock = OldLock
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Matching is on the exact text of TP, so any other text does nothing.
        Select Case TP.Text
            Case "Polygone"
                If mInter.BackManquant.SetBackground = True Then
                    ' Init sets Checked under Lock, so the handler leaves IsBack and IsBord as
                    ' chosen.
                    Init()
                    PApercu.Invalidate()
                End If
            Case "Bordure"
                If mInter.BackManquant.SetBordures = True Then
                    Init()
                    PApercu.Invalidate()
                End If
            Case "Flux"
                If mInter.BackManquant.SetFluxBackground = True Then
                    Init()
                    PApercu.Invalidate()
                End If

        End Select

    End Sub

    Private Sub TextManquant_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextManquant.TextChanged
        If Lock = True Then Exit Sub
        mInter.TEXTManquant = TextManquant.Text
    End Sub

    Private Sub IsTransparent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsTransparent.CheckedChanged
        ChangeBackGroundProprietes()
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TP.SelectedIndexChanged
        PApercu.Invalidate()

    End Sub
End Class
End Namespace
