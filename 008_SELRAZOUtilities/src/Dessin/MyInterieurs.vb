' Registry of fill presets, the MyInterieur objects that MyFleche and MyPuce hold. It is created
' and loaded once on first use, from the "Backs" file under the "Backs/Back" path.
' ReloadDependencies reloads six other registries that are reached through
' MyInstanceFactory.Instance. GetListe can redraw one 48x24 swatch per preset for lists of
' choices.
Imports System.Xml.XPath
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Dessin
    Public Class MyInterieurs
        Inherits MyInstanceFactory
        Private Shared mInstance As MyInterieurs
        Public Shared Shadows ReadOnly Property Instance() As MyInstanceFactory
            Get
                ' The first access creates and loads the registry; later accesses reuse it.
                If mInstance Is Nothing Then
                    mInstance = New MyInterieurs
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property
        Public Overrides Sub ReloadDependencies()
            ' Reloads the Fleche, Background, Puce, SchemaCouleurs, SchemaPuces and Texte
            ' registries, in that order.
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Fleche).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Background).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Puce).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.SchemaCouleurs).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.SchemaPuces).Load()
            MyInstanceFactory.Instance(MyInstanceFactory.TypeXMLObject.Texte).Load()
        End Sub
        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Interieur
            End Get
        End Property
        Public Overrides ReadOnly Property Root() As String
            Get
                Return "Backs"
            End Get
        End Property
        Public Overrides ReadOnly Property Navigation() As String
            Get
                ' Back is also the element name MyFleche.SetXMLBulk reads for an arrow's fill.
                Return "Backs/Back"
            End Get
        End Property
        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "Backs"
            End Get
        End Property
        Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            ' Swatches are rebuilt only when Reinit is True; otherwise Images is left as it was.
            ' Each swatch is the preset's DrawRectangle over the whole 48x24 bitmap, antialiased.
            If Reinit Then
                Images = New List(Of Bitmap)
                For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                    Dim img As New Bitmap(48, 24) 'taille image
                    Dim g As Graphics = Graphics.FromImage(img)
                    g.SmoothingMode = SmoothingMode.AntiAlias
                    kvp.Value.ToInterieur.DrawRectangle(g, New RectangleF(0, 0, 48, 24))
                    g.Dispose()
                    Images.Add(img) 'List(Of Bitmap)
                Next
            End If
            Return ToStrings()
        End Function
    End Class
End Namespace
