' Provides a tool window for placing, moving and deleting town points on a map layer. In drawing
' mode it takes the map panel's mouse, paint and zoom events away from the map control, turns a
' left-button release into real map coordinates and shows them in the X/Y boxes, in map units or
' longitude/latitude. Clicks, typed coordinates and list selections all feed one selected point,
' which is painted as a larger highlighted disc above every town disc. Adding or removing an
' identifier updates the town collection, rebuilds its spatial index and refreshes the identifier
' list here and in the parent window. Closing gives the events back to the map control, redraws
' the layer and shows the parent again.
Imports Selrazo.Carte.Couches

Namespace Formes.Dessin.Points
    Public Class DessinVillesIdentifiants
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' Parent window, which may be Nothing; every call on it is guarded.
        ''' </summary>
        Private oParent As DessinVilles
        Private mCC As CartesControl
        Friend mVilles As MyVilles
        Private IsModif As Boolean = False
        Private ActiveZone As Integer = 0
        ''' <summary>
        ''' Set True while code itself writes TX, TY or IsLongLat, so the change handlers ignore
        ''' those edits; it starts True so nothing reacts before Load has filled the list.
        ''' </summary>
        Private IsLock As Boolean = True
        ''' <summary>
        ''' Records whether this form's handlers are attached to the panel, so SetHandlers and
        ''' RemoveHandlers each run only once per attach/detach cycle and the map control's own
        ''' handlers are restored exactly once.
        ''' </summary>
        Private IsHandled As Boolean = False
        ''' <summary>
        ''' Starts as DessinEnCours, but the mouse handlers only receive events after the C_DESSIN
        ''' button attaches them.
        ''' </summary>
        Private Mode As ModeEnum = ModeEnum.DessinEnCours
        ''' <summary>
        ''' Selected point in real map coordinates, shared by clicks, typed text and list selection,
        ''' and drawn highlighted by DrawPoints.
        ''' </summary>
        Private mSelPoint As Parseur.GeoProjections.MyTriPoint

        ''' <summary>
        ''' Keeps the window above the application form that owns it; coordinates start in map units
        ''' (X/Y).
        ''' </summary>
        Public Sub New(ByVal oP As DessinVilles, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Vs As MyVilles)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()
            oParent = oP
            mCC = CC
            mVilles = Vs
            IsLongLat.Checked = False
            LX.Text = "X"
            LY.Text = "Y"
            Me.TopMost = True
            Me.Owner = AppliForm

        End Sub

        Private Enum ModeEnum
            Aucun
            DessinEnCours
        End Enum

        Private Sub DessinVillesIdentifiants_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ReInitLID()
            IsLock = False
        End Sub

        ''' <summary>
        ''' Rebuilds the list in the collection's order, then cascades to the parent so both
        ''' identifier lists stay in step.
        ''' </summary>
        Friend Sub ReInitLID()
            ' On ré-initialise les identifiants
            ListeID.Items.Clear()
            ListeID.BeginUpdate()
            For I As Integer = 0 To mVilles.Count - 1
                ListeID.Items.Add(mVilles.Item(I).Identifiant)
            Next
            ListeID.EndUpdate()
            If Not oParent Is Nothing Then oParent.ReInitLID()
        End Sub

        ''' <summary>
        ''' Handlers are detached first so the map control gets its own back; Redraw then rebuilds
        ''' the layer with the current towns before the parent is refreshed and shown.
        ''' </summary>
        Private Sub DessinVillesIdentifiants_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
            If IsHandled = True Then
                RemoveHandlers()
            End If
            Mode = ModeEnum.Aucun
            Redraw()
            If Not oParent Is Nothing Then
                oParent.ReInitLID()
                oParent.Visible = True
            End If

        End Sub

        ''' <summary>
        ''' The map control's handlers are removed before these are attached, so a click is not
        ''' handled by both.
        ''' </summary>
        Private Sub SetHandlers()
            If IsHandled = False Then
                mCC.RemoveHandlers()
                AddHandler mCC.P.MouseDown, AddressOf Me.P_MouseDown
                AddHandler mCC.P.MouseMove, AddressOf Me.P_MouseMove
                AddHandler mCC.P.MouseUp, AddressOf Me.P_MouseUp
                AddHandler mCC.P.Paint, AddressOf Me.P_Paint
                AddHandler mCC.ZoomChanged, AddressOf Me.ZoomChanged
                IsHandled = True
            End If
        End Sub

        ''' <summary>
        ''' After detaching, the map control's own handlers are put back, returning the panel to
        ''' normal behaviour.
        ''' </summary>
        Private Sub RemoveHandlers()
            If IsHandled = True Then
                RemoveHandler mCC.P.MouseDown, AddressOf Me.P_MouseDown
                RemoveHandler mCC.P.MouseMove, AddressOf Me.P_MouseMove
                RemoveHandler mCC.P.MouseUp, AddressOf Me.P_MouseUp
                RemoveHandler mCC.P.Paint, AddressOf Me.P_Paint
                RemoveHandler mCC.ZoomChanged, AddressOf Me.ZoomChanged
                mCC.SetHandlers()
                IsHandled = False
            End If
        End Sub

        ''' <summary>
        ''' If the layer is marked as drawn, asks for confirmation and saves it under its current
        ''' name; the window closes whatever the answer.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            If mVilles.IsDessine = True Then
                If Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.155") = DialogResult.OK Then
                    mVilles.SaveAs(mVilles.NomCouche, mCC.mCarte, False, True)
                End If
            End If
            Me.Close()
        End Sub

        ''' <summary>
        ''' Shows mSelPoint in the boxes; nothing happens when no point is selected. In long/lat
        ''' mode the point is first passed through ConversionDistancesEntree with the map
        ''' projection's unit, then transformed from the map projection to the projection from
        ''' ProjByID(1000) set to longitudes/latitudes.
        ''' </summary>
        Private Sub SetCoordonnees()
            If mSelPoint Is Nothing Then Exit Sub
            If IsLongLat.Checked Then
                ' On convertit pour afficher les coordonnees
                Dim PS As Parseur.GeoProjections.MyTriPoint = Parseur.GeoProjections.MyDISTANCE.ConversionDistancesEntree(mSelPoint, mCC.mCarte.Projection.Unite)
                Dim PG As Parseur.GeoProjections.IProjection = mCC.mCarte.Projection
                Dim PL As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
                PL.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                Dim MPT1 As New Parseur.GeoProjections.MyProjectionTransform
                MPT1.ProjectionSource = PG
                MPT1.ProjectionDestination = PL
                Try
                    Dim PTS As Parseur.GeoProjections.MyTriPoint
                    PTS = MPT1.Transform(PS)
                    ' Without the lock, setting TX would fire TX_TextChanged while TY still holds
                    ' the old value and overwrite mSelPoint with a mixed point.
                    IsLock = True
                    TX.Text = PTS.X.ToString
                    TY.Text = PTS.Y.ToString
                    IsLock = False
                Catch ex As System.Exception
                    ' If the transform throws, the display falls back to map units and the check
                    ' box is cleared under the lock, so CheckedChanged does not run again.
                    IsLock = True
                    IsLongLat.Checked = False
                    LX.Text = "X"
                    LY.Text = "Y"
                    TX.Text = mSelPoint.X.ToString
                    TY.Text = mSelPoint.Y.ToString
                    IsLock = False
                End Try
            Else
                IsLock = True
                TX.Text = mSelPoint.X.ToString
                TY.Text = mSelPoint.Y.ToString
                IsLock = False
            End If
        End Sub

        Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If Mode = ModeEnum.Aucun Then Exit Sub
            If e.Button = MouseButtons.Left AndAlso Mode = ModeEnum.DessinEnCours Then
            End If
        End Sub

        ''' <summary>
        ''' A left release in drawing mode turns the pixel position into real coordinates and
        ''' displays them; the panel is repainted after any button so the highlight follows.
        ''' </summary>
        Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If Mode = ModeEnum.Aucun Then Exit Sub
            If e.Button = MouseButtons.Left AndAlso Mode = ModeEnum.DessinEnCours Then
                Dim P1 As New PointF(e.X, e.Y)
                mSelPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(P1)
                SetCoordonnees()
            End If
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Shows the cursor's map data in the map control's panel and refreshes the mode label on
        ''' every move.
        ''' </summary>
        Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
            AfficheMode()
        End Sub

        Private Sub AfficheMode()
            Select Case Mode
                Case ModeEnum.Aucun
                    Label1.Text = "Aucune action"
                Case ModeEnum.DessinEnCours
                    Label1.Text = "Dessin en cours"
            End Select
        End Sub

        Private Sub ZoomChanged()
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' Uses a two-step progress bar; attaches the layer to the map if it has none yet, rebuilds
        ''' the layer image and the final map bitmap, then repaints the panel.
        ''' </summary>
        Private Sub Redraw()
            mCC.InitialiseProgressBar(2)
            mCC.onDemarreProgress()
            If mVilles.Carte Is Nothing Then
                mVilles.SetParentCarte(mCC.mCarte)
            End If
            mVilles.RedrawIABase()
            mCC.mCarte.RedrawBMPFinal()
            mCC.onFinProgress()
            mCC.P.Invalidate()
        End Sub

        ''' <summary>
        ''' The map is drawn first so the point discs are painted on top of it.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)

            mCC.mCarte.Draw(e.Graphics)
            DrawPoints(e.Graphics)
        End Sub

        ''' <summary>
        ''' Each town gets an 8-pixel disc centred on its screen position; a town at screen (100,
        ''' 50) gives the rectangle (96, 46, 8, 8).
        ''' </summary>
        Private Sub DrawPoints(ByVal g As Drawing.Graphics)
            Dim MP As New Selrazo.Utilities.Dessin.MyPuce("Defaut")

            ' On Dessine les points
            For I As Integer = 0 To mVilles.Count - 1
                Dim V As Selrazo.Carte.Couches.MyVille = mVilles.Item(I)
                Dim R As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(V.Coord)
                Dim RcI As New Rectangle(R.X - 4, R.Y - 4, 8, 8)
                MP.Back.Interieur.DrawDisque(g, RcI)
                MP.Back.Bord.DrawDisque(g, RcI)
            Next

            ' On Dessine le point défini par l'utilisateur
            If mSelPoint IsNot Nothing AndAlso Not (mSelPoint.X = 0 And mSelPoint.Y = 0) Then
                Dim R As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
                Dim RcI As New Rectangle(R.X - 5, R.Y - 5, 10, 10)
                ' The interior colour is changed only after the loop, on a MyPuce created for this
                ' paint, so only the selected disc is yellow and 10 pixels wide.
                MP.Back.Interieur.Col1 = Color.LightGoldenrodYellow
                MP.Back.Interieur.DrawDisque(g, RcI)
                MP.Back.Bord.DrawDisque(g, RcI)
            End If
        End Sub


        ''' <summary>
        ''' Typed text updates the highlight live, but only once both boxes parse as numbers; edits
        ''' made by code under IsLock are ignored.
        ''' </summary>
        Private Sub TX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TX.TextChanged, TY.TextChanged
            If IsLock = True Then Exit Sub
            If IsValideNumber() = True Then
                mSelPoint = GetReelCoordonnees()
                mCC.P.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Looks up the town by the selected identifier, shows its coordinates, then rebuilds
        ''' mSelPoint from the displayed text so it holds what the boxes show, converted back to map
        ''' units in long/lat mode.
        ''' </summary>
        Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
            Dim V As MyVille = mVilles(ListeID.Text)
            If Not V Is Nothing Then
                mSelPoint = V.Coord
                SetCoordonnees()
                mSelPoint = GetReelCoordonnees()
            End If
        End Sub

        ''' <summary>
        ''' Long/lat display is refused when the map has no projection: a warning is shown and the
        ''' box is unchecked under the lock; otherwise the labels change and the point is shown
        ''' again in the new units.
        ''' </summary>
        Private Sub IsLongLat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsLongLat.CheckedChanged
            If IsLock = True Then Exit Sub
            If IsLongLat.Checked = True Then
                If mCC.mCarte.Projection Is Nothing Then
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.150")
                    IsLock = True
                    IsLongLat.Checked = False
                    IsLock = False
                    Exit Sub
                End If
                LX.Text = "Longitude"
                LY.Text = "Latitude"
            Else
                LX.Text = "X"
                LY.Text = "Y"
            End If
            SetCoordonnees()


        End Sub

        ''' <summary>
        ''' Dots are replaced by commas before IsNumeric, so a dot typed as the decimal separator is
        ''' read like a comma.
        ''' </summary>
        Private Function IsValideNumber() As Boolean
            Dim X As String = TX.Text
            Dim Y As String = TY.Text
            X = X.Replace(".", ",")
            Y = Y.Replace(".", ",")
            If Not IsNumeric(X) Or Not IsNumeric(Y) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Checks, in order, a non-empty identifier, both boxes filled, both numeric, then in
        ''' long/lat mode longitude in (-180, 180] and latitude in (-90, 90]; -180 is rejected while
        ''' 180 is accepted. The first failure shows a message and returns False.
        ''' </summary>
        Private Function IsValide() As Boolean
            If AddID.Text = "" Then
                Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.166")
                Return False
            End If
            If TX.Text = "" Or TY.Text = "" Then
                MsgBox("Vous devez saisir des coordonnées pour le point !", MsgBoxStyle.Information, "Ajout de point")
                Return False
            End If
            Dim X As String = TX.Text
            Dim Y As String = TY.Text
            X = X.Replace(".", ",")
            Y = Y.Replace(".", ",")
            If Not IsNumeric(X) Or Not IsNumeric(Y) Then
                MsgBox("Vous devez saisir des coordonnées numériques pour le point !", MsgBoxStyle.Information, "Ajout de point")
                Return False
            End If

            ' On Test les coordonnees

            Dim DX As Double = CDbl(X)
            Dim DY As Double = CDbl(Y)
            If IsLongLat.Checked = True Then
                If DX <= -180 Or DX > 180 Then
                    MsgBox("La longitude du point doit être comprise entre -180 et 180 !", MsgBoxStyle.Information, "Ajout de point")
                    Return False
                End If
                If DY <= -90 Or DY > 90 Then
                    MsgBox("La latitude du point doit être comprise entre -90 et 90 !", MsgBoxStyle.Information, "Ajout de point")
                    Return False
                End If
            End If

            Return True
        End Function


        ''' <summary>
        ''' Same conversion as GetReelCoordonnees, but it goes on to the screen position in the
        ''' panel; a failed transform returns an empty PointF at (0, 0).
        ''' </summary>
        Private Function GetPointCarte() As PointF
            Dim X As String = TX.Text
            Dim Y As String = TY.Text
            X = X.Replace(".", ",")
            Y = Y.Replace(".", ",")
            Dim DX As Double = CDbl(X)
            Dim DY As Double = CDbl(Y)
            Dim P As New PointF
            If IsLongLat.Checked = True Then
                Dim PS As New Parseur.GeoProjections.MyTriPoint(DX, DY)
                Dim PD As Parseur.GeoProjections.IProjection = mCC.mCarte.Projection
                Dim PL As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
                PL.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                Dim MPT1 As New Parseur.GeoProjections.MyProjectionTransform
                MPT1.ProjectionSource = PL
                MPT1.ProjectionDestination = PD
                Try
                    Dim PTS As Parseur.GeoProjections.MyTriPoint
                    PTS = MPT1.Transform(PS)
                    Dim PTS2 As New Parseur.GeoProjections.MyTriPoint(PTS.X, PTS.Y)
                    P = mCC.mCarte.GetPTPBoxFromReelCoordonnees(PTS2)
                Catch ex As System.Exception
                    Return P
                End Try
            Else
                P = mCC.mCarte.GetPTPBoxFromReelCoordonnees(New Parseur.GeoProjections.MyTriPoint(DX, DY))
            End If
            Return P
        End Function

        ''' <summary>
        ''' Boxes must already hold numbers, since CDbl throws otherwise. In long/lat mode the
        ''' values go from the long/lat projection to the map projection, and a failed transform
        ''' returns (0, 0); otherwise they are taken as map units directly.
        ''' </summary>
        Private Function GetReelCoordonnees() As Parseur.GeoProjections.MyTriPoint
            Dim X As String = TX.Text
            Dim Y As String = TY.Text
            X = X.Replace(".", ",")
            Y = Y.Replace(".", ",")
            Dim DX As Double = CDbl(X)
            Dim DY As Double = CDbl(Y)
            Dim P As New Point
            If IsLongLat.Checked = True Then
                Dim PS As New Parseur.GeoProjections.MyTriPoint(DX, DY)
                Dim PD As Parseur.GeoProjections.IProjection = mCC.mCarte.Projection
                Dim PL As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
                PL.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                Dim MPT1 As New Parseur.GeoProjections.MyProjectionTransform
                MPT1.ProjectionSource = PL
                MPT1.ProjectionDestination = PD
                Try
                    Dim PTS As Parseur.GeoProjections.MyTriPoint
                    PTS = MPT1.Transform(PS)
                    Return PTS
                Catch ex As System.Exception
                    Return New Parseur.GeoProjections.MyTriPoint(0, 0)
                End Try
            Else
                Return New Parseur.GeoProjections.MyTriPoint(DX, DY)
            End If

        End Function

        ''' <summary>
        ''' An identifier that already exists has its town moved to the entered point; a new one
        ''' creates a town, parents it to the collection and adds it. The spatial index is rebuilt
        ''' in both cases so lookups follow the new position.
        ''' </summary>
        Private Sub AjouterPoint()
            If IsValide() = False Then Exit Sub
            Dim P As Parseur.GeoProjections.MyTriPoint = GetReelCoordonnees()
            If mVilles.ItemExiste(AddID.Text) = True Then
                ' On ajoute une ville existante
                Dim mV As MyVille = mVilles(AddID.Text)
                mV.Coord = P
                mV.IsDessine = True
                mVilles.ReBuildSpatialIndex()
            Else
                ' On ajoute une ville qui n'existe pas !
                Dim mV As New MyVille
                mV.IsDessine = True
                mV.Identifiant = AddID.Text
                mV.Coord = P
                mV.Parent = mVilles
                mVilles.AddIfNotExist(mV)
                mVilles.ReBuildSpatialIndex()
                ReInitLID()
                ' Setting the text selects the matching entry, which runs
                ' ListeID_SelectedIndexChanged and reloads the selected point from the new town.
                ListeID.Text = AddID.Text
            End If

        End Sub

        ''' <summary>
        ''' Removes the town by identifier, rebuilds the index, clears IsRecreerSelrazo and
        ''' refreshes the lists; an empty or unknown identifier does nothing.
        ''' </summary>
        Private Sub SupprimerPoint()
            If AddID.Text = "" Then Exit Sub
            If mVilles.ItemExiste(AddID.Text) = True Then
                mVilles.Remove(AddID.Text)
                mVilles.ReBuildSpatialIndex()
                mVilles.IsRecreerSelrazo = False
                ReInitLID()
            End If
        End Sub

        ''' <summary>
        ''' One handler for four buttons, chosen by the Tag text; a tag that matches none of the
        ''' four values does nothing. C_NORMAL leaves drawing mode and gives the mouse back to the
        ''' map control; C_DESSIN enters it with a cross cursor and takes over the panel events.
        ''' </summary>
        Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton3.Click, HGButton117.Click, HoverGradientButton6.Click
            Dim HB As Selrazo.Windows.Forms.HoverGradientButton = CType(sender, Selrazo.Windows.Forms.HoverGradientButton)
            Dim S As String = HB.Tag.ToString

            If S = "C_AJOUTER" Then
                AjouterPoint()
                mCC.P.Invalidate()
            ElseIf S = "C_SUPPRPT" Then
                SupprimerPoint()
                mCC.P.Invalidate()
            ElseIf S = "C_NORMAL" Then
                Mode = ModeEnum.Aucun
                mCC.P.Cursor = Cursors.Default
                RemoveHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            ElseIf S = "C_DESSIN" Then
                Mode = ModeEnum.DessinEnCours
                mCC.P.Cursor = Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            End If
        End Sub
    End Class
End Namespace
