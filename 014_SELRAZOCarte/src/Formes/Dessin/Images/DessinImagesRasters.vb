' Lets the user pair pixel points picked on an image with map points clicked on, or typed for, the
' map control, then writes the pairs to a ".mir" text file beside the image or saves them through
' an existing raster. It can also cut the image into tiles, each with its own two-point .mir file.
' mPts (image pixels) and mPtsRef (map coordinates) are parallel lists: every add, remove and
' refill touches both. PtEnCours and PtRefEnCours hold the pair being built. While active, the
' form takes the map picture's mouse and paint events through SetHandlers; RemoveHandlers or
' closing gives them back.
Imports Selrazo.Windows.Forms
Imports Plus = Selrazo.Parseur

Namespace Formes.Dessin.Images
Partial Public Class DessinImagesRasters
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private m_PanStartPoint As System.Drawing.Point
    Private m_Origin As Point
    Private mImage As Bitmap
    ''' <summary>
    ''' Assigned to Owner in the constructor, so at run time it must convert to a Form.
    ''' </summary>
    Private Appliform As Object
    ''' <summary>
    ''' The map control: its Picture raises the events this form handles, and its Carte converts
    ''' between picture pixels and real coordinates and holds the map projection.
    ''' </summary>
    Private mCC As Selrazo.Carte.Base.Divers.ICarteControl
    Private oParent As Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Image pixel points, stored as PointF; item i pairs with mPtsRef(i).
    ''' </summary>
    Private mPts As ArrayList
    ''' <summary>
    ''' Map points of the pairs. For a new image they are in the map projection; for an existing
    ''' raster they are in the raster's projection, converted on the way in (Button1) and on the way
    ''' out (DrawPointCarte).
    ''' </summary>
    Private mPtsRef As Parseur.GeoProjections.MyTriPointArray
    Private mRaster As Selrazo.Carte.Couches.Rasters.MyRaster
    ''' <summary>
    ''' Image point of the pair being built. A zero X or Y counts as unset, so New PointF resets it.
    ''' </summary>
    Private PtEnCours As PointF
    ''' <summary>
    ''' Map point of the pair being built; Nothing or a zero coordinate means not yet chosen.
    ''' </summary>
    Private PtRefEnCours As Parseur.GeoProjections.MyTriPoint
    ''' <summary>
    ''' Projection written to the .mir output, used only while the IsProjection box is checked.
    ''' </summary>
    Public mPr As Parseur.GeoProjections.IProjection


    Private SrcRect As Rectangle
    Private DestRect As Rectangle

    ''' <summary>
    ''' True while this form's handlers are attached to the map picture; it makes SetHandlers and
    ''' RemoveHandlers safe to call twice.
    ''' </summary>
    Friend IsHandled As Boolean
    ''' <summary>
    ''' Raised while MouseUp fills XDest and YDest, so their TextChanged handler does not parse the
    ''' rounded text back over PtRefEnCours.
    ''' </summary>
    Private Lock As Boolean

    Public Sub New(ByVal Appliform As Object, ByVal CC As Selrazo.Carte.Base.Divers.ICarteControl)
        InitializeComponent()
        Me.Appliform = Appliform
        mCC = CC
        mPts = New ArrayList
        mPtsRef = New Parseur.GeoProjections.MyTriPointArray
        ' Gives P the pair list. Whenever mPts is replaced by another list object this must be
        ' repeated, as the raster constructor and Button6 do.
        P.mPts = mPts
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    ''' <summary>
    ''' Georeferences the image of an existing raster: its control points are edited in place, so
    ''' Button5 saves them through SaveMIR.
    ''' </summary>
    Public Sub New(ByVal oP As Selrazo.Windows.Forms.MyToolBoxStyle, ByVal Appliform As Object, ByVal CC As Selrazo.Carte.Base.Divers.ICarteControl, ByVal Raster As Selrazo.Carte.Couches.Rasters.MyRaster)
        ' Chains to the basic constructor so both lists exist even when the raster has no usable
        ' image file.
        Me.New(Appliform, CC)
        oParent = oP
        mRaster = Raster
        ' Without an existing image file the form opens empty; mImage stays Nothing and the click
        ' and save handlers then exit at once.
        If mRaster IsNot Nothing AndAlso mRaster.ImageFile IsNot Nothing AndAlso mRaster.ImageFile.Exists Then
            Path.Text = mRaster.ImageFile.FullName
            mImage = New Bitmap(Path.Text)
            P.Image = mImage
            TailleX.Text = mImage.Width
            TailleY.Text = mImage.Height
            ' PtsREF supplies the image points and Pts the map points, matching how each list is
            ' drawn and written.
            mPts = mRaster.PtsREF
            mPtsRef = mRaster.Pts
            P.mPts = mPts
            ' Goes through the property so the projection labels and the IsProjection box follow.
            If mRaster.mProjection IsNot Nothing Then Me.Projection = mRaster.mProjection
        End If
    End Sub

    Private Sub DessinCoordonnees_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Attaching on load means the very first map click already goes to this form.
        Me.SetHandlers()
    End Sub

    Private Sub DessinCoordonnees_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Shows the parent again, releases the image file held by the bitmap, then gives the map
        ' its own handlers back.
        If Not Me.oParent Is Nothing Then Me.oParent.Visible = True
        If Not Me.mImage Is Nothing Then mImage.Dispose()
        Me.RemoveHandlers()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Hands the map back without closing, so it can be panned; Button7 takes it again.
        ' IsHandled makes repeated clicks harmless.
        Me.RemoveHandlers()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Me.SetHandlers()
    End Sub

    ''' <summary>
    ''' Order matters: the map control's own handlers are detached first, so a click is not also
    ''' handled by the map as a pan or selection.
    ''' </summary>
    Private Sub SetHandlers()
        If Me.IsHandled Then Exit Sub
        Me.mCC.RemoveHandlers()
        AddHandler Me.mCC.Picture.MouseDown, AddressOf Me.PCarte_MouseDown
        AddHandler Me.mCC.Picture.MouseUp, AddressOf Me.PCarte_MouseUp
        AddHandler Me.mCC.Picture.MouseMove, AddressOf Me.PCarte_MouseMove
        AddHandler Me.mCC.Picture.Paint, AddressOf Me.PCarte_Paint
        Me.IsHandled = True
    End Sub

    ''' <summary>
    ''' Reverse of SetHandlers: this form's handlers go first, then the map control's own handlers
    ''' are restored.
    ''' </summary>
    Private Sub RemoveHandlers()
        If Not Me.IsHandled Then Exit Sub
        RemoveHandler Me.mCC.Picture.MouseDown, AddressOf Me.PCarte_MouseDown
        RemoveHandler Me.mCC.Picture.MouseUp, AddressOf Me.PCarte_MouseUp
        RemoveHandler Me.mCC.Picture.MouseMove, AddressOf Me.PCarte_MouseMove
        RemoveHandler Me.mCC.Picture.Paint, AddressOf Me.PCarte_Paint
        Me.mCC.SetHandlers()
        Me.IsHandled = False
    End Sub

    ''' <summary>
    ''' Setting Nothing shows "Aucune" and unchecks IsProjection; any other value checks it, so the
    ''' output uses it.
    ''' </summary>
    Friend Property Projection() As Parseur.GeoProjections.IProjection
        Get
            Return Me.mPr
        End Get
        Set(ByVal Value As Parseur.GeoProjections.IProjection)
            Me.mPr = Value
            If Not Me.mPr Is Nothing Then
                Me.ProjectionSource.Text = Me.mPr.Nom
                Me.CoordSource.Text = Me.mPr.TypeCoord.ToString
                Me.IsProjection.Checked = True
            Else
                Me.ProjectionSource.Text = "Aucune"
                Me.CoordSource.Text = ""
                Me.IsProjection.Checked = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' CreeMIRFile and both GetLigne overloads use mPr only when this reads True.
    ''' </summary>
    Friend Property IsProj() As Boolean
        Get
            Return Me.IsProjection.Checked
        End Get
        Set(ByVal Value As Boolean)
            Me.IsProjection.Checked = Value
        End Set
    End Property

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim ftp As New Selrazo.Carte.Formes.Transformations.ChoixProj(Nothing)
        ' The form is TopMost, so it is hidden while the modal projection dialog is open; on
        ' cancel the projection is left unchanged.
        Me.Visible = False
        If ftp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.Projection = ftp.mPr
        End If
        Me.Visible = True
    End Sub


#Region "Dessin"

    ''' <summary>
    ''' Each image point becomes a red cross 8 pixels wide labelled "Pt i". The current point is
    ''' drawn green only when both coordinates are above 0.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim pRouge As New Pen(Color.Red)
        For i = 0 To Me.mPts.Count - 1
            Dim Pt As PointF = Me.mPts(i)
            g.DrawLine(pRouge, Pt.X - 4, Pt.Y, Pt.X + 4, Pt.Y)
            g.DrawLine(pRouge, Pt.X, Pt.Y - 4, Pt.X, Pt.Y + 4)
            g.DrawString("Pt " & i.ToString, Me.Font, Brushes.Red, Pt.X + 10, Pt.Y - 4)
        Next
        pRouge.Dispose()
        If Me.PtEnCours.X > 0 And Me.PtEnCours.Y > 0 Then
            Dim pg As New Pen(Color.Green)
            g.DrawLine(pg, Me.PtEnCours.X - 4, Me.PtEnCours.Y, Me.PtEnCours.X + 4, Me.PtEnCours.Y)
            g.DrawLine(pg, Me.PtEnCours.X, Me.PtEnCours.Y - 4, Me.PtEnCours.X, Me.PtEnCours.Y + 4)
            pg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Converts real coordinates to picture-box pixels with the map's own conversion. The current
    ''' map point is drawn green and the stored pairs red.
    ''' </summary>
    Private Sub DrawPointCarte(ByVal g As Graphics)
        If Not Me.PtRefEnCours Is Nothing Then
            If PtRefEnCours.X <> 0 And PtRefEnCours.Y <> 0 Then
                Dim Pt As PointF = Me.mCC.Carte.GetPTPBoxFromReelCoordonnees(Me.PtRefEnCours)
                Dim pg As New Pen(Color.Green)
                g.DrawLine(pg, Pt.X - 4, Pt.Y, Pt.X + 4, Pt.Y)
                g.DrawLine(pg, Pt.X, Pt.Y - 4, Pt.X, Pt.Y + 4)
                pg.Dispose()
            End If
        End If
        Dim pRouge As New Pen(Color.Red)
        ' The loop bound comes from mPts but indexes mPtsRef, so both lists must keep the same
        ' count.
        For i = 0 To Me.mPts.Count - 1
            ' An existing raster's points are in its own projection.
            Dim Pt As PointF = Me.mCC.Carte.GetPTPBoxFromReelCoordonnees(If(mRaster Is Nothing, mPtsRef(i), mPtsRef(i).GetTransfromProjection(mRaster.mProjection, mCC.Carte.Projection)))
            g.DrawLine(pRouge, Pt.X - 4, Pt.Y, Pt.X + 4, Pt.Y)
            g.DrawLine(pRouge, Pt.X, Pt.Y - 4, Pt.X, Pt.Y + 4)
        Next
        pRouge.Dispose()
    End Sub

    Private Sub PCarte_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The map is redrawn first so the crosses stay on top of it.
        Me.mCC.Carte.Draw(e.Graphics)
        Me.DrawPointCarte(e.Graphics)
    End Sub

#End Region

    Private Sub PCarte_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    End Sub

    ''' <summary>
    ''' A left click becomes the map point of the pair. PtRefEnCours keeps the exact converted
    ''' value, while the text boxes only show it, rounded to one decimal for projected coordinates.
    ''' </summary>
    Private Sub PCarte_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mImage Is Nothing Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim Pt As Parseur.GeoProjections.MyTriPoint = Me.mCC.Carte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
            Me.PtRefEnCours = Pt
            Me.Lock = True
            If mCC.Carte.Projection Is Nothing Then
                XDest.Text = Format(Pt.X, "# ### ###.0")
                YDest.Text = Format(Pt.Y, "# ### ###.0")
            Else
                ' For long/lat display the click is converted from the map projection to
                ' projection ID 1000 set to longitude/latitude coordinates, and shown unrounded.
                If Me.IsLongLat.Checked Then
                    Dim pr As Parseur.GeoProjections.IProjection = mCC.Carte.Projection
                    Dim prd As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
                    prd.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                    Dim Pt2 As Parseur.GeoProjections.MyTriPoint = Pt.GetTransfromProjection(pr, prd)
                    XDest.Text = Pt2.X.ToString
                    YDest.Text = Pt2.Y.ToString
                ElseIf mCC.Carte.Projection.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES Then
                    XDest.Text = Pt.X.ToString
                    YDest.Text = Pt.Y.ToString
                Else
                    XDest.Text = Format(Pt.X, "# ### ###.0")
                    YDest.Text = Format(Pt.Y, "# ### ###.0")
                End If
            End If

            ' Released only after both boxes are filled, so neither TextChanged event replaced
            ' PtRefEnCours with the rounded text.
            Me.Lock = False
            ' The hint depends on whether the image half of the pair is already set.
            If Me.msg.Checked Then
                If Me.PtEnCours.X <> 0 And PtEnCours.Y <> 0 Then
                    MsgBox("Vous pouvez désormais ajouter le point à la liste des points de référence.", MsgBoxStyle.Information, "Géoréférencement")
                Else
                    MsgBox("Vous devez maintenant définir un point de correspondance sur l'image.", MsgBoxStyle.Information, "Géoréférencement")
                End If
            End If
            Me.mCC.Picture.Invalidate()
        End If
    End Sub

    Private Sub PCarte_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The map's own handlers are detached, so the cursor read-out is forwarded here.
        Me.mCC.AfficheDonnesPanel(Me.mCC.Carte, e.X, e.Y)
    End Sub

    ''' <summary>
    ''' A click on the image sets the image point of the pair being defined.
    ''' </summary>
    Private Sub P_SetCoordonnees(ByVal Pt As System.Drawing.Point) Handles P.SetCoordonnees
        If mImage Is Nothing Then Exit Sub
        ' Copied to P as well, then P is repainted to show the green cross.
        PtEnCours = New PointF(Pt.X, Pt.Y)
        P.PtEnCours = PtEnCours
        XOri.Text = Pt.X.ToString
        YOri.Text = Pt.Y.ToString
        P.Invalidate()
        If Me.msg.Checked Then
            ' AndAlso stops before reading X and Y when no map point exists yet.
            If PtRefEnCours IsNot Nothing AndAlso PtRefEnCours.X <> 0 AndAlso PtRefEnCours.Y <> 0 Then
                MsgBox("Vous pouvez désormais ajouter le point à la liste des points de référence.", MsgBoxStyle.Information, "Géoréférencement")
            Else
                MsgBox("Vous devez maintenant définir un point de correspondance sur la carte.", MsgBoxStyle.Information, "Géoréférencement")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The image point and the map point defined are added as a pair, and a new pair can start.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A point exactly on the image's left or top edge has a zero coordinate and is refused as
        ' unset. For example, a click at (0, 120) gives this message.
        If PtEnCours.X = 0 Or PtEnCours.Y = 0 Or PtRefEnCours Is Nothing Then
            MsgBox("Vous devez définir un point sur l'image et son point de correspondance sur la carte, réessayez.", MsgBoxStyle.Information, "Géoréférencement")
            Exit Sub
        End If
        mPts.Add(PtEnCours)
        ' An existing raster's lists hold points in its own projection, so the map point is
        ' converted from the map projection into it, the reverse of the conversion in
        ' DrawPointCarte.
        mPtsRef.Add(If(mRaster Is Nothing, PtRefEnCours.Clone, PtRefEnCours.GetTransfromProjection(mCC.Carte.Projection, mRaster.mProjection)))
        ' Both halves are reset so the next clicks start a new pair and the green crosses
        ' disappear.
        PtEnCours = New PointF
        P.PtEnCours = PtEnCours
        PtRefEnCours = Nothing
        P.Invalidate()
        mCC.Picture.Invalidate()
    End Sub

    ''' <summary>
    ''' Removes the last pair from both lists.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The check is made on mPts only; this relies on both lists having the same count.
        If mPts.Count = 0 Then Exit Sub
        mPts.RemoveAt(mPts.Count - 1)
        mPtsRef.RemoveAt(mPtsRef.Count - 1)
        P.Invalidate()
        mCC.Picture.Invalidate()
    End Sub

    ''' <summary>
    ''' The point list, where pairs can be deleted; on OK the lists take its content.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' ListePoints works on both lists. On OK the existing lists are cleared and refilled
        ' rather than replaced, so the list objects keep their identity and fields referring to
        ' them need no reassignment.
        Dim L As New ListePoints(mPts, mPtsRef)
        If L.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mPts.Clear()
            mPts.AddRange(L.mPts)
            mPtsRef.Clear()
            For i As Integer = 0 To L.mPtsRef.Count - 1
                mPtsRef.Add(L.mPtsRef(i))
            Next
            P.Invalidate()
            mCC.Picture.Invalidate()
        End If
        ' Closed after ShowDialog returns, whichever button ended it.
        L.Close()
    End Sub

    Private Sub P_ChangeCoordonnees(ByVal Pt As System.Drawing.Point) Handles P.ChangeCoordonnees
        Me.Coord.Text = Format(Pt.X, "# ##0") & " ; " & Format(Pt.Y, "# ##0")
    End Sub

    ''' <summary>
    ''' At least two pairs are needed. For a new image, the image is saved to a chosen path with the
    ''' same extension and a .mir is written beside it. For an existing raster, its own SaveMIR
    ''' writes the edited points.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Me.mImage Is Nothing Then Exit Sub
        If mPts.Count < 2 Then
            MsgBox("Vous devez définir deux points au minimum pour géoréférencer l'image, réessayez.", MsgBoxStyle.Information, "Géoréférencement")
            Exit Sub
        End If
        ' If the path in the text box no longer exists, nothing is saved and no message is shown.
        If IO.File.Exists(Path.Text) Then
            If mRaster Is Nothing Then
                Dim Extension As String = Path.Text.Substring(Path.Text.LastIndexOf(".") + 1)
                Dim o As New Selrazo.Windows.Forms.Librairies.SaveFile
                o.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.Libs("IMAGES")
                o.Filter = "Fichier Image (*." & Extension & ")|*." & Extension
                If o.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    ' The names are compared in upper case so the file is not copied onto itself
                    ' when only the letter case differs.
                    If Path.Text.ToUpper <> o.FileName.ToUpper Then IO.File.Copy(Path.Text, o.FileName, True)
                    Me.CreeMIRFile(o.FileName)
                    If MsgBox("Le raster est créé, souhaitez-vous l'importer maintenant sur la carte ?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Géoréférencement") = MsgBoxResult.Yes Then
                        Dim k As String
                        ' A free group name is asked for with the prefix "Rasters ", so the new
                        ' raster gets its own group.
                        k = Me.mCC.Carte.Rasters.GetFreeGroupe("Rasters ")
                        Me.mCC.Carte.Rasters.Add(k, New Selrazo.Carte.Couches.Rasters.MyRasters)
                        Me.mCC.Carte.Rasters(k).SetParentCarte(Me.mCC.Carte)
                        Me.mCC.Carte.Rasters(k).Add(o.FileName)
                        Me.Redraw()
                    End If
                End If
            Else
                mRaster.SaveMIR(True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the .mir beside Path by replacing the extension, e.g. "plan.jpg" becomes "plan.mir",
    ''' in ISO-8859-1. It writes the "Fichier" line, then a "Projection id,angle
    ''' unit,unit,coordinate type" line: the chosen projection when checked, otherwise the map's,
    ''' otherwise none. One line follows per pair.
    ''' </summary>
    Function CreeMIRFile(ByVal Path As String)
        Dim FileName As String = IO.Path.GetFileName(Path)
        Dim f As New IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".mir", IO.FileMode.Create)
        Dim s As New IO.StreamWriter(f, System.Text.Encoding.GetEncoding("iso-8859-1"))
        ' Finally closes the writer and the stream even if a line fails to build.
        Try
            s.WriteLine("Fichier """ & FileName & """")

            If Me.IsProj And Not mPr Is Nothing Then
                s.WriteLine("Projection " & mPr.ProjID.ToString & "," & mPr.AngleUnite.ToString & "," & mPr.Unite.ToString & "," & mPr.TypeCoord.ToString)
            ElseIf Not Me.mCC.Carte.Projection Is Nothing Then
                s.WriteLine("Projection " & Me.mCC.Carte.Projection.ProjID.ToString & "," & Me.mCC.Carte.Projection.AngleUnite.ToString & "," & Me.mCC.Carte.Projection.Unite.ToString & "," & Me.mCC.Carte.Projection.TypeCoord.ToString)
            End If
            For i = 0 To Me.mPts.Count - 1
                s.WriteLine(Me.GetLigne(i))
            Next
        Finally
            s.Close()
            f.Close()
        End Try
    End Function

    ''' <summary>
    ''' Builds one pair line, map point first, then pixel point. For example, map (652000.5,
    ''' 6862000) with pixel (120, 45) at index 0 gives (652000.5,6862000) (120,45) Label "Pt 0".
    ''' </summary>
    Private Function GetLigne(ByVal i As Integer) As String
        Dim Pt1 As Parseur.GeoProjections.MyTriPoint = mPtsRef(i)
        Dim Pt2 As PointF = mPts(i)
        ' With a chosen projection and a projected map, the map point is converted to output
        ' distance units, then transformed from the map projection to mPr.
        If Me.IsProj And Not mPr Is Nothing Then
            If Not Me.mCC.Carte.Projection Is Nothing Then
                Pt1 = Parseur.GeoProjections.MyDISTANCE.ConversionDistancesSortie(Pt1, Me.mCC.Carte.Projection.Unite)
                Dim pt As New Parseur.GeoProjections.MyProjectionTransform
                Dim CoordSource As Parseur.GeoProjections.IProjection = Me.mCC.Carte.Projection
                Dim CoordDestination As Parseur.GeoProjections.IProjection = mPr
                pt.ProjectionSource = CoordSource
                pt.ProjectionDestination = CoordDestination
                Try
                    ' If Transform throws, Pt1 keeps the unit-converted value and is written
                    ' untransformed.
                    Pt1 = pt.Transform(Pt1)
                Catch ex As Exception

                End Try
            End If
        End If
        ' Commas from a comma-decimal culture become dots, so the comma inside the parentheses
        ' only separates X from Y.
        Dim Ligne As String = "(" & Pt1.X.ToString.Replace(",", ".") & "," & Pt1.Y.ToString.Replace(",", ".").ToString & ") "
        Ligne = Ligne & "(" & Pt2.X.ToString.Replace(",", ".") & "," & Pt2.Y.ToString.Replace(",", ".").ToString & ") Label ""Pt " & i.ToString & """"
        Return Ligne
    End Function

    ''' <summary>
    ''' The progress bar is set for 2 steps: rasters are redrawn, then the final bitmap, and only
    ''' then the picture is repainted.
    ''' </summary>
    Friend Sub Redraw()
        Me.mCC.Carte.onInitialiseProgressBar(2)
        Me.mCC.Carte.onDemarreProgress()
        Me.mCC.Carte.RedrawRasters()
        Me.mCC.Carte.RedrawBMPFinal()
        Me.mCC.Carte.onFinProgress()
        Me.mCC.Picture.Invalidate()
    End Sub

    Private Sub XDest_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XDest.TextChanged, YDest.TextChanged
        ' Skips text set by MouseUp; only typed coordinates are parsed here.
        If Me.Lock Then Exit Sub
        If Me.IsValideCoordonnees Then
            ' Both separators are mapped to the current culture's decimal separator before the
            ' String to Double conversion.
            Dim sep As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' For example, under a culture whose separator is a comma, "652000.5" becomes
            ' "652000,5" and converts to 652000.5.
            Dim x As Double = XDest.Text.Replace(".", sep).Replace(",", sep)
            Dim y As Double = YDest.Text.Replace(".", sep).Replace(",", sep)
            ' Typed long/lat values are converted from projection ID 1000 to the map projection. A
            ' result with a zero coordinate is discarded, so PtRefEnCours keeps its previous
            ' value.
            If Me.IsLongLat.Checked Then
                If mCC.Carte.Projection Is Nothing Then
                    Me.PtRefEnCours = New Parseur.GeoProjections.MyTriPoint(x, y)
                Else
                    Dim Pt2 As New PointF(x, y)
                    Dim Pt As New Parseur.GeoProjections.MyTriPoint(Pt2)
                    Dim pr As Parseur.GeoProjections.IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
                    pr.TypeCoord = Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                    Dim prd As Parseur.GeoProjections.IProjection = mCC.Carte.Projection
                    Dim Ptd As Parseur.GeoProjections.MyTriPoint = Pt.GetTransfromProjection(pr, prd)
                    If Ptd.X <> 0 And Ptd.Y <> 0 Then Me.PtRefEnCours = Ptd
                End If
            Else
                ' Otherwise the typed values are taken as map coordinates as they are.
                Me.PtRefEnCours = New Parseur.GeoProjections.MyTriPoint(x, y)
            End If
            Me.mCC.Picture.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Rejects empty boxes, then turns dots into commas before IsNumeric, which judges the text by
    ''' the current culture.
    ''' </summary>
    Function IsValideCoordonnees() As Boolean
        Dim x As String = XDest.Text
        Dim y As String = YDest.Text
        If x = "" Or y = "" Then Return False
        x = x.Replace(".", ",")
        y = y.Replace(".", ",")
        If Not IsNumeric(x) Then Return False
        If Not IsNumeric(y) Then Return False
        Return True
    End Function

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' TopMost is dropped so the file dialog is not hidden behind this form, and restored at
        ' the end whatever the outcome.
        Me.TopMost = False
        Dim ldf As New Selrazo.Windows.Forms.Librairies.OpenFile
        ldf.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.Libs("IMAGES")
        ldf.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf"
        Dim d As System.Windows.Forms.DialogResult = ldf.ShowDialog
        If d = System.Windows.Forms.DialogResult.OK Then
            If IO.File.Exists(ldf.FileName) Then
                Path.Text = ldf.FileName
                ' The old bitmap is disposed only after P has the new one, so P never keeps a
                ' disposed image.
                Dim Ancienne As Bitmap = mImage
                mImage = New Bitmap(Path.Text)
                P.Image = mImage
                If Not Ancienne Is Nothing Then Ancienne.Dispose()
                TailleX.Text = mImage.Width
                TailleY.Text = mImage.Height
                ' A new image starts with no pairs unless the map already holds a raster for this
                ' file.
                Me.mPts.Clear()
                mPtsRef.Clear()
                If IO.File.Exists(Path.Text) Then
                    ' The raster's .mir is read through a temporary MyRaster to recover its
                    ' projection and points, and the MyRaster is disposed afterwards.
                    If mCC.Carte.Rasters.HasRaster(Path.Text) Then
                        Dim Ras As Selrazo.Carte.Couches.Rasters.MyRaster
                        Dim f As String = mCC.Carte.Rasters.GetRasterFile(Path.Text)
                        Ras = New Selrazo.Carte.Couches.Rasters.MyRaster
                        Ras.GetBoundsAndImageFileWithoutDalles(f)
                        If Not Ras.mProjection Is Nothing Then Me.Projection = Ras.mProjection.Clone
                        ' With both projections known, the map points are brought from the
                        ' raster's projection into the map projection; otherwise they are used as
                        ' stored.
                        If Not Me.Projection Is Nothing And Not mCC.Carte.Projection Is Nothing Then
                            Me.mPtsRef = Me.GetTransformedPoints(Ras.Pts)
                        Else
                            mPtsRef = Ras.Pts
                        End If
                        mPts = Ras.PtsREF
                        Ras.Dispose()
                    End If
                End If
                ' The image draws the list the pairs are added to.
                P.mPts = mPts
                P.Invalidate()
            End If
        End If
        Me.TopMost = True
    End Sub

    ''' <summary>
    ''' Returns a new list with the same count as A. Each point is copied from its X and Y, then
    ''' transformed from mPr to the map projection; a point whose Transform throws is kept as
    ''' copied.
    ''' </summary>
    Private Function GetTransformedPoints(ByVal A As Parseur.GeoProjections.MyTriPointArray) As Parseur.GeoProjections.MyTriPointArray
        Dim B As New Parseur.GeoProjections.MyTriPointArray
        For i As Integer = 0 To A.Count - 1
            Dim Pt As Parseur.GeoProjections.MyTriPoint = A.Item(i)
            Dim Source As New Parseur.GeoProjections.MyTriPoint(Pt.X, Pt.Y)
            Dim pt1 As New Parseur.GeoProjections.MyProjectionTransform
            pt1.ProjectionSource = Me.mPr
            pt1.ProjectionDestination = Me.mCC.Carte.Projection
            Try
                Source = pt1.Transform(Source)
            Catch ex As Exception

            End Try
            B.Add(Source)
        Next
        Return B
    End Function

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' Tiling needs the image and at least two pairs, because each tile's georeferencing is
        ' derived from the pairs.
        If Me.mImage Is Nothing Then Exit Sub
        If mPts.Count < 2 Then
            MsgBox("Vous devez définir deux points au minimum pour géoréférencer l'image, réessayez.", MsgBoxStyle.Information, "Géoréférencement")
            Exit Sub
        End If
        ' Stays False only if the loops run zero times, e.g. when the width or height text is 0.
        Dim DalleCreee As Boolean = False
        ' Tiles start every DalleX pixels from 0 up to but excluding the image width. For example,
        ' a width of 1000 with a step of 400 gives starts at 0, 400 and 800. The last tile runs
        ' past the edge, and that part is filled with the background colour.
        For i As Integer = 0 To CInt(Me.TailleX.Text) - 1 Step CInt(Me.DalleX.Value)
            For j As Integer = 0 To CInt(Me.TailleY.Text) - 1 Step CInt(Me.DalleY.Value)
                Me.SetDalle(mImage, i, j)
                DalleCreee = True
            Next
        Next
        If DalleCreee Then
            Dim File As New System.IO.FileInfo(Me.Path.Text)
            Dim directory As System.IO.DirectoryInfo = File.Directory
            ' The tiles go into Dalles\<image name without extension> beside the image, e.g.
            ' plan.jpg gives Dalles\plan.
            Dim PathDestination As String = System.IO.Path.Combine(directory.FullName, "Dalles", File.Name.Substring(0, File.Name.LastIndexOf(".")))
            MsgBox("Les dalles ont été créées dans le répertoire :" & vbCrLf & PathDestination, MsgBoxStyle.Information, "Crétaion de dalles")
        End If
    End Sub

    ''' <summary>
    ''' Cuts one tile whose top-left corner is at pixel (i, j). The tile is first cleared with the
    ''' PTrans colour, so any part past the image edge keeps that colour. The tile is then saved and
    ''' its .mir written.
    ''' </summary>
    Private Function SetDalle(ByVal B As System.Drawing.Bitmap, ByVal i As Integer, ByVal j As Integer)
        Dim ImageBitmap As New Bitmap(CInt(Me.DalleX.Text), CInt(Me.DalleY.Value))
        Dim g As Graphics
        g = Graphics.FromImage(ImageBitmap)
        g.Clear(Me.PTrans.BackColor)
        g.DrawImage(B, New Rectangle(0, 0, ImageBitmap.Width, ImageBitmap.Height), i, j, ImageBitmap.Width, ImageBitmap.Height, GraphicsUnit.Pixel)
        g.Dispose()

        ' i is always a multiple of the step, so the division is exact. For example, i 800 with a
        ' step of 400 gives column 2, and the file is named like plan_02-01.
        Dim x As Integer = Decimal.Divide(i, Me.DalleX.Value)
        Dim y As Integer = Decimal.Divide(j, Me.DalleY.Value)
        Dim File As New System.IO.FileInfo(Me.Path.Text)
        Dim FileName As String = File.Name.Substring(0, File.Name.LastIndexOf(".")) & "_"
        FileName = FileName & Format(x, "00") & "-" & Format(y, "00")

        Dim directory As System.IO.DirectoryInfo = File.Directory
        If Not System.IO.Directory.Exists(System.IO.Path.Combine(directory.FullName, "Dalles", File.Name.Substring(0, File.Name.LastIndexOf(".")))) Then
            directory.CreateSubdirectory(System.IO.Path.Combine("Dalles", File.Name.Substring(0, File.Name.LastIndexOf("."))))
        End If
        Dim PathDestination As String = System.IO.Path.Combine(directory.FullName, "Dalles", File.Name.Substring(0, File.Name.LastIndexOf(".")))
        ' Asks for a free name in the tiles folder, using the image's extension.
        FileName = Selrazo.Config.Fonctions.GetFreeFile(PathDestination, FileName, File.Extension.Substring(1))
        Dim ImgFormat As System.Drawing.Imaging.ImageFormat
        ' Extensions other than those listed, such as .emf or .wmf, are saved as PNG.
        Select Case File.Extension.ToUpper
            Case ".BMP" : ImgFormat = System.Drawing.Imaging.ImageFormat.Bmp
            Case ".TIF", ".TIFF" : ImgFormat = System.Drawing.Imaging.ImageFormat.Tiff
            Case ".JPG" : ImgFormat = System.Drawing.Imaging.ImageFormat.Jpeg
            Case ".GIF" : ImgFormat = System.Drawing.Imaging.ImageFormat.Gif
            Case ".PNG" : ImgFormat = System.Drawing.Imaging.ImageFormat.Png
            Case Else : ImgFormat = System.Drawing.Imaging.ImageFormat.Png
        End Select
        ImageBitmap.Save(FileName, ImgFormat)
        ImageBitmap.Dispose()
        CreeMIRFile(FileName, i, j)
    End Function

    ''' <summary>
    ''' Georeferences one tile with two pairs: its top-left pixel (0,0) and the pixel (DalleX,
    ''' DalleY) at its opposite corner, each with the map coordinates derived from GetBounds and
    ''' GetPasXY.
    ''' </summary>
    Function CreeMIRFile(ByVal Path As String, ByVal i As Integer, ByVal j As Integer)
        Dim FileName As String = IO.Path.GetFileName(Path)

        ' BRef.X and BRef.Y are the map coordinates of the image's lower-left corner, and Pas is
        ' the map size of one pixel.
        Dim BRef As RectangleF = Me.GetBounds()
        Dim Pas As SizeF = Me.GetPasXY()

        Dim f As New IO.FileStream(Path.Substring(0, Path.LastIndexOf(".")) & ".mir", IO.FileMode.Create)
        Dim s As New IO.StreamWriter(f, System.Text.Encoding.GetEncoding("iso-8859-1"))
        s.WriteLine("Fichier """ & FileName & """")
        If Me.IsProj And Not mPr Is Nothing Then
            s.WriteLine("Projection " & mPr.ProjID.ToString & "," & mPr.AngleUnite.ToString & "," & mPr.Unite.ToString & "," & mPr.TypeCoord.ToString)
        ElseIf Not Me.mCC.Carte.Projection Is Nothing Then
            s.WriteLine("Projection " & Me.mCC.Carte.Projection.ProjID.ToString & "," & Me.mCC.Carte.Projection.AngleUnite.ToString & "," & Me.mCC.Carte.Projection.Unite.ToString & "," & Me.mCC.Carte.Projection.TypeCoord.ToString)
        End If

        Dim ptBas1 As New PointF(0, 0)
        Dim ptBas2 As New PointF(Me.DalleX.Value, Me.DalleY.Value)
        ' The Y term flips rows because image rows grow downward while map Y grows upward. For
        ' example, with BRef.X 1000, Pas.Width 2 and i 400, ptHaut1.X is 1000 + 400 * 2 = 1800.
        Dim ptHaut1 As New PointF(BRef.X + i * Pas.Width, BRef.Y + (CInt(Me.TailleY.Text) - j) * Pas.Height)
        ' For example, with BRef.Y 5000, TailleY 1000, j 0, DalleY 400 and Pas.Height 2, ptHaut1.Y
        ' is 7000 and ptHaut2.Y is 5000 + 600 * 2 = 6200.
        Dim ptHaut2 As New PointF(BRef.X + (i + Me.DalleX.Value) * Pas.Width, BRef.Y + (CInt(Me.TailleY.Text) - j - Me.DalleY.Value) * Pas.Height)

        s.WriteLine(Me.GetLigne(0, ptHaut1, ptBas1))
        s.WriteLine(Me.GetLigne(1, ptHaut2, ptBas2))

        s.Close()
        f.Close()
    End Function

    ''' <summary>
    ''' Same line format as the other GetLigne, indented by two spaces, with the same optional
    ''' conversion to mPr. On a Transform failure, Pt1 is written unchanged.
    ''' </summary>
    Private Function GetLigne(ByVal i As Integer, ByVal Pt1 As PointF, ByVal Pt2 As PointF) As String
        If Me.IsProj And Not mPr Is Nothing Then
            If Not Me.mCC.Carte.Projection Is Nothing Then
                Dim Pt As New Parseur.GeoProjections.MyTriPoint(Pt1.X, Pt1.Y)
                Pt = Parseur.GeoProjections.MyDISTANCE.ConversionDistancesSortie(Pt, Me.mCC.Carte.Projection.Unite)
                Dim pt1t As New Parseur.GeoProjections.MyProjectionTransform
                Dim CoordSource As Parseur.GeoProjections.IProjection = Me.mCC.Carte.Projection
                Dim CoordDestination As Parseur.GeoProjections.IProjection = Me.mPr
                pt1t.ProjectionSource = CoordSource
                pt1t.ProjectionDestination = CoordDestination
                Try
                    Pt = pt1t.Transform(Pt)
                    Pt1 = New PointF(Pt.X, Pt.Y)
                Catch ex As Exception
                End Try
            End If
        End If
        Dim Ligne As String = "  (" & Pt1.X.ToString.Replace(",", ".") & "," & Pt1.Y.ToString.Replace(",", ".").ToString & ") "
        Ligne = Ligne & "(" & Pt2.X.ToString.Replace(",", ".") & "," & Pt2.Y.ToString.Replace(",", ".").ToString & ") Label ""Pt " & i.ToString & """"
        Return Ligne
    End Function

    ''' <summary>
    ''' Derives the map size of one pixel. The map points' box is divided by the pixel points' box,
    ''' as a fraction of the image, which gives the whole image's map extent; that extent is then
    ''' divided by the pixel counts.
    ''' </summary>
    Function GetPasXY() As SizeF
        Dim Pas As SizeF
        Dim i As Integer
        Dim xMin1 As Double
        Dim xMin2 As Double
        Dim xMax1 As Double
        Dim xMax2 As Double
        Dim yMax1 As Double
        Dim yMax2 As Double
        Dim yMin1 As Double
        Dim yMin2 As Double

        Dim PtRef As Parseur.GeoProjections.MyTriPoint
        Dim BoxReel As RectangleF
        Dim boxpix As RectangleF
        'on fais le découpage de l'image :
        'on calcule d'abord en fonction du géoréférencement la bounds
        If mPts.Count > 0 Then
            ' When the two lists differ in count, no Return is reached and an empty SizeF results.
            If mPts.Count = mPtsRef.Count Then
                ' For a bitmap, PhysicalDimension is its size in pixels.
                Dim PtImage As SizeF = Me.mImage.PhysicalDimension
                PtRef = Me.mPtsRef(0)
                Dim pt As PointF = CType(Me.mPts(0), PointF)
                xMin1 = PtRef.X : xMax1 = PtRef.X
                yMin1 = PtRef.Y : yMax1 = PtRef.Y
                xMin2 = pt.X : xMax2 = pt.X
                yMin2 = pt.Y : yMax2 = pt.Y
                For i = 1 To mPtsRef.Count - 1
                    PtRef = Me.mPtsRef(i)
                    pt = CType(Me.mPts(i), PointF)
                    If PtRef.X < xMin1 Then xMin1 = PtRef.X
                    If PtRef.X > xMax1 Then xMax1 = PtRef.X
                    If PtRef.Y < yMin1 Then yMin1 = PtRef.Y
                    If PtRef.Y > yMax1 Then yMax1 = PtRef.Y

                    If pt.X < xMin2 Then xMin2 = pt.X
                    If pt.X > xMax2 Then xMax2 = pt.X
                    If pt.Y < yMin2 Then yMin2 = pt.Y
                    If pt.Y > yMax2 Then yMax2 = pt.Y
                Next
                BoxReel = New RectangleF(xMin1, yMin1, xMax1 - xMin1, yMax1 - yMin1)
                boxpix = New RectangleF(xMin2 / PtImage.Width, yMin2 / PtImage.Height, (xMax2 - xMin2) / PtImage.Width, (yMax2 - yMin2) / PtImage.Height)
                ' For example, map X from 1000 to 1400 over pixel X 100 to 300 of a 1000-pixel
                ' image gives a fraction of 0.2, an extent of 2000, and a Pas.Width of 2.
                Dim ZnRef As SizeF = New SizeF(BoxReel.Width / boxpix.Width, BoxReel.Height / boxpix.Height)
                BoxReel = New RectangleF(BoxReel.X - boxpix.X * ZnRef.Width, BoxReel.Y - (1 - boxpix.Bottom) * ZnRef.Height, ZnRef.Width, ZnRef.Height)
                Dim a As SizeF = New SizeF(BoxReel.Width / CInt(Me.TailleX.Text), BoxReel.Height / CInt(Me.TailleY.Text))
                Return a
            End If
        Else
            If mPtsRef.Count > 1 Then
                PtRef = mPtsRef(0)
                xMin1 = PtRef.X
                xMax1 = PtRef.X
                yMin1 = PtRef.Y
                yMax1 = PtRef.Y
                For i = 1 To mPtsRef.Count - 1
                    PtRef = CType(mPts(i), Parseur.GeoProjections.MyTriPoint)

                    If PtRef.X < xMin1 Then xMin1 = PtRef.X
                    If PtRef.X > xMax1 Then xMax1 = PtRef.X
                    If PtRef.Y < yMin1 Then yMin1 = PtRef.Y
                    If PtRef.Y > yMax1 Then yMax1 = PtRef.Y
                Next
                BoxReel = New RectangleF(xMin1, yMax1, xMax1 - xMin1, yMax1 - yMin1)
                Dim a As New SizeF(BoxReel.Width / CInt(Me.TailleX.Text), BoxReel.Height / CInt(Me.TailleY.Text))
                Return a
            End If
            ' Reached with fewer than two map points; it returns an empty SizeF.
            Return Pas
        End If
    End Function

    ''' <summary>
    ''' Returns the map rectangle covered by the whole image, from the same bounding-box ratio as
    ''' GetPasXY. Cases that reach no Return yield an empty RectangleF.
    ''' </summary>
    Function GetBounds() As RectangleF
        Dim i As Integer
        Dim xMin1 As Double
        Dim xMin2 As Double
        Dim xMax1 As Double
        Dim xMax2 As Double
        Dim yMax1 As Double
        Dim yMax2 As Double
        Dim yMin1 As Double
        Dim yMin2 As Double

        Dim PtRef As Parseur.GeoProjections.MyTriPoint
        Dim BoxReel As RectangleF
        Dim boxpix As RectangleF
        'on fais le découpage de l'image :
        'on calcule d'abord en fonction du géoréférencement la bounds
        If mPts.Count = 0 Then
            If mPtsRef.Count > 1 Then
                PtRef = mPtsRef(0)
                xMin1 = PtRef.X
                xMax1 = PtRef.X
                yMin1 = PtRef.Y
                yMax1 = PtRef.Y
                For i = 1 To mPtsRef.Count - 1
                    PtRef = mPtsRef(i)
                    If PtRef.X < xMin1 Then xMin1 = PtRef.X
                    If PtRef.X > xMax1 Then xMax1 = PtRef.X
                    If PtRef.Y < yMin1 Then yMin1 = PtRef.Y
                    If PtRef.Y > yMax1 Then yMax1 = PtRef.Y
                Next
                ' With no image points, the box is the extent of the map points alone, and its Y
                ' field holds yMax1.
                Return New RectangleF(xMin1, yMax1, xMax1 - xMin1, yMax1 - yMin1)
            End If

        ElseIf mPts.Count = mPtsRef.Count Then
            Dim PtImage As SizeF = Me.mImage.PhysicalDimension
            PtRef = Me.mPtsRef(0)
            Dim pt As PointF = CType(Me.mPts(0), PointF)
            xMin1 = PtRef.X : xMax1 = PtRef.X
            yMin1 = PtRef.Y : yMax1 = PtRef.Y
            xMin2 = pt.X : xMax2 = pt.X
            yMin2 = pt.Y : yMax2 = pt.Y
            For i = 1 To mPtsRef.Count - 1
                PtRef = mPtsRef(i)
                pt = CType(mPts(i), PointF)
                If PtRef.X < xMin1 Then xMin1 = PtRef.X
                If PtRef.X > xMax1 Then xMax1 = PtRef.X
                If PtRef.Y < yMin1 Then yMin1 = PtRef.Y
                If PtRef.Y > yMax1 Then yMax1 = PtRef.Y

                If pt.X < xMin2 Then xMin2 = pt.X
                If pt.X > xMax2 Then xMax2 = pt.X
                If pt.Y < yMin2 Then yMin2 = pt.Y
                If pt.Y > yMax2 Then yMax2 = pt.Y
            Next
            BoxReel = New RectangleF(xMin1, yMin1, xMax1 - xMin1, yMax1 - yMin1)
            boxpix = New RectangleF(xMin2 / PtImage.Width, yMin2 / PtImage.Height, (xMax2 - xMin2) / PtImage.Width, (yMax2 - yMin2) / PtImage.Height)
            Dim ZnRef As SizeF = New SizeF(BoxReel.Width / boxpix.Width, BoxReel.Height / boxpix.Height)
            ' For example, map X 1000 at pixel fraction 0.1 with an extent of 2000 puts X at 800.
            ' Map Y from 5000 to 5800 over pixel Y 200 to 600 of 1000 rows gives Bottom 0.6, an
            ' extent of 2000, and Y = 5000 - 0.4 * 2000 = 4200.
            Dim BoxR As RectangleF = New RectangleF(BoxReel.X - boxpix.X * ZnRef.Width, BoxReel.Y - (1 - boxpix.Bottom) * ZnRef.Height, ZnRef.Width, ZnRef.Height)
            Return BoxR
        End If
    End Function

    Private Sub PTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PTrans.Click
        Dim pb As System.Windows.Forms.PictureBox = sender
        ' The dialog starts on the current colour, so cancelling leaves the tile background as it
        ' was.
        CDCol.Color = pb.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        ' This colour fills the parts of tiles that fall outside the image in SetDalle.
        pb.BackColor = CDCol.Color
    End Sub


End Class
End Namespace
