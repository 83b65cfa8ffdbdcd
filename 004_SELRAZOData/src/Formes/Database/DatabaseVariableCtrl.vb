' Edits one variable definition in a user control and writes each change straight into Var. The
' constructor keeps Var, a cloned baseline, the sibling collection and the key flags. Load fills
' the type list and the fields, then clears the lock so the field handlers start writing changes
' back. HasChange compares Var with the baseline. The buttons raise Suppression, Up or Down with
' the control as sender, and Panel1 paints a key or type symbol.
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MyVariable

Namespace Formes.Database
Public Class DatabaseVariableCtrl
    Public Var As MyVariable
    Public OriginalVar As MyVariable
    Private Vars As MyVariables
    Public IsPrimary As Boolean
    Public IsForeignKey As Boolean
    ''' <summary>
    ''' Stays True until Load finishes, so handlers fired while the fields are being filled don't
    ''' write back into Var.
    ''' </summary>
    Private IsLock As Boolean = True

    Public Event Suppression(ByVal Sender As Object)

    Public Sub New(ByVal V As MyVariable, ByVal Vs As MyVariables, ByVal IsPrimary As Boolean, ByVal IsForeign As Boolean)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Var = V
        ' This is a snapshot taken before any edit, and HasChange compares Var against it.
        OriginalVar = V.Clone
        ' Only VNom_Leave uses this collection, to reject a name that already exists.
        Vars = Vs
        Me.IsPrimary = IsPrimary
        Me.IsForeignKey = IsForeign
    End Sub

    Private Sub MyVariableCtrl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VType.Items.Clear()
        Dim s As String
        For Each s In [Enum].GetNames(GetType(MyVariable.TypeDeVariable))
            ' Datetime is left out of the choices offered.
            If s <> MyVariable.TypeDeVariable.Datetime.ToString Then
                VType.Items.Add(s)
            End If
        Next
        ' This is the type shown when Var is Nothing.
        VType.Text = "Numeric" ' au cas ou il y ait une erreur 
        If Var IsNot Nothing Then

            VNom.Text = Var.Nom
            VType.Text = Var.mType.ToString
            VLongueur.Value = Var.Longueur
            VFormat.Text = Var.mFormat
            VLabel.Text = Var.Label

            ' At load, only type C shows the length field, and every other type shows the format
            ' field instead.
            If Var.mType = TypeDeVariable.C Then
                VFormat.Visible = False
            Else
                VLongueur.Visible = False
            End If

        End If
        IsLock = False
    End Sub

    Public Function HasChange() As Boolean
        ' When the two are equal, the function ends without Return and yields False, the Boolean
        ' default.
        If Not Var.Equals(OriginalVar) Then Return True
    End Function

    Private Sub VType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VType.SelectedIndexChanged
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Dim Type As MyVariable.TypeDeVariable
        Try
            ' Parsing ignores case, and any failure, such as empty text, falls back to Numeric.
            Type = CInt(System.Enum.Parse(GetType(MyVariable.TypeDeVariable), VType.Text, True))
        Catch ex As Exception
            Type = MyVariable.TypeDeVariable.Numeric
        End Try
        ' Numeric types show the format field and all others the length field; the new type is
        ' stored in both cases.
        If MyVariable.IsTypeNumeric(Type) Then
            VLongueur.Visible = False
            VFormat.Visible = True
            Var.mType = Type
        Else
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = Type
        End If
    End Sub

    Private Sub VNom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VNom.Leave
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        ' The comparison ignores case, so typing prix over a stored PRIX leaves Var untouched.
        If VNom.Text.ToUpper = Var.Nom.ToUpper Then Exit Sub
        If Not MyVariable.IsValidNomVariable(VNom.Text) Then
            MsgBox("Nom de variable invalide", MsgBoxStyle.Information, "Structure")
            ' An invalid or duplicate name is rejected by restoring the stored name in the box.
            VNom.Text = Var.Nom
        ElseIf Vars.VariableExiste(VNom.Text) Then
            MsgBox("Le nom de variable existe déjà", MsgBoxStyle.Information, "Structure")
            VNom.Text = Var.Nom
        Else
            ' Names are always stored in upper case.
            Var.Nom = VNom.Text.ToUpper
        End If

    End Sub

    Private Sub VLabel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLabel.Leave
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Var.Label = VLabel.Text
    End Sub

    Private Sub VFormat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VFormat.Leave
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Var.mFormat = VFormat.Text
    End Sub


    Private Sub VLongueur_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VLongueur.ValueChanged
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        ' The Decimal value of the numeric control is converted to Integer.
        Var.Longueur = Convert.ToInt32(VLongueur.Value)
    End Sub

    Public Event Up(ByVal Sender As Object)
    Public Event Down(ByVal Sender As Object)

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Passing Me lets the handler tell which control raised the event.
        RaiseEvent Suppression(Me)
    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

        If Var Is Nothing Then Exit Sub
        ' The type is read from the combo text rather than from Var, so it follows the current
        ' selection.
        Dim Type As MyVariable.TypeDeVariable = MyVariable.GetTypeVariable(VType.Text)
        ' Key flags take priority over the type symbol, and dates and numerics draw the same
        ' symbol.
        If IsPrimary Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "PrimaryKey", True, New RectangleF(4, 4, 16, 16))
        ElseIf IsForeignKey Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "ForeignKey", True, New RectangleF(4, 4, 16, 16))
        ElseIf IsTypeDate(Type) Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        ElseIf IsTypeNumeric(Type) Then
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        Else
            ' Any type that is neither date nor numeric is set to C here, with the length field
            ' shown, on every repaint of the panel.
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = TypeDeVariable.C
            Selrazo.Config.Symboles.MySymbole.DrawMIS(e.Graphics, "Caractere", True, New RectangleF(4, 4, 16, 16))
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Button1 raises Down and Button3 raises Up, each with Me as sender.
        RaiseEvent Down(Me)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Up(Me)
    End Sub

    Public Event ChangePrimaryState(ByVal Sender As Object)
    Public Event ChangeForeignState(ByVal Sender As Object)
    Public Event ChangeDefaultState(ByVal Sender As Object)
    Public Event ChangeCheckConstraintState(ByVal Sender As Object)

End Class
End Namespace
