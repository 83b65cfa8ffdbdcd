Namespace Formes.Controls.Stats
    ''' <summary>
    ''' Panel that collects the individuals, the explained variable, the regressors and the modal
    ''' regressors of a linear regression, and the output table. The host fills the lists through
    ''' SetIndi, SetReg, SetVar and SetModal in answer to the Get events.
    ''' </summary>
    Public Class StatREG

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            Me.BackColor = Color.Transparent
        End Sub

        Public Event GetVar()
        Public Event GetIndi()
        Public Event GetReg()
        Public Event GetModal()

        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
            RaiseEvent GetIndi()
        End Sub

        Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
            RaiseEvent GetReg()
        End Sub

        Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            RaiseEvent GetVar()
        End Sub

        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
            RaiseEvent GetModal()
        End Sub

        ''' <summary>
        ''' Button2 removes the selected regressors, Button5 the selected modal regressors; both walk
        ''' backwards so that RemoveAt does not shift the items still to be visited.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click, Button5.Click
            Dim L As System.Windows.Forms.ListView.ListViewItemCollection = If(sender Is Button2, LVar.Items, LMod.Items)
            For lIndice As Integer = L.Count - 1 To 0 Step -1
                If L(lIndice).Selected Then L.RemoveAt(lIndice)
            Next
        End Sub

        Public Sub SetVar(ByVal V() As String)
            AddVar(LVar.Items, V)
        End Sub

        Public Sub SetModal(ByVal V() As String)
            AddVar(LMod.Items, V)
        End Sub

        ''' <summary>
        ''' A name goes in only when neither list holds it yet and it is neither the individuals nor
        ''' the explained variable, comparing without regard to case.
        ''' </summary>
        Private Sub AddVar(ByVal L As System.Windows.Forms.ListView.ListViewItemCollection, ByVal V() As String)
            For lIndice As Integer = 0 To V.Length - 1
                If IsNewVar(V(lIndice)) AndAlso V(lIndice).ToUpper <> Ind.Text.ToUpper AndAlso V(lIndice).ToUpper <> VReg.Text.ToUpper Then
                    L.Add(V(lIndice))
                End If
            Next
        End Sub

        Private Function IsNewVar(ByVal V As String) As Boolean
            For Each LItem As ListViewItem In LVar.Items
                If LItem.Text.ToUpper = V.ToUpper Then Return False
            Next
            For Each LItem As ListViewItem In LMod.Items
                If LItem.Text.ToUpper = V.ToUpper Then Return False
            Next
            Return True
        End Function

        Public Sub SetIndi(ByVal V As String)
            Ind.Text = V
        End Sub

        Public Sub SetReg(ByVal V As String)
            VReg.Text = V
        End Sub

    End Class
End Namespace
