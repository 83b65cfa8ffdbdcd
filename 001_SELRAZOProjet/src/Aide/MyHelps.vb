' Builds a collection of help entries from an XML document embedded in the running assembly, keyed
' by tool name. The constructor triggers the load. SetXML turns each Outil element under the
' Outils root into a MyHelp and stores it under its nom attribute. Calling
' ImporteAideFromRessource again on a filled collection reaches keys already present, which
' Dictionary.Add rejects.
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.XPath
Imports System.Reflection

Namespace Aide
Public Class MyHelps
    Inherits DictionaryBase

#Region "Constructeurs"
    Public Sub New()
        ImporteAideFromRessource()
    End Sub
#End Region

#Region "Proprietes"
    Default Friend Property Item(ByVal Key As String) As MyHelp
        Get
            ' A key that is absent yields Nothing rather than an error.
            Return DirectCast(Dictionary(Key), MyHelp)
        End Get
        Set(ByVal Value As MyHelp)
            Dictionary(Key) = Value
        End Set
    End Property
#End Region

#Region "Methodes"
    Public Overloads Sub Add(ByVal Cle As String, ByVal Value As MyHelp)
        ' Throws if the key already exists; use the indexer to overwrite an entry.
        Dictionary.Add(Cle, Value)
    End Sub
    Public Overloads Sub Remove(ByVal Cle As String)
        If Dictionary.Contains(Cle) Then Dictionary.Remove(Cle)
    End Sub
    Public Overloads Function Contains(ByVal key As String) As Boolean
        Return Dictionary.Contains(key)
    End Function
    Public Sub ImporteAideFromRessource()
        SetXML()
    End Sub
    Private Sub SetXML()
        Dim asm As [Assembly] = [Assembly].GetExecutingAssembly()
        Dim ni As XPathNodeIterator, n As XPathNavigator, H As MyHelp
        Dim str As String
        Dim doc As New XPathDocument(asm.GetManifestResourceStream("Selrazo.Projet.AideOutils.xml"))

        n = doc.CreateNavigator
        ni = n.Select("/Outils/Outil")

        While ni.MoveNext()
            Dim n2 As XPathNodeIterator, n3 As XPathNavigator
            str = ni.Current.GetAttribute("nom", "")
            H = New MyHelp
            H.mNom = str
            n3 = ni.Current
            n2 = n3.Select("Titre")
            n2.MoveNext()
            H.mTitre = n2.Current.Value
            n2 = n3.Select("Description")
            While n2.MoveNext()
                ' Every Description child is appended with a trailing newline, so two paragraphs A
                ' and B give A, newline, B, newline.
                H.mDescription &= n2.Current.Value & ControlChars.NewLine
            End While
            n2 = n3.Select("LiensIN")
            n2.MoveNext()
            H.mLienIN = n2.Current.Value
            n2 = n3.Select("LiensOUT")
            n2.MoveNext()
            H.mLienOUT = n2.Current.Value
            Me.Add(str, H)
        End While

    End Sub
#End Region

End Class
End Namespace
