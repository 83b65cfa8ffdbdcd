' A dialog for choosing which attribute variable of a MyCoucheFactory table serves as its
' identifier. Load fills MyListe with the table's attribute variables and preselects the one at
' IDIndex. Checking a variable scans every row and accepts it only if all its values are distinct,
' then calls SetIDIndex and raises ChangeID. Lock makes CheckChanged ignore changes made while the
' list is filled or while the selection is restored in code.
Imports Selrazo.Carte.Couches
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Formes

Namespace Formes.Variables
Public Class ChangeIDIAttributable

#Region "Variables propres"
    Public mVar As MyVariable
    Private mIA As Couches.MyCoucheFactory
    ''' <summary>
    ''' Starts True so that check changes raised by Open and SetSelectedVariable during Load are
    ''' ignored, and Load sets it to False once it is done.
    ''' </summary>
    Private Lock As Boolean = True
#End Region

#Region "Evènements"
    Public Event ChangeID(ByVal NomVar As String)
#End Region

    Public Sub New(ByVal IA As Couches.MyCoucheFactory)
        MyBase.New()
        InitializeComponent()
        mIA = IA
    End Sub

    Private Sub ChangeIDIAttributable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not mIA Is Nothing AndAlso Not mIA.Variables Is Nothing Then
            MyListe.Open(mIA.TableSELRAZO.VariablesAttributs)
            Dim V = mIA.TableSELRAZO.mVariables.Item(mIA.IDIndex)
            If Not V Is Nothing Then
                mVar = V
                MyListe.SetSelectedVariable(V)
            End If
        End If
        Lock = False
    End Sub

    ''' <summary>
    ''' Makes the variable at mIA.IDIndex current again and selects it in MyListe; nothing changes
    ''' when that lookup returns Nothing.
    ''' </summary>
    Private Function SetIndexVariableSelected(ByVal Index As Integer)
        If mIA Is Nothing Then Exit Function
        Dim V = mIA.TableSELRAZO.mVariables.Item(mIA.IDIndex)
        If Not V Is Nothing Then
            mVar = V
            MyListe.SetSelectedVariable(V)
        End If
    End Function

    ''' <summary>
    ''' Returns False when the factory, table or variable is missing, or when two rows share a value
    ''' in the variable's column. For example, the values A, B, A fail at the third row because A is
    ''' already in Tampon.
    ''' </summary>
    Private Function IsIDVar(ByVal V As MyVariable) As Boolean
        If mIA Is Nothing Then Exit Function
        If mIA.TableSELRAZO Is Nothing Then Exit Function
        If mIA.Variables.VariableExiste(V.Nom) = False Then Exit Function
        Dim IndiceV As Integer = mIA.Variables.IndiceVariable(V.Nom)
        Dim Tampon As New ArrayList
        Dim L As String()
        For i As Integer = 1 To mIA.TableSELRAZO.N
            L = mIA.TableSELRAZO.RecupLigneTexte(i)
            Dim S = L(IndiceV)
            If Tampon.Contains(S) Then
                ' The table is closed on both exit paths once its rows have been read.
                mIA.TableSELRAZO.CloseTable()
                Return False
            Else
                Tampon.Add(S)
            End If
        Next i
        mIA.TableSELRAZO.CloseTable()
        Tampon.Clear()
        Return True
    End Function

    ''' <summary>
    ''' Turns the variable name into its column index, stores that index as the factory's identifier
    ''' and passes the name to ChangeID listeners.
    ''' </summary>
    Private Function SetIDVar(ByVal V As MyVariable) As Boolean
        If mIA Is Nothing Then Exit Function
        If mIA.TableSELRAZO Is Nothing Then Exit Function
        If mIA.Variables.VariableExiste(V.Nom) = False Then Exit Function
        Dim Index = mIA.Variables.IndiceVariable(V.Nom)
        mIA.SetIDIndex(Index)
        RaiseEvent ChangeID(V.Nom)
    End Function

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If Not mIA Is Nothing Then Me.DialogResult = DialogResult.Cancel
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub MyListe_Selected(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.Selected
        If mIA Is Nothing Then Exit Sub
        mVar = Sender.mVar
    End Sub

    Private Sub MyListe_CheckChanged(ByVal Sender As Parseur.Formes.MyVariableCheckCtrl) Handles MyListe.CheckChanged
        If Lock Then Exit Sub
        If mIA Is Nothing Then Exit Sub
        If Sender.Checked Then
            mVar = Sender.mVar
            If IsIDVar(Sender.mVar) Then
                SetIDVar(Sender.mVar)
            Else
                MsgBox("La variable " + Sender.mVar.Nom + " possède des doublons." + vbCrLf + "Elle ne peut pas être définie comme identifiant.", MsgBoxStyle.Information, "Identifiants")
                Sender.Checked = False
                ' Lock is held while the old identifier is reselected, so the check changes made
                ' in code do not run this handler again.
                Lock = True
                If mIA.IDIndex > -1 Then
                    SetIndexVariableSelected(mIA.IDIndex)
                End If
                Lock = False
            End If
        Else
            ' Unchecking does not clear the identifier; it only reselects the current one, when
            ' IDIndex is above -1.
            If mIA.IDIndex > -1 Then
                SetIndexVariableSelected(mIA.IDIndex)
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If mIA Is Nothing Then Exit Sub
        SetValeursDistinctes()
    End Sub

    Private Sub SetValeursDistinctes()
        If mIA Is Nothing Then Exit Sub
        If mVar Is Nothing Then Exit Sub
        If mIA.TableSELRAZO Is Nothing Then Exit Sub
        ' Counts the distinct values of mVar's column, and the dialog opens only when there is at
        ' least one value. The dialog is disposed after its modal close.
        Dim dvs As New Data.MyDistinctValues(mIA.TableSELRAZO, mIA.TableSELRAZO.VariablesAttributs().Variable(mVar.Nom))
        If dvs.NValues <= 0 Then Exit Sub
        Dim V As New Data.ValeursDistinct(mIA.TableSELRAZO.VariablesAttributs.Variable(mVar.Nom), dvs.TableauDonnees)
        V.ShowDialog()
        V.Dispose()
    End Sub

End Class
End Namespace
