' Keeps a list of copied entries as MyClipBoard rows and pastes a chosen entry's properties onto
' the current selection. SetCarteControl subscribes Initialisation to the map control's
' ClipBoardChanged event, and each entry raised there adds one row. A row's Coller event sends its
' entry to CollerProprietesSelection, which applies it to the selected elements of the selected
' layer and redraws the affected bitmaps. Its Supprimer event removes the row. Most actions end by
' giving keyboard focus back to the map control.
Namespace Formes.Calques
Public Class ClipBoardControl
    Private mGR As CartesControl
    ''' <summary>
    ''' Set while a row is being added, so a ClipBoardChanged raised during that work is ignored
    ''' instead of nested.
    ''' </summary>
    Dim IsLock As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' ResizeRedraw repaints on each resize, so Clipboard_Paint stretches the rows again, and
        ' double buffering avoids flicker.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ListeObj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
    End Sub
    ''' <summary>
    ''' Keeps at most one subscription. The first call accepts only a control with a map, and the
    ''' same control again changes nothing. A different control moves the handler over, while
    ''' Nothing or a control without a map leaves no map control and no handler.
    ''' </summary>
    Public Sub SetCarteControl(ByVal GR As CartesControl)
        If mGR Is Nothing Then
            If GR Is Nothing OrElse GR.mCarte Is Nothing Then Exit Sub
            mGR = GR
            AddHandler mGR.ClipBoardChanged, AddressOf Initialisation
        Else
            If GR Is mGR Then
                Exit Sub
            Else

                ' The handler is removed whatever the current map state, since it was added when
                ' mGR was set.
                RemoveHandler mGR.ClipBoardChanged, AddressOf Initialisation

                mGR = GR
                If mGR IsNot Nothing AndAlso mGR.mCarte IsNot Nothing Then
                    AddHandler mGR.ClipBoardChanged, AddressOf Initialisation
                Else
                    mGR = Nothing
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Adds one row per notification without checking for an entry already listed, so copying the
    ''' same object twice gives two rows.
    ''' </summary>
    Public Sub Initialisation(ByVal Ob As Utilities.Dessin.IClipBoardable)
        If Ob Is Nothing Then Exit Sub
        If IsLock Then Exit Sub
        If mGR Is Nothing Then Exit Sub
        If mGR.mCarte Is Nothing Then Exit Sub
        IsLock = True
        Me.SuspendLayout()
        If Ob IsNot Nothing Then
            AddControl(Ob)
        End If
        Me.ResumeLayout(False)
        IsLock = False
        Invalidate()
        mGR.Focus()
    End Sub

#Region "Gestion evenement du Clipboard"
    ''' <summary>
    ''' Rows are 32 pixels high and docked to the top, with TabIndex following the number of
    ''' children already present.
    ''' </summary>
    Private Sub AddControl(ByVal CLIP As Utilities.Dessin.IClipBoardable)
        Dim C1 As New MyClipBoard()
        With C1
            .Dock = DockStyle.Top
            .IClip = CLIP
            .Size = New System.Drawing.Size(Me.Width, 32)
            .TabIndex = Me.Controls.Count
            AddHandler C1.Coller, AddressOf ClipClick
            AddHandler C1.Supprimer, AddressOf Supprimer
            Me.Controls.Add(C1)
        End With

    End Sub
    ''' <summary>
    ''' Searches back to front for the row that raised the event and detaches both handlers before
    ''' disposing it. It stops at the first match.
    ''' </summary>
    Friend Sub Supprimer(ByVal Sender As Object)
        For i As Integer = Me.Controls.Count - 1 To 0 Step -1
            If Me.Controls.Item(i) Is Sender Then
                Dim C1 As MyClipBoard = CType(Me.Controls.Item(i), MyClipBoard)
                Me.Controls.RemoveAt(i)
                RemoveHandler C1.Coller, AddressOf ClipClick
                RemoveHandler C1.Supprimer, AddressOf Supprimer
                C1.Dispose()
                Me.Invalidate(True)
                mGR.Focus()
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Coller passes the entry itself rather than the row, so it goes straight to the paste logic.
    ''' </summary>
    Private Sub ClipClick(ByVal Sender As Utilities.Dessin.IClipBoardable)
        Me.Cursor = Cursors.WaitCursor
        CollerProprietesSelection(Sender)
        Me.Cursor = Cursors.Default
        mGR.Focus()
    End Sub
    ''' <summary>
    ''' Each repaint stretches every row to this control's width, so every child must be a
    ''' MyClipBoard.
    ''' </summary>
    Private Sub Clipboard_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim Y As MyClipBoard
        For I As Integer = 0 To Me.Controls.Count - 1
            Y = CType(Me.Controls.Item(I), MyClipBoard)
            Y.Width = Me.Width
            Y.Invalidate()
        Next
        If mGR IsNot Nothing Then mGR.Focus()
    End Sub

    ''' <summary>
    ''' Pastes onto the elements whose IDs are selected in the selected layer factory, with the
    ''' target chosen by the factory's kind of parent. With no selected IDs, or a kind not listed
    ''' here, nothing changes and nothing is redrawn.
    ''' </summary>
    Friend Sub CollerProprietesSelection(ByVal ICLIP As Selrazo.Utilities.Dessin.IClipBoardable)
        If ICLIP Is Nothing Then Exit Sub
        Dim CoucheF As Selrazo.Carte.Couches.MyCoucheFactory = mGR.GetCoucheFactorySelected()

        Select Case CoucheF.TypeParent
            Case Fonctions.TypeDeParent.Carte
                If CoucheF.SelectedIDs.Count > 0 Then
                    Dim Ca As Selrazo.Carte.Base.MyCarte
                    For i As Integer = 0 To CoucheF.SelectedIDs.Count - 1
                        Ca = CType(mGR.mCarte.Item(CoucheF.SelectedIDs.Item(i)), Selrazo.Carte.Base.MyCarte)
                        ' A copied label goes only to the map's labels with the same ID. A copied
                        ' background goes to the map itself, and any other type changes nothing.
                        If TypeOf ICLIP Is Selrazo.Carte.Couches.MyEtiquette Then
                            Dim etq As Selrazo.Carte.Couches.MyEtiquette = CType(ICLIP, Selrazo.Carte.Couches.MyEtiquette)

                            For Each oEntry As System.Collections.DictionaryEntry In Ca.Etiquettes
                                Dim oItem As Selrazo.Carte.Couches.IEtiquettes = oEntry.Value
                                If (etq.ID = oItem.ID) Then
                                    oItem.GetProprietesFrom(ICLIP)
                                End If
                            Next

                        ElseIf TypeOf ICLIP Is Selrazo.Utilities.Dessin.MyBackground Then
                            Ca.GetProprietesFrom(CType(ICLIP, Selrazo.Utilities.Dessin.MyBackground))
                        End If
                    Next
                    ' Once the elements change, contours, interiors and labels are redrawn, then
                    ' the composite bitmap.
                    mGR.mCarte.RedrawContours()
                    mGR.mCarte.RedrawInterieur()
                    mGR.mCarte.RedrawEtiquettes()
                    mGR.mCarte.RedrawBMPFinal()
                    ' In a single-line If, both calls after the colon run only when the points are
                    ' not open.
                    If Not mGR.mCarte.IsOpenPTS Then mGR.mCarte.OpenPTS() : mGR.mCarte.OpenPTSItems()
                    mGR.P.Invalidate()
                End If
            Case Fonctions.TypeDeParent.Point
                If CoucheF.SelectedIDs.Count > 0 Then
                    ' Point, polygon, network and flux groups are looked up by the name in the
                    ' panel's NomGroupe box; when the lookup gives Nothing, the paste is skipped.
                    Dim Co As Selrazo.Carte.Couches.MyVilles = CType(mGR.mCarte.Points.Item(mGR.mPanelDC.NomGroupe.Text), Selrazo.Carte.Couches.MyVilles)
                    If Co IsNot Nothing Then
                        Dim V As Selrazo.Carte.Couches.MyVille
                        For i As Integer = 0 To CoucheF.SelectedIDs.Count - 1
                            V = CType(Co.Item(CoucheF.SelectedIDs.Item(i)), Selrazo.Carte.Couches.MyVille)
                            ' For points, the properties go to each city's Puce, not to the city
                            ' itself.
                            V.Puce.GetProprietesFrom(ICLIP)

                        Next
                        ' The group's own bitmap is redrawn before the composite one.
                        Co.ReDrawIA()
                        mGR.mCarte.RedrawBMPFinal()
                        mGR.P.Invalidate()
                    End If
                End If
            Case Fonctions.TypeDeParent.Polygone
                If CoucheF.SelectedIDs.Count > 0 Then
                    Dim Co As Selrazo.Carte.Couches.MyPolygones = CType(mGR.mCarte.Polygones.Item(mGR.mPanelDC.NomGroupe.Text), Selrazo.Carte.Couches.MyPolygones)
                    If Co IsNot Nothing Then
                        Dim V As Selrazo.Carte.Couches.MyPolygone
                        For i As Integer = 0 To CoucheF.SelectedIDs.Count - 1
                            V = CType(Co.Item(CoucheF.SelectedIDs.Item(i)), Selrazo.Carte.Couches.MyPolygone)
                            ' For polygons, the properties go to each polygon's Back.
                            V.Back.GetProprietesFrom(ICLIP)
                        Next
                        Co.ReDrawIA()
                        mGR.mCarte.RedrawBMPFinal()
                        ' Unlike the point case, polygon, network and flux pastes also call
                        ' OpenPtsGroupeSelected before repainting.
                        mGR.OpenPtsGroupeSelected()
                        mGR.P.Invalidate()
                    End If
                End If
            Case Fonctions.TypeDeParent.Reseau
                If CoucheF.SelectedIDs.Count > 0 Then
                    Dim Co As Selrazo.Carte.Couches.MyReseaux = CType(mGR.mCarte.Reseaux.Item(mGR.mPanelDC.NomGroupe.Text), Selrazo.Carte.Couches.MyReseaux)
                    If Co IsNot Nothing Then
                        Dim V As Selrazo.Carte.Couches.MyReseau
                        For i As Integer = 0 To CoucheF.SelectedIDs.Count - 1
                            V = CType(Co.Item(CoucheF.SelectedIDs.Item(i)), Selrazo.Carte.Couches.MyReseau)
                            ' Networks and flux elements take the properties directly.
                            V.GetProprietesFrom(ICLIP)
                        Next
                        Co.ReDrawIA()
                        mGR.mCarte.RedrawBMPFinal()
                        mGR.OpenPtsGroupeSelected()
                        mGR.P.Invalidate()
                    End If
                End If
            Case Fonctions.TypeDeParent.Flux
                If CoucheF.SelectedIDs.Count > 0 Then
                    Dim Co As Selrazo.Carte.Couches.MyFlux = CType(mGR.mCarte.Flux.Item(mGR.mPanelDC.NomGroupe.Text), Selrazo.Carte.Couches.MyFlux)
                    If Co IsNot Nothing Then
                        Dim V As Selrazo.Carte.Couches.MyFlu
                        For i As Integer = 0 To CoucheF.SelectedIDs.Count - 1
                            V = CType(Co.Item(CoucheF.SelectedIDs.Item(i)), Selrazo.Carte.Couches.MyFlu)
                            V.GetProprietesFrom(ICLIP)
                        Next
                        Co.ReDrawIA()
                        mGR.mCarte.RedrawBMPFinal()
                        mGR.OpenPtsGroupeSelected()
                        mGR.P.Invalidate()
                    End If
                End If
        End Select
    End Sub
#End Region

    ''' <summary>
    ''' Adding or removing a row repaints the whole control together with its children.
    ''' </summary>
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        Invalidate(True)
    End Sub

    Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
        Invalidate(True)
    End Sub
End Class
End Namespace
