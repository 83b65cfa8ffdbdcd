' Edits one row of a table as a column of name/value controls, one per variable, with buttons to
' save, step back and forth, jump to a row or start a new row. A DonneeControl drives it: Open
' subscribes to that object's Open event and pulls its table, starting row, IsFond flag and ID
' index. It then either rebuilds the value controls (ChargeLigne) or only refreshes their values
' (MajLigne). Every move first goes through Enregistrer, which gathers the changed controls into a
' Modifs, writes it to the table file and reports it back to the DonneeControl. Name column widths
' are kept equal across the controls and a header label, and a splitter can drag them.
#Region "Imports"
Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MySqlParser
Imports Selrazo.Config
#End Region

Namespace Formes
Public Class MyLigneEditeurCtrl
    Inherits System.Windows.Forms.UserControl

#Region "Fields"
    Friend mVars As MyVariables
    ''' <summary>
    ''' Current row, 1-based in the navigation code; -1 means no row, and a value above mTa.N marks
    ''' a row not yet in the table.
    ''' </summary>
    Friend mLigne As Integer = -1
    Friend mTa As MyTable
    Friend IsNewLigne As Boolean = False
    Private HasBeenSave As Boolean = False
    Private IsLock As Boolean = True
    Private IsFond As Boolean = False
    ''' <summary>
    ''' Index of the variable whose value control is built with True as its third argument; -1
    ''' matches none.
    ''' </summary>
    Private IndexID As Integer = -1
    ''' <summary>
    ''' Path of the table currently shown; Open compares it to decide between a full rebuild and a
    ''' value refresh.
    ''' </summary>
    Private Fichier As String = ""


    ''' <summary>
    ''' When True, ChargeLigne does not tell mDC which row is shown; MajLigne ignores this flag.
    ''' </summary>
    Public LockEventChargement As Boolean = False
#End Region


    ''' <summary>
    ''' Leaves the control without a table, so Load hides the panels until Open is called.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub
    Public Sub New(ByVal DC As DonneeControl)
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Open(DC)
    End Sub
    Public Sub New(ByVal DC As DonneeControl, ByVal Numligne As Integer)
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Open(DC, Numligne)
    End Sub
    Public mDC As DonneeControl

    ''' <summary>
    ''' Runs on Load and is also called directly by Open; with no table the three panels stay hidden
    ''' until an Open shows them.
    ''' </summary>
    Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If (Not mTa Is Nothing) Then
            ChargeLigne()
        Else
            Panel1.Visible = False
            Panel2.Visible = False
            Panel3.Visible = False
        End If
        IsLock = False
    End Sub
    Public Sub Open()
        If (Not mDC Is Nothing) Then
            Open(mDC)
        End If
    End Sub
    Public Sub Open(ByVal DC As DonneeControl)
        Open(DC, 1)
    End Sub
    ''' <summary>
    ''' Detaches from the previous DonneeControl before attaching to the new one, so reopening with
    ''' the same object leaves a single subscription rather than stacking handlers.
    ''' </summary>
    Public Sub Open(ByVal DC As DonneeControl, ByVal NumLigne As Integer)
        If (Not mDC Is Nothing) Then
            Try
                RemoveHandler mDC.Open, AddressOf Open
            Catch ex As Exception

            End Try

        End If
        mDC = DC
        If (Not mDC Is Nothing) Then
            Open(mDC.Table, NumLigne, mDC.IsFond, mDC.IDIndex)
            AddHandler mDC.Open, AddressOf Open
        End If
    End Sub
    Private Sub Open(ByVal Ta As MyTable)
        Open(Ta, 1)
    End Sub
    ''' <summary>
    ''' IsFond hides Button1, so no new row can be started for that table.
    ''' </summary>
    Private Sub Open(ByVal Ta As MyTable, ByVal Numligne As Integer, ByVal IsFond As Boolean, ByVal IndexID As Integer)
        If IsFond Then
            Button1.Visible = False
        Else
            Button1.Visible = True
        End If
        Me.IsFond = IsFond
        Me.IndexID = IndexID
        Open(Ta, Numligne)
    End Sub
    ''' <summary>
    ''' Does a full rebuild when there is no table yet, no file recorded, or another file. For the
    ''' same file, it rebuilds only if the freshly cloned variable set differs from the held one,
    ''' else just reloads values. Panels are shown at the end in every case.
    ''' </summary>
    Private Sub Open(ByVal Ta As MyTable, ByVal Numligne As Integer)
        mLigne = Numligne
        If mTa Is Nothing Then
            mVars = Ta.VariablesAttributs().Clone
            mTa = Ta
            Fichier = mTa.Fichier
            Call StructureVars_Load(Nothing, Nothing)
        ElseIf Fichier = Nothing Then
            mVars = Ta.VariablesAttributs().Clone
            mTa = Ta
            Fichier = mTa.Fichier
            Call StructureVars_Load(Nothing, Nothing)
        Else
            ' File names are compared without regard to case; a table without a file (the map's
            ' data panel before any data is attached) counts as another file.
            If (UCase(Fichier) <> UCase(Ta.Fichier)) Then
                mVars = Ta.VariablesAttributs().Clone
                mTa = Ta
                Fichier = mTa.Fichier
                Call StructureVars_Load(Nothing, Nothing)
            Else
                Dim VV As MyVariables = Ta.VariablesAttributs().Clone
                If Not VV.Equals(mVars) Then
                    mVars = VV

                    Call StructureVars_Load(Nothing, Nothing)
                Else
                    MajLigne()
                End If
            End If
        End If
        Panel1.Visible = True
        Panel2.Visible = True
        Panel3.Visible = True
    End Sub
    Private Sub ChargeLigne()
        ' Walks backwards because disposing a control removes it from Panel1.Controls; handlers
        ' are unhooked first so the old controls no longer call back.
        For i As Integer = Panel1.Controls.Count - 1 To 0 Step -1
            Dim C As System.Windows.Forms.Control = Panel1.Controls(i)
            If TypeOf C Is MyVariableValeurCtrl Then
                RemoveHandler DirectCast(C, MyVariableValeurCtrl).WidthNomChange, AddressOf WidthNomChange
                C.Dispose()
            End If
        Next
        Panel1.Controls.Clear()
        If (Not mVars Is Nothing) Then
            Me.SuspendLayout()
            Panel1.AutoScroll = False
            ' Rows 0 to N are read from the file, which CloseTable releases right after. A row
            ' past N is only relabelled NEW, and the controls keep whatever values mVars already
            ' holds.
            If mLigne > -1 And mLigne <= mTa.N Then
                Dim L() As String = mTa.RecupLigneTexte(mLigne)
                mTa.CloseTable()
                mVars.SetValues(L)
                LLigne.Text = mLigne.ToString & " / " & mTa.N.ToString
                GO.Text = mLigne.ToString
            ElseIf mLigne > mTa.N Then
                LLigne.Text = "NEW" & vbCrLf & mLigne.ToString & " / " & mTa.N.ToString
            End If
            Dim Top, Bas As Integer
            Top = 0
            ' Built from the last variable to the first: each new Top-docked control sits above
            ' those added before it, so variable 0 ends up at the top.
            For i As Integer = mVars.Count - 1 To 0 Step -1
                Dim V As MyVariable = mVars(i)
                Dim VV As MyVariableValeurCtrl
                If IndexID = i Then
                    VV = New MyVariableValeurCtrl(V, V.Valeur, True)
                Else
                    VV = New MyVariableValeurCtrl(V, V.Valeur, False)
                End If

                AddHandler VV.WidthNomChange, AddressOf WidthNomChange
                VV.Dock = System.Windows.Forms.DockStyle.Top
                Panel1.Controls.Add(VV)
            Next
            ' The widest measured name sets the shared width; with Sender Nothing, Label1 and
            ' every value control receive it.
            Bas = GetLargeurVars()
            WidthNomChange(Nothing, Bas)
            Panel1.AutoScroll = True
            Me.ResumeLayout()
            If LockEventChargement = False Then
                mDC.SelectLigneEditeurLigne(mLigne)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Same reading as ChargeLigne, but it keeps the existing controls and matches them to
    ''' variables by name; a variable without a control is skipped. Always notifies mDC, regardless
    ''' of LockEventChargement.
    ''' </summary>
    Private Sub MajLigne()
        If (Not mVars Is Nothing) Then
            Me.SuspendLayout()
            Panel1.AutoScroll = False
            If mLigne > -1 And mLigne <= mTa.N Then
                Dim L() As String = mTa.RecupLigneTexte(mLigne)
                mTa.CloseTable()
                mVars.SetValues(L)
                LLigne.Text = mLigne.ToString & " / " & mTa.N.ToString
                GO.Text = mLigne.ToString
            ElseIf mLigne > mTa.N Then
                LLigne.Text = "NEW" & vbCrLf & mLigne.ToString & " / " & mTa.N.ToString
            End If

            For i As Integer = 0 To mVars.Count - 1
                Dim V As MyVariable = mVars(i)
                Dim VV As MyVariableValeurCtrl = GetControlByNameVar(V.Nom)
                If Not VV Is Nothing Then
                    VV.SetValue(V.Valeur)
                End If
            Next
            Panel1.AutoScroll = True
            Me.ResumeLayout()
            mDC.SelectLigneEditeurLigne(mLigne)
        End If
    End Sub

    ''' <summary>
    ''' Sender is the control whose width changed and is already at Width, so it is skipped. Label1
    ''' stays 20 pixels wider than the name column: Width 57 gives 77.
    ''' </summary>
    Private Sub WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)
        Me.SuspendLayout()
        Panel1.AutoScroll = False
        If Sender IsNot Label1 Then
            Label1.Width = Width + 20
        End If
        For i As Integer = 0 To mVars.Count - 1
            Dim V As MyVariable = mVars(i)
            Dim VV As MyVariableValeurCtrl = GetControlByNameVar(V.Nom)
            If VV IsNot Sender Then
                VV.SetWidthNom(Width)
            End If
        Next
        Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub
    ''' <summary>
    ''' Linear search; if two variables share a name, the first matching control in Panel1 is
    ''' returned.
    ''' </summary>
    Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableValeurCtrl
        For Each C As System.Windows.Forms.Control In Panel1.Controls
            If TypeOf C Is MyVariableValeurCtrl AndAlso DirectCast(C, MyVariableValeurCtrl).mVar.Nom = Nom Then
                Return DirectCast(C, MyVariableValeurCtrl)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Floor is 10. Each name is measured in its own control's font and CInt rounds, so measured
    ''' widths 42.6 and 57.3 give 57.
    ''' </summary>
    Private Function GetLargeurVars() As Integer
        Dim g As System.Drawing.Graphics = Me.CreateGraphics
        Dim Largeur As Integer = 10
        For Each C As System.Windows.Forms.Control In Panel1.Controls
            If TypeOf C Is MyVariableValeurCtrl Then
                Dim LV As String = DirectCast(C, MyVariableValeurCtrl).mVar.Nom
                Dim Longeur As System.Drawing.SizeF = g.MeasureString(LV, CType(C, MyVariableValeurCtrl).Font)
                If Longeur.Width > Largeur Then Largeur = CInt(Longeur.Width)
            End If
        Next
        g.Dispose()
        Return Largeur
    End Function
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Saves without the confirmation prompt, then refreshes the row from the file whether or
        ' not anything changed.
        If Enregistrer(False) Then MajLigne()
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Enregistrer(True) Then
            ' After saving, moves to N+1, which the loaders label NEW.
            mLigne = mTa.N + 1
            IsNewLigne = True
            Call MajLigne()
        End If
    End Sub
    ''' <summary>
    ''' Returns True when nothing changed or the save went through, and False when a change is
    ''' refused or the user cancels; callers move only on True. msg turns on the confirmation
    ''' prompt.
    ''' </summary>
    Private Function Enregistrer(ByVal msg As Boolean) As Boolean
        If HasChanges() Then
            Dim Modif As New Modifs
            For Each C As System.Windows.Forms.Control In Panel1.Controls
                If TypeOf C Is MyVariableValeurCtrl AndAlso DirectCast(C, MyVariableValeurCtrl).HasChange Then
                    DirectCast(C, MyVariableValeurCtrl).Valide()

                Else
                    Continue For
                End If
                ' A change that Modifs refuses aborts the whole save: the row is rebuilt from the
                ' file, discarding every pending edit.
                If Not Modif.AddChangeValeur(mTa, DirectCast(C, MyVariableValeurCtrl).mVar.Nom, mLigne, DirectCast(C, MyVariableValeurCtrl).mVar.mType, DirectCast(C, MyVariableValeurCtrl).VValue.Text) Then
                    LANGMESSAGES.GetAvertissement("Data.8")
                    Me.ChargeLigne()
                    Return False
                End If
            Next

            ' Cancel returns before anything is written; the edits stay in the controls.
            If msg AndAlso LANGMESSAGES.GetOkCancel("Data.13") = System.Windows.Forms.DialogResult.Cancel Then Return False
            mTa.CloseTable()
            ' A returned path names a file that is copied over the table file and then deleted. An
            ' empty or Nothing result means mDC is told directly. If a path comes back but no file
            ' exists there, mDC is not told.
            Dim NomFichierBak As String = Modif.AppliqueChangeValeurs(mTa, mLigne)
            If NomFichierBak = Nothing Then
                mDC.SetModificationsFromEditeurLigne(Modif)
            ElseIf File.Exists(NomFichierBak) Then
                File.Copy(NomFichierBak, mTa.Fichier, True)
                File.Delete(NomFichierBak)
                mDC.SetModificationsFromEditeurLigne(Modif)
            End If
            ' Reassigns the same path so the property's setter runs again.
            mTa.Fichier = mTa.Fichier
            HasBeenSave = True
            Return True

        Else
            Return True
        End If
    End Function
    Private Function HasChanges() As Boolean
        For Each C As System.Windows.Forms.Control In Panel1.Controls
            If TypeOf C Is MyVariableValeurCtrl AndAlso DirectCast(C, MyVariableValeurCtrl).HasChange Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Row 1 is the lowest; a failed or cancelled save keeps the current row.
        If Enregistrer(True) AndAlso mLigne > 1 Then
            mLigne -= 1
            Call MajLigne()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Stops at mTa.N, so stepping forward never reaches a NEW row; only Button1 does.
        If Enregistrer(True) AndAlso mLigne < mTa.N Then
            mLigne += 1
            Call MajLigne()
        End If
    End Sub

    Private Sub VA_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles VA.Click
        ' IsNumeric accepts decimals, which CInt rounds: "3.7" goes to row 4. The range test is
        ' evaluated before Enregistrer, so an out-of-range number saves nothing.
        If IsNumeric(GO.Text) Then
            Dim Num As Integer = CInt(GO.Text)
            If Num > 0 And Num <= mTa.N AndAlso Enregistrer(True) Then
                mLigne = Num
                Call MajLigne()
            End If
        End If
    End Sub

    Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
    End Sub
    Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
        ' e.X is relative to the splitter, so adding its left edge gives the label width in this
        ' control's coordinates; name columns get that width minus 20.
        Label1.Width = Splitter.Location.X + x
        WidthNomChange(Label1, Label1.Width - 20)
    End Sub
    Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
        DeplacementSplitterEnCours(x, y)
        WidthNomChange(Label1, Label1.Width - 20)


    End Sub

    Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
        ' Only a left-button drag resizes the name column.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterDebut(e.X, e.Y)
        End If
    End Sub
    Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
        Cursor = System.Windows.Forms.Cursors.SizeWE
    End Sub
    Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterEnCours(e.X, e.Y)
        End If
    End Sub
    Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            DeplacementSplitterFin(e.X, e.Y)
        End If
    End Sub
End Class
End Namespace
