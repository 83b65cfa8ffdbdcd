' Defines FontCONFIG, a serializable pair of a color and a font style, and the converter that
' TypeConverterAttribute attaches to it so designers and property grids can edit and persist it.
' For code serialization the converter yields an InstanceDescriptor pointing at the two-argument
' constructor, and for text it yields and parses a "name;style" string. In a property grid the
' value expands into Couleur and Style. Because GetCreateInstanceSupported returns True, an edit
' to either sub-property is applied by CreateInstance building a fresh FontCONFIG rather than
' changing the existing one.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.ComponentModel.Design.Serialization

<TypeConverterAttribute(GetType(TypeConverters.FontCONFIGConverter))> _
<ToolboxItem(False)> _
<DesignTimeVisible(True)> _
<System.Serializable()> _
    Public Class FontCONFIG
    ''' <summary>
    ''' Public fields that back Couleur and Style; the converter goes through the properties, so
    ''' writing either field or property changes the same state.
    ''' </summary>
    Public mColor As System.Drawing.Color
    Public mStyle As System.Drawing.FontStyle

    ''' <summary>
    ''' Leaves mColor as Color.Empty and mStyle as FontStyle.Regular (0).
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' ConvertTo finds this constructor by reflection on the exact types (Color, FontStyle);
    ''' changing their order or types makes GetConstructor return Nothing.
    ''' </summary>
    Public Sub New(ByVal Col As System.Drawing.Color, ByVal Styl As System.Drawing.FontStyle)
        mColor = Col
        mStyle = Styl
    End Sub

    Public Property Couleur() As System.Drawing.Color
        Get
            Return mColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            mColor = Value
        End Set
    End Property

    Public Property Style() As System.Drawing.FontStyle
        Get
            Return mStyle
        End Get
        Set(ByVal Value As System.Drawing.FontStyle)
            mStyle = Value
        End Set
    End Property
End Class

Namespace TypeConverters
Public Class FontCONFIGConverter
    Inherits ExpandableObjectConverter
    'Enable conversion of FontCONFIG to instances of
    'InstanceDescriptor (which is used by property serialization code) 
    'and String. 
    Public Overloads Overrides Function CanConvertTo(ByVal context As _
    ITypeDescriptorContext, ByVal destinationType As Type) As Boolean

        ' Saying yes to InstanceDescriptor is what lets designer serialization emit a constructor
        ' call for the value.
        If destinationType Is GetType(InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overloads Overrides Function ConvertTo(ByVal context As _
    ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As _
    Object, ByVal destinationType As Type) As Object

        If destinationType Is GetType(InstanceDescriptor) And TypeOf value Is FontCONFIG Then
            'Convert a FontCONFIG into an InstanceDescriptor.
            Dim inst As FontCONFIG = CType(value, FontCONFIG)
            ' The argument array must follow the constructor's parameter order, color first and
            ' then style.
            Return New InstanceDescriptor(GetType(FontCONFIG).GetConstructor(New Type() {GetType(System.Drawing.Color), GetType(System.Drawing.FontStyle)}), New Object() {inst.Couleur, inst.Style})
        End If

        If destinationType Is GetType(String) And TypeOf value Is FontCONFIG Then
            'Convert a FontCONFIG into a string.
            Dim font1 As FontCONFIG = CType(value, FontCONFIG)
            ' Style is written as its integer, so Color.Red with Bold Or Italic gives "Red;3"; a
            ' color without a name writes its hex ARGB as Name.
            Return font1.Couleur.Name & ";" & CInt(font1.Style).ToString
        End If

        'Let the base class handle any other conversion.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function
    Public Overloads Overrides Function CanConvertFrom( _
       ByVal context As ITypeDescriptorContext, _
       ByVal sourceType As Type) As Boolean

        ' Allow conversion from a string.
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function 'CanConvertFrom

    Public Overloads Overrides Function ConvertFrom( _
       ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, _
       ByVal value As Object) As Object

        ' Convert from a string.
        If TypeOf value Is String Then
            Dim [string] As String = CStr(value)
            'Convert a string into a FontCONFIG.
            Dim splits As String() = [string].Split(";"c)
            ' FromName never fails; an unknown name gives a color whose IsKnownColor is False,
            ' which sends the text on to the hex parse below.
            Dim c As System.Drawing.Color = System.Drawing.Color.FromName(splits(0))
            Dim argb As Integer
            ' Hex text such as the Name of an ARGB color parses into an Integer with alpha in the
            ' top byte; values with the top bit set come out negative, which FromArgb accepts.
            If Not c.IsKnownColor AndAlso Integer.TryParse(splits(0), NumberStyles.HexNumber, CultureInfo.InvariantCulture, argb) Then
                c = System.Drawing.Color.FromArgb(argb)
            End If
            ' The second field must be the numeric form that ConvertTo writes; a string with no
            ' ";" fails on splits(1) with IndexOutOfRangeException.
            Return New FontCONFIG(c, CType(splits(1), System.Drawing.FontStyle))
        End If
        ' Anything that is not a string gives Nothing instead of going to the base converter.
        Return Nothing

    End Function 'ConvertFrom

    Public Overloads Overrides Function GetProperties( _
       ByVal context As ITypeDescriptorContext, _
       ByVal value As Object, ByVal attributes As Attribute()) _
       As PropertyDescriptorCollection

        ' Get the FontCONFIG properties in display order.
        Dim props As PropertyDescriptorCollection = _
          TypeDescriptor.GetProperties(GetType(FontCONFIG), attributes)
        Dim names As String() = {"Couleur", "Style"}
        ' Sorting by this name array fixes the grid order to Couleur then Style.
        props.Sort(names)
        Return props

    End Function 'GetProperties

    Public Overloads Overrides Function GetPropertiesSupported( _
       ByVal context As ITypeDescriptorContext) As Boolean

        ' Expose the FontCONFIG properties.
        Return True

    End Function 'GetPropertiesSupported


    Public Overloads Overrides Function GetCreateInstanceSupported( _
       ByVal context As ITypeDescriptorContext) As Boolean

        ' Allow CreateInstance to be called.
        Return True

    End Function 'GetCreateInstanceSupported

    ''' <summary>
    ''' The grid passes the current sub-property values keyed by property name, so the keys must
    ''' match the property names Couleur and Style.
    ''' </summary>
    Public Overloads Overrides Function CreateInstance( _
       ByVal context As ITypeDescriptorContext, _
       ByVal propertyValues As System.Collections.IDictionary) As Object

        ' Get the color property.
        Dim color As System.Drawing.Color = _
           CType(propertyValues("Couleur"), System.Drawing.Color)

        ' Get the style property.
        Dim Style As System.Drawing.FontStyle = CType(propertyValues("Style"), System.Drawing.FontStyle)

        ' Create a new FontCONFIG with the specified property settings.
        Return New FontCONFIG(color, Style)
    End Function 'CreateInstance


End Class

End Namespace
