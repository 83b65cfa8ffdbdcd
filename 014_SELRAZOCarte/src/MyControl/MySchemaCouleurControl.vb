' Lets the user pick a named colour scheme from the SchCoul list and shows its colours as a column
' of swatches in the scrolling panel P. InitListeSchemasCouleurs fills the list from
' MySchemaCouleurs.Instance and unlocks the handlers. A later selection makes GetColors copy the
' chosen scheme into mS, dim each entry and resize P, which is then painted from mS. Mouse moves
' record the hovered entry in onS, and a left click raises BackClick with the clicked entry.
' IsOnSchema, GetSchema and the paint handler share one row layout, so a change to it must be made
' in all three.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Graphics
Imports Selrazo.Utilities.Schemas

Namespace MyControl
Partial Public Class MySchemaCouleurControl

    ''' <summary>
    ''' Leaves the list empty and the control locked, so choices in SchCoul have no effect until
    ''' InitListeSchemasCouleurs is called.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.UserPaint Or _
            ControlStyles.ResizeRedraw, True)
        Me.AutoScroll = True
        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub

    Public Shadows Event BackClick(ByVal Back As Selrazo.Utilities.Dessin.MyBackground)
    Public mType As SchemaCouleurType = SchemaCouleurType.BackEtBord
    ''' <summary>
    ''' Dimmed copy of the selected scheme; it stays Nothing until the first GetColors, and until
    ''' then the mouse and paint handlers do nothing.
    ''' </summary>
    Private mS As MySchemaCouleur
    ''' <summary>
    ''' Entry last hovered; it is kept when the mouse leaves the swatches, so its frame stays drawn.
    ''' </summary>
    Private onS As MyBackground

    Public Sub New(ByVal DefautSchema As String, ByVal TypeSchema As SchemaCouleurType)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or _
            ControlStyles.DoubleBuffer Or _
            ControlStyles.UserPaint Or _
            ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.AutoScroll = True
        InitListeSchemasCouleurs(DefautSchema, TypeSchema)
        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub

    Public Enum SchemaCouleurType
        Back = 0
        Bord = 1
        Flux = 2
        BackEtBord = 3
    End Enum

    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String, ByVal SchemaType As SchemaCouleurType)
        mType = SchemaType
        Dim bds As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        SchCoul.Items.Clear()
        For i As Integer = 0 To bds.Count - 1
            SchCoul.Items.Add(bds(i))
        Next i
        ' Unlocked before the default text is applied, so a selection change it causes runs
        ' GetColors.
        IsLock = False

        ' Nothing compares equal to an empty string here, so both leave the current text as it is.
        If Defaut <> Nothing Then SchCoul.Text = Defaut
    End Sub

    Protected Sub Panel1_MouseUp(ByVal Sender As Object, ByVal e As MouseEventArgs) Handles P.MouseUp
        If mS Is Nothing Then Exit Sub
        If e.Button = MouseButtons.Left AndAlso IsOnSchema(e.X, e.Y) Then
            ' The clicked entry is doubled back to undimmed opacity while BackClick runs, then
            ' halved again, so handlers see the scheme's own values and the swatch stays dimmed;
            ' for example 40 becomes 80 for the event and 40 after.
            SetOpaciteBack(GetSchema(e.X, e.Y))
            RaiseEvent BackClick(GetSchema(e.X, e.Y))
            SetOpacite(GetSchema(e.X, e.Y))
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If IsOnSchema(e.X, e.Y) Then
            Dim Back As MyBackground = GetSchema(e.X, e.Y)
            onS = Back
        End If
        P.Invalidate()
    End Sub

    Private Function IsOnSchema(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mS Is Nothing Then Exit Function
        For i As Integer = 0 To mS.Count - 1
            ' Row i spans y from 5 + 25i to 24 + 25i, leaving 5-pixel gaps; for i = 2 that is y 55
            ' to 74, with x from 10 to Width - 41.
            Dim r As Rectangle = New Rectangle(10, 5 + i * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then Return True
        Next
        Return False
    End Function
    Private Function GetSchema(ByVal x As Integer, ByVal y As Integer) As MyBackground
        For i As Integer = 0 To mS.Count - 1
            Dim r As Rectangle = New Rectangle(10, 5 + i * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then Return mS(i)
        Next
        Return Nothing
    End Function

    Private Sub SetOpacite()
        If mS Is Nothing Then Exit Sub
        For i As Integer = 0 To mS.Count - 1
            mS(i).Interieur.Opacite = mS(i).Interieur.Opacite * 50 / 100
            mS(i).Bord.Opacite = mS(i).Bord.Opacite * 50 / 100
        Next
    End Sub
    Private Sub SetOpacite(ByVal S As MyBackground)
        S.Interieur.Opacite = S.Interieur.Opacite * 50 / 100
        S.Bord.Opacite = S.Bord.Opacite * 50 / 100
    End Sub
    Private Sub SetOpaciteBack(ByVal S As MyBackground)
        S.Interieur.Opacite = S.Interieur.Opacite * 100 / 50
        S.Bord.Opacite = S.Bord.Opacite * 100 / 50
    End Sub

    Event SelectedTextChanged(ByVal Text As String)
    Private IsLock As Boolean = True
    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()
        RaiseEvent SelectedTextChanged(SchCoul.Text)
    End Sub

    Private Sub SchCoul_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.TextChanged
        ' Raises the event as soon as the text matches a known scheme name, even while locked,
        ' without reloading the swatches.
        If MySchemaCouleurs.Instance.ContainsKey(SchCoul.Text) Then RaiseEvent SelectedTextChanged(SchCoul.Text)
    End Sub

    Private Sub SchCoul_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchCoul.MouseWheel
        If IsLock Then Exit Sub
        GetColors()
        Panel1.Invalidate()
    End Sub

    Public Sub GetColors()
        If SchCoul.Text <> "" Then
            Dim msc As MySchemaCouleur = CType(MySchemaCouleurs.Instance.Item(SchCoul.Text), MySchemaCouleur)
            If Not msc Is Nothing Then
                mS = CType(msc.Clone(), MySchemaCouleur)
                For i As Integer = 0 To mS.Count - 1
                    ' Each entry of the new copy is drawn at half its opacity, for example 80
                    ' becomes 40.
                    Call SetOpacite(mS(i))
                Next
            Else
                ' When the lookup gives Nothing, an empty scheme is shown and P shrinks to 10
                ' pixels.
                mS = New MySchemaCouleur
            End If
            ' Fits every row plus 5-pixel margins: 3 entries give 5 + 75 + 5 = 85 pixels, and
            ' AutoScroll lets a taller panel scroll.
            P.Height = 5 + mS.Count * 25 + 5
            Me.Invalidate(True)
        End If
    End Sub

    ''' <summary>
    ''' Draws each colour of the scheme in the row IsOnSchema tests for it; the swatch last
    ''' hovered is framed.
    ''' </summary>
    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If mS Is Nothing Then Exit Sub
        For i As Integer = 0 To mS.Count - 1
            Dim r As New Rectangle(10, 5 + i * 25, Me.Width - 50, 20)
            Using gp As New Drawing2D.GraphicsPath
                gp.AddRectangle(r)
                mS(i).Draw(e.Graphics, gp, True)
            End Using
            ' Is compares references, so the frame appears only when onS is an entry of the
            ' current mS.
            If mS(i) Is onS Then e.Graphics.DrawRectangle(Pens.Navy, Rectangle.Inflate(r, 2, 2))
        Next
    End Sub

#Region " Opacité "

#End Region

End Class
End Namespace
