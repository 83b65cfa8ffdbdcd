Public Class DiagPie
    Inherits System.Windows.Forms.UserControl

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Must follow SetStyle; without that style, a transparent BackColor throws
        ' ArgumentException.
        BackColor = Color.Transparent

    End Sub

#End Region


#Region "Commun"
  
#End Region
End Class
