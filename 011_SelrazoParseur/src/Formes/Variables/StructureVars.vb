' Edits a list of variables in a dialog: Vars holds the MyVariables collection, and Panel1 shows
' one MyVariableCtrl row per variable, stacked at a fixed row height. Initialise rebuilds every
' row from Vars. It runs on load and again after Vars is replaced by opening a structure file or
' loading XML. Each row raises Suppression, Up and Down, which this form handles to delete its
' variable or move the row and then restack the others. The buttons add a variable, cancel, or
' read and write the structure, and mFic keeps the current file path.
Imports Selrazo.Parseur.Formes.Variables.MyVariable

Namespace Formes.Variables
Public Class StructureVars : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Vars = New MyVariables
    End Sub

    ''' <summary>
    ''' Keeps the result of Vs.Clone in Vars, not Vs itself.
    ''' </summary>
    Public Sub New(ByVal Vs As MyVariables)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Vars = CType(Vs.Clone, MyVariables)
    End Sub
    Friend Vars As MyVariables
    ''' <summary>
    ''' Path of the current structure file. It is set by opening a .miv file or by a save that
    ''' returns a path, and it is emptied by opening any other file or by a failed open.
    ''' </summary>
    Friend mFic As String


    Private AVarsToDrop As New Selrazo.Config.MyStringArray
    Private AVarsToAdd As Integer = 0
    Private IsReOrder As Boolean = False


    Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Initialise()

    End Sub

    Private Sub Initialise()
        ' Runs backwards because disposing a control also removes it from Panel1.Controls, which
        ' would shift the indices of a forward loop; Clear then empties whatever is left.
        For i As Integer = Panel1.Controls.Count - 1 To 0 Step -1
            Panel1.Controls.Item(i).Dispose()
        Next
        Panel1.Controls.Clear()
        If Not Vars Is Nothing Then
            Me.SuspendLayout()
            Panel1.AutoScroll = False
            For i As Integer = 0 To Vars.Count - 1
                Dim V As MyVariable = Vars.Item(i)
                Dim nCtrl As New MyVariableCtrl(V, Vars)
                ' The Tag links the row back to its variable, and SuppressionVariable reads the
                ' name to remove from it.
                nCtrl.Tag = V
                AddHandler nCtrl.Suppression, AddressOf SuppressionVariable
                AddHandler nCtrl.Up, AddressOf UpVariable
                AddHandler nCtrl.Down, AddressOf DownVariable
                ' Row i sits directly under row i - 1: with a row height of 30, the third variable
                ' (i = 2) goes to Y = 60.
                nCtrl.Location = New System.Drawing.Point(0, i * nCtrl.Height)
                Panel1.Controls.Add(nCtrl)
            Next
            Panel1.AutoScroll = True
            Me.ResumeLayout()
        End If
    End Sub
    ''' <summary>
    ''' Restacks rows by their child index in Panel1, which is the order Up and Down change; every
    ''' child must be a MyVariableCtrl or the cast throws.
    ''' </summary>
    Private Sub RedrawControls()
        Me.SuspendLayout()
        Panel1.AutoScroll = False
        For i As Integer = 0 To Panel1.Controls.Count - 1
            Dim nCtrl As MyVariableCtrl = CType(Panel1.Controls.Item(i), MyVariableCtrl)
            nCtrl.Location = New System.Drawing.Point(0, i * nCtrl.Height)
        Next
        Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.SuspendLayout()
        Dim V As New MyVariable
        ' A new variable gets a free name built from the prefix VAR, the Numeric type and a length
        ' of 64.
        V.Nom = Vars.GetFreeName("VAR")
        V.mType = MyVariable.TypeDeVariable.Numeric
        V.Longueur = 64
        Vars.Add(V)
        Dim nCtrl As New MyVariableCtrl(V, Vars)
        nCtrl.Tag = V
        ' AutoScrollPosition.Y is zero or negative once the panel is scrolled, so adding it places
        ' the row after the last one in view coordinates: three rows of height 30 scrolled by 40
        ' give Y = 90 - 40 = 50.
        nCtrl.Location = New System.Drawing.Point(0, Panel1.Controls.Count * nCtrl.Height + Panel1.AutoScrollPosition.Y)
        AddHandler nCtrl.Suppression, AddressOf SuppressionVariable
        AddHandler nCtrl.Up, AddressOf UpVariable
        AddHandler nCtrl.Down, AddressOf DownVariable
        Panel1.Controls.Add(nCtrl)

        Me.ResumeLayout()
    End Sub

    Private Sub SuppressionVariable(ByVal sender As Object)
        Dim nCtrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        RemoveHandler nCtrl.Suppression, AddressOf SuppressionVariable
        ' The variable is removed only if the sender's row is still found in Panel1.
        For i As Integer = 0 To Panel1.Controls.Count - 1
            Dim nCtrl2 As MyVariableCtrl = CType(Panel1.Controls.Item(i), MyVariableCtrl)
            If nCtrl2 Is nCtrl Then
                ' Removes the variable attached to the row, whatever its position in Vars.
                Vars.Remove(CType(nCtrl.Tag, MyVariable).Nom)
                Exit For
            End If
        Next
        Panel1.Controls.Remove(nCtrl)
        nCtrl.Dispose()
        Me.SuspendLayout()
        Panel1.AutoScroll = False
        For i As Integer = 0 To Panel1.Controls.Count - 1
            Dim nCtrl2 As MyVariableCtrl = CType(Panel1.Controls.Item(i), MyVariableCtrl)
            ' Only rows lying below their slot move up, which closes the gap left by the deleted
            ' row: with height 30, the row that was at 90 and is now child 2 moves to 60.
            If nCtrl2.Location.Y > i * nCtrl2.Height Then
                nCtrl2.Location = New System.Drawing.Point(0, i * nCtrl2.Height)
            End If
        Next
        Panel1.AutoScroll = True
        Me.ResumeLayout()
    End Sub

    Private Sub UpVariable(ByVal sender As Object)
        Dim nCtrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        Dim n As Integer = Panel1.Controls.GetChildIndex(nCtrl)
        If n > 0 Then
            Dim nCtrl2 As MyVariableCtrl = CType(Panel1.Controls.Item(n - 1), MyVariableCtrl)
            ' Only the child order in Panel1 changes; Vars keeps its order, and IsReOrder records
            ' the move.
            Panel1.Controls.SetChildIndex(nCtrl, n - 1)
            RedrawControls()
            IsReOrder = True

        End If
    End Sub
    Private Sub DownVariable(ByVal sender As Object)
        Dim nCtrl As MyVariableCtrl = CType(sender, MyVariableCtrl)
        Dim n As Integer = Panel1.Controls.GetChildIndex(nCtrl)
        ' The last row, at index Count - 1, cannot move down.
        If n < Panel1.Controls.Count - 1 Then
            Panel1.Controls.SetChildIndex(nCtrl, n + 1)
            RedrawControls()
            IsReOrder = True
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        OuvreMIVMIG()
    End Sub
    Public Sub OuvreMIVMIG()
        Dim nOpen As New Selrazo.Windows.Forms.Librairies.OpenFile
        nOpen.Filter = "Structure Cynorel (*.selrazo;*.miv)|*.selrazo;*.miv"
        If nOpen.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The file is read into a fresh collection, and the catch swaps in another empty one
            ' if reading throws, so the previous variables are dropped either way.
            Vars = New MyVariables
            Try
                Vars.OpenStructure(nOpen.FileName)
                ' Only a .miv file becomes the current file, whatever its case; a .selrazo file
                ' clears it.
                If nOpen.FileName.ToUpper.EndsWith(".MIV") Then mFic = nOpen.FileName Else mFic = ""
            Catch ex As Exception
                Vars = New MyVariables
                mFic = ""
                System.Windows.Forms.MessageBox.Show(ex.Message)
            End Try

            ' Rows are rebuilt whether the open succeeded or failed.
            Initialise()
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Vars Is Nothing Then Exit Sub
        ' An empty collection is not saved, and an empty path from SaveStructure leaves mFic
        ' unchanged.
        If Vars.Count > 0 Then
            Dim Fic As String = Vars.SaveStructure
            If Fic <> "" Then mFic = Fic
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim nVars As MyVariables = MyVariables.LoadStructureXML
        ' When LoadStructureXML returns Nothing, the current variables and rows stay; otherwise a
        ' clone of the loaded collection replaces Vars.
        If Not nVars Is Nothing Then
            Vars = CType(nVars.Clone, MyVariables)
            Initialise()
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not Vars Is Nothing Then
            ' As with Button4, the XML is written only when there is at least one variable.
            If Vars.Count > 0 Then
                Vars.SaveStructureXML()
            End If
        End If
    End Sub

End Class
End Namespace
