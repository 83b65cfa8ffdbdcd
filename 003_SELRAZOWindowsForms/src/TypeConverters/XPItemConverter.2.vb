' Lets the Windows Forms designer write each XPItem as a constructor call, and defines XPItem, a
' clonable list entry with text, two text colours and an image chosen by index or by symbol
' string. XPItemConverter answers the designer's request for an InstanceDescriptor by picking
' XPItem's four-argument constructor and filling it from the item. An XPItem learns its owning
' XPGroup and that group's ImageList only through the Friend setters, which its collection calls
' when the item is inserted. Setting ImageString also recomputes IsMis from a symbol lookup.
Imports System.ComponentModel.Design
Imports System.ComponentModel


Namespace TypeConverters
Public Class XPItemConverter
    Inherits TypeConverter

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Reporting InstanceDescriptor as a supported target makes the code serializer call ConvertTo
    ''' for it; every other target is left to the base converter.
    ''' </summary>
    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
              ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, _
              ByVal destinationType As System.Type) As Object

        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then

            ' The lookup below targets New(String, Color, Color, Integer), and inputArgs must
            ' follow the same order and types, or GetConstructor finds no match.
            Dim ci As System.Reflection.ConstructorInfo
            Dim inputArgs As Object()
            ' Text, TextColor, TextHoverColor and ImageIndex go into the generated constructor call.
            ' The descriptor is not complete, so ImageString is serialized as a property.
            ci = GetType(XPItem).GetConstructor(New Type() {GetType(String), _
                                                           GetType(System.Drawing.Color), _
                                                           GetType(System.Drawing.Color), _
                                                           GetType(Integer)})
            inputArgs = New Object(3) {}
            ' The value is cast to XPItem; for example an item with Text "Open", red, blue and
            ' index 2 becomes the call New XPItem("Open", Red, Blue, 2).
            With CType(value, XPItem)
                inputArgs(0) = .Text
                inputArgs(1) = .TextColor
                inputArgs(2) = .TextHoverColor
                inputArgs(3) = .ImageIndex
            End With
            ' With isComplete False the serializer treats the constructor call as partial and
            ' writes the remaining serializable properties as assignments after it.
            Return (New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, inputArgs, False))
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

End Class
End Namespace


''' <summary>
''' These attributes send designer serialization through XPItemConverter and keep the item out of
''' the toolbox and off the design surface.
''' </summary>
<TypeConverter(GetType(TypeConverters.XPItemConverter)), _
DesignTimeVisible(False), _
ToolboxItem(False)> Public Class XPItem
    Implements ICloneable

#Region " Member Variables "

    ' The ImageList that will hold the image for this Item
    Private _oImageList As ImageList = Nothing

    Private _oXPGroup As XPGroup = Nothing
#End Region

#Region " Protected functions "
    ''' <summary>
    ''' Friend setters called by the owning collection on insertion; before that, ImageList and
    ''' XPGroup are Nothing.
    ''' </summary>
    Protected Friend Sub setImageList(ByVal oIList As ImageList)
        Me._oImageList = oIList
    End Sub
    Protected Friend Sub setXPGroup(ByVal oXPGroup As XPGroup)
        Me._oXPGroup = oXPGroup
    End Sub
#End Region

#Region " Properties "
    <Browsable(False)> _
    Public ReadOnly Property ImageList() As ImageList
        Get
            Return Me._oImageList
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property XPGroup() As XPGroup
        Get
            Return Me._oXPGroup
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Index() As Integer
        Get
            ' Finds the item's position by reference identity in its group's list, so the third
            ' entry gives 2; XPGroup must be set, and with no match the property yields Integer's
            ' default 0.
            For i As Integer = 0 To Me.XPGroup.Items.Count - 1
                If Me.XPGroup.Items(i) Is Me Then
                    Return i
                End If
            Next
        End Get
    End Property


    ' members
    Private _sText As String = ""
    ''' <summary>
    ''' -1 means no ImageList image and equals the DefaultValue declared on ImageIndex, so the
    ''' designer does not write it out.
    ''' </summary>
    Private _iImageIndex As Integer = -1
    Private mImageString As String = ""


    ''' <summary>
    ''' The ImageString setter changes this flag. Clone copies it.
    ''' </summary>
    Public IsMis As Boolean = False
#End Region

#Region " Constructors "
    ''' <summary>
    ''' The other constructors run this first and then overwrite TextColor and, in the four-argument
    ''' form, TextHoverColor.
    ''' </summary>
    Public Sub New()
        ' set default colors   
        Me._oTextColor = System.Drawing.SystemColors.ActiveCaption
        Me._oTextHoverColor = System.Drawing.SystemColors.InactiveCaption
    End Sub

    Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal iImageString As String)
        Me.New()
        Text = sText
        TextColor = oColor
        ' Assigning through the property runs the symbol check, so IsMis is set here.
        ImageString = iImageString
    End Sub

    Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal iImageIndex As Integer)
        Me.New()
        Text = sText
        TextColor = oColor
        ImageIndex = iImageIndex
    End Sub

    Public Sub New(ByVal sText As String, ByVal oColor As Color, ByVal oColorHover As Color, ByVal iImageIndex As Integer)
        Me.New()
        Text = sText
        TextColor = oColor
        TextHoverColor = oColorHover
        ImageIndex = iImageIndex


    End Sub

#End Region

#Region " Properties "
    ' The Group text.
    <CategoryAttribute("ItemApparence"), _
    DescriptionAttribute("Le texte affiché")> _
    Public Property [Text]() As String
        Get
            Return _sText
        End Get
        Set(ByVal Value As String)
            _sText = Value
        End Set
    End Property

    ' The Get Image String
    <CategoryAttribute("ItemApparence"), _
    DescriptionAttribute("Image à partir d'un Symbole")> _
    Public Property ImageString() As String
        Get
            Return mImageString
        End Get
        Set(ByVal value As String)
            mImageString = value
            ' For a non-empty string that is not an assembly symbol, IsMis is False.
            If Me.mImageString <> "" Then
                ' IsMis becomes True only when the string is an assembly symbol and Open returns
                ' an object; every other branch clears it.
                If Config.Symboles.MySymbole.IsAssemblySymbol(Me.mImageString) Then
                    Dim aSymbol As Config.Symboles.MySymbole = Config.Symboles.MySymbole.Open(mImageString, True)
                    If aSymbol IsNot Nothing Then
                        Me.IsMis = True
                    Else
                        Me.IsMis = False
                    End If
                Else
                    Me.IsMis = False
                End If
            Else
                Me.IsMis = False
            End If
        End Set
    End Property

    ' The Image Index.
    <CategoryAttribute("ItemApparence"), _
    DescriptionAttribute("L'index dans l'ImageList associé"), _
    DefaultValue(-1), _
    TypeConverter(GetType(ImageIndexConverter)), _
    Editor("System.Windows.Forms.Design.ImageIndexEditor", GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property ImageIndex() As Integer
        Get
            Return _iImageIndex
        End Get
        Set(ByVal Value As Integer)
            _iImageIndex = Value
        End Set
    End Property

    ' The Item text color.
    Private _oTextColor As System.Drawing.Color
    <CategoryAttribute("ItemApparence"), _
    DescriptionAttribute("La couleur du texte")> _
    Public Property TextColor() As System.Drawing.Color
        Get
            Return _oTextColor
        End Get
        Set(ByVal Value As Color)
            _oTextColor = Value
        End Set
    End Property


    Private _oTextHoverColor As System.Drawing.Color
    ''' <summary>
    ''' Hidden from designer serialization, so the constructor call carries this colour.
    ''' </summary>
    <CategoryAttribute("ItemApparence"), _
    DescriptionAttribute("La couleur du texte quand la souris est au dessus"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property TextHoverColor() As System.Drawing.Color
        Get
            Return _oTextHoverColor
        End Get
        Set(ByVal Value As Color)
            _oTextHoverColor = Value
        End Set
    End Property

    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Uses the index constructor, then copies ImageString and IsMis.
        Dim oClone As New XPItem(Me.Text, Me.TextColor, Me.TextHoverColor, _
                          Me.ImageIndex)
        ' Writing the field directly skips the ImageString setter, so no symbol lookup runs and
        ' the source's IsMis is copied on the next line instead.
        oClone.mImageString = Me.mImageString
        oClone.IsMis = Me.IsMis
        Return oClone
    End Function

#End Region

End Class
