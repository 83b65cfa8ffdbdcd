Imports System.Drawing

Namespace Dessin
Public Class MyBackgrounds : Inherits MyInstanceFactory

    ''' <summary>
    ''' Instance unique de la classe MyBackgrounds,
    ''' implémentation du modèle Singleton.
    ''' </summary>
    Private Shared mInstance As MyBackgrounds

    ''' <summary>
    ''' Récupère l'instance unique de la classe et init l'objet
    ''' s'il est null.
    ''' </summary>
    Public Shared ReadOnly Property Instance As MyInstanceFactory
        Get
            'Si l'objet est null, on instancie
            If mInstance Is Nothing Then
                ' Load runs only on first access; later reads return the same loaded object.
                mInstance = New MyBackgrounds()

                ' chargement de la config
                mInstance.Load()

            End If

            Return mInstance
        End Get

    End Property

    ''' <summary>
    ''' Reloads the Puce, SchemaCouleurs, SchemaPuces and Texte catalogues through the shared
    ''' factory.
    ''' </summary>
    Public Overrides Sub ReloadDependencies()
        MyInstanceFactory.Instance(TypeXMLObject.Puce).Load()
        MyInstanceFactory.Instance(TypeXMLObject.SchemaCouleurs).Load()
        MyInstanceFactory.Instance(TypeXMLObject.SchemaPuces).Load()
        MyInstanceFactory.Instance(TypeXMLObject.Texte).Load()
    End Sub

    Public Overrides ReadOnly Property TypeObject() As TypeXMLObject
        Get
            Return TypeXMLObject.Background
        End Get
    End Property

    Public Overrides ReadOnly Property Root As String
        Get
            Return "Backgrounds"
        End Get
    End Property

    Public Overrides ReadOnly Property Navigation() As String
        Get
            Return "Backgrounds/Background"
        End Get
    End Property

    Public Overrides ReadOnly Property Fichier() As String
        Get
            Return "Backgrounds"
        End Get
    End Property



    Public Overrides Function GetListe(ByVal Reinit As Boolean) As List(Of String)
        ' Previews are rebuilt only when Reinit is true; otherwise the previous Images list is
        ' kept as is.
        If Reinit Then
            'raz list
            Images = New List(Of Bitmap)
            'cree image de base pour representer background
            Dim gr As New Drawing2D.GraphicsPath()
            ' Every background is previewed with the same 36x12 rectangle, inset 6 pixels in a
            ' 48x24 bitmap.
            gr.AddRectangle(New Rectangle(6, 6, 36, 12))

            ' création de la liste 
            For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
                Dim b As Bitmap = New Bitmap(48, 24)
                Dim g As Graphics = Graphics.FromImage(b)
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                kvp.Value.Draw(g, gr, True) ' HD pour liste images
                g.Dispose()
                ' One bitmap per entry, added in the order the entries are enumerated.
                Images.Add(b)
            Next
            gr.Dispose()
        End If


        Return ToStrings()

    End Function

    Public Function ToListBackgrounds() As List(Of MyBackground)
        Dim listeBgs As New List(Of MyBackground)
        For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me
            ' Every entry must be a MyBackground, or the cast throws InvalidCastException.
            listeBgs.Add(CType(CObj(kvp.Value), MyBackground))
        Next
        Return listeBgs

    End Function

End Class


End Namespace
