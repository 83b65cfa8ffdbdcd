' Lets the user choose variables to drop from a variable set and turns that choice into output.
' Assigning Variables fills ListVar with every numeric or "C" variable and redraws LSuppr, so it
' should be set before the buttons are used. The add and remove buttons edit mSuppr, the shared
' list of chosen names in insertion order, and then redraw LSuppr from it. Syntaxe2 writes those
' names as a single "Supprimer Vars" statement, and GetNewVariables removes them from a cloned
' set.
Imports Selrazo.Parseur
Imports Selrazo.Config

Public Class MMTSupprime
    Inherits System.Windows.Forms.UserControl

    Dim Vs As MyVariables
    Friend mSuppr As New ArrayList

#Region "Constructeur"
    Public Sub New()
        MyBase.New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' The style must allow transparency before BackColor is set to Transparent.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
    End Sub

#End Region

#Region "proprietés"

    '----------------------------------------------------
    Friend Property Variables() As MyVariables
        Get
            Return Vs
        End Get
        Set(ByVal Value As MyVariables)
            Vs = Value
            ' Each new set rebuilds both list views, including the current choices.
            ListeVariables()
        End Set
    End Property

    Public ReadOnly Property Syntaxe2() As String
        Get
            Dim retour As String = ""

            If mSuppr.Count > 0 Then
                Dim ListeVariables As String = ""
                For i As Integer = 0 To mSuppr.Count - 1
                    ListeVariables += mSuppr(i) + ","
                Next
                ' Drops the trailing comma, so names A and B give "A,B".
                ListeVariables = ListeVariables.Remove(ListeVariables.Length - 1, 1)
                retour += "  Supprimer Vars = '" & ListeVariables & "' ;" & ControlChars.CrLf
            End If
            Return retour
        End Get
    End Property
    Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
        ' Works on the result of Clone rather than on Vars itself, and skips names the set does
        ' not contain.
        Dim VarTemp As MyVariables = CType(Vars.Clone, MyVariables)
        For i As Integer = 0 To mSuppr.Count - 1
            If VarTemp.VariableExiste(CStr(mSuppr(i))) Then
                VarTemp.Remove(CStr(mSuppr(i)))
            End If
        Next
        Return VarTemp
    End Function

#End Region

    Private Function ListeVariables()
        With ListVar
            .Columns.Clear()
            .BeginUpdate()
            .Items.Clear()
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

            For i As Integer = 0 To Vs.Count - 1
                Dim txt As String = Vs(i).Nom
                Dim item As ListViewItem = New ListViewItem(txt)
                Dim Typs As String = Vs(i).mType.ToString()
                item.SubItems.Add(Typs)
                item.SubItems.Add(Vs(i).mFormat)
                item.SubItems.Add(Vs(i).Label)
                ' Numeric variables get icon 0 and type "C" gets icon 1. Other types are never
                ' added to the list.
                If MyVariable.IsTypeNumeric(Vs(i).mType) Then
                    .Items.Add(item).ImageIndex = 0
                ElseIf Typs = "C" Then
                    .Items.Add(item).ImageIndex = 1
                End If
            Next
            Listes()
            .EndUpdate()
        End With
    End Function

    Private Function Listes()
        With LSuppr
            .Columns.Clear()
            .BeginUpdate()
            .Items.Clear()
            ' The column is 10 pixels narrower than the control.
            .Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.VariablesSupprimées"), .Width - 10, HorizontalAlignment.Left)
            For i As Integer = 0 To mSuppr.Count - 1
                Dim item As ListViewItem = New ListViewItem(CStr(mSuppr(i)))
                .Items.Add(item)
            Next
            .EndUpdate()
        End With
    End Function

    Private Sub AddSuppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSuppr.Click
        Dim i As Integer
        For i = 0 To ListVar.Items.Count - 1
            If ListVar.Items.Item(i).Selected Then
                ' A name already chosen is not added a second time.
                If Not mSuppr.Contains(ListVar.Items.Item(i).Text) Then
                    mSuppr.Add(ListVar.Items.Item(i).Text)
                End If
            End If
        Next
        Listes()
    End Sub

    Private Sub DelSuppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelSuppr.Click
        Dim i As Integer
        ' Runs backward so RemoveAt leaves lower indexes valid. A row index equals its mSuppr
        ' index because Listes builds LSuppr in mSuppr order.
        For i = LSuppr.Items.Count - 1 To 0 Step -1
            If LSuppr.Items.Item(i).Selected Then
                If mSuppr.Contains(LSuppr.Items.Item(i).Text) Then
                    mSuppr.RemoveAt(i)
                End If
            End If
        Next
        Listes()
    End Sub

    ''' <summary>
    ''' Empties the choices without redrawing LSuppr.
    ''' </summary>
    Friend Sub ClearModif()
        mSuppr.Clear()
    End Sub
End Class
