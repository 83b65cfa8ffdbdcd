' Lists the borders of a named scheme as rows on panel P and raises BordClick for a clicked
' border. Scheme names and images from MySchemaBords.Instance fill SchCoul, and GetColors loads
' the chosen scheme into mS and sizes P to fit its rows. IsOnSchema, GetSchema and the paint
' handler compute the same row rectangles, so hit testing matches what is drawn. When IsOpacite is
' on, each loaded border's Opacite is scaled to 30 percent, and a clicked border is scaled back up
' while BordClick runs, then dimmed again.
Namespace MyControl

Partial Public Class MySchemaBordControl
    Inherits System.Windows.Forms.UserControl


    Public mIsOpacite As Boolean = True
    ''' <summary>
    ''' Stays Nothing until GetColors runs, which is why the mouse and paint handlers check it
    ''' first.
    ''' </summary>
    Friend mS As Selrazo.Utilities.Schemas.MySchemaBord
    ''' <summary>
    ''' The border under the pointer, compared by reference when painting to decide which row gets a
    ''' frame.
    ''' </summary>
    Dim onS As Selrazo.Utilities.Dessin.MyBord

    Public Event BordClick(ByVal Bord As Selrazo.Utilities.Dessin.MyBord)

    Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' A zero flag value turns on no style.
        SetStyle(CType(0, System.Windows.Forms.ControlStyles), True)
        AutoScroll = True 's'il y a

        ' Initial Schema Couleur
        InitListeSchemasCouleurs("Defaut")

        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub
    Sub New(ByVal DefautSchema As String)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        SetStyle(CType(0, System.Windows.Forms.ControlStyles), True)
        ' Unlike the parameterless constructor, this one also repaints on resize.
        SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)
        AutoScroll = True 's'il y a

        ' Initial Schema Couleur
        InitListeSchemasCouleurs(DefautSchema)

        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub

    ''' <summary>
    ''' Clearing IsLock here lets SchCoul events reach GetColors once the first fill has finished.
    ''' </summary>
    Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim Schemas As List(Of String) = Selrazo.Utilities.Schemas.MySchemaBords.Instance.ToStrings
        Dim Images As List(Of Bitmap) = Selrazo.Utilities.Schemas.MySchemaBords.Instance.Images
        SchCoul.Initialize(Schemas, Images, Defaut)

        IsLock = False
    End Sub

    Public Property IsOpacite() As Boolean
        Get
            Return mIsOpacite
        End Get
        Set(ByVal value As Boolean)
            mIsOpacite = value
            ' Rebuilds the list, keeping the name currently shown in SchCoul as the default.
            InitListeSchemasCouleurs(SchCoul.Text)
        End Set
    End Property

    ''' <summary>
    ''' Opens the scheme dialog modally, then refills the list using the name selected in the
    ''' dialog's own list, and disposes the dialog.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sch As New Selrazo.Utilities.Formes.Proprietes.SchemaBordures
        sch.ShowDialog()

        ' refresh

        InitListeSchemasCouleurs(sch.SchCoul.Text)
        sch.Dispose()

    End Sub


    Protected Sub Panel1_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp

        If mS Is Nothing Then Exit Sub

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If IsOnSchema(e.X, e.Y) Then
                ' Multiplying by 100/30 undoes the 30 percent scaling, so handlers see the full
                ' value (30 becomes 100), and SetOpacite dims it again afterwards.
                SetOpaciteBack(GetSchema(e.X, e.Y))
                RaiseEvent BordClick(GetSchema(e.X, e.Y))
                SetOpacite(GetSchema(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove

        ' Outside every row onS keeps the last hovered border, yet P is still repainted on each
        ' move.
        If IsOnSchema(e.X, e.Y) Then
            Dim S As Selrazo.Utilities.Dessin.MyBord = GetSchema(e.X, e.Y)
            onS = S
        End If
        P.Invalidate()
    End Sub

    Private Function IsOnSchema(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mS Is Nothing Then Return False
        For I As Integer = 0 To mS.Count - 1
            Dim R As Rectangle = New Rectangle(10, 5 + I * 25, Width - 50, 20)
            If R.Contains(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function GetSchema(ByVal x As Integer, ByVal y As Integer) As Selrazo.Utilities.Dessin.MyBord
        For I As Integer = 0 To mS.Count - 1
            Dim R As Rectangle = New Rectangle(10, 5 + I * 25, Width - 50, 20)
            If R.Contains(x, y) Then
                Return mS(I)
            End If
        Next
        Return Nothing
    End Function

    Private Sub SetOpacite()
        If mS Is Nothing Then Exit Sub
        If IsOpacite Then
            For I As Integer = 0 To mS.Count - 1
                ' Each border is cut to 30 percent of its value, so 200 becomes 60.
                mS(I).Opacite = Math.Round(mS(I).Opacite * 30 / 100)
            Next
        End If
    End Sub
    Private Sub SetOpacite(ByVal S As Selrazo.Utilities.Dessin.MyBord)
        If IsOpacite Then S.Opacite = Math.Round(S.Opacite * 30 / 100)
    End Sub

    Private Sub SetOpaciteBack(ByVal S As Selrazo.Utilities.Dessin.MyBord)
        If IsOpacite Then S.Opacite = Math.Round(S.Opacite * 100 / 30)
    End Sub


    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ' IsLock drops events that fire before the first list fill completes.
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()

    End Sub
    Private Sub SchCoul_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchCoul.MouseWheel
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()
    End Sub

    ''' <summary>
    ''' Empty text does nothing; a name with no scheme gives an empty one, so P is 10 pixels high,
    ''' while 3 borders give 5+75+5 = 85.
    ''' </summary>
    Public Sub GetColors()

        If Not SchCoul.Text = "" Then

            mS = Selrazo.Utilities.Schemas.MySchemaBords.Instance(SchCoul.Text)
            If mS IsNot Nothing Then
                For I As Integer = 0 To mS.Count - 1
                    SetOpacite(mS(I))
                Next
            Else
                mS = New Utilities.Schemas.MySchemaBord
            End If

            P.Height = 5 + mS.Count * 25 + 5
            Invalidate(True)
        End If
    End Sub

    ''' <summary>
    ''' Starts True so that SchCoul events raised during construction are ignored.
    ''' </summary>
    Dim IsLock As Boolean = True

    ''' <summary>
    ''' One row per border of the scheme, a line across the rectangle IsOnSchema tests, the hovered
    ''' one framed.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mS Is Nothing Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For I As Integer = 0 To mS.Count - 1
            Dim R As New Rectangle(10, 5 + I * 25, Width - 50, 20)
            ' The line runs along each row's vertical middle, which is 10 pixels below the row's
            ' top.
            mS.Item(I).DrawLine(e.Graphics, R.Left, R.Top + R.Height / 2, R.Right, R.Top + R.Height / 2)
            If mS.Item(I) Is onS Then
                ' Growing the rectangle by 2 pixels places the frame just outside the row.
                R.Inflate(2, 2)
                e.Graphics.DrawRectangle(Pens.Navy, R)
            End If
        Next
    End Sub
End Class

End Namespace
