' Copies an object's instance fields by reflection into a SerializationInfo, keyed by field name,
' and writes them back, skipping fields whose upper-cased name ends in "EVENT". The collection and
' dictionary overloads first store the items under "CollectionBase+" or "DictionaryBase+" keys,
' then the fields. SetValues rebuilds the items with a late-bound Add and then restores the
' fields. Writing and reading must use the same ChildType and the same collection or dictionary
' flags, so that the keys and types match.
Imports System.Runtime.Serialization
Imports System.Reflection

Namespace Serialisation

Public Class MySerialiseur

    ''' <summary>
    ''' Type.GetFields with these flags returns the type's own private fields, but not the private
    ''' fields declared in its base classes.
    ''' </summary>
    Protected Shared mBindingFlags As System.Reflection.BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Does the same work as the simple GetValues overload, but as an instance method.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext, ByVal ob As Object)
        Dim T As Type = ob.GetType()
        Dim Membres As ArrayList = GetMembres(T)
        Dim myField As FieldInfo
        For Each myField In Membres
            info.AddValue(myField.Name, myField.GetValue(ob))
        Next
    End Sub

    Public Shared Function GetMembres(ByVal T As Type) As ArrayList
        Dim FieldsList As New ArrayList
        Dim Include As Boolean
        For Each myField As FieldInfo In T.GetFields(mBindingFlags)
            Include = True
            ' The name test is case-insensitive, so a field such as "ClickEvent" becomes
            ' "CLICKEVENT" and is left out, which drops the backing fields Visual Basic generates
            ' for events.
            If Include AndAlso Not myField.Name.ToUpper().EndsWith("EVENT") Then
                FieldsList.Add(myField)
            End If
        Next
        Return FieldsList
    End Function

    Public Shared Function GetMembresBaseType(ByVal T As Type) As ArrayList
        Dim FieldsList As New ArrayList
        Dim Include As Boolean
        ' T must have a base type, because BaseType is Nothing for Object.
        For Each myField As FieldInfo In T.BaseType.GetFields(mBindingFlags)
            Include = True
            If Include AndAlso Not myField.Name.ToUpper().EndsWith("EVENT") Then
                FieldsList.Add(myField)
            End If
        Next
        Return FieldsList
    End Function

    Public Shared Function GetMembresHash(ByVal T As Type) As Hashtable
        Dim FieldsList As New Hashtable
        Dim Include As Boolean
        For Each myField As FieldInfo In T.GetFields(mBindingFlags)
            Include = True
            If Include AndAlso Not myField.Name.ToUpper().EndsWith("EVENT") Then
                ' Fields are keyed by name so that SetValues can match them against the names in
                ' the SerializationInfo.
                FieldsList.Add(myField.Name, myField)
            End If
        Next
        Return FieldsList
    End Function

#Region " Set Values "

    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As SerializationInfo)
        Dim MyType As Type = Parent.GetType()
        Dim List As Hashtable = GetMembresHash(MyType)
        Dim iter As SerializationInfoEnumerator = info.GetEnumerator()
        While (iter.MoveNext())
            ' Entries with no matching field, such as the "CollectionBase+" item keys, are
            ' ignored.
            If List.Contains(iter.Name) Then
                Dim Field As FieldInfo = CType(List(iter.Name), FieldInfo)
                ' Reads the value as the field's own type before assigning it.
                Field.SetValue(Parent, info.GetValue(Field.Name, Field.FieldType))
            End If
        End While
    End Sub

    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean)
        Dim MyType As Type = Parent.GetType()
        If IsCollection Then
            ' The count is read first. Items are then read back by index from 0 to count minus 1
            ' and passed to Parent.Add, which is late-bound, so Parent must expose Add.
            Dim nb As Integer = info.GetInt32("CollectionBase+count")
            For i As Integer = 0 To nb - 1
                Parent.Add(info.GetValue("CollectionBase+list" + i.ToString, ChildType))
            Next
        ElseIf IsDictionary Then
            Dim nb As Integer = 0
            ' GetInt32 throws when the count key is absent; the empty catch leaves nb at 0, so no
            ' entries are added.
            Try
                nb = info.GetInt32("DictionaryBase+count")
            Catch ex As Exception

            End Try
            For i As Integer = 0 To nb - 1
                ' Keys are read as String, matching how GetValues writes them.
                Dim Key As String = info.GetValue("DictionaryBase+key" + i.ToString, GetType(String))
                Dim Value As Object = info.GetValue("DictionaryBase+value" + i.ToString, ChildType)
                Parent.Add(Key, Value)
            Next
        End If

        ' Fields are restored after the items, using the same matching loop as the simpler
        ' overload.
        Dim List As Hashtable = GetMembresHash(MyType)
        Dim iter As SerializationInfoEnumerator = info.GetEnumerator()
        While (iter.MoveNext())
            If List.Contains(iter.Name) Then
                Dim Field As FieldInfo = CType(List(iter.Name), FieldInfo)
                Field.SetValue(Parent, info.GetValue(Field.Name, Field.FieldType))
            End If
        End While
    End Sub

#End Region

    ' Non regardant le type des champs
    Public Shared Function GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo)
        ' Any failure is passed on to the caller.
        Try
            Dim MyType As Type = Parent.GetType()
            Dim List As ArrayList = GetMembres(MyType)
            For Each Field As FieldInfo In List
                Info.AddValue(Field.Name, Field.GetValue(Parent))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

    Public Shared Function GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean)

        Try
            Dim i As Integer
            If IsCollection Then
                ' Count and Item are late-bound. For three items this writes a count of 3 and the
                ' keys list0, list1 and list2.
                Info.AddValue("CollectionBase+count", Parent.Count)
                For i = 0 To Parent.Count - 1
                    Info.AddValue("CollectionBase+list" + i.ToString, Parent.Item(i), ChildType)
                Next
            ElseIf IsDictionary Then
                Info.AddValue("DictionaryBase+count", Parent.Count)
                i = 0
                ' i follows the enumeration order, so keyN and valueN always describe the same
                ' entry.
                For Each de As DictionaryEntry In Parent
                    ' Keys must be strings. Any other key throws here, and the error
                    ' is passed on to the caller.
                    Info.AddValue("DictionaryBase+key" + i.ToString, CType(de.Key, String), GetType(String))
                    Info.AddValue("DictionaryBase+value" + i.ToString, de.Value, ChildType)
                    i += 1
                Next
            End If

            ' Fields are written after the items under their plain names, which cannot collide
            ' with the item keys because Visual Basic identifiers cannot contain '+'.
            Dim MyType As Type = Parent.GetType()
            Dim List As ArrayList = GetMembres(MyType)
            For Each Field As FieldInfo In List
                Info.AddValue(Field.Name, Field.GetValue(Parent))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function

End Class

End Namespace
