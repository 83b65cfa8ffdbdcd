' Holds a colour and font style pair, and lets designers and property grids edit it as one
' expandable value. FontCONFIGConverter turns an instance into text of the form name;number and
' back again. For designer code it turns an instance into a call of the two-argument constructor.
' After an edit it builds a new instance from the Couleur and Style values, which it lists in that
' order.
Imports System.Drawing
Imports System.ComponentModel
Imports System
Imports System.Windows.Forms
Imports System.Collections
Imports Selrazo.Config.TypeConverters

<Serializable(), TypeConverter(GetType(FontCONFIGConverter)), DesignTimeVisible(True), ToolboxItem(False)> _
Public Class FontCONFIG
    ''' <summary>
    ''' Backing fields for Couleur and Style; the converter reads and writes the properties, not
    ''' these fields.
    ''' </summary>
    Public mColor As Color
    Public mStyle As FontStyle

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The converter's InstanceDescriptor looks up this constructor by its exact (Color, FontStyle)
    ''' signature, so changing these parameter types breaks designer serialization.
    ''' </summary>
    Public Sub New(ByVal Col As Color, ByVal Styl As FontStyle)
        mColor = Col
        mStyle = Styl
    End Sub

    Public Property Couleur() As Color
        Get
            Return mColor
        End Get
        Set(ByVal value As Color)
            mColor = value
        End Set
    End Property

    Public Property Style() As FontStyle
        Get
            Return mStyle
        End Get
        Set(ByVal value As FontStyle)
            mStyle = value
        End Set
    End Property
End Class

Namespace TypeConverters
Public Class FontCONFIGConverter
    Inherits ExpandableObjectConverter

    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        ' Announcing InstanceDescriptor support lets the designer ask ConvertTo for a constructor
        ' call when it writes code for this value.
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Return True
        End If

        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        If destinationType Is GetType(System.String) And TypeOf value Is FontCONFIG Then
            Dim AFont As FontCONFIG = CType(value, FontCONFIG)
            ' Writes the colour name and the style as its integer, e.g. Red with Bold Or Italic
            ' gives "Red;3"; a colour without a name gives its hexadecimal ARGB value as the name.
            Return AFont.Couleur.Name & ";" & CInt(AFont.Style).ToString
        End If
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) And TypeOf value Is FontCONFIG Then
            Dim AFont As FontCONFIG = CType(value, FontCONFIG)
            ' Describes the value as New FontCONFIG(Couleur, Style), so generated code recreates
            ' it through the two-argument constructor.
            Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(GetType(FontCONFIG).GetConstructor(New Type() {GetType(Color), GetType(FontStyle)}), New Object() {AFont.Couleur, AFont.Style})
        End If

        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function


    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(System.String) Then
            Return True
        End If

        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then

            ' Expects the layout ConvertTo writes: the colour in the first field and the style
            ' number in the second.
            Dim ParsedString() As String = CStr(value).Split(";")
            Dim Col As Color = Color.FromName(ParsedString(0))
            Dim Argb As Integer
            ' A colour that has no name is written as its hexadecimal ARGB value.
            If Not Col.IsKnownColor AndAlso Integer.TryParse(ParsedString(0), System.Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, Argb) Then Col = Color.FromArgb(Argb)
            ' The style text is converted numerically, so "Red;3" yields Bold Or Italic.
            Return New FontCONFIG(Col, CType(ParsedString(1), System.Drawing.FontStyle))

        End If
        ' Values other than strings yield Nothing here rather than reaching the base converter.
        Return Nothing
    End Function

    Public Overrides Function GetProperties( _
        ByVal context As ITypeDescriptorContext, _
        ByVal value As Object, ByVal attributes() As Attribute) _
        As PropertyDescriptorCollection

        ' we want to use a particular sort instead of
        ' the default order of the Properties
        Dim pdc As PropertyDescriptorCollection = _
            TypeDescriptor.GetProperties( _
                GetType(FontCONFIG), attributes)

        ' sort in the given order
        Dim propOrder() As String = New String() { _
            "Couleur", _
            "Style" _
        }
        ' Sorting by this name order puts Couleur above Style in the expanded grid.
        pdc.Sort(propOrder)

        Return pdc
    End Function

    Public Overrides Function GetPropertiesSupported( _
    ByVal context As ITypeDescriptorContext) _
    As Boolean
        Return True
    End Function

    ' return true if GetCreateInstanceSupported overriden
    ' to return True, return False if not (by default)
    Public Overrides Function GetCreateInstanceSupported( _
        ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ' create our own instance of the object from the property values
    Public Overrides Function CreateInstance( _
        ByVal context As ITypeDescriptorContext, _
        ByVal propertyValues As IDictionary) As Object

        ' The property grid passes the current sub-property values after an edit; a missing
        ' Couleur falls back to Color.Empty.
        Dim Col As Color = If(propertyValues("Couleur") Is Nothing, Color.Empty, CType(propertyValues("Couleur"), Color))
        ' A missing Style converts from Nothing to 0, which is FontStyle.Regular.
        Dim Style As FontStyle = CType(propertyValues("Style"), FontStyle)
        ' create instance with custom types
        Return New FontCONFIG(Col, Style)

    End Function

End Class
End Namespace
