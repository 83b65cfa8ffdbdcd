' Lists the GPS traces of the map control's trace collection and lets the user select, inspect,
' profile, zoom to or delete one. The constructor stores the map control and its collection. Load
' then builds the columns and rows and clears IsLock so clicks take effect. Selection is shared
' through the map control's SelectedTrace, and the buttons hand their work to that control.
Imports System.Windows.Forms
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Config.Déclarations
Namespace Formes.Dessin.Traces
Public Class ActivationTrace
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Dim mCC As ICarteControl
    Friend mTraces As MyTracesGPS

    Public Sub New(ByVal CC As ICarteControl)
        MyBase.New()
        Me.InitializeComponent()
        If CC IsNot Nothing Then
            Me.mCC = CC
            Me.mTraces = mCC.Carte.TraceGPS
            ' This 16 by 16 icon is image index 0, which every list row uses.
            Me.ImageList.Images.Add(Selrazo.Config.Symboles.MySymbole.GetBitmap("Reseau", True, New System.Drawing.RectangleF(0, 0, 16, 16)))
        End If
    End Sub

    Private Sub ActivationTrace_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Init()
        IsLock = False
    End Sub
    ''' <summary>
    ''' Columns are appended on every call, in the same order as the sub-items ReInitLGR adds: ID as
    ''' item text, then label, date, distance, duration and file.
    ''' </summary>
    Friend Sub Init()
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Id"), 80, HorizontalAlignment.Left)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Libellé"), 100, HorizontalAlignment.Left)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 100, HorizontalAlignment.Right)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Distance"), 100, HorizontalAlignment.Right)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Durée"), 100, HorizontalAlignment.Right)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Fichier"), 300, HorizontalAlignment.Left)
        ReInitLGR()
    End Sub
    ''' <summary>
    ''' Rebuilds every row from mTraces between BeginUpdate and EndUpdate, so the view repaints
    ''' once. The date column reads the first entry of each trace's time series.
    ''' </summary>
    Friend Sub ReInitLGR()
        Me.ListFile.BeginUpdate()
        ListFile.Items.Clear()
        Dim item As ListViewItem
        For Each Snapshot As MyTraceGPS In Me.mTraces
            item = New ListViewItem(Snapshot.mID)
            Dim uniteDistance As String = Snapshot.GetUnite
            Dim uniteVitesse As String = Snapshot.GetUniteVitesse

            item.SubItems.Add(Snapshot.mLibelle)
            item.SubItems.Add(Snapshot.mAttributeSeries.Heure(0).ToShortDateString & " " & Snapshot.mAttributeSeries.Heure(0).ToShortTimeString)

            ' Two decimals are kept, and the trace's distance unit is placed in the format string
            ' so it is printed after the number.
            item.SubItems.Add(Snapshot.InfosParcours.DistTot.ToString("# ##0.00" & uniteDistance))


            ' TempsTot is a duration in days, shown in hours: 1.25 shows as 30:00:00.
            item.SubItems.Add(Fonctions.FormatDuree(Snapshot.InfosParcours.TempsTot))
            item.SubItems.Add(Snapshot.mFileGPX)
            Me.ListFile.Items.Add(item).ImageIndex = 0
        Next
        ListFile.EndUpdate()
    End Sub

    ''' <summary>
    ''' IsLock stays True until Load has filled the list, so clicks before then are ignored.
    ''' </summary>
    Dim IsLock As Boolean = True
    ''' <summary>
    ''' A row is matched to a trace by comparing the row text with mID. Each match becomes the
    ''' selection, and the picture is invalidated so the map redraws it.
    ''' </summary>
    Private Sub ListFile_Click(sender As Object, e As EventArgs) Handles ListFile.Click
        If IsLock = True Then Exit Sub
        Dim Item As ListViewItem = ListFile.FocusedItem
        For Each Snapshot As MyTraceGPS In mTraces
            If Snapshot.mID = Item.Text Then
                mCC.SelectedTrace = Snapshot
                Me.mCC.Picture.Invalidate()
            End If
        Next
    End Sub

    ''' <summary>
    ''' This handler ignores IsLock. After selecting the trace, it opens the properties through the
    ''' Button8 handler.
    ''' </summary>
    Private Sub ListFile_DoubleClick(sender As Object, e As EventArgs) Handles ListFile.DoubleClick

        Dim Item As ListViewItem = ListFile.FocusedItem
        For Each Snapshot As MyTraceGPS In mTraces
            If Snapshot.mID = Item.Text Then
                mCC.SelectedTrace = Snapshot
                Me.mCC.Picture.Invalidate()
                Me.Button8_Click(Nothing, Nothing)
            End If
        Next

    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        mCC.ProprietesTraces()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        mCC.ProfilTraces()
    End Sub

    ''' <summary>
    ''' Removes by ID after confirmation, clears the selection and rebuilds the list, so the deleted
    ''' row disappears.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        If mCC.SelectedTrace Is Nothing Then Exit Sub
        If MsgBox("Etes-vous sûr de vouloir supprimer la trace " & mCC.SelectedTrace.mID & " ?", MsgBoxStyle.OkCancel, "Suppression de la trace " & mCC.SelectedTrace.mID) = MsgBoxResult.Ok Then
            Me.mTraces.Remove(mCC.SelectedTrace.ID)
            mCC.SelectedTrace = Nothing
            Me.ReInitLGR()
        End If
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        mCC.ZoomSelectedTrace()
    End Sub

    ''' <summary>
    ''' The picture is invalidated before closing so the map repaints.
    ''' </summary>
    Private Sub Fermer_Click(sender As Object, e As EventArgs) Handles Fermer.Click
        mCC.Picture.Invalidate()
        Me.Close()
    End Sub
End Class
End Namespace
