' Shows one MyVariableFormatCtrl row for each numeric variable in an assigned MyVariables list. It
' keeps every row's name column at one shared width and reports which formats the user changed.
' Assigning Variables rebuilds the rows through ChargeVariables. WidthNomChange is the single path
' that realigns widths; it is reached from row events, from the initial text measurement and from
' dragging the Splitter. GetVariablesModifs gathers the changed rows as clones carrying the edited
' format, which Syntaxe2 turns into text and GetNewVariables writes back into a caller's list.
#Region "IMPORTS"
Imports Selrazo.Parseur
Imports Selrazo.Editeur.Formes
Imports Selrazo.Config
#End Region

Namespace Formes
Public Class MyVariablesFormatCtrl

#Region "Champs"
    ''' Liste des variables
    Friend mVars As MyVariables
    ''' Indique si les données ont été sauvegardées
    Dim HasBeenSave As Boolean = False
    ''' Indique que le controle est lock lors des chargement pour empecher la gestion des validation
    Dim IsLock As Boolean = True
    ''' Indique que l'on est en cours dans un traitement de chargement et donc que l'on ne gere pas les evenements
    Public LockEventChargement As Boolean = False

#End Region

    ''' <summary>
    ''' Variables may already have been assigned before Load fires, so the panels are hidden only if
    ''' no list exists yet.
    ''' </summary>
    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mVars Is Nothing Then
            Panel1.Visible = False
            Panel2.Visible = False
        End If
        IsLock = False
    End Sub

    Private Sub ChargeVariables()
        ' The controls are copied into an array before Clear, so that disposing them does not walk
        ' a collection that is being emptied.
        Dim oldCtrls(Panel1.Controls.Count - 1) As Control
        Panel1.Controls.CopyTo(oldCtrls, 0)
        Panel1.Controls.Clear()
        For Each oldCtrl As Control In oldCtrls
            oldCtrl.Dispose()
        Next
        If mVars IsNot Nothing Then
            ''' Retire l'ascenseur pendant le chargement
            Panel1.AutoScroll = False
            Dim y As Integer = 0

            ' Rows docked Top that are added later stack above earlier ones, so walking the list
            ' backwards puts the first variable at the top.
            For i As Integer = mVars.Count - 1 To 0 Step -1
                Dim var As MyVariable = mVars(i)
                ' Only numeric variables get a row; other variables are left out of every later
                ' lookup and measurement.
                If MyVariable.IsTypeNumeric(var.mType) Then
                    Dim varCtrl As New MyVariableFormatCtrl(var)
                    AddHandler varCtrl.WidthNomChange, AddressOf WidthNomChange
                    ''' Ajoute un controle de formatage à la liste
                    varCtrl.Dock = DockStyle.Top
                    Panel1.Controls.Add(varCtrl)
                End If
            Next
            ' Passing Nothing as the sender means neither Label1 nor any row is skipped, so the
            ' header and all rows take the measured width.
            Dim newWidth As Integer = GetLargeurVars()
            WidthNomChange(Nothing, newWidth)
            ''' Défini les ascenseurs
            Panel1.AutoScroll = True
        End If
    End Sub

    ''' <summary>
    ''' Met à jour la largeur du nom de toutes les variables numériques
    ''' </summary>
    Private Sub WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)
        ' Layout and scrolling are suspended while each row is resized, so the panel does not
        ' recompute after every single change.
        Me.SuspendLayout()
        Panel1.AutoScroll = False
        ' The sender already has the new width, so it is skipped to avoid resizing the control
        ' that started the change.
        If Sender IsNot Label1 Then Label1.Width = Width
        For i As Integer = 0 To Me.mVars.Count - 1
            Dim var As MyVariable = mVars(i)
            If MyVariable.IsTypeNumeric(var.mType) Then
                '' Defini la largeur 
                Dim varctrl As MyVariableFormatCtrl = GetControlByNameVar(var.Nom)
                If varctrl IsNot Sender Then varctrl.SetWidthNom(Width)
            End If
        Next
        Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub

    Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableFormatCtrl
        For Each ctrl As Control In Panel1.Controls
            If TypeOf ctrl Is MyVariableFormatCtrl Then
                ' Returns the first row whose variable has this name, or Nothing if there is none.
                If CType(ctrl, MyVariableFormatCtrl).mVar.Nom = Nom Then
                    Return CType(ctrl, MyVariableFormatCtrl)
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Function GetLargeurVars() As Integer
        Dim mGr As Graphics = Me.CreateGraphics
        ' The width is never less than 10. For example, names measuring 42.6 and 87.6 pixels give
        ' CInt(87.6) = 88.
        Dim newWidth As Integer = 10
        For Each mVarCtrl As Control In Panel1.Controls
            Dim msg As String
            If TypeOf mVarCtrl Is MyVariableFormatCtrl Then
                msg = CType(mVarCtrl, MyVariableFormatCtrl).mVar.Nom
                Dim sz As SizeF = mGr.MeasureString(msg, CType(mVarCtrl, MyVariableFormatCtrl).Font)

                If sz.Width > newWidth Then
                    newWidth = CInt(sz.Width)
                End If
            End If
        Next
        mGr.Dispose()
        Return newWidth
    End Function

    Private Function HasChanges() As Boolean
        For Each mVarCtrl As Control In Panel1.Controls
            If TypeOf mVarCtrl Is MyVariableFormatCtrl Then
                ' Returns True at the first row that reports a change, and False when the panel is
                ' empty.
                If CType(mVarCtrl, MyVariableFormatCtrl).HasChange Then Return True
            End If

        Next
        Return False
    End Function

    ''' <summary>
    ''' Retourne la liste des variables modifiées
    ''' </summary>
    Public Function GetVariablesModifs() As MyVariables
        Dim rslt As New MyVariables
        For Each mVarCtrl As Control In Panel1.Controls
            If TypeOf mVarCtrl Is MyVariableFormatCtrl Then
                If CType(mVarCtrl, MyVariableFormatCtrl).HasChange Then
                    ' The variable is cloned so that the list shown in the editor keeps its own
                    ' format. The new format is read from the row's VLabel text.
                    Dim var As MyVariable = CType(CType(mVarCtrl, MyVariableFormatCtrl).mVar.Clone, MyVariable)
                    var.mFormat = CType(mVarCtrl, MyVariableFormatCtrl).VLabel.Text
                    rslt.Add(var)
                End If
            End If
        Next
        Return rslt
    End Function

#Region "PROPERTY"
    ''' <summary>
    ''' Retourne ou défini la liste des variables à éditer
    ''' </summary>
    Friend Property Variables() As MyVariables
        Get
            Return mVars
        End Get
        Set(ByVal value As MyVariables)
            mVars = value
            Me.Panel1.Visible = True
            Me.Panel2.Visible = True
            ''' Charge les variables voulues
            ChargeVariables()
        End Set
    End Property

    ''' <summary>
    ''' Retourne les syntaxes des variables
    ''' </summary>
    Public ReadOnly Property Syntaxe2() As String
        Get
            Dim varsModifs As MyVariables
            Dim str As String = ""
            '' Retourne la liste des vars modifiés
            varsModifs = GetVariablesModifs()

            If varsModifs.Count > 0 Then
                For i As Integer = 0 To varsModifs.Count - 1
                    ' A changed variable named X yields the line "  Format Nom = 'X' Format =
                    ' '...' ;", with the format passed through SetEchappement. The property
                    ' returns an empty string when nothing changed.
                    str &= "  Format Nom = '" & varsModifs(i).Nom & "' Format = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(varsModifs(i).mFormat) & "' ;" & vbCrLf
                Next
            End If
            Return str
        End Get
    End Property

    Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
        Dim rslt As MyVariables
        ' rslt refers to the same object as Vars, so the caller's list is updated in place and
        ' then returned.
        rslt = Vars
        '' Retourne la liste des vars modifiés
        Dim modifs As MyVariables = GetVariablesModifs()

        For i As Integer = 0 To modifs.Count - 1
            ' Each changed format is copied onto the variable of the same name in the given list.
            rslt.Variable(modifs(i).Nom).mFormat = modifs(i).mFormat
        Next
        Return rslt
    End Function


#End Region

#Region "Deplacement Splitter"

    ''' <summary>
    ''' The drag start does nothing; all resizing happens in the move and release handlers.
    ''' </summary>
    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
    End Sub

    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' x is measured from the Splitter's own left edge. With the splitter at X=120 and the
        ' mouse at x=5, the label becomes 125 wide.
        Label1.Width = Splitter.Location.X + x
        WidthNomChange(Label1, Label1.Width)
    End Sub

    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        DeplacementSplitterEnCours(x, y)
        WidthNomChange(Label1, Label1.Width)
    End Sub

    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        Me.Cursor = Cursors.SizeWE

    End Sub

    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub

#End Region

End Class
End Namespace
