' A dialog that edits the title held in mTitre, showing a live preview in panel P. LoadTitre
' copies the title's anchor, text, file settings and bounds into the controls. The change handlers
' write them back only while IsLock is False, so filling the controls never feeds half-loaded
' values into mTitre. Text can be replaced from an XML title file, from a plain text file, or
' through the text's own properties dialog. OK and Cancel only set DialogResult.
Imports Selrazo.Carte.Base
Imports Selrazo.Projet.Outils

Namespace Formes
Public Class Titres
    Public mTitre As MyOutilTexte
    ''' <summary>
    ''' Starts True, so change events raised before LoadTitre finishes are ignored.
    ''' </summary>
    Private IsLock As Boolean = True

    Private Sub Titres_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        TAncre.Items.Clear()
        ' The list holds exactly the enum names, so the text later passed to Enum.Parse in
        ' ReInitProperties is always a valid name.
        For Each s As String In System.Enum.GetNames(GetType(Selrazo.Carte.Base.Divers.AncreEnum))
            TAncre.Items.Add(s)
        Next
        LoadTitre()
    End Sub

    Private Sub LoadTitre()
        ' Held for the whole refresh, because setting control values fires the handlers that would
        ' write back into mTitre.
        IsLock = True
        TAncre.Text = mTitre.Ancre.ToString
        Libelle.Text = mTitre.mT.mMacroTexte
        IsFichier.Checked = mTitre.IsFichier
        Fichier.Text = mTitre.FichierTitre
        IsClear.Checked = mTitre.IsClear
        mTitre.Label = mTitre.mT.mMacroTexte
        Button2.Text = mTitre.mT.mMacroTexte
        Button2.Texte = mTitre.mT
        Button2.Invalidate()

        ' The spinners show the centre of the box, not its corner: X=10 and Width=40 display 30.
        OffsetX.Value = CDec(mTitre.BoundsTitre.X + (mTitre.BoundsTitre.Width / 2))
        OffsetY.Value = CDec(mTitre.BoundsTitre.Y + (mTitre.BoundsTitre.Height / 2))
        Largeur.Value = CDec(mTitre.BoundsTitre.Width)
        Hauteur.Value = CDec(mTitre.BoundsTitre.Height)

        P.Invalidate()
        IsLock = False
    End Sub

    Private Sub ReInitProperties()
        If IsLock Then Exit Sub
        mTitre.mT.mMacroTexte = Libelle.Text
        ' Parses the combo text back into AncreEnum.
        mTitre.Ancre = CType([Enum].Parse(GetType(Carte.Base.Divers.AncreEnum), TAncre.Text), Carte.Base.Divers.AncreEnum)
        mTitre.Label = Libelle.Text

        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The spinners give the centre of the title box (OffsetX, OffsetY) and its size (Largeur,
    ''' Hauteur): BoundsTitre is rebuilt from the four of them.
    ''' </summary>
    Private Sub OffsetY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If IsLock Then Exit Sub
        ' Turns the centre and size back into a corner rectangle: centre 30 and width 40 give
        ' X=10.
        mTitre.BoundsTitre = New Rectangle(CInt(OffsetX.Value - Largeur.Value / 2), CInt(OffsetY.Value - Hauteur.Value / 2), CInt(Largeur.Value), CInt(Hauteur.Value))
        P.Invalidate()
    End Sub

    Private Sub Largeur_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A width change reuses the same rebuild, so all four spinners feed one rectangle.
        OffsetY_ValueChanged(sender, e)
    End Sub

    Private Sub TAncre_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TAncre.SelectedIndexChanged
        ReInitProperties()
    End Sub

    Private Sub Libelle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
        ReInitProperties()
    End Sub

    Private Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        ' Position is reset to the panel centre on every paint, so the preview is always centred
        ' in P.
        mTitre.Position = New PointF(CSng(P.Width / 2), CSng(P.Height / 2))
        mTitre.Draw(e.Graphics)
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The label and the preview button are refreshed only when SetProprietes returns True.
        If mTitre.mT.SetProprietes(True, True) Then
            Libelle.Text = mTitre.mT.mMacroTexte
            P.Invalidate()

            Button2.Text = mTitre.mT.mMacroTexte
            Button2.Texte = mTitre.mT
            Button2.Invalidate()
        End If
    End Sub

    Private Sub Button14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button14.Click
        OuvreXML()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        OuvreTXT()
    End Sub

    Private Sub IsClear_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsClear.CheckedChanged
        If IsLock Then Exit Sub
        mTitre.IsClear = IsClear.Checked
    End Sub

    Private Sub IsFichier_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsFichier.CheckedChanged
        If IsLock Then Exit Sub
        ' Unchecking clears the flag at once. Checking takes effect only if the resolved .selrazo
        ' path exists, and then reloads that file. Otherwise the flag stays False while the box
        ' shows checked.
        If mTitre.IsFichier And (Not IsFichier.Checked) Then
            mTitre.IsFichier = False
        ElseIf IsFichier.Checked And IO.File.Exists(Config.Fonctions.RenvoiFichier(Fichier.Text, ".selrazo", False)) Then
            mTitre.IsFichier = True

            OuvreXML(Fichier.Text)

        End If
    End Sub

    Friend Sub OuvreXML()
        Dim D As New Selrazo.Windows.Forms.Librairies.OpenFile
        D.Filter = "Titre Cynorel (*.xml)|*.xml"
        Dim Repf As DialogResult = D.ShowDialog
        If Repf = System.Windows.Forms.DialogResult.OK Then
            OuvreXML(D.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Reads the file into a temporary MyTitre2, then copies over a clone of its text, its anchor
    ''' and its bounds. The controls are then refreshed through LoadTitre.
    ''' </summary>
    Friend Sub OuvreXML(ByVal f As String)
        IsLock = True
        IsFichier.Checked = True
        Dim t2 As New Carte.Couches.Titres.MyTitre2
        t2.SetOpenXML(Config.Fonctions.RenvoiFichier(f, ".selrazo", False))
        mTitre.mT = CType(t2.mT.Clone, Utilities.Dessin.MyTexte)
        mTitre.Ancre = t2.Ancre
        mTitre.IsFichier = True
        mTitre.FichierTitre = f
        mTitre.BoundsTitre = t2.Bounds
        Fichier.Text = f
        LoadTitre()
        IsLock = False
    End Sub

    Friend Sub OuvreTXT()
        Dim D As New Selrazo.Windows.Forms.Librairies.OpenFile
        D.Filter = "Fichier Texte (*.txt)|*.txt"
        Dim Repf As DialogResult = D.ShowDialog
        If Repf = System.Windows.Forms.DialogResult.OK Then
            Dim st As IO.Stream
            st = New IO.FileStream(D.FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim fs As New IO.StreamReader(st, System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO))
            Dim t As String
            ' Streams of 32000 bytes or more are not read, and a fixed message becomes the text
            ' instead.
            If st.Length < 32000 Then
                t = fs.ReadToEnd
            Else
                t = "Fichier trop long"
            End If
            fs.Close()
            ' Replaces the title's text, then LoadTitre refreshes the label, the button and the
            ' preview.
            mTitre.mT.MacroTexte = t
            LoadTitre()
        End If
    End Sub

End Class
End Namespace
