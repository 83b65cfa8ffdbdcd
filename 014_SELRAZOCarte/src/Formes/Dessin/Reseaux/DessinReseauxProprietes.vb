' Edits a working copy of a network layer's properties in a dialog, leaving the layer passed in
' untouched. The constructor fills the controls, then copies the source layer's properties into a
' new MyReseaux. The change handlers write label and opacity edits into that copy, and the style
' button updates its line style. A preview panel redraws from the copy, and the OK and Close
' buttons only set DialogResult for the caller.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches
Imports System.Threading
Imports Selrazo.Config.Geometrie
Imports Selrazo.Config
Imports Selrazo.Windows.Forms
Namespace Formes.Dessin.Reseaux
Partial Public Class DessinReseauxProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' While True, label and opacity changes are not copied into mReseaux.
    ''' </summary>
    Public Lock As Boolean = False
    Public mCarte As MyCartes
    Public mReseaux As MyReseaux
    Public Sub New(ByVal Cs As MyCartes, ByVal mR As MyReseaux)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        If Cs Is Nothing = False Then
            mCarte = Cs

            ' Setting these controls fires their change handlers, but mReseaux is still Nothing
            ' here, so the handlers exit early; the copy gets these values from
            ' GetProprietesFromReseaux instead.
            LabelCouche.Text = mR.LabelCouche
            Opacite.Value = mR.Opacite
            'opacite

            mReseaux = New Selrazo.Carte.Couches.MyReseaux
            mReseaux.GetProprietesFromReseaux(mR)
            If mR.TableSELRAZO Is Nothing = False Then
                ' The copy gets its own table object that points to the same file as the source
                ' layer's table.
                mReseaux.TableSELRAZO = New Selrazo.Data.MyTable
                mReseaux.TableSELRAZO.Fichier = mR.TableSELRAZO.Fichier
            End If


        End If
        AddHandler PApercu.Paint, AddressOf PApercu_Paint
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        mReseaux.Trait.SetBordureSimple()
        ' Repaint so the preview shows the new line style.
        PApercu.Invalidate()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        mReseaux.SetZoomProprietes()
    End Sub

    ''' <summary>
    ''' The preview shows a broken line in the layer's line style.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mReseaux Is Nothing Then Exit Sub
        e.Graphics.SmoothingMode = SmoothingMode.HighQuality
        ' Draws an inverted V with a 20-pixel side margin; on a 200x100 panel the points are
        ' (20,70), (100,30) and (180,70).
        mReseaux.Trait.Draw(e.Graphics, New PointF() {New PointF(20, PApercu.Height - 30), New PointF(PApercu.Width / 2, 30), New PointF(PApercu.Width - 20, PApercu.Height - 30)}, False)
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCouche.TextChanged
        If Lock = True Then Exit Sub
        If mReseaux Is Nothing = True Then Exit Sub
        mReseaux.LabelCouche = LabelCouche.Text
    End Sub


    Private Sub Opacite_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged
        If Lock = True Then Exit Sub
        If mReseaux Is Nothing = True Then Exit Sub
        mReseaux.Opacite = Opacite.Value
    End Sub
End Class
End Namespace
