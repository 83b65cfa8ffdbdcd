''' <summary>
''' Text input of the DIALOG procedure's window: a label above a text box. GetSyntaxe gives the
''' answer as "%Let name = text ;". The other inputs of that window derive from it with their own
''' input control in place of the text box.
''' </summary>
Public Class MyTextControl
    Inherits UserControl
    Implements IControlDialog

    Protected Label1 As New Label With {.Dock = DockStyle.Top, .Height = 16}
    ''' <summary>The input control, filling the space under the label.</summary>
    Protected Saisie As Control
    Private mName As String = ""

    Public Sub New()
        ' The full name is needed because this project has its own TextBox class, a UserControl,
        ' which the plain name would pick.
        Me.New(New System.Windows.Forms.TextBox)
    End Sub
    Protected Sub New(ByVal Input As Control)
        Saisie = Input
        Saisie.Dock = DockStyle.Fill
        ' Saisie is added before Label1, so the docked label is laid out first and takes the top
        ' 16 pixels, and the filling input gets only the rest. Swapping these two Adds would let
        ' the input run under the label.
        Controls.Add(Saisie)
        Controls.Add(Label1)
        ' 360 by 40 leaves 24 pixels for the input under the 16-pixel label.
        MyBase.Size = New Size(360, 40)
    End Sub

    Public Property LabelText As String Implements IControlDialog.LabelText
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property
    Public Overridable Property ControlText As String Implements IControlDialog.ControlText
        Get
            Return Saisie.Text
        End Get
        Set(ByVal value As String)
            Saisie.Text = value
        End Set
    End Property
    Public Property ControlTag As String Implements IControlDialog.ControlTag
        Get
            Return CStr(Saisie.Tag)
        End Get
        Set(ByVal value As String)
            Saisie.Tag = value
        End Set
    End Property
    Public Property ControlName As String Implements IControlDialog.ControlName
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Public Property IsMultiLigne As Boolean Implements IControlDialog.IsMultiLigne
        Get
            ' An input that is not a text box always reports False, and the setter leaves it
            ' unchanged.
            Return TypeOf Saisie Is TextBoxBase AndAlso CType(Saisie, TextBoxBase).Multiline
        End Get
        Set(ByVal value As Boolean)
            If TypeOf Saisie Is TextBoxBase Then CType(Saisie, TextBoxBase).Multiline = value
        End Set
    End Property
    Public Function GetSyntaxe() As String Implements IControlDialog.GetSyntaxe
        ' ControlText is overridable, so a derived input decides the text. For example, name AGE
        ' and text 30 give "%Let AGE = 30 ;", and with no name set the result is "%Let  = 30 ;".
        Return "%Let " & mName & " = " & ControlText & " ;"
    End Function

    Public Shadows Property Size As System.Drawing.Size Implements IControlDialog.Size
        Get
            Return MyBase.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            MyBase.Size = value
        End Set
    End Property
    Public Shadows Property Location As System.Drawing.Point Implements IControlDialog.Location
        Get
            Return MyBase.Location
        End Get
        Set(ByVal value As System.Drawing.Point)
            MyBase.Location = value
        End Set
    End Property
End Class
