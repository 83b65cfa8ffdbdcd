''' <summary>
''' Provides a yes/no dialog control whose only output is a %Let statement built from its name and
''' the state of the Oui button. Its text, tag and multiline settings are fixed and ignore writes.
''' Size and Location are passed straight to the base control so that they satisfy the dialog
''' interface.
''' </summary>
Public Class MyYesNoControl
    Implements IControlDialog

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' The transparent back color is accepted only because SupportsTransparentBackColor was
        ' enabled on the line above.
        Me.BackColor = Color.Transparent
        ' The name is taken after InitializeComponent so that it holds the designer name, and
        ' ControlName can replace it later.
        mName = Me.Name
    End Sub

    Public Property LabelText() As String Implements IControlDialog.LabelText
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property

    Public Property ControlText() As String Implements IControlDialog.ControlText
        Get
            ' The control has no text value, so this always returns empty and writes are
            ' discarded.
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property ControlTag() As String Implements IControlDialog.ControlTag
        Get
            Return ""
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property ControlName() As String Implements IControlDialog.ControlName
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property
    Private mName As String

    Public Property IsMultiLigne() As Boolean Implements IControlDialog.IsMultiLigne
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)
        End Set
    End Property

    Public Function GetSyntaxe() As String Implements IControlDialog.GetSyntaxe
        Dim s As String = ""
        ' For a control named Opt, the result is "%Let Opt = 1 ;" when Oui is checked, and "%Let
        ' Opt = 0 ;" otherwise.
        If Oui.Checked Then s = "%Let " & mName & " = 1 ;" Else s = "%Let " & mName & " = 0 ;"
        Return s
    End Function

    ''' <summary>
    ''' Shadows re-exposes the base Size so that it can implement the interface member while
    ''' delegating to the control itself.
    ''' </summary>
    Public Shadows Property Size As System.Drawing.Size Implements IControlDialog.Size
        Get
            Return MyBase.Size
        End Get
        Set(value As System.Drawing.Size)
            MyBase.Size = value
        End Set
    End Property

    Public Shadows Property Location As System.Drawing.Point Implements IControlDialog.Location
        Get
            Return MyBase.Location
        End Get
        Set(value As System.Drawing.Point)
            MyBase.Location = value
        End Set
    End Property

End Class
