' Builds one editable row for a single variable: a name label, a value text box, a type icon and a
' check button whose checked state is what marks the value as changed. The constructor stores the
' variable, its starting value and the identifier flag, and Load later copies them into the
' controls. The text box grows to double height when the value holds a line break and shrinks back
' when it no longer does. Valide normalises and bounds the text, and Escape restores the starting
' value.
Imports System.Windows.Forms
Namespace Formes
Public Class MyVariableValeurCheckCtrl
   Public mVar As Selrazo.Parseur.MyVariable
   Dim Vars As Selrazo.Parseur.MyVariables
   Dim IsLock As Boolean = True
   Private mValueOrigine As String
   Private mIsID As Boolean = False
   Private mToolTip As ToolTip
   Private SplitterEnCours As Boolean = False
   Public Sub New()

      ' Cet appel est requis par le Concepteur Windows Form.
      InitializeComponent()

   End Sub

   ''' <summary>
   ''' Identifier rows get a disabled check button, so HasChange stays False for them; other rows
   ''' toggle the check on each click.
   ''' </summary>
   Public Sub New(ByVal V As Selrazo.Parseur.MyVariable, ByVal Value As String, ByVal IsID As Boolean)
      ' Cet appel est requis par le Concepteur Windows Form.
      InitializeComponent()
      FlowLayoutPanel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
      mVar = V
      mValueOrigine = Value
      mIsID = IsID

      btnCheck.ImageString = "ValiderVert"
      btnCheck.ToolTipText = "Cochez pour modifier la valeur"
      ImgVarType.ToolTipText = V.ToString()

      If mIsID Then
         btnCheck.Enabled = False
         ImgVarType.ImageString = "Identifiants"
      Else
         btnCheck.CheckOnClick = True
         If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
            ImgVarType.Image = My.Resources.Text
         Else
            ImgVarType.ImageString = "Numerique"
         End If
      End If
   End Sub

   Private Sub MyVariableCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      If mVar IsNot Nothing Then
         If mVar.Label <> "" Then
            VNom.ToolTipText = mVar.Label
            VNom.AutoToolTip = True
         End If
         VNom.Text = mVar.Nom

         ' A null value is turned into an empty string here so that the IndexOf calls below do not
         ' run on Nothing.
         If mValueOrigine = Nothing Then
            mValueOrigine = ""
         End If
         If mValueOrigine.IndexOf(ChrW(10)) > -1 Or mValueOrigine.IndexOf(ChrW(13)) > -1 Then
            VValue.Multiline = True
            ' Doubling room for a second line, e.g. a height of 25 becomes 50.
            Me.Height = 2 * Me.Height
         End If
         VValue.Text = mValueOrigine
      End If
      IsLock = False

   End Sub

   ''' <summary>
   ''' Resets the colour to black but leaves the check button as it is, so HasChange keeps its
   ''' earlier state.
   ''' </summary>
   Public Sub SetValue(ByVal V As String)
      mValueOrigine = V
      If mValueOrigine = Nothing Then
         mValueOrigine = ""
      End If

      VValue.ForeColor = Color.Black

      ' The Multiline test keeps a second call with multi-line text from doubling the height
      ' again.
      If (mValueOrigine.IndexOf(ChrW(10)) > -1 Or mValueOrigine.IndexOf(ChrW(13)) > -1) AndAlso Not VValue.Multiline Then
         VValue.Multiline = True
         Me.Height = 2 * Me.Height
      End If

      VValue.Text = mValueOrigine
   End Sub
   Public ReadOnly Property HasChange() As Boolean
      Get
         Return btnCheck.Checked
      End Get

   End Property

   Public Sub SetWidthNom(ByVal W As Integer)
      VNom.Width = W
   End Sub
   ''' <summary>
   ''' Text-type values are cut to the variable's length, e.g. Longueur 5 turns "ABCDEFG" into
   ''' "ABCDE".
   ''' </summary>
   Private Sub VValue_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
      If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
         If VValue.Text.Length > mVar.Longueur Then
            VValue.Text = VValue.Text.Substring(0, mVar.Longueur)
         End If
      End If

      If VValue.Multiline Then

         If VValue.Text <> "" Then
            If VValue.Text.IndexOf(ChrW(10)) = -1 And VValue.Text.IndexOf(ChrW(13)) = -1 Then
               VValue.Multiline = False
               ' Undoes the doubling; CInt rounds halves to even, so an odd height of 51 becomes
               ' 26, not 25.
               Me.Height = CInt(Me.Height / 2)
            End If
         End If
      End If

      ' Red text marks a value that will be taken as modified.
      If btnCheck.Checked Then
         VValue.ForeColor = Color.Red
      Else
         VValue.ForeColor = Color.Black
      End If
   End Sub

   Private Sub VValue_Leave(ByVal sender As Object, ByVal e As System.EventArgs)
      Valide()

   End Sub

   ''' <summary>
   ''' Numeric types get "." replaced by ","; a value that is still not numeric becomes a lone ","
   ''' and the length cut below is skipped.
   ''' </summary>
   Public Sub Valide()
      If Parseur.MyVariable.IsTypeNumeric(mVar.mType) Then
         VValue.Text = VValue.Text.Replace(".", ",")

         If Not IsNumeric(VValue.Text) Then
            VValue.Text = ","
            Exit Sub
         End If
      End If


      If mVar.mType = Parseur.MyVariable.TypeDeVariable.C Then
         If VValue.Text.Length > mVar.Longueur Then
            VValue.Text = VValue.Text.Substring(0, mVar.Longueur)
         End If
      End If
   End Sub

   Private Sub VValue_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
      If e.KeyCode = Keys.Escape Then
         ' Escape brings back the value from the constructor or the last SetValue call.
         VValue.Text = mValueOrigine

      ElseIf e.KeyCode = Keys.Enter Then
         'Si on appuie sur la touche retour on peut passer en multiligne
         If mVar.mType = Parseur.MyVariable.TypeDeVariable.C AndAlso Not VValue.Multiline Then
            VValue.Multiline = True
            Me.Height = 2 * Me.Height
         End If
      End If

   End Sub

   Private Sub btnCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCheck.Click
      ' Forces a repaint so the new checked look shows at once.
      btnCheck.Invalidate()
      If btnCheck.Checked Then
         VValue.ForeColor = Color.Red
         ToolStrip1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
      Else
         VValue.ForeColor = Color.Black
         ToolStrip1.BackColor = System.Drawing.SystemColors.MenuBar
      End If

   End Sub

   Public Overrides Function ToString() As String
      Return mVar.ToString & ", " & btnCheck.Checked.ToString
   End Function
End Class
End Namespace
