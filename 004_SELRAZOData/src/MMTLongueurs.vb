' Shows the lengths of a parsed variable set in a list and lets the user override them one
' variable at a time. Setting Variables fills the list. Clicking a row copies its name and length
' into the two text boxes. AddModif then writes the new length into the set, records a copy in a
' separate collection of modifications and raises Modification. Syntaxe2 and GetNewVariables
' replay the recorded lengths, either as script text or onto another variable set.
Imports System.Windows.Forms
Partial Public Class MMTLongueurs

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Dim mVars As Parseur.MyVariables
    ''' <summary>
    ''' Holds copies of the modified variables, one per name, with their new lengths.
    ''' </summary>
    Dim mVarsModif As Parseur.MyVariables = New Parseur.MyVariables
    ''' <summary>
    ''' Holds the length each variable had before its first modification, keyed by name, so that
    ''' typing it back can withdraw the modification.
    ''' </summary>
    Dim mLongueursOrigine As New System.Collections.Generic.Dictionary(Of String, Integer)

    Friend Event Modification()
#Region " Variables "
    Friend Property Variables() As Parseur.MyVariables
        Get
            Return mVars
        End Get
        Set(ByVal Value As Parseur.MyVariables)
            mVars = Value
            ' Assigning the set rebuilds the list at once, so the set must be assigned before the
            ' list or AddModif are used.
            Me.ListeVariables()
        End Set
    End Property
    Public ReadOnly Property Syntaxe_old() As String
        Get
            Dim i As Integer
            If mVarsModif.Count > 0 Then
                Syntaxe_old = "  Label ;" & Chr(13) & Chr(10)
                For i = 0 To mVarsModif.Count - 1
                    Syntaxe_old = Syntaxe_old & mVarsModif(i).Nom & " = '" & mVarsModif(i).Label & "' ;" & Chr(13) & Chr(10)
                Next
                Syntaxe_old = Syntaxe_old & "  FinLabel ;" & Chr(13) & Chr(10)
            End If
        End Get
    End Property

    Public ReadOnly Property Syntaxe2() As String
        Get
            Dim i As Integer
            Syntaxe2 = ""
            ' Builds one line per modified variable, in the order the modifications were added,
            ' such as "  Longueur Nom = 'X' Longueur = 12 ;". The result is empty when nothing has
            ' been modified.
            If mVarsModif.Count > 0 Then
                For i = 0 To mVarsModif.Count - 1
                    Syntaxe2 = Syntaxe2 & "  Longueur Nom = '" & mVarsModif(i).Nom & "' Longueur = " & mVarsModif(i).Longueur.ToString & " ;" & Chr(13) & Chr(10)
                Next
            End If
        End Get
    End Property
    Public Function GetNewVariables(ByVal Vars As Parseur.MyVariables) As Parseur.MyVariables
        Dim i As Integer
        Dim TheLabel As String

        GetNewVariables = Vars
        ' Lengths are copied by name, so each modified name is expected to exist in Vars.
        For i = 0 To mVarsModif.Count - 1
            GetNewVariables.Variable(mVarsModif(i).Nom).Longueur = mVarsModif(i).Longueur
        Next
    End Function
    Private Function ListeVariables()
        Dim i As Integer
        Dim Item As ListViewItem
        Dim NomVariable As String

        ' Mise à jour de la ListView
        Me.ListVar.Columns.Clear()
        Me.ListVar.BeginUpdate()
        Me.ListVar.Items.Clear()

        ' The two columns share the list width less 10 pixels in the ratio 3 to 2, so a 310-pixel
        ' list gives columns of 180 and 120.
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Variables"), CInt((Me.ListVar.Width - 10) * 3 / 5), HorizontalAlignment.Left)
        Me.ListVar.Columns.Add(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.VariablesLongueurs"), CInt((Me.ListVar.Width - 10) * 2 / 5), HorizontalAlignment.Left)

        For i = 0 To mVars.Count - 1
            NomVariable = mVars.Item(i).Nom
            Item = New ListViewItem(NomVariable)

            ' Modified variables are drawn red on grey.
            If mVarsModif.VariableExiste(NomVariable) = True Then
                Item.BackColor = Color.LightGray
                Item.ForeColor = Color.Red
            End If

            Item.SubItems.Add(mVars(i).Longueur.ToString)

            ' Only variables of type C are added to the list, and all others are skipped.
            If mVars(i).mType = Parseur.MyVariable.TypeDeVariable.C Then
                Me.ListVar.Items.Add(Item).ImageIndex = 1
            End If

        Next
        Me.ListVar.EndUpdate()
    End Function
#End Region

#Region " Reformater le code "

    Private Sub ListVar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListVar.Click
        Dim Nom As String
        Dim Longueur As String

        Nom = Me.ListVar.FocusedItem.Text
        ' The second column holds the length as text.
        Longueur = Me.ListVar.FocusedItem.SubItems(1).Text

        Me.TOld.Text = Nom
        Me.TNew.Text = Longueur
    End Sub

    Private Sub AddModif_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddModif.Click
        If mVars.VariableExiste(Me.TOld.Text) Then
            ' The original is captured only on the first modification, so later edits keep the
            ' length the variable started with.
            If Not mVarsModif.VariableExiste(Me.TOld.Text) Then
                mLongueursOrigine(mVars.Variable(Me.TOld.Text).Nom) = mVars.Variable(Me.TOld.Text).Longueur
            End If
            If IsNumeric(Me.TNew.Text) Then
                mVars.Variable(Me.TOld.Text).Longueur = CInt(Me.TNew.Text)
            End If

            If Not mVarsModif.VariableExiste(Me.TOld.Text) Then
                mVarsModif.Add(CType(mVars.Variable(Me.TOld.Text).Clone, Selrazo.Parseur.MyVariable))
            Else
                ' The comparison is made on text, so only the exact original digits withdraw the
                ' modification. At that point mVars already holds the value typed above.
                If (Me.TNew.Text = mLongueursOrigine(mVars.Variable(Me.TOld.Text).Nom).ToString) Then
                    mVarsModif.Remove(Me.TOld.Text)
                ElseIf IsNumeric(Me.TNew.Text) Then
                    mVarsModif.Variable(Me.TOld.Text).Longueur = CInt(Me.TNew.Text)
                End If
            End If
            RaiseEvent Modification()
            ' The list is redrawn so that its colours reflect the change.
            Me.ListeVariables()
        End If
    End Sub

    Friend Sub ClearModif()
        ' Only the modification list is emptied. Lengths already written into the variable set and
        ' the stored originals are kept.
        mVarsModif.Clear()
    End Sub
#End Region
End Class
