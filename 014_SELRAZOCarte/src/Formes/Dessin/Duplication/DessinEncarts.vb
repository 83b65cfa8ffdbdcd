' Lists the MyEncart items of a MyEncarts collection by label, and lets the user add, rename,
' delete or open one for editing in a DessinEncart window. On load it fills the list, then takes
' over the map picture's mouse and paint events from the map control. On closing it hands those
' events back. The current item is kept in mEncart and follows the list's text, and AddGR supplies
' new labels.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config

Namespace Formes.Dessin.Duplication
Public Class DessinEncarts
	Inherits Selrazo.Windows.Forms.MyToolBoxStyle

	Dim mEncarts As Selrazo.Carte.Couches.Duplication.MyEncarts
	Dim mEncart As Selrazo.Carte.Couches.Duplication.MyEncart
	Dim mCC As Selrazo.Carte.Base.Divers.ICarteControl

	Friend IsHandled As Boolean = False
	Private AppliForm As Object
	''' <summary>
	''' Stays True until Load has finished, so SelectedIndexChanged events raised while the list is
	''' first filled are ignored.
	''' </summary>
	Private Lock As Boolean = True
	Public Sub New(ByVal Appliform As Object, ByVal Encarts As Selrazo.Carte.Couches.Duplication.MyEncarts)
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		' With Nothing, the window is still built, but no collection, picture control or owner is
		' set.
		If Not Encarts Is Nothing Then
			mEncarts = Encarts
			mCC = Encarts.oC.Picture
			AppliForm = Appliform
			Me.TopMost = True
			Me.Owner = Appliform
		End If

	End Sub
	''' <summary>
	''' Preselects Encart as the current item so ReInitLGR shows its label. Encarts is dereferenced
	''' for oC, so it must not be Nothing here.
	''' </summary>
	Public Sub New(ByVal Appliform As Object, ByVal Encarts As Selrazo.Carte.Couches.Duplication.MyEncarts, ByVal Encart As Selrazo.Carte.Couches.Duplication.MyEncart)
		' This call is required by the Windows Form Designer.
		InitializeComponent()
		mEncarts = Encarts
		mEncart = Encart
		mCC = Encarts.oC.Picture
		AppliForm = Appliform
		Me.TopMost = True
		Me.Owner = Appliform

	End Sub

	Private Sub DessinEncarts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' The list is filled before the mouse handlers are attached and before Lock is released.
		Init()
		SetHandlers()
		Me.Lock = False
	End Sub
	Friend Sub Init()
		ReInitLGR()
	End Sub
	'
	' Réinitiatlise la liste des groupes
	Friend Sub ReInitLGR()
		Me.ListeGR.Items.Clear()
		For Each e As Selrazo.Carte.Couches.Duplication.MyEncart In mEncarts
			Me.ListeGR.Items.Add(e.mLibelle)
		Next
		' Selection order: the current item first, then the label typed in AddGR if it exists,
		' else the first entry. For example, with no current item, AddGR "B" and labels "A","B",
		' "B" is selected. With an empty list, mEncart is left unchanged.
		If Not mEncart Is Nothing Then
			Me.ListeGR.Text = mEncart.mLibelle
		ElseIf mEncarts.LibelleExiste(AddGR.Text) Then
			Me.ListeGR.Text = AddGR.Text
			mEncart = mEncarts.ItemByLibelle(AddGR.Text)
		ElseIf Me.ListeGR.Items.Count > 0 Then
			Me.ListeGR.Text = Me.ListeGR.Items(0)
			mEncart = mEncarts.ItemByLibelle(Me.ListeGR.Text)
		End If
		ReInitEncart()
	End Sub
	Friend Sub ReInitEncart()
		If mEncart Is Nothing Then Exit Sub
	End Sub

	Private Sub DessinPolygones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Gives the picture's mouse and paint events back to the map control when the window
		' closes.
		If Me.IsHandled Then Me.RemoveHandlers()
	End Sub
	' si pas déjà affecté on définit les procédures liés à la souris pour la gestion des couches
	Private Sub SetHandlers()
		If IsHandled Then Exit Sub
		' The map control's own handlers are detached first so that only this window reacts to the
		' mouse. IsHandled prevents subscribing twice, which would run each handler twice.
		mCC.RemoveHandlers()
		AddHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
		AddHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
		AddHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
		AddHandler mCC.Picture.Paint, AddressOf P_Paint
		IsHandled = True
	End Sub
	' Au déchargement de la fenétre on supprime les lieurs sur les procédures de la souris
	Private Sub RemoveHandlers()
		If Not IsHandled Then Exit Sub
		RemoveHandler mCC.Picture.MouseDown, AddressOf P_MouseDown
		RemoveHandler mCC.Picture.MouseMove, AddressOf P_MouseMove
		RemoveHandler mCC.Picture.MouseUp, AddressOf P_MouseUp
		RemoveHandler mCC.Picture.Paint, AddressOf P_Paint
		' Reattaches the map control's own handlers once this window's are removed.
		mCC.SetHandlers()
		IsHandled = False
	End Sub
	Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

	End Sub

	Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		mCC.Picture.Invalidate()
	End Sub
	Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		' Each move updates the data panel for the cursor position and forces a repaint.
		mCC.AfficheDonnesPanel(mCC.Carte, e.X, e.Y)
		mCC.Picture.Invalidate()
	End Sub

	Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
		mCC.Carte.Draw(e.Graphics)
	End Sub
	Private Sub Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		If AddGR.Text <> "" Then
			If Not mEncarts.LibelleExiste(AddGR.Text) Then
				Dim la As New Selrazo.Carte.Couches.Duplication.MyEncart
				la.mLibelle = AddGR.Text
				la.mTexte.MacroTexte = la.mLibelle
				la.oC = mEncarts.oC
				' A new item is centred on the middle of the picture, converted to real map
				' coordinates. For example, an 800x600 picture gives the point (400,300) before
				' conversion.
				Dim pt As PointF = New PointF(mEncarts.oC.Picture.P_Size.Width / 2, mEncarts.oC.Picture.P_Size.Height / 2)
				la.Centre = mEncarts.oC.GetReelCoordonneesFromPTPBox(pt)
				la.mRapport = 2
				If mEncarts.Count > 0 Then
					Dim dernier As Selrazo.Carte.Couches.Duplication.MyEncart = mEncarts.Item(mEncarts.Count - 1)
					' on copie les dimensions par rapport à la carte
					la.GetProprietesFrom(dernier)
				End If
				mEncarts.Add(la)
				Dim f As New DessinEncart(Me, mEncarts, la)
				f.Show()
				' Hidden rather than closed, so the mouse handlers stay attached while
				' DessinEncart is open.
				Me.Visible = False
				ReInitLGR()
			Else
				Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.134", "GR", AddGR.Text)
			End If
		Else
			Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.135")
		End If
	End Sub

	Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
		' renommage
		If mEncarts.LibelleExiste(Me.ListeGR.Text) Then
			If AddGR.Text <> "" Then
				If Not mEncarts.LibelleExiste(AddGR.Text) Then
					Dim a As Selrazo.Carte.Couches.Duplication.MyEncart = mEncarts.ItemByLibelle(ListeGR.Text)
					a.mLibelle = AddGR.Text
					ReInitLGR()
				Else
					Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.134", "GR", AddGR.Text)
				End If
			Else
				Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.141")
			End If
		Else
			Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.139")
		End If
	End Sub

	Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
		If mEncarts.LibelleExiste(Me.ListeGR.Text) Then
			If Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.140", "GR", Me.ListeGR.Text) = System.Windows.Forms.DialogResult.OK Then
				' The anchor is read before removal so that its dock block can still be redrawn
				' afterwards.
				Dim Ancre As AncreEnum = mEncarts.ItemByLibelle(ListeGR.Text).Ancre
				' Clears the current item if it is the one being deleted, so ReInitLGR falls back
				' to another entry.
				If Not mEncart Is Nothing AndAlso mEncart.mLibelle = Me.ListeGR.Text Then mEncart = Nothing
				' Removal goes through the item's Calque, not the item itself.
				mEncarts.Remove(mEncarts.ItemByLibelle(Me.ListeGR.Text).Calque)
				mEncarts.oC.DockManager.RedrawByBlock(Ancre)
				mEncarts.oC.RedrawBMPFinal()
				mCC.Picture.Invalidate()
				ReInitLGR()
			End If
		Else
			Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.139")
		End If
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		If mEncarts.LibelleExiste(Me.ListeGR.Text) Then
			Dim ga As Selrazo.Carte.Couches.Duplication.MyEncart = mEncarts.ItemByLibelle(Me.ListeGR.Text)
			Dim H As New DessinEncart(Me, mEncarts, ga)
			H.Show()
			Me.Visible = False
		End If
	End Sub
	Private Sub ChangeProprietes()
		If mEncart Is Nothing Then Exit Sub

	End Sub

	Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
		If Me.Lock Then Exit Sub
		If mEncarts.LibelleExiste(Me.ListeGR.Text) Then
			mEncart = mEncarts.ItemByLibelle(Me.ListeGR.Text)
			ReInitEncart()
		End If
	End Sub
	Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
		Me.Close()
	End Sub
End Class
End Namespace
