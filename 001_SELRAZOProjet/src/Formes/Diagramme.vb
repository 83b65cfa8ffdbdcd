' A dialog for choosing one of the potential supplementary variables by name and editing its
' label, its supplementary flag, its maximum height and its width. The edits are written straight
' onto the variable in the shared collection. On load, the name list is filled and the first name
' is selected, and the Lock flag is cleared only afterwards. Every property control funnels its
' change into SaveProprietes. In symbol mode, a preview panel paints the selected variable's
' symbol, and a button opens that symbol's editor and then repaints the preview.
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Utilities.[Event]
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Windows.Forms

Namespace Formes
Public Class Diagramme
    Inherits MyToolBoxStyle

#Region "Declaration des variables "
    Public mTypeDiag As String
    Public mTypeDensite As String
    Public Vars As MyVariables

    ''' <summary>
    ''' Starts True so that SaveProprietes ignores the control events raised while Initialise fills
    ''' the form, and is cleared at the end of Load.
    ''' </summary>
    Private Lock As Boolean = True
#End Region

#Region "Initialisations "

    Public Sub New(Vs As MyVariables)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Vars = Vs
    End Sub

#End Region

#Region "Gestion des symboles "

    ''' <summary>
    ''' The getter reads the symbol button's visibility, so the value only stays consistent if it is
    ''' changed through this setter. Symbol mode shows the preview and symbol button and hides the
    ''' background reset button.
    ''' </summary>
    Public Property IsSymbole() As Boolean
        Get
            Return Me.ButtonSymbole.Visible
        End Get
        Set(ByVal value As Boolean)
            Me.PApercu.Visible = value
            Me.ButtonSymbole.Visible = value
            Me.Button6.Visible = Not value
            If value Then Me.Text = "Symboles"
        End Set
    End Property

    Private Sub ButtonSymbole_Click(ByVal sender As System.Object,
                                    ByVal e As System.EventArgs) _
        Handles ButtonSymbole.Click
        If Me.Vars Is Nothing Then Return

        ' The name must exist among the potential supplementary variables, but the variable is
        ' then fetched from the full collection by the same name.
        Dim Symb As MyVariables = Me.Vars.GetVarsSupPotentielles
        If Symb.Count = 0 Then Return
        If Not Symb.VariableExiste(Me.LSup.Text) Then Return

        Dim V As MyVariable = Me.Vars.Variable(Me.LSup.Text)
        V.OpenSymbole()
        ' Forces PApercu_Paint to run again so the preview reflects whatever the symbol editor
        ' changed.
        Me.PApercu.Invalidate()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object,
                              ByVal e As System.Windows.Forms.PaintEventArgs) _
        Handles PApercu.Paint
        If Me.Vars Is Nothing Then Return

        ' The preview draws only when the selected name is among the current supplementary
        ' variables, not merely the potential ones.
        Dim Symb As MyVariables = Me.Vars.GetVarsSup
        If Symb.Count = 0 Then Return
        If Not Symb.VariableExiste(Me.LSup.Text) Then Return

        Dim V As MyVariable = Symb.Variable(Me.LSup.Text)
        Dim Sy As MySymbole = V.mSymbol
        If Not Sy Is Nothing Then
            ' The rectangle is one pixel smaller than the panel so the symbol's right and bottom
            ' edges stay visible.
            Sy.Draw(e.Graphics,
                    New RectangleF(0, 0, PApercu.Width - 1, PApercu.Height - 1),
                    Drawing2D.SmoothingMode.HighQuality)

        End If
    End Sub

#End Region

#Region "Fermeture "

    Private Sub Button1_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
        Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
        Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

#End Region

#Region "Chargement "

    Private Sub Diagramme_Load(ByVal sender As System.Object,
                               ByVal e As System.EventArgs) _
        Handles MyBase.Load

        Initialise()

        Me.Lock = False
    End Sub

    Public Sub Initialise()
        ' When there are no potential variables, the list is left untouched and no name is
        ' selected.
        Dim Vars As MyVariables = Me.Vars.GetVarsSupPotentielles
        If Vars.Count = 0 Then Return
        Me.LSup.Items.Clear()

        For I As Integer = 0 To Vars.Count - 1
            Me.LSup.Items.Add(CType(Vars(I), Selrazo.Parseur.MyVariable).Nom)
        Next
        ' Selects the first name so the form opens on an existing variable.
        Me.LSup.Text = CType(Me.LSup.Items(0), String)

    End Sub

#End Region

#Region "Gestion des modifications des propriétés "

    Private Sub SaveProprietes()
        If Me.Lock Then Return

        Dim Vars As MyVariables = Me.Vars.GetVarsSupPotentielles
        If Vars.Count = 0 Then Return
        If Not Vars.VariableExiste(Me.LSup.Text) Then Return

        Me.Cursor = Cursors.WaitCursor

        ' Each save copies every control's current value onto the selected variable, whichever
        ' control changed.
        Dim V As MyVariable = Me.Vars.Variable(Me.LSup.Text)

        V.HauteurMax = Me.HMax.Value
        V.LargeurMax = Me.Ep.Value

        V.IsVariableSupplementaire = Me.IsVsup.Checked
        V.Label = Me.PLibelle.Text

        Me.Cursor = Cursors.Default

    End Sub

    Private Sub LSup_SelectedIndexChanged(ByVal sender As Object,
                                          ByVal e As EventArgs) _
        Handles LSup.SelectedIndexChanged
        Dim Vars As MyVariables = Me.Vars.GetVarsSupPotentielles
        If Vars.Count = 0 Then Return
        If Not Vars.VariableExiste(Me.LSup.Text) Then Return

        ' The controls are filled from a clone, so reading the values here cannot alter the stored
        ' variable.
        Dim V As MyVariable = Vars.Variable(Me.LSup.Text).Clone

        Me.PLibelle.Text = V.Label

        Me.IsVsup.Checked = V.IsVariableSupplementaire

        Me.Ep.Value = V.LargeurMax
        Me.HMax.Value = V.HauteurMax
    End Sub

    Private Sub PSup_Click(ByVal sender As Object,
                           ByVal e As System.EventArgs) _
        Handles PSupT.Click
        ' The sender is cast, so this handler works for any PictureBox wired to it. The dialog
        ' opens on the box's current colour.
        Dim P As PictureBox = CType(sender, PictureBox)
        Me.CDCol.Color = P.BackColor
        Me.CDCol.ShowDialog()
        Me.Invalidate(True)
        P.BackColor = Me.CDCol.Color
        SaveProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As Object,
                                ByVal e As System.EventArgs) _
        Handles Ep.ValueChanged, HMax.ValueChanged
        SaveProprietes()
    End Sub

    Private Sub IsAfficheVal_CheckedChanged(ByVal sender As Object,
                                            ByVal e As System.EventArgs) _
        Handles IsVsup.CheckedChanged, IsAfficheVal.CheckedChanged
        SaveProprietes()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object,
                              ByVal e As System.EventArgs) _
        Handles Button6.Click
        Dim Vars As MyVariables = Me.Vars.GetVarsSupPotentielles
        If Vars.Count = 0 Then Return
        If Not Vars.VariableExiste(Me.LSup.Text) Then Return

        Dim V As MyVariable = Me.Vars.Variable(Me.LSup.Text)

        ' Resets only the selected variable's background; this button is hidden in symbol mode.
        V.mBack.SetBackgroundSimple()

    End Sub

#End Region

End Class
End Namespace
