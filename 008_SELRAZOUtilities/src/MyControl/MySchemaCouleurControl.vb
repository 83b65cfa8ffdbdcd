' Lists the colour schemes of the MySchemaCouleurs singleton in the SchCoul combo box and paints
' the backgrounds of the selected scheme as stacked rows on panel P. Choosing a scheme runs
' GetColors. It loads the scheme into mS, dims each background when IsOpacite is set and resizes P
' to fit. Painting, hovering and clicking all find rows with the same rectangle formula. A left
' click on a row raises BackClick with that row's background at its undimmed opacity.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Windows.Forms

Namespace MyControl
Public Class MySchemaCouleurControl
    Inherits System.Windows.Forms.UserControl

    Public Enum SchemaCouleurType
        Back
        Bord
        Flux
        BackEtBord
    End Enum

    ''' <summary>
    ''' Kept so the IsOpacite setter can rebuild the list with the same type; the row code never
    ''' reads it.
    ''' </summary>
    Public mType As SchemaCouleurType = SchemaCouleurType.BackEtBord
    Public mIsOpacite As Boolean = True
    ''' <summary>
    ''' Scheme currently shown; Nothing until GetColors loads one, and the mouse and paint handlers
    ''' leave early while it is.
    ''' </summary>
    Friend mS As MySchemaCouleur
    ''' <summary>
    ''' Hovered background, compared by reference when painting; moving off the rows does not clear
    ''' it, so the last hovered row stays framed.
    ''' </summary>
    Dim onS As MyBackground

    Public Event BackClick(ByVal Back As MyBackground)
    ''' <summary>
    ''' Starts True so combo box events do nothing until InitListeSchemasCouleurs has filled the
    ''' list once.
    ''' </summary>
    Dim IsLock As Boolean = True
    Public Sub New()

        Me.InitializeComponent()
        SetStyle(CType(0, ControlStyles), True)
        Me.AutoScroll = True
        ' Initialise la liste des images de la combobox
        InitListeSchemasCouleurs("Defaut", SchemaCouleurType.BackEtBord)

        ' Panel1_Paint has no Handles clause, so it is attached to P here.
        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub
    Sub New(ByVal DefautSchema As String, ByVal TypeSchema As SchemaCouleurType)

        Me.InitializeComponent()
        SetStyle(CType(0, ControlStyles), True)
        SetStyle(ControlStyles.ResizeRedraw, True)
        Me.AutoScroll = True
        ' Initialise la liste des images de la combobox
        InitListeSchemasCouleurs(DefautSchema, TypeSchema)

        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String, ByVal SchemaType As SchemaCouleurType)
        mType = SchemaType
        ' Without the shared list the method returns before clearing IsLock, so a control built
        ' then ignores selection changes.
        If MySchemaCouleurs.Instance Is Nothing Then Exit Sub
        Dim L As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim L2 As List(Of Bitmap) = MySchemaCouleurs.Instance.Images
        If Not L Is Nothing Then
            SchCoul.Initialize(L, L2, Defaut)
        End If
        IsLock = False
    End Sub

    Public Property IsOpacite() As Boolean
        Get
            Return mIsOpacite
        End Get
        Set(ByVal value As Boolean)
            mIsOpacite = value
            ' Rebuilds the list on the name currently shown; opacity already applied to the loaded
            ' rows is left as it is.
            InitListeSchemasCouleurs(SchCoul.Text, mType)
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Using frm As New Selrazo.Utilities.Formes.Proprietes.SchemaCouleurs
        frm.ShowDialog()
        ' After the modal editor closes, the list is rebuilt on the name shown in its own combo
        ' box, always with the BackEtBord type.
        InitListeSchemasCouleurs(frm.SchCoul.Text, SchemaCouleurType.BackEtBord)
        End Using
    End Sub


    Protected Sub Panel1_MouseUp(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If mS Is Nothing Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If IsOnSchema(e.X, e.Y) Then
                ' Rows are shown dimmed, so the clicked background is scaled back up by 100/30 (60
                ' returns to 200) before handlers receive it, then dimmed again.
                SetOpaciteBack(Me.GetSchema(e.X, e.Y))
                RaiseEvent BackClick(Me.GetSchema(e.X, e.Y))
                SetOpacite(Me.GetSchema(e.X, e.Y))
            End If
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If IsOnSchema(e.X, e.Y) Then
            Dim S As MyBackground = Me.GetSchema(e.X, e.Y)
            onS = S
        End If
        P.Invalidate()
    End Sub

    ' Vérifie si le curseur est sur l'image d'un schema
    Private Function IsOnSchema(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mS Is Nothing Then Return False
        For I As Integer = 0 To mS.Count - 1
            Dim r As New Rectangle(10, 5 + I * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Function GetSchema(ByVal x As Integer, ByVal y As Integer) As MyBackground
        ' Callers test IsOnSchema first, because mS is not checked for Nothing here.
        For I As Integer = 0 To mS.Count - 1
            Dim r As New Rectangle(10, 5 + I * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then
                Return mS.Item(I)
            End If
        Next
        Return Nothing
    End Function

    Private Sub SetOpacite()
        If mS Is Nothing Then Exit Sub
        If Me.IsOpacite Then
            For I As Integer = 0 To mS.Count - 1
                ' Scales to 30 percent with CInt rounding, e.g. 200 becomes 60.
                mS.Item(I).Interieur.Opacite = CInt(mS.Item(I).Interieur.Opacite * 30 / 100)
                mS.Item(I).Bord.Opacite = CInt(mS.Item(I).Bord.Opacite * 30 / 100)
            Next
        End If
    End Sub
    Private Sub SetOpacite(ByVal S As MyBackground)
        If Me.IsOpacite Then
            S.Interieur.Opacite = CInt(S.Interieur.Opacite * 30 / 100)
            S.Bord.Opacite = CInt(S.Bord.Opacite * 30 / 100)
        End If
    End Sub

    Private Sub SetOpaciteBack(ByVal S As MyBackground)
        If Me.IsOpacite Then
            S.Interieur.Opacite = CInt(S.Interieur.Opacite * 100 / 30)
            S.Bord.Opacite = CInt(S.Bord.Opacite * 100 / 30)
        End If
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()
    End Sub

    Private Sub SchCoul_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchCoul.MouseWheel
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()
    End Sub

    Public Sub GetColors()
        ' An empty name leaves mS and the panel unchanged.
        If SchCoul.Text <> "" Then
            mS = MySchemaCouleurs.Instance.Item(SchCoul.Text)
            If Not mS Is Nothing Then
                For I As Integer = 0 To mS.Count - 1
                    Me.SetOpacite(mS.Item(I))
                Next
            Else
                ' An unknown name gives an empty scheme, so sizing and painting still work.
                mS = New MySchemaCouleur()
            End If
            ' Fits every row plus 5-pixel margins, e.g. 3 rows give 5 + 75 + 5 = 85; AutoScroll
            ' lets the control scroll when this is taller than the control.
            P.Height = 5 + mS.Count * 25 + 5
            Me.Invalidate(True)
        End If
    End Sub

    ''' <summary>
    ''' One row per colour of the scheme, at the same rectangles IsOnSchema tests, the hovered one
    ''' framed.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mS Is Nothing Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        For I As Integer = 0 To mS.Count - 1
            Dim r As New Rectangle(10, 5 + I * 25, Me.Width - 50, 20)
            Using gp As New Drawing2D.GraphicsPath
                gp.AddRectangle(r)
                mS.Item(I).Draw(e.Graphics, gp, True)
            End Using
            If mS.Item(I) Is onS Then
                ' The frame is drawn 2 pixels outside the row so it does not cover the painted
                ' background.
                r.Inflate(2, 2)
                e.Graphics.DrawRectangle(Pens.Navy, r)
            End If
        Next
    End Sub
End Class
End Namespace
