' Stores named string parameters in a dictionary whose keys are uppercased by Add, Remove and
' Contains. The user can edit them in a dialog, and they can be rendered as %Let lines.
' SetProprietes replaces the whole content with the dialog's result only when it is confirmed.
' Clone and the serialization pair copy the entries as stored.
Imports System.Xml.Serialization
Imports System.Collections
Imports SELRAZO.Config.Serialisation

Namespace Dico
<Serializable()> Public Class MyParametres
    Inherits DictionaryBase
    Implements Runtime.Serialization.ISerializable, ICloneable

#Region "Constructeurs"
    Public Sub New()
    End Sub
#End Region

#Region "Proprietes"
    ''' <summary>
    ''' Unlike Add, Remove and Contains, the indexer uses the key as given, so it must get the
    ''' uppercase form to reach entries added through Add.
    ''' </summary>
    Friend Default Property Item(ByVal Key As String) As String
        Get
            Return CStr(Dictionary(Key))
        End Get
        Set(ByVal Value As String)
            Dictionary(Key) = Value
        End Set
    End Property
#End Region

#Region "Fonctionalites"
    Public Overloads Sub Add(ByVal Cle As String, ByVal Value As String)
        Dictionary.Add(Cle.ToUpper, Value)
    End Sub
    Public Overloads Sub Remove(ByVal Cle As String)
        If Dictionary.Contains(Cle.ToUpper) Then
            Dictionary.Remove(Cle.ToUpper)
        End If
    End Sub
    Public Overloads Function Contains(ByVal key As String) As Boolean
        Return Dictionary.Contains(key.ToUpper)
    End Function
    Public Sub SetProprietes()
        Dim Prop As New Formes.Parametres(Me)
        Dim P As DictionaryEntry
        If Prop.ShowDialog = DialogResult.OK Then
            ' Entries are cleared only after OK and rebuilt through Add, so returned keys are
            ' uppercased. Two keys that differ only in case make Add throw.
            Me.Dictionary.Clear()
            For Each P In Prop.mParams
                Me.Add(P.Key, P.Value)
            Next
        End If
        Prop.Close()
    End Sub

    Public Function GetSyntaxe() As String
        Dim s As String = "", P As DictionaryEntry
        For Each P In Dictionary
            ' Each entry gives one line: key SEUIL with value 10 becomes "%Let SEUIL = 10 ;".
            s += "%Let " + P.Key + " = " + P.Value + " ;" + ControlChars.NewLine
        Next
        Return s
    End Function
#End Region

#Region "Serialisation"
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(String), False, True)
    End Sub
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(String), False, True)
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim D As New MyParametres, p As DictionaryEntry
        For Each p In Dictionary
            D.Dictionary.Add(p.Key, p.Value)
        Next
        Return D
    End Function
#End Region
End Class
End Namespace
