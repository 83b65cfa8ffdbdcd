' Dialog where the user types a rectangle's origin, width and height, and can pick a target
' projection and coordinate type. On load the two lists are filled. The OK button closes the form
' only once IsValid accepts all four fields. Callers then read the rectangle through OrigineBounds
' or the Carte properties, which parse the text again on each read, and read the chosen projection
' through Projection.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Selrazo.Carte.Symboles
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms

Namespace Formes.Transformations


Public Class BoundsCarte
    Inherits MyToolBoxStyle

    Dim IsLock As Boolean = False


    Private Sub ChoixBounds_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialisation()
    End Sub

    ''' <summary>
    ''' Fills the coordinate-type list with every name of the enumeration and preselects
    ''' longitudes/latitudes. The projection list gets a leading blank entry followed by the sorted
    ''' projection names; choosing the blank entry is how the user asks for no projection.
    ''' </summary>
    Private Sub Initialisation()
        CoordDestination.Items.Clear()
        For Each MyS As String In [Enum].GetNames(GetType(GeoProjections.IProjection.TypeCoordonnees))
            CoordDestination.Items.Add(MyS)
        Next
        CoordDestination.Text = GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES.ToString

        ProjectionDestination.Items.Clear()
        ProjectionDestination.Items.Add("")
        Dim values As Object() = GeoProjections.Declarations.Projections.GetSortedArray()
        Dim i As Integer
        For i = 0 To values.Length - 1
            ProjectionDestination.Items.Add(CType(values(i), String))
        Next i

    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsValid() Then
            ' Setting DialogResult closes a modal form; on invalid input the dialog simply stays
            ' open.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            MsgBox("Les coordonnées saisies ne sont pas valides, vérifiez.", MsgBoxStyle.Information, "Coordonnées")
        End If
    End Sub

    ''' <summary>
    ''' Commas are turned into dots first, then every dot into the culture's separator, so under a
    ''' comma culture "3,25" becomes "3.25" and then "3,25" again.
    ''' </summary>
    Private Function ToDecimal(ByVal s As String) As String
        Return s.Replace(",", ".").Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    End Function

    Private Function IsValid() As Boolean
        If APPX.Text = "" Then Return False
        If APPY.Text = "" Then Return False
        If APPW.Text = "" Then Return False
        If APPH.Text = "" Then Return False
        ' Dots and commas both become the current culture's decimal separator, so "12.5" and "12,5"
        ' both reach parsing as the same decimal value.
        If IsNumeric(ToDecimal(APPX.Text)) = False Then Return False
        If IsNumeric(ToDecimal(APPY.Text)) = False Then Return False
        If IsNumeric(ToDecimal(APPW.Text)) = False Then Return False
        If IsNumeric(ToDecimal(APPH.Text)) = False Then Return False

        Dim MyX, MyY As Double
        Dim MyW, MyH As Double

        MyX = Double.Parse(ToDecimal(APPX.Text))
        MyY = Double.Parse(ToDecimal(APPY.Text))
        MyW = Double.Parse(ToDecimal(APPW.Text))
        MyH = Double.Parse(ToDecimal(APPH.Text))

        ' Zero is tested only after narrowing to Single, so a width such as 1E-50, which is
        ' positive as a Double, becomes 0 and is still rejected.
        If MyW < 0 Or MyH < 0 Then Return False
        Dim myr As New RectangleF(CSng(MyX), CSng(MyY), CSng(MyW), CSng(MyH))
        If (myr.Width = 0 Or myr.Height = 0) Then Return False

        Return True

    End Function

    Public ReadOnly Property Projection() As GeoProjections.IProjection
        Get
            ' A blank selection, an unknown projection name, or a coordinate type that fails to
            ' parse all end in Nothing, since any exception is swallowed.
            If Not ProjectionDestination.Text = "" Then
                Try
                    Dim P As GeoProjections.IProjection = GeoProjections.Declarations.Projections.Item(ProjectionDestination.Text)
                    P.TypeCoord = [Enum].Parse(GetType(GeoProjections.IProjection.TypeCoordonnees), CoordDestination.Text)
                    Return P
                Catch ex As Exception

                End Try
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property OrigineBounds() As GeoProjections.MyRectangleF
        Get
            Return New GeoProjections.MyRectangleF(CarteX, CarteY, CarteW, CarteH)
        End Get
    End Property

    ''' <summary>
    ''' Parses on every read and throws on text that IsValid would reject, so read these only after
    ''' the dialog has returned OK.
    ''' </summary>
    Public ReadOnly Property CarteX() As Double
        Get
            Return Double.Parse(ToDecimal(APPX.Text))
        End Get
    End Property

    Public ReadOnly Property CarteY() As Double
        Get
            Return Double.Parse(ToDecimal(APPY.Text))
        End Get
    End Property

    Public ReadOnly Property CarteW() As Double
        Get
            Return Double.Parse(ToDecimal(APPW.Text))
        End Get
    End Property

    Public ReadOnly Property CarteH() As Double
        Get
            Return Double.Parse(ToDecimal(APPH.Text))
        End Get
    End Property
End Class
End Namespace
