Imports Selrazo.Utilities.Schemas

Namespace Dessin.Colors

    ''' <summary>
    ''' Colours shown by a ColorGrid. Each colour is a fill (MyBackground), so that a colour scheme
    ''' can be shown and edited with its borders.
    ''' </summary>
    Public Class MyColorCollection
        Inherits List(Of MyBackground)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Couleurs As IEnumerable(Of Color))
            For Each c As Color In Couleurs
                Add(New MyBackground(c))
            Next
        End Sub

        ''' <summary>
        ''' The colours of a scheme, in its order.
        ''' </summary>
        Public Sub New(ByVal Schema As MySchemaCouleur)
            If Schema IsNot Nothing Then AddRange(Schema)
        End Sub

        ''' <summary>
        ''' The colours of the stored colour scheme of that name (the first scheme for an unknown name).
        ''' </summary>
        Public Sub New(ByVal NomSchema As String)
            Me.New(TryCast(MySchemaCouleurs.Instance.Item(NomSchema), MySchemaCouleur))
        End Sub

    End Class

    ''' <summary>
    ''' What a point of a ColorGrid falls on: the colour and its index, or -1 between cells.
    ''' </summary>
    Public Class ColorHitTestInfo
        Public Property Color As MyBackground
        Public Property Index As Integer = -1
        Public Property Source As ColorSource = ColorSource.None
    End Class

    ''' <summary>
    ''' A colour being edited at an index of a ColorGrid; setting Cancel keeps the grid from editing it.
    ''' </summary>
    Public Class EditColorCancelEventArgs
        Inherits ComponentModel.CancelEventArgs

        Public Sub New(ByVal Color As MyBackground, ByVal ColorIndex As Integer)
            Me.Color = Color
            Me.ColorIndex = ColorIndex
        End Sub

        Public Property Color As MyBackground
        Public Property ColorIndex As Integer
    End Class

    ''' <summary>
    ''' The palettes offered by the colour toolstrip.
    ''' </summary>
    Public NotInheritable Class ColorPalettes

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The 216 web-safe colours: each of red, green and blue in steps of 51.
        ''' </summary>
        Public Shared ReadOnly Property WebSafe As MyColorCollection
            Get
                Return GetPalette(ColorPalette.WebSafe)
            End Get
        End Property

        Public Shared Function GetPalette(ByVal Palette As ColorPalette) As MyColorCollection
            Dim l As New List(Of Color)
            Select Case Palette
                Case ColorPalette.Named
                    For Each k As KnownColor In [Enum].GetValues(GetType(KnownColor))
                        Dim c As Color = Color.FromKnownColor(k)
                        If Not c.IsSystemColor AndAlso c.A = 255 Then l.Add(c)
                    Next
                Case ColorPalette.Standard, ColorPalette.Paint, ColorPalette.Office2010
                    ' The 16 basic colours, then lighter and darker rows of each.
                    Dim bases() As Color = {Color.Black, Color.Gray, Color.Maroon, Color.Red, Color.Olive, Color.Yellow, Color.Green, Color.Lime,
                                            Color.Teal, Color.Aqua, Color.Navy, Color.Blue, Color.Purple, Color.Fuchsia, Color.Silver, Color.White}
                    l.AddRange(bases)
                    If Palette <> ColorPalette.Standard Then
                        For Each c As Color In bases
                            l.Add(ControlPaint.Light(c))
                        Next
                        For Each c As Color In bases
                            l.Add(ControlPaint.Dark(c))
                        Next
                    End If
                Case ColorPalette.Standard256
                    ' 8 levels of red and green, 4 of blue.
                    For r As Integer = 0 To 7
                        For g As Integer = 0 To 7
                            For b As Integer = 0 To 3
                                l.Add(Color.FromArgb(r * 255 \ 7, g * 255 \ 7, b * 85))
                            Next
                        Next
                    Next
                Case ColorPalette.Cynorel
                    Return New MyColorCollection("Defaut")
                Case ColorPalette.None
                Case Else
                    For r As Integer = 0 To 255 Step 51
                        For g As Integer = 0 To 255 Step 51
                            For b As Integer = 0 To 255 Step 51
                                l.Add(Color.FromArgb(r, g, b))
                            Next
                        Next
                    Next
            End Select
            Return New MyColorCollection(l)
        End Function

    End Class

End Namespace
