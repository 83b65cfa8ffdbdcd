' Edits one MyVariable through a row of fields: name, type, length, format and label. The
' constructor keeps a clone of the variable as it arrived. Load fills the fields while IsLock
' blocks the change handlers, and after that each field's Leave or change handler writes back into
' Var. HasChange compares Var with the clone, and the three buttons only raise events.
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Symboles

Namespace Formes.Variables
Public Class MyVariableCtrl

    Public Var As MyVariable
    Public OriginalVar As MyVariable
    Private Vars As MyVariables
    ''' <summary>
    ''' Stays True until Load has filled the fields, so the change events raised while filling them
    ''' do not write values back into Var.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    Public Sub New(ByVal V As MyVariable, ByVal Vs As MyVariables)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Var = V
        ' This snapshot is taken before any edit, and HasChange compares against it.
        OriginalVar = V.Clone
        Vars = Vs
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    Public Event Suppression(ByVal Sender)
    Public Event Up(ByVal Sender)
    Public Event Down(ByVal Sender)
    Private Sub MyVariableCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VType.Items.Clear()
        ' Every TypeDeVariable name except NonDefini becomes a choice. Numeric is preselected when
        ' no variable was given.
        For Each s As String In [Enum].GetNames(GetType(MyVariable.TypeDeVariable))
            If s <> MyVariable.TypeDeVariable.NonDefini.ToString Then VType.Items.Add(s)
        Next
        VType.Text = MyVariable.TypeDeVariable.Numeric.ToString
        If Var IsNot Nothing Then
            VNom.Text = Var.Nom
            VType.Text = Var.mType.ToString
            ' The length box never shows less than 1, so a stored 0 is shown as 1. Var keeps 0
            ' because IsLock is still set.
            VLongueur.Value = Math.Max(Var.Longueur, 1)
            VFormat.Text = Var.mFormat
            VLabel.Text = Var.Label
            ' Character variables show length and hide format; every other type shows format and
            ' hides length.
            If Var.mType = MyVariable.TypeDeVariable.C Then
                VFormat.Visible = False
            Else
                VLongueur.Visible = False
            End If
        End If
        IsLock = False
    End Sub
    ''' <summary>
    ''' When Var equals the snapshot, no Return runs, so the function gives its default value,
    ''' False.
    ''' </summary>
    Public Function HasChange() As Boolean
        If Var.Equals(OriginalVar) = False Then
            Return True
        End If
    End Function
    Private Sub VType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VType.SelectedIndexChanged
        If Var Is Nothing Then
            Exit Sub
        End If
        If IsLock Then Exit Sub
        Dim Type As MyVariable.TypeDeVariable
        ' Date and numeric types are stored as chosen, and anything else is stored as C. The panel
        ' is then repainted so its symbol follows the type.
        Type = MyVariable.GetTypeVariable(VType.Text)
        If MyVariable.IsTypeDate(Type) Then
            VLongueur.Visible = False
            VFormat.Visible = True
            Var.mType = Type
        ElseIf MyVariable.IsTypeNumeric(Type) Then
            VLongueur.Visible = False
            VFormat.Visible = True
            Var.mType = Type
        Else
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = MyVariable.TypeDeVariable.C
        End If
        Panel1.Invalidate()
    End Sub

    Private Sub VNom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VNom.Leave
        If Var Is Nothing Then
            Exit Sub
        End If
        If IsLock Then Exit Sub
        ' A change of case alone is ignored. Otherwise the name must pass validation and be absent
        ' from Vars, or a warning is shown and the old name restored. Accepted names are stored in
        ' upper case.
        If VNom.Text.ToUpper = Var.Nom.ToUpper Then Exit Sub
        If MyVariable.IsValidNomVariable(VNom.Text) = False Then
            LANGMESSAGES.GetAvertissement("Data.17")
            VNom.Text = Var.Nom
            Exit Sub
        End If
        If Vars.VariableExiste(VNom.Text) Then
            LANGMESSAGES.GetAvertissement("Data.16")
            VNom.Text = Var.Nom
            Exit Sub
        End If
        Var.Nom = VNom.Text.ToUpper
    End Sub

    Private Sub VLabel_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLabel.Leave
        If Var Is Nothing Then
            Exit Sub
        End If
        If IsLock Then Exit Sub
        Var.Label = VLabel.Text
    End Sub

    Private Sub VFormat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VFormat.Leave
        If Var Is Nothing Then
            Exit Sub
        End If
        If IsLock Then Exit Sub
        Var.mFormat = VFormat.Text
    End Sub

    Private Sub VLongueur_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VLongueur.ValueChanged
        If Var Is Nothing Then
            Exit Sub
        End If
        If IsLock Then Exit Sub
        Var.Longueur = VLongueur.Value
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The control passes itself as sender so a handler knows which row raised the event.
        RaiseEvent Suppression(Me)
    End Sub

    ''' <summary>
    ''' The symbol comes from the combo text rather than Var. For a type that is neither date nor
    ''' numeric, this also applies the character layout and sets Var to C, even while IsLock is set.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        If Var Is Nothing Then
            Exit Sub
        End If
        Dim Type As MyVariable.TypeDeVariable
        Type = MyVariable.GetTypeVariable(VType.Text)
        If MyVariable.IsTypeDate(Type) Then
            MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        ElseIf MyVariable.IsTypeNumeric(Type) Then
            MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        Else
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = MyVariable.TypeDeVariable.C
            MySymbole.DrawMIS(e.Graphics, "Caractere", True, New RectangleF(4, 4, 16, 16))
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent Down(Me)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Up(Me)
    End Sub

End Class
End Namespace
