' Keeps a map's background image layers as a list of MyImage and gives each one, on Add, the first
' free "IMAGES DE FOND n" name. SetXML rebuilds the list from Image child nodes and GetXML writes
' it back under an Images element, while SetXMLStyle only restyles images already in the list.
' Lookup, existence tests and removal match names without regard to case. Geometry changes,
' parent-map assignment, hit tests and disposal are passed on to each image in turn.
Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Xml
Imports System.Xml.XPath

Imports Selrazo.Config
Imports Selrazo.Carte.Base

Namespace Couches.Images
    ''' <summary>
    ''' Liste de Couches
    ''' </summary>
    <Serializable()>
    Public Class MyImages
        Inherits System.Collections.Generic.List(Of MyImage)
        Implements ICloneable, IDisposable

        ''' <summary>
        ''' Parent map, excluded from serialization; SetParentCarte passes it to every image, and
        ''' Remove uses its dock manager.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public oC As Base.Divers.ICarte

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Clears the list, then adds one MyImage per Image child of the current node; because Add
        ''' renames each image, any layer name read by MyImage.SetXML is replaced.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)

            Me.Clear()
            Dim It2 As XPathNodeIterator = It.Current.Select("Image")
            Do While It2.MoveNext()
                Dim oImage As New MyImage
                oImage.SetXML(It2)
                Me.Add(oImage)
            Loop

        End Sub

        ''' <summary>
        ''' A l'importation d'un style, les images lues dans le flux XML remplacent les set de styles existants
        ''' </summary>
        Public Sub SetXMLStyle(ByVal It As XPathNodeIterator)

            ' XML nodes are matched to existing images by position. Extra nodes are ignored, and
            ' images past the last node copy properties from the previous image, which may itself
            ' have just been restyled. With an empty list nothing changes.
            Dim It2 As XPathNodeIterator = It.Current.Select("Image")
            Dim oImage As MyImage
            For i As Integer = 0 To Me.Count - 1
                oImage = Me(i)
                If It2.MoveNext Then
                    oImage.SetXMLStyle(It2)
                Else
                    If i > 0 Then
                        oImage.GetProprietesFrom(Me(i - 1))
                    End If
                End If
            Next i

        End Sub

        ''' <summary>
        ''' IsHeader prepends an XML declaration and a blank line; an empty list writes no Images
        ''' element, so the result is only the header or an empty string.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim s As New System.Text.StringBuilder
            Dim start As String = ""

            For i As Integer = 1 To niveau
                start &= vbTab
            Next
            Dim startin As String = start & vbTab
            '<IMAGE Calque="IMAGES DE FOND" Fichier="C:\beg.bmp" X="0" Y="-136" Width="639" Height="679" Echelle="1" 
            'Rapport="L,L" Origine="H,G" Visible="False" />
            If IsHeader Then
                s.Append("<?xml version='1.0' encoding='UTF-8'?>")
                s.Append(vbCrLf)
                s.Append(vbCrLf)
            End If
            If Me.Count > 0 Then
                MyXML.SetBaliseOuvre(s, niveau, "Images")
                For i As Integer = 0 To Me.Count - 1
                    Dim oImage As MyImage
                    oImage = Me(i)
                    s.Append(oImage.GetXML(False, niveau + 1))
                Next i
                MyXML.SetBaliseFerme(s, niveau, "Images")
            End If
            Return s.ToString

        End Function


        ''' <summary>
        ''' Get returns the first image whose name matches, ignoring case, or Nothing; Set replaces
        ''' every matching image and does nothing when none matches.
        ''' </summary>
        Default Public Overloads Property item(ByVal Calque As String) As MyImage
            Get
                For Each MyLayer As MyImage In Me
                    If MyLayer.Calque.ToUpper = Calque.ToUpper Then
                        Return MyLayer
                    End If
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyImage)
                For i As Integer = 0 To Me.Count - 1
                    If Me(i).Calque.ToUpper = Calque.ToUpper Then
                        Me(i) = Value
                    End If
                Next
            End Set
        End Property


        ''' <summary>
        ''' Overwrites the incoming image's Calque, so any name given by the caller is not kept.
        ''' </summary>
        Public Overloads Sub Add(ByVal Lig As MyImage)
            Lig.Calque = GetFreeCalque()
            MyBase.Add(Lig)
        End Sub


        Public Overloads Function CalqueExiste(ByVal Calque As String) As Boolean
            For Each MyLayer As MyImage In Me
                If MyLayer.Calque.ToUpper = Calque.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function


        ''' <summary>
        ''' Counts up from 1 until a name is unused: with "IMAGES DE FOND 1" and "IMAGES DE FOND 2"
        ''' present it returns "IMAGES DE FOND 3". Gaps are reused, so after 1 is removed the next
        ''' name is 1 again.
        ''' </summary>
        Friend Function GetFreeCalque() As String
            Dim i As Integer = 1
            Do While CalqueExiste("IMAGES DE FOND " & i.ToString)
                i += 1
            Loop
            Return "IMAGES DE FOND " & i.ToString
        End Function


        ''' <summary>
        ''' Unknown names are ignored; otherwise the layer is removed from the map's dock manager
        ''' when a map is set, then only the first matching image is dropped.
        ''' </summary>
        Public Overloads Sub Remove(ByVal Calque As String)
            If CalqueExiste(Calque) = False Then Exit Sub

            If Not oC Is Nothing Then oC.DockManager.Remove(Calque)
            For i As Integer = 0 To Me.Count - 1
                Dim MyLayer As MyImage = Me(i)
                If Calque.ToUpper = MyLayer.Calque.ToUpper Then
                    MyBase.Remove(MyLayer)
                    Exit For
                End If
            Next

        End Sub


        Public Function ChangeRapport(ByVal R As Single)
            For Each MyLayer As MyImage In Me
                MyLayer.ChangeRapport(R)
            Next
        End Function


        Public Sub Translate(ByVal x As Single, ByVal y As Single)
            For Each MyLayer As MyImage In Me
                MyLayer.Translate(x, y)
            Next
        End Sub

        ''' <summary>
        ''' Scales position and size by R: R 0.5 turns X 200 and Width 80 into 100 and 40.
        ''' </summary>
        Public Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
            For i As Integer = 0 To Me.Count - 1
                Dim oImage As MyImage = Me(i)
                oImage.X = oImage.X * R
                oImage.Y = oImage.Y * R
                oImage.Width = oImage.Width * R
                oImage.Height = oImage.Height * R
            Next
        End Sub

        Public Sub SetParentCarte(ByVal Cs As Base.Divers.ICarte)
            oC = Cs
            For Each MyLayer As MyImage In Me
                MyLayer.oC = oC
            Next
        End Sub

        ''' <summary>
        ''' Returns True at the first image that contains the point; when none does, the function
        ''' ends without Return and yields False.
        ''' </summary>
        Public Function IsOnImage(ByVal x As Integer, ByVal y As Integer) As Boolean
            For Each oImage As MyImage In Me
                If oImage.IsOnImage(x, y) Then Return True
            Next
        End Function

        ''' <summary>
        ''' Returns the first image under the point in list order, or Nothing.
        ''' </summary>
        Public Function GetImage(ByVal x As Integer, ByVal y As Integer) As MyImage
            For Each oImage As MyImage In Me
                If oImage.IsOnImage(x, y) Then Return oImage
            Next
        End Function


        ''' <summary>
        ''' Copies go through Add, so the clones are renamed "IMAGES DE FOND 1", 2 and so on in list
        ''' order rather than keeping their source names; the new list's oC stays unset.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim R As New MyImages
            For Each oImg As MyImage In Me
                R.Add(oImg.Clone)
            Next
            Return R
        End Function

        Public Sub Dispose() Implements System.IDisposable.Dispose
            For Each LayerObj As MyImage In Me
                LayerObj.Dispose()
                LayerObj = Nothing
            Next
        End Sub


    End Class
End Namespace
