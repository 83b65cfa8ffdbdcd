' Shows a log file as a scrollable, selectable list of text lines drawn by hand. OuvreJOURNAL
' closes the previous file, points mLog at the new path and sets the scrollbar so the last lines
' are in view. Each scroll, resize or selection change calls ReDrawAll, which paints the visible
' rows into the offscreen bitmap mBMP; the Pold paint handler only copies that bitmap to the
' screen. Rows are a fixed 15 pixels high, and the mouse and timer handlers use the same figure to
' turn a pointer Y into a line number. The selection is the inclusive range mLigneDeb..mLigneFin,
' set by a left press, grown by mTimer ticks while the button is held, and read by the copy and
' select-all commands from the context menu or Ctrl keys.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Config

''' <summary>
''' Controle utilisé pour afficher un journal d'activité.
''' </summary>
Partial Public Class LogControl
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' ResizeRedraw makes WinForms repaint the whole control after a resize, not only the newly
        ' exposed area.
        Me.ResizeRedraw = True
        Me.SetStyle(CType(0, ControlStyles), True)
        ' Pold_MouseMove only records the pointer; mTimer_Tick reads that position, so the
        ' selection changes on timer ticks rather than on every move.
        AddHandler Pold.MouseMove, AddressOf Pold_MouseMove
        AddHandler Pold.MouseDown, AddressOf P_MouseDown
    End Sub

    Public IsInLoad As Boolean
    Public mFile, mPath, mLib As String
    Private mPoint As System.Drawing.Point
    Private mPointEnCours As System.Drawing.Point
    ''' <summary>
    ''' Offscreen image of the visible rows, rebuilt by ReDrawAll and copied by P_Paint; once Close
    ''' disposes it, nothing is shown until the next redraw.
    ''' </summary>
    Private mBMP As Bitmap
    Private IsVSLocked As Boolean = False
    Private LockGestionVS As Boolean = False
    Private mLabelFont As Font

    Private Sub LogControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Ticks every 100 ms, but only between P_MouseDown starting it and a left-button release
        ' stopping it.
        mTimer.Interval = 100
        mTimer.Enabled = False
        ' Keys are read on Pold, which takes focus whenever the pointer enters it.
        AddHandler Pold.KeyUp, AddressOf LogControl_KeyUp
        AddHandler Pold.KeyDown, AddressOf LogControl_KeyDown
    End Sub

    Private mLog As New MyLog
    Private mLogSource As MyLog
    Private mTick As Integer = 0
    Private CountTick As Integer = 0
    Private IsControlPressed As Boolean = False
    Private IsShiftPressed As Boolean = False
    Private IsOperationEnCours As Boolean = False
    Private JConf As Configuration.Journal = Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL
    Private WithEvents mTimer As New Timer
    ''' <summary>
    ''' Selection bounds as 1-based line numbers, inclusive; -1 in both means no selection.
    ''' </summary>
    Private mLigneDeb As Integer = -1
    Private mLigneFin As Integer = -1
    ''' <summary>
    ''' True when the last growth moved mLigneFin, False when it moved mLigneDeb; when the pointer
    ''' comes back inside the range, mTimer_Tick shrinks the end that moved last.
    ''' </summary>
    Private IsMaxLastMaj As Boolean = False

    ''' <summary>
    ''' After Close both parts are empty, so this returns a lone backslash.
    ''' </summary>
    Public Function Fichier() As String
        Return mLib & "\" & mFile
    End Function


    Public Sub AjouteJOURNALText(ByVal Texte As String)
        ' OuvreJOURNAL holds IsInLoad True while it runs, so a call made during a load returns
        ' without doing anything.
        If IsInLoad Then
            Exit Sub
        End If
        If mLogSource Is Nothing Then
            mLogSource = New MyLog(Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL.mFile)
        End If
        ' The view works on a temporary copy of the configured journal; Close deletes that copy
        ' when the next file is opened, because its path differs from the configured journal.
        Dim mOut As String = GetFreeFile("TEMP", "_tmplog", ".log")
        File.Copy(mLogSource.Fichier, mOut, True)
        OuvreJOURNAL(mOut, True)
    End Sub

    Public Sub ReInitOptions()

    End Sub

    '
    ' Désignation : Public Sub OuvreJOURNAL(ByVal Path As String, ByVal Redessine As Boolean)
    '   Role      : Ouvre un fichier journal
    '   Paramètre : Path      : STRING  : Chemin du fichier a ouvrir
    '             : Redessine : Boolean : Indique si l'on doit redessiner le composant
    '
    Public Sub OuvreJOURNAL(ByVal Path As String, ByVal Redessine As Boolean)
        IsInLoad = True
        Dim nLigne As Integer

        ' Releases the previous file and bitmap, deleting the previous file unless it is the
        ' configured journal.
        Me.Close()
        ' Recuperation du nom du Fichier et de la Librairie
        PathEtFile(Path)
        mLog.Fichier = Path
        If mLog.N > 0 Then
            ' Nine extra positions let the view scroll past the last line. Example: Height 300
            ' gives nLigne = 20 - 5 = 15; with N = 100, Maximum is 109 and Value is 85.
            VS.Maximum = mLog.N + 9
            nLigne = Math.Ceiling(Me.Height / 15) - 5
            VS.LargeChange = 10
            ' Setting Value raises VS_ValueChanged only when it changes, so ReDrawAll below makes
            ' sure the new file is drawn either way.
            VS.Value = Math.Max(1, mLog.N - nLigne)
            ReDrawAll()
            Pold.Invalidate()
        End If
        ' Raised even for a file with no lines; the bitmap then stays disposed and the view is
        ' blank.
        RaiseEvent Open()
        IsInLoad = False
    End Sub

    '
    ' Désignation : Private Sub PathEtFile(ByVal Chemin As String)
    '   Role      : Renseigne le répertoire et le fichier
    '               d'un chemin complet
    '   Paramètre : Chemin  : STRING : Chemin complet
    '
    Private Sub PathEtFile(ByVal Chemin As String)
        mFile = Path.GetFileName(Chemin)
        mLib = Path.GetDirectoryName(Chemin)
    End Sub

    '
    ' Désignation : Public Sub Close()
    '   Role      : Ferme le fichier ouvert
    '
    Public Sub Close()
        ' Exceptions are swallowed, so if a step fails the later field resets are skipped and the
        ' caller is not told.
        Try
            If mBMP IsNot Nothing Then
                mBMP.Dispose()
                mBMP = Nothing
            End If
            If Not mLog Is Nothing AndAlso mLog.Fichier <> "" Then
                mLog.Close()
                ' The comparison ignores case, so the configured journal is kept however its path
                ' is cased.
                If mLog.Fichier.ToUpper <> Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL.mFile.ToUpper Then 'JOURNAL doit être effacé par MaxSter
                    mLog.EffaceFichier()
                End If
            End If
            mFile = ""
            mLib = ""
            Pold.Invalidate()
        Catch ex As Exception
        End Try
    End Sub

    Public ReadOnly Property Log() As MyLog
        Get
            Return mLog
        End Get
    End Property

    Public Sub ReDrawAll()
        Dim ToFormat As SolidBrush
        Dim B2 As SolidBrush
        Dim BS As SolidBrush
        Dim BP As SolidBrush
        Dim C1 As Color
        Dim C2 As Color
        Dim ff As Font
        ' A zero-sized control skips drawing but still invalidates Pold, which then shows the
        ' previous bitmap, if one exists.
        If Me.Height > 0 And Me.Width > 0 Then
            If Not mBMP Is Nothing Then
                mBMP.Dispose()
            End If
            ' The bitmap spans the whole control width, including the 15-pixel strip covered by
            ' VS.
            mBMP = New Bitmap(Me.Width, Me.Height)
            Dim g As Graphics = Graphics.FromImage(mBMP)
            C1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
            C2 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2
            Dim Zone As New RectangleF(0, 0, Me.Width, Me.Height)
            Dim Degrade As New Drawing2D.LinearGradientBrush(Zone, C1, C2, Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(Degrade, Zone)
            Degrade.Dispose()
            Dim Executer As String
            Dim nPosY As Integer = 0
            Dim nLigne As Integer = Math.Ceiling(Me.Height / 15) + 5
            B2 = New SolidBrush(JConf.mNumBack)
            BS = New SolidBrush(JConf.mNumNormal)
            BP = New SolidBrush(JConf.mNumSel)
            Dim sf As New StringFormat
            sf.Alignment = StringAlignment.Far
            Dim IndL, i, Max As Integer
            Max = VS.Value + nLigne
            For IndL = VS.Value To Max
                Executer = ""
                If IndL <= mLog.N Then
                    Executer = mLog.RecupLigne(IndL)
                End If
                i = 0
                ' The number column is 40 pixels wide and pushes the text right by the same
                ' amount; numbers are right-aligned in their cell through sf.
                If JConf.IsNumber Then
                    i = 40
                    Dim Rect As New RectangleF(0, nPosY, 40, 15)
                    g.FillRectangle(B2, Rect)
                    If IndL >= mLigneDeb And IndL <= mLigneFin Then
                        ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, FontStyle.Bold)
                        g.DrawString(Format(IndL, "# ##0"), ff, BP, Rect, sf)
                        ff.Dispose()
                    Else
                        g.DrawString(Format(IndL, "# ##0"), JConf.mFont, BS, Rect, sf)
                    End If
                End If
                ' Selected rows use the system highlight colours and the NORMALE style, overriding
                ' the colouring by leading word.
                If IndL >= mLigneDeb And IndL <= mLigneFin Then
                    ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, JConf.NORMALE.Style)
                    Dim BH As New System.Drawing.SolidBrush(SystemColors.Highlight)
                    ToFormat = New SolidBrush(SystemColors.HighlightText)
                    Dim Rect As New Rectangle(i, nPosY, Me.Width - i, 15)
                    g.FillRectangle(BH, Rect)
                    BH.Dispose()
                Else
                    ' Unselected rows are coloured by a case-sensitive test of their leading word,
                    ' in the order NOTE, ATTENTION, ERREUR; any other line, including empty rows,
                    ' uses NORMALE.
                    If Executer.StartsWith("NOTE") Then
                        ToFormat = New SolidBrush(JConf.NOTE.mColor)
                        ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, JConf.NOTE.Style)
                    ElseIf Executer.StartsWith("ATTENTION") Then
                        ToFormat = New SolidBrush(JConf.ATTENTION.mColor)
                        ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, JConf.ATTENTION.Style)
                    ElseIf Executer.StartsWith("ERREUR") Then
                        ToFormat = New SolidBrush(JConf.ERREUR.mColor)
                        ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, JConf.ERREUR.Style)
                    Else
                        ToFormat = New SolidBrush(JConf.NORMALE.mColor)
                        ff = New Font(JConf.Font.FontFamily, JConf.Font.Size, JConf.NORMALE.Style)
                    End If
                End If
                ' The brush and font are created per row and disposed right after that row is
                ' drawn.
                g.DrawString(Executer, ff, ToFormat, i, nPosY)
                ff.Dispose()
                ToFormat.Dispose()
                nPosY += 15
            Next
            If sf IsNot Nothing Then
                sf.Dispose()
            End If
            If ToFormat IsNot Nothing Then
                ToFormat.Dispose()
            End If
            If B2 IsNot Nothing Then
                B2.Dispose()
            End If
            If BS IsNot Nothing Then
                BS.Dispose()
            End If
            If BP IsNot Nothing Then
                BP.Dispose()
            End If
            If ff IsNot Nothing Then
                ff.Dispose()
            End If
            g.Dispose()
        End If
        Pold.Invalidate()
    End Sub

    Private Sub DrawVide(ByVal g As Graphics)
        Dim S As String = "Le journal est vide"
        g.DrawString(S, Font, Brushes.Black, 0, 0)
    End Sub

    ''' <summary>
    ''' Only copies the prepared bitmap; all layout and colouring happen in ReDrawAll.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint
        Dim g As Graphics = e.Graphics
        If mLog Is Nothing Then
            DrawVide(g)
            Exit Sub
        End If
        If Me.Height > 0 And Me.Width > 0 Then
            If mBMP Is Nothing Then Exit Sub
            g.DrawImage(mBMP, 0, 0)
        End If
    End Sub

    Event Exporter(ByVal Path As String)

    ''' <summary>
    ''' A repaint of the control itself is passed on to Pold so the bitmap is copied again.
    ''' </summary>
    Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Pold.Invalidate()
    End Sub


    ''' <summary>
    ''' MenuOutils_Click dispatches on each item's position, separator included, so reordering or
    ''' inserting items changes which command runs.
    ''' </summary>
    Public Sub ContexteMenu()
        Dim M As System.EventHandler
        M = AddressOf MenuOutils_Click
        Dim MContext As New ContextMenuStrip
        MContext.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("LOG.Context.1"), M, Keys.Control Or Keys.C))
        MContext.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("LOG.Context.2"), M, Keys.Control Or Keys.A))
        MContext.Items.Add(New ToolStripSeparator)
        MContext.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("LOG.Context.3"), M, Keys.Control Or Keys.S))
        MContext.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("LOG.Context.4"), M, Keys.F12))
        MContext.Items.Add(New Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("LOG.Context.5"), M, Keys.None))
        Pold.ContextMenuStrip = MContext
    End Sub

    Public Sub MenuOutils_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim M As ToolStripMenuItem
        M = CType(sender, ToolStripMenuItem)
        ' Index 2 is the separator, which is why the cases skip it.
        Dim i As Integer = M.GetCurrentParent.Items.IndexOf(M)
        Select Case i
            Case 0
                Copier()
            Case 1
                ToutSelectionner()
            Case 3
                EnregistrerSous()
            Case 4
                Dim f As New ProprietesLog(Me)
                f.ShowDialog()
            Case 5
                Configuration.MyCONFIG.Save()
        End Select
    End Sub

    ''' <summary>
    ''' With an empty log mLigneFin becomes 0, below mLigneDeb, so Copier then copies nothing.
    ''' </summary>
    Public Sub ToutSelectionner()
        mLigneDeb = 1
        mLigneFin = mLog.N
        ReDrawAll()
    End Sub

    Public Sub Copier()
        ' Joins the selected lines with CRLF between them, none after the last; passing False
        ' means the clipboard text is not kept after the application exits.
        If mLigneDeb > -1 And mLigneFin > -1 AndAlso mLigneFin >= mLigneDeb Then
            Dim S As String = ""
            Dim i As Integer
            For i = mLigneDeb To mLigneFin
                S &= mLog.RecupLigne(i)
                If i < mLigneFin Then
                    S &= vbCrLf
                End If
            Next
            Clipboard.SetDataObject(S, False)
        End If
    End Sub
    ''' <summary>
    ''' Copies the configured journal file rather than the path held by mLog, and raises Saved only
    ''' when the dialog returns OK.
    ''' </summary>
    Public Sub EnregistrerSous()
        Dim sf As New Selrazo.Windows.Forms.Librairies.SaveFile
        sf.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("JOURNAL")
        sf.Filter = LANGMESSAGES.GetStringByNumber("Filtre.13")
        If sf.ShowDialog = DialogResult.OK Then
            File.Copy(Global.SELRAZO.Config.Déclarations.CONFIG.JOURNAL.mFile, sf.FileName, True)
            RaiseEvent Saved()
        End If
    End Sub

    ''' <summary>
    ''' A left press selects the line under the pointer, or clears the selection below the last
    ''' line, and starts mTimer, which extends the selection while the button is held.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        mPoint = e.Location
        mPointEnCours = e.Location
        Dim NumeroLigne As Integer = Math.Floor(e.Y / 15) + VS.Value
        If NumeroLigne >= 1 And NumeroLigne <= mLog.N Then
            mLigneDeb = NumeroLigne
            mLigneFin = NumeroLigne
        Else
            mLigneDeb = -1
            mLigneFin = -1
        End If
        ReDrawAll()
        mTimer.Start()
    End Sub

    Private Sub Pold_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        mPointEnCours = e.Location
    End Sub

    Private Sub Pold_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseUp
        Dim mB As MouseButtons = e.Button
        Select Case mB
            Case MouseButtons.Left
                mTimer.Stop()
                mTimer.Enabled = False
            Case MouseButtons.Right
        End Select
    End Sub

    ''' <summary>
    ''' Runs on the UI thread every 100 ms while the left button is down, growing the selection
    ''' toward the pointer and scrolling.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
        CountTick += 1
        Dim NumeroLignePointeur As Integer
        NumeroLignePointeur = Math.Floor(mPointEnCours.Y / 15) + VS.Value
        ' With the pointer outside the lines, the view only redraws, so auto-scroll stops there.
        If NumeroLignePointeur < 1 Or NumeroLignePointeur > mLog.N Then
            ReDrawAll()
            Exit Sub
        End If
        If NumeroLignePointeur < mLigneDeb Then
            IsMaxLastMaj = False
            mLigneDeb = NumeroLignePointeur
            If mLigneDeb = 1 Then
                mPoint = mPointEnCours
            End If
        ElseIf NumeroLignePointeur > mLigneFin Then
            mLigneFin = NumeroLignePointeur
            IsMaxLastMaj = True
            If mLigneFin = mLog.N Then
                mPoint = mPointEnCours
            End If
        Else
            If NumeroLignePointeur < mLigneDeb Then
                mLigneDeb = NumeroLignePointeur
                IsMaxLastMaj = False
                If mLigneDeb = 1 Then
                    mPoint = mPointEnCours
                End If
            ElseIf NumeroLignePointeur < mLigneFin And NumeroLignePointeur > mLigneDeb Then
                If IsMaxLastMaj Then
                    mLigneFin = NumeroLignePointeur
                Else
                    mLigneDeb = NumeroLignePointeur
                End If
            End If
        End If
        ' Scroll speed follows the vertical distance from mPoint: beyond 45 pixels (three rows)
        ' moves three lines per tick, beyond 15 moves one, in either direction. Example: press at
        ' Y 30, pointer at Y 100 gives 70, so VS.Value rises by 3, capped at mLog.N.
        If (mPointEnCours.Y - mPoint.Y) > 45 Then
            If VS.Value < mLog.N Then
                VS.Value = Math.Min(mLog.N, VS.Value + 3)
            End If
        ElseIf (mPointEnCours.Y - mPoint.Y) > 15 Then
            If VS.Value < mLog.N Then
                VS.Value += 1
            End If
        ElseIf (mPointEnCours.Y - mPoint.Y) < -45 Then
            If VS.Value > 1 Then
                VS.Value = Math.Max(1, VS.Value - 3)
            End If
        ElseIf ((mPointEnCours.Y - mPoint.Y) < -15) Then
            If VS.Value > 1 Then
                VS.Value -= 1
            End If
        End If
        ReDrawAll()
    End Sub

    Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The scrollbar takes a 15-pixel strip on the right; Pold fills the rest.
        Dim ws As Short = 15
        Pold.SetBounds(0, 0, Me.Width - ws, Me.Height)
        VS.SetBounds(Me.Width - ws, 0, ws, Me.Height)
        If mLog Is Nothing Then Exit Sub
        ReDrawAll()
    End Sub

    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        ' Redraws are held back during a thumb drag; VS_Scroll calls this handler again on
        ' EndScroll.
        If IsVSLocked Then Exit Sub
        Label1.Text = Format(VS.Value, "#,##0")
        GestionDuVS()

    End Sub

    Private Sub VS_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll
        ' While dragging, Label1 floats 80 pixels left of the scrollbar at the pointer height and
        ' shows the target line; resetting mTick keeps it up until 200 T1 ticks after the last
        ' movement.
        If e.Type = ScrollEventType.ThumbTrack Then
            IsVSLocked = True
            mTick = 0
            T1.Start()
            Dim p As Point = VS.PointToClient(MousePosition)
            If mLabelFont Is Nothing Then
                mLabelFont = New Font("Arial", 9, FontStyle.Bold)
            End If
            Label1.Font = mLabelFont
            Label1.Left = VS.Left - 80
            Label1.Top = p.Y
            Label1.Width = 60
            Label1.Text = Format(e.NewValue, "#,##0")
            Label1.Visible = True
        ElseIf e.Type = ScrollEventType.EndScroll Then
            IsVSLocked = False
            ' One redraw at the final position, now that the lock is cleared.
            VS_ValueChanged(sender, Nothing)
        End If

    End Sub

    Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseWheel
        ' Deltas larger than 500 in magnitude move five lines, smaller ones one. The bound checks
        ' keep Value in range: with Maximum 109, a five-line step is taken only from 104 or below.
        If e.Delta < 0 Then
            If e.Delta < -500 Then
                If VS.Value < (VS.Maximum - 4) Then
                    VS.Value += 5
                End If
            Else
                If VS.Value < VS.Maximum Then
                    VS.Value += 1
                End If
            End If
        ElseIf e.Delta > 0 Then
            If e.Delta > 500 Then
                If VS.Value > (VS.Minimum + 4) Then
                    VS.Value -= 5
                End If
            Else
                If VS.Value > VS.Minimum Then
                    VS.Value -= 1
                End If
            End If
        End If
    End Sub

    Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
        ' Focus lets wheel and key events reach Pold without a click first.
        Pold.Focus()
    End Sub

    Private Sub T1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.Tick
        mTick += 1
        ' Hides the thumb label once enough ticks pass without a new drag movement.
        If mTick >= 200 Then
            Label1.Visible = False
        End If
    End Sub

    Private Sub GestionDuVS()
        If LockGestionVS Then Exit Sub
        ReDrawAll()
    End Sub

    ''' <summary>
    ''' Setting VS.Value raises VS_ValueChanged, which performs the redraw.
    ''' </summary>
    Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
        VS.Value = Numligne
    End Sub

    ''' <summary>
    ''' Ctrl is tracked from KeyDown, A and C act on their release while Ctrl is held, and the flag
    ''' clears after either command or on Ctrl's own release.
    ''' </summary>
    Private Sub LogControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.A Then
            ToutSelectionner()
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.C Then
            Copier()
            IsControlPressed = False
        ElseIf e.KeyCode = Keys.Delete Then

        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Only Ctrl's state is recorded here; every key is marked handled.
    ''' </summary>
    Private Sub LogControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
        e.Handled = True
    End Sub

    Event Saved()
    Event Open()

End Class
