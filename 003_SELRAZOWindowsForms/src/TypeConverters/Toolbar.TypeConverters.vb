' Designer converter for ToolBar that describes an instance as a call to a constructor taking the
' Text and an array of the buttons, packed into an InstanceDescriptor. Any failure is reported in
' a message box instead of being thrown.
Imports System.ComponentModel
Imports System.Reflection


Namespace TypeConverters
''' <summary>
''' Because the Obsolete flag is True, any code that references this class fails to compile.
''' </summary>
<Obsolete("Plus bon", True)> _
Public Class ToolBarConverter
    Inherits ExpandableObjectConverter
    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides Function CanConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal destinationType As System.Type) As Boolean

        Try
        If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
            Return True
        End If
        Return MyBase.CanConvertTo(context, destinationType)
        Catch ex As Exception
            ' After the message box, the function falls through and returns its default value,
            ' False.
            MessageBox.Show("CanConvertTo : " & ex.Message)
        End Try
    End Function

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, _
        ByVal destinationType As System.Type) As Object
        Try
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Dim ci As ConstructorInfo = GetType(ToolBar).GetConstructor(New Type() {GetType(String), GetType(ToolBarButton())})

                Dim args(1) As Object

                With CType(value, ToolBar)
                    args(0) = .Text

                    ' An array is always passed, empty when there are no items, so the buttons
                    ' argument is never Nothing.
                    If (.Items.Count <> 0) Then
                        args(1) = Array.CreateInstance(GetType(ToolBarButton), .Items.Count)
                        .Items.CopyTo(CType(args(1), ToolBarButton()), 0)
                    Else
                        args(1) = Array.CreateInstance(GetType(ToolBarButton), 0)
                    End If
                End With

                Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, args)
            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        Catch ex As Exception
            MessageBox.Show("aaConvertTo : " & ex.Message)
        End Try

        ' This is reached only after an exception has been shown, and the converter then yields
        ' Nothing.
        Return Nothing

    End Function

End Class
End Namespace
