' Hosts a table editor, DC, that opens the given table's file and passes its export, properties,
' compile and copy requests out as this form's own events. When DC saves, the table's rows are
' read back to rebuild the point lists on map objects. Picking a row selects the matching item on
' the map control.
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Formes.Vectorielles

Namespace Formes.Divers
Public Class DonneesSelectionPositions
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mTa As Selrazo.Data.MyTable
    Private mCC As CartesControl
    Private mIA As Selrazo.Carte.Couches.MyCoucheFactory

    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event ExporterTable(ByVal Path As String)
    Public Event ProprietesTable(ByVal Path As String)
    Public Event Saved(ByVal Ta As Selrazo.Data.MyTable)

    Public Sub New(ByVal Ta As Selrazo.Data.MyTable, ByVal IA As Selrazo.Carte.Couches.MyCoucheFactory, ByVal CC As CartesControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        mTa = Ta
        mIA = IA
        mCC = CC
        AddHandler Me.Closing, AddressOf DonneesSelection_Closing
        AddHandler DC.SelectedCellules, AddressOf DC_SelectedCellules
    End Sub

    Private Sub DonneesSelection_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DC.IsFond = True
        DC.OuvreDonnees(mTa.Fichier)
        DC.HorizontalScroll.Visible = True
    End Sub
    Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
        RaiseEvent ExporterTable(Path)
    End Sub
    Private Sub DC_Saved() Handles DC.Saved
        UpdatePositionsFromDonneesSelection()
    End Sub

    ''' <summary>
    ''' Runs only when the factory's parent type is Carte. Column 0 gives the object's position in
    ''' the file, columns 1 and 2 give the point, column 3 gives the index into mPts, and columns 4
    ''' and 5 are break markers. Points gather in op and are copied into mPts(id).mOp when a break
    ''' starts a new list.
    ''' </summary>
    Sub UpdatePositionsFromDonneesSelection()
        Dim k As Integer
        Dim ii As Integer
        Dim jj As Integer
        Dim id As Integer
        Dim num As Integer
        Dim v As Selrazo.Parseur.MyVariables = mTa.mVariables
        Dim x As Double
        Dim y As Double
        Dim oi As Selrazo.Carte.Base.MyCarte
        Dim op As Selrazo.Parseur.GeoProjections.MyTriPointArray
        Select Case mIA.TypeParent
            Case Selrazo.Carte.Fonctions.TypeDeParent.Carte
                For k = 1 To mTa.N
                    v.SetValues(mTa.RecupLigne(k), mTa.EncodeIN, True)
                    ii = v.Item(4).GetValue(mTa.EncodeIN)
                    jj = v.Item(5).GetValue(mTa.EncodeIN)
                    ' A zero in column 4, or the first row, starts a new object, so the pending
                    ' list goes to the previous object before oi is replaced.
                    If ii = 0 OrElse oi Is Nothing Then
                        If k > 1 AndAlso op.Count > 0 Then
                            oi.mPts(id).mOp = op.Clone
                        End If
                        op = New Selrazo.Parseur.GeoProjections.MyTriPointArray
                        oi = CType(mIA.ItemByPositionDansFichier(CInt(v.Item(0).GetValue(mTa.EncodeIN))), Selrazo.Carte.Base.MyCarte)
                    End If
                    ' A zero in column 5 starts a new list on the same object. For example, breaks
                    ' (0,0),(1,1),(1,0),(1,1) give two lists of two points each: the first is
                    ' stored under row 2's id, and the second under row 4's id after the loop.
                    If jj = 0 Then
                        If op.Count > 0 Then
                            oi.mPts(id).mOp = op.Clone
                        End If
                        op = New Selrazo.Parseur.GeoProjections.MyTriPointArray
                    End If
                    num = v.Item(0).GetValue(mTa.EncodeIN)
                    x = v.Item(1).GetValue(mTa.EncodeIN)
                    y = v.Item(2).GetValue(mTa.EncodeIN)
                    ' id is read only after the copies above, because those copies need the
                    ' previous row's index.
                    id = v.Item(3).GetValue(mTa.EncodeIN)
                    op.Add(New Selrazo.Parseur.GeoProjections.MyTriPoint(x, y))
                Next
                ' The last list has no break after it, so it is stored here before the map is
                ' redrawn and the control repainted.
                If op IsNot Nothing AndAlso op.Count > 0 Then oi.mPts(id).mOp = op.Clone
                mCC.mCarte.ReDraw()
                mCC.P.Invalidate()
        End Select
    End Sub
    ''' <summary>
    ''' A row picked in the table highlights on the map the object its INDEX column names.
    ''' </summary>
    Private Sub DC_SelectedCellules(ByVal NomVar As String, ByVal NumLignes As Selrazo.Data.Database.Index.MyRowIDArray)
        If NumLignes Is Nothing OrElse NumLignes.Count = 0 Then Exit Sub
        ' Only the first selected row counts, and its first column is converted to an integer for
        ' SelectLigne.
        mCC.SelectLigne(CInt(mTa.RecupLigneTexte(NumLignes(0))(0)))
    End Sub

    Private Sub DonneesSelection_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        DC.Close()
    End Sub

    Private Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
        RaiseEvent ProprietesTable(Path)
    End Sub
    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        RaiseEvent Compile(StrCode, Silent)
    End Sub
    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If DC.HasChanges Then DC.Enregistrer()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' AndAlso skips the prompt when nothing has changed, and the form closes whatever the
        ' answer.
        If DC.HasChanges AndAlso MsgBox("Vous avez effectué des modifications, voulez-vous les enregistrer ?", MsgBoxStyle.YesNo, "Données") = MsgBoxResult.Yes Then
            DC.Enregistrer()
        End If
        Close()
    End Sub

    Private Sub DonneesSelection_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DC.Dock = DockStyle.None
        ' DC is undocked so its size can be set by hand, leaving room for Panel1 plus an 80-pixel
        ' margin.
        DC.Height = Me.Height - Panel1.Height - 80
        DC.Width = Me.Width - 10
    End Sub

End Class
End Namespace
