' Keeps a single, lazily created collection of MyBorne entries, held as the base factory's
' key/value pairs, and draws a small label image for each one. Instance creates and loads the
' collection on first access and returns the same object afterwards. The overridden properties
' identify it as the Bornes type, with its entries under Bornes/Borne. GetListe rebuilds the
' images only on request and always returns the base ToStrings list.
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports System.Xml.XPath

Namespace Dessin

    Public Class MyBornes : Inherits MyInstanceFactory

        Private Shared mInstance As MyBornes


        ''' <summary>
        ''' Shadows the base Instance so that callers of MyBornes get this collection; Load runs
        ''' only in the call that creates it.
        ''' </summary>
        Public Shared Shadows ReadOnly Property Instance() As MyInstanceFactory
            Get

                If mInstance Is Nothing Then

                    'Instance unique de la classe MyBornes
                    'Créée une seule fois
                    mInstance = New MyBornes
                    mInstance.Load()

                End If

                Return mInstance

            End Get
        End Property


        Public Overloads Overrides Sub ReloadDependencies()

        End Sub

        Public Overloads Overrides ReadOnly Property TypeObject() As MyInstanceFactory.TypeXMLObject
            Get
                Return MyInstanceFactory.TypeXMLObject.Bornes
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property Root() As String
            Get
                Return "Bornes"
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property Navigation() As String
            Get
                Return "Bornes/Borne"
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property Fichier() As String
            Get
                Return "Bornes"
            End Get
        End Property

        ''' <summary>
        ''' With Reinit set, replaces Images with one 64 by 16 bitmap per entry, in enumeration
        ''' order. Each bitmap is a grey box labelled with the entry's Count minus one, so an entry
        ''' whose Count is 4 shows "3 items". Without Reinit, the previous Images are kept.
        ''' </summary>
        Public Overloads Overrides Function GetListe(ByVal Reinit As Boolean) As Generic.List(Of String)

            If Reinit Then

                Dim sf As New StringFormat
                Dim f As Font

                sf.LineAlignment = StringAlignment.Center
                sf.Alignment = StringAlignment.Center
                f = New Font("Arial", 8, FontStyle.Regular)
                Images = New List(Of Bitmap)

                For Each kvp As KeyValuePair(Of String, MyXMLObjectFactory) In Me

                    Dim eName As String = CType(kvp.Value, MyBorne).Count - 1 & " items"
                    Dim Img As New Bitmap(64, 16)
                    Dim GrxImage As Graphics = Graphics.FromImage(Img)
                    GrxImage.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

                    GrxImage.FillRectangle(Brushes.LightGray, New Rectangle(1, 1, 62, 14))
                    GrxImage.DrawRectangle(Pens.Gray, New Rectangle(1, 1, 62, 14))

                    GrxImage.DrawString(eName, f, Brushes.SteelBlue, New RectangleF(1, 1, 62, 14), sf)
                    ' The Graphics is released for each bitmap, and the shared font and format
                    ' once after the loop; the bitmaps themselves stay alive in Images.
                    GrxImage.Dispose()

                    Images.Add(Img)


                Next

                sf.Dispose()
                f.Dispose()

            End If

            Return Me.ToStrings

        End Function

    End Class

End Namespace
