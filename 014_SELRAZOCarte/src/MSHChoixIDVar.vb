' Loads a data table from a file, lists its variables, and lets the user pick one whose values are
' all distinct as the identifier. The chosen variable is shown in red, and OKForSuivant or
' NotOKForSuivant is raised so the host can enable or block its Next step. GetSyntaxe then writes
' a Proc CARTE block with a SetID statement for that variable. SetFichier must be called first,
' because Ta is created there and the click handler and GetSyntaxe both read it. GetSyntaxe also
' needs iID to be set by a successful selection.
Imports Selrazo.Parseur.MyVariable._TypeDeVariable
Imports Selrazo.Carte.Base.Variables


Public Class MSHChoixIDVar
    Dim Vars As New MyVariables

#Region "Properties"
    ''' <summary>
    ''' -1 means no identifier has been chosen yet; otherwise this is the zero-based column index,
    ''' which is the table's one-based IndiceVar minus one.
    ''' </summary>
    Public iID As Int32 = -1
#End Region

    Public Delegate Sub OKForSuivantEventHandler()
    Public Delegate Sub NotOKForSuivantEventHandler()
    Public Event OKForSuivant As OKForSuivantEventHandler
    Public Event NotOKForSuivant As NotOKForSuivantEventHandler

#Region "Init"

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Necessary to have transparent background. Do not put it InitializeComponent() because it is Designer generated and can be erased.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

#End Region

#Region "Fonctions Internes"

    Private mFic As String
    Private Ta As Selrazo.Data.MyTable


    Private Sub MSHChoixIDVar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Friend Sub SetFichier(ByVal Fic As String)
        mFic = Fic
        Ta = New Selrazo.Data.MyTable
        Ta.Fichier = mFic

        If Ta IsNot Nothing Then
            Me.Vars.AddImport(Ta.VariablesAttributs())
            ListeVariables()
        End If
    End Sub

    ''' <summary>
    ''' k is the variable's position in Vars, and it is also passed to SetValeurTest as a ListVar
    ''' row index. That works because ListeVariables adds rows in the same order as Vars.
    ''' </summary>
    Private Sub ListVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListVar.Click
        For j = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(j).Selected Then
                Dim k As Int32
                k = Me.Vars.IndiceVariable(Me.ListVar.Items(j).Text)
                SetValeurTest(k)

                Dim V = Me.Vars.Item(k)
                If V IsNot Nothing Then
                    If IsIDVar(V) Then
                        SetIDVar(V)
                        ' Rebuilding the list repaints the newly chosen identifier in red and
                        ' returns the previous one to the default colour.
                        ListeVariables()

                        Me.IsOK.Text = "Cette variable peut être définie comme identifiant"
                        RaiseEvent OKForSuivant()
                    Else
                        RaiseEvent NotOKForSuivant()
                        Me.IsOK.Text = "Cette variable possède des doublons"
                    End If
                End If
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For j = 0 To Me.ListVar.Items.Count - 1
            If Me.ListVar.Items(j).Selected Then
                Dim k As Int32
                k = Me.Vars.IndiceVariable(Me.ListVar.Items(j).Text)

                Dim V = Me.Vars.Item(k)
                If V IsNot Nothing Then
                    If IsIDVar(V) Then
                        SetIDVar(V)
                        ListeVariables()

                        RaiseEvent OKForSuivant()
                        Exit Sub
                    End If
                End If
            End If
        Next

        RaiseEvent NotOKForSuivant()
    End Sub

    Private Sub ListeVariables()
        Me.ListVar.Columns.Clear()
        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()

        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        Dim e As String = ""
        ' Ta's variable numbering is one-based, so for example iID = 2 reads NomVar(3). The row
        ' whose name matches is drawn in red.
        If iID > -1 Then e = Ta.NomVar(iID + 1)

        For j = 0 To Me.Vars.Count - 1
            Dim u = Me.Vars.Item(j).Nom
            Dim i As New ListViewItem(u)
            If u = e Then i.ForeColor = Color.Red

            Dim t As String = Me.Vars.Item(j).mType.ToString()
            i.SubItems.Add(t)
            i.SubItems.Add(Me.Vars.Item(j).mFormat)
            i.SubItems.Add(Me.Vars.Item(j).Label)

            ' Image 0 marks numeric variables, and image 1 marks all other types.
            If Selrazo.Parseur.MyVariable.IsTypeNumeric(Me.Vars.Item(j).mType) Then
                Me.ListVar.Items.Add(i).ImageIndex = 0
            Else
                Me.ListVar.Items.Add(i).ImageIndex = 1
            End If
        Next

        Me.ListVar.EndUpdate()
    End Sub

    ''' <summary>
    ''' The function scans rows 1 to Ta.N of the variable's column and returns False at the first
    ''' repeated cell value. For example, the values A, B, A fail at row 3. A table with no rows
    ''' returns True. ArrayList.Contains compares strings with Equals, so the check is
    ''' case-sensitive, and each lookup is linear.
    ''' </summary>
    Private Function IsIDVar(ByVal V As Selrazo.Carte.Base.Variables.MyVariable) As Boolean
        Dim j = Ta.IndiceVar(V.Nom) - 1
        Dim n As Int32
        Dim Liste As New ArrayList

        For n = 1 To Ta.N
            Dim Cel As String
            Cel = Ta.Cell(n, j + 1)

            If Liste.Contains(Cel) Then
                Return False
            Else
                Liste.Add(Cel)
            End If
        Next

        Liste.Clear()
        Return True
    End Function

    Private Function SetIDVar(ByVal V As Selrazo.Carte.Base.Variables.MyVariable) As Boolean
        Dim j = Ta.IndiceVar(V.Nom) - 1
        Me.iID = j
    End Function

#End Region

#Region "Accessible de l'extérieur"

    ''' <summary>
    ''' The function shows the variable's value in ValTest. Any exception, such as an index out of
    ''' range, is ignored, and the previous text stays.
    ''' </summary>
    Private Sub SetValeurTest(ByVal Index As Int32)
        Try
            Dim u = Me.Vars.Variable(Me.ListVar.Items(Index).Text)
            Me.ValTest.Text = u.Valeur
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Ta.mVariables is indexed with the zero-based iID. For a chosen variable X, the middle line
    ''' reads "  SetID Carte Var = X ;". Each line ends with CRLF, and Finproc is followed by a
    ''' blank line.
    ''' </summary>
    Friend Function GetSyntaxe() As String
        Dim s As String = ""

        s &= "Proc CARTE ;" & vbCrLf
        s &= "  SetID Carte Var = " & Ta.mVariables.Item(Me.iID).Nom & " ;" & vbCrLf
        s &= "Finproc ;" & vbCrLf & vbCrLf

        Return s
    End Function

#End Region

End Class
