' Displays a database table as a scrollable grid of columns with an observation column, and can be
' dragged, resized and closed. OuvreDonnees takes a MyDatabaseTable, builds Tableaux over it, and
' sets the vertical and horizontal scroll bars. The scroll bar, wheel and resize handlers then set
' the first visible row and column and call ReDrawAll, which paints the whole grid into the
' off-screen bitmap mBMP. Pold's Paint handler copies that bitmap and then draws the title bar and
' the current selection on top. Close disposes the tables and the control itself, then raises
' CloseControl.
Option Strict Off
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports Selrazo.Config.Index
Imports Selrazo.Data.Database

Namespace Formes.Database
    Public Class DatabaseDonneeView
        Implements IDonneesControl

        ''' <summary>
        ''' True only while OuvreDonnees runs, from just after its null check until after Open is
        ''' raised.
        ''' </summary>
        Public IsInLoad As Boolean = False
        ''' <summary>
        ''' mFile and mLib are filled by PathEtFile from the table's path, and Fichier joins them
        ''' back together.
        ''' </summary>
        Public mFile As String
        Public mPath As String
        Public mLib As String

        ''' <summary>
        ''' Press point on Pold, in Pold's coordinates, used for dragging the panel. Point.Empty
        ''' means no drag is in progress, so a press at exactly (0,0) never starts a drag.
        ''' </summary>
        Private mPoint As Point
        ''' <summary>
        ''' Same role as mPoint but for presses on the control's own surface, which resize it
        ''' instead of moving it.
        ''' </summary>
        Private mPointBas As Point
        ''' <summary>
        ''' Off-screen image of the whole grid. ReDrawAll rebuilds it and disposes the previous one,
        ''' and P_Paint only copies it.
        ''' </summary>
        Private mBMP As Bitmap
        ''' <summary>
        ''' Set by Pold_MouseMove while the pointer is inside the cross area and read on mouse up to
        ''' decide whether to close.
        ''' </summary>
        Private IsOnCroix As Boolean = False

        ''' <summary>
        ''' While the scroll thumb is being dragged this suppresses VS_ValueChanged, so the grid is
        ''' redrawn once at EndScroll rather than on every step.
        ''' </summary>
        Private IsVSLocked As Boolean = False
        Private LockGestionVS As Boolean = False
        ''' <summary>
        ''' Stays Nothing until a table that has variables is loaded. Most handlers test it before
        ''' touching the grid.
        ''' </summary>
        Public mTabs As Tableaux


#Region "Declarations Donnees"
        Private Interface IGrille
            Function IsOnObject(ByVal x As Int16, ByVal y As Int16) As Boolean
            Sub Draw(ByVal g As System.Drawing.Graphics)
        End Interface
#End Region

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The grid must be repainted at the new size, and AllPaintingInWmPaint skips the
            ' separate background erase to limit flicker.
            ResizeRedraw = True
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw, True)

            AddHandler MyBase.MouseDown, AddressOf DatabaseDonneeView_MouseDown
            AddHandler MyBase.MouseMove, AddressOf DatabaseDonneeView_MouseMove
            AddHandler MyBase.MouseUp, AddressOf DatabaseDonneeView_MouseUp
            AddHandler Pold.MouseUp, AddressOf Pold_MouseUp
            AddHandler Pold.MouseDown, AddressOf Pold_MouseDown
        End Sub

#Region "Declarations Gestion Curseurs"
        Private mNom() As String
#End Region

#Region "Declarations Database"
        Private mDTTable As MyDatabaseTable
        ''' <summary>
        ''' Starts as an empty MyTable so that Close can call CloseTable even if nothing was ever
        ''' loaded.
        ''' </summary>
        Private mta As New MyTable()
#End Region

#Region "Le Fichier"
        Private Sub DonneeControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        End Sub

        Public Function Fichier() As String
            Return mLib & System.IO.Path.DirectorySeparatorChar & mFile
        End Function

        Public Sub OuvreDonnees(ByVal DT As MyDatabaseTable)
            If DT Is Nothing Then Exit Sub

            IsInLoad = True
            mDTTable = DT

            ' Errors while discarding the previous bitmap and selection are ignored so the new
            ' table still loads.
            Try
                If mBMP IsNot Nothing Then mBMP.Dispose()
                mBMP = Nothing
                mSelectedCol = Nothing
                mSelectedIJCells.Clear()

                mTabs = Nothing
            Catch ex As Exception

            End Try

            PathEtFile(mDTTable.Table.Fichier)

            'Chargement de la Table
            mta = mDTTable.Table
            ' A grid is built only when the table has rows or variable attributes. Otherwise mTabs
            ' stays Nothing and P_Paint shows the "no data" message, but Open is still raised.
            If mta.VariablesAttributs IsNot Nothing AndAlso (mta.N > 0 Or mta.VariablesAttributs.Count > 0) Then

                ' mTabs is assigned before the scroll bars are set because changing VS.Value
                ' raises ValueChanged, which runs GestionDuVS against mTabs.
                mTabs = New Tableaux(mta, Pold)

                ' With LargeChange 10, the highest value the bar can reach is Maximum -
                ' LargeChange + 1 = N, so the first visible row can reach the last row. For
                ' example, N = 100 gives Maximum 109, and the value goes from 1 to 100.
                VS.Maximum = mta.N + 9
                VS.LargeChange = 10
                VS.Value = 1

                HS.Maximum = mta.P
                HS.Value = 1

                If mTabs.mCols.Count > 0 Then ReDrawAll()
                Pold.Invalidate()
            End If

            RaiseEvent Open()
            IsInLoad = False
        End Sub

        ''' <summary>
        ''' Splits at the last directory separator. For "a\b\t.dat" this gives mLib "a\b" and mFile
        ''' "t.dat". Chemin must contain a separator; otherwise P is -1 and Substring(0, -1) throws.
        ''' </summary>
        Private Function PathEtFile(ByVal Chemin As String)
            Dim P As Integer = Chemin.LastIndexOf(System.IO.Path.DirectorySeparatorChar)
            mFile = Chemin.Substring(P + 1)
            mLib = Chemin.Substring(0, P)
        End Function

        Public Event Open()
        Public Event CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean)
        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        Public Event SelectedCellules(ByVal NomVar As String, ByVal Numlignes As ArrayList, ByVal IDValues As ArrayList)
        Public Event SelectedColonne(ByVal NomVar As String)

        Public Event CloseControl()
        Public Event AddTableau(ByVal Ta As MyTable)

        ''' <summary>
        ''' Teardown order is observations, then columns, then the table. The control is disposed
        ''' before CloseControl is raised, so listeners receive the event after disposal. Errors
        ''' during teardown are ignored.
        ''' </summary>
        Public Sub Close()
            Try

                If mTabs IsNot Nothing Then
                    mTabs.mObs.Dispose()
                    mTabs.mObs.Clear()
                    mTabs.mCols.Dispose()
                    mTabs.mCols.Clear()
                End If
                mTabs = Nothing
                If mBMP IsNot Nothing Then mBMP.Dispose()

                If mta IsNot Nothing Then
                    mta.CloseTable()
                End If


                mFile = ""
                mLib = ""
                Pold.Invalidate()
            Catch ex As Exception

            End Try
            Me.Dispose()
            RaiseEvent CloseControl()
        End Sub

        Public ReadOnly Property DatabaseTable() As MyDatabaseTable
            Get
                Return mDTTable
            End Get
        End Property
#End Region

#Region "Gestion Tableaux"
        ''' <summary>
        ''' Requires mTabs. The observation column is sized first because the data columns' OffSet
        ''' is taken from mObs(0).Width. The observation header height is then copied from the
        ''' columns so both headers line up.
        ''' </summary>
        Public Sub ChangePropriete()
            mTabs.mObs.PassageParametresAuxColonnes()
            mTabs.mObs.InitLargeurCellules()
            mTabs.mObs.IsObservation = True
            mTabs.mCols.OffSet = CShort(mTabs.mObs(0).Width)
            mTabs.mCols.PassageParametresAuxColonnes()
            mTabs.mCols.InitLargeurCellules()
            mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
            ReDrawAll()
        End Sub

        ''' <summary>
        ''' Pushes the column's format into each of its cells before they redraw, then rebuilds the
        ''' whole bitmap.
        ''' </summary>
        Private Sub ReDrawCol(ByVal C As Colonne)
            For Each Cel As Cellule In C.cells
                Cel.Forma = C.Forma
                Cel.ReDraw()
            Next

            ReDrawAll()
        End Sub

        Private Sub ReDrawColonnes()
            For Each Col As Colonne In mTabs.mCols
                For Each Cel As Cellule In Col.cells
                    Cel.Forma = Col.Forma
                    Cel.ReDraw()
                Next
            Next

            ReDrawAll()
        End Sub


        ''' <summary>
        ''' Callers must ensure mTabs is set, since the guard reads mTabs.mCols directly. The bitmap
        ''' covers the whole control, and drawing is shifted down 20 pixels to leave room for the
        ''' title bar, which is painted fresh at paint time. The observation column is drawn first,
        ''' then each data column starting at PremiereLigne. Pold is invalidated even when the guard
        ''' skips drawing.
        ''' </summary>
        Private Sub ReDrawAll()
            If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
                If mBMP IsNot Nothing Then mBMP.Dispose()
                mTabs.mObs.IsObservation = True
                mTabs.mObs.SetHauteurTitreOBS(mTabs.mCols.HeightHeader)
                mTabs.mObs.SetHauteurLignes(mTabs.mCols.mHeightLignes)
                mBMP = New Bitmap(Me.Width, Me.Height)
                Dim G As Graphics = Graphics.FromImage(mBMP)
                G.TranslateTransform(0, 20)

                Dim myBrush As New LinearGradientBrush(New RectangleF(0, 0, Me.Width, Me.Height), Déclarations.CONFIG.GENERAL.ToolWindowsC1, Déclarations.CONFIG.GENERAL.ToolWindowsC2, LinearGradientMode.Vertical)
                G.FillRectangle(myBrush, 0, 0, Me.Width, Me.Height)
                myBrush.Dispose()

                mTabs.mObs(0).Draw(G)
                mTabs.mObs(0).cells.Draw(G, mTabs.mObs.PremiereLigne)

                For Each Col As Colonne In mTabs.mCols
                    Col.ReDraw()
                    Col.Draw(G)
                    Col.cells.Draw(G, mTabs.mCols.PremiereLigne)
                Next


                G.Dispose()
            End If

            Pold.Invalidate()
        End Sub

        ''' <summary>
        ''' Draws a 20-pixel strip showing the control's Text and the close cross. This strip is the
        ''' space ReDrawAll leaves with its 20-pixel offset.
        ''' </summary>
        Private Sub DrawBarreTitre(ByVal g As Graphics)
            Dim mB As New SolidBrush(SystemColors.ActiveCaption)
            Dim mBt As New SolidBrush(SystemColors.ActiveCaptionText)
            Dim mP As New Pen(SystemColors.ControlDark)
            Dim myRect As New RectangleF(0, 0, Me.Width, 20)
            g.FillRectangle(mB, myRect)
            g.DrawRectangle(mP, System.Drawing.Rectangle.Round(myRect))

            Dim format As New StringFormat
            format.LineAlignment = StringAlignment.Center
            format.Alignment = StringAlignment.Near
            g.DrawString(Text, Font, mBt, myRect, format)
            format.Dispose()

            DrawCroix(g)


            mP.Dispose()
            mB.Dispose()
            mBt.Dispose()
        End Sub

        Private Sub DrawCroix(ByVal g As Graphics)
            ' The cross is drawn 12x12 at Width-40. Pold_MouseMove tests a wider 16x16 area around
            ' it, which makes it easier to hit.
            Dim r As New RectangleF(Width - 40, 4, 12, 12)
            MySymbole.DrawMIS(g, "SupprimerBlanc", True, r)
        End Sub
#End Region

#Region "Gestion Image"

        Private Sub DrawVide(ByVal g As Graphics)
            Dim mes As String = "Aucune donnée n'est disponible" & vbCrLf & "Chargez une table Cynorel valide"
            g.DrawString(mes, Font, Brushes.Black, 0, 0)
        End Sub

        ''' <summary>
        ''' With no grid, this draws the title bar and a message below it. With a grid, nothing is
        ''' drawn until mBMP exists, and any drawing exception is swallowed.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Pold.Paint
            If mTabs Is Nothing Then
                DrawBarreTitre(e.Graphics)
                e.Graphics.TranslateTransform(0, 20)
                DrawVide(e.Graphics)
            Else
                If Me.Height > 0 And Me.Width > 0 AndAlso mTabs.mCols.Count > 0 Then
                    If mBMP Is Nothing Then Exit Sub
                    Try
                        e.Graphics.DrawImage(mBMP, 0, 0)
                        DrawBarreTitre(e.Graphics)
                        DessinObjetTemporaire(e.Graphics)
                    Catch ex As Exception
                    End Try
                End If
            End If
        End Sub

        ''' <summary>
        ''' Painting the outer control only forwards the request to Pold, where all drawing happens.
        ''' </summary>
        Private Sub DonneeControl_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
            Pold.Invalidate()
        End Sub


        ''' <summary>
        ''' The selection is drawn on top of the bitmap at each paint rather than stored in mBMP, so
        ''' changing the selection needs only an invalidate. Cells are read from DebutPlage onward,
        ''' and selected cells above DebutPlage are skipped. When exactly one cell is selected, its
        ''' whole row is also highlighted across every column and the observation column.
        ''' </summary>
        Private Sub DessinObjetTemporaire(ByVal g As System.Drawing.Graphics)

            If mSelectedCol IsNot Nothing AndAlso mSelectedCol.IsDrawable Then
                Dim i As Integer
                For i = 0 To mSelectedCol.cells.Count - 1
                    Dim Cel As Cellule = mSelectedCol.cells(mSelectedCol.cells.DebutPlage + i)
                    If Cel IsNot Nothing AndAlso Cel.IsDrawable Then
                        Cel.DrawSelectedColonne(g)
                    End If
                Next
                mSelectedCol.DrawSelected(g)
                For i = 0 To mSelectedIJCells.Count - 1
                    Dim IJCell As MyIJ = mSelectedIJCells(i)
                    If IJCell.I >= mSelectedCol.cells.DebutPlage Then
                        If mSelectedIJCells.Count = 1 Then
                            For Each Co As Colonne In mTabs.mCols
                                Dim Celll As Cellule = Co.cells(IJCell.I)
                                Celll.DrawSelectedLigne(g)
                            Next
                        End If
                        IJCell.Cell.DrawSelected(g)
                        If mSelectedIJCells.Count = 1 Then
                            Dim Cellt As Cellule = mTabs.mObs(0).cells(IJCell.I)
                            Cellt.DrawSelectedLigne(g)
                        End If
                    End If
                Next
            End If

        End Sub

#End Region

#Region "Contexte Menu"
        ''' <summary>
        ''' Builds a new menu on each right click and disposes the previous one. The function always
        ''' returns Nothing.
        ''' </summary>
        Public Function ContexteMenu()

            Dim evh As EventHandler
            evh = AddressOf MenuDonnees_Click
            Dim contextMenu As New ContextMenuStrip()
            contextMenu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("DB.Context.1"), evh, Keys.None))

            If Pold.ContextMenuStrip IsNot Nothing Then Pold.ContextMenuStrip.Dispose()
            Pold.ContextMenuStrip = contextMenu

            Return Nothing
        End Function

        ''' <summary>
        ''' Chooses the action by the item's position in its menu. Index 0, the only item, raises
        ''' AddTableau with the current table.
        ''' </summary>
        Public Sub MenuDonnees_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim XM As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim Num As Integer = XM.GetCurrentParent.Items.IndexOf(XM)
            Select Case Num
                Case 0 : RaiseEvent AddTableau(mta)
            End Select
        End Sub
#End Region

#Region "Gestion Mouse pour le VarID"

        ''' <summary>
        ''' A press on the grid starts moving the panel (see Pold_MouseMove); a right click opens its
        ''' menu. Releasing on the cross closes the panel.
        ''' </summary>
        Private Sub Pold_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            mPoint = e.Location
            If e.Button = MouseButtons.Right Then ContexteMenu()
        End Sub

        Private Sub Pold_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Clearing mPoint ends the drag. The panel closes only if the last move event left the
            ' pointer over the cross.
            mPoint = Point.Empty
            If IsOnCroix Then Close()
        End Sub

        ''' <summary>
        ''' Dragging the panel's own edge resizes it by the mouse offset from mPointBas.
        ''' </summary>
        Private Sub DatabaseDonneeView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            mPointBas = e.Location
        End Sub

        Private Sub DatabaseDonneeView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Each move applies only the change since the last event, because mPointBas is updated
            ' afterwards. For example, with mPointBas (100,100) and a move to (110,95), the width
            ' grows by 10 and the height shrinks by 5, with neither going below 50.
            If e.Button = MouseButtons.Left AndAlso (mPointBas.X > 0 Or mPointBas.Y > 0) Then
                Size = New Size(Math.Max(50, Width + e.X - mPointBas.X), Math.Max(50, Height + e.Y - mPointBas.Y))
                mPointBas = e.Location
            End If
        End Sub

        Private Sub DatabaseDonneeView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            mPointBas = Point.Empty
        End Sub

        Private Sub Pold_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseMove
            IsOnCroix = False
            Dim rcroix As New RectangleF(Width - 40, 2, 16, 16)
            If rcroix.Contains(e.X, e.Y) Then IsOnCroix = True

            ' Pold moves with the control, so the pointer offset from mPoint is the distance still
            ' to travel. For example, a press at (30,10) followed by a move at (35,12) shifts the
            ' control by (5,2), which puts the pointer back at (30,10) in Pold's coordinates, so
            ' mPoint is not updated.
            If e.Button = MouseButtons.Left AndAlso (mPoint.X > 0 Or mPoint.Y > 0) Then
                Location = New Point(Location.X + (e.X - mPoint.X), Location.Y + (e.Y - mPoint.Y))
            End If

            ' Invalidating the control reaches DonneeControl_Paint, which invalidates Pold so the
            ' cross and title repaint.
            Invalidate()
        End Sub

        Private Sub DonneeControl_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            Dim BordureLeger As Short = 15
            ' A 15-pixel strip on the right holds VS and one at the bottom holds HS, and Pold
            ' fills the rest. Redraw errors here are ignored.
            Pold.SetBounds(0, 0, Me.Width - BordureLeger, Me.Height - BordureLeger)
            VS.SetBounds(Me.Width - BordureLeger, 0, BordureLeger, Me.Height - BordureLeger)
            HS.SetBounds(0, Me.Height - BordureLeger, Me.Width - BordureLeger, BordureLeger)

            If mTabs Is Nothing Then Exit Sub
            Try
                ReDrawAll()
            Catch ex As Exception

            End Try

        End Sub

        Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
            If IsVSLocked Then Exit Sub

            ' Shows the first visible row number with thousands separators.
            Label1.Text = Format(VS.Value, "#,##0")
            GestionDuVS()
        End Sub

        Private Sub VS_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VS.Scroll

            ' While the thumb is dragged, updates are locked and a bold label follows the pointer
            ' showing the tentative value. The tick count restarts, and T1_Tick hides the label
            ' after 200 ticks. EndScroll unlocks updates and applies the final value once.
            If e.Type = ScrollEventType.ThumbTrack Then
                IsVSLocked = True
                mTick = 0
                T1.Start()
                Dim pp As Point = VS.PointToClient(Control.MousePosition)
                If mFontLabel Is Nothing Then mFontLabel = New Font("Arial", 9, FontStyle.Bold)
                Label1.Font = mFontLabel

                Label1.Left = VS.Left - 80
                Label1.Top = pp.Y
                Label1.Width = 60

                Label1.Text = Format(e.NewValue, "#,##0.00")
                Label1.Visible = True


            ElseIf e.Type = ScrollEventType.EndScroll Then
                IsVSLocked = False
                VS_ValueChanged(sender, Nothing)
            End If
        End Sub

        Private Sub DonneeControl_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pold.MouseWheel
            'Gestion  de la sourie
            If e.Delta < 0 Then
                If e.Delta < -500 Then
                    If VS.Value < VS.Maximum - VS.LargeChange + 1 - 4 Then
                        VS.Value += 5
                    End If
                Else
                    If VS.Value < VS.Maximum - VS.LargeChange + 1 Then
                        VS.Value += 1
                    End If
                End If

            ElseIf e.Delta > 0 Then
                If e.Delta > 500 Then
                    If VS.Value > VS.Minimum + 4 Then
                        VS.Value -= 5
                    End If
                Else
                    If VS.Value > VS.Minimum Then
                        VS.Value -= 1
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Giving Pold focus on entry lets its MouseWheel events arrive without a click.
        ''' </summary>
        Private Sub Pold_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pold.MouseEnter
            Pold.Focus()
        End Sub

        Private mTick As Integer = 0
        Private mFontLabel As Font
        ''' <summary>
        ''' Counts timer ticks since the last ThumbTrack and hides the floating label once the count
        ''' reaches 200.
        ''' </summary>
        Private Sub T1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1.Tick
            mTick += 1
            If mTick >= 200 Then
                Label1.Visible = False
            End If
        End Sub

        ''' <summary>
        ''' Copies the scroll positions into the tables as the first visible row and column, then
        ''' rebuilds the bitmap. LockGestionVS blocks this method.
        ''' </summary>
        Private Sub GestionDuVS()
            If mTabs Is Nothing Then Exit Sub
            If LockGestionVS Then Exit Sub
            mTabs.SelectTableau(VS.Value)
            mTabs.mObs.PremiereLigne = VS.Value
            mTabs.mCols.PremiereLigne = VS.Value
            mTabs.mCols.PremiereColonne = HS.Value
            ReDrawAll()
        End Sub
        ''' <summary>
        ''' This overload only sets VS.Value. The redraw then comes through VS_ValueChanged, unless
        ''' a thumb drag has IsVSLocked set.
        ''' </summary>
        Private Sub GestionDuVS(ByVal Numligne As Integer, ByVal IsRedraw As Boolean)
            If mTabs Is Nothing Then Exit Sub
            VS.Value = Numligne

        End Sub

#End Region

#Region "Declarations Selection"
        ''' <summary>
        ''' The selected column and cells are read only by DessinObjetTemporaire and are reset when
        ''' a table is opened.
        ''' </summary>
        Private mSelectedCol As Colonne
        Private mSelectedIJCells As New MyIJArray()
        Private ActiveRow As Integer = -1
        Private IsControlPressed As Boolean = False
        Private IsOperationEnCours As Boolean = False
#End Region

#Region "Gestion Mouse pour le PlusDeVarID"

        ''' <summary>
        ''' HS.Value is the first visible column.
        ''' </summary>
        Private Sub HS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles HS.ValueChanged
            If mTabs Is Nothing Then Exit Sub
            mTabs.mCols.PremiereColonne = HS.Value
            ReDrawAll()
        End Sub
#End Region


#Region "Interface IDonneesControl"

        ''' <summary>
        ''' Shadows hides the base VerticalScroll. Because VS is handled through Handles clauses,
        ''' assigning a new bar moves those handlers onto it.
        ''' </summary>
        Public Shadows Property VerticalScroll() As VScrollBar Implements IDonneesControl.VerticalScroll
            Get
                Return VS
            End Get
            Set(ByVal value As VScrollBar)
                VS = value
            End Set
        End Property


        ''' <summary>
        ''' This view is never a map background.
        ''' </summary>
        Public ReadOnly Property IsFondDeCarte() As Boolean Implements IDonneesControl.IsFondDeCarte
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' This view provides no search. The search members return Nothing, or -1 for
        ''' RechercheUnElement.
        ''' </summary>
        Public Function RechercheMultiCriteres(ByVal Phrase As String) As MyRowIDArray Implements IDonneesControl.RechercheMultiCriteres
            Return Nothing
        End Function

        Public Function RechercheTout(ByVal Variable As String, ByVal Valeur As String, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As MyRowIDArray Implements IDonneesControl.RechercheTout
            Return Nothing
        End Function

        Public Function RechercheUnElement(ByVal Variable As String, ByVal Valeur As String, ByVal iDeb As Integer, ByVal VersLeBas As Boolean, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Integer Implements IDonneesControl.RechercheUnElement
            Return -1
        End Function
#End Region

    End Class
End Namespace
