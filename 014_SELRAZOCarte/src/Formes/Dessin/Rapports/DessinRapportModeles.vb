' Lists the .rapp report files of a chosen folder, previews the selected one and hands its path
' back to the caller. On load the folder comes from configuration, the sample U is filled once and
' the list is built. Each selection runs OuvreRapport, which loads the report, applies U through
' SetStat and draws it into the bitmap mB, which Dispo's Paint handler then copies. The fields
' mSelRapp and mB are shared by all handlers and are disposed before each rebuild.
Namespace Formes.Dessin.Rapports
''' <summary>Classe définissant les rapports statistiques</summary>
Partial Public Class DessinRapportModeles
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Dim mSelRapp As Selrazo.Carte.Couches.Rapports.MyRapportStatistique
    ''' <summary>
    ''' Upper bound 1000 gives 1001 values, filled once at load so every report is previewed on the
    ''' same sample.
    ''' </summary>
    Dim U(1000) As Double
    Dim mB As System.Drawing.Bitmap
    Friend Fichier As String

    Private Sub DessinRapportModeles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Rep.Text = Selrazo.Config.Déclarations.CONFIG.GENERAL.mLibs("SOURCES")
        For i As Integer = 0 To U.Length - 1
            ' Each entry comes from RanNor(0, 1).
            U(i) = Selrazo.Parseur.Fonctions.FonctionsDivers.RanNor(0, 1)
        Next
        ReinitListe()
    End Sub

    Private Sub ReinitListe()
        Dim Repertoire As String = Rep.Text
        If Not mSelRapp Is Nothing Then
            mSelRapp.Dispose()
            mSelRapp = Nothing
        End If
        ' The preview belongs to the previous folder, so it is dropped until a report is opened
        ' again.
        If Not mB Is Nothing Then mB.Dispose()
        mB = Nothing
        Dim D As New System.IO.DirectoryInfo(Repertoire)
        Dim ListeFichiers() As System.IO.FileInfo
        ListeFichiers = D.GetFiles("*.rapp")

        ListeGR.Items.Clear()
        For i As Integer = 0 To ListeFichiers.Length - 1
            ' Only the name without its extension is shown, e.g. "Ventes.rapp" becomes "Ventes";
            ' OuvreRapport and Button1_Click add ".rapp" back.
            ListeGR.Items.Add(ListeFichiers(i).Name.Substring(0, ListeFichiers(i).Name.LastIndexOf(".")))
        Next
        If ListeGR.Items.Count > 0 Then
            ListeGR.Text = ListeGR.Items(0)
        Else
            ListeGR.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' The chosen model is loaded and drawn, on the sample U, into the preview bitmap mB.
    ''' </summary>
    Private Sub OuvreRapport()
        If Not mSelRapp Is Nothing Then mSelRapp.Dispose()
        mSelRapp = Nothing
        If Not mB Is Nothing Then mB.Dispose()
        mB = Nothing
        Dim F As String = System.IO.Path.Combine(Rep.Text, ListeGR.Text & ".rapp")
        If Not System.IO.File.Exists(F) Then Exit Sub
        mSelRapp = Selrazo.Carte.Serialisation.MyOuverture.LoadRAPPORT(F)
        If mSelRapp Is Nothing Then Exit Sub
        mSelRapp.SetStat(U)
        ' Integer division centres the report, e.g. a 400×300 Dispo gives (200, 150).
        mSelRapp.Position = New Point(Dispo.Width \ 2, Dispo.Height \ 2)
        ' The bitmap takes Dispo's size at this moment, so later resizing does not redraw it.
        mB = New System.Drawing.Bitmap(Dispo.Width, Dispo.Height)
        Dim g As Graphics = Graphics.FromImage(mB)
        mSelRapp.Draw(g)
        g.Dispose()
    End Sub

    Private Sub Dispo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Dispo.Paint
        ' Nothing is painted while no report is loaded.
        If Not mB Is Nothing Then
            e.Graphics.DrawImage(mB, 0, 0)
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        FD.SelectedPath = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs("SOURCES")
        Dim RepResultat As System.Windows.Forms.DialogResult
        RepResultat = FD.ShowDialog()
        ' Cancelling keeps the current folder and list.
        If FD.SelectedPath <> "" And RepResultat = System.Windows.Forms.DialogResult.OK Then
            Rep.Text = FD.SelectedPath
            ReinitListe()
        End If
        Dispo.Invalidate()
    End Sub

    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        OuvreRapport()
        Dispo.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mB Is Nothing Then mB.Dispose()
        mB = Nothing
        If Not mSelRapp Is Nothing Then mSelRapp.Dispose()
        ' The file is checked again at confirmation; if it is missing, a message is shown and the
        ' dialog stays open.
        If System.IO.File.Exists(Rep.Text + "\" + ListeGR.Text + ".rapp") Then
            Fichier = Rep.Text + "\" + ListeGR.Text + ".rapp"
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Le rapport sélectionné n'existe pas.", MsgBoxStyle.Information, "Rapport statistique")
        End If

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If Not mB Is Nothing Then mB.Dispose()
        If Not mSelRapp Is Nothing Then mSelRapp.Dispose()
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
