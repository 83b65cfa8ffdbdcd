' A tool window that manages a collection of map insets. It lists them by label and lets the user
' add, rename, delete or open one in a DessinEncart editor, which this window hides itself behind.
' While the window is loaded it takes over the map picture's mouse and paint events from the map
' control and restores the control's own handlers when it closes. The field mEncart tracks the
' current inset. The Lock flag keeps list-selection events from acting until loading has finished.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Base.Divers

Namespace Formes.Dessin.Duplication

    Public Class DessinEncarts
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        ' Composants liés
        Private mEncarts As MyEncarts
        Private mEncart As MyEncart
        Private mCC As ICarteControl

        ' Variables intermédiaires
        Friend IsHandled As Boolean = False
        Private AppliForm As Object
        ''' <summary>
        ''' Stays True until Load has filled the list, so that ListeGR_SelectedIndexChanged ignores
        ''' the selection changes caused by the initial fill.
        ''' </summary>
        Private Lock As Boolean = True

#Region "Composants"

        Public Sub New(ByVal Appliform As Object, ByVal Encarts As MyEncarts)
            MyBase.new()
            InitializeComponent()
            Me.mEncarts = Encarts
            mCC = Encarts.oC.Picture
            Me.AppliForm = Appliform
            Me.TopMost = True
            Me.Owner = Appliform
        End Sub

        ''' <summary>
        ''' Same as the first constructor, but preselects the given inset, whose label ReInitLGR
        ''' then shows in the list.
        ''' </summary>
        Public Sub New(ByVal Appliform As Object, ByVal Encarts As MyEncarts, ByVal Encart As MyEncart)
            MyBase.new()
            InitializeComponent()
            Me.mEncarts = Encarts
            mEncart = Encart
            mCC = Encarts.oC.Picture
            Me.AppliForm = Appliform
            Me.TopMost = True
            Me.Owner = Appliform
        End Sub

#End Region

#Region "Initialisations"

        Private Sub DessinEncarts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Init()
            SetHandlers()
            Lock = False
        End Sub

        ' Init
        Friend Sub Init()
            ReInitLGR()
        End Sub

#End Region

#Region "Réinitialisations"

        ''' <summary>
        ''' Rebuilds the label list and picks the current inset in this order: the inset already
        ''' held, then the one named in AddGR if that label exists, then the first in the list. If
        ''' the collection is empty, mEncart stays Nothing.
        ''' </summary>
        Friend Sub ReInitLGR()
            Dim Encart As MyEncart
            ListeGR.Items.Clear()
            For Each Encart In mEncarts
                ListeGR.Items.Add(Encart.mLibelle)
            Next
            If Not mEncart Is Nothing Then
                ListeGR.Text = mEncart.mLibelle
            Else
                If mEncarts.LibelleExiste(AddGR.Text) Then
                    ListeGR.Text = AddGR.Text
                    mEncart = mEncarts.ItemByLibelle(AddGR.Text)
                Else
                    If ListeGR.Items.Count > 0 Then
                        ListeGR.Text = ListeGR.Items(0)
                        mEncart = mEncarts.ItemByLibelle(ListeGR.Text)
                    End If
                End If
            End If
            ReInitEncart()
        End Sub

        Friend Sub ReInitEncart()
            If mEncart Is Nothing Then
                Exit Sub
            End If

        End Sub

#End Region

#Region "Gestion des events"

        ''' <summary>
        ''' Gives the picture events back to the map control whenever this window closes, including
        ''' when it closes through Fermer.
        ''' </summary>
        Private Sub DessinPolygones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            If IsHandled Then
                RemoveHandlers()
            End If
        End Sub

        ' Definit les handlers
        Private Sub SetHandlers()
            ' IsHandled stops the handlers from being attached twice. The control's default
            ' handlers are detached first so that only this window reacts to the mouse.
            If Not IsHandled Then
                mCC.RemoveHandlers()
                AddHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
                AddHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
                AddHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
                AddHandler mCC.Picture.Paint, AddressOf P_Paint
                IsHandled = True
            End If
        End Sub

        ' Supprime les handlers et redefinit ceux actifs par defaut
        Private Sub RemoveHandlers()
            If IsHandled Then
                RemoveHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
                RemoveHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
                RemoveHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
                RemoveHandler mCC.Picture.Paint, AddressOf P_Paint
                ' Reattaches the map control's default handlers once this window's handlers are
                ' removed.
                mCC.SetHandlers()
                IsHandled = False
            End If
        End Sub

        ' MouseDown
        Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        End Sub

        ' MouseUp
        Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            mCC.Picture.Invalidate()
        End Sub

        ' MouseMove
        Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Refreshes the data panel for the cursor position, then repaints so the picture
            ' follows the mouse.
            mCC.AfficheDonnesPanel(mCC.Carte, e.X, e.Y)
            mCC.Picture.Invalidate()
        End Sub

        ' Paint
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            mCC.Carte.Draw(e.Graphics)
        End Sub


#End Region

#Region "Gestion de la liste des groupes"

        Private Sub Ajouter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
            If AddGR.Text <> "" Then
                If Not mEncarts.LibelleExiste(AddGR.Text) Then
                    ' This local variable hides the field of the same name. The field is only set
                    ' later by ReInitLGR, and only when it is still Nothing and AddGR names an
                    ' existing inset.
                    Dim mEncart As New MyEncart
                    mEncart.mLibelle = AddGR.Text
                    mEncart.mTexte.MacroTexte = mEncart.mLibelle
                    mEncart.oC = mEncarts.oC
                    ' Places the new inset at the middle of the picture. For example, a picture of
                    ' 800×600 gives the pixel point (400, 300), which is then turned into real map
                    ' coordinates.
                    mEncart.Centre = mEncarts.oC.GetReelCoordonneesFromPTPBox(New PointF(Me.mEncarts.oC.Picture.P_Size.Width / 2, Me.mEncarts.oC.Picture.P_Size.Height / 2))
                    mEncart.mRapport = 2
                    ' A new inset copies its properties from the last inset in the collection, so
                    ' consecutive insets share the same settings.
                    If mEncarts.Count > 0 Then
                        Dim oldEncart As MyEncart = mEncarts.Item(mEncarts.Count - 1)
                        mEncart.GetProprietesFrom(oldEncart)
                    End If
                    mEncarts.Add(mEncart)
                    Dim DF As New DessinEncart(Me, mEncarts, mEncart)
                    DF.Show()
                    ' The window is hidden while the editor opened above is in use. The editor
                    ' receives this form, so it can show the window again.
                    Me.Visible = False
                    ReInitLGR()
                Else
                    MsgBox("L'encart " & AddGR.Text & " existe déjà !", MsgBoxStyle.Information, "Avertissement")
                End If
            Else
                MsgBox("Vous devez saisir un nom pour l'encart !", MsgBoxStyle.Information, "Avertissement")
            End If
        End Sub

        Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
            ' Renaming needs three things: the selected inset must still exist, the new label must
            ' not be empty, and no other inset may already use that label.
            If mEncarts.LibelleExiste(ListeGR.Text) Then
                If AddGR.Text <> "" Then
                    If Not mEncarts.LibelleExiste(AddGR.Text) Then
                        Dim mEncart As MyEncart = mEncarts.ItemByLibelle(ListeGR.Text)
                        mEncart.mLibelle = AddGR.Text
                        ReInitLGR()
                    Else
                        MsgBox("L'encart " & AddGR.Text & " existe déjà !", MsgBoxStyle.Information, "Avertissement")
                    End If
                Else
                    MsgBox("Vous devez saisir un libellé pour l'encart !", MsgBoxStyle.Information, "Avertissement")
                End If
            Else
                MsgBox("L'encart sélectionné n'existe pas ou plus !", MsgBoxStyle.Information, "Avertissement")
            End If
        End Sub

        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
            If mEncarts.LibelleExiste(ListeGR.Text) Then
                If MsgBox("Etes-vous sûr de vouloir supprimer l'encart " & ListeGR.Text & " ?", MsgBoxStyle.OkCancel, "Suppression de l'encart " & ListeGR.Text) = MsgBoxResult.Ok Then
                    ' The anchor is read before removal because the inset can no longer be looked
                    ' up by its label afterwards.
                    Dim anchor As SELRAZO.Carte.Base.Divers.AncreEnum = mEncarts.ItemByLibelle(ListeGR.Text).Ancre
                    ' Clears the current inset if it is the one being deleted, so that ReInitLGR
                    ' selects a remaining one instead.
                    If mEncart Is mEncarts.ItemByLibelle(ListeGR.Text) Then mEncart = Nothing
                    ' The collection removes the inset through its Calque. The dock block at the
                    ' saved anchor is then redrawn, followed by the final bitmap and the picture.
                    mEncarts.Remove(mEncarts.ItemByLibelle(ListeGR.Text).Calque)
                    mEncarts.oC.DockManager.RedrawByBlock(anchor)
                    mEncarts.oC.RedrawBMPFinal()
                    mCC.Picture.Invalidate()
                    ReInitLGR()
                End If
            Else
                MsgBox("L'encart sélectionné n'existe pas ou plus !", MsgBoxStyle.Information, "Avertissement")
            End If
        End Sub

        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' Nothing happens if the typed label matches no inset.
            If mEncarts.LibelleExiste(ListeGR.Text) Then
                Dim mEncart As MyEncart
                Dim DF As DessinEncart
                mEncart = mEncarts.ItemByLibelle(ListeGR.Text)
                DF = New DessinEncart(Me, mEncarts, mEncart)
                DF.Show()
                Me.Visible = False
            End If
        End Sub

        Private Sub ChangeProprietes()
            If mEncart Is Nothing Then Exit Sub

        End Sub

#End Region

        Private Sub ListeGR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
            If Lock Then Exit Sub
            If mEncarts.LibelleExiste(ListeGR.Text) Then
                mEncart = mEncarts.ItemByLibelle(ListeGR.Text)
                ReInitEncart()
            End If
        End Sub

        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.Close()
        End Sub

    End Class

End Namespace
