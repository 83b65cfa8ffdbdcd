Namespace Formes.Configuration
''' <summary>
''' Shows a journal file (the program's log) in the editor part's journal view, with the colours
''' of the journal settings. A copy of the file is shown, so the program can go on writing to
''' the journal while the window is open.
''' </summary>
Public Class MyJournal
    Inherits System.Windows.Forms.Form

    Private WithEvents mLog As Global.SELRAZO.Editeur.LogControl
    Private mFichier As String

    Public Sub New(ByVal Fichier As String)
        MyBase.New()
        mFichier = Fichier
        Me.Text = "Journal - " & IO.Path.GetFileName(Fichier)
        Me.Size = New System.Drawing.Size(720, 480)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        mLog = New Global.SELRAZO.Editeur.LogControl
        mLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(mLog)
    End Sub

    Private Sub MyJournal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IO.File.Exists(mFichier) Then Exit Sub
        Dim Copie As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_tmplog", ".log")
        IO.File.Copy(mFichier, Copie, True)
        mLog.OuvreJOURNAL(Copie, True)
    End Sub
End Class
End Namespace
