' Provides a tool window for editing the map's named icon groups, where each group holds an image
' file, a parent type from TypeDeParent, an optional layer name, a filter on a variable, a size,
' transparency settings and an opacity. SetCarteControl has to run first, because it binds the map
' control and its icon collection, which Init, the list refreshers and every handler then read.
' Field values are copied into a new group by the add handler or into the selected group by
' ChangeProprietes. Redraw then rebuilds the map's icon layer and final bitmap. A second panel,
' Dispo, draws every group around its center and lets the user drag each group's relative offset
' with the mouse.
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Carte.Couches.Icones
Imports Selrazo.Config.Déclarations

Namespace Formes.Dessin.Icones
    Public Class DessinIcones
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region "Declarations"
        ''' <summary>
        ''' Created up front so ListeVariables can iterate a set even when the map has no table and
        ''' no layer set has been picked yet.
        ''' </summary>
        Dim Vars As New MyVariables

        ''' <summary>
        ''' Win32 SetParent from user32, which moves a window handle under a new parent window.
        ''' </summary>
        Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

        '-------------------- Declaration des variables ----------------------
        Dim mCC As CartesControl

        '-------------------- Declaration des variables ----------------------
        Friend mIcones As MyIcones

        ''' <summary>
        ''' Key of the group being dragged in Dispo; it is empty when no drag is under way, and the
        ''' mouse handlers test for that.
        ''' </summary>
        Dim SelIcone As String
#End Region

#Region " Champs de texte transparent "
        ''' <summary>
        ''' The calling form becomes the owner, so this window stays above it and is minimized and
        ''' closed with it.
        ''' </summary>
        Public Sub New(ByVal Appliform As Form)
            MyBase.New()
            Me.InitializeComponent()
            ' TopMost keeps the tool window visible over other windows while the user edits the
            ' map beneath it.
            Me.TopMost = True
            Me.Owner = Appliform
        End Sub
#End Region

#Region "Initialisations"
        ''' <summary>
        ''' Must be called before Init or any handler runs, because they all dereference mCC and
        ''' mIcones.
        ''' </summary>
        Friend Sub SetCarteControl(ByVal CC As CartesControl)
            mCC = CC
            ' On the first call mIcones is still Nothing while these checkboxes are set, so their
            ' CheckedChanged handlers exit early instead of writing back or redrawing; mIcones is
            ' assigned only afterwards.
            IsDrawOnlyIntersect.Checked = mCC.mCarte.mIcones.IsDrawOnlyIntersect
            IsLegend.Checked = mCC.mCarte.mIcones.IsLegend
            mIcones = mCC.mCarte.mIcones
            Init()
        End Sub

        ''' <summary>
        ''' Rebuilds the parent-type combo from the enum names and resets it to Carte, then
        ''' refreshes the group list and the variable list and repaints the layout panel.
        ''' </summary>
        Friend Sub Init()
            Dim TypeOfParent As String

            IconeDest.Items.Clear()
            ' The items are the exact enum names, so the case-sensitive Enum.Parse calls later in
            ' the class succeed on any item the user picks.
            For Each TypeOfParent In [Enum].GetNames(GetType(SELRAZO.Carte.Fonctions.TypeDeParent))
                IconeDest.Items.Add(TypeOfParent)
            Next
            IconeDest.Text = SELRAZO.Carte.Fonctions.TypeDeParent.Carte.ToString()

            ReInitLGR()

            ' The variable list is filled only when the map has a table; otherwise Vars keeps its
            ' current set.
            If mCC.mCarte.TableSELRAZO IsNot Nothing Then
                Vars = mCC.mCarte.Variables
                ListeVariables()
            End If

            IsLegend.Checked = mIcones.IsLegend
            IsDrawOnlyIntersect.Checked = mIcones.IsDrawOnlyIntersect

            Dispo.Invalidate()

        End Sub

        ''' <summary>
        ''' Picks the variable set that matches the parent type and the chosen layer name, then
        ''' rebuilds ListVar with name, type, format and label columns.
        ''' </summary>
        Private Function ListeVariables()

            '-------------------------------------------------------
            ' Fill the VAR listbox. 
            '-------------------------------------------------------

            Dim TPO As Carte.Fonctions.TypeDeParent

            ' Parse ignores case here, and any text that fails to parse, such as an empty combo,
            ' falls back to Carte.
            Try
                TPO = CType([Enum].Parse(GetType(SELRAZO.Carte.Fonctions.TypeDeParent), IconeDest.Text, True), SELRAZO.Carte.Fonctions.TypeDeParent)
            Catch ex As Exception
                TPO = SELRAZO.Carte.Fonctions.TypeDeParent.Carte
            End Try

            Select Case TPO

                Case SELRAZO.Carte.Fonctions.TypeDeParent.Carte
                    If mCC.mCarte.TableSELRAZO IsNot Nothing Then
                        Vars = mCC.mCarte.Variables
                    End If

                ' For the layer-based types, Vars changes only when NomGroupe names a key present
                ' in mListeCouches; an empty or unknown name leaves the previous variable set
                ' shown.
                Case SELRAZO.Carte.Fonctions.TypeDeParent.Point
                    If NomGroupe.Text <> "" Then
                        If mCC.mCarte.mListeCouches.CleExiste(NomGroupe.Text) Then

                            Vars = mCC.mCarte.mListeCouches(NomGroupe.Text).Variables

                        End If
                    End If

                Case SELRAZO.Carte.Fonctions.TypeDeParent.Polygone
                    If NomGroupe.Text <> "" Then
                        If mCC.mCarte.mListeCouches.CleExiste(NomGroupe.Text) Then
                            Vars = mCC.mCarte.mListeCouches(NomGroupe.Text).Variables
                        End If
                    End If

                Case SELRAZO.Carte.Fonctions.TypeDeParent.Reseau
                    If NomGroupe.Text <> "" Then
                        If mCC.mCarte.mListeCouches.CleExiste(NomGroupe.Text) Then
                            Vars = mCC.mCarte.mListeCouches(NomGroupe.Text).Variables
                        End If
                    End If
            End Select

            Dim i As Integer
            Dim item As ListViewItem
            Dim ss As String
            Dim s As String

            ' Columns are cleared and re-added on each call, so headers follow the current
            ' language strings; BeginUpdate and EndUpdate stop the list repainting row by row.
            ListVar.Columns.Clear()
            ListVar.BeginUpdate()
            ListVar.Items.Clear()

            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
            ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

            For i = 0 To Vars.Count - 1
                s = Vars(i).Nom
                item = New ListViewItem(s)
                ss = Vars(i).mType.ToString()
                item.SubItems.Add(ss)
                item.SubItems.Add(Vars(i).mFormat)
                item.SubItems.Add(Vars(i).Label)

                ' Only types "N" and "C" are added to the list, with image 0 or 1; a variable of
                ' any other type gets a ListViewItem that is never shown.
                If ss = "N" Then ' numérique sans décimale
                    ListVar.Items.Add(item).ImageIndex = 0
                ElseIf ss = "C" Then ' variable caractère
                    ListVar.Items.Add(item).ImageIndex = 1
                End If
            Next
            ListVar.EndUpdate()


        End Function

        ''' <summary>
        ''' Refills the group combo from the icon collection's keys and keeps the current selection
        ''' when it still exists; otherwise it selects the first group, or selects nothing if the
        ''' collection is empty.
        ''' </summary>
        Friend Sub ReInitLGR()
            '-------------------------------------------------------
            ' Mise à jour de la liste de couches d'icones
            '-------------------------------------------------------
            Dim de As DictionaryEntry

            ListeGR.Items.Clear()
            For Each de In mCC.mCarte.mIcones
                ListeGR.Items.Add(de.Key)
            Next

            ' SelGR holds the key of the group being edited; a rename or delete can leave it
            ' pointing at a missing key, which is why the fallback to item 0 exists.
            If mIcones.CleExiste(SelGR.Text) Then
                ListeGR.Text = SelGR.Text
            Else
                If ListeGR.Items.Count > 0 Then ListeGR.Text = CStr(ListeGR.Items(0))
            End If

        End Sub

        ''' <summary>
        ''' Loads the selected group's stored values into the editing fields; callers check first
        ''' that SelGR names an existing group, because the lookup result is used without a Nothing
        ''' test.
        ''' </summary>
        Friend Sub ReInitIcone()
            Dim Ico As MyIcone
            '----------------------------------------------
            ' Reinitialise les propriétés de l'icone
            ' sélectionnée
            '----------------------------------------------
            Ico = mIcones(SelGR.Text)

            ' IconeDest is set before NomGroupe, so any group list that
            ' IconeDest_SelectedIndexChanged rebuilds is in place before the stored group name is
            ' applied over its default first item.
            IconeDest.Text = Ico.IconeDest.ToString()
            NomGroupe.Text = Ico.NomGroupe
            Fic.Text = Ico.Fichier
            FiltreVar.Text = Ico.FiltreVar
            FiltreOp.Text = Ico.FiltreOp
            FiltreValue.Text = Ico.FiltreValue
            L.Value = Ico.Width
            H.Value = Ico.Height
            IsTransparent.Checked = Ico.IsTransparent
            PTrans.BackColor = Ico.ColorTransparent
            Opac.Value = Ico.Opacite
            Dispo.Invalidate()
        End Sub

#End Region

#Region "Choix du groupe d'icônes à éditer"

        ''' <summary>
        ''' Switches the editing fields to another group only when the combo text is an existing
        ''' key, so typing a partial name has no effect.
        ''' </summary>
        Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
            If mIcones.CleExiste(ListeGR.Text) Then
                SelGR.Text = ListeGR.Text
                ReInitIcone()
            End If
        End Sub

#End Region

#Region "Légende"

        ''' <summary>
        ''' Redraws only when the legend property dialog reports a change by returning True.
        ''' </summary>
        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            If mCC.mCarte.mIcones.mLegend.SetProprietes() Then
                Redraw()
            End If
        End Sub

        ''' <summary>
        ''' The Nothing guard covers the events raised while SetCarteControl initializes the
        ''' checkboxes.
        ''' </summary>
        Private Sub IsLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsLegend.CheckedChanged
            If mIcones Is Nothing Then Exit Sub
            mIcones.IsLegend = IsLegend.Checked
            Redraw()
        End Sub

        Private Sub IsDrawOnlyIntersect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsDrawOnlyIntersect.CheckedChanged
            If mIcones Is Nothing Then Exit Sub
            mIcones.IsDrawOnlyIntersect = IsDrawOnlyIntersect.Checked
            Redraw()
        End Sub
#End Region

#Region " Tranparence "
        ''' <summary>
        ''' Seeding the color dialog with the current color means a cancelled dialog writes back the
        ''' same color, leaving it unchanged.
        ''' </summary>
        Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PTrans.Click
            Dim P As PictureBox

            P = CType(sender, PictureBox)
            CDCol.Color = P.BackColor
            CDCol.ShowDialog()
            Invalidate(True)
            P.BackColor = CDCol.Color
        End Sub

        ''' <summary>
        ''' Lets the user pick the transparent color from the group's image; it does nothing without
        ''' a selected group, without an existing file, or when transparency is off.
        ''' </summary>
        Private Sub TransIcone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TransIcone.Click
            Dim Ico As MyIcone = mIcones(SelGR.Text)
            Dim bmp As System.Drawing.Bitmap
            If Ico Is Nothing OrElse System.IO.File.Exists(Ico.Fichier) = False OrElse IsTransparent.Checked = False Then Exit Sub

            Dim F As System.IO.FileInfo = New IO.FileInfo(Ico.Fichier)
            ' .ICO files skip the picker; every other image is loaded into a Bitmap so the color
            ' can be picked from it.
            If F.Extension.ToUpper = ".ICO" Then
            Else
                bmp = New Drawing.Bitmap(Ico.Fichier)
                Dim Dlg As New Selrazo.Utilities.Formes.Proprietes.ChoixCouleurTransparent(bmp, Me.PTrans.BackColor)
                ' The chosen color is copied whenever the dialog returns a non-zero result, that
                ' is, any result other than None.
                Dim res As Int32 = CInt(Dlg.ShowDialog)
                If res <> 0 Then
                    Me.PTrans.BackColor = Dlg.P.BackColor
                End If
                bmp.Dispose()
                Dlg.Close()
            End If

        End Sub
#End Region

#Region "Ajout/suppresion de groupe d'icones"

        Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Checks are ordered so that the cheapest failure is reported first: an empty name, then a
        ''' duplicate key, then a missing image file; only then is the new group built from the
        ''' fields.
        ''' </summary>
        Private Sub Ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim Ico As MyIcone

            '------------------------------------------------
            ' Verification du libelle
            '------------------------------------------------
            If AddGR.Text = "" Then
                LANGMESSAGES.GetAvertissement("Carte.158")
                Exit Sub
            End If

            '---------------------------------------------------------------
            ' Contrôle que le libellé n'existe pas déjà !
            '---------------------------------------------------------------
            If mIcones.CleExiste(AddGR.Text) Then
                LANGMESSAGES.GetAvertissement("Carte.132", "GR", AddGR.Text)
                Exit Sub
            End If


            '---------------------------------------------------------------
            ' Vérification de l'existence d'un fichier icône
            '---------------------------------------------------------------
            If System.IO.File.Exists(Fic.Text) = False Then
                ' This message is a fixed French text rather than a string from LANGMESSAGES.
                MsgBox("Vous devez d'abord sélectionner un fichier icône ou image.", MsgBoxStyle.Information, LANGMESSAGES.GetStringByNumber("Avertissement"))
                Exit Sub
            End If

            '------------------------------------------------
            ' Création du nouveau groupe d'icones
            '------------------------------------------------
            Ico = New MyIcone()
            Ico.Fichier = Fic.Text
            Ico.FiltreVar = FiltreVar.Text
            Ico.FiltreOp = FiltreOp.Text
            Ico.FiltreValue = FiltreValue.Text
            Ico.Width = CInt(L.Value)
            Ico.Height = CInt(H.Value)
            Ico.IsTransparent = IsTransparent.Checked
            Ico.ColorTransparent = PTrans.BackColor
            Ico.Opacite = CShort(Opac.Value)
            Try
                ' The parse here is case-sensitive, unlike ListeVariables; the combo items are
                ' exact enum names, and any other text falls back to Carte.
                Ico.IconeDest = CType([Enum].Parse(GetType(SELRAZO.Carte.Fonctions.TypeDeParent), IconeDest.Text), SELRAZO.Carte.Fonctions.TypeDeParent)
            Catch ex As Exception
                Ico.IconeDest = SELRAZO.Carte.Fonctions.TypeDeParent.Carte
            End Try
            Ico.NomGroupe = NomGroupe.Text
            'Ajout du groupe d'icones à la liste
            mIcones.Add(AddGR.Text, Ico)
            ' SelGR is set before ReInitLGR so that the refresh keeps the new group selected
            ' instead of falling back to the first one.
            SelGR.Text = AddGR.Text

            'Réinitialisation des différents contrôles
            ReInitLGR()
            Redraw()
            P.Invalidate()
            Dispo.Invalidate()
        End Sub

        ''' <summary>
        ''' Renames by cloning the selected group, removing the old key and adding the clone under
        ''' the new name, so all the group's settings carry over.
        ''' </summary>
        Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
            Dim Ico As MyIcone
            'Renommer le groupe d'icones selectionne
            If mIcones.CleExiste(SelGR.Text) Then
                '---------------------------------------------------------------
                ' Vérification du libellé
                '---------------------------------------------------------------
                If AddGR.Text = "" Then

                    LANGMESSAGES.GetAvertissement("Carte.158")
                    Exit Sub
                End If

                '---------------------------------------------------------------
                ' Contrôle que le libellé n'existe pas déjà !
                '---------------------------------------------------------------
                If mIcones.CleExiste(AddGR.Text) Then

                    LANGMESSAGES.GetAvertissement("Carte.132", "GR", AddGR.Text)
                    Exit Sub
                End If

                '---------------------------------------------------------------
                ' Demande de confirmation
                '---------------------------------------------------------------
                If LANGMESSAGES.GetOkCancel("Carte.129", "GR", SelGR.Text) = DialogResult.OK Then
                    ' The clone is taken before Remove, so the settings survive even if removing
                    ' the key disposes of or alters the stored object.
                    Ico = CType(mIcones.Item(SelGR.Text).Clone, MyIcone)
                    mIcones.Remove(SelGR.Text)
                    mIcones.Add(AddGR.Text, Ico)
                    ' SelGR still holds the old name, so ReInitLGR finds no such key and selects
                    ' the first group in the list.
                    ReInitLGR()
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.131")
            End If
        End Sub

        ''' <summary>
        ''' Deletes the selected group after confirmation, then refreshes the list, the map and the
        ''' layout panel.
        ''' </summary>
        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            'Suppression du groupe d'icones selectionne
            If mIcones.CleExiste(SelGR.Text) Then

                '---------------------------------------------------------------
                ' Demande de confirmation
                '---------------------------------------------------------------
                If LANGMESSAGES.GetOkCancel("Carte.128", "GR", SelGR.Text) = DialogResult.OK Then
                    mIcones.Remove(SelGR.Text)
                    ' Cleared before ReInitLGR, which then selects the first group left.
                    SelGR.Text = ""
                    ReInitLGR()
                    Redraw()
                    Dispo.Invalidate()
                End If
            Else
                LANGMESSAGES.GetAvertissement("Carte.131")
            End If
        End Sub

#End Region

#Region "Choix du fichier icone de base + demande d'aperçu"

        ''' <summary>
        ''' Fills only the file field; the path reaches a group when the add or apply button copies
        ''' the fields.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            Dim DIALOG As New SELRAZO.Windows.Forms.Librairies.OpenFile
            DIALOG.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs("IMAGES")
            ' The single filter entry covers the image types offered, including .ico, which the
            ' transparency picker treats differently.
            DIALOG.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.ico)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.ico"
            Dim result As DialogResult
            result = DIALOG.ShowDialog()
            If result = DialogResult.OK Then
                Fic.Text = DIALOG.FileName
            End If
        End Sub

        ''' <summary>
        ''' Applies the edited fields to the selected group, then rebuilds the map's icon layer.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            ChangeProprietes()
            Redraw()
        End Sub

#End Region

#Region "Réaffectation des propriétés modifiées"

        ''' <summary>
        ''' Writes the editing fields straight into the group object stored in mIcones, so no re-add
        ''' is needed, and then repaints both previews.
        ''' </summary>
        Private Sub ChangeProprietes()
            Dim Ico As MyIcone
            'Permet de transferer les propriétés entrées dans
            'les champs de saisies dans la structure Icone
            Ico = mIcones(SelGR.Text)

            ' Without a selected group nothing is written and the previews are not repainted.
            If Ico Is Nothing Then Exit Sub

            Ico.Fichier = Fic.Text
            Ico.FiltreVar = FiltreVar.Text
            Ico.FiltreOp = FiltreOp.Text
            Ico.FiltreValue = FiltreValue.Text
            Ico.Width = CInt(L.Value)
            Ico.Height = CInt(H.Value)
            Ico.IsTransparent = IsTransparent.Checked
            Ico.ColorTransparent = PTrans.BackColor
            Ico.Opacite = CShort(Opac.Value)


            Try
                ' A parent type that fails to parse is stored as Carte rather than aborting the
                ' whole update.
                Ico.IconeDest = CType([Enum].Parse(GetType(SELRAZO.Carte.Fonctions.TypeDeParent), IconeDest.Text), SELRAZO.Carte.Fonctions.TypeDeParent)
            Catch ex As Exception
                Ico.IconeDest = SELRAZO.Carte.Fonctions.TypeDeParent.Carte
            End Try

            Ico.NomGroupe = NomGroupe.Text
            P.Invalidate()
            Dispo.Invalidate()
        End Sub

#End Region

#Region "Affichage des icônes"

        ''' <summary>
        ''' The progress bar is set to two steps: the icon layer is rebuilt first, then the final
        ''' bitmap that contains it, and then the map control is repainted.
        ''' </summary>
        Private Sub Redraw()
            '-------------------------------------------------------
            ' Redessine tous les objets de l'étude
            '-------------------------------------------------------
            mCC.InitialiseProgressBar(2)
            mCC.onDemarreProgress()
            mCC.mCarte.RedrawIcones()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()

        End Sub

        ''' <summary>
        ''' Centers the selected group's legend image in P, for example a 100-pixel-wide box and a
        ''' 32-pixel icon give x = (100 - 32) / 2 = 34.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
            Dim Ico As MyIcone

            Ico = mIcones(SelGR.Text)
            ' No preview is painted when no group is selected or when its image file no longer
            ' exists.
            If Ico Is Nothing OrElse IO.File.Exists(Ico.Fichier) = False Then Exit Sub


            Ico.DrawLegende(e.Graphics, New RectangleF(CSng((P.Width - Ico.Width) / 2), CSng((P.Height - Ico.Height) / 2), CSng(Ico.Width), CSng(Ico.Height)))

        End Sub
#End Region

#Region "Configuration de la disposition des icones (trame)"
        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            Redraw()
        End Sub

        ''' <summary>
        ''' Draws a dashed grid centered on Dispo, then for each group a gray line from the center
        ''' to its Relative offset, and the icon itself drawn about the center.
        ''' </summary>
        Private Sub Dispo_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Dispo.Paint
            Dim de As DictionaryEntry
            Dim ico As MyIcone
            Dim gpx As Pen
            Dim i As Integer

            For Each de In mIcones
                ico = CType(de.Value, MyIcone)

                'Tracage du cadre principal
                gpx = New Pen(Color.LightGray, 1)
                gpx.DashStyle = Drawing2D.DashStyle.Dash

                ' Grid lines run outward from the center every Pas pixels up to 96; with Pas = 16
                ' there are lines at +16 to +96 (six) and at 0 to -96 (seven, including the center
                ' line).
                For i = CInt(Pas.Value) To +96 Step CInt(Pas.Value)
                    e.Graphics.DrawLine(gpx, CInt(Dispo.Width / 2 + i), 0, CInt(Dispo.Width / 2 + i), Dispo.Height)
                    e.Graphics.DrawLine(gpx, 0, CInt(Dispo.Height / 2 + i), Dispo.Width, CInt(Dispo.Height / 2 + i))
                Next
                For i = 0 To -96 Step CInt(-Pas.Value)
                    e.Graphics.DrawLine(gpx, CInt(Dispo.Width / 2 + i), 0, CInt(Dispo.Width / 2 + i), Dispo.Height)
                    e.Graphics.DrawLine(gpx, 0, CInt(Dispo.Height / 2 + i), Dispo.Width, CInt(Dispo.Height / 2 + i))
                Next
                gpx.Dispose()

                ' Relative is an offset from Dispo's center, so the line shows how far each group
                ' sits from its anchor.
                e.Graphics.DrawLine(Pens.Gray, CInt(Dispo.Width / 2), CInt(Dispo.Height / 2), CInt(Dispo.Width / 2 + ico.Relative.X), CInt(Dispo.Height / 2 + ico.Relative.Y))

                ' Each icon gets the panel center as its origin, and Draw applies the group's own
                ' offset from there.
                ico.Draw(e.Graphics, New Point(CInt(Dispo.Width / 2), CInt(Dispo.Height / 2)))

            Next
        End Sub

#Region "Déplacement d'icones"
        ''' <summary>
        ''' Converts the click to center-relative coordinates, for example a 200 by 200 panel
        ''' clicked at (130, 90) gives (30, -10), and records the group under it as the one to drag.
        ''' </summary>
        Private Sub Dispo_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Dispo.MouseDown
            Select Case e.Button
                Case System.Windows.Forms.MouseButtons.Left
                    If IsOnIcone(CInt(e.X - Dispo.Width / 2), CInt(e.Y - Dispo.Height / 2)) Then
                        SelIcone = GetIcone(CInt(e.X - Dispo.Width / 2), CInt(e.Y - Dispo.Height / 2))
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' While the left button is held, the dragged group's center follows the pointer in
        ''' center-relative coordinates and the position is shown in Pos; this changes the stored
        ''' Relative offset directly.
        ''' </summary>
        Private Sub Dispo_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Dispo.MouseMove
            Dim Pt As Point
            Select Case e.Button
                Case System.Windows.Forms.MouseButtons.Left
                    If SelIcone <> "" Then
                        If mIcones.CleExiste(SelIcone) Then
                            Pt = New Point(CInt(e.X - Dispo.Width / 2), CInt(e.Y - Dispo.Height / 2))
                            mIcones(SelIcone).Relative = Pt
                            Pos.Text = "X = " & Pt.X.ToString & " ; Y = " & Pt.Y.ToString
                            Dispo.Invalidate()
                        End If
                    End If
                ' With no button pressed, the cursor changes to SizeAll over any icon, showing
                ' that it can be dragged.
                Case System.Windows.Forms.MouseButtons.None
                    If IsOnIcone(CInt(e.X - Dispo.Width / 2), CInt(e.Y - Dispo.Height / 2)) Then
                        Dispo.Cursor = Cursors.SizeAll
                    Else
                        Dispo.Cursor = Cursors.Default
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Ends the drag by clearing SelIcone and the position text; the new offset stays in the
        ''' group.
        ''' </summary>
        Private Sub Dispo_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Dispo.MouseUp
            Select Case e.Button
                Case System.Windows.Forms.MouseButtons.Left
                    If SelIcone <> "" Then
                        If mIcones.CleExiste(SelIcone) Then
                            SelIcone = ""
                            Pos.Text = ""
                            Dispo.Invalidate()
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Hit test in center-relative coordinates: each group's box is centered on its Relative
        ''' offset, for example offset (30, -10) and size 20 by 20 gives x from 20 to 39 and y from
        ''' -20 to -1, since Contains excludes the right and bottom edges.
        ''' </summary>
        Private Function IsOnIcone(ByVal x As Integer, ByVal y As Integer) As Boolean
            Dim de As DictionaryEntry
            Dim ico As MyIcone
            Dim rect As Rectangle

            ' When no group is hit, the loop ends and the function returns the Boolean default,
            ' False.
            For Each de In mIcones
                ico = CType(de.Value, MyIcone)
                rect = New Rectangle(CInt(ico.Relative.X - ico.Width / 2), CInt(ico.Relative.Y - ico.Height / 2), ico.Width, ico.Height)
                If rect.Contains(x, y) Then Return True
            Next
        End Function

        ''' <summary>
        ''' Uses the same boxes as IsOnIcone and returns the key of the first hit in the
        ''' collection's enumeration order, or Nothing when none is hit.
        ''' </summary>
        Private Function GetIcone(ByVal x As Integer, ByVal y As Integer) As String
            Dim de As DictionaryEntry
            Dim ico As MyIcone
            Dim rect As Rectangle

            For Each de In mIcones
                ico = CType(de.Value, MyIcone)
                rect = New Rectangle(CInt(ico.Relative.X - ico.Width / 2), CInt(ico.Relative.Y - ico.Height / 2), ico.Width, ico.Height)
                If rect.Contains(x, y) Then Return CStr(de.Key)
            Next
        End Function

        ''' <summary>
        ''' The grid spacing is read only while painting, so a repaint is enough to apply a new
        ''' step.
        ''' </summary>
        Private Sub Pas_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pas.ValueChanged
            Dispo.Invalidate()
        End Sub

        ''' <summary>
        ''' Shows the layer-name combo only for layer-based parent types, fills it with the matching
        ''' layer keys, selects the first one and reloads the variables.
        ''' </summary>
        Private Sub IconeDest_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IconeDest.SelectedIndexChanged
            ' This parse has no fallback; it relies on the combo holding one of the exact enum
            ' names added by Init.
            Select Case CType([Enum].Parse(GetType(SELRAZO.Carte.Fonctions.TypeDeParent), IconeDest.Text), SELRAZO.Carte.Fonctions.TypeDeParent)
                Case SELRAZO.Carte.Fonctions.TypeDeParent.Carte
                    NomGroupe.Visible = False
                    LabNomGroupe.Visible = False
                    ListeVariables()
                Case SELRAZO.Carte.Fonctions.TypeDeParent.Point
                    ' ListeVariables then looks the chosen key up in mListeCouches; if it is not
                    ' found there, the variable list keeps its previous set.
                    If mCC.mCarte.Points.Count > 0 Then
                        NomGroupe.Visible = True
                        LabNomGroupe.Visible = True
                        NomGroupe.Items.Clear()
                        Dim de As DictionaryEntry
                        For Each de In mCC.mCarte.Points
                            NomGroupe.Items.Add(de.Key)
                        Next
                        NomGroupe.Text = CStr(NomGroupe.Items(0))
                        ListeVariables()
                    Else
                        NomGroupe.Visible = False
                        LabNomGroupe.Visible = False
                        ' When the map has no layer of the requested type, the selection is pushed
                        ' back to Carte and the layer-name combo is hidden.
                        IconeDest.Text = SELRAZO.Carte.Fonctions.TypeDeParent.Carte.ToString()
                    End If
                Case SELRAZO.Carte.Fonctions.TypeDeParent.Polygone
                    If mCC.mCarte.Polygones.Count > 0 Then
                        NomGroupe.Visible = True
                        LabNomGroupe.Visible = True
                        NomGroupe.Items.Clear()
                        Dim de As DictionaryEntry
                        For Each de In mCC.mCarte.Polygones
                            NomGroupe.Items.Add(de.Key)
                        Next
                        NomGroupe.Text = CStr(NomGroupe.Items(0))
                        ListeVariables()
                    Else
                        NomGroupe.Visible = False
                        LabNomGroupe.Visible = False
                        IconeDest.Text = SELRAZO.Carte.Fonctions.TypeDeParent.Carte.ToString()
                    End If
                Case SELRAZO.Carte.Fonctions.TypeDeParent.Reseau
                    If mCC.mCarte.Reseaux.Count > 0 Then
                        NomGroupe.Visible = True
                        LabNomGroupe.Visible = True
                        NomGroupe.Items.Clear()
                        Dim de As DictionaryEntry
                        For Each de In mCC.mCarte.Reseaux
                            NomGroupe.Items.Add(de.Key)
                        Next
                        NomGroupe.Text = CStr(NomGroupe.Items(0))
                        ListeVariables()
                    Else
                        NomGroupe.Visible = False
                        LabNomGroupe.Visible = False
                        IconeDest.Text = SELRAZO.Carte.Fonctions.TypeDeParent.Carte.ToString()
                    End If
            End Select
        End Sub

#End Region

#End Region

    End Class

End Namespace
