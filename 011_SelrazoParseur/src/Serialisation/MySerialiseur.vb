' Copies an object's fields to and from a SerializationInfo by reflection, for use inside custom
' serialization and deserialization code. GetMembres and GetMembresHash collect the fields,
' GetValues stores each field value under the field's name, and SetValues reads back only the
' entries whose names match a field of the target. The overloads for collections and dictionaries
' first write or read a count and numbered item entries, then handle the fields. Writing and
' reading must use the same type and the same ChildType so that names and entry types line up.
Imports Selrazo.Parseur.GeoProjections
Imports System.IO, System.Text
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml, System.Xml.Serialization

Namespace Serialisation
Public Class MySerialiseur

    ''' <summary>
    ''' Only instance fields, both public and non-public, are taken; static fields are left out.
    ''' </summary>
    Protected Shared mBindingFlags As System.Reflection.BindingFlags = System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance

    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext, ByVal ob As Object)
        Dim T As Type = ob.GetType
        Dim t2 As Type
        ' Two fields with the same name make AddValue throw a SerializationException.
        Dim MembresList As ArrayList = GetMembres(T)
        For Each Reflectfield As System.Reflection.FieldInfo In MembresList
            info.AddValue(Reflectfield.Name, Reflectfield.GetValue(ob))
        Next
    End Sub

    ''' <summary>
    ''' GetFields with NonPublic does not return private fields declared in base classes, so the
    ''' second loop adds the private fields of the direct base type only; private fields of older
    ''' ancestors are not collected.
    ''' </summary>
    Public Shared Function GetMembres(ByVal T As Type) As ArrayList
        Dim MembresList As New ArrayList
        Dim MarqueRC As System.Reflection.FieldInfo
        For Each MarqueRC In T.GetFields(mBindingFlags)
            MembresList.Add(MarqueRC)
        Next
        If Not T.BaseType Is Nothing Then
            Dim TT As Type = T.BaseType
            For Each MarqueRC In T.BaseType.GetFields(mBindingFlags)
                If MarqueRC.IsPrivate Then MembresList.Add(MarqueRC)
            Next
        End If
        Return MembresList
    End Function
    ''' <summary>
    ''' Same fields as GetMembres, keyed by name; Hashtable.Add throws ArgumentException if a
    ''' private base field has the same name as a field of T.
    ''' </summary>
    Public Shared Function GetMembresHash(ByVal T As Type) As Hashtable
        Dim MembresList As New Hashtable
        Dim MarqueRC As System.Reflection.FieldInfo
        For Each MarqueRC In T.GetFields(mBindingFlags)
            MembresList.Add(MarqueRC.Name, MarqueRC)
        Next
        If Not T.BaseType Is Nothing Then
            Dim TT As Type = T.BaseType
            For Each MarqueRC In T.BaseType.GetFields(mBindingFlags)
                If MarqueRC.IsPrivate Then MembresList.Add(MarqueRC.Name, MarqueRC)
            Next
        End If
        Return MembresList
    End Function
    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As System.Runtime.Serialization.SerializationInfo)
        Dim T As Type = Parent.GetType
        Dim MembresList As Hashtable = GetMembresHash(T)
        Dim enumJ As SerializationInfoEnumerator = info.GetEnumerator
        While enumJ.MoveNext
            If MembresList.Contains(enumJ.Name) Then
                Dim Mcher As System.Reflection.FieldInfo
                Mcher = MembresList(enumJ.Name)
                ' GetValue converts the stored entry to the field's type; entries with no matching
                ' field are skipped.
                Mcher.SetValue(Parent, info.GetValue(Mcher.Name, Mcher.FieldType))
            End If
        End While
    End Sub
    ''' <summary>
    ''' Parent is typed Object, so Add is late-bound and resolved at run time. A three-item
    ''' collection is read from "CollectionBase+count" = 3 and the keys list0, list1 and list2.
    ''' </summary>
    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean)
        Dim T As Type = Parent.GetType
        If IsCollection Then
            Dim i, c As Integer
            c = info.GetInt32("CollectionBase+count")
            For i = 0 To c - 1
                Parent.Add(info.GetValue("CollectionBase+list" & i.ToString(), ChildType))
            Next
        ElseIf IsDictionary Then
            Dim i, c As Integer
            Dim k As String, v As Object
            c = -1
            ' Any failure while reading dictionary entries, such as a missing key or a failed
            ' conversion, is swallowed: the entries read so far stay added and the field restore
            ' below still runs.
            Try
                c = info.GetInt32("DictionaryBase+count")
                For i = 0 To c - 1
                    k = info.GetValue("DictionaryBase+key" & i.ToString(), GetType(String))
                    v = info.GetValue("DictionaryBase+value" & i.ToString(), ChildType)
                    Parent.Add(k, v)
                Next
            Catch ex As Exception
                If c = -1 Then
                End If
            End Try
        End If
        ' The count and item entries match no field name, so this loop ignores them and restores
        ' only the fields.
        Dim MembresList As Hashtable = GetMembresHash(T)
        Dim [enum] As SerializationInfoEnumerator = info.GetEnumerator
        While [enum].MoveNext
            If MembresList.Contains([enum].Name) Then
                Dim M As System.Reflection.FieldInfo
                M = MembresList([enum].Name)
                M.SetValue(Parent, info.GetValue(M.Name, M.FieldType))
            End If
        End While
    End Sub
    Public Shared Sub GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo)
        ' Any failure is passed on to the caller.
        Try
            Dim T As Type = Parent.GetType
            Dim MembresList As ArrayList = GetMembres(T)
            For Each RField As Reflection.FieldInfo In MembresList
                Info.AddValue(RField.Name, RField.GetValue(Parent))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Shared Sub GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean)
        Try
            If IsCollection Then
                Dim i As Integer
                ' Count and Item are late-bound; the item with index i is stored under
                ' "CollectionBase+list" followed by i, with ChildType as its declared type.
                Info.AddValue("CollectionBase+count", Parent.Count)
                For i = 0 To Parent.Count - 1
                    Info.AddValue("CollectionBase+list" & i.ToString(), Parent.Item(i), ChildType)
                Next
            ElseIf IsDictionary Then
                Dim i As Integer
                Info.AddValue("DictionaryBase+count", Parent.Count)
                i = 0
                ' Keys are converted with CStr, so non-string keys are stored as text, and the
                ' numbering follows the dictionary's enumeration order.
                For Each de As DictionaryEntry In Parent
                    Info.AddValue("DictionaryBase+key" & i.ToString(), CStr(de.Key), GetType(String))
                    Info.AddValue("DictionaryBase+value" & i.ToString(), de.Value, ChildType)
                    i = i + 1
                Next
            End If
            Dim T As Type = Parent.GetType
            Dim MembresList As ArrayList = GetMembres(T)
            For Each RField As Reflection.FieldInfo In MembresList
                Info.AddValue(RField.Name, RField.GetValue(Parent))
            Next
        Catch ex As Exception
            Throw
        End Try
    End Sub

End Class
End Namespace
