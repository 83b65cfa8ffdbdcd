' Lists the variables of a cloned collection by name and lets the user either pick one of them or
' create a new one through the add-variable dialog. A created variable is held in mV until the
' list selection changes. OK closes the form only when one of these two choices holds.
Imports SELRAZO.Parseur

Namespace Formes.Variables
Public Class MMTEnregistrerValeursCategorielles
    Inherits SELRAZO.Windows.Forms.MyToolBoxstyle

    Public mVs As MyVariables
    Public mV As MyVariable


    Sub New(ByVal Vars As MyVariables)
        MyBase.New()

        InitializeComponent()
        mVs = Vars.Clone
    End Sub

    Private Sub MMTEnregistrerValeursCategorielles_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListVar.Items.Clear()
        If Not mVs Is Nothing Then
            Dim i As Integer
            For i = 0 To mVs.Count - 1
                ListVar.Items.Add(mVs.Item(i).Nom)
            Next
        End If
    End Sub

    Private Sub ListVar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        ' Picking a list entry drops any variable made through Button3, so the OK check then
        ' depends only on the selected name.
        mV = Nothing
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Fm As New SELRAZO.Data.AjouterVariable(mVs, False)
        If Fm.ShowDialog = DialogResult.OK Then
            mV = Fm.GetVariable()
        End If
        ' The add dialog is disposed only after GetVariable has been read from it.
        Fm.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' With Or, both sides are evaluated, so VariableExiste runs even when mV is set. The
        ' dialog stays open until either a new variable exists or the list text names one in mVs.
        If Not mV Is Nothing Or mVs.VariableExiste(ListVar.Text) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Vous devez sélectionner une variable ou en créer une nouvelle.", MsgBoxStyle.Information, "Enregistrement de valeurs")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
