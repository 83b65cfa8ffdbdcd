' Edits a data-source binding in a dialog: a table picked in TableDrop1, an identifier variable, a
' label, a group, a dimension variable and a list of series variables. The constructor stores
' either a clone of the given data or a new empty object, and Load shows it in the fields. The
' buttons copy variables selected in TableDrop1.ListVar into the single fields or append them to
' LVar. IsValide checks every name against the chosen table and only then writes them into
' mDataSource, so OK closes the dialog only when every name exists.
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Déclarations.Couleurs
Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Parseur

Namespace Formes.Proprietes
Public Class DataSource

    ''' <summary>
    ''' The caller reads the result here after OK; IsValide clears it and refills it from the
    ''' controls.
    ''' </summary>
    Public mDataSource As MyDataSource

    Public Sub New(ByVal Data As MyDataSource)
        MyBase.New()

        'Cet appel est requis par la conception.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Data Is Nothing Then
            ' The form edits the object returned by Clone rather than the argument, and a Nothing
            ' argument gets a new MyDataSource, so mDataSource is never Nothing once the form
            ' exists.
            Me.mDataSource = Data.Clone
        Else
            Me.mDataSource = New MyDataSource
        End If
    End Sub


    Private Sub ChoixVars_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        TableDrop1.Init_Explorateur()
        LVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 250, HorizontalAlignment.Left)

        ' Fields are restored only when a table is already set; otherwise the dialog opens blank.
        If Not mDataSource.mTa Is Nothing Then
            TableDrop1.Table = mDataSource.mTa
            ID.Text = mDataSource.mX
            Lab.Text = mDataSource.mLabel
            Group.Text = mDataSource.mGroup
            Dimension.Text = mDataSource.mBounds
            ' ID.Text is filled before this call, so SetVar's filter leaves the identifier
            ' variable and any duplicates out of the series list.
            SetVar(mDataSource.mSeries)
        End If
    End Sub

#Region "Click"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' If a check fails, a message box has already been shown and the dialog stays open with
        ' the user's input.
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

#Region "Validation"

    Public Function IsValide() As Boolean

        mDataSource.Clear()
        ' With no table chosen, validation succeeds and no field is written back after the Clear.
        If TableDrop1.Table Is Nothing Then Return True

        mDataSource.mTa = TableDrop1.Table
        ' Checks stop at the first unknown name, so only one message is shown. Empty fields pass
        ' as "not set".
        If Not CheckVariable(ID.Text) Then Return False
        If Not CheckVariable(Lab.Text) Then Return False
        If Not CheckVariable(Group.Text) Then Return False
        If Not CheckVariable(Dimension.Text) Then Return False

        Dim i As Integer
        Dim Elt As ListViewItem
        For i = 0 To LVar.Items.Count - 1
            Elt = LVar.Items.Item(i)
            If Not CheckVariable(Elt.Text) Then Return False
        Next

        ' The text fields and series are copied only after every name has passed its check.
        mDataSource.mX = ID.Text
        mDataSource.mLabel = Lab.Text
        mDataSource.mGroup = Group.Text
        mDataSource.mBounds = Dimension.Text

        For i = 0 To LVar.Items.Count - 1
            mDataSource.mSeries.Add(LVar.Items.Item(i).Text)
        Next

        Return True
    End Function

    Private Function CheckVariable(ByVal V As String) As Boolean

        ' Looks names up in mDataSource.mTa, which IsValide assigns before any call.
        If V <> "" Then
            If mDataSource.mTa.mVariables.VariableExiste(V) = False Then
                MsgBox("La variable " & V & " n'appartient pas à la table " & Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(mDataSource.mTa.Fichier), MsgBoxStyle.Information, "Données")
                Return False
            End If
        End If
        Return True
    End Function

#End Region

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        GetVar()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        GetInd()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        GetLabel()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        GetGroup()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        GetDimension()
    End Sub

    Private Sub GetVar()

        Dim Elt As ListViewItem
        Dim V As System.Collections.ArrayList
        Dim nb As Short

        V = New System.Collections.ArrayList
        nb = 0

        ' Collects every selected variable in list order and hands them to SetVar in one batch.
        For Each Elt In TableDrop1.ListVar.Items
            If Elt.Selected Then
                V.Add(Elt.Text)
                nb += 1
            End If
        Next

        If Not IsNothing(V) Then
            SetVar(V)
        End If

    End Sub

    Private Sub GetInd()

        Dim Elt As ListViewItem

        ' Only the first selected variable is used; any other selections are ignored.
        For Each Elt In TableDrop1.ListVar.Items
            If Elt.Selected Then
                SetIndi(Elt.Text)
                Exit Sub
            End If
        Next

    End Sub

    Private Sub GetLabel()

        Dim Elt As ListViewItem

        For Each Elt In TableDrop1.ListVar.Items
            If Elt.Selected Then
                SetLabel(Elt.Text)
                Exit Sub
            End If
        Next

    End Sub

    Private Sub GetGroup()

        Dim Elt As ListViewItem

        For Each Elt In TableDrop1.ListVar.Items
            If Elt.Selected Then
                SetGroup(Elt.Text)
                Exit Sub
            End If
        Next

    End Sub

    Private Sub GetDimension()

        Dim Elt As ListViewItem

        For Each Elt In TableDrop1.ListVar.Items
            If Elt.Selected Then
                SetDimension(Elt.Text)
                Exit Sub
            End If
        Next

    End Sub

    Private Sub SetVar(ByVal V As System.Collections.ArrayList)

        ' Variable types are read from the table file named by the library and table boxes, not
        ' from mDataSource.mTa.
        Dim myTab As New Selrazo.Data.MyTable
        ' The variable types come from the table named in the TableDrop1 library and table boxes,
        ' with the ".selrazo" extension.
        myTab.Fichier = RenvoiFichier(TableDrop1.NomLib.Text & "." & TableDrop1.NomTab.Text, ".selrazo", False)
        Dim i As Short
        Dim elt As System.Windows.Forms.ListViewItem

        ' BeginUpdate and EndUpdate batch the additions so the list redraws once rather than once
        ' per item.
        LVar.BeginUpdate()

        For i = 0 To V.Count - 1
            ' Both tests ignore case, so "age" is skipped when "AGE" is already listed or is the
            ' identifier. Because And does not short-circuit, both tests are always evaluated.
            If IsNewVar(V.Item(i)) And V.Item(i).ToUpper <> ID.Text.ToUpper Then
                elt = New ListViewItem(CStr(V.Item(i)))
                ' Numeric variables get image 0 and all other types get image 1.
                If MyVariable.IsTypeNumeric(myTab.mVariables.Variable(V.Item(i)).mType) Then
                    LVar.Items.Add(elt).ImageIndex = 0
                Else
                    LVar.Items.Add(elt).ImageIndex = 1
                End If
            End If
        Next

        LVar.EndUpdate()

    End Sub

    Private Function IsNewVar(ByVal V As String) As Boolean

        Dim elt As System.Windows.Forms.ListViewItem
        For Each elt In LVar.Items
            If elt.Text.ToUpper = V.ToUpper Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Sub SetIndi(ByVal V As String)
        ID.Text = V
    End Sub

    Public Sub SetLabel(ByVal V As String)
        Lab.Text = V
    End Sub

    Public Sub SetGroup(ByVal V As String)
        Group.Text = V
    End Sub

    Public Sub SetDimension(ByVal V As String)
        Dimension.Text = V
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click

        Dim k As Short
        ' Walks backwards so that RemoveAt never shifts an item the loop has not yet visited. For
        ' example, with three items where index 1 is removed, index 0 is still checked next at the
        ' same position.
        For k = LVar.Items.Count - 1 To 0 Step -1
            If LVar.Items.Item(k).Selected Then
                LVar.Items.RemoveAt(k)
            End If
        Next

    End Sub

End Class
End Namespace
