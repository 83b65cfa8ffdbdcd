' A converter marked obsolete as an error, so any code that references it fails to compile. It
' describes an OutilGroup as a call to the XPGroup constructor taking text, the Ouvert flag and an
' OutilItem array. Both methods catch every exception, show it in a message box and return a
' default value instead of rethrowing.
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.Windows.Forms

Namespace TypeConverters

    ''' <summary>
    ''' The True argument turns the obsolete warning into a compile error.
    ''' </summary>
    <Obsolete("Plus bon", True)> _
    Public Class XPGroupConverter
        Inherits ExpandableObjectConverter

        Public Overrides Function CanConvertTo(ByVal [context] As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Try
                If destinationType Is GetType(InstanceDescriptor) Then
                    Return True
                End If

                Return MyBase.CanConvertTo(context, destinationType)
            Catch ex As Exception
                ' After the message, the function ends without a Return, so it yields False.
                MessageBox.Show("CanConvertTo : " & ex.Message)
            End Try
        End Function

        Public Overrides Function ConvertTo(ByVal [context] As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            Try
                If destinationType Is GetType(InstanceDescriptor) Then
                    Dim ci As ConstructorInfo = GetType(Selrazo.Windows.Forms.XPGroup).GetConstructor(New Type() {GetType(String), GetType(Boolean), GetType(OutilItem())})
                    ' Dim paras(2) declares three slots, 0 to 2, which match the constructor's
                    ' three parameters.
                    Dim paras(2) As Object
                    Dim Group As OutilGroup = CType(value, OutilGroup)
                    paras(0) = Group.Text
                    paras(1) = Group.Ouvert
                    If Not Group.Items.Count = 0 Then
                        ' The array length equals the item count, and CopyTo fills it in
                        ' collection order.
                        paras(2) = Array.CreateInstance(GetType(Selrazo.Windows.Forms.XPItem), Group.Items.Count)
                        CType(Group.Items, ICollection).CopyTo(CType(paras(2), OutilItem()), 0)
                    Else
                        ' An empty group still passes a zero-length array rather than Nothing.
                        paras(2) = Array.CreateInstance(GetType(Selrazo.Windows.Forms.XPItem), 0)
                    End If
                    Return New InstanceDescriptor(ci, paras)
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            Catch ex As Exception
                MessageBox.Show("aaConvertTo : " & ex.Message)
            End Try
            ' This is reached only after an exception has been shown.
            Return Nothing
        End Function

    End Class

End Namespace
