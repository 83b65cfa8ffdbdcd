Imports System.Runtime.Serialization
Imports System.Reflection 'Rqd for BindingFlags'
Imports System.Collections
Namespace Serialisation
''' <summary>
''' Writes and restores an object's fields by reflection, using each field's name as the
''' SerializationInfo entry name.
''' </summary>
Public Class MySerialiseur
    ''' <summary>
    ''' GetFields with these flags does not return private fields declared in base classes. That is
    ''' why the items held by CollectionBase and DictionaryBase are written separately by the
    ''' collection overloads.
    ''' </summary>
    Protected Shared mBindingFlags As Reflection.BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Public Sub GetObjectData(ByVal info As SerializationInfo, _
                ByVal context As StreamingContext, ByVal ob As Object)


        Dim objectType As Type = ob.GetType()

        Dim alMembers As ArrayList = GetMembres(objectType)

        Dim FInfo As FieldInfo

        For Each FInfo In alMembers

            ' AddValue throws SerializationException if two fields share a name.
            info.AddValue(FInfo.Name, FInfo.GetValue(ob))
        Next

    End Sub

    Public Shared Function GetMembres(ByVal T As Type) As ArrayList
        'Cette methode retourne la liste des champs
        'dont les attributs ne sont pas définis comme
        'NonSerialisableAttribute 
        Dim fi As FieldInfo

        'Une liste qui contiendra la liste des champs
        'à Sérialiser/Désérialiser
        Dim alMembers As New ArrayList
        Dim blnSerialisable As Boolean
        For Each fi In T.GetFields(mBindingFlags)
            Dim attr As Attribute
            blnSerialisable = True ' A chaque fois qu'on recoit une nouvelle FieldInfo
            ' A field without NonSerialisableAttribute is always included.
            For Each attr In Attribute.GetCustomAttributes(fi)
                If TypeOf attr Is NonSerialisableAttribute Then
                    Dim nsa As NonSerialisableAttribute = CType(attr, NonSerialisableAttribute)
                    blnSerialisable = nsa.IsSerialisable()
                End If
            Next

            If blnSerialisable Then
                alMembers.Add(fi)
            End If

        Next
        Return alMembers
    End Function

    Public Shared Function GetMembresHash(ByVal T As Type) As Hashtable
        'Cette methode retourne la liste des champs
        'dont les attributs ne sont pas définis comme
        'NonSerialisableAttribute 
        Dim fi As FieldInfo

        'Une table de hash, indexée sur le nom du champ
        'Utile pour le déserialiseur
        ' contiendra la liste des champs
        'à Sérialiser/Désérialiser
        Dim htMembers As New Hashtable
        Dim blnSerialisable As Boolean
        For Each fi In T.GetFields(mBindingFlags)
            Dim attr As Attribute
            blnSerialisable = True ' A chaque fois qu'on ecrit une nouvelle FieldInfo
            ' on charge sa valeur par défaut True
            For Each attr In Attribute.GetCustomAttributes(fi)
                If TypeOf attr Is NonSerialisableAttribute Then
                    Dim nsa As NonSerialisableAttribute = CType(attr, NonSerialisableAttribute)
                    blnSerialisable = nsa.IsSerialisable()
                End If
            Next

            If blnSerialisable Then
                ' Hashtable.Add throws if two returned fields have the same name.
                htMembers.Add(fi.Name, fi)
            End If

        Next
        Return htMembers
    End Function

    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As SerializationInfo) 'Decodage de l'objet avant application des valeurs
        Dim objectType As Type = Parent.GetType()
        Dim htMembers As Hashtable = GetMembresHash(objectType)

        Dim infoEnum As SerializationInfoEnumerator = info.GetEnumerator()

        While infoEnum.MoveNext()
            ' Entries with no matching field are ignored. Fields with no entry keep their current
            ' value.
            If htMembers.Contains(infoEnum.Name) Then
                Dim fi As FieldInfo = htMembers(infoEnum.Name)
                fi.SetValue(Parent, info.GetValue(fi.Name, fi.FieldType))
            End If
        End While
    End Sub

    Public Shared Sub SetValues(ByRef Parent As Object, ByVal info As SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean) 'Decodage de l'objet avant application des valeurs
        Dim objectType As Type = Parent.GetType()

        If IsCollection Then
            Dim J As Integer
            'ATTENTION la ligne d'en dessous doit etre placée avant
            'Surtout pour le FOR
            Dim count As Integer = info.GetInt32("CollectionBase+count")
            For J = 0 To count - 1
                ' Parent is late-bound. It must expose Add(item), or Add(key, value) for
                ' dictionaries, or the call throws MissingMemberException.
                Parent.Add(info.GetValue("CollectionBase+list" & J.ToString, ChildType))
            Next
        ElseIf IsDictionary Then
            Dim J As Integer
            'ATTENTION la ligne d'en dessous doit etre placée avant
            'Surtout pour le FOR
            Dim count As Integer = info.GetInt32("DictionaryBase+count")
            Dim DicoKey As String
            Dim DicoValue As Object
            For J = 0 To count - 1
                ' Keys come back as String, because GetValues stored CStr(Dico.Key). A dictionary
                ' keyed by Integer gets String keys back.
                DicoKey = info.GetValue("DictionaryBase+key" & J.ToString, GetType(String))
                DicoValue = info.GetValue("DictionaryBase+value" & J.ToString, ChildType)
                Parent.Add(DicoKey, DicoValue) 'on retourne key as string et value
            Next
        End If


        ' Fields are restored after the items.
        Dim htMembers As Hashtable = GetMembresHash(objectType)

        Dim infoEnum As SerializationInfoEnumerator = info.GetEnumerator()

        While infoEnum.MoveNext()
            If htMembers.Contains(infoEnum.Name) Then
                Dim fi As FieldInfo = htMembers(infoEnum.Name)
                fi.SetValue(Parent, info.GetValue(fi.Name, fi.FieldType))
            End If
        End While
    End Sub

    Public Shared Sub GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo) 'Décodage de l'objet avant application des valeurs
        Dim objectType As Type = Parent.GetType()

        Dim alMembers As ArrayList = GetMembres(objectType)

        Dim fi As FieldInfo
        For Each fi In alMembers
            Info.AddValue(fi.Name, fi.GetValue(Parent))
        Next
    End Sub

    Public Shared Sub GetValues(ByVal Parent As Object, ByRef Info As SerializationInfo, ByVal ChildType As Type, ByVal IsCollection As Boolean, ByVal IsDictionary As Boolean) 'Décodage de l'objet avant application des valeurs
        If IsCollection Then
            'ajout du nombre de valeurs dans la collection pour pouvoir 
            'lire la collection plus tard
            Info.AddValue("CollectionBase+count", Parent.Count)
            For i As Integer = 0 To Parent.Count - 1
                Info.AddValue("CollectionBase+list" & i.ToString, Parent.Item(i), ChildType)
            Next
        ElseIf IsDictionary Then
            Info.AddValue("DictionaryBase+count", Parent.Count)
            Dim Dico As DictionaryEntry
            Dim i As Integer = 0
            ' i numbers the entries 0..count-1 in enumeration order, matching the indices
            ' SetValues reads back.
            For Each Dico In Parent
                Info.AddValue("DictionaryBase+key" & i.ToString, CStr(Dico.Key), GetType(String))
                Info.AddValue("DictionaryBase+value" & i.ToString, Dico.Value, ChildType)
                i += 1
            Next
        End If

        Dim objectType As Type = Parent.GetType()

        Dim alMembers As ArrayList = GetMembres(objectType)

        Dim fi As FieldInfo
        For Each fi In alMembers
            Info.AddValue(fi.Name, fi.GetValue(Parent))
        Next

    End Sub

End Class
End Namespace
