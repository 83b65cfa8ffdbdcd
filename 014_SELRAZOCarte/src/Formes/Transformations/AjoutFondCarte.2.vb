' Dialog that lets the user place a second map (the original passed to the constructor) onto the
' map shown by a CartesControl, then merge it in. It works on clones of that original, never the
' original itself, and hands each clone to the control as its CsToAdd so the control draws it.
' Three radio buttons choose the mode: merge the source files as they are, drag the overlay by its
' centre, or drag and resize it freely by its corners. Mouse handlers on the control's panel move
' the working clone in screen coordinates. Apply converts the result to real coordinates or runs
' the file merge, and closing always disposes the overlay and restores the control's normal mode.
Namespace Formes.Transformations
Public Class AjoutFondCarte
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Private mCC As CartesControl


    ''' <summary>
    ''' Current placement mode; while Aucun the mouse handlers do nothing.
    ''' </summary>
    Friend Mode As ModeEnum = ModeEnum.Aucun
    ''' <summary>
    ''' Starts True so a CheckedChanged raised on Add1 during InitializeComponent exits before mCC
    ''' and the original are assigned; Load clears it.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal CsToAdd As SELRAZO.Carte.Base.MyCartes)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        mCC = CC
        CsToAddOri = CsToAdd
    End Sub

    Friend Enum ModeEnum
        Aucun
        PositionDimension
        Position
        Libre
    End Enum

    ''' <summary>
    ''' The control's own handlers are removed before this form's are attached, so panel clicks act
    ''' only on the overlay while the dialog is open. If Add1 is already checked, setting Checked
    ''' again would raise no event, so the handler is called directly to start in PositionDimension
    ''' mode.
    ''' </summary>
    Private Sub AjoutFondCarte_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCC.RemoveHandlers()
        AddHandlers()
        Lock = False
        If Add1.Checked Then
            Add1_CheckedChanged(Add1, EventArgs.Empty)
        Else
            Add1.Checked = True
        End If
    End Sub
#Region "Handlers"
    Private Sub Add1_CheckedChanged(sender As Object, e As EventArgs) Handles Add1.CheckedChanged
        If Lock Then Exit Sub

        Mode = ModeEnum.PositionDimension
        ' Only mCC.CsToAdd gets this clone; CsToAddEnCours keeps any earlier value, and Position
        ' and Libre set both to the same object.
        mCC.CsToAdd = CsToAddOri.CloneSansSpatialIndex()
        mCC.CsToAdd.SetOrigineBounds()
        mCC.P.Invalidate()
    End Sub

    Private Sub Add2_CheckedChanged(sender As Object, e As EventArgs) Handles Add2.CheckedChanged
        Mode = ModeEnum.Position
        CsToAddEnCours = CsToAddOri.CloneSansSpatialIndex()
        mCC.CsToAdd = CsToAddEnCours
        mCC.CsToAdd.SetOrigineBounds()
        mCC.P.Invalidate()
    End Sub

    Private Sub Add3_CheckedChanged(sender As Object, e As EventArgs) Handles Add3.CheckedChanged
        Mode = ModeEnum.Libre
        CsToAddEnCours = CsToAddOri.CloneSansSpatialIndex()
        mCC.CsToAdd = CsToAddEnCours
        mCC.CsToAdd.SetOrigineBounds()
        mCC.P.Invalidate()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Appliquer()
        Me.Close()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub DessinPolygonesScinder_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Fermeture()
    End Sub
    ''' <summary>
    ''' Disposes whatever overlay the control currently holds and resets both drag modes, whether
    ''' the dialog closed through Apply, Cancel or the window itself.
    ''' </summary>
    Private Sub Fermeture()
        RemoveHandlers()
        If mCC.CsToAdd IsNot Nothing Then
            mCC.CsToAdd.Dispose()
            mCC.CsToAdd = Nothing
        End If
        mModeDUPLIQUEES = ModeDeplacementDupliquees.Normal
        mCC.Mode = ModificationMode.Normal
    End Sub

    Private Sub Appliquer()
        Select Case Mode
            Case ModeEnum.PositionDimension
                ' VB compares a String to Nothing as equal to an empty string, so a cancelled or
                ' empty prefix both show the message and abort without merging.
                Dim others As String = mCC.SaveDialog_Prefixe()
                If others = Nothing Then
                    MsgBox(Lang.GetString("CarteControl.Message17"), MsgBoxStyle.Information, Lang.GetString("CarteControl.Message15"))
                    Exit Sub
                End If
                Dim FichierSource As String = mCC.mCarte.FichierSourceMSH
                Dim FichierADd As String = mCC.CsToAdd.FichierSourceMSH

                Dim MSH As New Formats.MSH.MyFusionMSH
                ' Merges the two source MSH files as they stand, ignoring any on-screen move, and
                ' writes them under the chosen prefix; the control then opens that new file.
                MSH.Lance(FichierSource, FichierADd, others)

                mCC.OuvreMSH(others & ".msh", "", True)

            Case ModeEnum.Position, ModeEnum.Libre
                mCC.CsToAdd = CsToAddEnCours
                ' The overlay's bounds are in screen units; they are converted to real map
                ' coordinates and the map's own origin bounds are widened to include them before
                ' the overlay is added.
                mCC.CsToAdd.OrigineBounds = mCC.mCarte.GetReelBoundsFromPTPBox(mCC.CsToAdd.Bounds.ToRectangleF())
                mCC.mCarte.OrigineBounds = SELRAZO.Parseur.GeoProjections.MyRectangleF.Union(mCC.mCarte.OrigineBounds, mCC.CsToAdd.OrigineBounds)
                mCC.AddCSToCartes()

        End Select

    End Sub

    Private Sub P_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' In Libre a left press starts a drag wherever it lands; in Position it only starts
            ' when the press is on the centre handle.
            Dim TybeBord = IsOnBorderCSTOADD(e.X, e.Y)

            If Mode = ModeEnum.Libre Then
                DefinitionDeplacementCSTOADDDebut(e.X, e.Y)
            ElseIf Mode = ModeEnum.Position Then
                If TybeBord = TypeDeBordObjet.Milieu Then
                    DefinitionDeplacementCSTOADDDebut(e.X, e.Y)
                End If
            End If
        End If
    End Sub

    Private Sub P_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        If Mode = ModeEnum.Aucun Then Exit Sub

        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.Libre Then
                DefinitionDeplacementCSTOADDFin()

            ElseIf Mode = ModeEnum.Position Then
                DefinitionDeplacementCSTOADDFin()
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    Private Sub P_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub

        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.Libre Then
                ' The kind of drag is read from mModeDUPLIQUEES inside
                ' DeplacementCoinCSTOADDEnCours, so both modes share the same move code here.
                DeplacementCoinCSTOADDEnCours(e.X, e.Y)
            ElseIf Mode = ModeEnum.Position Then
                DeplacementCoinCSTOADDEnCours(e.X, e.Y)
            End If

        ElseIf e.Button = MouseButtons.None Then
            If Mode = ModeEnum.Libre Then
                Dim TypeBord = IsOnBorderCSTOADD(e.X, e.Y)
                If TypeBord = TypeDeBordObjet.CoinBasDroit Or TypeBord = TypeDeBordObjet.CoinHautGauche Then
                    mCC.P.Cursor = Cursors.SizeNWSE
                ElseIf TypeBord = TypeDeBordObjet.CoinBasGauche Or TypeBord = TypeDeBordObjet.CoinHautDroit Then
                    mCC.P.Cursor = Cursors.SizeNESW
                ElseIf TypeBord = TypeDeBordObjet.MilieuBas Or TypeBord = TypeDeBordObjet.MilieuHaut Then
                    mCC.P.Cursor = Cursors.SizeNS
                ElseIf TypeBord = TypeDeBordObjet.MilieuDroit Or TypeBord = TypeDeBordObjet.MilieuGauche Then
                    mCC.P.Cursor = Cursors.SizeWE
                ElseIf TypeBord = TypeDeBordObjet.Milieu Then
                    mCC.P.Cursor = Cursors.SizeAll
                Else
                    mCC.P.Cursor = Cursors.Default
                End If
            ElseIf Mode = ModeEnum.Position Then
                Dim TypeBord = IsOnBorderCSTOADD(e.X, e.Y)
                If TypeBord = TypeDeBordObjet.Milieu Then
                    mCC.P.Cursor = Cursors.SizeAll
                Else
                    mCC.P.Cursor = Cursors.Default
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Hit test on a square of side 2×Rayon starting Rayon before the corner on each axis; with
    ''' Rayon 4 and a corner at (100,50), points from (96,46) to (103,53) match. Returns False when
    ''' outside, by VB's default.
    ''' </summary>
    Private Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim rect As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If rect.Contains(PtSouris.X, PtSouris.Y) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Checks the four corners first and the centre last, each with a 4-pixel radius. Example:
    ''' bounds Left 100, Top 50, Width 200, Height 80 give a centre of (200,90), so the mouse at
    ''' (202,88) returns Milieu. A null or empty overlay, or a conversion error, returns NullePart.
    ''' </summary>
    Private Function IsOnBorderCSTOADD(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        If CsToAddEnCours Is Nothing Then
            Return TypeDeBordObjet.NullePart
        End If
        If CsToAddEnCours.Count = 0 Then
            Return TypeDeBordObjet.NullePart
        End If

        Dim Rect As SELRAZO.Parseur.GeoProjections.MyRectangleF = CsToAddEnCours.Bounds
        Try
            Dim PtSouris As Point = New Point(x, y)

            Dim Ptcoin1 As New Point(CInt(Rect.Left), CInt(Rect.Top))
            Dim Ptcoin2 As New Point(CInt(Rect.Left + Rect.Width), CInt(Rect.Top))
            Dim Ptcoin3 As New Point(CInt(Rect.Left), CInt(Rect.Top + Rect.Height))
            Dim Ptcoin4 As New Point(CInt(Rect.Left + Rect.Width), CInt(Rect.Top + Rect.Height))
            Dim PtMillieu As New Point(CInt(Rect.Left + (Rect.Width / 2)), CInt(Rect.Top + (Rect.Height / 2)))
            If IsOnCoin(Ptcoin1, PtSouris, 4) Then
                Return TypeDeBordObjet.CoinHautGauche
            ElseIf IsOnCoin(Ptcoin2, PtSouris, 4) Then
                Return TypeDeBordObjet.CoinHautDroit
            ElseIf IsOnCoin(Ptcoin3, PtSouris, 4) Then
                Return TypeDeBordObjet.CoinBasGauche
            ElseIf IsOnCoin(Ptcoin4, PtSouris, 4) Then
                Return TypeDeBordObjet.CoinBasDroit
            ElseIf IsOnCoin(PtMillieu, PtSouris, 4) Then
                Return TypeDeBordObjet.Milieu
            Else
                Return TypeDeBordObjet.NullePart
            End If
        Catch e As Exception
            Return TypeDeBordObjet.NullePart
        End Try
    End Function

    Private Function IsOnCSTOADD(ByVal x As Integer, ByVal y As Integer) As Boolean
        If CsToAddEnCours IsNot Nothing Then
            Dim Rect = CsToAddEnCours.Bounds
            Return Rect.Contains(x, y)
        End If
    End Function

    ''' <summary>
    ''' Recomputes the overlay's rectangle from the mouse position for the handle being dragged,
    ''' keeping the opposite corner fixed. Example for CoinBasGauche: Left 100, Width 200, mouse x
    ''' 120 gives Width 180 and X 120, so the right edge stays at 300.
    ''' </summary>
    Private Function DeplacementCoinCSTOADDEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim Rect As SELRAZO.Parseur.GeoProjections.MyRectangleF = CsToAddEnCours.Bounds
            Select Case mModeDUPLIQUEES
                Case ModeDeplacementDupliquees.CoinBasDroit
                    Rect.Height = y - Rect.Top
                    Rect.Width = x - Rect.Left
                Case ModeDeplacementDupliquees.CoinBasGauche
                    Rect.Height = y - Rect.Top
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case ModeDeplacementDupliquees.CoinHautDroit
                    Rect.Width = x - Rect.Left
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                Case ModeDeplacementDupliquees.CoinHautGauche
                    Rect.Height -= (y - Rect.Top)
                    Rect.Y = y
                    Rect.Width -= (x - Rect.Left)
                    Rect.X = x
                Case ModeDeplacementDupliquees.MilieuBas
                    'Cette solution ici ne permet pas de ne modifer que les coordonnées d'hauteur. Pour cela il faudrait parcourir chaque coordonnées 
                    'de chaque mesure/figure. Pour l'heure, cela est jugé trop couteux.
                Case ModeDeplacementDupliquees.MilieuDroit
                Case ModeDeplacementDupliquees.MilieuGauche
                Case ModeDeplacementDupliquees.MilieuHaut
                Case ModeDeplacementDupliquees.Milieu
                    ' Centre drag only moves the rectangle so its middle follows the mouse; size
                    ' is unchanged.
                    Rect.Y = y - (Rect.Height / 2)
                    Rect.X = x - (Rect.Width / 2)

            End Select
            ' Dragging a corner past its opposite one would give a zero or negative size, so each
            ' dimension is clamped to 1.
            If Rect.Width <= 0 Then
                Rect.Width = 1
            End If
            If Rect.Height <= 0 Then
                Rect.Height = 1
            End If
            CsToAddEnCours.SetBoundsSansRedraw(Rect)
            mCC.P.Invalidate()
        Catch ex As Exception
            ' Any error during the move ends the drag instead of propagating from the mouse event.
            DefinitionDeplacementCSTOADDFin()
        End Try
    End Function
    Public Function DefinitionDeplacementCSTOADDFin()

        mCC.P.Invalidate()
    End Function
#End Region

    ''' <summary>
    ''' Discards all moves and resizes by starting again from a full clone of the original, then
    ''' refits and redraws the map.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        CsToAddEnCours = CsToAddOri.Clone

        mCC.CsToAdd = CsToAddEnCours
        mCC.CsToAdd.SetOrigineBounds()
        mCC.mCarte.AjusteCarteTailleCadre()
        mCC.mCarte.ReDraw()
        mCC.P.Invalidate()

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Saves the current on-screen placement into the original, converted to real coordinates,
        ' so later mode changes and resets clone from this position.
        CsToAddOri.SetBoundsSansRedraw(mCC.mCarte.GetReelBoundsFromPTPBox(mCC.CsToAdd.Bounds.ToRectangleF()))
        CsToAddOri.SetOrigineBounds()
        mCC.P.Invalidate()
    End Sub
End Class
End Namespace
