' Dialog for editing a variable's name, label, type, format and length. The constructor picks the
' variable, Load fills the controls from it, and the OK button runs Valide, which compares each
' field with the variable and sets the public Change flags and ChangeType without altering the
' variable itself.
Imports Selrazo.Parseur.MyVariable.TypeDeVariable
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Public Class ProprietesVariable
    Dim mV As MyVariable
    Dim mVs As MyVariables
    Public ChangeNom As Boolean = False
    Public ChangeFormat As Boolean = False
    Public ChangeLabel As Boolean = False
    Public ChangeLongueur As Boolean = False
    Public ChangeType As MyVariable.TypeDeVariable = Nothing
    Sub New(ByVal V As MyVariable, ByVal Vs As MyVariables)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mV = V
        mVs = Vs
        ' When no variable is given, the first one whose Nom is empty is edited instead; if there
        ' is none, mV stays Nothing, Load keeps the defaults and Valide does nothing.
        If mV Is Nothing And Not mVs Is Nothing Then
            For i As Integer = 0 To mVs.Count - 1
                Dim x As MyVariable = mVs.Item(i)
                If x.Nom = "" Then
                    mV = x
                    Exit For
                End If
            Next
        End If
    End Sub

#Region "programmes"

    Private Sub ProprietesVariable_Load(ByVal sender As Object, ByVal e2 As System.EventArgs) Handles MyBase.Load
        Vtype.Items.Clear()
        For Each SaisieVar As String In System.Enum.GetNames(GetType(MyVariable.TypeDeVariable))
            ' NonDefini is left out so only a defined type can be chosen; Numeric is preselected
            ' when no variable is loaded.
            If SaisieVar = MyVariable.TypeDeVariable.NonDefini.ToString Then Continue For
            Vtype.Items.Add(SaisieVar)
        Next
        Vtype.Text = "Numeric"


        If mV IsNot Nothing Then
            Text = "Propriétés de la variable : " & mV.Nom.ToUpper
            Nom.Text = mV.Nom
            Label.Text = mV.Label
            Vtype.Text = mV.mType.ToString
            F.Text = mV.mFormat
            ' Length is loaded only for non-numeric types, the same case in which
            ' VType_SelectedIndexChanged shows L.
            If Not MyVariable.IsTypeNumeric(mV.mType) Then
                L.Value = mV.Longueur
            End If
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        valide()
        DialogResult = DialogResult.OK
    End Sub
    Private Sub Valide()
        If mV Is Nothing Then Exit Sub
        'controle de la variable
        If Nom.Text <> mV.Nom Then
            ' A name that is invalid or already used in mVs only produces a warning; ChangeNom
            ' stays False, yet the dialog still closes with OK.
            If Not MyVariable.IsValidNomVariable(Nom.Text) Then
                LANGMESSAGES.GetAvertissement("Data.17")
            Else
                If mVs.IsNouvelleVariable(Nom.Text) Then
                    ChangeNom = True
                Else
                    LANGMESSAGES.GetAvertissement("Data.16")
                End If
            End If
        End If
        If Label.Text <> mV.Label Then
            ChangeLabel = True
        End If
        If F.Text <> mV.mFormat Then
            ChangeFormat = True
        End If
        If Vtype.Text <> mV.mType.ToString Then
            'Change de type - Change les fonctions à utiliser
            ChangeType = MyVariable.GetTypeVariable(Vtype.Text)
        End If
        ' Length is flagged only when the selected type text is "C", either because the type
        ' switched to it or because L differs from the stored length.
        If Vtype.Text = "C" Then
            If Vtype.Text <> mV.mType.ToString Then
                ChangeLongueur = True
            ElseIf L.Value <> mV.Longueur Then
                ChangeLongueur = True
            End If
        End If
    End Sub

    Private Sub VType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VType.SelectedIndexChanged
        ' Numeric types show the format field and hide the length; any other type does the
        ' reverse.
        If MyVariable.IsTypeNumeric(MyVariable.GetTypeVariable(VType.Text)) Then
            L.Visible = False
            Label4.Visible = False
            F.Visible = True
            Label3.Visible = True
        Else
            L.Visible = True
            Label4.Visible = True
            F.Visible = False
            Label3.Visible = False
        End If
    End Sub

#End Region

End Class
