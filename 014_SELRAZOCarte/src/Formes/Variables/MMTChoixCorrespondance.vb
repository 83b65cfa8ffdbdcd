' Lets the user pick two variables of a table and shows, for each distinct value of the first, the
' value of the second paired with it. Both constructors fill the two check lists from the table's
' variables. Checking a variable in either list stores its index, and once both indexes are set
' the pairing is rebuilt into Hash and the two list boxes. Unchecking either variable clears Hash
' and hides the confirm button, which is the only way to close with OK.
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur

Namespace Formes.Variables
Public Class MMTChoixCorrespondance
    Public mTa As MyTable
    Public mVars As Selrazo.Parseur.MyVariables
    ''' <summary>
    ''' -1 means no variable is chosen in that list; both indexes must be at least 0 before
    ''' SetCorrespondance runs.
    ''' </summary>
    Public mVarIndex1 As Integer = -1
    Public mVarIndex2 As Integer = -1
    Public Var1Locked As Boolean = False
    ''' <summary>
    ''' Maps each value of the first variable to one value of the second; keys are unique and it is
    ''' left readable by the caller.
    ''' </summary>
    Public Hash As New Hashtable

    Public Sub New(ByVal Ta As MyTable)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        If Not Ta Is Nothing Then
            mTa = Ta
            mVars = mTa.mVariables
            Me.MyListe1.Open(mVars)
            Me.MyListe2.Open(mVars)
        End If
    End Sub
    Public Sub New(ByVal Ta As MyTable, ByVal V As MyVariable)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mTa = Ta
        mVars = mTa.mVariables

        Me.MyListe1.Open(mVars)
        Me.MyListe1.SetSelectedVariable(V)
        ' Pre-selecting V sets only the first index, so the pairing waits until a second variable
        ' is checked.
        mVarIndex1 = mVars.IndiceVariable(V.Nom)

        Me.MyListe2.Open(mVars)

    End Sub

    Private Sub MMTChangeValeur_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Button1.Visible = False
    End Sub

    Private Sub MyListe1_CheckChanged(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe1.CheckChanged
        If Sender.Checked Then
            mVarIndex1 = mVars.IndiceVariable(Sender.mVar.Nom)
            If mVarIndex2 > -1 Then
                SetCorrespondance()
            End If
        Else
            Hash.Clear()
            mVarIndex1 = -1
            Button1.Visible = False
        End If
    End Sub
    Private Sub MyListe2_CheckChanged(ByVal Sender As Selrazo.Parseur.Formes.MyVariableCheckCtrl) Handles MyListe2.CheckChanged
        If Sender.Checked Then
            mVarIndex2 = mVars.IndiceVariable(Sender.mVar.Nom)
            If mVarIndex1 > -1 Then
                SetCorrespondance()
            End If
        Else
            Hash.Clear()
            mVarIndex2 = -1
            Button1.Visible = False
        End If
    End Sub
    Private Sub SetCorrespondance()
        Hash.Clear()
        ' Rows run from 1 to N and the first row seen for a key wins, so rows (A,1), (A,2), (B,3)
        ' give A→1 and B→3.
        For i As Integer = 1 To mTa.N
            Dim values() As String = mTa.RecupLigneTexte(i)
            Dim Val1 As String = values(mVarIndex1)
            Dim Val2 As String = values(mVarIndex2)
            If Not Hash.Contains(Val1) Then
                Hash.Add(Val1, Val2)
            End If
        Next
        mTa.CloseTable()

        Dim TDistinct As New MyDistinctValues(mTa, mTa.VariablesAttributs()(mVarIndex1))
        ListBox1.Items.Clear()
        ListBox2.Items.Clear()
        ' The distinct values give the display order; values absent from Hash are skipped, which
        ' keeps both list boxes aligned row for row.
        For i As Integer = 0 To TDistinct.TableauDonnees.Count - 1
            If Hash.Contains(TDistinct.TableauDonnees(i)) Then
                ListBox1.Items.Add(TDistinct.TableauDonnees(i))
                ListBox2.Items.Add(Hash(TDistinct.TableauDonnees(i)))
            End If
        Next
        Button1.Visible = True
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub
End Class
End Namespace
