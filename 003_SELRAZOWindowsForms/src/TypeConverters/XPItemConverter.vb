Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Globalization
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Windows.Forms.ComponentModel.Com2Interop


Namespace TypeConverters
Public Class XPItemConverter
	Inherits TypeConverter

	''' <summary>
	''' Accepting InstanceDescriptor lets the designer emit a constructor call for each item.
	''' </summary>
	Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
		If destinationType Is GetType(InstanceDescriptor) Then
			Return True
		End If
		Return MyBase.CanConvertTo(context, destinationType)
	End Function

	Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
		If destinationType Is GetType(InstanceDescriptor) Then
			Dim oTypes As Type()
			Dim oArgs As Object()
			Dim oCI As ConstructorInfo

			' The type list must match XPItem's (String, Color, Color, Integer) constructor. Integer
			' selects the image-index overload rather than the ImageString one.
			oTypes = New Type(3) {}
			oTypes(0) = GetType(String)
			oTypes(1) = GetType(Color)
			oTypes(2) = GetType(Color)
            oTypes(3) = GetType(Integer)
			oCI = GetType(XPItem).GetConstructor(oTypes)

			oArgs = New [Object](3) {}
			Dim oXPI As XPItem = CType(value, XPItem)
			oArgs(0) = oXPI.Text
			oArgs(1) = oXPI.TextColor
			oArgs(2) = oXPI.TextHoverColor
            ' The descriptor is not complete, so ImageString is serialized as a property.
            oArgs(3) = oXPI.ImageIndex
            Return New InstanceDescriptor(oCI, oArgs, False)
		End If
		Return MyBase.ConvertTo(context, culture, value, destinationType)
	End Function

End Class

End Namespace
