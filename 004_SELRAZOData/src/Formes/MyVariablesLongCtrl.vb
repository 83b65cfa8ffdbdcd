' Lists the text-type variables of a variable set as rows, one row per variable, so their lengths
' can be edited and read back as a set of changed variables. Setting Variables stores the set,
' shows the panels and rebuilds the rows; the name column is then sized to the widest name.
' Dragging the splitter, or a row's WidthNomChange event, feeds one shared width to the header
' label and to every row. GetVariablesModifs, Syntaxe2 and GetNewVariables all read the checked
' rows to report or apply the new lengths.
Imports Selrazo.Parseur.MyVariable

Namespace Formes
Public Class MyVariablesLongCtrl

   Friend mVars As Selrazo.Parseur.MyVariables
   Private HasBeenSave As Boolean = False
   Private IsLock As Boolean = True
   Public LockEventChargement As Boolean = False

   ''' <summary>
   ''' With no variable set loaded yet, both panels stay hidden until the Variables setter shows
   ''' them.
   ''' </summary>
   Private Sub StructureVars_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles MyBase.Load
      If mVars Is Nothing Then
         Panel1.Visible = False
         Panel2.Visible = False
      End If
      IsLock = False
   End Sub

   ''' <summary>
   ''' Old rows are detached from WidthNomChange and disposed before new ones are created, so
   ''' repeated loads do not leave live handlers on dead controls.
   ''' </summary>
   Private Sub ChargeVariables()

      Dim OldCtrls(Panel1.Controls.Count - 1) As Control
      Panel1.Controls.CopyTo(OldCtrls, 0)
      Panel1.Controls.Clear()
      For Each OldCtrl As Control In OldCtrls
         If TypeOf OldCtrl Is MyVariableLongCtrl Then
            RemoveHandler CType(OldCtrl, MyVariableLongCtrl).WidthNomChange, AddressOf WidthNomChange
         End If
         OldCtrl.Dispose()
      Next
      If mVars IsNot Nothing Then
         Panel1.AutoScroll = False
         Dim PosY As Integer = 0
         Dim mLargeur As Integer
         ' With Dock set to Top the control added last docks at the top, so walking the set
         ' backwards leaves the first variable at the top of the list.
         For i As Integer = mVars.Count - 1 To 0 Step -1
            Dim myVar As Selrazo.Parseur.MyVariable = mVars.Item(i)
            If myVar.mType = TypeDeVariable.C Then
               Dim VarC As New MyVariableLongCtrl(myVar)
               AddHandler VarC.WidthNomChange, AddressOf WidthNomChange
               VarC.Dock = DockStyle.Top
               Panel1.Controls.Add(VarC)
            End If
         Next
         mLargeur = GetLargeurVars()
         ' Passing Nothing as sender means no control is skipped, so the header label and every
         ' row get the measured width.
         WidthNomChange(Nothing, mLargeur)
         Panel1.AutoScroll = True
      End If
   End Sub
   Private Sub WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)
      SuspendLayout()
      Panel1.AutoScroll = False
      ' The control that raised the change already has this width, so it is skipped here and
      ' below.
      If Sender IsNot Label1 Then
         Label1.Width = Width
      End If
      For i As Integer = 0 To mVars.Count - 1
         Dim myVar As Selrazo.Parseur.MyVariable = mVars.Item(i)
         If myVar.mType = TypeDeVariable.C Then
            ' Rows exist only for text-type variables, so each such name finds its row; with
            ' duplicate names only the first matching row is found.
            Dim myCtrl As MyVariableLongCtrl = GetControlByNameVar(myVar.Nom)
            If myCtrl IsNot Sender Then
               myCtrl.SetWidthNom(Width)
            End If
         End If
      Next
      Panel1.AutoScroll = True
      ResumeLayout()
   End Sub
   Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableLongCtrl

      For Each Controle As Control In Panel1.Controls
         If (TypeOf Controle Is MyVariableLongCtrl) Then
            If (CType(Controle, MyVariableLongCtrl).mVar.Nom = Nom) Then
               Return CType(Controle, MyVariableLongCtrl)

            End If
         End If
      Next
      Return Nothing
   End Function
   ''' <summary>
   ''' Starts from a floor of 10 pixels and keeps the widest name as measured in its row's font,
   ''' rounded by CInt, e.g. 87.6 gives 88.
   ''' </summary>
   Private Function GetLargeurVars() As Integer
      ' Créer un objet Graphics pour le formulaire
      Dim formGraphics As Graphics = Me.CreateGraphics()

      Dim Controle As Control
      Dim sString As String
      Dim stringSize As SizeF
      Dim Largeur As Integer = 10
      For Each Controle In Panel1.Controls
         If (TypeOf (Controle) Is MyVariableLongCtrl) Then
            sString = CType(Controle, MyVariableLongCtrl).mVar.Nom
            stringSize = formGraphics.MeasureString(sString, CType(Controle, MyVariableLongCtrl).Font)
            If stringSize.Width > Largeur Then Largeur = CInt(stringSize.Width)
         End If
      Next
      formGraphics.Dispose()
      Return Largeur
   End Function
   Private Function HasChanges() As Boolean
      For Each Controle As Control In Panel1.Controls
         If (TypeOf (Controle) Is MyVariableLongCtrl) Then
            If CType(Controle, MyVariableLongCtrl).HasChange Then
               Return True
            End If
         End If
      Next
      Return False
   End Function
   ''' <summary>
   ''' The row's VLabel text is read as the new length and set on the value Clone returns, so the
   ''' row's own variable is not assigned to here.
   ''' </summary>
   Public Function GetVariablesModifs() As Selrazo.Parseur.MyVariables
      Dim Vars As New Selrazo.Parseur.MyVariables

      For Each Controle As Control In Panel1.Controls
         If (TypeOf Controle Is MyVariableLongCtrl) Then
            If CType(Controle, MyVariableLongCtrl).HasChange Then
               Dim Var As Selrazo.Parseur.MyVariable
               Var = CType(CType(Controle, MyVariableLongCtrl).mVar.Clone, Selrazo.Parseur.MyVariable)
               ' Checked rows whose text is not a whole number are left out of the result.
               Dim NewLongueur As Integer
               If Int32.TryParse(CType(Controle, MyVariableLongCtrl).VLabel.Text, NewLongueur) Then
                  Var.Longueur = NewLongueur
                  Vars.Add(Var)
               End If

            End If
         End If
      Next
      Return Vars
   End Function

   Friend Property Variables() As Selrazo.Parseur.MyVariables
      Get
         Return mVars
      End Get
      Set(ByVal aVars As Selrazo.Parseur.MyVariables)
         mVars = aVars
         Panel1.Visible = True
         Panel2.Visible = True
         ChargeVariables()
      End Set
   End Property

   ''' <summary>
   ''' Each changed variable gives one line such as "  Longueur Nom = 'X' Longueur = 12 ;".
   ''' </summary>
   Public ReadOnly Property Syntaxe2() As String
      Get
         Dim Txt As String = ""
         Dim Vars As Selrazo.Parseur.MyVariables = GetVariablesModifs()
         If Vars.Count > 0 Then
            For i As Integer = 0 To Vars.Count - 1
               Txt &= "  Longueur Nom = '" & Vars(i).Nom & _
               "' Longueur = " & Vars(i).Longueur.ToString & " ;" & vbNewLine
            Next
         End If
         Return Txt
      End Get
   End Property

   Public Function GetNewVariables(ByVal Vars As Selrazo.Parseur.MyVariables) As Selrazo.Parseur.MyVariables
      ' This local is the caller's own collection, not a copy, so the lengths are written into the
      ' set that was passed in and that same set is returned.
      Dim mVars As Selrazo.Parseur.MyVariables = Vars
      Dim UVars As Selrazo.Parseur.MyVariables = GetVariablesModifs()
      For i As Integer = 0 To UVars.Count - 1
         mVars.Variable(UVars(i).Nom).Longueur = UVars(i).Longueur
      Next
      Return mVars
   End Function

#Region "Gestion du Splitter qui permet de modifier la largeur de la colonne nom"
   Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)
   End Sub

   Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
      ' The mouse X is relative to the splitter, so its left edge is added, e.g. a splitter at 120
      ' with the mouse at 3 gives a width of 123.
      Label1.Width = Splitter.Location.X + x
      WidthNomChange(Label1, Label1.Width)
   End Sub

   ''' <summary>
   ''' On release the width is applied once more from the final mouse position.
   ''' </summary>
   Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
      DeplacementSplitterEnCours(x, y)
      WidthNomChange(Label1, Label1.Width)
   End Sub
   Private Sub Splitter_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
      If e.Button = System.Windows.Forms.MouseButtons.Left Then
         DeplacementSplitterDebut(e.X, e.Y)
      End If
   End Sub
   Private Sub Splitter_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
      Me.Cursor = System.Windows.Forms.Cursors.SizeWE
   End Sub

   Private Sub Splitter_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
      Me.Cursor = System.Windows.Forms.Cursors.Default
   End Sub
   Private Sub Splitter_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
      If e.Button = System.Windows.Forms.MouseButtons.Left Then
         DeplacementSplitterEnCours(e.X, e.Y)
      End If
   End Sub

   Private Sub Splitter_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
      If e.Button = System.Windows.Forms.MouseButtons.Left Then
         DeplacementSplitterFin(e.X, e.Y)
      End If
   End Sub
#End Region

End Class
End Namespace
