' Shows a clone of a legend collection as one MyLegendePersoCtrl per legend, in draw order. It
' lets the user pick a variable to sort them by. The constructor finds the attribute table through
' the collection's layer factory and loads its variables into MyListe2. It also notes the indices
' of the legend variable and of the current sort variable. Checking a variable re-sorts mLs and
' rebuilds the panel.
Imports System.Windows.Forms
Imports Selrazo.Carte.Legendes
Namespace Formes.Proprietes
Public Class SetOrderLegendeVariable : Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region " Windows Form Designer generated code "

    Public mLs As Legendes.MyLegends
    Public mTa As Data.MyTable
    Public mVars As Parseur.MyVariables
    ''' <summary>
    ''' Both indices are -1 until a matching variable is found. Index 1 is the legend variable and
    ''' index 2 is the sort variable.
    ''' </summary>
    Public mVarIndex1 As Integer = -1
    Public mVarIndex2 As Integer = -1

    Public Sub New(ByVal Ls As Legendes.MyLegends)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Not Ls Is Nothing Then
            mLs = Ls.Clone
            If Not mLs.oIL Is Nothing Then
                ' oIL is cast to MyCoucheFactory. If there is no table, mVars stays Nothing and no
                ' indices are set.
                mTa = CType(mLs.oIL, Couches.MyCoucheFactory).TableSELRAZO
                If Not mTa Is Nothing Then
                    mVars = mTa.VariablesAttributs
                    MyListe2.Open(mVars)
                    If Not mLs.Var Is Nothing Then
                        mVarIndex1 = mVars.IndiceVariable(mLs.Var.Nom)
                    End If
                    If Not mLs.VarTri Is Nothing Then
                        mVarIndex2 = mVars.IndiceVariable(mLs.VarTri.Nom)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

    Private Sub SetOrderLegendeVariable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChargeControls()
    End Sub
    Private Sub ChargeControls()
        ' Old legend controls are disposed from the end, so removing them does not shift the
        ' indices still to visit.
        For i As Integer = Me.Panel4.Controls.Count - 1 To 0 Step -1
            Me.Panel4.Controls(i).Dispose()
        Next
        Me.Panel4.Controls.Clear()
        If mLs Is Nothing Then Exit Sub
        Me.SuspendLayout()
        Me.Panel4.AutoScroll = False
        mLs.TriDessin()
        ' The loop walks OrderDraw backwards because each Dock Top control added is laid out above
        ' the earlier ones. This leaves OrderDraw(0) at the top.
        For i As Integer = mLs.Count - 1 To 0 Step -1
            Dim Leg As Legendes.MyLegend = mLs(mLs.OrderDraw(i))
            Dim Ctrl As New MyLegendePersoCtrl(Leg)
            Ctrl.Dock = DockStyle.Top
            Me.Panel4.Controls.Add(Ctrl)
        Next
        Me.Panel4.AutoScroll = True
        Me.ResumeLayout()
    End Sub

    ''' <summary>
    ''' A sort only happens when the legend variable is known (mVarIndex1 &gt; -1). Otherwise the
    ''' checked variable is only remembered.
    ''' </summary>
    Private Sub MyListe2_CheckChanged(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe2.CheckChanged
        If Sender.Checked Then
            Me.mVarIndex2 = mVars.IndiceVariable(Sender.mVar.Nom)
            If mVarIndex1 > -1 Then
                mLs.SetTriVariable(mTa, mVarIndex1, mVarIndex2)
                ChargeControls()
            End If
        Else
            ' Unchecking only clears the sort index. It leaves the current order and the panel as
            ' they are.
            Me.mVarIndex2 = -1
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
