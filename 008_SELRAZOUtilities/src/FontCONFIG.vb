' Holds a color and font style pair, and provides the designer type converter for it. The
' converter writes a value as text of the form "name;style-number" and parses it back. It also
' turns a value into an InstanceDescriptor aimed at the two-argument constructor, so designer
' serialization can emit a constructor call. In the property grid it shows Couleur then Style as
' expandable sub-properties, and CreateInstance builds a new object from those two edited values.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Globalization

<Serializable()> _
<DesignTimeVisible(True)> _
<ToolboxItem(False)> _
<TypeConverter(GetType(Selrazo.Utilities.TypeConverters.FontCONFIGConverter))> _
Public Class FontCONFIG

    ''' <summary>
    ''' Public backing fields of Couleur and Style; the converter reads and writes only through the
    ''' properties.
    ''' </summary>
    Public mColor As Color
    Public mStyle As FontStyle

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The InstanceDescriptor in ConvertTo looks up this constructor by the parameter types Color
    ''' then FontStyle, so changing their order or types makes GetConstructor return Nothing.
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

    Public Sub New()
    End Sub

    Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
        If destinationType Is GetType(InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        ' Color.Name gives a known color's name or, for an unnamed ARGB color, its hex digits; the
        ' style flags are written as an integer, so Red with Bold and Italic becomes "Red;3".
        If destinationType Is GetType(String) And TypeOf value Is FontCONFIG Then
            Dim F As FontCONFIG = CType(value, FontCONFIG)
            Return F.Couleur.Name & ";" & CInt(F.Style).ToString()
        End If
        If destinationType Is GetType(InstanceDescriptor) And TypeOf value Is FontCONFIG Then
            Dim FI As FontCONFIG = CType(value, FontCONFIG)
            Dim Ctor As System.Reflection.ConstructorInfo = GetType(FontCONFIG).GetConstructor(New Type() {GetType(Color), GetType(FontStyle)})
            Return New InstanceDescriptor(Ctor, New Object() {FI.Couleur, FI.Style})
        End If
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim Texte As String = CStr(value)
            Dim Parties() As String
            Parties = Texte.Split(";"c)
            ' An unknown name yields a color that is not a known color, which sends hex text such
            ' as the output of Color.Name for an ARGB color through the hexadecimal parse below.
            Dim Coul As Color = Color.FromName(Parties(0))
            Dim Argb As Integer
            If Not Coul.IsKnownColor AndAlso Integer.TryParse(Parties(0), NumberStyles.HexNumber, CultureInfo.InvariantCulture, Argb) Then
                Coul = Color.FromArgb(Argb)
            End If
            ' Text without a ';' throws on Parties(1), and a non-numeric second part throws in
            ' CInt.
            Return New FontCONFIG(Coul, CType(CInt(Parties(1)), FontStyle))
        End If
        ' Non-string input returns Nothing rather than going to the base converter.
        Return Nothing
    End Function

    Public Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes() As Attribute) As PropertyDescriptorCollection
        Dim Props As PropertyDescriptorCollection = TypeDescriptor.GetProperties(GetType(FontCONFIG), attributes)
        Dim Ordre() As String
        Ordre = New String() {"Couleur", "Style"}
        ' Sorting by this name array shows Couleur above Style instead of in alphabetical order.
        Props.Sort(Ordre)
        Return Props
    End Function

    Public Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The dictionary is keyed by property name, so the keys must match the property names exactly.
    ''' </summary>
    Public Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, ByVal propertyValues As IDictionary) As Object
        Dim Coul As Color
        Dim Styl As FontStyle
        Coul = CType(propertyValues("Couleur"), Color)
        Styl = CType(propertyValues("Style"), FontStyle)
        Return New FontCONFIG(Coul, Styl)
    End Function

End Class

End Namespace
