''' <summary>
''' Property-grid window for the log settings of a LogControl. Each edit is written back to
''' CONFIG.JOURNAL and saved, then the control redraws so the new settings show at once.
''' </summary>
Public Class ProprietesLog

    Private mCTL As LogControl

    Friend Property CTL() As LogControl
        Get
            Return mCTL
        End Get
        Set(ByVal value As LogControl)
            mCTL = value
        End Set
    End Property

    Public Sub New(ByVal CTL As LogControl)
        InitializeComponent()
        Me.mCTL = CTL
        Me.Owner = CTL.ParentForm
    End Sub

    Private Sub ProprietesLog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        propGrid.SelectedObject = Selrazo.Config.Déclarations.CONFIG.JOURNAL
    End Sub

    Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        Selrazo.Config.Déclarations.CONFIG.JOURNAL = propGrid.SelectedObject
        Selrazo.Config.Configuration.MyCONFIG.Save()
        ' Redrawing follows Save, so it uses the settings just stored.
        mCTL.ReDrawAll()
    End Sub

End Class
