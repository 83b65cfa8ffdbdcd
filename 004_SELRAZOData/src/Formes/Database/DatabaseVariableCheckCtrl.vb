' Shows one variable as a row: its database name and label, a hand-drawn check box and a type
' icon. A single click on the check panel toggles the mark and raises CheckChanged, then Selected.
' A click on the icon or texts selects the row, and a double-click on them toggles the mark.
' mSelected decides the colours used by both Paint handlers. Clicks only ever select; clearing the
' highlight happens only through UnSelectItem, which raises no event.
Namespace Formes.Database
Public Class DatabaseVariableCheckCtrl
    ''' <summary>
    ''' This may be Nothing. The row then shows no text, Checked stays False and the icon falls back
    ''' to Caractere.
    ''' </summary>
    Public mVar As Selrazo.Parseur.MyVariable
    Dim IsLock As Boolean = True
    ''' <summary>
    ''' The click handlers flip this directly, even when mVar is Nothing, but Checked still reports
    ''' False in that case.
    ''' </summary>
    Dim mChecked As Boolean = False
    Dim mSelected As Boolean = False

    Public Event Selected(ByVal Sender As DatabaseVariableCheckCtrl)
    Public Event CheckChanged(ByVal Sender As DatabaseVariableCheckCtrl)


    Public Sub New(ByVal Var As Selrazo.Parseur.MyVariable)
        MyBase.New()

        'Cet appel est requis par le concepteur. 
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent(). 
        mVar = Var
        ' Without a variable the labels keep their designer text.
        If mVar IsNot Nothing Then
            Me.Nom.Text = mVar.ToDatabaseString
            Me.Label1.Text = mVar.Label
        End If

        'Adaptation Visuelle de la sélection
        Me.Label1.BackColor = Color.White
        Me.Label1.ForeColor = SystemColors.ControlText
        Me.Nom.BackColor = Color.White
        Me.Nom.ForeColor = SystemColors.ControlText
    End Sub

    Private Sub MyLegendePerso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsLock = False
    End Sub

    Public Property Checked() As Boolean
        Get
            'Si pas de variable
            If mVar Is Nothing Then Return False
            Return mChecked
        End Get
        Set(ByVal Value As Boolean)
            ' The value is ignored without a variable. Setting it only repaints and raises no
            ' event, so CheckChanged fires only from user clicks.
            If mVar IsNot Nothing Then
                mChecked = Value
                Me.PanelCheck.Invalidate()
            End If
        End Set
    End Property

    Public Sub SelectItem()
        mSelected = True
        Me.PanelCheck.Invalidate()
        Me.PanelIcone.Invalidate()

        'Adaptation Visuelle de la sélection
        Me.Label1.BackColor = SystemColors.Highlight
        Me.Label1.ForeColor = SystemColors.HighlightText
        Me.Label1.Invalidate()
        Me.Nom.BackColor = SystemColors.Highlight
        Me.Nom.ForeColor = SystemColors.HighlightText
        Me.Nom.Invalidate()
    End Sub

    Public Sub UnSelectItem()
        mSelected = False
        Me.PanelCheck.Invalidate()
        Me.PanelIcone.Invalidate()

        'Adaptation Visuelle de la sélection
        Me.Label1.BackColor = Color.White
        Me.Label1.ForeColor = SystemColors.ControlText
        Me.Label1.Invalidate()
        Me.Nom.BackColor = Color.White
        Me.Nom.ForeColor = SystemColors.ControlText
        Me.Nom.Invalidate()
    End Sub

    Private Sub PanelCheck_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCheck.Click
        ' This does not call SelectItem, so the highlight is unchanged. Selected is raised after
        ' CheckChanged even if the row is already selected.
        mChecked = Not mChecked

        RaiseEvent CheckChanged(Me)
        RaiseEvent Selected(Me)
        Me.PanelCheck.Invalidate()
    End Sub

    Private Sub PanelIcone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Nom.Click, Label1.Click, PanelIcone.Click
        ' This guard means repeated clicks on a selected row raise Selected only once.
        If mSelected = False Then
            Me.SelectItem()
            RaiseEvent Selected(Me)
        End If
    End Sub

    Private Sub Label1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.DoubleClick, Nom.DoubleClick, PanelIcone.DoubleClick
        ' A double-click first delivers a Click, which selects the row. This handler then toggles
        ' the mark and raises only CheckChanged.
        mChecked = Not mChecked

        RaiseEvent CheckChanged(Me)
        Me.PanelCheck.Invalidate()
    End Sub

    Private Sub PanelCheck_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelCheck.Paint
        Dim R As New Rectangle(0, 0, Me.PanelCheck.Width, Me.PanelCheck.Height)
        If mSelected = False Then
            Dim Ci = New SolidBrush(Color.White)
            e.Graphics.FillRectangle(Ci, R)
            Ci.Dispose()
        Else
            Dim Ci = New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(Ci, R)
            Ci.Dispose()
        End If

        ' A 2-pixel margin in the selection colour surrounds the box. For example, a 16×16 panel
        ' gives a 12×12 box at (2,2), and the tick fills the 10×10 area from (3,3).
        Dim R2 As New Rectangle(2, 2, Me.PanelCheck.Width - 4, Me.PanelCheck.Height - 4)
        e.Graphics.FillRectangle(Brushes.White, R2)
        e.Graphics.DrawRectangle(Pens.Black, R2)
        ' Reading Checked instead of mChecked keeps the tick hidden when there is no variable.
        If Me.Checked = True Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "ValiderVert", True, New RectangleF(3, 3, Me.PanelCheck.Width - 6, Me.PanelCheck.Height - 6))
        End If
    End Sub

    Private Sub PanelIcone_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PanelIcone.Paint
        Dim R As New RectangleF(0, 0, Me.PanelIcone.Width, Me.PanelIcone.Height)

        If mSelected = False Then
            Dim Ci = New SolidBrush(Color.White)
            e.Graphics.FillRectangle(Ci, R)
            Ci.Dispose()
        Else
            Dim Ci = New SolidBrush(SystemColors.Highlight)
            e.Graphics.FillRectangle(Ci, R)
            Ci.Dispose()
        End If

        If mVar IsNot Nothing Then
            ' Type C and a missing variable both draw Caractere; any other type draws Numerique.
            If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
                Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Caractere", True, R)
            Else
                Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Numerique", True, R)
            End If
        Else
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Caractere", True, R)
        End If

    End Sub
End Class
End Namespace
