' Shows one variable as a selectable row in a Windows Forms user control, with a check-box panel,
' a type icon and two labels for the variable's name and label text. The check state is not stored
' here: Checked reads and writes the variable's IsSupplementaire flag directly. Clicks select the
' row and raise Selected, and toggling the flag raises CheckChanged. mSelected drives the
' highlight colours of the labels and of both paint handlers. Only UnSelectItem clears the
' selection, so the container must call it on the other rows.
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports System.Drawing.Drawing2D
Namespace Formes
Public Class MyVariableCheckCtrl
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' The row's data. The constructor, Checked and the icon paint handler treat Nothing as an
    ''' empty, unchecked row.
    ''' </summary>
    Public mVar As MyVariable
    Private IsLock As Boolean = True
    ''' <summary>
    ''' Selection state read by both paint handlers to choose between the white and the highlight
    ''' background.
    ''' </summary>
    Private mSelected As Boolean = False
    '---------Evènements
    Public Event Selected(ByVal Sender As MyVariableCheckCtrl)
    Public Event CheckChanged(ByVal Sender As MyVariableCheckCtrl)

    Public Sub New(ByVal Var As MyVariable)
        InitializeComponent()
        mVar = Var
        If mVar IsNot Nothing Then
            Nom.Text = mVar.Nom
            Label1.Text = mVar.Label
        End If
        Label1.BackColor = Color.White
        Label1.ForeColor = SystemColors.ControlText
        Nom.BackColor = Color.White
        Nom.ForeColor = SystemColors.ControlText
    End Sub

    Private Sub MyLegendePerso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.IsLock = False
    End Sub

    Public Property Checked As Boolean
        Get
            ' Reports False when no variable is attached.
            Return mVar IsNot Nothing AndAlso mVar.IsSupplementaire
        End Get
        Set(value As Boolean)
            ' With no variable, setting Checked does nothing. Setting it in code never raises
            ' CheckChanged; only the click handlers do.
            If mVar Is Nothing Then
                Exit Property
            End If
            mVar.IsSupplementaire = value
            PanelCheck.Invalidate()
        End Set
    End Property

    Public Sub SelectItem()
        mSelected = True
        PanelCheck.Invalidate()
        PanelIcone.Invalidate()
        Label1.BackColor = SystemColors.Highlight
        Label1.ForeColor = SystemColors.HighlightText
        Label1.Invalidate()
        Nom.BackColor = SystemColors.Highlight
        Nom.ForeColor = SystemColors.HighlightText
        Nom.Invalidate()
    End Sub

    Public Sub UnSelectItem()
        mSelected = False
        PanelCheck.Invalidate()
        PanelIcone.Invalidate()
        Label1.BackColor = Color.White
        Label1.ForeColor = SystemColors.ControlText
        Label1.Invalidate()
        Nom.BackColor = Color.White
        Nom.ForeColor = SystemColors.ControlText
        Nom.Invalidate()
    End Sub


    Private Sub PanelCheck_Click(sender As Object, e As EventArgs) Handles PanelCheck.Click
        ' The order is toggle, CheckChanged, select, Selected, so CheckChanged handlers see the
        ' new flag before the selection changes. This path reselects even a row that is already
        ' selected.
        mVar.IsSupplementaire = Not mVar.IsSupplementaire
        RaiseEvent CheckChanged(Me)
        SelectItem()
        RaiseEvent Selected(Me)
        Me.PanelCheck.Invalidate()
    End Sub

    Private Sub PanelIcone_Click(sender As Object, e As EventArgs) Handles PanelIcone.Click, Label1.Click, Nom.Click
        ' A click on an already selected row does not raise Selected again.
        If mSelected Then Exit Sub
        SelectItem()
        RaiseEvent Selected(Me)
    End Sub


    Private Sub Label1_DoubleClick(sender As Object, e As EventArgs) Handles PanelIcone.DoubleClick, Label1.DoubleClick, Nom.DoubleClick
        ' Double-click toggles the flag but does not call SelectItem itself.
        mVar.IsSupplementaire = Not mVar.IsSupplementaire
        RaiseEvent CheckChanged(Me)
        PanelCheck.Invalidate()
    End Sub

    Private Sub PanelCheck_Paint(sender As Object, e As PaintEventArgs) Handles PanelCheck.Paint
        Dim myRect As Rectangle = New Rectangle(0, 0, PanelCheck.Width, PanelCheck.Height)
        ' The background follows the selection colour, so the white check box stands out on a
        ' highlighted row.
        If Not mSelected Then
            Dim Fond As New SolidBrush(Color.White)
            e.Graphics.FillRectangle(Fond, myRect)
            Fond.Dispose()
            Fond = Nothing
        Else
            Dim Fond As New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(Fond, myRect)
            Fond.Dispose()
            Fond = Nothing
        End If
        Dim CheckRect As New Rectangle(2, 2, PanelCheck.Width - 4, PanelCheck.Height - 4)
        e.Graphics.FillRectangle(Brushes.White, CheckRect)
        e.Graphics.DrawRectangle(Pens.Black, CheckRect)
        If Checked Then
            Dim myRect2 As RectangleF = New RectangleF(3, 3, PanelCheck.Width - 6, PanelCheck.Height - 6)
            MySymbole.DrawMIS(e.Graphics, "ValiderVert", True, myRect2)
        End If
    End Sub

    Private Sub PanelIcone_Paint(sender As Object, e As PaintEventArgs) Handles PanelIcone.Paint
        Dim myRect As RectangleF = New RectangleF(0.0F, 0.0F, PanelIcone.Width, PanelIcone.Height)
        If Not mSelected Then
            Dim Fond As New SolidBrush(Color.White)
            e.Graphics.FillRectangle(Fond, myRect)
            Fond.Dispose()
            Fond = Nothing
        Else
            Dim Fond As New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(Fond, myRect)
            Fond.Dispose()
            Fond = Nothing
        End If
        If mVar IsNot Nothing Then
            ' Type C shows the character icon and every other type the numeric one. With no
            ' variable, the row falls back to the character icon.
            If mVar.mType = MyVariable.TypeDeVariable.C Then 'Caractères
                MySymbole.DrawMIS(e.Graphics, "Caractere", True, myRect)
            Else
                MySymbole.DrawMIS(e.Graphics, "Numerique", True, myRect)
            End If
        Else
            MySymbole.DrawMIS(e.Graphics, "Caractere", True, myRect)
        End If
    End Sub
End Class
End Namespace
