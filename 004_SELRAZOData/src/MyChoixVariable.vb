' Lets the user pick variables from a list and keeps the chosen names in mSuppr for removal.
' Setting Variables fills ListVar, and Listes mirrors mSuppr into LSuppr in the same order. The
' add and remove buttons edit mSuppr and then rebuild LSuppr. The selection can be read back as a
' removal statement (Syntaxe2), as a trimmed clone of a variable set (GetNewVariables), or as the
' names still present (GetListeVSSelectionnees).
Imports System.Math
Imports System.io
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Partial Public Class MyChoixVariable

    Private Vs As MyVariables
    Friend mSuppr As New ArrayList
    Private mIsNumericOnly As Boolean = False

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The transparent back colour is only accepted once this style is enabled.
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent

        'Add any initialization after the InitializeComponent() call
        IL1.Images.Clear()
        ' The order of these images sets the indexes used in ListeVariables: 0 for numeric, 1 for
        ' character.
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New RectangleF(0, 0, 16, 16)))
    End Sub

    ''' <summary>
    ''' The filter is read only while ListeVariables runs, so changing it takes effect the next time
    ''' Variables is set.
    ''' </summary>
    Public Property IsNumericOnly() As Boolean
        Get
            Return mIsNumericOnly
        End Get
        Set(ByVal valeur As Boolean)
            mIsNumericOnly = valeur
        End Set
    End Property

    ''' <summary>
    ''' Setting Nothing stores it without rebuilding the list.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property Variables() As MyVariables
        Get
            Return Vs
        End Get
        Set(ByVal Valeur As MyVariables)
            Vs = Valeur
            If Vs Is Nothing Then Exit Property

            ListeVariables()
        End Set
    End Property

    ''' <summary>
    ''' Nothing is ignored; otherwise the caller's ArrayList itself is kept, so later add and remove
    ''' clicks change that same list.
    ''' </summary>
    <ComponentModel.Browsable(False), ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
    Public Property VariablesSelectionnees() As ArrayList
        Get
            Return mSuppr
        End Get
        Set(ByVal Valeur As ArrayList)
            If Valeur Is Nothing Then Exit Property
            mSuppr = Valeur
            Listes()
        End Set
    End Property

    ''' <summary>
    ''' With names AGE and SEXE this gives "  Supprimer Vars = 'AGE,SEXE' ;" followed by CRLF; with
    ''' no names it gives an empty string.
    ''' </summary>
    Public ReadOnly Property Syntaxe2() As String
        Get
            Dim tmp As String = ""
            If mSuppr.Count > 0 Then
                Dim j As String = ""
                Dim k As Integer
                For k = 0 To mSuppr.Count - 1
                    j += mSuppr(k) + ","
                Next
                ' Drops the trailing comma left by the loop.
                j = j.Remove(j.Length - 1, 1)
                tmp = tmp + "  Supprimer Vars = '" + j + "' ;" + vbCrLf
            End If
            Return tmp
        End Get
    End Property

    ''' <summary>
    ''' Works on a clone so the passed set is left unchanged; names that are not present are
    ''' skipped.
    ''' </summary>
    Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
        Dim tmpVars As MyVariables
        tmpVars = CType(Vars.Clone, MyVariables)
        Dim i As Integer
        For i = 0 To mSuppr.Count - 1
            If tmpVars.VariableExiste(CStr(mSuppr(i))) Then
                tmpVars.Remove(CStr(mSuppr(i)))
            End If
        Next
        Return tmpVars
    End Function
    ''' <summary>
    ''' Requires Variables to be set, since each name is checked against Vs.
    ''' </summary>
    Public Function GetListeVSSelectionnees() As List(Of String)
        Dim list As New List(Of String)
        Dim i As Integer
        For i = 0 To mSuppr.Count - 1
            If Vs.VariableExiste(CStr(mSuppr(i))) Then
                list.Add(CStr(mSuppr(i)))
            End If
        Next
        Return list
    End Function
    Private Sub ListeVariables()
        Me.ListVar.Columns.Clear()

        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()

        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Dim i As Integer
        For i = 0 To Vs.Count - 1
            Dim j As String = Vs(i).Nom
            ' With the filter off every variable passes the test, but only numeric ones and those
            ' of type "C" are added below; other types never appear in the list.
            If Not mIsNumericOnly Or MyVariable.IsTypeNumeric(Vs(i).mType) Then
                Dim item2 As ListViewItem
                item2 = New ListViewItem(j)
                Dim tmp As String = Vs(i).mType.ToString
                item2.SubItems.Add(tmp)
                item2.SubItems.Add(Vs(i).mFormat)
                item2.SubItems.Add(Vs(i).Label)
                If MyVariable.IsTypeNumeric(Vs(i).mType) Then
                    Me.ListVar.Items.Add(item2).ImageIndex = 0
                ElseIf tmp = "C" Then
                    Me.ListVar.Items.Add(item2).ImageIndex = 1
                End If
            End If
        Next
        Listes()

        Me.ListVar.EndUpdate()
    End Sub

    Private Sub Listes()
        LSuppr.Columns.Clear()

        LSuppr.BeginUpdate()
        LSuppr.Items.Clear()

        ' The single column is sized to the list width minus a margin.
        LSuppr.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), LSuppr.Width - 10, HorizontalAlignment.Left)

        Dim i As Integer
        For i = 0 To mSuppr.Count - 1
            Dim item2 As ListViewItem
            item2 = New ListViewItem(CStr(mSuppr(i)))
            LSuppr.Items.Add(item2)
        Next

        LSuppr.EndUpdate()
    End Sub

    Private Sub AddSuppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSuppr.Click
        Dim r As Integer
        For r = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(r).Selected Then
                ' The Contains test keeps mSuppr free of duplicate names.
                If Not mSuppr.Contains(Me.ListVar.Items(r).Text) Then mSuppr.Add(Me.ListVar.Items(r).Text)
            End If
        Next
        Listes()
    End Sub

    Private Sub DelSuppr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelSuppr.Click
        Dim r As Integer
        ' Walked backwards so each RemoveAt leaves the indexes still to be visited unchanged;
        ' index r in LSuppr matches index r in mSuppr only because Listes builds LSuppr in
        ' mSuppr's order.
        For r = LSuppr.Items.Count - 1 To 0 Step -1
            If LSuppr.Items(r).Selected Then
                If mSuppr.Contains(LSuppr.Items(r).Text) Then
                    mSuppr.RemoveAt(r)
                End If
            End If
        Next

        Listes()
    End Sub

    ''' <summary>
    ''' Only the list is emptied; LSuppr keeps showing the old names until Listes runs again.
    ''' </summary>
    Friend Sub ClearModif()
        mSuppr.Clear()
    End Sub
End Class
