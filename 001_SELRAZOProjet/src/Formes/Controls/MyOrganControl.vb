' Interactive editor for a diagram of tools (IOutil) joined by links (MyLien), all held in one
' MyOutils collection that the control paints and resizes itself around. Mouse, keyboard,
' drag-and-drop and context-menu handlers share a single Mode state plus a set of selection
' fields, and each press/move/release reads and moves that state on. MouseDown mostly starts or
' cancels an action, MouseMove applies it, and MouseUp commits or selects. Paint draws the
' collection first and the selection overlays on top. Projects load and save through MyOuverture,
' and the generated syntax leaves the control only through the Compile event.
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Outils
Imports Selrazo.Projet.Formes.Divers
Imports Selrazo.Projet.Outils.MyOutils
Imports Selrazo.Config.Déclarations
Imports Selrazo.Projet.Serialisation
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes.Divers

Namespace Formes.Controls
Public Class MyOrganControl
    ''' <summary>
    ''' The whole project; Ouvrir replaces this reference with a freshly loaded collection, so
    ''' Appliform must be copied into each new instance, as the constructor and Ouvrir both do.
    ''' </summary>
    Public mOutils As MyOutils = New MyOutils
    ''' <summary>
    ''' The single selected tool, set on a left release over a tool, by AddOutil, by a drop or by
    ''' Ctrl+V; the handlers for OutilSelected and OutilBoundable dereference it without a Nothing
    ''' check, so those modes rely on it being set.
    ''' </summary>
    Public mSelOutil As IOutil
    ''' <summary>
    ''' Tool under the cursor while no button is held, drawn with a thin green frame; it is only
    ''' filled in while Mode is Aucun.
    ''' </summary>
    Public mSelOutilSurvol As IOutil
    ''' <summary>
    ''' Tool carried by a MyTransformerException in GetMessage, drawn crossed out; double-clicking a
    ''' tool or choosing any menu item clears it.
    ''' </summary>
    Public mSelErreur As IOutil
    ''' <summary>
    ''' Start tool of the link being drawn with the right button; it is set on the right press and
    ''' cleared on the right release.
    ''' </summary>
    Public mSelDeb As IOutil
    ''' <summary>
    ''' Selected link; GetMessage also sets it to the invalid link so that link is drawn
    ''' highlighted.
    ''' </summary>
    Public mSelLien As MyLien
    ''' <summary>
    ''' Multiple selection; RectangleSelectionEnCours replaces the whole list on every move rather
    ''' than adding to it.
    ''' </summary>
    Private mSelItems As ArrayList = New ArrayList
    ''' <summary>
    ''' Semi-transparent preview tool shown during a drag over the control; a matching drop adds
    ''' this very object to the project.
    ''' </summary>
    Public mSelOutilOver As IOutil
    ''' <summary>
    ''' Fixed corner of the rubber band, recorded on the press that starts it.
    ''' </summary>
    Private PtDeb As PointF
    ''' <summary>
    ''' Free end of the link being drawn, updated while the right button is held.
    ''' </summary>
    Private PtFin As PointF
    Private Appliform As Form
    ''' <summary>
    ''' Set by KeyDown of the Ctrl key and reset on its KeyUp or after a C or V, so each Ctrl+C or
    ''' Ctrl+V needs a fresh Ctrl press.
    ''' </summary>
    Private IsControlPressed As Boolean = False
    ''' <summary>
    ''' Interaction state; MouseDown, MouseMove and MouseUp each branch on it, so a new state needs
    ''' a case in all three.
    ''' </summary>
    Private Mode As ModeEffet = ModeEffet.Aucun
    ''' <summary>
    ''' Handle of a boundable tool grabbed on MouseDown; NullePart means the press missed every
    ''' handle, and then moves do not resize.
    ''' </summary>
    Private ModeDeplace As ModeDeplacementObjet = ModeDeplacementObjet.Milieu
    ''' <summary>
    ''' Set by edits and cleared by loading, saving and ClearSelections; the control itself never
    ''' reads it.
    ''' </summary>
    Public HasChanges As Boolean
    ''' <summary>
    ''' Rubber band in client coordinates, always normalised so Width and Height are not negative.
    ''' </summary>
    Private mTempRectSelection As Rectangle
    ''' <summary>
    ''' Re-entrancy guard for SetNewBounds, set while the control and its form are being resized.
    ''' </summary>
    Private IsLock As Boolean = False

#Region "Evènements et variables"
    ''' <summary>
    ''' Same layout as the Win32 POINT, two 32-bit integers, so it can be passed by reference as the
    ''' lParam of SendScrollPosMessage.
    ''' </summary>
    Private Structure POINTAPI
        Dim x As Integer
        Dim y As Integer
    End Structure
    ''' <summary>
    ''' SendMessage overload whose lParam is a POINT by reference, the shape used by EM_GETSCROLLPOS
    ''' and EM_SETSCROLLPOS.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=System.Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> _
Private Shared Function SendScrollPosMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As POINTAPI) As Integer
    End Function
    ''' <summary>
    ''' Rich edit message numbers are offsets from WM_USER, so they are written as WM_USER plus the
    ''' offset.
    ''' </summary>
    Private Const WM_USER As Int32 = &H400&
    Private Const EM_GETSCROLLPOS As Int32 = WM_USER + 221
    Private Const EM_SETSCROLLPOS As Int32 = WM_USER + 222
    Private Const WM_SETREDRAW As Int32 = &HB
    Private Const EM_GETEVENTMASK As Int32 = WM_USER + 59
    Private Const EM_SETEVENTMASK As Int32 = WM_USER + 69
    ''' <summary>
    ''' Generic SendMessage overload taking an integer wParam and a by-reference IntPtr lParam.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Raised with generated code by onCompile and Executer; the control passes Silent and Forced
    ''' on unchanged and never interprets them.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Raised only by Executer, right after Compile.
    ''' </summary>
    Public Event Redraw()
#End Region

#Region "Chargements/Sauvegardes"
    ''' <summary>
    ''' The window owner is stored here and handed to the collection, which uses it as Appliform;
    ''' MouseMove is wired by AddHandler rather than a Handles clause.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' These three styles together make all painting go through the Paint handler into an
        ' off-screen buffer, which matters because the control invalidates on nearly every mouse
        ' move.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me.Appliform = Appliform
        mOutils.Appliform = Appliform
        ' Without this line the MouseMove handler is never attached, because its declaration has
        ' no Handles clause.
        AddHandler Me.MouseMove, AddressOf MyOrganControl_MouseMove
    End Sub
    ''' <summary>
    ''' Creates a tool of type T, selects it and sets Mode to OutilSelected, so the next left drag
    ''' moves it. The IsLicenceOK result is not used here: past four tools without full access the
    ''' message box appears but the tool stays.
    ''' </summary>
    Public Sub AddOutil(ByVal T As TypeOutil)
        mSelOutil = mOutils.Add(T)
        IsLicenceOK()
        Mode = ModeEffet.OutilSelected
        ' Grows the control so the new tool lies inside the scrollable area.
        SetNewBounds()
        HasChanges = True
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Offers to save a non-empty project through the Save dialog, so cancelling that dialog still
    ''' goes on to load. The new collection is then installed, the selection fields that still point
    ''' into the old one are cleared, and the result is checked against the tool limit. HasChanges
    ''' ends False.
    ''' </summary>
    Public Sub Ouvrir(ByVal Path As String)
        If mOutils.Count > 0 Then
            If MsgBox("Un projet est en cours, voulez-vous le sauver ?", MsgBoxStyle.YesNo, "Sauvegarde") = MsgBoxResult.Yes Then
                EnregistrerSous()
            End If
        End If
        Dim Charge As MyOutils = MyOuverture.LoadPROJET(Path)
        ' A file that is not a project leaves the current one in place; the caller warns.
        If Charge Is Nothing Then Throw New System.IO.InvalidDataException(Path)
        mOutils = Charge
        ' Must follow the swap: every selection field refers to objects of the previous
        ' collection, and ClearSelections also sets Mode back to Aucun.
        ClearSelections()
        mOutils.Appliform = Me.Appliform
        ' Runs after Appliform is set on the new collection, keeping the same order as at
        ' construction.
        mOutils.RecreerLiens()
        SetNewBounds()
        IsLicenceOK()
        HasChanges = False
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' An empty project is not written, and HasChanges is then left unchanged.
    ''' </summary>
    Public Sub EnregistrerSous(ByVal Path As String)
        If mOutils.Count = 0 Then Exit Sub
        MyOuverture.SavePROJET(mOutils, Path)
        HasChanges = False
    End Sub
    ''' <summary>
    ''' Saves through a file dialog restricted to .mip; if the dialog is cancelled nothing is
    ''' written and HasChanges keeps its value.
    ''' </summary>
    Public Sub EnregistrerSous()
        Dim F As New Selrazo.Windows.Forms.Librairies.SaveFile
        F.Filter = "Projet Cynorel (*.mip)|*.mip"
        If F.ShowDialog = DialogResult.OK Then
            EnregistrerSous(F.FileName)
        End If
    End Sub
#End Region

#Region "Dessins chargements"
    ''' <summary>
    ''' Order is stacking order: watermarks under everything, then the tools and links, then the
    ''' selection overlays, and the drag preview last so it sits on top.
    ''' </summary>
    Private Sub MyOrganControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawProtectionSansLicence(e.Graphics)
        DrawProtectionEvaluation(e.Graphics)
        mOutils.Draw(e.Graphics)
        DrawSelectedOutil(e.Graphics)
        DrawSelectedOutilSurvol(e.Graphics)
        DrawSelectedOutilErreur(e.Graphics)
        DrawSelectedLien(e.Graphics)
        DrawLienEnCours(e.Graphics)
        DrawSelectedOutils(e.Graphics)
        DrawSelectedBoundable(e.Graphics)
        If Mode = ModeEffet.SelectionEnCours Then
            DessinRectangleSelectionTemporaire(e.Graphics)
        End If
        If mSelOutilOver IsNot Nothing Then
            mSelOutilOver.Draw(e.Graphics)
        End If
    End Sub
    ''' <summary>
    ''' Non-boundable selection: a 2-pixel red frame 2 pixels outside the bounds and an 8x8 white
    ''' handle at the centre. Boundable tools are skipped here because DrawSelectedBoundable gives
    ''' them resize handles.
    ''' </summary>
    Private Sub DrawSelectedOutil(ByVal g As Graphics)
        If mSelOutil Is Nothing Then Exit Sub
        If TypeOf mSelOutil Is IBoundable Then Exit Sub
        Dim RectSel As Rectangle
        Dim PenSel As Pen = New Pen(Color.Red, 2)
        RectSel = mSelOutil.Bounds
        RectSel.Inflate(2, 2)
        g.DrawRectangle(PenSel, RectSel)
        PenSel.Dispose()
        ' With / the centre is a Double that is converted implicitly to Integer, rounding half to
        ' even. For bounds (10,20,100,40) the frame is (8,18,104,44) and the handle's corner is
        ' (8+52-4, 18+22-4) = (56,36).
        Dim RectPuce As Rectangle = New Rectangle(RectSel.X + RectSel.Width / 2 - 4, RectSel.Y + RectSel.Height / 2 - 4, 8, 8)
        g.FillRectangle(Brushes.White, RectPuce)
        g.DrawRectangle(Pens.Black, RectPuce)
    End Sub
    ''' <summary>
    ''' Drawn only in MultipleOutilSelected, with one frame and centre handle per item; a single pen
    ''' is shared and disposed after the loop.
    ''' </summary>
    Private Sub DrawSelectedOutils(ByVal g As Graphics)
        If Mode <> ModeEffet.MultipleOutilSelected Then Exit Sub
        If mSelItems.Count = 0 Then Exit Sub
        Dim RectSel As Rectangle
        Dim PenSel As Pen = New Pen(Color.Red, 2)
        For I = 0 To mSelItems.Count - 1
            RectSel = DirectCast(mSelItems(I), IOutil).Bounds
            RectSel.Inflate(2, 2)
            g.DrawRectangle(PenSel, RectSel)
            Dim RectPuce As Rectangle = New Rectangle(RectSel.X + RectSel.Width / 2 - 4, RectSel.Y + RectSel.Height / 2 - 4, 8, 8)
            g.FillRectangle(Brushes.White, RectPuce)
            g.DrawRectangle(Pens.Black, RectPuce)
        Next I
        PenSel.Dispose()
    End Sub
    ''' <summary>
    ''' Hover highlight: a 1-pixel green frame with the same 2-pixel margin as the selection frame,
    ''' and no handle.
    ''' </summary>
    Private Sub DrawSelectedOutilSurvol(ByVal g As Graphics)
        If mSelOutilSurvol Is Nothing Then Exit Sub
        Dim RectSel As Rectangle
        Dim PenSel As Pen = New Pen(Color.Green, 1)
        RectSel = mSelOutilSurvol.Bounds
        RectSel.Inflate(2, 2)
        g.DrawRectangle(PenSel, RectSel)
        PenSel.Dispose()
    End Sub
    ''' <summary>
    ''' Marks the failing tool with a red X whose arms are the diagonals of its bounds widened by 10
    ''' pixels on each side.
    ''' </summary>
    Private Sub DrawSelectedOutilErreur(ByVal g As Graphics)
        If mSelErreur Is Nothing Then Exit Sub
        Dim RectSel As Rectangle
        Dim PenSel As Pen = New Pen(Color.Red, 2)
        RectSel = mSelErreur.Bounds
        RectSel.Inflate(10, 10)
        g.DrawLine(PenSel, RectSel.X, RectSel.Y, RectSel.Right, RectSel.Bottom)
        g.DrawLine(PenSel, RectSel.X, RectSel.Bottom, RectSel.Right, RectSel.Top)
        PenSel.Dispose()
    End Sub
    ''' <summary>
    ''' Rubber line from the start tool's Position to the cursor. The clip excludes the start tool's
    ''' bounds, so the line appears to leave the tool's edge. The clip stays reduced for the rest of
    ''' this Paint, so later overlays are also hidden inside that rectangle.
    ''' </summary>
    Private Sub DrawLienEnCours(ByVal g As Graphics)
        If mSelDeb Is Nothing Then Exit Sub
        Dim PenSel As Pen = New Pen(Color.Blue, 2)
        g.ExcludeClip(mSelDeb.Bounds)
        g.DrawLine(PenSel, mSelDeb.Position, PtFin)
        PenSel.Dispose()
    End Sub
    ''' <summary>
    ''' The link draws its own selected look, then gets 6x6 handles centred on its two ends: green
    ''' at the origin and orange-red at the destination.
    ''' </summary>
    Private Sub DrawSelectedLien(ByVal g As Graphics)
        If mSelLien Is Nothing Then Exit Sub
        mSelLien.DrawSelected(g)
        Dim PtOri As PointF = mSelLien.GetPointOri
        Dim PtDest As PointF = mSelLien.GetPointDest
        Dim RectPuceOri As Rectangle = New Rectangle(PtOri.X - 3, PtOri.Y - 3, 6, 6)
        Dim RectPuceDest As Rectangle = New Rectangle(PtDest.X - 3, PtDest.Y - 3, 6, 6)
        g.FillRectangle(Brushes.White, RectPuceOri)
        g.FillRectangle(Brushes.White, RectPuceDest)
        g.DrawRectangle(Pens.Green, RectPuceOri)
        g.DrawRectangle(Pens.OrangeRed, RectPuceDest)
    End Sub
    ''' <summary>
    ''' Rubber band: a white fill at alpha 102 of 255, a solid black outline, and a white 2-on-2
    ''' dashed outline laid over it so the border reads as black and white dashes.
    ''' </summary>
    Private Sub DessinRectangleSelectionTemporaire(ByVal g As Graphics)
        If Mode <> ModeEffet.SelectionEnCours Then Exit Sub
        ' A press without a drag gives a 0x0 rectangle, and nothing is drawn for it.
        If mTempRectSelection.Width <= 0 Or mTempRectSelection.Height <= 0 Then Exit Sub
        Dim sb As SolidBrush = New SolidBrush(Color.FromArgb(102, Color.White))
        Dim PenA As Pen = New Pen(Color.Black, 2)
        Dim PenB As Pen = New Pen(Color.White, 2)
        PenB.DashStyle = Drawing2D.DashStyle.Custom
        Dim intervals As Single() = New Single(1) {2, 2}
        PenB.DashPattern = intervals
        ' DateAndTime.Timer counts seconds since midnight. At 14.2 s the floor 14 is even, so the
        ' dashes shift by 2; at 13.7 s the floor 13 is odd, so there is no shift. The dashes
        ' therefore flip each second, but only when something causes a repaint.
        Dim TT As Integer = CInt(Math.Floor(DateAndTime.Timer))
        If TT / 2 = Int(TT / 2) Then
            PenB.DashOffset = 2
        End If
        g.FillRectangle(sb, mTempRectSelection)
        g.DrawRectangle(PenA, mTempRectSelection)
        g.DrawRectangle(PenB, mTempRectSelection)
        sb.Dispose()
        PenA.Dispose()
        PenB.Dispose()
    End Sub
    ''' <summary>
    ''' Boundable selection: a thin black frame with five 6x6 white handles at the four corners and
    ''' the centre. They sit at the same points IsOnPuceBoundable tests, whose 8x8 hit squares are
    ''' slightly larger than the drawn ones.
    ''' </summary>
    Private Sub DrawSelectedBoundable(ByVal g As Graphics)
        If mSelOutil Is Nothing Then Exit Sub
        If TypeOf mSelOutil Is IBoundable Then
            Dim R As Rectangle = mSelOutil.Bounds
            Dim C As Point
            Dim D As Point
            Dim E As Point
            Dim F As Point
            Dim M As Point
            Dim PenA As Pen = New Pen(Color.Black, 1)
            g.DrawRectangle(PenA, R)
            PenA.Dispose()
            'Dessin des coins
            C = New Point(R.Left, R.Top)
            D = New Point(R.Left + R.Width, R.Top)
            E = New Point(R.Left, R.Top + R.Height)
            F = New Point(R.Left + R.Width, R.Top + R.Height)
            M = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)
            DrawCoin(g, RectFromCoin(C, 3), Color.Black)
            DrawCoin(g, RectFromCoin(D, 3), Color.Black)
            DrawCoin(g, RectFromCoin(E, 3), Color.Black)
            DrawCoin(g, RectFromCoin(F, 3), Color.Black)
            DrawCoin(g, RectFromCoin(M, 3), Color.Black)
        End If
    End Sub
    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle, ByVal C As Color)
        Dim TempBrush As SolidBrush = New SolidBrush(Color.White)
        g.FillRectangle(TempBrush, R)
        TempBrush.Dispose()
        Dim TempPen As Pen = New Pen(C, 1)
        g.DrawRectangle(TempPen, R)
        TempPen.Dispose()
    End Sub
    ''' <summary>
    ''' Square with side 2*Rayon centred on PtCoin; for Rayon 3 and point (50,50) it is (47,47,6,6).
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Dim R As Rectangle
        R = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return R
    End Function
    ''' <summary>
    ''' Sizes the control from the origin to the far corner of the content, so bounds
    ''' (50,30,400,200) give a 450x230 control. The Single-to-Integer conversion of the size is
    ''' implicit and rounds. The method uses ParentForm directly, so the control must be hosted on a
    ''' form.
    ''' </summary>
    Private Sub SetNewBounds()
        If IsLock Then Exit Sub
        Dim RectBounds As RectangleF = mOutils.GetBounds()
        IsLock = True
        ' The layout of the form is suspended until the matching ResumeLayout below, so the size
        ' and scroll changes are not shown half done.
        Me.ParentForm.SuspendLayout()
        ' The point read here is handed back after AutoScroll is switched on again, so the view
        ' stays where the user left it (AutoScrollPosition reads negative and is set positive).
        Dim p As Point = Me.ParentForm.AutoScrollPosition
        ' With AutoScroll off the form does not recompute its scroll range for each intermediate
        ' change of location and size.
        Me.ParentForm.AutoScroll = False
        Me.Location = New Point(0, 0)
        Me.Size = New Size(RectBounds.X + RectBounds.Width, RectBounds.Y + RectBounds.Height)
        Me.ParentForm.AutoScroll = True
        Me.ParentForm.AutoScrollPosition = New Point(-p.X, -p.Y)
        Me.ParentForm.ResumeLayout()
        IsLock = False
        ' The parent form is invalidated only after layout resumes, so it repaints with the final
        ' size and scroll position.
        Me.ParentForm.Invalidate()
    End Sub
    ''' <summary>
    ''' Watermark for Expire or Restreint access: two lines of rotated text tiled on a 500x150 grid
    ''' until the control is covered. Width 1200 gives columns l = 0 to 3, because (3-1)*500 = 1000
    ''' &lt; 1200 and (4-1)*500 = 1500 is not. Height 400 gives rows h = 0 to 3 in the same way, so
    ''' one extra row and column cover the corners left bare by the rotation.
    ''' </summary>
    Private Sub DrawProtectionSansLicence(ByVal g As Graphics)
        If AccesModuleOrganigramme <> TypeAcces.Expire And AccesModuleOrganigramme <> TypeAcces.Restreint Then Exit Sub
        Dim Demipas As RectangleF = New RectangleF(-250, -75, 500, 150)
        Dim R1 As RectangleF = New RectangleF(-250, -50, 500, 40)
        Dim R2 As RectangleF = New RectangleF(-250, -10, 500, 20)
        ' This smoothing mode is set outside the Save/Restore pairs and stays in force after
        ' return, so the tools drawn next in Paint are also antialiased.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim Message1 As String = "Projet Cynorel limité à 4 outils"
        Dim Message2 As String = "Licence sur http://www.cynorel.fr/"
        Dim FF1 As Font = New Font("Arial", 24, FontStyle.Bold)
        Dim FF2 As Font = New Font("Arial", 14, FontStyle.Regular)
        Dim sb As SolidBrush = New SolidBrush(MyColor.OpacityColor(Color.Black, 20))
        Dim sB2 As SolidBrush = New SolidBrush(MyColor.OpacityColor(Color.Blue, 20))
        Dim sf As StringFormat = New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center

        Dim l As Integer = 0
        Dim h As Integer = 0
        Do While (l - 1) * Demipas.Width < Me.Width
            Do While (h - 1) * Demipas.Height < Me.Height
                ' Each cell saves and restores the graphics state, so the translation and rotation
                ' start from scratch every time instead of adding up.
                Dim sgstate As Drawing2D.GraphicsState = g.Save
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' Moves the origin to the cell corner; R1 and R2 start at x = -250 and are 500
                ' wide, so the centred text lies around that point.
                g.TranslateTransform(l * Demipas.Width, h * Demipas.Height)
                ' GDI+ y runs downwards, so -45 degrees turns the text counter-clockwise and makes
                ' it rise to the right.
                g.RotateTransform(-45)
                g.DrawString(Message1, FF1, sb, R1, sf)
                g.DrawString(Message2, FF2, sB2, R2, sf)
                g.Restore(sgstate)
                h += 1
            Loop
            h = 0
            l += 1
        Loop
        sf.Dispose()
        FF1.Dispose()
        sb.Dispose()
        FF2.Dispose()
        sB2.Dispose()
    End Sub
    ''' <summary>
    ''' Lighter watermark for Evaluation access: smaller 12-point text on a 400x150 grid, placed at
    ''' each cell's centre rather than its corner, with the two lines stacked at the top of the text
    ''' area.
    ''' </summary>
    Private Sub DrawProtectionEvaluation(ByVal g As Graphics)
        If AccesModuleOrganigramme <> TypeAcces.Evaluation Then Exit Sub
        Dim Demipas As RectangleF = New RectangleF(-200, -75, 400, 150)
        Dim R1 As RectangleF = New RectangleF(-200, -75, 400, 15)
        Dim R2 As RectangleF = New RectangleF(-200, -60, 400, 15)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim Message1 As String = "Projet Cynorel limité à 4 outils"
        Dim Message2 As String = "http://www.cynorel.fr/"
        Dim FF1 As Font = New Font("Arial", 12, FontStyle.Bold)
        Dim FF2 As Font = New Font("Arial", 12, FontStyle.Bold)
        Dim sb As SolidBrush = New SolidBrush(MyColor.OpacityColor(Color.Black, 10))
        Dim sB2 As SolidBrush = New SolidBrush(MyColor.OpacityColor(Color.Blue, 10))
        Dim sf As StringFormat = New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center
        Dim Taille As SizeF
        Dim MessageALL As String = Message1 & vbCrLf & Message2
        Taille = g.MeasureString(MessageALL, FF1)
        Dim l As Integer = 0
        Dim h As Integer = 0
        Do While (l - 1) * Demipas.Width < Me.Width
            Do While (h - 1) * Demipas.Height < Me.Height
                Dim sgstate As Drawing2D.GraphicsState = g.Save
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.TranslateTransform(l * Demipas.Width + Demipas.Width / 2, h * Demipas.Height + Demipas.Height / 2)
                g.RotateTransform(-45)
                g.DrawString(Message1, FF1, sb, R1, sf)
                g.DrawString(Message2, FF2, sB2, R2, sf)
                g.Restore(sgstate)
                h += 1
            Loop
            h = 0
            l += 1
        Loop
        sf.Dispose()
        FF1.Dispose()
        sb.Dispose()
        FF2.Dispose()
        sB2.Dispose()
    End Sub
#End Region

#Region "Selections"
    ''' <summary>
    ''' Drops every selection reference, empties the group and returns to Aucun, and also marks the
    ''' project unchanged; the error marker mSelErreur is not reset here.
    ''' </summary>
    Private Sub ClearSelections()
        mSelOutil = Nothing
        mSelOutilSurvol = Nothing
        mSelDeb = Nothing
        mSelLien = Nothing
        mSelOutilOver = Nothing
        HasChanges = False
        mSelItems.Clear()
        Mode = ModeEffet.Aucun
    End Sub
    ''' <summary>
    ''' A press on empty space starts the rubber band at (x, y); the previous multiple selection is
    ''' dropped.
    ''' </summary>
    Private Sub RectangleSelectionDebut(ByVal x As Integer, ByVal y As Integer)
        PtDeb = New PointF(x, y)
        ' Starting at 0x0 means nothing is drawn until the first move grows the band.
        mTempRectSelection = New Rectangle(x, y, 0, 0)
        mSelItems.Clear()
        Mode = ModeEffet.SelectionEnCours
    End Sub
    ''' <summary>
    ''' Rubber band from the press point to (x, y), whichever way it is dragged; the tools lying
    ''' wholly inside it become the selection.
    ''' </summary>
    Private Sub RectangleSelectionEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Min and Max make any drag direction give a valid rectangle: pressing at (100,80) and
        ' dragging to (40,120) gives (40,80,60,40).
        mTempRectSelection = Rectangle.FromLTRB(CInt(Math.Min(PtDeb.X, x)), CInt(Math.Min(PtDeb.Y, y)), CInt(Math.Max(PtDeb.X, x)), CInt(Math.Max(PtDeb.Y, y)))
        ' The selection is recomputed from scratch on each move, so shrinking the band drops tools
        ' from it.
        mSelItems = mOutils.GetSelectionFromRectangle(mTempRectSelection)
    End Sub
    ''' <summary>
    ''' Ends the rubber band: a non-empty result becomes MultipleOutilSelected, so the next left
    ''' drag moves the group; an empty one goes back to Aucun.
    ''' </summary>
    Private Sub RectangleSelectionFin()
        If mSelItems.Count > 0 Then
            Mode = ModeEffet.MultipleOutilSelected
        Else
            Mode = ModeEffet.Aucun
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Moves the whole group by the same offset so the centre of its combined bounds lands on the
    ''' cursor. With a union of (100,100,200,100) the centre is (200,150), and a cursor at (210,150)
    ''' shifts every item by (+10, 0). A grab away from the centre therefore makes the group jump to
    ''' it on the first move.
    ''' </summary>
    Private Sub DeplacementSelection(ByVal x As Integer, ByVal y As Integer)
        Dim Bounds As Rectangle = GetBoundsSelection()
        Dim Centre As Point = New Point(Bounds.X + Bounds.Width / 2, Bounds.Y + Bounds.Height / 2)
        For I = 0 To mSelItems.Count - 1
            Dim O As IOutil = DirectCast(mSelItems.Item(I), IOutil)
            O.Position = New PointF(O.Position.X + x - Centre.X, O.Position.Y + y - Centre.Y)
        Next I
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Union of the item bounds. With no items the result is an empty rectangle at (0,0), which
    ''' contains no point, so IsOnMultipleOutils is then False.
    ''' </summary>
    Private Function GetBoundsSelection() As Rectangle
        Dim R As Rectangle = New Rectangle()
        For I = 0 To mSelItems.Count - 1
            Dim OT As IOutil = DirectCast(mSelItems.Item(I), IOutil)
            If I = 0 Then
                R = OT.Bounds
            Else
                R = Rectangle.Union(R, OT.Bounds)
            End If
        Next I
        Return R
    End Function
    ''' <summary>
    ''' Hits the union rather than each tool, so a press in a gap between the selected tools still
    ''' counts as grabbing the group.
    ''' </summary>
    Private Function IsOnMultipleOutils(ByVal x As Integer, ByVal y As Integer) As Boolean
        If GetBoundsSelection.Contains(x, y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Resizes the selected boundable tool according to the handle grabbed. Dragging the top-left
    ''' handle of (100,100,80,60) to (90,110) gives height |60-10| = 50 at Y = 110 and width |80+10|
    ''' = 90 at X = 90, which keeps the right edge at 180 and the bottom at 160. The mid-edge cases
    ''' leave R unchanged, and the centre handle moves the tool through Position instead. Any
    ''' exception is swallowed, so a failed step leaves the tool as it was.
    ''' </summary>
    Private Sub DeplacementBoundableEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim R As Rectangle = mSelOutil.Bounds
            Select Case ModeDeplace
                Case ModeDeplacementObjet.CoinBasDroit
                    R.Height = Math.Abs(y - R.Top)
                    R.Width = Math.Abs(x - R.Left)
                Case ModeDeplacementObjet.CoinBasGauche
                    R.Height = Math.Abs(y - R.Top)
                    R.Width = Math.Abs(R.Width - (x - R.Left))
                    R.X = x
                Case ModeDeplacementObjet.CoinHautDroit
                    R.Width = Math.Abs(x - R.Left)
                    R.Height = Math.Abs(R.Height - (y - R.Top))
                    R.Y = y
                Case ModeDeplacementObjet.CoinHautGauche
                    R.Height = Math.Abs(R.Height - (y - R.Top))
                    R.Y = y
                    R.Width = Math.Abs(R.Width - (x - R.Left))
                    R.X = x
                Case ModeDeplacementObjet.MilieuBas
                Case ModeDeplacementObjet.MilieuDroit
                Case ModeDeplacementObjet.MilieuGauche
                Case ModeDeplacementObjet.MilieuHaut
                Case ModeDeplacementObjet.Milieu
                    ' R is adjusted for the centre handle too, but only Position is applied in
                    ' that case below.
                    R.Y = y - R.Height / 2
                    R.X = x - R.Width / 2
            End Select
            If ModeDeplace = ModeDeplacementObjet.Milieu Then
                mSelOutil.Position = New PointF(x, y)
            Else
                mSelOutil.Bounds = R
            End If
            Me.Invalidate()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Maps a press to a handle using the five points DrawSelectedBoundable draws. Corners are
    ''' tested before the centre, so on a very small tool whose hit squares overlap the first match
    ''' wins. NullePart is returned when no handle is hit.
    ''' </summary>
    Private Function IsOnPuceBoundable(ByVal x As Integer, ByVal y As Integer) As ModeDeplacementObjet
        Dim R As Rectangle = mSelOutil.Bounds
        Dim Souris As Point = New Point(x, y)
        Dim C As Point = New Point(R.Left, R.Top)
        Dim D As Point = New Point(R.Left + R.Width, R.Top)
        Dim E As Point = New Point(R.Left, R.Top + R.Height)
        Dim F As Point = New Point(R.Left + R.Width, R.Top + R.Height)
        Dim M As Point = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        If IsOnCoin(C, Souris, 4) Then Return ModeDeplacementObjet.CoinHautGauche
        If IsOnCoin(D, Souris, 4) Then Return ModeDeplacementObjet.CoinHautDroit
        If IsOnCoin(E, Souris, 4) Then Return ModeDeplacementObjet.CoinBasGauche
        If IsOnCoin(F, Souris, 4) Then Return ModeDeplacementObjet.CoinBasDroit
        If IsOnCoin(M, Souris, 4) Then Return ModeDeplacementObjet.Milieu
        Return ModeDeplacementObjet.NullePart
    End Function
    ''' <summary>
    ''' Hit square of side 2*Rayon around PtCoin. Contains includes the left and top edges but not
    ''' the right and bottom, so with (50,50) and Rayon 4, x = 46 to 53 hits. A miss returns the
    ''' Boolean default, False.
    ''' </summary>
    Friend Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim R As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If R.Contains(PtSouris.X, PtSouris.Y) Then Return True
    End Function
#End Region

#Region "Evenements de la souris"
    ''' <summary>
    ''' Any positive wheel delta zooms in one step and any negative delta zooms out one step,
    ''' whatever its size; the control is resized afterwards because the content extent changes.
    ''' </summary>
    Private Sub MyOrganControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If e.Delta > 0 Then
            mOutils.ZoomPlus()
            SetNewBounds()
            Me.Invalidate()
        ElseIf e.Delta < 0 Then
            mOutils.ZoomMoins()
            SetNewBounds()
            Me.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Left button held: the rubber band grows, the selected tool follows the cursor, a boundable
    ''' tool is resized by its handle, a multiple selection moves as a whole. No button: the tool
    ''' under the cursor is highlighted. Right button held: the link being drawn follows the cursor.
    ''' </summary>
    Private Sub MyOrganControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Case Else leaves without invalidating, so a left drag in an idle state costs no repaint.
        If e.Button = MouseButtons.Left Then
            Select Case Mode
                Case ModeEffet.SelectionEnCours
                    RectangleSelectionEnCours(e.X, e.Y)
                Case ModeEffet.OutilSelected
                    ' The selected tool simply follows the cursor; the control is resized only
                    ' when a later release falls outside the tool.
                    mSelOutil.Position = New PointF(e.X, e.Y)
                    HasChanges = True
                Case ModeEffet.OutilBoundable
                    ' HasChanges is set even when no handle was grabbed and nothing moved.
                    If ModeDeplace <> ModeDeplacementObjet.NullePart Then DeplacementBoundableEnCours(e.X, e.Y)
                    HasChanges = True
                Case ModeEffet.MultipleOutilSelected
                    DeplacementSelection(e.X, e.Y)
                    HasChanges = True
                Case Else
                    Exit Sub
            End Select
            Me.Invalidate()
        ElseIf e.Button = MouseButtons.None Then
            Dim Survol As IOutil = Nothing
            ' Hover is looked up only in Aucun; in any other mode Survol stays Nothing, so an
            ' existing highlight is cleared.
            If Mode = ModeEffet.Aucun Then Survol = mOutils.GetOutil(e.X, e.Y)
            ' Repaints only when the hovered tool changes, not on every move.
            If Survol IsNot mSelOutilSurvol Then
                mSelOutilSurvol = Survol
                Me.Invalidate()
            End If
        ElseIf e.Button = MouseButtons.Right AndAlso Mode = ModeEffet.DessinLienEnCours Then
            PtFin = New PointF(e.X, e.Y)
            Me.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Only a left single press acts; the second press of a double click reports Clicks = 2 and is
    ''' ignored here.
    ''' </summary>
    Private Sub MyOrganControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        If e.Button = MouseButtons.Left And e.Clicks = 1 Then
            Select Case Mode
                Case ModeEffet.Aucun
                    ' A press on a tool or link does nothing yet; MouseUp selects it, so only a
                    ' press on empty space starts the rubber band.
                    If mOutils.IsOnOutil(e.X, e.Y) Then Exit Sub
                    If mOutils.IsOnLien(e.X, e.Y) Then Exit Sub
                    RectangleSelectionDebut(e.X, e.Y)

                Case ModeEffet.OutilBoundable
                    ' A press on a handle keeps the boundable mode and arms the resize. A press
                    ' outside the tool deselects it. A press inside the body leaves ModeDeplace at
                    ' NullePart, so the following moves do nothing.
                    ModeDeplace = IsOnPuceBoundable(e.X, e.Y)
                    If ModeDeplace <> ModeDeplacementObjet.NullePart Then Exit Sub
                    If Not mSelOutil.IsOnOutil(e.X, e.Y) Then
                        Mode = ModeEffet.Aucun
                        mSelOutil = Nothing
                        Me.Invalidate()
                    End If

                Case ModeEffet.LienSelected
                    ' A press off the selected link deselects it; this same press does not go on
                    ' to start a rubber band.
                    If mSelLien.IsOnLien(e.X, e.Y) Then
                    Else
                        Mode = ModeEffet.Aucun
                        mSelLien = Nothing
                        Me.Invalidate()
                    End If

                Case ModeEffet.MultipleOutilSelected
                    ' A press inside the group's union keeps the group, so MouseMove drags it. A
                    ' press outside clears it but starts no rubber band.
                    If IsOnMultipleOutils(e.X, e.Y) Then
                    Else
                        mSelItems.Clear()
                        Mode = ModeEffet.Aucun
                    End If

                Case ModeEffet.OutilSelected
                    If mSelOutil.IsOnOutil(e.X, e.Y) Then
                    Else
                        Mode = ModeEffet.Aucun
                        mSelOutil = Nothing
                        Me.Invalidate()
                    End If

                Case ModeEffet.OutilSurvol

                Case ModeEffet.Selection, ModeEffet.SelectionEnCours

                Case ModeEffet.DessinLienEnCours, ModeEffet.DessinLienFin
                    'Aucune action

                Case Else

            End Select

        ElseIf e.Button = MouseButtons.Right Then
            ' A link can start only from a tool, with no action in progress and no single tool
            ' selected; the non-short-circuit And evaluates all three tests.
            If Mode = ModeEffet.Aucun AndAlso mOutils.IsOnOutil(e.X, e.Y) And mSelOutil Is Nothing Then
                mSelLien = Nothing
                mSelDeb = mOutils.GetOutil(e.X, e.Y)
                Mode = ModeEffet.DessinLienEnCours
            End If

        End If
    End Sub
    ''' <summary>
    ''' Left release: in Aucun it selects the tool or link under the cursor, with tools taking
    ''' precedence, and boundable tools get the resize state. In the other states it commits or
    ''' cancels what the press and moves began.
    ''' </summary>
    Private Sub MyOrganControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If e.Button = MouseButtons.Left Then
            Select Case Mode
                Case ModeEffet.Aucun
                    If mOutils.IsOnOutil(e.X, e.Y) Then
                        mSelOutil = mOutils.GetOutil(e.X, e.Y)
                        If TypeOf mSelOutil Is IBoundable Then
                            Mode = ModeEffet.OutilBoundable
                        Else
                            Mode = ModeEffet.OutilSelected
                        End If

                    ElseIf mOutils.IsOnLien(e.X, e.Y) Then
                        mSelLien = mOutils.GetLien(e.X, e.Y)
                        Mode = ModeEffet.LienSelected
                    End If

                Case ModeEffet.SelectionEnCours
                    RectangleSelectionFin()

                Case ModeEffet.OutilSelected
                    ' A release outside the selected tool's bounds resizes the control and
                    ' deselects it; a release inside keeps the selection as it is.
                    If mSelOutil.Bounds.Contains(e.X, e.Y) Then

                    Else
                        SetNewBounds()
                        mSelOutil = Nothing
                        Mode = ModeEffet.Aucun
                    End If

                Case ModeEffet.OutilBoundable
                    ' Applies the final resize step at the release point so the size matches where
                    ' the button was let go.
                    If ModeDeplace <> ModeDeplacementObjet.NullePart Then
                        DeplacementBoundableEnCours(e.X, e.Y)
                    Else
                        If mSelOutil.Bounds.Contains(e.X, e.Y) Then

                        Else
                            mSelOutil = Nothing
                            Mode = ModeEffet.Aucun
                        End If
                    End If

                Case ModeEffet.LienSelected
                    If mSelLien.IsOnLien(e.X, e.Y) Then
                    Else
                        mSelLien = Nothing
                        Mode = ModeEffet.Aucun
                    End If

                ' After a group move the control is resized to the new extent; the group stays
                ' selected.
                Case ModeEffet.MultipleOutilSelected
                    SetNewBounds()
                Case ModeEffet.OutilSurvol

                Case ModeEffet.Selection

                Case ModeEffet.DessinLienEnCours

                Case ModeEffet.DessinLienFin
                    'Aucune action
                Case Else

            End Select
        ElseIf e.Button = MouseButtons.Right Then
            ' Right release builds the context menu that matches the current selection and
            ' installs it as the control's ContextMenuStrip.
            Select Case Mode
                Case ModeEffet.OutilSelected, ModeEffet.OutilBoundable
                    ContexteMenuOutil()
                Case ModeEffet.LienSelected
                    ContexteMenuLien()

                Case ModeEffet.DessinLienEnCours
                    ' Finishes the link: if the release is over a tool, a link is added from the
                    ' start tool to whatever tool GetOutil returns there. Released anywhere else,
                    ' the link is simply dropped. Either way the state goes back to Aucun.
                    Me.ContextMenu = Nothing
                    Dim O As IOutil
                    If mSelDeb IsNot Nothing Then
                        If mOutils.IsOnOutil(e.X, e.Y) Then
                            O = mOutils.GetOutil(e.X, e.Y)
                            mOutils.AddLien(mSelDeb, O)
                        End If
                        mSelDeb = Nothing
                    End If
                    Mode = ModeEffet.Aucun
                Case Else

            End Select
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' The DoubleClick arguments carry no position, so the cursor's screen position is converted to
    ''' client coordinates. A tool under the cursor wins over a link, and only opening a tool's
    ''' properties clears the error marker.
    ''' </summary>
    Private Sub MyOrganControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        Dim ptCurseur As Point = Cursor.Position
        Dim pointClient As Point = Me.PointToClient(ptCurseur)
        If mOutils.IsOnOutil(pointClient.X, pointClient.Y) Then
            mSelErreur = Nothing
            mOutils.GetOutil(pointClient.X, pointClient.Y).SetProprietes()
        ElseIf mOutils.IsOnLien(pointClient.X, pointClient.Y) Then
            mOutils.GetLien(pointClient.X, pointClient.Y).SetProprietes()
        End If
    End Sub
#End Region

#Region "Menus contextuels"
    ''' <summary>
    ''' Item positions matter: MenuSelOutil_Click dispatches by index. Indices 0–1 are actions, 2 is
    ''' a separator, 3–8 are settings, 9 is a separator, 10–11 are properties and delete, 12 is a
    ''' separator, and 13 exists only for the three tool types below. Inserting or reordering items
    ''' shifts every action after the change. Item captions come from NEWLANG by key.
    ''' </summary>
    Friend Sub ContexteMenuOutil()
        If mSelOutil Is Nothing Then Exit Sub
        Dim HE As EventHandler = AddressOf MenuSelOutil_Click
        Dim CCM As New ContextMenuStrip
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.1"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.2"), HE, Keys.None))
        CCM.Items.Add(New ToolStripSeparator)
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.7"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.6"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.5"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.4"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.9"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.10"), HE, Keys.None))
        CCM.Items.Add(New ToolStripSeparator)
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.11"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.12"), HE, Keys.None))
        Select Case mSelOutil.Outil
            Case TypeOutil.FondDeCarte
                CCM.Items.Add(New ToolStripSeparator)
                CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.13"), HE, Keys.None))
            Case TypeOutil.FichierDonnees
                CCM.Items.Add(New ToolStripSeparator)
                CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.13"), HE, Keys.None))
            Case TypeOutil.ImportXLS
                CCM.Items.Add(New ToolStripSeparator)
                CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.14"), HE, Keys.None))

        End Select
        ' The strip stays assigned after this, so it remains the control's context menu until
        ' another right release replaces it.
        Me.ContextMenuStrip = CCM
    End Sub
    Friend Sub ContexteMenuLien()
        If mSelLien Is Nothing Then Exit Sub
        Dim HE As EventHandler = AddressOf MenuSelLien_Click
        Dim CCM As New ContextMenuStrip
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.11"), HE, Keys.None))
        CCM.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.12"), HE, Keys.None))
        Me.ContextMenuStrip = CCM
    End Sub
    ''' <summary>
    ''' Resolves the clicked item by its index among its parent's items, using the layout built in
    ''' ContexteMenuOutil; separator indices 2, 9 and 12 fall through to a plain repaint.
    ''' </summary>
    Private Sub MenuSelOutil_Click(ByVal sender As Object, ByVal e As EventArgs)
        mSelErreur = Nothing
        If mSelOutil Is Nothing Then Exit Sub
        Dim TM As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim Index As Integer = TM.GetCurrentParent.Items.IndexOf(TM)
        Select Case Index
            Case 0 : Executer()
            Case 1 : Valider()
            Case 3 : SetParametres()
            Case 4 : SetGrille()
            Case 5 : SetPolice()
            Case 6 : SetTailleIcones()
            Case 7 : ZoomPlus()
            Case 8 : ZoomMoins()
            Case 10 : mSelOutil.SetProprietes()
            Case 11
                ' The key is read before mSelOutil is cleared. The tool's links are removed before
                ' the tool itself, in the same order as the Delete key path.
                Dim K As String = mSelOutil.Cle
                mOutils.mLiens.Remove(mSelOutil)
                Mode = ModeEffet.Aucun
                mSelOutil = Nothing
                mOutils.Remove(K)
            Case 13
                Select Case mSelOutil.Outil
                    Case TypeOutil.FondDeCarte
                        Dim OutilFDC As MyOutilFondDeCarte = DirectCast(mSelOutil, MyOutilFondDeCarte)
                        OutilFDC.VisualiserDonnees()
                    Case TypeOutil.FichierDonnees
                        Dim OutilDon As MyOutilDonnees = DirectCast(mSelOutil, MyOutilDonnees)
                        OutilDon.VisualiserDonnees()
                    Case TypeOutil.ImportXLS
                        Dim o As MyOutilImportXLS = DirectCast(mSelOutil, MyOutilImportXLS)
                        ' An import tool compiles its own syntax only when valid, with Silent and
                        ' Forced both False; an invalid one does nothing.
                        If o.IsValide Then
                            Dim Code As String = o.GetSyntaxe
                            onCompile(Code, False, False)
                        End If
                End Select
        End Select
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Index 0 opens the link's properties and index 1 removes it and returns to Aucun; both are
    ''' skipped when no link is selected.
    ''' </summary>
    Private Sub MenuSelLien_Click(ByVal sender As Object, ByVal e As EventArgs)
        mSelErreur = Nothing
        Dim TM As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim Index As Integer = TM.GetCurrentParent.Items.IndexOf(TM)
        Select Case Index
            Case 0 : If mSelLien IsNot Nothing Then mSelLien.SetProprietes()
            Case 1
                If mSelLien IsNot Nothing Then
                    mOutils.RemoveLien(mSelLien)
                    Mode = ModeEffet.Aucun
                    mSelLien = Nothing
                End If
        End Select
        Me.Invalidate()
    End Sub
#End Region

#Region "Fonctions traitements"
    Public Function HasSyntaxe() As Boolean
        Return mOutils.HasSyntaxe
    End Function
    ''' <summary>
    ''' Returns the empty string when the project is over the tool limit without full access;
    ''' IsLicenceOK has shown its message by then, and Executer treats "" as nothing to compile.
    ''' </summary>
    Public Function GetSyntaxe() As String
        If IsLicenceOK() Then
            Return mOutils.GetSyntaxe
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Builds the design-problem text. The collection's own message comes first, and when it is
    ''' non-empty the invalid link is made mSelLien so it shows highlighted. Then any exception
    ''' raised by CatchException is appended, and a MyTransformerException also marks its tool with
    ''' the red X. The pieces are joined with no separator, so "A" and "B" give "AB".
    ''' </summary>
    Public Function GetMessage() As String
        Dim S As String = mOutils.GetMessage
        If S <> "" Then
            ' Only mSelLien is set; Mode is left as it was, so the link is drawn selected without
            ' entering LienSelected handling.
            mSelLien = mOutils.GetLienInvalide
            Me.Invalidate()
        End If
        Try
            mOutils.CatchException()
        Catch ex As MyTransformerException
            mSelErreur = ex.Outil
            Me.Invalidate()
            S = S & ex.Message
        Catch ex As MyLienException
            S = S & ex.Message
        Catch ex As Exception
            S = S & ex.Message
        End Try
        Return S
    End Function
    ''' <summary>
    ''' Shows the generated code in a modal viewer when syntax exists and the tool limit allows it;
    ''' the return value is always "".
    ''' </summary>
    Public Function VisualiserSyntaxe() As String
        If HasSyntaxe() AndAlso IsLicenceOK() Then
            Dim F As ViewCode = New ViewCode(mOutils.GetSyntaxe)
            F.ShowDialog()
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Returns False, after a message box, when there are more than four tools without Complet
    ''' access. Exactly four tools pass, and the fifth triggers the message. Callers other than
    ''' GetSyntaxe and VisualiserSyntaxe ignore the result.
    ''' </summary>
    Private Function IsLicenceOK() As Boolean
        If (mOutils.Count > 4 And AccesModuleOrganigramme <> TypeAcces.Complet) Then
            MsgBox("Vous ne disposez pas d'un accès complet au module PROJET." & vbCrLf &
                   "Vous êtes limité à 4 objets par projet." & vbCrLf &
                   "Pour un accès complet, vous devez acquérir la licence de ce module" & vbCrLf &
                   "Contactez Cynorel.fr à l'adresse suivante: contact@cynorel.fr", MsgBoxStyle.Information,
                   "Licence du module PROJET")
            Return False
        End If
        Return True
    End Function
#End Region

#Region "Evènements drag and drop"
    ''' <summary>
    ''' Dropped text ending in .MIP, in any letter case, opens that file if it exists. Any other
    ''' text is parsed as a TypeOutil name, and if it matches the preview built by DragOver, that
    ''' very preview is added at full opacity at its last previewed position and becomes the
    ''' selection. A failed parse, or no preview, is swallowed and the drop does nothing.
    ''' </summary>
    Private Sub MyOrganControl_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent("Text") = True Then
            Dim code As String = e.Data.GetData("System.String", True).ToString
            If code.ToUpper.EndsWith(".MIP") Then
                If IO.File.Exists(code) Then Ouvrir(code)
            Else
                Try
                    Dim OT As TypeOutil = CType([Enum].Parse(GetType(TypeOutil), code), TypeOutil)
                    If OT = mSelOutilOver.Outil Then
                        mSelOutilOver.Opacite = 100
                        mSelOutil = mOutils.Add(mSelOutilOver)
                        IsLicenceOK()
                        Mode = ModeEffet.OutilSelected
                        HasChanges = True
                        mSelOutilOver = Nothing
                        SetNewBounds()
                        Me.Invalidate()
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any text shows the Copy cursor, since the effect is set before the text is examined. For a
    ''' tool type name, a preview tool is fetched on every DragOver, placed at the cursor and shown
    ''' at opacity 50. A project path gets no preview.
    ''' </summary>
    Private Sub P_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        If e.Data.GetDataPresent("Text") = False Then Exit Sub
        e.Effect = DragDropEffects.Copy
        Dim Code As String = e.Data.GetData("System.String", True).ToString
        If Code.ToUpper.EndsWith(".MIP") Then

        Else
            Try
                Dim OT As TypeOutil = CType([Enum].Parse(GetType(TypeOutil), Code), TypeOutil)
                mSelOutilOver = mOutils.GetOutil(OT)
                Dim ptCurseur As Point = Cursor.Position
                Dim pointClient As Point = Me.PointToClient(ptCurseur)
                mSelOutilOver.Position = New PointF(pointClient.X, pointClient.Y)
                mSelOutilOver.Opacite = 50
            Catch ex As Exception
            End Try
        End If
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Leaving the control discards the preview, so a later drop elsewhere cannot add it.
    ''' </summary>
    Private Sub P_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DragLeave
        mSelOutilOver = Nothing
        Me.Invalidate()
    End Sub
#End Region

#Region "Fonctions clavier"
    Private Sub CartesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
    End Sub
    ''' <summary>
    ''' Ctrl+C in Aucun makes the tool under the cursor the selected tool without changing Mode, so
    ''' it is drawn selected while clicks still behave as idle. Ctrl+V adds tools from the current
    ''' selection. Delete removes the current selection, then always resizes and repaints.
    ''' </summary>
    Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.C Then
            Select Case Mode
                Case ModeEffet.Aucun
                    Dim ptCurseur As Point = Cursor.Position
                    Dim pointClient As Point = Me.PointToClient(ptCurseur)
                    mSelOutil = mOutils.GetOutil(pointClient.X, pointClient.Y)
                    Me.Invalidate()

                Case ModeEffet.OutilSelected

                Case ModeEffet.LienSelected

                Case ModeEffet.OutilSurvol

                Case ModeEffet.Selection

                Case ModeEffet.MultipleOutilSelected

            End Select
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.V Then
            Select Case Mode
                Case ModeEffet.OutilSelected
                    ' Pasting a single tool adds a tool of the same type through the TypeOutil
                    ' overload of Add, and the new tool becomes the selection.
                    mSelOutil = mOutils.Add(mSelOutil.Outil)
                    IsLicenceOK()
                    Mode = ModeEffet.OutilSelected
                    HasChanges = True
                Case ModeEffet.MultipleOutilSelected
                    For I = 0 To mSelItems.Count - 1
                        ' Each selected item is passed to mOutils.Add; afterwards the group is
                        ' dropped and the state returns to Aucun.
                        mOutils.Add(mSelItems.Item(I))
                    Next I
                    IsLicenceOK()
                    Mode = ModeEffet.Aucun
                    HasChanges = True
                    SetNewBounds()
                    Me.Invalidate()
            End Select
            IsControlPressed = False
        ElseIf e.KeyCode = Keys.Delete Then
            Dim ptCurseur As Point = Me.PointToClient(Cursor.Position)
            Select Case Mode
                Case ModeEffet.OutilSelected
                    Dim K As String = mSelOutil.Cle
                    ' A tool's links are removed before the tool, which is then removed by its
                    ' key; the key is read before mSelOutil is cleared.
                    mOutils.mLiens.Remove(mSelOutil)
                    Mode = ModeEffet.Aucun
                    mSelOutil = Nothing
                    mOutils.Remove(K)
                    HasChanges = True
                Case ModeEffet.LienSelected
                    mOutils.RemoveLien(mSelLien)
                    Mode = ModeEffet.Aucun
                    mSelLien = Nothing
                    HasChanges = True
                Case ModeEffet.MultipleOutilSelected
                    For I = 0 To mSelItems.Count - 1
                        Dim OT As IOutil = mSelItems.Item(I)
                        Dim K As String = OT.Cle
                        mOutils.mLiens.Remove(OT)
                        mOutils.Remove(K)
                    Next I
                    mSelItems.Clear()
                    Mode = ModeEffet.Aucun
                    HasChanges = True

            End Select
            SetNewBounds()
            Me.Invalidate()
        End If
    End Sub
#End Region


#Region "Impression"
    ''' <summary>
    ''' Opens the print preview; nothing happens for an empty project.
    ''' </summary>
    Public Sub ApercuImprimerPORJET()
        If mOutils.Count = 0 Then Exit Sub
        PPrev.ShowDialog()
    End Sub
    ''' <summary>
    ''' Prints Nb.Value copies through repeated PDoc.Print calls after the copy dialog returns OK; a
    ''' count of zero prints nothing.
    ''' </summary>
    Public Sub ImprimerPORJET()
        If mOutils.Count = 0 Then Exit Sub
        Dim ImpForm As NbPrint = New NbPrint(PDoc)
        If ImpForm.ShowDialog = DialogResult.OK Then
            If ImpForm.Nb.Value > 0 Then
                For I As Integer = 1 To ImpForm.Nb.Value
                    PDoc.Print()
                Next I
            End If
        End If
        ImpForm.Close()
    End Sub
    Public Sub ConfigImprimerPORJET()
        PSetup.ShowDialog()
    End Sub
    ''' <summary>
    ''' Centres the collection's bitmap on the page. A 600x400 bitmap on an 850x1100 page is drawn
    ''' at (125,350), and a bitmap larger than the page gets negative offsets and is cropped evenly.
    ''' HasMorePages is never set, so each Print gives one page.
    ''' </summary>
    Private Sub PDoc_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PDoc.PrintPage
        Dim R As Rectangle = New Rectangle
        R.X = 0
        R.Y = 0
        R.Width = e.PageBounds.Width
        R.Height = e.PageBounds.Height
        Dim Bitmap As Bitmap = mOutils.GetBitmap
        e.Graphics.DrawImage(Bitmap, CInt((R.Width - Bitmap.Width) / 2), CInt((R.Height - Bitmap.Height) / 2))
        Bitmap.Dispose()
    End Sub
#End Region

#Region "Gestion code"
    ''' <summary>
    ''' Lets other code raise Compile with its own flags.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    ''' <summary>
    ''' Compiles only when syntax exists and GetSyntaxe returns non-empty text, then raises Redraw.
    ''' When there is no syntax, the design problems from GetMessage are shown instead.
    ''' </summary>
    Friend Sub Executer()
        If HasSyntaxe() Then

            Dim Code As String = GetSyntaxe()
            If Code <> "" Then
                RaiseEvent Compile(Code, False, False)
                RaiseEvent Redraw()
            End If
        Else
            MsgBox(GetMessage, MsgBoxStyle.Information, "Problème de conception")
        End If
    End Sub
    ''' <summary>
    ''' Checks only whether syntax can be produced; nothing is compiled or raised.
    ''' </summary>
    Public Sub Valider()
        If HasSyntaxe() Then
            MsgBox("La validation s'est déroulée avec succès ! Vous pouvez exécuter.", MsgBoxStyle.Information, "Validation")
        Else
            MsgBox(GetMessage, MsgBoxStyle.Information, "Problème de conception")
        End If
    End Sub
#End Region

#Region "Officiel"
    Public Sub SetGrille()
        mOutils.mGrille.SetProprietes()
        Invalidate()
    End Sub
    ''' <summary>
    ''' The dialog starts from the project's current font, and the chosen font is stored back into
    ''' the project.
    ''' </summary>
    Public Sub SetPolice()
        Dim FD As FontDialog = New FontDialog
        FD.Font = mOutils.SetPolice
        If FD.ShowDialog Then
            mOutils.SetPolice = FD.Font
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' The input box is prefilled with the current size. Text that IsNumeric accepts is converted
    ''' implicitly on assignment. Cancelling returns "", which is not numeric, so nothing changes.
    ''' </summary>
    Public Sub SetTailleIcones()
        Dim Taille As String = InputBox("Taille des icônes", "Icônes", mOutils.SetTailleIcon.ToString)
        If IsNumeric(Taille) Then
            mOutils.SetTailleIcon = Taille
        End If
    End Sub
    Public Sub SetParametres()
        mOutils.mParametres.SetProprietes()
    End Sub
    ''' <summary>
    ''' The factors 4/3 and 3/4 cancel out, so one step in then one step out restores the scale.
    ''' Unlike the mouse wheel, these do not resize the control; the menu handler only repaints.
    ''' </summary>
    Public Sub ZoomPlus()
        mOutils.Zoom(4 / 3)
    End Sub
    Public Sub ZoomMoins()
        mOutils.Zoom(3 / 4)
    End Sub
#End Region
End Class
End Namespace
