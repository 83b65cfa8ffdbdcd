Imports System.IO, SELRAZO.Config

Public Class MMTOuvre
    Inherits System.Windows.Forms.UserControl


    Public Sub New()
        MyBase.New()
        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = Color.Transparent
    End Sub

    Public Event OKForSuivant()
    Public Event NotOKForSuivant()


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim openDB As New Windows.Forms.Librairies.OpenFile()
        openDB.InitialDirectory = Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        openDB.Filter = "Table Cynorel (*.selrazo)|*.selrazo"
        If (openDB.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Base.Text = openDB.FileName
        End If
    End Sub

    ''' <summary>
    ''' Ends without a Return when the file is missing or has another extension, so Visual Basic
    ''' returns False. The extension check ignores case: "a.Selrazo" passes.
    ''' </summary>
    Function IsFichierSELRAZO() As Boolean
        If FILE.Exists(Base.Text) Then
            Dim F As New IO.FileInfo(Base.Text)
            If F.Extension.ToUpper = ".SELRAZO" Then
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Runs on every keystroke, so the wizard always gets exactly one of the two events per change.
    ''' </summary>
    Private Sub Base_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Base.TextChanged
        If IsFichierSELRAZO() Then
            RaiseEvent OKForSuivant()
        Else
            RaiseEvent NotOKForSuivant()
        End If
    End Sub

    ''' <summary>
    ''' Get returns Nothing unless the path names an existing .selrazo file. Set goes through Base.Text,
    ''' so it also raises one of the two events.
    ''' </summary>
    Property Fichier() As String
        Get
            If IsFichierSELRAZO() Then
                Return Base.Text
            End If
        End Get
        Set(ByVal sValeur As String)
            Base.Text = sValeur
        End Set
    End Property


End Class
