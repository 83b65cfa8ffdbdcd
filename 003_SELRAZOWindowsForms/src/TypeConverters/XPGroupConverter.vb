' Turns an XPGroup into an InstanceDescriptor so designer serialization can rebuild it through the
' XPGroup constructor taking a String, a Boolean and an XPItem array. CanConvertTo announces that
' target, and ConvertTo fills the three arguments from Text, Ouvert and Items. Every other target
' goes to the ExpandableObjectConverter base. Exceptions in both methods are shown in a message
' box instead of being rethrown.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Reflection

Namespace TypeConverters
    <Obsolete("Plus bon", True)> _
    Public Class XPGroupConverter
        Inherits ExpandableObjectConverter

        Public Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            Try
                If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                    Return True
                End If
                Return MyBase.CanConvertTo(context, destinationType)
            Catch ex As Exception
                ' After the message box the function ends without Return, so the result is False.
                MessageBox.Show("CanConvertTo : " + ex.Message)
            End Try
        End Function

        Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Try


                If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                    Dim oTypeArrArg As Type() = New Type() {GetType(String), GetType(Boolean), GetType(XPItem())}

                    Dim oCI As ConstructorInfo = GetType(XPGroup).GetConstructor(oTypeArrArg)

                    ' Three slots, filled in the constructor's parameter order: text, open state,
                    ' items.
                    Dim oObjArrVal As Object() = New Object(2) {}
                    Dim oXPG As XPGroup = CType(value, XPGroup)
                    oObjArrVal(0) = oXPG.Text
                    oObjArrVal(1) = oXPG.Ouvert

                    ' The third argument is always an array; with no items it has length zero.
                    If Not oXPG.Items.Count = 0 Then
                        'Récup Items
                        Dim oArr As XPItem() = Array.CreateInstance(GetType(XPItem), oXPG.Items.Count)
                        CType(oXPG.Items, ICollection).CopyTo(oArr, 0)
                        oObjArrVal(2) = oArr
                    Else
                        'Créer un tableau vide
                        Dim oArr As XPItem() = Array.CreateInstance(GetType(XPItem), 0)
                        oObjArrVal(2) = oArr
                    End If


                    'Créer le sérilisateur
                    Return New System.ComponentModel.Design.Serialization.InstanceDescriptor(CType(oCI, MemberInfo), CType(oObjArrVal, ICollection))
                End If
                Return MyBase.ConvertTo(context, culture, value, destinationType)
            Catch ex As Exception
                ' The failure is only reported, and callers receive Nothing.
                MessageBox.Show("aaConvertTo : " + ex.Message)
                Return Nothing
            End Try
        End Function
    End Class

End Namespace
