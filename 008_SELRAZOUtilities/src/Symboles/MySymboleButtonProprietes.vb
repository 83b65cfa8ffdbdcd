' Edits the properties of a symbol button through a working copy in mButton: either a new button
' attached to a band, or a clone of an existing one. The Load handler fills the controls from that
' copy and then clears IsLock. From then on, each TextChanged or selection handler writes its
' control straight back into mButton. The symbol pickers and the drawing editor change the checked
' or unchecked appearance and invalidate the matching preview panel, whose Paint handler redraws
' the button. OK and Cancel only set DialogResult, and the caller reads mButton afterwards.
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Namespace Symboles
Public Class MySymboleButtonProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Friend mButton As MySymboleButton
    ''' <summary>
    ''' Starts True so that filling the controls in Load does not run the change handlers and write
    ''' values back into mButton while it is being read; Load sets it False as its last step.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New(ByVal Parent As MySymboleButtonBand)
        InitializeComponent()
        mButton = New MySymboleButton
        mButton.Parent = Parent
    End Sub
    Public Sub New(ByVal B As MySymboleButton)
        InitializeComponent()
        ' The dialog edits a clone, and the caller takes the result from mButton rather than from
        ' B.
        mButton = B.Clone
    End Sub
    Private Sub MySymboleButtonProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Action.Text = mButton.Action
        Tip.Text = mButton.ToolTipText
        PGMAction.Text = mButton.PGMAction


        ' --------------------------------------------------------------------------------------------
        ActionUnChecked.Text = mButton.mActionUnchecked
        PGMActionUnChecked.Text = mButton.mPGMActionUnchecked
        ' The list is rebuilt from the enum names on every load, so setting ButtonType.Text to the
        ' current value's ToString selects the matching entry.
        ButtonType.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(MySymboleButton.ButtonType))
            ButtonType.Items.Add(S)
        Next
        ButtonType.Text = mButton.mButtonType.ToString()

        IsLock = False
    End Sub

    Private Sub ButtonSymbole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSymbole.Click

        ' A Nothing result, as when the user cancels, leaves the button and its preview as they
        ' were.
        Dim Sym As MySymbole = MySymbole.Open()
        If Sym IsNot Nothing Then
            mButton.GetProprieteFromSymbole(Sym)
            PApercu.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Counterpart of ButtonSymbole for the unchecked appearance, refreshing the unchecked preview
    ''' instead.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim Sym As MySymbole = MySymbole.Open()
        If Sym IsNot Nothing Then
            mButton.GetProprieteFromSymboleUnchecked(Sym)
            PApercuUnChecked.Invalidate()
        End If
    End Sub


    Private Sub ButtonDessinSymbole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonDessinSymbole.Click
        Dim F As New Selrazo.Utilities.Formes.Proprietes.SymboleProprietes()

        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            If F.mS IsNot Nothing AndAlso F.mS.Count > 0 Then
                ' The symbol is used only once its .selrazo file exists. If it does not, Save As
                ' is offered. If the file is still missing after that, the button is left
                ' unchanged.
                If System.IO.File.Exists(Selrazo.Config.Fonctions.RenvoiFichier(F.mS.Fichier, ".selrazo", False)) = False Then
                    F.EnregistrerSous(Nothing, Nothing)
                    If System.IO.File.Exists(Selrazo.Config.Fonctions.RenvoiFichier(F.mS.Fichier, ".selrazo", False)) = False Then Exit Sub
                End If
                mButton.GetProprieteFromSymbole(F.mS.Clone)
                PApercu.Invalidate()
            End If
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Opens the editor on the current unchecked syntax. Assigning the text box afterwards
        ' fires its TextChanged handler, which stores the same value again.
        Dim EAP As New EditeurActionPersonnalisee(mButton.mActionUnchecked)
        If EAP.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mButton.mActionUnchecked = EAP.Syntaxe
            ActionUnChecked.Text = EAP.Syntaxe
        End If
    End Sub


    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim EAP As New EditeurActionPersonnalisee(mButton.Action)
        If EAP.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            mButton.Action = EAP.Syntaxe
            Action.Text = EAP.Syntaxe
        End If
    End Sub


    Private Sub Action_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Action.TextChanged
        If IsLock Then Exit Sub
        mButton.Action = Action.Text
    End Sub
    Private Sub ActionUnChecked_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActionUnChecked.TextChanged
        If IsLock Then Exit Sub
        mButton.mActionUnchecked = ActionUnChecked.Text
    End Sub

    Private Sub PGMAction_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PGMAction.TextChanged
        ' Storing the program name may make the button report a program action. In that case
        ' Action is regenerated from it, and the Action box is updated, which writes the same text
        ' back through Action_TextChanged.
        If IsLock Then Exit Sub
        mButton.PGMAction = PGMAction.Text
        If mButton.IsPGMAction Then
            mButton.Action = mButton.GetPGMAction
            Action.Text = mButton.Action
        End If
    End Sub
    Private Sub PGMActionUnChecked_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PGMActionUnChecked.TextChanged
        If IsLock Then Exit Sub
        ' Same chain as PGMAction_TextChanged, applied to the unchecked action fields.
        mButton.mPGMActionUnchecked = PGMActionUnChecked.Text
        If mButton.IsPGMActionUnchecked Then
            mButton.mActionUnchecked = mButton.GetPGMActionUnchecked
            ActionUnChecked.Text = mButton.mActionUnchecked
        End If
    End Sub
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim Fic As New Selrazo.Windows.Forms.Librairies.OpenFile
        Fic.Filter = LANGMESSAGES.GetStringByNumber("Filtre.10")
        If Fic.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Only the text box is set here; its TextChanged handler stores the value and may
            ' regenerate the action.
            PGMAction.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fic.FileName)
        End If
    End Sub
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Fic As New Selrazo.Windows.Forms.Librairies.OpenFile
        Fic.Filter = LANGMESSAGES.GetStringByNumber("Filtre.10")
        If Fic.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Fills the unchecked program box, and PGMActionUnChecked_TextChanged then propagates
            ' it.
            PGMActionUnChecked.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Fic.FileName)
        End If
    End Sub


    Private Sub Tip_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tip.TextChanged
        If IsLock Then Exit Sub
        mButton.ToolTipText = Tip.Text
    End Sub

    Private Sub ButtonType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonType.SelectedIndexChanged
        If IsLock Then Exit Sub
        Try

            ' The parse ignores case. If the text is not an enum name, for example when it is
            ' empty, the parse throws and the type falls back to Normal.
            mButton.mButtonType = DirectCast([Enum].Parse(GetType(MySymboleButton.ButtonType), ButtonType.Text, True), MySymboleButton.ButtonType)
        Catch ex As Exception
            mButton.mButtonType = MySymboleButton.ButtonType.Normal
        End Try
    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        ' Draws over the whole panel from its origin; the Invalidate calls after a symbol change
        ' are what trigger this repaint.
        mButton.DrawButton(e.Graphics, New RectangleF(0, 0, PApercu.Width, PApercu.Height))
    End Sub

    Private Sub PApercuUnChecked_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercuUnChecked.Paint
        ' Uses the unchecked drawing, so the two panels show both states side by side.
        mButton.DrawButtonUnChecked(e.Graphics, New RectangleF(0, 0, PApercuUnChecked.Width, PApercuUnChecked.Height))
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult closes the modal form; edits have already been written to mButton
        ' as they were made.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The copy in mButton keeps any edits made, so it is the Cancel result that tells the
        ' caller to ignore them.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
