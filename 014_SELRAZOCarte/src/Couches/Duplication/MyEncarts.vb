' Keeps a map's list of insets, each found by a layer name of the form ENCART n, which the list
' assigns itself, or by its label; both lookups ignore case. SetXML rebuilds the list from Encart
' nodes. SetXMLStyle then applies style nodes to the items already there, matched by position.
' GetXML writes the items back under an Encarts element. The map set by SetParentCarte is passed
' to each item, and Remove uses it to drop an inset's layer from the map's dock manager.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities
Imports Selrazo.Config.MyXML
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Serialisation
Imports System.Xml.XPath
Imports System.Text

Namespace Couches.Duplication


    ''' <summary>
    ''' Collection de surimpression
    ''' </summary>
    <Serializable()> Public Class MyEncarts
        Inherits List(Of MyEncart)
        Implements ICloneable
        Implements IDisposable
        Implements System.Runtime.Serialization.ISerializable

        ''' <summary>
        ''' Map the list belongs to. Add and Clone do not set it, so items added later, and any
        ''' clone, need SetParentCarte again.
        ''' </summary>
        <NonSerialized()>
        <Base.NonSerialisable()>
        Public oC As ICarte

        Public Sub New()
        End Sub

        ''' <summary>
        ''' An XML with no Encart node leaves the list empty. Each item goes through Add, which
        ''' replaces its name with a fresh one, so items become ENCART 1, ENCART 2 and so on, in
        ''' node order.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Me.Clear()
            Dim enf As XPathNodeIterator = It.Current.Select("Encart")
            While enf.MoveNext
                Dim tmp As New MyEncart
                tmp.SetXML(enf)
                Me.Add(tmp)
            End While
        End Sub

        ''' <summary>
        ''' Adds no item. With three items and one node, item 0 takes the node, and items 1 and 2
        ''' each copy the item before them, so both end up like item 0. Extra nodes are ignored, and
        ''' item 0 without a node is left as it is.
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)
            Dim enf As XPathNodeIterator = It.Current.Select("Encart")
            For t As Integer = 0 To Count - 1
                Dim tmp As MyEncart = Me.Item(t)
                If enf.MoveNext Then
                    tmp.SetXMLStyle(enf)
                Else
                    If t > 0 Then
                        tmp.GetProprietesFrom(Me.Item(t - 1))
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' An empty list writes no Encarts element, so the result is either the XML declaration and
        ''' two line breaks (when IsHeader) or an empty string. Items are written one level deeper
        ''' than niveau.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim x As New StringBuilder
            Dim curniv As String = ""
            For n As Integer = 1 To niveau
                curniv &= vbTab
            Next
            Dim curniv1 As String = curniv & vbTab
            If IsHeader Then
                x.Append("<?xml version='1.0' encoding='UTF-8'?>")
                x.Append(vbCrLf)
                x.Append(vbCrLf)
            End If

            If Count > 0 Then
                SetBaliseOuvre(x, niveau, "Encarts")
                For t As Integer = 0 To Count - 1
                    Dim tmp As MyEncart = Me.Item(t)
                    x.Append(tmp.GetXML(False, niveau + 1))
                Next
                SetBaliseFerme(x, niveau, "Encarts")
            End If
            Return x.ToString
        End Function

        ''' <summary>
        ''' The getter returns the first match or Nothing. The setter replaces every matching item
        ''' and does nothing when none matches.
        ''' </summary>
        Default Public Overloads Property Item(ByVal Calque As String) As MyEncart
            Get
                For Each ctmp As MyEncart In Me
                    If ctmp.Calque.ToUpper = Calque.ToUpper Then Return ctmp
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyEncart)
                For i As Integer = 0 To Me.Count - 1
                    If MyBase.Item(i).Calque.ToUpper = Calque.ToUpper Then MyBase.Item(i) = Value
                Next

            End Set
        End Property

        Public Property ItemByLibelle(ByVal Libelle As String) As MyEncart
            Get
                For Each ctmp As MyEncart In Me
                    If ctmp.mLibelle.ToUpper = Libelle.ToUpper Then Return ctmp
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyEncart)
                For i As Integer = 0 To Me.Count - 1
                    If MyBase.Item(i).mLibelle.ToUpper = Libelle.ToUpper Then MyBase.Item(i) = Value
                Next

            End Set
        End Property

        ''' <summary>
        ''' Overrides the caller's name with the first free ENCART n, so names stay unique as long
        ''' as items come in through this method.
        ''' </summary>
        Public Overloads Sub Add(ByVal Lig As MyEncart)
            Lig.Calque = GetFreeCalque()
            MyBase.Add(Lig)
        End Sub

        ''' <summary>
        ''' An unknown name does nothing. Otherwise the layer leaves the map's dock manager first,
        ''' then the first item with that name leaves the list.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Calque As String)
            If CalqueExiste(Calque) Then
                If Me.oC IsNot Nothing Then
                    Me.oC.DockManager.Remove(Calque)
                End If
                For i As Integer = 0 To Me.Count - 1
                    Dim cEnc As MyEncart = Me.Item(i)

                    If Calque.ToUpper = cEnc.Calque.ToUpper Then
                        MyBase.Remove(cEnc)
                        Exit For
                    End If
                Next
            End If
        End Sub


        Public Sub SetParentCarte(ByVal Cs As ICarte)
            oC = Cs
            For Each SablesCurrentLayer As MyEncart In Me
                SablesCurrentLayer.oC = oC
            Next

        End Sub

        Public Function CalqueExiste(ByVal Calque As String) As Boolean
            For Each Element As MyEncart In Me
                If Element.Calque.ToUpper = Calque.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function LibelleExiste(ByVal Libelle As String) As Boolean
            For Each Element As MyEncart In Me
                If Element.mLibelle.ToUpper = Libelle.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function


        ''' <summary>
        ''' Counts up from 1 until a name is unused. With ENCART 1 and ENCART 3 present it returns
        ''' ENCART 2, so gaps left by Remove are filled first.
        ''' </summary>
        Friend Function GetFreeCalque() As String
            Dim NewIndexTime As Integer = 1
            Do While CalqueExiste("ENCART " & NewIndexTime.ToString)
                NewIndexTime += 1
            Loop
            Return "ENCART " & NewIndexTime.ToString
        End Function

        ''' <summary>
        ''' Tests pixel coordinates against each item's screen bounds. GetEncart uses the same test
        ''' and returns the first hit in list order.
        ''' </summary>
        Public Function IsOnEncart(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).ScreenBounds.Contains(CDbl(x), CDbl(y)) Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetEncart(ByVal x As Integer, ByVal y As Integer) As MyEncart
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).ScreenBounds.Contains(CDbl(x), CDbl(y)) Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies go through Add, so they are renamed from ENCART 1 up. A list holding ENCART 2 and
        ''' ENCART 5 clones to ENCART 1 and ENCART 2.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim tmpList As New MyEncarts
            For i As Integer = 0 To Me.Count - 1
                tmpList.Add(DirectCast(Me.Item(i).Clone, MyEncart))
            Next
            Return tmpList
        End Function

#Region "Destruction"
        ''' <summary>
        ''' Only empties the list; the items themselves are not disposed here.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Clear()
        End Sub
#End Region

#Region "Sérialisation"
        ''' <summary>
        ''' Fills the list through MySerialiseur, with MyEncart as the element type. GetObjectData
        ''' writes it through the same helper with the same flags.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyEncart), True, False)
        End Sub

        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyEncart), True, False)
        End Sub
#End Region

    End Class
End Namespace
