' A user control that shows each variable of a Parseur.MyVariables collection as a
' MyVariableLabelCtrl row in Panel1 and lets the user edit the labels. Setting Variables makes the
' panels visible and rebuilds the rows. Every row's name column is kept at one shared width, which
' also sizes the header Label1. That width comes first from the widest measured name, then from
' dragging the splitter or from a row raising WidthNomChange. GetVariablesModifs gathers the
' changed rows, which Syntaxe2 turns into text and GetNewVariables writes back into a given
' collection.
Imports Selrazo.Config

Namespace Formes
Public Class MyVariablesLabelCtrl
    Friend mVars As Parseur.MyVariables

    Private HasBeenSave As Boolean = False
    Private IsLock As Boolean = True
    Public LockEventChargement As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Chargement"
    Private Sub StructureVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If no collection was assigned before loading, both panels stay hidden until the
        ' Variables setter shows them again.
        If mVars Is Nothing Then
            Panel1.Visible = False
            Panel2.Visible = False
        End If
        IsLock = False
    End Sub

    Private Sub ChargeVariables()
        'Raz des variables
        Dim anciens(Panel1.Controls.Count - 1) As Control
        ' The rows are copied out and the panel is cleared first, so that the copy can then be
        ' unhooked and disposed without changing Panel1.Controls while it is enumerated.
        Panel1.Controls.CopyTo(anciens, 0)
        Panel1.Controls.Clear()
        For Each oAncien As Control In anciens
            If TypeOf oAncien Is MyVariableLabelCtrl Then
                RemoveHandler CType(oAncien, MyVariableLabelCtrl).WidthNomChange, AddressOf WidthNomChange
            End If
            oAncien.Dispose()
        Next

        If Not mVars Is Nothing Then
            ' Scrolling is turned off while rows are added and resized, and turned back on once
            ' the final layout is known.
            Panel1.AutoScroll = False
            Dim MyVarLCtrl As MyVariableLabelCtrl
            Dim i As Integer
            ' Rows are added from last to first because DockStyle.Top stacks each newly added
            ' control above the earlier ones, so item 0 ends up at the top.
            For i = mVars.Count - 1 To 0 Step -1
                Dim mVar As Parseur.MyVariable = mVars.Item(i)
                MyVarLCtrl = New MyVariableLabelCtrl(mVar)
                AddHandler MyVarLCtrl.WidthNomChange, AddressOf WidthNomChange
                MyVarLCtrl.Dock = DockStyle.Top
                Panel1.Controls.Add(MyVarLCtrl)
            Next
            Dim w As Integer = GetLargeurVars()
            ' Passing Nothing as the sender means no control is skipped: the header and every row
            ' get the measured width.
            WidthNomChange(Nothing, w)
            Panel1.AutoScroll = True
        End If
    End Sub

    Private Sub WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)
        Me.SuspendLayout()
        Panel1.AutoScroll = False
        ' When the splitter is the source, Label1 already has its new width and is left alone.
        If Sender IsNot Label1 Then
            Label1.Width = Width
        End If
        Dim i As Integer
        For i = 0 To mVars.Count - 1
            Dim mVar As Parseur.MyVariable = mVars(i)
            ' The row is found by variable name, and with duplicate names the first matching row
            ' is returned.
            Dim LCtrl As MyVariableLabelCtrl = GetControlByNameVar(mVar.Nom)
            ' The row that raised the event already has this width, so only the other rows are
            ' resized.
            If Not LCtrl Is Sender Then
                LCtrl.SetWidthNom(Width)
            End If
        Next
        Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub

    Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableLabelCtrl
        Dim oCtrl As Control
        For Each oCtrl In Panel1.Controls
            If TypeOf oCtrl Is MyVariableLabelCtrl Then
                If CType(oCtrl, MyVariableLabelCtrl).mVar.Nom = Nom Then
                    Return oCtrl
                End If
            End If
        Next
        Return Nothing
    End Function

    Private Function GetLargeurVars() As Integer
        Dim G As Graphics = Me.CreateGraphics
        ' Ten pixels is the minimum width, kept when there are no rows or all names are shorter.
        Dim largeur As Integer = 10

        Dim sCtrl As Control
        For Each sCtrl In Panel1.Controls
            If TypeOf sCtrl Is MyVariableLabelCtrl Then
                Dim sNom As String = CType(sCtrl, MyVariableLabelCtrl).mVar.Nom
                Dim f As SizeF = G.MeasureString(sNom, CType(sCtrl, MyVariableLabelCtrl).Font)
                If f.Width > largeur Then
                    ' The measured Single width is converted to Integer on assignment, so for
                    ' example 57.6 becomes 58.
                    largeur = f.Width
                End If
            End If
        Next

        G.Dispose()
        Return largeur
    End Function
#End Region

#Region "Gestion des modifications"
    ''' <summary>
    ''' Stops at the first row reporting a change.
    ''' </summary>
    Private Function HasChanges() As Boolean
        Dim sCtrl As Control
        For Each sCtrl In Panel1.Controls
            If TypeOf sCtrl Is MyVariableLabelCtrl Then
                If CType(sCtrl, MyVariableLabelCtrl).HasChange Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    Public Function GetVariablesModifs() As Parseur.MyVariables
        Dim myVars As New Parseur.MyVariables
        Dim sCtrl As Control
        For Each sCtrl In Panel1.Controls
            If TypeOf sCtrl Is MyVariableLabelCtrl Then
                If CType(sCtrl, MyVariableLabelCtrl).HasChange Then
                    ' The edited text is set on the value returned by Clone, not on the row's own
                    ' mVar. Only rows flagged HasChange are included, and the result is empty when
                    ' nothing changed.
                    Dim var As Parseur.MyVariable = CType(sCtrl, MyVariableLabelCtrl).mVar.Clone
                    var.Label = CType(sCtrl, MyVariableLabelCtrl).VLabel.Text
                    myVars.Add(var)
                End If
            End If
        Next
        Return myVars
    End Function
#End Region

#Region " Proprietes "
    Friend Property Variables() As Parseur.MyVariables
        Get
            Return Me.mVars
        End Get
        Set(ByVal Value As Parseur.MyVariables)
            mVars = Value
            Panel1.Visible = True
            Panel2.Visible = True
            ChargeVariables()
        End Set
    End Property

    Public ReadOnly Property Syntaxe2() As String
        Get
            Dim sSyntaxe As String = ""
            Dim newVars As Parseur.MyVariables = GetVariablesModifs()
            If newVars.Count > 0 Then
                Dim i As Integer
                For i = 0 To newVars.Count - 1
                    ' A variable named X with the label a gives the line "  Label Nom = 'X' Label
                    ' = 'a' ;", with the label first passed through SetEchappement. With no
                    ' changes the result is an empty string.
                    sSyntaxe &= "  Label Nom = '" & newVars(i).Nom & "' Label = '" & MyCodeFonctions.SetEchappement(newVars(i).Label) & "' ;" & ControlChars.NewLine
                Next
            End If
            Return sSyntaxe
        End Get
    End Property

    Public Function GetNewVariables(ByVal Vars As Parseur.MyVariables) As Parseur.MyVariables
        ' nVars refers to the same collection as Vars, so the caller's collection is updated in
        ' place and also returned.
        Dim nVars As Parseur.MyVariables = Vars
        Dim newVars As Parseur.MyVariables = GetVariablesModifs()
        Dim i As Integer
        For i = 0 To newVars.Count - 1
            nVars.Variable(newVars(i).Nom).Label = newVars(i).Label
        Next
        Return nVars
    End Function
#End Region

#Region "Deplacement splitter"
    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
    End Sub

    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' The mouse X is relative to the splitter, so adding the splitter's position gives the
        ' width in this control's coordinates. For example, a splitter at 120 and a mouse at 3
        ' give a width of 123.
        Label1.Width = Splitter.Location.X + x
        WidthNomChange(Label1, Label1.Width)
    End Sub

    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        ' The final move is applied once more and the width is pushed to the rows again when the
        ' left button is released.
        DeplacementSplitterEnCours(x, y)
        WidthNomChange(Label1, Label1.Width)
    End Sub

#Region "Splitter1"
    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        Me.Cursor = Cursors.SizeWE
    End Sub

    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Splitter.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub

    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub
#End Region
#End Region

End Class
End Namespace
