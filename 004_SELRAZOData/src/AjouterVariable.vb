' Collects one variable definition (name, type, format, label, length, default value and syntax
' text) in a dialog and checks it against an existing variable collection. A caller can prefill
' the controls with SetVariable, show the dialog, then read the result through GetVariable and
' GetSyntaxe. The dialog closes with OK only when Valide finds a valid, new name and, if the
' constructor demands it, some syntax text. The syntax text can be typed or produced by a nested
' AssistPHRASE dialog.
Imports Selrazo.Parseur
Public Class AjouterVariable
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle


    ''' <summary>
    ''' Collection used by Valide to reject names that already exist, and handed to AssistPHRASE.
    ''' </summary>
    Private mVs As MyVariables
    ''' <summary>
    ''' Set by the constructor; when True, OK also needs non-empty syntax text.
    ''' </summary>
    Private mIsSyntObligatoire As Boolean
    Public ChangeNom As Boolean = False
    Public ChangeFormat As Boolean = False
    Public ChangeLabel As Boolean = False
    Public ChangeLongueur As Boolean = False
    ''' <summary>
    ''' Rewritten from the type combo on every Valide call.
    ''' </summary>
    Public ChangeType As MyVariable.TypeDeVariable = Nothing
    Public ChangeSynt As Boolean = False

    ''' <summary>
    ''' The name is upper-cased here. Length is parsed only for type C, and CInt fails on
    ''' non-numeric text; Valide puts 64 into an empty length box for that type.
    ''' </summary>
    Public Function GetVariable() As MyVariable

        Dim V As New MyVariable

        With V

            .Nom = Nom.Text.ToUpper
            .mType = MyVariable.GetTypeVariable(VType.Text)
            .mFormat = F.Text
            .Label = Label.Text
            .Valeur = Defaut.Text
            If .mType = Selrazo.Parseur.MyVariable.TypeDeVariable.C Then
                .Longueur = CInt(L.Text)
            End If
        End With

        Return V

    End Function

    ''' <summary>
    ''' Length is written only for type C, so for other types L keeps whatever text it already had.
    ''' </summary>
    Public Sub SetVariable(ByVal V As MyVariable, ByVal Syntaxe As String)

        Nom.Text = V.Nom
        VType.Text = V.mType.ToString
        F.Text = V.mFormat
        Label.Text = V.Label

        If V.mType = MyVariable.TypeDeVariable.C Then
            L.Text = V.Longueur.ToString
        End If

        Defaut.Text = V.Valeur
        Synt.Text = Syntaxe

    End Sub

    Public Function HasSyntaxe() As Boolean
        If Synt.Text <> "" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For numeric types a declaration line is placed before the syntax, for example name X gives "
    ''' Declare X " plus the type text, " ;", a line break, then Synt. The name is taken as typed,
    ''' not upper-cased.
    ''' </summary>
    Public Function GetSyntaxe() As String
        If HasSyntaxe() Then
            If MyVariable.IsTypeNumeric(MyVariable.GetTypeVariable(VType.Text)) Then
                Return "  Declare " & Nom.Text & " " & VType.Text & " ;" & vbCrLf & Synt.Text
            Else
                Return Synt.Text
            End If
        Else
            Return ""
        End If
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Valide()

        ' On failure the dialog stays open; Valide has already shown the matching warning.
        If ChangeNom And (ChangeSynt Or Not mIsSyntObligatoire) Then
            Me.DialogResult = DialogResult.OK
        Else
            ' Saisie incorrecte
        End If

    End Sub

    Public Sub Valide()

        If MyVariable.IsValidNomVariable(Nom.Text) Then


            ' An existing name gives warning Data.16; an invalid name gives Data.17.
            If mVs.IsNouvelleVariable(Nom.Text) Then
                ChangeNom = True
            Else
                Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Data.16")
                ChangeNom = False
            End If

        Else
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Data.17")
            ChangeNom = False
        End If


        ChangeType = MyVariable.GetTypeVariable(VType.Text)

        ' The Change flags below, except ChangeSynt, are only ever set to True, so they stay set
        ' across repeated Valide calls; ChangeNom and ChangeSynt are recomputed each time.
        If Label.Text <> "" Then
            ChangeLabel = True
        End If


        If F.Text <> "" Then
            ChangeFormat = True
        End If

        ' The default 64 is written back into the box so GetVariable can parse it.
        If L.Text <> "" Then
            ChangeLongueur = True
        Else
            If ChangeType = MyVariable.TypeDeVariable.C Then
                L.Text = "64"
                ChangeLongueur = True
            End If
        End If

        If Synt.Text <> "" Then
            ChangeSynt = True
        Else
            ChangeSynt = False
        End If

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' The syntax box is replaced only when the assistant returns OK.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim A As New AssistPHRASE(mVs)
        If A.ShowDialog = DialogResult.OK Then
            Synt.Text = A.GetSyntaxe()
        End If
        A.Close()
        A.Dispose()
    End Sub

    Private Sub VType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VType.SelectedIndexChanged
        Dim T As Selrazo.Parseur.MyVariable.TypeDeVariable
        T = MyVariable.GetTypeVariable(VType.Text)
        ' Numeric types show the format box and hide the length box; other types do the reverse.
        If MyVariable.IsTypeNumeric(T) Then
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

    Private Sub AjouterVariable_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The type given before the dialog is shown ("Numeric" by default) is kept.
        Dim TypeDonne As String = VType.Text
        VType.Items.Clear()
        For Each S As String In System.Enum.GetNames(GetType(MyVariable.TypeDeVariable))
            ' Enum value 2 is left out of the choices.
            If S <> CType(2, MyVariable.TypeDeVariable).ToString Then
                VType.Items.Add(S)
            End If
        Next

        VType.Text = TypeDonne

    End Sub

    Public Sub New(ByVal Vs As MyVariables, ByVal IsSyntObligatoire As Boolean)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez un traitement d'initialisation après l'appel InitializeComponent()

        mVs = Vs
        mIsSyntObligatoire = IsSyntObligatoire
    End Sub
End Class
