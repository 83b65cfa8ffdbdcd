' Editor for a legend item's custom text, like MyCategoriePersoCtrl, that also shows the legend's
' bullet. On load it fills TextBox1 with the custom text and T with the original text. Each change
' to TextBox1 is written back to TextePerso.
Imports Selrazo.Carte.Legendes

Public Class MyLegendePersoCtrl
    Inherits System.Windows.Forms.UserControl
    Public mLegend As MyLegend
    Private IsLock As Boolean = True
    Public Sub New(ByVal Legend As MyLegend)
        InitializeComponent()
        mLegend = Legend
    End Sub

    Private Sub MyLegendePerso_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mLegend IsNot Nothing Then
            Me.TextBox1.Text = mLegend.TextePerso
            Me.T.Text = mLegend.GetTexteOrigine
        End If
        IsLock = False
    End Sub
    Public Overloads Property TexteItem() As String
        Get
            Return Me.T.Text
        End Get
        Set(ByVal value As String)
            Me.T.Text = value
        End Set
    End Property
    Public Overloads Property TexteItemPerso() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            ' Setting the text also raises TextChanged, which writes the same value to the legend
            ' a second time.
            Me.TextBox1.Text = value
            If mLegend IsNot Nothing Then mLegend.TextePerso = Me.TextBox1.Text
        End Set
    End Property

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        If mLegend IsNot Nothing Then mLegend.TextePerso = Me.TextBox1.Text

    End Sub

    ''' <summary>
    ''' The bullet is redrawn on each paint to fill the panel's current size, so it scales with the
    ''' panel. With no legend, the panel stays empty.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        If mLegend IsNot Nothing Then mLegend.DrawPuce(e.Graphics, New RectangleF(0, 0, Panel1.Width, Panel1.Height))
    End Sub
End Class
