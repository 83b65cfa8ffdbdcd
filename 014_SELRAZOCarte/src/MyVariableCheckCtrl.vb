' Shows one variable as a selectable row made of a tick box panel, a type icon panel and the
' variable's name and label. The tick mirrors the variable's IsVariableSupplementaire flag, which
' a click on the box or a double click elsewhere flips before CheckChanged is raised. SelectItem
' and UnSelectItem switch every part between highlight and white colours and raise no event, so a
' container handling Selected can call UnSelectItem on the other rows.
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Symboles

Partial Public Class MyVariableCheckCtrl

    ''' <summary>
    ''' May be Nothing; the row then keeps the designer's texts, shows an unticked box and draws the
    ''' character icon.
    ''' </summary>
    Public mVar As Base.Variables.MyVariable
    Public Sub New(ByVal Var As Base.Variables.MyVariable)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mVar = Var
        'Add any initialization after the InitializeComponent() call.
        If Not mVar Is Nothing Then
            Nom.Text = mVar.Nom
            Label1.Text = mVar.Label
        End If
        ' These colours match UnSelectItem, so a new row starts out unselected.
        Label1.BackColor = System.Drawing.Color.White
        Label1.ForeColor = System.Drawing.SystemColors.ControlText

        Nom.BackColor = System.Drawing.Color.White
        Nom.ForeColor = System.Drawing.SystemColors.ControlText

    End Sub

    Private IsLock As Boolean = True
    Private Sub MyLegendePerso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsLock = False
    End Sub

    ''' <summary>
    ''' Reads and writes the variable's flag directly, so a change made elsewhere shows on the next
    ''' repaint; with no variable it reads False and ignores writes. Setting it raises no
    ''' CheckChanged.
    ''' </summary>
    Public Property Checked() As Boolean
        Get
            Return (Not mVar Is Nothing) AndAlso mVar.IsVariableSupplementaire
        End Get
        Set(ByVal value As Boolean)
            If Not mVar Is Nothing Then
                mVar.IsVariableSupplementaire = value
                PanelCheck.Invalidate()
            End If
        End Set
    End Property

    Public Event CheckChanged(ByVal Sender As MyVariableCheckCtrl)

    ''' <summary>
    ''' Kept apart from the colours so that both paint handlers can pick their background from it.
    ''' </summary>
    Private mSelected As Boolean = False
    Public Event Selected(ByVal Sender As MyVariableCheckCtrl)

    Public Sub SelectItem()
        mSelected = True
        PanelCheck.Invalidate()
        PanelIcone.Invalidate()
        Label1.BackColor = System.Drawing.SystemColors.Highlight
        Label1.ForeColor = System.Drawing.SystemColors.HighlightText
        Label1.Invalidate()

        Nom.BackColor = System.Drawing.SystemColors.Highlight
        Nom.ForeColor = System.Drawing.SystemColors.HighlightText
        Nom.Invalidate()
    End Sub

    Public Sub UnSelectItem()
        mSelected = False
        PanelCheck.Invalidate()
        PanelIcone.Invalidate()
        Label1.BackColor = System.Drawing.Color.White
        Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Label1.Invalidate()
        Nom.BackColor = System.Drawing.Color.White
        Nom.ForeColor = System.Drawing.SystemColors.ControlText
        Nom.Invalidate()
    End Sub


    ''' <summary>
    ''' Toggles the tick whatever the selection state, then selects the row and raises Selected, even
    ''' if the row is already selected. Like Checked, it leaves the tick alone with no variable.
    ''' </summary>
    Private Sub PanelCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCheck.Click
        If Not mVar Is Nothing Then
            mVar.IsVariableSupplementaire = Not mVar.IsVariableSupplementaire
            RaiseEvent CheckChanged(Me)
        End If
        SelectItem()
        RaiseEvent Selected(Me)
        PanelCheck.Invalidate()
    End Sub

    ''' <summary>
    ''' Shared by the icon, name and label; clicking a row that is already selected does nothing, so
    ''' Selected fires once per selection.
    ''' </summary>
    Private Sub PanelIcone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelIcone.Click, Nom.Click, Label1.Click
        If mSelected = False Then
            SelectItem()
            RaiseEvent Selected(Me)
        End If
    End Sub

    ''' <summary>
    ''' A double click is preceded by a Click, so the row is selected first and then its tick flips;
    ''' unlike PanelCheck_Click, no Selected event follows here.
    ''' </summary>
    Private Sub Label1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelIcone.DoubleClick, Nom.DoubleClick, Label1.DoubleClick
        If mVar Is Nothing Then Return
        mVar.IsVariableSupplementaire = Not mVar.IsVariableSupplementaire
        RaiseEvent CheckChanged(Me)
        PanelCheck.Invalidate()
    End Sub

    Private Sub PanelCheck_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelCheck.Paint
        Dim rc As New Rectangle(0, 0, PanelCheck.Width, PanelCheck.Height)
        'background
        If mSelected = False Then
            Dim sb As New System.Drawing.SolidBrush(System.Drawing.Color.White)
            e.Graphics.FillRectangle(sb, rc)
            sb.Dispose()
        Else
            Dim sb As New System.Drawing.SolidBrush(System.Drawing.SystemColors.Highlight)
            e.Graphics.FillRectangle(sb, rc)
            sb.Dispose()
        End If

        'Check Box
        Dim CoordCheck As Rectangle = New Rectangle(2, 2, PanelCheck.Width - 4, PanelCheck.Height - 4)
        ' The box is inset 2 pixels and stays white even on a selected row; in a 16 by 16 panel
        ' its outline runs from 2 to 14, and the tick fills the 10 by 10 square at 3, 3.
        e.Graphics.FillRectangle(Brushes.White, CoordCheck)
        e.Graphics.DrawRectangle(Pens.Black, CoordCheck)

        If Checked Then
            Dim rImage As New RectangleF(3, 3, PanelCheck.Width - 6, PanelCheck.Height - 6)
            MySymbole.DrawMIS(e.Graphics, "ValiderVert", True, rImage)
        End If
    End Sub

    Private Sub PanelIcone_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelIcone.Paint
        Dim rc As New RectangleF(0, 0, PanelIcone.Width, PanelIcone.Height)
        'background
        If mSelected = False Then
            Dim sb As New System.Drawing.SolidBrush(System.Drawing.Color.White)
            e.Graphics.FillRectangle(sb, rc)
            sb.Dispose()
        Else
            Dim sb As New System.Drawing.SolidBrush(System.Drawing.SystemColors.Highlight)
            e.Graphics.FillRectangle(sb, rc)
            sb.Dispose()
        End If

        If Not mVar Is Nothing Then
            ' Type C gets the character symbol and every other type the numeric one, each drawn
            ' over the whole panel.
            If mVar.mType = MyVariable.TypeDeVariable.C Then
                MySymbole.DrawMIS(e.Graphics, "Caractere", True, rc)
            Else
                MySymbole.DrawMIS(e.Graphics, "Numerique", True, rc)
            End If
        Else
            MySymbole.DrawMIS(e.Graphics, "Caractere", True, rc)

        End If
    End Sub

End Class
