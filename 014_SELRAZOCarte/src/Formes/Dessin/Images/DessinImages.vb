' Runs a tool window that manages a map's background images. It lists the image layers by name,
' previews the selected file, opens a properties window to add or edit an image, and deletes
' images. While the window is open it takes the map control's mouse and key events. A left click
' on an image starts editing a clone held in mCC.onImage: dragging a corner resizes it, dragging
' its centre moves it, and each mouse-up writes the clone's bounds back to the stored image and
' redraws the map. Mode, mCC.onImage and Fonctions.mModeIMAGE hold that edit's state, and
' TermineDeplacementIMAGE resets all three.
Namespace Formes.Dessin.Images
''' <summary>
''' Objet permettant le contrôle du dessin des images de font.
''' </summary>
	Partial Public Class DessinImages
		Inherits Windows.Forms.MyToolBoxStyle
#Region "Déclarations"
		''' <summary>
		''' Image collection of the edited map; it stays unset while IsNewCarte is True, until the
		''' add button creates a map.
		''' </summary>
		Private mImages As Selrazo.Carte.Couches.Images.MyImages

		' Identifiant du formulaire associé
		Private Appliform As Object, mCC As CartesControl

		' Nouvelle carte, pas encore champ valide
		Friend IsNewCarte As Boolean = False

		' Les propriétés sont traités par le menu principal ?
		Friend IsHandled As Boolean = False
		' Liste des modes de fonctionnement interdisant ou autorisant tel ou tel opération
		Private Enum ModeEnum
			''' <summary>
			''' ModifieImage is set while a clone of an image sits in mCC.onImage, and Aucun is set
			''' once it is committed and cleared.
			''' </summary>
			ModifieImage = 1
			Aucun = 0
		End Enum

		' Mode en cours
		Private Mode As ModeEnum = ModeEnum.Aucun
		Private Lock As Boolean = True 'Utilisé pour vérouiller temporairement lorsqu'une action est entreprise, évite les réentrants.

#End Region

#Region "FORMS - Constructeur complexes"
		''' <summary>
		''' When CC is Nothing, nothing is stored and the form is neither made topmost nor given an
		''' owner.
		''' </summary>
		Public Sub New(Appliform As Object, CC As CartesControl)
			MyBase.New()
			'
			'Cet appel est requis par le concepteur.
			'
			InitializeComponent()
			'
			'Ajoutez tout code d'initialisation après l'appel de InitializeComponent
			'
			If CC IsNot Nothing Then
				mCC = CC
				' A control without a map marks the form as a new map, so the list stays empty and
				' the map-dependent handlers return early.
				If mCC.mCarte Is Nothing Then
					IsNewCarte = True
				Else
					mImages = mCC.mCarte.mImages
				End If
				'On sauvegarde le nom de l'application
				Me.Appliform = Appliform
				' A cause des bug de l'affichage lors de la fermeture des autres formulaires
				Me.TopMost = True
				Me.Owner = Appliform
			End If
		End Sub
#End Region

#Region "FORMS - Chargement / Initialisation nouveaux objets"
		''' <summary>
		''' The list is filled before the map's events are redirected to this window.
		''' </summary>
		Private Sub ArrierePlan_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
			' Valorisation de la liste des images
			ReInitListeImages()
			' Redimentionnement de la fenétre
			Lock = False
			SetHandlers()
		End Sub

		''' <summary>
		''' Disposes the edit clone without writing it back; the stored image already has the bounds
		''' from the last mouse-up. RemoveHandlers then gives the mouse and keys back to the map
		''' control.
		''' </summary>
		Private Sub ArrierePlan_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
			If mCC.onImage IsNot Nothing Then mCC.onImage.Dispose()
			mCC.onImage = Nothing
			mCC.P.Invalidate()
			RemoveHandlers()
		End Sub

		' Permet de quitter la fenétre
		Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
			' Appliquer returns True unconditionally, so this button always closes the window.
			If Appliquer() = True Then Me.Close()
		End Sub

		Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
			Me.Close()
		End Sub

		' Permet de valider les propriétés personnalisées, cette fonction est appelé lorsqu'on lance
		' le dessin ou lorsque l'utilisateur clic sur appliquer
		Private Function Appliquer() As Boolean
			Return True
		End Function

		' Permet de charge la liste des images existantes
		Public Sub ReInitListeImages()
			' On initialise la liste
			LIm.Items.Clear()
			If IsNewCarte = False Then
				' Items are layer names (Calque) in collection order, which is also the key later
				' used by CalqueExiste, Item and Remove.
				For Put As Integer = 0 To mImages.Count - 1
					LIm.Items.Add(mImages.Item(Put).Calque)
				Next
				' Selects the first name by setting Text; an empty collection leaves the box
				' empty.
				If LIm.Items.Count <> 0 Then LIm.Text = LIm.Items.Item(0)
			End If
		End Sub

		Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
			' Reloads the file from disk on every paint and stretches it to the panel size. A
			' layer whose file is missing draws nothing. The bitmap is disposed right after
			' drawing so the file is not held open.
			If SelID.Text <> "" Then
				If IsNewCarte = False Then
					If mImages.CalqueExiste(SelID.Text) = True Then
						If System.IO.File.Exists(mImages.Item(SelID.Text).FullPath) = True Then
							Dim BMP As New Bitmap(mImages.Item(SelID.Text).FullPath)
							e.Graphics.DrawImage(BMP, 0, 0, PApercu.Width, PApercu.Height)
							BMP.Dispose()
						End If
					End If
				End If
			End If
		End Sub
#End Region

#Region "FORMS - Gestion des différentes couches (gestion des colonnes de la grilles etc...)"
		Private Sub LIm_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LIm.SelectedIndexChanged
			' Copies the chosen layer name into SelID, which is what the preview paint reads, then
			' forces a repaint.
			Dim Val As String = LIm.Items.Item(LIm.SelectedIndex)
			If Val <> "" Then
				If IsNewCarte = False Then
					If mImages.CalqueExiste(Val) = True Then
						SelID.Text = Val
						PApercu.Invalidate()
					End If
				End If
			End If
		End Sub

		Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button10.Click
			Supprime()
		End Sub

		Public Sub Supprime()
			If IsNewCarte = False Then
				' An image being edited is committed first, while its layer is still in the
				' collection that TermineDeplacementIMAGE looks it up in, and its clone is
				' disposed.
				If mCC.onImage IsNot Nothing AndAlso mCC.onImage.Calque = LIm.Text Then TermineDeplacementIMAGE()
				mImages.Remove(LIm.Text)
				RedrawImages()
				ReInitListeImages()
			End If
		End Sub

		Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
			If AddID.Text <> "" Then
				' The first image added to an empty control creates the map, wires it to the
				' control, and only then takes its image collection.
				If IsNewCarte = True Then
					mCC.mCarte = New Base.MyCartes
					mCC.SetFonctionnement()
					mCC.mCarte.SetPictureBox(mCC)
					mImages = mCC.mCarte.mImages
				End If
				' Names must be unique: the new image is added to the collection before its
				' properties window opens, and that window receives the same collection and image.
				If mImages.CalqueExiste(AddID.Text) = False Then
					Dim MyIm As New Carte.Couches.Images.MyImage
					MyIm.ConserveProportion = True
					mImages.Add(MyIm)
					Dim Frm As New DessinImagesProprietes(Me, Appliform, mCC, mImages, MyIm)
					Frm.Show()
				Else
					MsgBox("Le nom d'image choisi existe déjà, réessayez.", MsgBoxStyle.Information, "Information")
				End If
			Else
				MsgBox("Vous devez définir un nom pour pouvoir ajouter une image, réessayez.", MsgBoxStyle.Information, "Information")
			End If
		End Sub

		''' <summary>
		''' Opens the properties window on the existing image selected in the list.
		''' </summary>
		Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
			If LIm.Text <> "" Then
				If IsNewCarte = False Then
					If mImages.CalqueExiste(LIm.Text) = True Then
						Dim MyIm As Carte.Couches.Images.MyImage = mImages.Item(LIm.Text)
						Dim Frm As New DessinImagesProprietes(Me, Appliform, mCC, mImages, MyIm)
						Frm.Show()
					Else
						MsgBox("L'image sélectionnée n'existe pas ou plus, réessayez.", MsgBoxStyle.Information, "Information")
					End If
				End If
			Else
				MsgBox("Aucune image n'est sélectionnée, réessayez.", MsgBoxStyle.Information, "Information")
			End If
		End Sub
#End Region

#Region "Dessin de l'image en ARRIERE"
		''' <summary>
		''' Runs a two-step progress bar while the image layer is redrawn and then the final
		''' composite bitmap is rebuilt from it; the map is repainted at the end.
		''' </summary>
		Friend Sub RedrawImages()
			If IsNewCarte = True Then Exit Sub
			mCC.InitialiseProgressBar(2)
			mCC.onDemarreProgress()
			mCC.mCarte.RedrawImage()
			mCC.mCarte.RedrawBMPFinal()
			mCC.onFinProgress()
			mCC.P.Invalidate()
		End Sub
#End Region

#Region "FORMS - Ajoute les Handles uniquement lorsque le controle est ouvert"

		''' <summary>
		''' The map keeps painting (it draws the image being edited) while its mouse and keys go to
		''' this window.
		''' </summary>
		Private Sub SetHandlers()
			' IsHandled makes both calls idempotent. The map's own handlers are removed, but its
			' paint handler is re-attached.
			If IsHandled Or mCC Is Nothing Then Exit Sub
			mCC.RemoveHandlers()
			AddHandler mCC.P.Paint, AddressOf mCC.P_Paint
			AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
			AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
			AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
			AddHandler mCC.KeyUp, AddressOf CartesControl_KeyUp
			IsHandled = True
		End Sub

		Private Sub RemoveHandlers()
			' Detaches this window's handlers and lets the map control attach its own again.
			If Not IsHandled Then Exit Sub
			RemoveHandler mCC.P.Paint, AddressOf mCC.P_Paint
			RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
			RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
			RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
			RemoveHandler mCC.KeyUp, AddressOf CartesControl_KeyUp
			mCC.SetHandlers()
			IsHandled = False
		End Sub

		' Supprimé par MDICartes car vérifie s'il y a un formulaire ouvert
		Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
			If IsNewCarte = True Then Exit Sub
			If e.Button = System.Windows.Forms.MouseButtons.Left Then
				' A click on an image starts or continues its edit. A click off every image while
				' editing commits the edit.
				If mImages.IsOnImage(e.X, e.Y) = True Then
					DefinitionDeplacementIMAGEDebut(e.X, e.Y)
				ElseIf Mode = ModeEnum.ModifieImage Then
					If mImages.IsOnImage(e.X, e.Y) = False Then
						TermineDeplacementIMAGE()
					End If
				End If
			ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
				' The right-click menu only opens near the edited image, using the widened hit
				' area of IsAlwaysOnIMAGE.
				If Mode = ModeEnum.ModifieImage And IsAlwaysOnIMAGE(e.X, e.Y) = True Then mCC.ContexteMenuIMAGE()
			End If
		End Sub

		' Supprimé par MDICartes car vérifie s'il y a un formulaire ouvert
		Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
			If IsNewCarte = True Then Exit Sub
			If e.Button = System.Windows.Forms.MouseButtons.Left Then
				' Each release commits the current clone bounds and redraws, but editing continues
				' until a click off the image.
				If Mode = ModeEnum.ModifieImage Then
					DefinitionDeplacementIMAGEFin()
				End If
			End If
		End Sub

		' Supprimé par MDICartes car vérifie s'il y a un formulaire ouvert
		Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
			If IsNewCarte = True Then Exit Sub
			' With no button held, only the cursor changes to show which handle is under the
			' pointer.
			If e.Button = System.Windows.Forms.MouseButtons.None Then
				If Mode = ModeEnum.ModifieImage Then
					Dim Retour As Fonctions.TypeDeBordObjet = IsOnBorderIMAGE(e.X, e.Y)
					If Retour = Fonctions.TypeDeBordObjet.CoinBasDroit Or Retour = Fonctions.TypeDeBordObjet.CoinHautGauche Then
						mCC.P.Cursor = Cursors.SizeNWSE
					ElseIf Retour = Fonctions.TypeDeBordObjet.CoinBasGauche Or Retour = Fonctions.TypeDeBordObjet.CoinHautDroit Then
						mCC.P.Cursor = Cursors.SizeNESW
					ElseIf Retour = Fonctions.TypeDeBordObjet.MilieuBas Or Retour = Fonctions.TypeDeBordObjet.MilieuHaut Then
						mCC.P.Cursor = Cursors.SizeNS
					ElseIf Retour = Fonctions.TypeDeBordObjet.MilieuDroit Or Retour = Fonctions.TypeDeBordObjet.MilieuGauche Then
						mCC.P.Cursor = Cursors.SizeWE
					ElseIf Retour = Fonctions.TypeDeBordObjet.Milieu Then
						mCC.P.Cursor = Cursors.SizeAll
					Else
						mCC.P.Cursor = Cursors.Default
					End If
				End If
			ElseIf e.Button = System.Windows.Forms.MouseButtons.Left Then
				If Mode = ModeEnum.ModifieImage Then
					' Normal means the press was not on a handle, so a drag does nothing.
					If Fonctions.mModeIMAGE <> Fonctions.ModeDeplacementImage.Normal Then
						DeplacementCoinImageEnCours(e.X, e.Y)
					End If
				End If
			End If
		End Sub

		' Supprimé par MDICartes car vérifie s'il y a un formulaire ouvert
		Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
			If IsNewCarte = True Then Exit Sub
			If e.KeyCode = System.Windows.Forms.Keys.Delete Then
				' Key events carry no position, so the cursor's screen position is converted into
				' map coordinates.
				Dim P As Point = mCC.P.PointToClient(System.Windows.Forms.Cursor.Position)
				If Mode = ModeEnum.ModifieImage Then
					If mImages.IsOnImage(P.X, P.Y) = True Then
						Dim MyIm As Carte.Couches.Images.MyImage = mImages.GetImage(P.X, P.Y)
						If MsgBox("Voulez-vous supprimer l'image " & MyIm.FullPath & " ?", MsgBoxStyle.YesNo, "Suppression") = vbYes Then
							If mCC.onImage IsNot Nothing AndAlso mCC.onImage.Calque = MyIm.Calque Then TermineDeplacementIMAGE()
							mImages.Remove(MyIm.Calque)
							RedrawImages()
							ReInitListeImages()
						End If
					End If
				End If
			End If
		End Sub

#Region "FORMS - Déplacement des IMAGES"
		''' <summary>
		''' Exposes five handles, four corners and the centre, each matched by IsOnCoin with a
		''' tolerance of 4. The first match wins in the order shown. For an image at (10,20) sized
		''' 100x50, the handles are (10,20), (110,20), (10,70), (110,70) and centre (60,45).
		''' </summary>
		Private Function IsOnBorderIMAGE(ByVal x As Integer, ByVal y As Integer) As Fonctions.TypeDeBordObjet
			If IsNewCarte = True Then Exit Function
			If mCC.onImage Is Nothing Then Return Fonctions.TypeDeBordObjet.NullePart
			' Vérifie la présence de l'objet lui même
			Dim R As New Rectangle(mCC.onImage.X, mCC.onImage.Y, mCC.onImage.Width, mCC.onImage.Height)
			Dim Pt As New Point(x, y)
			Dim PtHG As New Point(R.Left, R.Top), PtHD As New Point(R.Left + R.Width, R.Top)
			Dim PtBG As New Point(R.Left, R.Top + R.Height), PtBD As New Point(R.Left + R.Width, R.Top + R.Height)
			Dim PtC As New Point(R.Left + (R.Width / 2), R.Top + (R.Height / 2))
			If mCC.IsOnCoin(PtHG, Pt, 4) = True Then Return Fonctions.TypeDeBordObjet.CoinHautGauche
			If mCC.IsOnCoin(PtHD, Pt, 4) = True Then Return Fonctions.TypeDeBordObjet.CoinHautDroit
			If mCC.IsOnCoin(PtBG, Pt, 4) = True Then Return Fonctions.TypeDeBordObjet.CoinBasGauche
			If mCC.IsOnCoin(PtBD, Pt, 4) = True Then Return Fonctions.TypeDeBordObjet.CoinBasDroit
			If mCC.IsOnCoin(PtC, Pt, 4) = True Then Return Fonctions.TypeDeBordObjet.Milieu
			Return Fonctions.TypeDeBordObjet.NullePart
		End Function

		''' <summary>
		''' Widens the edited image's stored rectangle before the hit test. Offset(-4,-4) followed
		''' by Inflate(8,8) turns (100,50,200,80) into (88,38,216,96). That extends the area 12
		''' pixels to the left and top and 4 pixels to the right and bottom.
		''' </summary>
		Private Function IsAlwaysOnIMAGE(ByVal x As Integer, ByVal y As Integer) As Boolean
			If IsNewCarte = True Then Exit Function
			If mCC.onImage Is Nothing Then Return False
			' Vérifie la présence de l'objet lui même
			Dim myImage As Carte.Couches.Images.MyImage = mImages.Item(mCC.onImage.Calque)
			If myImage Is Nothing Then Return False
			Dim R As New Rectangle(myImage.X, myImage.Y, myImage.Width, myImage.Height)
			R.Offset(-4, -4)
			R.Inflate(4 * 2, 4 * 2)
			If R.Contains(x, y) = True Then Return True
			' Si aucune affirmation positive
		End Function

		''' <summary>
		''' Rebuilds the clone's rectangle from the pointer. The opposite corner stays fixed because
		''' each size is computed from R.Top or R.Left before X or Y moves. For top-left on
		''' (10,20,100,50) with the mouse at (30,40): height 50-20=30, Y=40, width 100-20=80, X=30.
		''' The right edge stays at 110 and the bottom at 70. Milieu centres the image on the
		''' pointer.
		''' </summary>
		Private Function DeplacementCoinImageEnCours(ByVal x As Integer, ByVal y As Integer)
			If IsNewCarte = True Then Exit Function
			Try
				Dim R As New Rectangle(mCC.onImage.X, mCC.onImage.Y, mCC.onImage.Width, mCC.onImage.Height)
				Select Case Fonctions.mModeIMAGE
					Case Fonctions.ModeDeplacementImage.CoinBasDroit
						R.Height = y - R.Top
						R.Width = x - R.Left
					Case Fonctions.ModeDeplacementImage.CoinBasGauche
						R.Height = y - R.Top
						R.Width = R.Width - (x - R.Left)
						R.X = x
					Case Fonctions.ModeDeplacementImage.CoinHautDroit
						R.Width = x - R.Left
						R.Height = R.Height - (y - R.Top)
						R.Y = y
					Case Fonctions.ModeDeplacementImage.CoinHautGauche
						R.Height = R.Height - (y - R.Top)
						R.Y = y
						R.Width = R.Width - (x - R.Left)
						R.X = x
					Case Fonctions.ModeDeplacementImage.Milieu
						R.Y = y - (R.Height / 2)
						R.X = x - (R.Width / 2)
				End Select
				mCC.onImage.SetBounds(R)
				mCC.P.Invalidate()
			Catch ex As Exception
				' Any failure during a drag commits whatever bounds the clone already has.
				DefinitionDeplacementIMAGEFin()
			End Try
		End Function

		''' <summary>
		''' A click on an image starts its edit: a copy (mCC.onImage) follows the mouse, and the
		''' handle under the pointer, a corner or the centre, says whether it is resized or moved.
		''' </summary>
		Public Sub DefinitionDeplacementIMAGEDebut(ByVal x As Integer, ByVal y As Integer)
			If IsNewCarte = True Then Exit Sub
			Dim Im As Carte.Couches.Images.MyImage = mImages.GetImage(x, y)
			If Im Is Nothing Then Exit Sub
			' Clicking another image commits the previous one. Clicking the same image keeps the
			' existing clone, so a new drag starts from its current bounds.
			If mCC.onImage IsNot Nothing AndAlso mCC.onImage.Calque <> Im.Calque Then TermineDeplacementIMAGE()
			If mCC.onImage Is Nothing Then
				mCC.onImage = CType(Im.Clone, Carte.Couches.Images.MyImage)
				Mode = ModeEnum.ModifieImage
			End If
			' The handle type is converted by numeric value into the drag mode read by
			' DeplacementCoinImageEnCours.
			Fonctions.mModeIMAGE = CType(IsOnBorderIMAGE(x, y), Fonctions.ModeDeplacementImage)
			mCC.P.Invalidate()
		End Sub

		''' <summary>
		''' Copies the clone's bounds into the stored image with the same layer name and redraws;
		''' the clone stays in place.
		''' </summary>
		Public Function DefinitionDeplacementIMAGEFin()
			If IsNewCarte = True Then Exit Function
			If mCC.onImage Is Nothing Then Exit Function
			mImages.Item(mCC.onImage.Calque).SetBounds(mCC.onImage)
			RedrawImages()
		End Function

		''' <summary>
		''' Ends editing: it resets the mode and drag state, commits the clone, disposes it, and
		''' redraws. With no clone, it only resets the mode and drag state.
		''' </summary>
		Public Function TermineDeplacementIMAGE()
			If IsNewCarte = True Then Exit Function
			Mode = ModeEnum.Aucun
			Fonctions.mModeIMAGE = Fonctions.ModeDeplacementImage.Normal
			If mCC.onImage IsNot Nothing Then
				mImages.Item(mCC.onImage.Calque).SetBounds(mCC.onImage)
				mCC.onImage.Dispose()
				mCC.onImage = Nothing
				RedrawImages()
			End If
		End Function
#End Region

#End Region

	End Class
End Namespace
