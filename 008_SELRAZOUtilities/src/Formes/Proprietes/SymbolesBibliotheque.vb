' A dialog for browsing a named symbol library. It looks up the library name in Path to find a
' folder, lists that folder's .mis files by name without their extension, and previews the
' selected symbol on panel P. Picking a list entry loads mSymbol from its file, and the paint
' handler draws whatever mSymbol holds. The Edit, New and bitmap export buttons open other
' dialogs; the OK and Close buttons only set the dialog result, so the caller reads mSymbol after
' OK.
Imports Selrazo.Config.Fonctions
Imports Selrazo.Windows.Forms

Imports Selrazo.Config.Déclarations
Imports System.IO

Namespace Formes.Proprietes
Public Class SymbolesBibliotheque
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The symbol shown in the preview. It is cleared on each successful reload of the library and
    ''' replaced each time a file is opened.
    ''' </summary>
    Public mSymbol As Symboles.MySymbole

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        Path.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        ' The field holds a library name, which a folder is not: it opens on the symbols' library.
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Path.Text) Then Path.Text = "SYMBOLES"

    End Sub

    Private Sub SymbolesBibliotheque_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ChargeBibliotheque()
    End Sub

    ''' <summary>
    ''' Does nothing when the name is not a known library or its folder is missing, so the list and
    ''' preview keep their previous contents.
    ''' </summary>
    Private Sub ChargeBibliotheque()
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Path.Text) Then
            Dim dir As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(Path.Text)
            If Directory.Exists(dir) Then
                mSymbol = Nothing
                LSymboles.Items.Clear()
                Dim info As New DirectoryInfo(dir)
                Dim liste() As FileInfo = info.GetFiles("*.mis")
                For Each i As FileInfo In liste
                    ' Cuts the name at its last dot, so "valve.mis" becomes "valve".
                    LSymboles.Items.Add(i.Name.Substring(0, i.Name.LastIndexOf(".")))
                Next
                ' With no files, P is repainted at once because mSymbol is now Nothing and the old
                ' drawing must disappear.
                If LSymboles.Items.Count > 0 Then
                    LSymboles.Text = LSymboles.Items(0)
                Else
                    P.Invalidate()
                End If
            End If
        End If
    End Sub

    Private Sub Path_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Path.TextChanged
        ' Reloads only when the typed text matches a library name, so a half-typed name leaves the
        ' current list in place.
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Path.Text) Then
            ChargeBibliotheque()
        End If
    End Sub

    Private Sub ButtonSymbole_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSymbole.Click
        Dim dir As String
        Dim abrir As New Librairies.OpenFile
        dir = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(Path.Text)
        If Directory.Exists(dir) Then
            abrir.InitialDirectory = dir
        End If
        If abrir.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Path.Text = abrir.InitialLibrairie
            ChargeBibliotheque()
        End If
    End Sub

    Private Sub LSymboles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LSymboles.SelectedIndexChanged
        ' The file is named from the library, the symbol and the extension joined by dots. If it
        ' does not exist, mSymbol keeps the previous symbol, but P is still repainted.
        Dim symbole As String = RenvoiFichier(Path.Text & "." & LSymboles.Text & ".mis", ".selrazo", False)
        If File.Exists(symbole) Then
            mSymbol = Symboles.MySymbole.Open(symbole)
        End If
        P.Invalidate()
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If Not mSymbol Is Nothing Then
            mSymbol.Draw(e.Graphics, New RectangleF(0, 0, P.Width, P.Height), Drawing2D.SmoothingMode.HighQuality)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim symbole As String = RenvoiFichier(Path.Text & "." & LSymboles.Text & ".mis", ".selrazo", False)
        If File.Exists(symbole) Then
            Dim edit As New SymboleProprietes(mSymbol)
            If edit.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' After the editor returns OK, the symbol is reread from disk so the preview shows
                ' the saved changes.
                mSymbol = Symboles.MySymbole.Open(symbole)
                P.Invalidate()
            End If
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim edit As New SymboleProprietes()
        edit.ShowDialog()
        ' Reloads whatever the result of the dialog, so a newly saved symbol shows up in the list.
        ChargeBibliotheque()
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        If Not mSymbol Is Nothing Then
            Dim edit As New SymboleExportBMP(mSymbol)
            edit.ShowDialog()
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes the modal form; the caller then reads mSymbol.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
