''' <summary>
''' Property-grid window that edits CONFIG.EDITEUR for an EditeurControl_old, saving each change and
''' refreshing that control's editor options and colouring.
''' </summary>
Public Class ListeObj

    Private mCTL As EditeurControl_old

    Public Sub New(ByVal CTL As EditeurControl_old)
        InitializeComponent()
        Me.mCTL = CTL
        Me.Owner = CTL.ParentForm
    End Sub

    Private Sub ListeObj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        propGrid.SelectedObject = Selrazo.Config.Déclarations.CONFIG.EDITEUR
    End Sub

    Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        ' Each change is saved before the editor reloads its options.
        Selrazo.Config.Déclarations.CONFIG.EDITEUR = propGrid.SelectedObject
        Selrazo.Config.Configuration.MyCONFIG.Save()
        mCTL.mClasseEditeur.ReInitOptions()
        mCTL.mClasseEditeur.ColorieText(3, 0)
    End Sub

End Class
