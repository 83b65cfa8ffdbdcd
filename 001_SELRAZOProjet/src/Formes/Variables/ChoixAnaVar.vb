' A dialog for choosing one variable by name. Assigning the Variables property fills the list view
' with each variable's name, type, format and label. The user copies a selected row's name into
' TID, and Button1 closes the dialog with OK only when that name exists in the collection. Both
' Button1 and Button3 reset the collection to Nothing before setting the dialog result.
Option Explicit On

Imports Selrazo.Windows.Forms

Namespace Formes.Variables
Public Class ChoixAnaVar
    Inherits MyToolBoxStyle
    Public ID As String


    ''' <summary>
    ''' This backing field is set through Variables, so assigning a non-null collection also
    ''' rebuilds the list.
    ''' </summary>
    Private Vars As Selrazo.Parseur.MyVariables

    Friend Property Variables() As Selrazo.Parseur.MyVariables
        Get
            Return Vars
        End Get
        Set(ByVal Value As Selrazo.Parseur.MyVariables)
            Vars = Value
            ' Assigning Nothing leaves the list view showing whatever it last displayed.
            If Not Value Is Nothing Then ListeVariables()
        End Set
    End Property

    Private Sub ListeVariables()
        If Vars Is Nothing Then Exit Sub
        Dim I As Integer
        Dim NomVar As String
        Dim LI As ListViewItem
        Dim STRTYPE As String
        ' The columns are cleared as well as the items, so refilling the list does not duplicate
        ' the headers.
        ListVar.Columns.Clear()
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        For I = 0 To Vars.Count - 1
            NomVar = Vars(I).Nom
            LI = New ListViewItem(NomVar)
            STRTYPE = Vars(I).mType.ToString()
            LI.SubItems.Add(STRTYPE)
            LI.SubItems.Add(Vars(I).mFormat)
            LI.SubItems.Add(Vars(I).Label)
            ' Numeric types get image 0 and type C gets image 1. A variable of any other type is
            ' built here but never added, so it does not appear in the list.
            If Parseur.MyVariable.IsTypeNumeric(Vars(I).mType) Then
                ListVar.Items.Add(LI).ImageIndex = 0
            ElseIf Vars(I).mType = Parseur.MyVariable.TypeDeVariable.C Then
                ListVar.Items.Add(LI).ImageIndex = 1
            End If
        Next
        ListVar.EndUpdate()
    End Sub
#Region "Form"
    
    Private Sub AddID_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddID.Click
        Dim I As Integer
        Dim LI As ListViewItem
        ' If several rows are selected, the last one wins. If none is selected, TID keeps its
        ' current text.
        For I = 0 To ListVar.Items.Count - 1
            LI = ListVar.Items.Item(I)
            If LI.Selected Then
                TID.Text = LI.Text
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not Me.Variables Is Nothing Then
            ' An unknown name does nothing, so the dialog stays open.
            If Variables.VariableExiste(TID.Text) Then
                ' After the dialog closes, Variables returns Nothing to the caller.
                Me.Variables = Nothing
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not Me.Variables Is Nothing Then
            Me.Variables = Nothing
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region
End Class
End Namespace
