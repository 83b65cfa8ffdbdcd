' Lists the symbol names from MySymbole.GetListeSymboles in SchCoul and previews the chosen
' symbol. Picking a name, or scrolling to one with the wheel, calls GetSymbole. GetSymbole opens
' that symbol into mS, raises SymboleClick with the name and repaints P, whose Paint handler draws
' mS over P's whole area. IsLock keeps selection events silent until InitListeSymboles has filled
' the list.
Imports Selrazo.Config
Imports Selrazo.Config.Symboles

Namespace MyControl
Public Class MyListeSymbolesControl
    Public mIsOpacite As Boolean = True
    Friend mS As MySymbole
    Public Event SymboleClick(ByVal SymboleName As String)
    Dim IsLock As Boolean = True

    Public Sub New()
        InitializeComponent()
        SetStyle(Nothing, True)
        AutoScroll = True
    End Sub

    Public Sub New(ByVal DefautSymbole As String)
        InitializeComponent()
        SetStyle(Nothing, True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        AutoScroll = True
        InitListeSymboles(DefautSymbole)
    End Sub

    Public Sub InitListeSymboles(ByVal Defaut As String)
        Dim r As Integer
        Dim oListSymbole As ArrayList = Symboles.MySymbole.GetListeSymboles

        SchCoul.Items.Clear()
        For r = 0 To oListSymbole.Count - 1
            SchCoul.Items.Add(oListSymbole(r))
        Next
        IsLock = False

        ' A given default is selected and opened directly, without raising SymboleClick.
        If Defaut <> Nothing Then
            SchCoul.Text = Defaut
            mS = Selrazo.Config.Symboles.MySymbole.Open(SchCoul.Text, True)
            P.Invalidate()
        End If
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        e.Graphics.Clear(SystemColors.Window)
        ' Until a symbol has been opened, only the cleared background shows.
        If mS Is Nothing Then Exit Sub

        Dim r As New RectangleF(0, 0, P.Width, P.Height)
        mS.Draw(e.Graphics, r)
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsLock Then Exit Sub
        GetSymbole()
        Panel1.Invalidate()
    End Sub

    Private Sub SchCoul_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchCoul.MouseWheel
        If IsLock Then Exit Sub
        ' BeginInvoke posts GetSymbole to run after the current message, so it reads SchCoul.Text
        ' once the wheel handling has finished.
        Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf GetSymbole))
        Panel1.Invalidate()
    End Sub

    Public Sub GetSymbole()
        If SchCoul.Text = "" Then Exit Sub

        mS = Selrazo.Config.Symboles.MySymbole.Open(SchCoul.Text, True)
        RaiseEvent SymboleClick(SchCoul.Text)
        P.Invalidate()
    End Sub
End Class
End Namespace
