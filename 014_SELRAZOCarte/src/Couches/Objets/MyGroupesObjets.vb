' Keeps named groups of map objects (MyObjets) in a dictionary keyed by upper-cased names, tied to
' a parent map. Add, Remove and CleExiste upper-case the key, while the Item indexer uses the key
' exactly as given. Removing a group also drops its cached bitmap from the map. Hit testing and
' drawing walk every group. Serialization goes through MySerialiseur with MyObjets as the element
' type.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Serialisation
Imports System.Runtime.Serialization

Namespace Couches.Objets
    <Serializable()> _
    Partial Public Class MyGroupesObjets
        Inherits DictionaryBase
        Implements ICloneable
        Implements ISerializable

        ''' <summary>
        ''' Parent map, not serialized; SetParentCarte restores it and pushes it down to every
        ''' group.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Looks up the key as given, so callers must pass the upper-cased form that Add stored.
        ''' Returns Nothing for an unknown key.
        ''' </summary>
        Default Public Property Item(ByVal Cle As String) As MyObjets
            Get
                If Dictionary.Contains(Cle) Then
                    Return CType(Dictionary.Item(Cle), MyObjets)
                Else
                    Return Nothing
                End If
            End Get

            Set(ByVal Value As MyObjets)
                Dictionary.Item(Cle) = Value
            End Set
        End Property

        ''' <summary>
        ''' Duplicate names, compared case-insensitively, are silently ignored and the first group
        ''' is kept.
        ''' </summary>
        Public Sub Add(Cle As String, V As MyObjets)
            If Dictionary.Contains(Cle.ToUpper) Then Exit Sub

            Dictionary.Add(Cle.ToUpper, V)
        End Sub

        Public Sub Remove(Cle As String)

            If Dictionary.Contains(Cle.ToUpper) = True Then
                If oC IsNot Nothing Then
                    ' The map caches each group's drawing under "OBJETS " followed by the
                    ' upper-cased name, so it is discarded with the group.
                    If oC.ListeBMP.Contains("OBJETS " & Cle.ToUpper) Then
                        oC.ListeBMP.Remove("OBJETS " & Cle.ToUpper)
                    End If
                End If

                Dictionary.Remove(Cle.ToUpper)
            End If

        End Sub

        Public Sub SetParentCarte(Cs As MyCartes)
            oC = Cs
            For Each cbi As DictionaryEntry In Me
                Me.Item(CStr(cbi.Key)).SetParentCarte(Cs)
            Next
        End Sub

        Public Function CleExiste(Cle As String) As Boolean
            Return Dictionary.Contains(Cle.ToUpper)
        End Function

        ''' <summary>
        ''' Finds the group holding this exact instance (reference equality) and returns its stored
        ''' key, or Nothing.
        ''' </summary>
        Public Function GetCleObjet(oB As MyObjet) As String
            For Each cbi As DictionaryEntry In Dictionary
                For i = 0 To CType(cbi.Value, MyObjets).Count - 1
                    If CType(cbi.Value, MyObjets)(i) Is oB Then
                        Return CStr(cbi.Key)
                    End If
                Next
            Next

            Return Nothing
        End Function

        Public Sub Draw(g As Graphics)
            For Each cbi As DictionaryEntry In Me
                CType(Me.Item(CStr(cbi.Key)), MyObjets).Draw(g)
            Next
        End Sub

        ''' <summary>
        ''' Returns True on the first object hit; when none is hit the function ends and returns
        ''' False, the Boolean default.
        ''' </summary>
        Public Function IsOnObjet(x As Integer, y As String) As Boolean
            For Each cbi As DictionaryEntry In Dictionary
                For i = 0 To CType(cbi.Value, MyObjets).Count - 1
                    If CType(cbi.Value, MyObjets)(i).IsOnObject(x, y) = True Then
                        Return True
                    End If
                Next
            Next
        End Function

        ''' <summary>
        ''' Returns the first object hit in dictionary enumeration order, so overlapping objects
        ''' resolve in that order.
        ''' </summary>
        Public Function GetObjet(x As Integer, y As String) As MyObjet
            For Each cbi As DictionaryEntry In Dictionary
                For i = 0 To CType(cbi.Value, MyObjets).Count - 1
                    If CType(cbi.Value, MyObjets)(i).IsOnObject(x, y) = True Then
                        Return CType(cbi.Value, MyObjets)(i)
                    End If
                Next
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Each group is cloned through MyObjets.Clone, while the parent map reference is shared
        ''' with the copy.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Gr As New MyGroupesObjets()

            Gr.oC = oC
            For Each Cbi As DictionaryEntry In Me
                Gr.Add(Cbi.Key, CType(CType(Cbi.Value, MyObjets).Clone, MyObjets))
            Next

            Return Gr
        End Function

        ' ****************************************************
        ' * Constructeur permettant de déserializer l'objet
        ' ****************************************************
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Dim Zobj As Object = Me
            ' Rebuilds the dictionary entries from info, treating each value as MyObjets.
            MySerialiseur.SetValues(Zobj, info, GetType(MyObjets), False, True)
        End Sub
        ' //“info” contient tous les éléments sérializés précedement

        ' ***************************************************
        ' * Fonction appelée automatiquement lorsque l'objet 
        ' * doit être serialisé.
        ' ***************************************************
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyObjets), False, True)
        End Sub

    End Class
End Namespace
