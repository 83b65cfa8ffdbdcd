' Shows a drop-down of named color schemes with preview images and, below it, a panel listing the
' chosen scheme's entries as 20-pixel rows spaced 25 pixels apart. Picking a name loads the scheme
' through GetColors, which can dim each entry's back and border opacity to 30% and sizes the panel
' to fit. A left click on a row briefly restores that entry's full opacity, raises BackClick with
' its background, then dims it again.
Namespace MyControl
Partial Public Class MySchemaCouleursControl
   Public Enum SchemaCouleurType
      Back
      Bord
      Flux
      BackEtBord
   End Enum

   Public mType As SchemaCouleurType = SchemaCouleurType.BackEtBord
   Public mIsOpacite As Boolean = True

   Friend mS As Schemas.MySchemaCouleurs
   Dim onS As Schemas.MySchemaCouleur
   Public Event BackClick(ByVal Back As Dessin.MyPathBackground)
   ''' <summary>
   ''' Keeps the combo handlers from loading colors while the first list is cleared and refilled;
   ''' only InitListeSchemasCouleurs clears it.
   ''' </summary>
   Dim IsLock As Boolean = True

   Public Sub New()

      ' Cet appel est requis par le concepteur.
      InitializeComponent()

      ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
      Me.SetStyle(CType(0, ControlStyles), True)
      AutoScroll = True
      InitListeSchemasCouleurs("Defaut", SchemaCouleurType.BackEtBord)

      AddHandler P.Paint, AddressOf Panel1_Paint
   End Sub

   Sub New(ByVal DefautSchema As String, ByVal TypeSchema As SchemaCouleurType)

      ' Cet appel est requis par le concepteur.
      InitializeComponent()

      ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
      Me.SetStyle(CType(0, ControlStyles), True)
      ' Unlike the parameterless constructor, this one also repaints the whole control on resize.
      Me.SetStyle(ControlStyles.ResizeRedraw, True)
      AutoScroll = True
      InitListeSchemasCouleurs(DefautSchema, TypeSchema)

      AddHandler P.Paint, AddressOf Panel1_Paint
   End Sub

   Public Sub InitListeSchemasCouleurs(ByVal Defaut As String, ByVal SchemaType As SchemaCouleurType)
      mType = SchemaType

      ' Titles and preview images are paired by index, so there must be at least one image per
      ' title, and at least one for the size lookup.
      Dim titres As ArrayList = SELRAZO.Utilities.Schemas.MySchemaCouleurs.GetListe(False)
      Dim Images As ArrayList = SELRAZO.Utilities.Schemas.MySchemaCouleurs.ImageListeImages
      Dim IL As New ImageList
      IL.ImageSize = DirectCast(Images.Item(0), Bitmap).Size
      IL.ColorDepth = ColorDepth.Depth32Bit
      Dim OldIL As ImageList = SchCoul.ImageList
      SchCoul.ImageList = IL
      ' The new list is attached before the old one is freed, so the combo never refers to a
      ' disposed list.
      If OldIL IsNot Nothing AndAlso OldIL IsNot IL Then OldIL.Dispose()
      SchCoul.ItemHeight = DirectCast(Images.Item(0), Bitmap).Height
      SchCoul.Items.Clear()
      Dim i As Integer
      For i = 0 To titres.Count - 1
         IL.Images.Add(Images(i))
         SchCoul.Items.Add(New SELRAZO.Windows.Forms.MyComboBoxItem(CStr(titres.Item(i)), i))
      Next
      IsLock = False
      ' Once the lock is off, setting Text selects the matching item and so runs GetColors; a
      ' missing or empty name leaves nothing selected.
      If Defaut <> Nothing Then SchCoul.Text = Defaut
   End Sub

   Public Property IsOpacite() As Boolean
      Get
         Return mIsOpacite
      End Get
      Set(ByVal value As Boolean)
         mIsOpacite = value
         ' Reselects the current name so the scheme is reloaded under the new dimming setting.
         InitListeSchemasCouleurs(SchCoul.Text, mType)
      End Set
   End Property

   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      Dim Categorie As New SELRAZO.Utilities.Formes.Proprietes.SchemaCouleurs
      Categorie.ShowDialog()
      ' The dialog may have changed schemes, so the list is rebuilt around the name chosen there.
      InitListeSchemasCouleurs(Categorie.SchCoul.Text, SchemaCouleurType.BackEtBord)
      Categorie.Dispose()
   End Sub

   Protected Sub Panel1_MouseUp(ByVal Sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
      If mS Is Nothing Then Exit Sub
      If e.Button = MouseButtons.Left Then
         If IsOnSchema(e.X, e.Y) Then
            ' Opacity is restored before the event and dimmed again after it, so handlers see
            ' full-strength values while the list keeps drawing dimmed ones.
            SetOpaciteBack(GetSchema(e.X, e.Y))
            RaiseEvent BackClick(GetSchema(e.X, e.Y).mBack)
            SetOpacite(GetSchema(e.X, e.Y))
         End If
      End If
   End Sub

   Private Sub P_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
      If IsOnSchema(e.X, e.Y) Then
         Dim S As Schemas.MySchemaCouleur = GetSchema(e.X, e.Y)
         onS = S
      End If
      ' The panel redraws on every move, and onS keeps the last hovered entry when the pointer is
      ' between or beyond rows.
      P.Invalidate()
   End Sub

   Private Function IsOnSchema(ByVal x As Integer, ByVal y As Integer) As Boolean
      If mS Is Nothing Then Return False
      Dim i As Integer
      For i = 0 To mS.Count - 1
         ' Row i covers y from 5+i*25 to 24+i*25. For example, y=57 hits row 2 (55 to 74), while
         ' y=52 falls in the gap after row 1 and matches nothing.
         Dim r As New Rectangle(10, 5 + i * 25, Width - 50, 20)
         If r.Contains(x, y) Then
            Return True
         End If
      Next
      Return False
   End Function

   ''' <summary>
   ''' Callers test IsOnSchema first, because this returns Nothing off the rows and expects mS to be
   ''' set.
   ''' </summary>
   Private Function GetSchema(ByVal x As Integer, ByVal y As Integer) As Schemas.MySchemaCouleur
      Dim i As Integer
      For i = 0 To mS.Count - 1
         Dim r As New Rectangle(10, 5 + i * 25, Width - 50, 20)
         If r.Contains(x, y) Then
            Return mS(i)
         End If
      Next
      Return Nothing
   End Function

   Private Sub SetOpacite()
      If mS Is Nothing Then Exit Sub
      If IsOpacite Then
         Dim i As Integer
         For i = 0 To mS.Count - 1
            ' With rounding, an opacity of 255 becomes 76 here.
            mS(i).mBack.Back.Opacite = CInt(mS(i).mBack.Back.Opacite * 30 / 100)
            mS(i).mBack.Bord.Opacite = CInt(mS(i).mBack.Bord.Opacite * 30 / 100)
         Next i
      End If
   End Sub
   Private Sub SetOpacite(ByVal S As Schemas.MySchemaCouleur)
      If IsOpacite Then
         ' SetOpaciteBack multiplies by 100/30 to undo this, e.g. 50 becomes 15, then 50 again.
         S.mBack.Back.Opacite *= 30 / 100
         S.mBack.Bord.Opacite *= 30 / 100
      End If
   End Sub
   Private Sub SetOpaciteBack(ByVal S As Schemas.MySchemaCouleur)
      If IsOpacite Then
         S.mBack.Back.Opacite *= 100 / 30
         S.mBack.Bord.Opacite *= 100 / 30
      End If
   End Sub

   Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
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
      ' An empty name loads nothing and keeps the current scheme.
      If SchCoul.Text <> "" Then
         mS = SELRAZO.Utilities.Schemas.MySchemaCouleurs.Open(SchCoul.Text)
         If mS IsNot Nothing Then
            Dim i As Integer
            For i = 0 To mS.Count - 1
               SetOpacite(mS(i))
            Next
         Else
            ' A name that cannot be opened gives an empty scheme, so the panel shrinks to its 10
            ' pixels of margin.
            mS = New SELRAZO.Utilities.Schemas.MySchemaCouleurs
         End If
         ' Height is a 5-pixel top margin, 25 per entry and 5 more, e.g. 4 entries give 110.
         P.Height = 5 + mS.Count * 25 + 5
         Invalidate(True)
      End If
   End Sub
End Class
End Namespace
