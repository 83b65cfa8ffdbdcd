' Border catalogue loaded from the "Bords" file, one entry per Bords/Bord node, exposed as a
' lazily created shared instance. Besides the naming properties the base factory reads, it builds
' preview images for a list and can reload a set of related factories on request.
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports System.Xml.XPath
Namespace Dessin
    Public Class MyBords
        Inherits MyInstanceFactory

#Region "Properties"

        Private Shared mInstance As MyBords

#End Region

        ''' <summary>
        ''' The first access creates the instance and calls Load once, and every later access
        ''' returns that same object.
        ''' </summary>
        Public Shared Shadows ReadOnly Property Instance As MyInstanceFactory
            Get
                If mInstance Is Nothing Then
                    mInstance = New MyBords
                    mInstance.Load()
                End If
                Return mInstance
            End Get
        End Property


        ''' <summary>
        ''' Reloads six other factories, each fetched through MyInstanceFactory.Instance, one after
        ''' another in the order listed.
        ''' </summary>
        Public Overrides Sub ReloadDependencies()
            MyInstanceFactory.Instance(TypeXMLObject.Background).Load()
            MyInstanceFactory.Instance(TypeXMLObject.Puce).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaCouleurs).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaPuces).Load()
            MyInstanceFactory.Instance(TypeXMLObject.SchemaBords).Load()
            MyInstanceFactory.Instance(TypeXMLObject.Texte).Load()
        End Sub


        Public Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return TypeXMLObject.Bords
            End Get
        End Property

        Public Overrides ReadOnly Property Root As String
            Get
                Return "Bords"
            End Get
        End Property

        Public Overrides ReadOnly Property Navigation As String
            Get
                Return "Bords/Bord"
            End Get
        End Property


        Public Overrides ReadOnly Property Fichier() As String
            Get
                Return "Bords"
            End Get
        End Property

        ''' <summary>
        ''' One 48x24 preview per border, a line across the middle, in enumeration order; rebuilt only when Reinit is True.
        ''' </summary>
        Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
            ' With Reinit False, the Images list from the last rebuild is kept and only the
            ' strings are recomputed.
            If Reinit Then
                Images = New List(Of Bitmap)
                For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                    Dim img As New Bitmap(48, 24)
                    Dim g As Graphics = Graphics.FromImage(img)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    ' Draws each border from x 4 to 44 at y 12, leaving a 4-pixel margin at each
                    ' end of the 48-pixel-wide image.
                    kvp.Value.ToBord.DrawLine(g, 4, 12, 44, 12)
                    g.Dispose()
                    Images.Add(img)
                Next
            End If
            Return ToStrings()
        End Function
    End Class
End Namespace
