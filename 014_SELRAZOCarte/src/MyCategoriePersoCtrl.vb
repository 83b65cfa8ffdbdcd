' Editor for a legend item's custom text. On load it shows the legend's custom text in TextBox1
' and its original text in T. Every change to TextBox1, typed or set through TexteItemPerso, is
' written straight back to the legend's TextePerso.
Imports Selrazo.Carte.Legendes

Public Class MyCategoriePersoCtrl
    Inherits System.Windows.Forms.UserControl
    Public mLegend As MyLegend
    Private IsLock As Boolean = True
    ''' <summary>
    ''' Legend may be Nothing. Every use of it is guarded, and the boxes then stay as designed.
    ''' </summary>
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

    Public Property TexteItem() As String
        Get
            Return Me.T.Text
        End Get
        Set(ByVal value As String)
            Me.T.Text = value
        End Set
    End Property

    Public Property TexteItemPerso() As String
        Get
            Return Me.TextBox1.Text
        End Get
        Set(ByVal value As String)
            ' Setting the text also raises TextChanged, which writes the same value to the legend
            ' again.
            Me.TextBox1.Text = value
            If mLegend IsNot Nothing Then mLegend.TextePerso = Me.TextBox1.Text
        End Set
    End Property

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        If mLegend IsNot Nothing Then mLegend.TextePerso = Me.TextBox1.Text
    End Sub
End Class
