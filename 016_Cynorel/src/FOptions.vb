' Shows the general configuration in an options dialog and writes any edits back. On load, the
' controls are filled from the shared CONFIG.GENERAL object. Two buttons let the user pick an
' auto-run .mat program or change the data folder. On confirmation, the edited values are copied
' back into CONFIG.GENERAL and saved through MyCONFIG. Cancelling only closes the dialog, so edits
' made in the controls are discarded.
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Configuration

Public Class FOptions
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Handles"
    Private Sub FOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim S As String
        ' Clearing first keeps repeated loads from duplicating entries.
        Pilote.Items.Clear()
        ' The provider choices are the enum's member names, so the list always matches
        ' ProviderEnum.
        For Each S In [Enum].GetNames(GetType(Selrazo.Data.Declarations.ProviderEnum))
            Pilote.Items.Add(S)
        Next
        AutoFile.Text = CONFIG.GENERAL.AutoExec
        ConfigFile.Text = IO.Path.Combine(CONFIG.GENERAL.mAppRacine, "Config.dat")
        Pilote.Text = CONFIG.GENERAL.mSQLParms.Provider
        Base.Text = CONFIG.GENERAL.mSQLParms.Base
        User.Text = CONFIG.GENERAL.mSQLParms.User
        PWD.Text = CONFIG.GENERAL.mSQLParms.Pwd
        Serveur.Text = CONFIG.GENERAL.mSQLParms.Server
        ConnStr.Text = CONFIG.GENERAL.mSQLParms.ConnexionString
    End Sub

    ''' <summary>
    ''' "Parcourir" beside the configuration file: the data folder that holds it, with its libraries
    ''' and databases, is changed in ChangeDataPath.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim F As New ChangeDataPath
        F.ShowDialog()
        ' Rebuilt whatever the dialog returned, because ChangeDataPath may have moved mAppRacine.
        ConfigFile.Text = IO.Path.Combine(CONFIG.GENERAL.mAppRacine, "Config.dat")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim O As New Selrazo.Windows.Forms.Librairies.OpenFile
        ' Browsing starts in the current data folder.
        O.InitialDirectory = CONFIG.GENERAL.mAppRacine
        O.Filter = "Programme MatheMatrice (*.mat)|*.mat"
        If O.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            AutoFile.Text = O.FileName
        End If
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Champs.Maman.SauveParametresFenetres()
        CONFIG.GENERAL.AutoExec = AutoFile.Text
        CONFIG.GENERAL.Provider = Pilote.Text
        CONFIG.GENERAL.Base = Base.Text
        CONFIG.GENERAL.User = User.Text
        CONFIG.GENERAL.PassWord = PWD.Text
        CONFIG.GENERAL.Server = Serveur.Text
        CONFIG.GENERAL.ConnexionString = ConnStr.Text
        ' Saving happens only after every field is assigned, so the stored file gets the full set.
        MyCONFIG.Save()
        Me.Close()
    End Sub

    Private Sub Annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Nothing is written back to the configuration here.
        Me.Close()
    End Sub
#End Region

End Class
