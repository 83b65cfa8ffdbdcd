' Edits one variable from a variable collection: its name, type, length, format and label. Edits
' take effect only through the constructor that receives the variable and its collection, because
' every edit handler exits when no variable is set. Load fills the type list and copies the
' variable into the fields while IsLock is still True, so change events raised during that fill
' write nothing back. After Load, each field writes to the variable when it changes or loses
' focus, and the delete, up and down buttons only raise events for the owner to handle.
Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Symboles

Namespace Formes
''' <summary>
''' Contrôle représentant une variable
''' </summary>
Public Class MyVariableCtrl
    Inherits System.Windows.Forms.UserControl
    Private Var As MyVariable
    Private Vars As MyVariables
    ''' <summary>
    ''' Starts True and is cleared only at the end of Load, so handlers fired while Load fills the
    ''' fields do nothing.
    ''' </summary>
    Private IsLock As Boolean = True
    Public Event Suppression(ByVal Sender As Object)
    Public Event Up(ByVal Sender As Object)
    Public Event Down(ByVal Sender As Object)
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub
    Public Sub New(ByVal V As MyVariable, ByVal Vs As MyVariables)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Var = V : Vars = Vs
    End Sub

    Private Sub MyVariableCtrl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        VType.Items.Clear()
        ' The list holds enum names so that VType.Text can be turned back into a type by
        ' GetTypeVariable; NonDefini is left out so it cannot be chosen.
        For Each typeV As String In System.Enum.GetNames(GetType(MyVariable.TypeDeVariable))
            If typeV = MyVariable.TypeDeVariable.NonDefini.ToString Then Continue For
            VType.Items.Add(typeV)
        Next
        VType.Text = MyVariable.TypeDeVariable.Numeric.ToString
        'Init Champs
        If Var IsNot Nothing Then
            VNom.Text = Var.Nom
            VType.Text = Var.mType.ToString
            ' A stored length of 0 shows as 1, and nothing is written back because IsLock is still
            ' set.
            VLongueur.Value = Math.Max(Var.Longueur, 1)
            VFormat.Text = Var.mFormat
            VLabel.Text = Var.Label
            ' Only type C shows the length field; every other type shows the format field.
            If Var.mType = Parseur.MyVariable.TypeDeVariable.C Then
                VFormat.Visible = False
            Else
                VLongueur.Visible = False
            End If
        End If
        IsLock = False
    End Sub

    Private Sub VType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VType.SelectedIndexChanged
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub

        ' Date and numeric types are kept as chosen; any other type is stored as C and switches to
        ' the length field.
        Dim type As MyVariable.TypeDeVariable = MyVariable.GetTypeVariable(VType.Text)
        If MyVariable.IsTypeDate(type) Then
            VLongueur.Visible = False
            VFormat.Visible = True
            Var.mType = type
        ElseIf MyVariable.IsTypeNumeric(type) Then
            VLongueur.Visible = False
            VFormat.Visible = True
            Var.mType = type
        Else
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = Parseur.MyVariable.TypeDeVariable.C
        End If

        ' Repaints the type icon drawn in Panel1_Paint.
        Panel1.Invalidate()
    End Sub

    Private Sub VNom_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VNom.Leave
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        ' Names are stored in uppercase, so a change of case alone is ignored.
        If VNom.Text.ToUpper = Var.Nom.ToUpper Then Exit Sub
        ' The name is checked for validity before duplicates; either failure shows a warning and
        ' restores the stored name.
        If Not MyVariable.IsValidNomVariable(VNom.Text) Then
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
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Var.Label = VLabel.Text
    End Sub

    Private Sub VFormat_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VFormat.Leave
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Var.mFormat = VFormat.Text
    End Sub

    Private Sub VLongueur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLongueur.ValueChanged
        If Var Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        Var.Longueur = Convert.ToInt32(VLongueur.Value)
    End Sub

    ''' <summary>
    ''' Removal is left to whoever handles Suppression; the control passes itself as sender.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RaiseEvent Suppression(Me)
    End Sub


    ''' <summary>
    ''' Draws a 16 by 16 icon at (4, 4). Date and numeric types share the "Numerique" symbol. Unlike
    ''' the edit handlers, this runs even while IsLock is set, and for any other type it also stores
    ''' C and shows the length field.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        If Var Is Nothing Then Exit Sub
        Dim type As MyVariable.TypeDeVariable = MyVariable.GetTypeVariable(VType.Text)
        If MyVariable.IsTypeDate(type) Then
            MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        ElseIf MyVariable.IsTypeNumeric(type) Then
            MySymbole.DrawMIS(e.Graphics, "Numerique", True, New RectangleF(4, 4, 16, 16))
        Else
            VLongueur.Visible = True
            VFormat.Visible = False
            Var.mType = Parseur.MyVariable.TypeDeVariable.C
            MySymbole.DrawMIS(e.Graphics, "Caractere", True, New RectangleF(4, 4, 16, 16))
        End If
    End Sub

    ''' <summary>
    ''' Button1 moves down and Button3 moves up, both only by raising events.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent Down(Me)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        RaiseEvent Up(Me)
    End Sub
End Class
End Namespace
