' Dialog that edits a background icon's settings on a cloned copy, so the caller's object is
' untouched until it reads mIcone back after OK. On load the type list is filled, and
' InitProprietes copies mIcone into the controls and then clears Lock. After that, each control
' change runs ReInitProprietes, which writes the controls back into mIcone and repaints the
' preview. The preview draws mIcone against mBack.
Imports System.Drawing

Namespace Formes.Proprietes
Public Partial Class BackIcones
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "VARIABLES"
    ''' <summary>
    ''' Starts True so the change events raised while InitProprietes fills the controls do not write
    ''' half-set values back into mIcone; only InitProprietes clears it.
    ''' </summary>
    Public Lock As Boolean = True
    Public mIcone As New Selrazo.Utilities.Dessin.MyBackIcone
    Public mBack As Utilities.Dessin.MyBackground
#End Region

#Region "FONCTIONS"
    Sub New(ByVal Icone As Utilities.Dessin.MyBackIcone, ByVal Back As Utilities.Dessin.MyBackground)
        'Cette méthode est nécessaire pour la prise en charge du Concepteur de fenêtres.
        InitializeComponent()
        ' With no icon given, mIcone keeps its fresh default and mBack stays Nothing, even if a
        ' background was passed.
        If Icone IsNot Nothing Then
            mIcone = Icone.Clone
            mBack = Back
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim o As New Selrazo.Windows.Forms.Librairies.OpenFile
        o.InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item("IMAGES")
        o.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf;*.ico)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf;*.ico"
        If o.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Setting the text raises Filename_TextChanged, which stores the path through
            ' ReInitProprietes.
            Filename.Text = o.FileName
        End If
    End Sub

    Private Sub P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P1.Click
        Dim p = CType(sender, PictureBox)
        CDCol.Color = p.BackColor
        ' The dialog starts on the swatch's current colour, and whatever colour it holds
        ' afterwards becomes the transparency colour.
        CDCol.ShowDialog()
        Me.Invalidate(True)
        p.BackColor = CDCol.Color
        ReInitProprietes()
    End Sub

    Private Sub Ep_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles W.ValueChanged, Opac.ValueChanged, H.ValueChanged
        ReInitProprietes()
    End Sub

    Private Sub ListeType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LIcone.SelectedIndexChanged
        ReInitProprietes()
    End Sub

    Private Sub IsPlein_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C1Trans.CheckedChanged, IsIcone.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub Filename_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Filename.TextChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        If Lock = True Then Exit Sub
        mIcone.TransColor = P1.BackColor
        mIcone.IsTransparent = C1Trans.Checked
        mIcone.IsIcone = Me.IsIcone.Checked
        mIcone.Opacite = CInt(Opac.Value)
        mIcone.Width = CInt(W.Value)
        mIcone.Height = CInt(H.Value)
        mIcone.Filename = Filename.Text
        ' If the list text is not a TypeIcone name, the exception is swallowed and mIcone keeps
        ' its previous icon type.
        Try
            mIcone.Icone = CType(System.Enum.Parse(GetType(Utilities.Dessin.MyBackIcone.TypeIcone), LIcone.Text), Utilities.Dessin.MyBackIcone.TypeIcone)
        Catch ex As Exception
        End Try
        PApercu.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        ' Draw takes the centre point, so a 120 by 80 preview draws around (60, 40).
        Dim Centre As New PointF(0.5 * PApercu.Width, 0.5 * PApercu.Height)
        mIcone.Draw(e.Graphics, CInt(Centre.X), CInt(Centre.Y), mBack)
    End Sub

    Private Sub DessinPolygonesProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        LIcone.Items.Clear()
        ' The list holds exactly the enum names, so LIcone.Text can be parsed back in
        ' ReInitProprietes.
        For Each Icone As String In System.Enum.GetNames(GetType(Utilities.Dessin.MyBackIcone.TypeIcone))
            Me.LIcone.Items.Add(Icone)
        Next
        InitProprietes()
    End Sub

    Public Sub InitProprietes()
        'Initialise les poropriétés d'un élément de symbole
        P1.BackColor = mIcone.TransColor
        Opac.Value = CInt(mIcone.Opacite)
        C1Trans.Checked = mIcone.IsTransparent
        IsIcone.Checked = mIcone.IsIcone
        W.Value = CInt(mIcone.Width)
        H.Value = CInt(mIcone.Height)
        Filename.Text = mIcone.Filename
        Try
            LIcone.Text = mIcone.Icone.ToString
        Catch ex As Exception
        End Try
        ' Cleared last, so that control edits from here on update mIcone.
        Lock = False
    End Sub

#End Region

End Class
End Namespace
