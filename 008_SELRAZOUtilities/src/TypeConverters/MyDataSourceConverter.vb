' Shows a MyDataSource in the property grid as an expandable entry whose one-line text lists its
' Series, and rebuilds a new MyDataSource from the edited sub-properties. ConvertTo joins the
' series names, CanConvertFrom rejects typed strings, and GetProperties gives the grid the child
' properties of the MyDataSource type. Because GetCreateInstanceSupported returns True, the grid
' creates a replacement through CreateInstance when a child value changes, instead of setting that
' child on the existing object. The dictionary keys CreateInstance reads must match those property
' names.
Imports System
Imports System.ComponentModel
Imports System.ComponentModel.Design.Serialization
Imports System.Reflection
Imports System.CodeDom
Imports Selrazo.Data

Namespace TypeConverters
    Public Class MyDataSourceConverter
        Inherits ExpandableObjectConverter
        Overrides Function CanConvertTo(ByVal context As ITypeDescriptorContext, ByVal destinationType As Type) As Boolean
            If destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor) Then
                Return True
            End If
            Return MyBase.CanConvertTo(context, destinationType)
        End Function

        Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
            ' Declining String keeps the summary line read-only; edits happen through the expanded
            ' children or the editor.
            If sourceType Is GetType(String) Then Return False

            Return MyBase.CanConvertFrom(context, sourceType)
        End Function

        Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is MyDataSource Then
                ' Each item is joined to the string through implicit conversion, so items are
                ' expected to be strings or convertible to them.
                Dim li As ArrayList = CType(value, MyDataSource).Series
                If li.Count > 0 Then
                    Dim strc As String = li.Item(0)
                    ' The first item starts the text, and each later one is added after ", ".
                    ' Series {"A","B","C"} gives "A, B, C", and a single item gives just "A".
                    For i As Integer = 1 To li.Count - 1
                        strc += ", " + li.Item(i)
                    Next
                    Return strc
                Else
                    ' An empty Series list is shown as the fixed text "(Vide)" and not as an empty
                    ' string.
                    Return "(Vide)"
                End If
            End If

            If (destinationType Is GetType(System.ComponentModel.Design.Serialization.InstanceDescriptor)) Then

            End If

            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function

        Overrides Function GetProperties(ByVal context As ITypeDescriptorContext, ByVal value As Object, ByVal attributes As Attribute()) As System.ComponentModel.PropertyDescriptorCollection
            Dim res As System.ComponentModel.PropertyDescriptorCollection
            ' Descriptors come from the MyDataSource type, not from the instance in value,
            ' filtered by the attributes the grid passes in.
            res = TypeDescriptor.GetProperties(GetType(MyDataSource), attributes)

            ' These are the six names CreateInstance reads back from the property dictionary.
            Dim names As String() = New String() {"Table", "X", "Series", "Group", "Labels", "Bounds"}
            res.Sort(names)

            Return res
        End Function
        Overrides Function GetPropertiesSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Overrides Function GetCreateInstanceSupported(ByVal context As ITypeDescriptorContext) As Boolean
            Return True
        End Function
        ''' <summary>
        ''' The grid fills propertyValues with the current child values keyed by property name.
        ''' Table and Series are cast to their types, and the other four are taken as strings. All
        ''' six go to the MyDataSource constructor in the order Table, X, Series, Group, Labels,
        ''' Bounds.
        ''' </summary>
        Overrides Function CreateInstance(ByVal context As ITypeDescriptorContext, ByVal propertyValues As System.Collections.IDictionary) As Object
            Dim dataSource As MyTable = CType(propertyValues("Table"), MyTable)
            Dim x As String = propertyValues("X")
            Dim series As ArrayList = CType(propertyValues("Series"), ArrayList)
            Dim group As String = propertyValues("Group")
            Dim labels As String = propertyValues("Labels")
            Dim bounds As String = propertyValues("Bounds")
            Return New MyDataSource(dataSource, x, series, group, labels, bounds)
        End Function
    End Class
End Namespace
