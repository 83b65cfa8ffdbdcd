' Edits the proxy settings in a dialog built entirely in code. The constructor lays out three
' labelled boxes and two buttons, and Load fills the boxes from the shared general settings. OK
' checks the address, then writes all three values back and saves the settings. Annuler closes
' with Cancel through its own DialogResult and changes nothing; Enter and Escape go to OK and
' Annuler.
Namespace Formes.Configuration
''' <summary>
''' The proxy used for the web tiles and downloads: address, user and password, kept in the
''' general settings (CONFIG.GENERAL.mInternet) and saved with them on OK. An empty address means
''' a direct connection.
''' </summary>
Public Class ProxyInternet
    Inherits System.Windows.Forms.Form

    Private Adresse As New System.Windows.Forms.TextBox
    Private Utilisateur As New System.Windows.Forms.TextBox
    Private MotDePasse As New System.Windows.Forms.TextBox
    Private WithEvents OK As New System.Windows.Forms.Button
    Private WithEvents Annuler As New System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        Me.Text = "Proxy Internet"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ClientSize = New System.Drawing.Size(360, 150)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        ' Rows are 34 pixels apart (10, 44, 78) and each box is 20 high, so the last row ends at
        ' 98 and the buttons at 116 clear it.
        AjouteLigne("Adresse du proxy (http://hôte:port)", Adresse, 10)
        AjouteLigne("Utilisateur", Utilisateur, 44)
        AjouteLigne("Mot de passe", MotDePasse, 78)
        MotDePasse.UseSystemPasswordChar = True
        OK.Text = "OK"
        OK.Location = New System.Drawing.Point(188, 116)
        OK.Size = New System.Drawing.Size(80, 24)
        Annuler.Text = "Annuler"
        Annuler.Location = New System.Drawing.Point(272, 116)
        Annuler.Size = New System.Drawing.Size(80, 24)
        Annuler.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Controls.Add(OK)
        Me.Controls.Add(Annuler)
        ' OK has no DialogResult of its own, so the dialog stays open when OK_Click refuses the
        ' address; OK_Click sets the result itself, only after saving.
        Me.AcceptButton = OK
        Me.CancelButton = Annuler
    End Sub

    ''' <summary>
    ''' The label sits 3 pixels lower than its box so their text lines up. The box spans x 160 to
    ''' 352, which leaves an 8-pixel margin in the 360-wide client area.
    ''' </summary>
    Private Sub AjouteLigne(ByVal Libelle As String, ByVal Boite As System.Windows.Forms.TextBox, ByVal Y As Integer)
        Dim L As New System.Windows.Forms.Label
        L.Text = Libelle
        L.Location = New System.Drawing.Point(8, Y + 3)
        L.Size = New System.Drawing.Size(150, 16)
        Boite.Location = New System.Drawing.Point(160, Y)
        Boite.Size = New System.Drawing.Size(192, 20)
        Me.Controls.Add(L)
        Me.Controls.Add(Boite)
    End Sub

    Private Sub ProxyInternet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With Selrazo.Config.Déclarations.CONFIG.GENERAL.mInternet
            ' If() shows a setting that is Nothing as an empty box.
            Adresse.Text = If(.ProxyAddress, "")
            Utilisateur.Text = If(.User, "")
            MotDePasse.Text = If(.PassWord, "")
        End With
    End Sub

    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim Texte As String = Adresse.Text.Trim
        If Texte <> "" AndAlso Not Uri.IsWellFormedUriString(If(Texte.Contains("://"), Texte, "http://" & Texte), UriKind.Absolute) Then
            System.Windows.Forms.MessageBox.Show("L'adresse du proxy n'est pas valide.", Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The address is stored trimmed, while the user and password are kept exactly as typed.
        ' All three are written before Save, so they are saved together.
        Selrazo.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Texte
        Selrazo.Config.Déclarations.CONFIG.GENERAL.mInternet.User = Utilisateur.Text
        Selrazo.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord = MotDePasse.Text
        Selrazo.Config.Configuration.MyCONFIG.Save()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
End Class
End Namespace
