''' <summary>
''' A transparent control that edits X and Y minimum and maximum bounds as four text fields, exposed
''' as Single properties. Each getter returns 0 when its text won't convert. IsValid checks only
''' that all four fields are filled, so a filled but non-numeric field still reads as 0. Clear
''' empties every field.
''' </summary>
Public Class MinMax
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez à l'intérieur de New() les instructions d'initialisation nécessaires.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' Needs the transparent-background style set on the line above, because without it
        ' assigning a transparent back colour raises an exception.
        Me.BackColor = Color.Transparent
    End Sub

    Public Property XMin() As Single
        Get
            ' CSng parses using the current culture, so empty text or "abc" throws and falls
            ' through to the 0 below.
            Try
                Return CSng(MinX.Text)
            Catch ex As System.Exception

            End Try
            Return 0
        End Get
        Set(ByVal value As Single)
            ' ToString also uses the current culture, so CSng in the getter reads the text back.
            MinX.Text = value.ToString
        End Set
    End Property
    Public Property YMin() As Single
        Get
            Try
                Return CSng(MinY.Text)
            Catch ex As System.Exception

            End Try
            Return 0
        End Get
        Set(ByVal value As Single)
            MinY.Text = value.ToString
        End Set
    End Property
    Public Property XMax() As Single
        Get
            Try
                Return CSng(MaxX.Text)
            Catch ex As System.Exception

            End Try
            Return 0
        End Get
        Set(ByVal value As Single)
            MaxX.Text = value.ToString
        End Set
    End Property
    Public Property YMax() As Single
        Get
            Try
                Return CSng(MaxY.Text)
            Catch ex As System.Exception

            End Try
            Return 0
        End Get
        Set(ByVal value As Single)
            MaxY.Text = value.ToString
        End Set
    End Property
    Public Function IsValid() As Boolean
        ' Text made only of spaces still counts as filled.
        If MinX.Text <> "" And MinY.Text <> "" And MaxX.Text <> "" And MaxY.Text <> "" Then Return True
        Return False
    End Function
    Public Sub Clear()
        MinX.Text = ""
        MinY.Text = ""
        MaxX.Text = ""
        MaxY.Text = ""
    End Sub
End Class
