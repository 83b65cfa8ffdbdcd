' Holds two helpers for the toolbar's buttons. ToolBarButtonConverter lets the Windows Forms
' designer write a button out as a call to its six-argument constructor, and
' ToolBarButtonCollection is the ToolBar's list of buttons. Every insertion into the list ends in
' OnInsertComplete, which ties the button to the owning ToolBar and its ImageList and then
' repaints; single removals repaint as well. The collection's Font is one instance, shared by
' reference with every button it holds.
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace TypeConverters
Public Class ToolBarButtonConverter
    Inherits System.ComponentModel.TypeConverter
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean
        ' InstanceDescriptor is what the designer's code serializer asks for in order to rebuild
        ' an object as a constructor call.
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Dim ci As System.Reflection.ConstructorInfo
            Dim args() As Object = {}

            ' The six types must match ToolBarButton's full constructor exactly; if that signature
            ' changes, ci comes back Nothing.
            ci = GetType(Selrazo.Windows.Forms.ToolBarButton).GetConstructor(New System.Type(5) {GetType(String), GetType(Color), GetType(Int32), GetType(String), GetType(Selrazo.Windows.Forms.ToolBarButton.TailleImages), GetType(Selrazo.Windows.Forms.ToolBarButton.TextPosition)})
            ReDim args(5)
            ' The arguments follow the constructor's parameter order, text first and caption
            ' position last; ImageList and Font are not among them.
            With DirectCast(value, Selrazo.Windows.Forms.ToolBarButton)
                args(0) = .Text
                args(1) = .ForeColor
                args(2) = .ImageIndex
                args(3) = .Tag
                args(4) = .Taille
                args(5) = .PositionDuTexte
            End With

            Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args)
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
End Class
End Namespace

Public Class ToolBarButtonCollection : Inherits CollectionBase

    ''' <summary>
    ''' One Font instance handed to every button, so all the buttons share it.
    ''' </summary>
    Dim mF As New Font("Arial", 7, FontStyle.Regular)

    Private TBarGroup As ToolBar

    ''' <summary>
    ''' Every member dereferences the owning toolbar, so oParent has to be set.
    ''' </summary>
    Sub New(ByVal oParent As ToolBar)
        TBarGroup = oParent
    End Sub

    ''' <summary>
    ''' setToolBar has to come before the Font setter, which repaints through the button's toolbar.
    ''' List.Add then raises OnInsertComplete, which wires the button again and repaints, and
    ''' finally the button is registered in the toolbar's components.
    ''' </summary>
    Public Function Add(ByVal TBarButton As ToolBarButton) As ToolBarButton
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Font = mF
        List.Add(TBarButton)
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String) As ToolBarButton
        ' Delegates to Add(ToolBarButton) with a default button, so the button is already wired,
        ' listed and registered before the properties below are set; each repainting setter then
        ' invalidates the toolbar.
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Text = sText
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String, ByVal oTextColor As Color) As ToolBarButton
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Text = sText
        TBarButton.ForeColor = oTextColor
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String, ByVal oTextColor As Color, ByVal iImageIndex As Integer) As ToolBarButton
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Text = sText
        TBarButton.ForeColor = oTextColor
        TBarButton.ImageIndex = iImageIndex
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String, ByVal oTextColor As Color, ByVal iImageIndex As Integer, ByVal sTag As String) As ToolBarButton
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Text = sText
        TBarButton.ForeColor = oTextColor
        TBarButton.ImageIndex = iImageIndex
        ' Tag goes through its setter here, so the tag is stored upper-cased, unlike a tag passed
        ' to the constructors.
        TBarButton.Tag = sTag
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String, ByVal oTextColor As Color, ByVal iImageIndex As Integer, ByVal sTag As String, ByVal sTaille As ToolBarButton.TailleImages) As ToolBarButton
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.Taille = sTaille
        TBarButton.Text = sText
        TBarButton.ForeColor = oTextColor
        TBarButton.ImageIndex = iImageIndex
        TBarButton.Tag = sTag
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function
    Public Function Add(ByVal sText As String, ByVal oTextColor As Color, ByVal iImageIndex As Integer, ByVal sTag As String, ByVal sTaille As ToolBarButton.TailleImages, ByVal sPos As ToolBarButton.TextPosition) As ToolBarButton
        Dim TBarButton As ToolBarButton = Me.Add(New ToolBarButton)
        TBarButton.setToolBar(TBarGroup)
        TBarButton.setImageList(TBarGroup.ImageList)
        TBarButton.PositionDuTexte = sPos
        TBarButton.Taille = sTaille
        TBarButton.Text = sText
        TBarButton.ForeColor = oTextColor
        TBarButton.ImageIndex = iImageIndex
        TBarButton.Tag = sTag
        TBarButton.Font = mF
        TBarGroup.components.Add(TBarButton)
        Return TBarButton
    End Function

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As ToolBarButton
        Get
            ' An index outside the list throws from the underlying list.
            Return CType(List.Item(iIndex), ToolBarButton)
        End Get
    End Property
    Public Property Font() As Font
        Get
            Return mF
        End Get
        Set(ByVal value As Font)
            ' Each button's Font setter repaints the toolbar, and then the toolbar is invalidated
            ' once more; an exception from that last step is ignored.
            Dim TBarButton As ToolBarButton
            mF = value
            For Each TBarButton In List
                TBarButton.Font = mF
            Next
            Try
                TBarGroup.Invalidate()
            Catch ex As Exception
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Runs after each single removal, so the toolbar repaints without the removed button.
    ''' </summary>
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        TBarGroup.Invalidate()
    End Sub
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        ' Runs for every insertion, including ones made directly through List, and stores the
        ' ImageList the toolbar has at that moment.
        CType(value, ToolBarButton).setImageList(TBarGroup.ImageList)
        CType(value, ToolBarButton).setToolBar(TBarGroup)
        TBarGroup.Invalidate()
    End Sub

End Class
