''' <summary>
''' Property-grid window for the shared editor settings of a database editor control, kept on top
''' and owned by the control's form. Each edited value is written back to CONFIG.EDITEUR and saved.
''' The control's editor then reloads its options and recolours its text, so the change shows at
''' once.
''' </summary>
Public Class ListeDatabaseObj

    Private mClasseEditeur As ClasseDatabaseEDITEUR
    Private mCTL As DatabaseEditeurControl

    Friend Property CTL() As DatabaseEditeurControl
        Get
            Return mCTL
        End Get
        Set(ByVal value As DatabaseEditeurControl)
            mCTL = value
        End Set
    End Property

    Public Sub New(ByVal CTL As DatabaseEditeurControl)
        InitializeComponent()
        Me.mCTL = CTL
        Me.TopMost = True
        Me.Owner = CTL.ParentForm
    End Sub

    Private Sub ListeObj_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        propGrid.SelectedObject = Selrazo.Config.Déclarations.CONFIG.EDITEUR
    End Sub

    Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        ' The grid edits CONFIG.EDITEUR directly, and it is assigned back before Save so the saved
        ' configuration holds the edit.
        Selrazo.Config.Déclarations.CONFIG.EDITEUR = propGrid.SelectedObject
        Selrazo.Config.Configuration.MyCONFIG.Save()
        mCTL.mClasseEditeur.ReInitOptions()
        mCTL.mClasseEditeur.ColorieText(3, 0)
    End Sub
End Class
