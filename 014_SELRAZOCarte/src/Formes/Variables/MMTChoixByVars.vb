' Lets the user build an ordered list of variables from a MyVariables set: ListVar shows every
' variable, Button2 copies the selected ones into ListeTri without duplicates, and Button3 removes
' the selected entries from ListeTri. ByVars then reads ListeTri back as one string of upper-cased
' names separated by spaces. Button1 closes the dialog with OK and Fermer with Cancel, so the
' caller reads ByVars after an OK result.
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace Formes.Variables
Public Class MMTChoixByVars
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The instance created here is replaced by the constructor's argument, which may be Nothing;
    ''' Load checks for that before filling the list.
    ''' </summary>
    Dim Vars As New Selrazo.Parseur.MyVariables

    Public Sub New(ByVal Vars As Selrazo.Parseur.MyVariables)
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.Vars = Vars
    End Sub

    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not Vars Is Nothing Then
            ListeVariables()
        End If
    End Sub

    ''' <summary>
    ''' Names are joined in ListeTri order and upper-cased, e.g. items pop and Age give "POP AGE";
    ''' an empty ListeTri gives an empty string.
    ''' </summary>
    Public ReadOnly Property ByVars() As String
        Get
            Dim s As String
            s = ""
            Dim i As Integer
            For i = 0 To Me.ListeTri.Items.Count - 1
                Dim l As ListViewItem
                l = Me.ListeTri.Items(i)
                s &= l.Text.ToUpper & " "
            Next
            Return s.Trim
        End Get
    End Property


    Private Function ListeVariables()
        Dim index As Integer
        Dim s, ty As String
        Dim ltem As ListViewItem

        Me.ListVar.Columns.Clear()
        Me.ListeTri.Columns.Clear()

        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()
        Me.ListeTri.Items.Clear()

        ' Both lists get the same four localized columns, name, type, format and label, so items
        ' copied by TryAdd line up with their headers.
        Me.ListVar.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Me.ListeTri.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListeTri.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListeTri.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListeTri.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        For index = 0 To Vars.Count - 1
            s = Vars(index).Nom
            ltem = New ListViewItem(s)
            ty = Vars(index).mType.ToString
            ltem.SubItems.Add(ty)
            ltem.SubItems.Add(Vars(index).mFormat)
            ltem.SubItems.Add(Vars(index).Label)
            ' Image 0 marks numeric variables and image 1 every other type.
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(Vars(index).mType) Then
                Me.ListVar.Items.Add(ltem).ImageIndex = 0
            Else
                Me.ListVar.Items.Add(ltem).ImageIndex = 1
            End If
        Next

        Me.ListVar.EndUpdate()
    End Function

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' Setting DialogResult on a form shown modally closes it with that result.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.ListeTri.BeginUpdate()
        ' Only the selected rows are copied, in ListVar order; TryAdd skips names already present.
        For i As Integer = 0 To Me.ListVar.Items.Count - 1
            Dim l As ListViewItem
            l = Me.ListVar.Items(i)
            If l.Selected Then
                TryAdd(l.Text)
            End If
        Next
        Me.ListeTri.EndUpdate()
        Me.ListeTri.Refresh()
    End Sub

    ''' <summary>
    ''' A name already in ListeTri is skipped. Numeric and string variables are added; any other
    ''' type adds nothing.
    ''' </summary>
    Private Sub TryAdd(ByVal NomVar As String)
        If VarExiste(NomVar) = False Then
            Dim v As Selrazo.Parseur.MyVariable
            Dim SousItem As String
            Dim ltem As ListViewItem
            ' The variable is looked up again by name so its type, format and label come from the
            ' set itself, not from the row's text.
            v = Vars.Variable(NomVar)
            ltem = New ListViewItem(NomVar)
            SousItem = v.mType.ToString
            ltem.SubItems.Add(SousItem)
            ltem.SubItems.Add(v.mFormat)
            ltem.SubItems.Add(v.Label)
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(v.mType) Then
                Me.ListeTri.Items.Add(ltem).ImageIndex = 0
            ElseIf SousItem = "C" Then
                Me.ListeTri.Items.Add(ltem).ImageIndex = 1
            End If
        End If
    End Sub

    Private Function VarExiste(ByVal NomVar As String) As Boolean
        For i As Integer = 0 To Me.ListeTri.Items.Count - 1
            Dim e As ListViewItem
            e = Me.ListeTri.Items(i)
            ' The comparison is exact and case-sensitive, so "Age" and "AGE" count as different
            ' names.
            If e.Text = NomVar Then Return True
        Next
        Return False
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.ListeTri.BeginUpdate()
        Dim i As Integer
        ' Walking from the last index down keeps RemoveAt from shifting items that have not been
        ' checked yet.
        For i = Me.ListeTri.Items.Count - 1 To 0 Step -1
            Dim l As ListViewItem
            l = Me.ListeTri.Items(i)
            If l.Selected Then
                Me.ListeTri.Items.RemoveAt(i)
            End If
        Next
        Me.ListeTri.EndUpdate()
        Me.ListeTri.Refresh()
    End Sub
End Class
End Namespace
