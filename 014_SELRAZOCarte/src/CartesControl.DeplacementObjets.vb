' Handles the mouse-driven move and resize of the map's selectable items (objects, graphics,
' insets, images, GPS graphs, GPS info boxes and marks), and the placing of towns, on this
' control. Each item kind follows the same cycle: a hit test on the cursor, an "EnCours" method
' run while the mouse moves that changes the bounds and repaints only the panel P, a "Fin" method
' that either enters the matching mMode or commits the change, and a "Termine" method that commits
' once more and clears the selection. Dockable items share IsPucesFlottantes, oldAncrage and
' newAncrage, so only one of them can be undocked by a drag at a time. Commits merge the touched
' area into mCarte.mFileIDs before a partial final redraw, or rebuild the whole final bitmap.
Option Strict On
Option Explicit On
Imports cGlobe.cMappemonde
Imports Selrazo.wColorTools
Imports Selrazo.cWMS
Imports Selrazo.cRGF93


Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Fonctions.EnregFichiers.GPX
Imports Selrazo.Carte.Base.Divers
Imports MyBMPCalques = Selrazo.Carte.Base.Divers.MyBMPCalques

Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Entetes
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Utilities

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
#Region " COMMANDES DIVERSES SOURIS "
#Region "Gestion Universelle"

#End Region
#Region "DESSIN VILLES"
#End Region
#Region "DESSIN ANNOTATIONS"


#End Region
#Region "GESTION IMAGES"


#End Region
#Region "COMMANDES GENERALES"

#End Region
#Region "MODIFICATION OBJETS"

    ''' <summary>
    ''' Returns which handle of the selected object's bounds is under the cursor. The corners are
    ''' tested first in a fixed order, then the centre, all with the same argument 4, so on a very
    ''' small object whose handles overlap, a corner wins over the centre.
    ''' </summary>
    Private Function IsOnBorderOBJET(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If mSelObjet Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim RO As Rectangle = mSelObjet.GetBounds
        Dim p As Point = New Point(x, y)
        Dim HG As Point = New Point(RO.Left, RO.Top)
        Dim HD As Point = New Point(RO.Left + RO.Width, RO.Top)
        Dim BG As Point = New Point(RO.Left, RO.Top + RO.Height)
        Dim BD As Point = New Point(RO.Left + RO.Width, RO.Top + RO.Height)
        ' The centre uses floating division rounded by CInt. For example, Left 10 and Width 5 give
        ' 12.5, which rounds to 12 because CInt rounds halves to even.
        Dim C As Point = New Point(CInt(RO.Left + RO.Width / 2), CInt(RO.Top + RO.Height / 2))
        If IsOnCoin(HG, p, 4) Then
            Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(HD, p, 4) Then
            Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(BG, p, 4) Then
            Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(BD, p, 4) Then
            Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(C, p, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
    End Function
    ''' <summary>
    ''' Scans every object list in mCarte.mObjets and stops at the first object that reports a hit.
    ''' If nothing is hit, the function falls off its end and returns the Boolean default, False.
    ''' </summary>
    Private Function IsOnOBJET(ByVal x As Integer, ByVal y As Integer) As Boolean
        For Each kvp As DictionaryEntry In mCarte.mObjets
            Dim LObj As Objets.MyObjets = DirectCast(kvp.Value, MyObjets)
            For i As Integer = 0 To LObj.Count - 1
                If LObj(i).IsOnObject(x, y) Then Return True
            Next
        Next
    End Function

    ''' <summary>
    ''' Has two roles. If object editing is already active, it commits by redrawing the object layer
    ''' and then the whole final bitmap. Otherwise it only switches the control into object-editing
    ''' mode.
    ''' </summary>
    Public Function DefinitionDeplacementOBJETFin() As Object

        If mMode = ModificationMode.ModifieObjets Then
            ' The progress bar is sized 2 to match the two redraw steps between onDemarreProgress
            ' and onFinProgress.
            InitialiseProgressBar(2)
            onDemarreProgress()
            mCarte.RedrawObjets()
            mCarte.RedrawBMPFinal()
            onFinProgress()
            P.Invalidate()

        Else
            mMode = ModificationMode.ModifieObjets
        End If
    End Function


    ''' <summary>
    ''' Leaves object editing. The modes are reset before the redraw, and mSelObjet is cleared only
    ''' after it.
    ''' </summary>
    Public Function TermineDeplacementOBJET() As Object

        mMode = ModificationMode.Normal
        mModeOBJET = ModeDeplacementObjets.Normal
        InitialiseProgressBar(2)
        onDemarreProgress()
        mCarte.RedrawObjets()
        mCarte.RedrawBMPFinal()
        onFinProgress()
        mSelObjet = Nothing
        P.Invalidate()
    End Function
#End Region
#Region "GESTION GRAPHIQUES"
    ''' <summary>
    ''' Resizes or moves the selected graphic while the mouse is dragging. For the corner modes, the
    ''' new size is computed from the old .Left and .Top before X or Y is moved, so the opposite
    ''' corner stays fixed.
    ''' </summary>
    Private Function DeplacementCoinGraphiqueEnCours(ByVal x As Integer, ByVal y As Integer) As Object
        Try
            Dim RO As Rectangle
            RO = mSelGraphique.GetBounds
            With RO
                Select Case mModeGRAPHIQUE
                    Case ModeDeplacementObjets.CoinBasDroit
                        .Height = y - .Top
                        .Width = x - .Left
                    Case ModeDeplacementObjets.CoinBasGauche
                        .Height = y - .Top
                        .Width -= x - .Left
                        .X = x
                    Case ModeDeplacementObjets.CoinHautDroit
                        .Width = x - .Left
                        .Height -= y - .Top
                        .Y = y
                    ' Worked example: bounds (10,20,100,50) with the cursor at (30,25) give Height
                    ' 45, Y 25, Width 80 and X 30. The bottom-right corner stays at (110,70).
                    Case ModeDeplacementObjets.CoinHautGauche
                        .Height -= y - .Top
                        .Y = y
                        .Width -= x - .Left
                        .X = x
                    ' Each of these four side modes has its own empty Case, so for graphics they
                    ' leave the rectangle unchanged. Only Milieu, below, acts.
                    Case ModeDeplacementObjets.MilieuBas
                    Case ModeDeplacementObjets.MilieuDroit
                    Case ModeDeplacementObjets.MilieuGauche
                    Case ModeDeplacementObjets.MilieuHaut
                    ' Centres the rectangle on the cursor and keeps its size. For example, a
                    ' 100x50 box with the cursor at (200,100) gets X 150 and Y 75.
                    Case ModeDeplacementObjets.Milieu
                        .Y = CInt(y - .Height / 2)
                        .X = CInt(x - .Width / 2)
                End Select
            End With
            mSelGraphique.SetBounds(RO)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGRAPHIQUEFin()
        End Try
    End Function
    Private Function IsOnBorderGRAPHIQUE(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If mSelGraphique Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim RO As Rectangle = mSelGraphique.GetBounds
        Dim p As Point = New Point(x, y)
        Dim HG As Point = New Point(RO.Left, RO.Top)
        Dim HD As Point = New Point(RO.Left + RO.Width, RO.Top)
        Dim BG As Point = New Point(RO.Left, RO.Top + RO.Height)
        Dim BD As Point = New Point(RO.Left + RO.Width, RO.Top + RO.Height)
        Dim C As Point = New Point(CInt(RO.Left + RO.Width / 2), CInt(RO.Top + RO.Height / 2))
        If IsOnCoin(HG, p, 4) Then
            Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(HD, p, 4) Then
            Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(BG, p, 4) Then
            Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(BD, p, 4) Then
            Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(C, p, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
    End Function
    Public Sub DefinitionDeplacementGRAPHIQUEFin()
        If mMode = ModificationMode.ModifieGraphique Then
            ' Adds the IDs that MyBMPCalques.GetFileIDs returns for the graphic's current bounds
            ' to mCarte.mFileIDs. RedrawBMPFinalPartiel then runs after RedrawGraphiques, instead
            ' of a full final redraw.
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelGraphique.GetBounds))
            InitialiseProgressBar(2)
            onDemarreProgress()
            mCarte.RedrawGraphiques()
            mCarte.RedrawBMPFinalPartiel()
            onFinProgress()
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieGraphique
        End If
    End Sub
    Public Function TermineDeplacementGRAPHIQUE() As Object
        mMode = ModificationMode.Normal
        mModeGRAPHIQUE = ModeDeplacementObjets.Normal
        ' mSelGraphique must still be set here, since its bounds are read. It is cleared only
        ' after the redraw.
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelGraphique.GetBounds))
        InitialiseProgressBar(2)
        onDemarreProgress()
        mCarte.RedrawGraphiques()
        mCarte.RedrawBMPFinalPartiel()
        onFinProgress()
        mSelGraphique = Nothing
        P.Invalidate()
    End Function
#End Region
#Region "GESTION VILLES"
    ''' <summary>
    ''' While a town is being placed, converts the cursor into real map coordinates through
    ''' GetReelCoordonneesFromPTPBox and repaints. Nothing is saved until DessinVillesFin runs.
    ''' </summary>
    Public Sub DessinVillesEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim R As Selrazo.Parseur.GeoProjections.MyRectangleF = mCarte.Bounds
        Dim pX As Double = (x - R.Left) / R.Width
        Dim pY As Double = (y - R.Top) / R.Height
        mSelVille.Coord = mCarte.GetReelCoordonneesFromPTPBox(x, y)
        P.Invalidate()
    End Sub

    Public Sub DessinVillesFin(ByVal x As Integer, ByVal y As Integer)
        Dim R As Selrazo.Parseur.GeoProjections.MyRectangleF = mCarte.Bounds
        Dim pX As Double = (x - R.Left) / R.Width
        Dim pY As Double = (y - R.Top) / R.Height
        ' Stores the final position, then calls the DVilles dialog's Button3 handler with Nothing
        ' for both sender and event arguments, and shows that dialog.
        mSelVille.Coord = mCarte.GetReelCoordonneesFromPTPBox(x, y)
        DVilles.Button3_Click(Nothing, Nothing)
        DVilles.Visible = True
    End Sub
#End Region
#Region "GESTION ENCARTS"
    ''' <summary>
    ''' Hit test over all insets. Each inset is attached to mCarte before its ScreenBounds is read,
    ''' and the rectangle is cloned so that Offset and Inflate only change the local test area.
    ''' </summary>
    Private Function IsOnENCART(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim R As MyRectangleF
        For i As Integer = 0 To mCarte.mEncart.Count - 1
            Dim e As MyEncart = mCarte.mEncart(i)
            e.SetParentCarte(mCarte)
            R = DirectCast(e.ScreenBounds.Clone, MyRectangleF)
            R.Offset(-4, -4)
            R.Inflate(8, 8)
            If R.Contains(x, y) Then Return True
        Next
    End Function
    ''' <summary>
    ''' Handles a drag of the selected inset. GetRectangleIDockableEnCours computes the candidate
    ''' rectangle from the current mode and the cursor. In Milieu mode, a docked inset is undocked
    ''' only after a large move.
    ''' </summary>
    Private Function DeplacementCoinEncartEnCours(ByVal x As Integer, ByVal y As Integer) As Object
        Try
            Dim iDock As IDockable = mSelEncart
            Dim rI As Rectangle = GetRectangleIDockableEnCours(iDock, CType(mModeENCART, ModeDeplacementObjet), x, y)

            If mModeENCART = ModeDeplacementDupliquees.Milieu Then
                If iDock.Ancre <> AncreEnum.Flottant Then
                    ' The drag must pass 100 pixels on either axis from mPoint. For example, from
                    ' (200,200) a cursor at (250,320) differs by 120 in Y and undocks. A cursor at
                    ' (250,280) exits without moving the inset.
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        ' oldAncrage is captured only on the first undocking step of a drag,
                        ' because IsPucesFlottantes stays True for the rest of it. Later mouse
                        ' moves therefore keep the original anchor.
                        If Not IsPucesFlottantes Then
                            oldAncrage = iDock.Ancre
                        End If
                        IsPucesFlottantes = True
                        iDock.Ancre = AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    ' An inset that is already floating also records its anchor and raises
                    ' IsPucesFlottantes, so the commit goes through the anchoring path as well.
                    If Not IsPucesFlottantes Then
                        oldAncrage = iDock.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            mSelEncart.ScreenBounds = New Selrazo.Parseur.GeoProjections.MyRectangleF(rI.X, rI.Y, rI.Width, rI.Height)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementEncartFin()
        End Try

    End Function
    ''' <summary>
    ''' When inset editing is active, commits the drag. Otherwise it enters that mode. If the inset
    ''' was dragged while floating, the anchor change is applied before any redraw.
    ''' </summary>
    Public Function DefinitionDeplacementEncartFin() As Object
        If mMode = ModificationMode.ModifieEncart Then
            Dim iDock As IDockable = mSelEncart
            If IsPucesFlottantes Then
                If oldAncrage <> newAncrage Then
                    ' The old anchor is put back before SetAncrage, so the dock manager moves the
                    ' inset from its previous anchor to newAncrage. The reference is then taken
                    ' again from iDock.
                    iDock.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(iDock, newAncrage)
                    mSelEncart = DirectCast(iDock, MyEncart)
                End If
                iDock.Ancre = newAncrage
                ' Bounds is assigned to itself so that its setter runs again with the anchor just
                ' set.
                iDock.Bounds = iDock.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                ' Resetting both anchors to Flottant makes them equal. A floating inset that
                ' reaches the next test therefore gets the partial redraw.
                oldAncrage = AncreEnum.Flottant
                newAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If mSelEncart.Ancre = AncreEnum.Flottant Then
                ' Both the original screen bounds and the current bounds are merged, so the
                ' partial redraw covers the area the inset left as well as the area it now holds.
                mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
                mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                If oldAncrage = newAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
            End If
        Else
            mMode = ModificationMode.ModifieEncart
        End If
    End Function
    ''' <summary>
    ''' Final commit for an inset. Like the floating path in the Fin method, it merges the original
    ''' and current bounds, redraws through the dock manager, and clears mSelEncart last.
    ''' </summary>
    Public Function TermineDeplacementEncart() As Object
        mMode = ModificationMode.Normal
        mModeEncart = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.OrigineScreenBounds))
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mSelEncart.Bounds))
        mCarte.mDockManager.Redraw(mCarte, mSelEncart)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        mSelEncart = Nothing
    End Function
#End Region
#Region "GESTION IMAGE"
    ''' <summary>
    ''' Image hit test. Because R is a RectangleF, Offset(-4,-4) followed by Inflate(8,8) widens the
    ''' test zone by 12 pixels on the left and top and by 4 on the right and bottom.
    ''' </summary>
    Private Function IsOnIMAGE(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim R As RectangleF
        For i As Integer = 0 To mCarte.mImages.Count - 1
            Dim e As MyImage = mCarte.mImages(i)
            e.SetParentCarte(mCarte)
            R = e.GetBounds
            R.Offset(-4, -4)
            R.Inflate(8, 8)
            If R.Contains(x, y) Then Return True
        Next
    End Function
    ''' <summary>
    ''' Drags the image in onImage by the same rules as the inset drag: a 100-pixel threshold before
    ''' a docked image floats, and oldAncrage kept from the first undocking step.
    ''' </summary>
    Private Function DeplacementCoinImageEnCours(ByVal x As Integer, ByVal y As Integer) As Object
        Try
            Dim iDock As IDockable = onImage
            Dim rI As Rectangle = GetRectangleIDockableEnCours(iDock, CType(mModeIMAGE, ModeDeplacementObjet), x, y)

            If mModeIMAGE = ModeDeplacementImage.Milieu Then
                If iDock.Ancre <> AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then
                            oldAncrage = iDock.Ancre
                        End If
                        IsPucesFlottantes = True
                        iDock.Ancre = AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then
                        oldAncrage = iDock.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            onImage.SetBounds(rI)

            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementImageFin()
        End Try

    End Function
    ''' <summary>
    ''' Commits or enters image editing with the inset logic. The difference is that only the
    ''' image's current bounds are merged into mFileIDs, not an original rectangle.
    ''' </summary>
    Public Function DefinitionDeplacementImageFin() As Object

        If mMode = ModificationMode.ModifieImage Then
            Dim iDock As IDockable = onImage
            If IsPucesFlottantes Then
                If oldAncrage <> newAncrage Then
                    iDock.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(iDock, newAncrage)
                    ' After SetAncrage, onImage is taken again from iDock, and that reference is
                    ' the one used below.
                    onImage = DirectCast(iDock, MyImage)
                End If
                iDock.Ancre = newAncrage
                iDock.Bounds = iDock.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                newAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If onImage.Ancre = AncreEnum.Flottant Then
                mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onImage.Bounds))
                mCarte.mDockManager.Redraw(mCarte, onImage)
                If oldAncrage = newAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
            End If
        Else
            mMode = ModificationMode.ModifieImage
        End If
    End Function
    ''' <summary>
    ''' Leaves image editing. The current bounds are merged into mFileIDs, the dock manager redraws
    ''' the image, and onImage is cleared last.
    ''' </summary>
    Public Function TermineDeplacementImage() As Object
        mMode = ModificationMode.Normal
        mModeIMAGE = ModeDeplacementImage.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onImage.Bounds))
        mCarte.mDockManager.Redraw(mCarte, onImage)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onImage = Nothing
    End Function
#End Region
#Region "COMMANDES ANNOTATIONS"

#Region "GRAPHGPS"

    ''' <summary>
    ''' Drags the selected GPS graph with the same undocking rules as insets and images. The new
    ''' rectangle is applied through ChangeBounds, with False as its second argument.
    ''' </summary>
    Private Function DeplacementCoinGraphGPSEnCours(ByVal x As Integer, ByVal y As Integer) As Object
        Try
            Dim iDock As IDockable = onGraphGPS
            Dim rI As Rectangle = GetRectangleIDockableEnCours(iDock, CType(mModeGRPAPHGPS, ModeDeplacementObjet), x, y)

            If mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu Then
                If iDock.Ancre <> AncreEnum.Flottant Then
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then
                            oldAncrage = iDock.Ancre
                        End If
                        IsPucesFlottantes = True
                        iDock.Ancre = AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then
                        oldAncrage = iDock.Ancre
                    End If
                    IsPucesFlottantes = True
                End If
            End If
            onGraphGPS.ChangeBounds(rI, False)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementGraphGPSFin()
        End Try
    End Function
    ''' <summary>
    ''' Commits or enters GPS-graph editing. Unlike the inset and image versions, onGraphGPS is not
    ''' taken again from iDock after SetAncrage.
    ''' </summary>
    Public Function DefinitionDeplacementGraphGPSFin() As Object
        If mMode = ModificationMode.ModifieGraphGPS Then
            Dim iDock As IDockable = onGraphGPS
            If IsPucesFlottantes Then
                If oldAncrage <> NewAncrage Then
                    iDock.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(iDock, NewAncrage)
                End If
                iDock.Ancre = NewAncrage
                iDock.Bounds = iDock.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            If onGraphGPS.Ancre = AncreEnum.Flottant Then
                mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))
                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                If oldAncrage = NewAncrage Then
                    mCarte.RedrawBMPFinalPartiel()
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
            End If
        Else
            mMode = ModificationMode.ModifieGraphGPS
        End If
    End Function
    ''' <summary>
    ''' Leaves GPS-graph editing and also clears SelectedTrace along with onGraphGPS, after the
    ''' final redraw.
    ''' </summary>
    Public Function TermineDeplacementGraphGPS() As Object
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onGraphGPS.Bounds))
        mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onGraphGPS = Nothing
        SelectedTrace = Nothing
    End Function
#End Region
#Region "INFOSGPS"

    ''' <summary>
    ''' Handle hit test for the GPS info box. It reads the mBounds field directly and follows the
    ''' same corner-then-centre order as the other hit tests.
    ''' </summary>
    Private Function IsOnBorderInfosGPS(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If onInfosGPS Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim RO As Rectangle = onInfosGPS.mBounds
        Dim p As Point = New Point(x, y)
        Dim HG As Point = New Point(RO.Left, RO.Top)
        Dim HD As Point = New Point(RO.Left + RO.Width, RO.Top)
        Dim BG As Point = New Point(RO.Left, RO.Top + RO.Height)
        Dim BD As Point = New Point(RO.Left + RO.Width, RO.Top + RO.Height)
        Dim C As Point = New Point(CInt(RO.Left + RO.Width / 2), CInt(RO.Top + RO.Height / 2))
        If IsOnCoin(HG, p, 4) Then
            Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(HD, p, 4) Then
            Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(BG, p, 4) Then
            Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(BD, p, 4) Then
            Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(C, p, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
    End Function
    ''' <summary>
    ''' Resizes or moves the GPS info box. It reads mModeGRPAPHGPS, the same mode field as the
    ''' GPS-graph drag. Unlike graphics, the side modes move a single edge.
    ''' </summary>
    Private Function DeplacementCoinInfosGPSEnCours(ByVal x As Integer, ByVal y As Integer) As Object
        Try
            Dim RO As Rectangle
            RO = onInfosGPS.mBounds
            With RO
                Select Case mModeGRPAPHGPS
                    Case ModeDeplacementDupliquees.CoinBasDroit
                        .Height = y - .Top
                        .Width = x - .Left
                    Case ModeDeplacementDupliquees.CoinBasGauche
                        .Height = y - .Top
                        .Width -= x - .Left
                        .X = x
                    Case ModeDeplacementDupliquees.CoinHautDroit
                        .Width = x - .Left
                        .Height -= y - .Top
                        .Y = y
                    Case ModeDeplacementDupliquees.CoinHautGauche
                        .Height -= y - .Top
                        .Y = y
                        .Width -= x - .Left
                        .X = x
                    ' Bottom edge: only the height follows the cursor. For example, with Top 20
                    ' and the cursor at y 90, Height becomes 70.
                    Case ModeDeplacementDupliquees.MilieuBas
                        .Height = y - .Top
                    Case ModeDeplacementDupliquees.MilieuDroit
                        .Width = x - .Left
                    ' Left edge: the width first shrinks by the distance from the old Left, then X
                    ' moves, so the right edge stays fixed.
                    Case ModeDeplacementDupliquees.MilieuGauche
                        .Width -= x - .Left
                        .X = x
                    Case ModeDeplacementDupliquees.MilieuHaut
                        .Height -= y - .Top
                        .Y = y
                    Case ModeDeplacementDupliquees.Milieu
                        .Y = CInt(y - .Height / 2)
                        .X = CInt(x - .Width / 2)
                End Select
            End With
            onInfosGPS.ChangeBounds(RO, False)
            P.Invalidate()
        Catch ex As Exception
            DefinitionDeplacementInfosGPSFin()
        End Try

    End Function
    ''' <summary>
    ''' Commits a GPS info box change. The box's bounds are merged into mFileIDs, its owner redraws
    ''' the info through oP.RedrawInfo, and then a partial final redraw runs. Otherwise it enters
    ''' the mode.
    ''' </summary>
    Public Function DefinitionDeplacementInfosGPSFin() As Object
        If mMode = ModificationMode.ModifieInfosGPS Then
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
            onInfosGPS.oP.RedrawInfo()
            mCarte.RedrawBMPFinalPartiel()
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieInfosGPS
        End If

    End Function
    ''' <summary>
    ''' Leaves GPS-info editing and resets the shared mModeGRPAPHGPS to Normal. It performs the same
    ''' commit as the Fin method before clearing onInfosGPS.
    ''' </summary>
    Public Function TermineDeplacementInfosGPS() As Object
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, onInfosGPS.mBounds))
        onInfosGPS.oP.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()
        P.Invalidate()
        onInfosGPS = Nothing
    End Function
#End Region
#Region "MARK"
    ''' <summary>
    ''' Finishes a mark move. It does nothing if no mark is held. Otherwise the mark's parent
    ''' redraws its marks, the whole final bitmap is rebuilt, and the control returns to Normal
    ''' mode.
    ''' </summary>
    Public Sub DefinitionDeplacementAnnotationFin(ByVal x As Short, ByVal y As Short)
        If onMark Is Nothing Then Exit Sub
        onMark.oParent.RedrawMarks()
        mCarte.RedrawBMPFinal()
        onMark = Nothing
        mMode = ModificationMode.Normal

        P.Invalidate()

    End Sub
#End Region


#End Region


#End Region
End Class
