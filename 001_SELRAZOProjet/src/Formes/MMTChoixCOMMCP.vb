' Dialog for picking the commune and postal-code variables, built around the embedded
' MmtSelectCOMMCP selector control. Each Is* property reads or writes one of that control's check
' boxes, so it reflects live control state rather than a stored value. The variables object is
' kept in mVars and handed to the selector when the form loads. The two buttons only set
' DialogResult.
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Data
Imports Selrazo.Carte
Imports Selrazo.Utilities.Extensions
Namespace Formes
Public Class MMTChoixCOMMCP
    Inherits MyToolBoxStyle
    Public ICOMM As String
    Public ICP As String
    Private mVars As MyVariables
    ''' <summary>
    ''' The variables are only stored here; they reach the selector during Load.
    ''' </summary>
    Public Sub New(ByVal Vars As MyVariables)
        MyBase.New
        InitializeComponent()
        mVars = Vars
    End Sub


    ''' <summary>
    ''' On load, fills the country list with three fixed entries, sets the title, then passes mVars
    ''' to the selector.
    ''' </summary>
    Private Sub AssistMMTRenomme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LPays.Items.Add("FRANCE")
        LPays.Items.Add("BELGIQUE")
        LPays.Items.Add("SUISSE")

        SetState()
        ' The selector receives whatever mVars holds at load time, including a value set through
        ' Variables beforehand.
        MmtSelectCOMMCP.Variables = mVars
    End Sub
    Public Property IsCOMMCP() As Boolean
        Get
            Return MmtSelectCOMMCP.IsCOMMCP.Checked
        End Get
        Set(ByVal value As Boolean)
            MmtSelectCOMMCP.IsCOMMCP.Checked = value
        End Set
        
    End Property
    Public Property IsCODECOMM() As Boolean
        Get
            Return MmtSelectCOMMCP.IsCODECOMM.Checked

        End Get
        Set(ByVal value As Boolean)
            Me.MmtSelectCOMMCP.IsCODECOMM.Checked = value
        End Set
    End Property
    Public Property IsCOMM() As Boolean
        Get
            Return MmtSelectCOMMCP.IsCOMM.Checked
        End Get
        Set(ByVal value As Boolean)
            MmtSelectCOMMCP.IsCOMM.Checked = value
        End Set
    End Property

    Public Property IsCOMMDEPT() As Boolean
        Get
            Return MmtSelectCOMMCP.IsCOMMDEPT.Checked
        End Get
        Set(ByVal value As Boolean)
            MmtSelectCOMMCP.IsCOMMDEPT.Checked = value
        End Set
    End Property
    Public Property Variables() As MyVariables
        Get
            Return (mVars)
        End Get
        Set(ByVal Value As MyVariables)
            mVars = Value
        End Set
    End Property
    Private Sub SetState()

        Text = "Selection des variables Commune et Code Postal"
        MmtSelectCOMMCP.Visible = True

    End Sub


    ''' <summary>
    ''' Setting DialogResult closes a modal form, so the Is* properties can be read once ShowDialog
    ''' returns OK.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
