' Lets the user pick or type a .selrazo file path. Every change to Base raises exactly one of the
' two events, depending on whether the resolved path exists with that extension, and Fichier
' returns that path only while the check passes.
Imports Selrazo.Config.Déclarations

Public Class MMTOuvre
    Public Event OKForSuivant()
    Public Event NotOKForSuivant()

    Sub New ()
        InitializeComponent()
        ' The style must be enabled before assigning Color.Transparent, which WinForms otherwise
        ' rejects.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim o As New Selrazo.Windows.Forms.Librairies.OpenFile
        o.Filter = Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
        If o.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Assigning Base.Text fires Base_TextChanged, so a chosen file is validated at once.
            Base.Text = (Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(o.FileName))
        End If
    End Sub

    Private Sub Base_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Base.TextChanged
        If Me.IsFichierSELRAZO Then RaiseEvent OKForSuivant() Else RaiseEvent NotOKForSuivant()
    End Sub
    Public Property Fichier() As String
        Get
            If Me.IsFichierSELRAZO Then
                Return Selrazo.Config.Fonctions.RenvoiFichier(Me.Base.Text, ".selrazo", False)
            Else
                ' Callers get Nothing for a missing or non-.selrazo path.
                Return Nothing
            End If
        End Get
        Set(ByVal value As String)
            ' This also triggers validation through Base_TextChanged.
            Me.Base.Text = value
        End Set
    End Property
    Function IsFichierSELRAZO() As Boolean
        If System.IO.File.Exists(Config.Fonctions.RenvoiFichier(Me.Base.Text, ".selrazo", False)) Then
            Dim fis As New IO.FileInfo(Config.Fonctions.RenvoiFichier(Me.Base.Text, ".selrazo", False))
            ' Case-insensitive, so ".SELRAZO" and ".selrazo" both pass.
            If fis.Extension.ToUpper = ".SELRAZO" Then Return True
        End If
        Return False
    End Function
End Class
