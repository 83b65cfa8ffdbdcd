' The form works on a clone of the trace. Every change, including the line style, reaches the
' caller only through mTrace after OK. mTileType and mIsFond are not part of the trace. Load shows
' whatever these public fields hold, so they must be set before the form loads to show anything
' but the enum's default and False.
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Rasters

Namespace Formes.Dessin.Traces
''' <summary>
''' Properties of a GPS trace, on a copy the caller takes back on OK: its label, its line, the
''' colour scheme that follows a variable along the trace, and the web map shown beneath it.
''' </summary>
Public Class ProprieteTraceGPS
    Public mTrace As MyTraceGPS
    Public mTileType As MyOpenStreetMap.TileTypeEnum
    Public mIsFond As Boolean

    Public Sub New(ByVal Trace As MyTraceGPS)
        InitializeComponent()
        ' Because this is a clone, Fermer leaves the original trace unchanged.
        mTrace = CType(Trace.Clone, MyTraceGPS)
    End Sub

    Private Sub ProprieteTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Libelle.Text = mTrace.mLibelle
        IsSchema.Checked = mTrace.mIsSchema
        Schema.Items.Clear()
        Schema.Items.AddRange(Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance.ToStrings.ToArray)
        Schema.Text = mTrace.mSchema
        VarSchema.Items.Clear()
        ' The choices are the names of the trace's attribute series.
        VarSchema.Items.AddRange(mTrace.mAttributeSeries.mSeries.GetListeSeries.ToArray)
        VarSchema.Text = mTrace.mVarSchema
        TileType.Items.Clear()
        TileType.Items.AddRange([Enum].GetNames(GetType(MyOpenStreetMap.TileTypeEnum)))
        TileType.Text = mTileType.ToString
        IsFond.Checked = mIsFond
    End Sub

    Private Sub Trait_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Trait.Click
        Dim bd As New Selrazo.Utilities.Dessin.MyBord(mTrace.mTrait)
        ' mTrait changes only when SetBordureSimple returns True, and then takes the border's Nom.
        If bd.SetBordureSimple Then mTrace.mTrait = bd.Nom
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        mTrace.mLibelle = Libelle.Text
        mTrace.mIsSchema = IsSchema.Checked
        mTrace.mSchema = Schema.Text
        mTrace.mVarSchema = VarSchema.Text
        ' TileType.Text must be one of the enum names loaded in Load; Enum.Parse maps it back to
        ' its value.
        mTileType = CType([Enum].Parse(GetType(MyOpenStreetMap.TileTypeEnum), TileType.Text), MyOpenStreetMap.TileTypeEnum)
        mIsFond = IsFond.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
