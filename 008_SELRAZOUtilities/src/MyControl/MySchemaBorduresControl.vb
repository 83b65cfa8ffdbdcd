' Shows a combo box of named border schemas, each with a preview image, and keeps the chosen
' schema in mS so panel P can draw its bords as stacked rows. Choosing an entry loads the schema
' through GetColors. GetColors dims every bord when IsOpacite is set and sizes P to fit the rows.
' Mouse handlers map a point to a row using the same 25-pixel grid that sizes P. IsLock keeps
' selection events from loading anything until the list has been filled once.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.Schemas
Imports SELRAZO.Utilities.Formes.Proprietes
Imports SELRAZO.Utilities.Dessin
Imports Microsoft.VisualBasic.CompilerServices
Imports SELRAZO.Windows.Forms

Namespace MyControl
Public Class MySchemaBorduresControl

    ''' <summary>
    ''' When True, each bord loaded into mS has its Opacite scaled to 30 percent; setting it through
    ''' IsOpacite rebuilds the list.
    ''' </summary>
    Public mIsOpacite As Boolean = True

#Region "Variables"
    ''' <summary>
    ''' Stays Nothing until GetColors runs; after that it is never Nothing, because a failed Open is
    ''' replaced by an empty set.
    ''' </summary>
    Friend mS As MySchemaBordures
    ''' <summary>
    ''' Row last found under the mouse by P_MouseMove.
    ''' </summary>
    Private onS As MySchemaBordure
#End Region

#Region "evenement"
    Public Event BordClick(ByVal Bord As MyBordReseau)
#End Region

#Region "initialisation"
    Public Sub New()
        InitializeComponent()

        Me.SetStyle(CType(0, ControlStyles), True)
        Me.AutoScroll = True
        InitListeSchemasCouleurs("Defaut")
        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub

    Public Sub New(ByVal DefautSchema As String)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        Me.SetStyle(CType(0, ControlStyles), True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.AutoScroll = True
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        InitListeSchemasCouleurs(DefautSchema)
        AddHandler P.Paint, AddressOf Panel1_Paint
    End Sub
    ''' <summary>
    ''' Starts True so selection events raised while the list is first filled load no schema;
    ''' cleared at the end of InitListeSchemasCouleurs.
    ''' </summary>
    Dim IsLock As Boolean = True


    Public Sub InitListeSchemasCouleurs(ByVal Defaut As String)
        Dim sch As ArrayList = MySchemaBordures.GetListe(False)
        Dim schImg As ArrayList = MySchemaBordures.ImageListeImages
        Dim schLIST As New ImageList
        Dim B As System.Drawing.Bitmap
        ' The first preview image fixes the ImageList size and the item height, so the schema
        ' image list must not be empty.
        B = schImg(0)

        schLIST.ImageSize = B.Size
        schLIST.ColorDepth = ColorDepth.Depth32Bit
        Dim oldLIST As ImageList = SchCoul.ImageList
        ' The new list is attached before the old one is disposed, so the combo box never points
        ' at a disposed ImageList.
        SchCoul.ImageList = schLIST
        If oldLIST IsNot Nothing AndAlso oldLIST IsNot schLIST Then oldLIST.Dispose()
        SchCoul.ItemHeight = B.Height

        SchCoul.Items.Clear()

        Dim j As Integer
        For J = 0 To sch.Count - 1
            ' Image index J matches item index J, so each entry shows its own preview.
            schLIST.Images.Add(schImg(J))
            SchCoul.Items.Add(New SELRAZO.Windows.Forms.MyComboBoxItem(sch(J), J))
        Next
        IsLock = False
        ' VB treats an empty string as equal to Nothing, so an empty default leaves the selection
        ' unset. Otherwise matching text selects the schema, which can then load through
        ' SchCoul_SelectedIndexChanged now that IsLock is False.
        If Defaut <> Nothing Then SchCoul.Text = Defaut

    End Sub

    Public Property IsOpacite() As Boolean
        Get
            Return Me.mIsOpacite
        End Get
        Set(ByVal Value As Boolean)
            Me.mIsOpacite = Value
            ' Rebuilding with the current name reselects it, so the schema can be reloaded under
            ' the new dimming setting.
            InitListeSchemasCouleurs(SchCoul.Text)
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim SB As New SchemaBordures
        SB.ShowDialog()
        ' The dialog's current name is read before Dispose and reselected here, so choices made in
        ' the dialog carry over.
        Me.InitListeSchemasCouleurs(SB.SchCoul.Text)
        SB.Dispose()
    End Sub


    Protected Sub Panel1_MouseUp(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If mS Is Nothing Then Return
        Select Case e.Button
            Case MouseButtons.Left
                If IsOnSchema(e.X, e.Y) Then
                    ' SetOpaciteBack undoes the 30 percent scaling so BordClick listeners see the
                    ' full value, then SetOpacite dims it again. For example, 60 becomes 18 on
                    ' load, is 60 during the event and is 18 afterwards.
                    Me.SetOpaciteBack(GetSchema(e.X, e.Y))
                    RaiseEvent BordClick(GetSchema(e.X, e.Y).mBord)
                    Me.SetOpacite(GetSchema(e.X, e.Y))
                End If
        End Select

    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        'Invalider le schema sur lequel on se trouve pour le surligner
        If IsOnSchema(e.X, e.Y) Then
            Dim S As MySchemaBordure = GetSchema(e.X, e.Y)
            onS = S
        End If
        ' P is repainted on every move, even off a row.
        P.Invalidate()
    End Sub

    Private Function IsOnSchema(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mS Is Nothing Then Return False

        For J = 0 To mS.Count - 1
            ' Row J spans y from 5+J*25 to 24+J*25, leaving a 5-pixel gap. For y = 32, J = 1 gives
            ' 30 to 49, so the point hits the second row.
            Dim r As New Rectangle(10, 5 + J * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns Nothing for a point between rows, so callers check IsOnSchema first; mS must not be
    ''' Nothing.
    ''' </summary>
    Private Function GetSchema(ByVal x As Integer, ByVal y As Integer) As MySchemaBordure
        For J = 0 To mS.Count - 1
            Dim r As New Rectangle(10, 5 + J * 25, Me.Width - 50, 20)
            If r.Contains(x, y) Then Return mS(J)
        Next
        Return Nothing
    End Function

    Private Sub SetOpacite()
        If mS Is Nothing Then Return
        If IsOpacite Then
            For J = 0 To mS.Count - 1
                mS(J).mBord.Opacite = mS(J).mBord.Opacite * 30 / 100
            Next
        End If

    End Sub
    Private Sub SetOpacite(ByVal S As MySchemaBordure)
        If IsOpacite Then
            S.mBord.Opacite = S.mBord.Opacite * 30 / 100
        End If
    End Sub
    Private Sub SetOpaciteBack(ByVal S As MySchemaBordure)
        If IsOpacite Then
            ' Multiplying by 100/30 restores a value that SetOpacite scaled by 30/100.
            S.mBord.Opacite = S.mBord.Opacite * 100 / 30
        End If
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        If IsLock Then Return
        GetColors()
        Panel1.Invalidate()
    End Sub

    Private Sub SchCoul_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SchCoul.MouseWheel
        If IsLock Then Return
        GetColors()
        Panel1.Invalidate()
    End Sub


    Public Sub GetColors()
        ' An empty name loads nothing and leaves mS and P as they were.
        If SchCoul.Text = "" Then Return
        mS = MySchemaBordures.Open(SchCoul.Text)
        If mS IsNot Nothing Then
            'Opacite
            For J = 0 To mS.Count - 1
                ' Each freshly opened bord is dimmed once here, so changing IsOpacite only affects
                ' schemas loaded afterwards.
                Me.SetOpacite(mS(J))
            Next
        Else
            mS = New MySchemaBordures
        End If
        ' Matches the row grid of IsOnSchema plus a 5-pixel bottom margin; three schemas give 5 +
        ' 75 + 5 = 85 pixels.
        Me.P.Height = 5 + mS.Count * 25 + 5
        ' Passing True also repaints child controls, so P redraws with the new rows.
        Me.Invalidate(True)
    End Sub
#End Region


End Class
End Namespace
