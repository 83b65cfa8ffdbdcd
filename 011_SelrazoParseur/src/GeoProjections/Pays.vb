' Keeps a table of countries keyed by a Short ID. MyPay holds an ID, a name, a code and a zone.
' MyPays, a DictionaryBase, loads the embedded country resource and then CustomPays.prj from the
' application root, marking the latter entries as custom. The ID key gives direct lookup, while
' name lookups, the existence test and the sorted name list walk every entry. Only custom entries
' can be removed, and GetFreeKey supplies new IDs starting at 2000.
Imports System
Imports System.Collections
Imports System.Collections.Generic

Namespace GeoProjections
#Region "Déclaration des pays"
''' <summary>
''' Country record. In this file IsCustom becomes True only for entries read from the custom file.
''' </summary>
Public Class MyPay

    Public ID As Short
    Public Nom As String
    Public Code As String
    Public Zone As String
    Public IsCustom As Boolean = False

    Public Sub New(ByVal ID As Short, ByVal Nom As String, ByVal Code As String, ByVal Zone As String)
        Me.ID = ID
        Me.Nom = Nom
        Me.Code = Code
        Me.Zone = Zone
    End Sub

    ''' <summary>
    ''' Writes the same four columns the loaders read: ID;Nom;Code;Zone.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.ID.ToString & ";" & Me.Nom & ";" & Me.Code & ";" & Me.Zone
    End Function
End Class

Public Class MyPays
    Inherits DictionaryBase

    'constructeur
    Public Sub New(ByVal Init As Boolean)
        ' With False the table stays empty, which GetCustomPays relies on.
        If Init = True Then
            SetPays()
            SetCustomPays()
        End If
    End Sub

    'Propriétés(indexeur par défaut)
    Default Public ReadOnly Property Item(ByVal Key As Short) As MyPay
        Get
            ' Returns Nothing for an unknown ID instead of throwing.
            If MyBase.Dictionary.Contains(Key) Then
                Return CType(MyBase.Dictionary(Key), MyPay)
            Else : Return Nothing
            End If
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal Nom As String) As MyPay
        Get
            ' Linear scan over the inner hashtable. Its enumeration order is not defined, so when
            ' two countries share a name, either one may be returned.
            For Each Paire As DictionaryEntry In Me
                Dim P As MyPay = CType(Paire.Value, MyPay)
                If P.Nom = Nom Then Return P
            Next
            Return Nothing
        End Get
    End Property

    'Méthodes
    Public Sub Remove(ByVal Key As Short)
        ' Built-in countries are never removed. An entry is removed only when its IsCustom is
        ' True, and an unknown key is ignored.
        If MyBase.Dictionary.Contains(Key) Then
            Dim P As MyPay = Item(Key)
            If P.IsCustom = True Then MyBase.Dictionary.Remove(Key)
        End If
    End Sub


    ''' <summary>
    ''' Dictionary.Add throws ArgumentException when the ID is already present, so a new entry needs
    ''' an unused ID such as the one GetFreeKey returns.
    ''' </summary>
    Public Sub Add(ByVal P As MyPay)
        Dictionary.Add(P.ID, P)
    End Sub

    Public Sub SetPays()
        Dim File As New System.IO.StreamReader(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Selrazo.Parseur.CodePays.txt"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim contents As String = File.ReadToEnd
        File.Close()
        Dim I As Integer
        Dim Lignes() As String = contents.Split(ControlChars.Cr)
        Dim ligne As String, ID As Short
        Dim T() As String
        Dim Nom, Code As String
        Dim Zone As String
        Dim P As MyPay
        For I = 0 To Lignes.Length - 1
            ' Lines and fields are trimmed here, unlike in the datum and ellipsoid loaders. Blank
            ' lines and lines starting with a quote and two dashes are skipped.
            ligne = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "").Trim
            If ligne <> "" AndAlso ligne.StartsWith(Chr(34) & "--") = False Then
                T = ligne.Split(";")
                ' Needs four fields. For example, '12;Name;AB;Z1' gives ID 12, code AB and zone
                ' Z1. Short.Parse throws on text that is not a number or is outside -32768 to
                ' 32767.
                ID = Short.Parse(T(0).Trim) : Nom = T(1).Trim : Code = T(2).Trim : Zone = T(3).Trim
                P = New MyPay(ID, Nom, Code, Zone)
                ' A repeated ID in the resource throws ArgumentException and stops the load.
                Dictionary.Add(ID, P)
            End If
        Next
    End Sub
    Public Sub SetCustomPays()
        If System.IO.File.Exists(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomPays.prj")) = False Then Exit Sub
        Dim File As System.IO.StreamReader = New System.IO.StreamReader(System.IO.Path.Combine(Selrazo.Config.Déclarations.AppRacine, "CustomPays.prj"), System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Contents As String = File.ReadToEnd
        File.Close()
        Dim I As Integer
        Dim Lignes() As String = Contents.Split(ControlChars.Cr)
        Dim Ligne As String, ID As Short
        Dim T() As String
        Dim Nom, Code As String
        Dim Zone As String
        Dim P As MyPay
        For I = 0 To Lignes.Length - 1
            Ligne = Lignes(I).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "").Trim
            If Ligne <> "" AndAlso Ligne.StartsWith(Chr(34) & "--") = False Then
                T = Ligne.Split(";")
                ID = Short.Parse(T(0).Trim) : Nom = T(1).Trim : Code = T(2).Trim : Zone = T(3).Trim
                P = New MyPay(ID, Nom, Code, Zone)
                P.IsCustom = True
                ' Custom IDs must differ from the built-in IDs, since the dictionary rejects
                ' duplicate keys and the exception stops the custom load.
                Dictionary.Add(ID, P)
            End If
        Next
    End Sub
    ''' <summary>
    ''' The Short parameter type matters, because keys are stored as boxed Short values and a boxed
    ''' Integer with the same number does not equal them in the hashtable.
    ''' </summary>
    Public Function Contains(ByVal Cle As Short) As Boolean
        Return MyBase.Dictionary.Contains(Cle)
    End Function

    ''' <summary>
    ''' Returns the ID of a country whose name equals St exactly, or -10 when there is none. The key
    ''' goes through CStr and Short.Parse to come back as a Short.
    ''' </summary>
    Public Function GetIndexPays(ByVal St As String) As Short
        Dim D As DictionaryEntry
        Dim Pays As MyPay
        For Each D In MyBase.Dictionary
            Pays = CType(D.Value, MyPay)
            If Pays.Nom = St Then Return Short.Parse(CStr(D.Key))
        Next D
        Return -10
    End Function

    ''' <summary>
    ''' Returns -1 when the name exists and 0 otherwise, which are the numeric forms of True and
    ''' False in VB.
    ''' </summary>
    Public Function PaysExiste(ByVal St As String) As Short
        Dim D As DictionaryEntry
        Dim Pays As MyPay
        For Each D In MyBase.Dictionary
            Pays = CType(D.Value, MyPay)
            If Pays.Nom = St Then Return -1
        Next D
        Return 0
    End Function

    ''' <summary>
    ''' Counts upward from 2000 until it finds an unused ID. With 2000 and 2001 taken and 2002 free,
    ''' it returns 2002. IDs below 2000 are never offered.
    ''' </summary>
    Public Function GetFreeKey() As Short
        Dim I As Short = 2000
        Do Until MyBase.Dictionary.Contains(I) = False
            I += 1
        Loop
        Return I
    End Function
    ''' <summary>
    ''' Returns a new, unloaded MyPays that shares the custom MyPay objects. Their IDs are already
    ''' unique, so Add cannot collide.
    ''' </summary>
    Public Function GetCustomPays() As MyPays
        Dim Pays As New MyPays(False)
        Dim D As DictionaryEntry
        Dim P As MyPay
        For Each D In MyBase.Dictionary
            P = CType(D.Value, MyPay)
            If P.IsCustom = True Then Pays.Add(P)
        Next D
        Return Pays
    End Function

    ''' <summary>
    ''' Returns only the names, sorted by Array.Sort's default comparer. An empty table yields a
    ''' one-element array holding an empty string rather than an empty array.
    ''' </summary>
    Public Function GetSortedArray() As Object()
        Dim List As New ArrayList
        Dim D As DictionaryEntry
        Dim P As MyPay
        For Each D In MyBase.Dictionary
            P = CType(D.Value, MyPay)
            List.Add(P.Nom)
        Next D
        If List.Count > 0 Then
            Dim V() As Object = List.ToArray
            Array.Sort(V)
            Return V
        Else
            Dim V(0) As Object
            V(0) = ""
            Return V
        End If
    End Function
End Class

#End Region

End Namespace
