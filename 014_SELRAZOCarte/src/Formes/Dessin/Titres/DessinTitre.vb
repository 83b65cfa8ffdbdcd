' Edits a title in a dialog, working on a clone of the title handed to the constructor and
' exposing it as mTitre. LoadTitre copies the title's anchor, text, centre and size into the
' controls. The change handlers write control edits back to mTitre. IsLock stops those handlers
' from firing while LoadTitre fills the controls. Text can come from an XML title or a plain text
' file, the title can be saved as XML, and a preview panel draws a further clone.
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Formes.Dessin.Carte
Imports System.IO
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Carte.Couches.Titres

Namespace Formes.Dessin.Titres
Public Class DessinTitre
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Every handler below reads and writes this clone, not the constructor's argument.
    ''' </summary>
    Public mTitre As MyTitre2

#Region "Création"
    Public Sub New(ByVal Ts As MyTitre2)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Ts Is Nothing Then mTitre = Ts.Clone
    End Sub
#End Region
    ''' <summary>
    ''' Starts True so that change events raised while the form is built do nothing until LoadTitre
    ''' first clears it.
    ''' </summary>
    Private IsLock As Boolean = True

    Private Sub DessinTitres_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TAncre.Items.Clear()
        ' The anchor list holds the enum names, so its Text can be parsed back to the enum value
        ' in CL_SelectedIndexChanged.
        For Each s As String In System.Enum.GetNames(GetType(AncreEnum))
            TAncre.Items.Add(s)
        Next
        LoadTitre()
    End Sub
    Private Sub LoadTitre()
        IsLock = True
        TAncre.Text = mTitre.Ancre.ToString
        Libelle.Text = mTitre.mT.mMacroTexte
        Button2.Text = mTitre.mT.mMacroTexte
        Button2.Texte = mTitre.mT
        Button2.Invalidate()
        ' The offset boxes show the centre, not the corner: X=100 and Width=40 give OffsetX=120.
        OffsetX.Value = CDec(mTitre.mBounds.X + mTitre.mBounds.Width / 2)
        OffsetY.Value = CDec(mTitre.mBounds.Y + mTitre.mBounds.Height / 2)
        Largeur.Value = CDec(mTitre.mBounds.Width)
        Hauteur.Value = CDec(mTitre.mBounds.Height)
        P.Invalidate()
        IsLock = False
    End Sub


    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Libelle is refreshed only when SetProprietes returns True; because IsLock is False here,
        ' this also runs Libelle_TextChanged, which writes the same text back.
        If mTitre.mT.SetProprietes(True, True) Then
            Libelle.Text = mTitre.mT.mMacroTexte
            P.Invalidate()
        End If
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        If IsLock Then Return
        ' The text typed in the top box is the title's.
        mTitre.mT.MacroTexte = Libelle.Text
        P.Invalidate()
    End Sub

    Private Sub Button14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreXML()
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreTXT()
    End Sub


    Friend Sub OuvreXML()
        Dim dlg As New Librairies.OpenFile
        dlg.Filter = "Titre Cynorel (*.xml)|*.xml"
        Dim d As System.Windows.Forms.DialogResult = dlg.ShowDialog
        If d = System.Windows.Forms.DialogResult.OK Then
            Dim T As New MyTitre2
            T.SetOpenXML(dlg.FileName)
            ' The file is read into a separate title, and its properties are then copied into
            ' mTitre so the existing instance is kept.
            mTitre.GetProprietesFrom(T)
            LoadTitre()
        End If
    End Sub

    Friend Sub OuvreTXT()
        Dim dlg As New Librairies.OpenFile
        dlg.Filter = "Fichier Texte (*.txt)|*.txt"
        Dim d As System.Windows.Forms.DialogResult = dlg.ShowDialog
        If d = System.Windows.Forms.DialogResult.OK Then
            Dim MyStreamReader As Stream = New FileStream(dlg.FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            Dim myReader As New StreamReader(MyStreamReader, System.Text.Encoding.GetEncoding(Selrazo.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))
            Dim s As String
            ' The check is on the stream's length in bytes: a file of 32000 bytes or more becomes
            ' the message text instead of its content.
            If MyStreamReader.Length < 32000 Then
                s = myReader.ReadToEnd
            Else
                s = "Fichier trop long"
            End If
            mTitre.mT.MacroTexte = s
            ' Closing the reader closes the file as well.
            myReader.Close()
            LoadTitre()
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim dlg As New Librairies.SaveFile
        dlg.Filter = "Titre Cynorel (*.xml)|*.xml"
        Dim d As System.Windows.Forms.DialogResult = dlg.ShowDialog
        If d = System.Windows.Forms.DialogResult.OK Then
            Dim sw As New StreamWriter(dlg.FileName)
            sw.Write(mTitre.GetXML(True, 0))
            sw.Close()
        End If
    End Sub

    Private Sub OffsetY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffsetY.ValueChanged, OffsetX.ValueChanged
        If IsLock Then Return
        ' Moving the centre keeps the current size and rebuilds the corner: OffsetX=120 with
        ' Width=40 gives X=100. No repaint is needed, since the preview ignores the title's
        ' position.
        mTitre.mBounds = New Rectangle(OffsetX.Value - mTitre.mBounds.Width / 2, OffsetY.Value - mTitre.mBounds.Height / 2, mTitre.mBounds.Width, mTitre.mBounds.Height)
    End Sub
    Private Sub Largeur_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Largeur.ValueChanged, Hauteur.ValueChanged
        If IsLock Then Return
        ' Resizing keeps the current centre: OffsetX=120 with Largeur=60 gives X=90. This goes
        ' through the Bounds property rather than the mBounds field.
        mTitre.Bounds = New Rectangle(OffsetX.Value - Largeur.Value / 2, OffsetY.Value - Hauteur.Value / 2, Largeur.Value, Hauteur.Value)
        P.Invalidate()
    End Sub

    Private Sub CL_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TAncre.SelectedIndexChanged
        If IsLock Then Return
        Try
            ' If the text is not an anchor name, Parse throws and the anchor stays as it was.
            mTitre.Ancre = CInt([Enum].Parse(GetType(AncreEnum), TAncre.Text))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        Dim T As MyTitre2 = mTitre.Clone
        ' The preview draws a clone fitted into the panel with a 10 pixel margin, so mTitre's own
        ' bounds never change while painting.
        T.mBounds = New Rectangle(10, 10, P.Width - 20, P.Height - 20)
        T.Draw(e.Graphics)
    End Sub

    ''' <summary>
    ''' Both buttons close the dialog with the same OK result, leaving the edits in mTitre.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
