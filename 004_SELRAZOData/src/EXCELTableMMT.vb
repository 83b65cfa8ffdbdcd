' Lets the user name an output file, either by typing it in Nom or through a save dialog whose
' filter follows ExtensionFichier. Each edit to Nom raises OKForSuivant or NotOKForSuivant,
' depending on IsOKForSuivant.
Imports Selrazo.Config
Public Class EXCELTableMMT
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()

    Public Sub New()

        ' Cet appel est nécessaire au concepteur.
        InitializeComponent()
        ' This must come before the next line, because a control without this style rejects a
        ' transparent BackColor.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub
    Private Sub EXCELTableMMT_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub


    Friend ReadOnly Property IsOKForSuivant() As Boolean
        Get
            ' Nothing compares equal to an empty string here, so an empty box falls through and
            ' the getter returns the default False.
            If Not Me.Nom.Text = Nothing Then Return True
        End Get
    End Property
    Dim mType As String = "selrazo"
    Public Property ExtensionFichier() As String
        Get
            Return mType
        End Get
        Set(ByVal value As String)
            ' Lowered so the comparisons below ignore case. For values other than "selrazo" and "",
            ' the title stays as it is.
            mType = value.ToLower()
            If mType = "selrazo" Then
                Titre.Text = "Table Cynorel en sortie (.selrazo)"
            ElseIf mType = "" Then
                Titre.Text = "Prefix des fichiers"
            End If
        End Set
    End Property

    Private Sub Nom_TextChanged(sender As Object, e As System.EventArgs) Handles Nom.TextChanged
        If IsOKForSuivant Then
            RaiseEvent OKForSuivant()
        Else
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim t As New Windows.Forms.Librairies.SaveFile
        ' Other types, such as "csv", match no branch, and Filter is not set here.
        If mType = "" Then
            t.Filter = "Fichier (*.*)|*.*"
        ElseIf mType = "selrazo" Then
            t.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        ElseIf mType = "xls" Or mType = "xlsx" Then
            t.Filter = "Fichier Excel (*.xls;*.xlsx)|*.xls;*.xlsx"
        End If

        If t.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Setting Text runs Nom_TextChanged, so a chosen file also raises the OK event.
            Nom.Text = Get_Librairie_Dot_Nom_FromFile(t.FileName)
        End If
    End Sub

End Class
