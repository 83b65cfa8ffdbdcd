' Shows one column of a grid drawn in a PictureBox. It keeps the column's header settings, its
' cells and a cached bitmap of its header. Setting height, first line or font on the column passes
' the value on to the cells. CalculeBoundsCells and GetHeightTitre size the header from its text
' and from the widest cell. ReDraw caches the header image, which Draw paints when the column is
' in view. DrawSelected paints a selected header straight onto the grid with the gradient
' reversed. Modif holds one pending edit and writes it either as a script statement or as a table
' statement.
Imports System.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config.Symboles

''' <summary>
''' A column of the grid: one variable, its cells and its header, sized and drawn on the PictureBox
''' it was given.
''' </summary>
Public Class Colonne
  Implements IDisposable

  ''' <summary>
  ''' The columns this column belongs to; GetIndiceColonne finds this column's position among them.
  ''' </summary>
  Public Cols As Colonnes

  Private mCells As Cellules
  ''' <summary>
  ''' PictureBox the grid is drawn on: it gives the Graphics used to measure text and the width used
  ''' by IsDrawable.
  ''' </summary>
  Private mP As PictureBox
  ''' <summary>
  ''' Cached header image built by ReDraw. Draw rebuilds it only while it is Nothing.
  ''' </summary>
  Private mBMP As Bitmap

  ''' <summary>
  ''' Header rectangle in grid coordinates, set by ReDraw and used for drawing and hit testing.
  ''' </summary>
  Private mRect As Rectangle
  ''' <summary>
  ''' Scroll offset compared with mLeft in IsDrawable.
  ''' </summary>
  Private mOffSet As Int16
  Private mF As Font

  Private mNom, mFormat, mLabel As String

  Private mWidth, mLeft, mHeight As Int16
  ''' <summary>
  ''' Upper limit on header width and the wrap width for label text, used only when the label is
  ''' shown.
  ''' </summary>
  Private mMaxWidth As Integer

  ''' <summary>
  ''' mIsLabel chooses whether the header shows the label or the variable name.
  ''' </summary>
  Private mIsSelected, mIsLabel As Boolean
  ''' <summary>
  ''' These flags choose the header icon, tested in DrawIcone's fixed order: ID, origin,
  ''' destination, value, circle radius.
  ''' </summary>
  Private mIsID As Boolean = False
  Private mIsIDORI As Boolean = False
  Private mIsIDDEST As Boolean = False
  Private mIsValeur As Boolean = False
  Private mIsRayonCercle As Boolean = False

  ''' <summary>
  ''' Number of the first visible line, passed on to the cells.
  ''' </summary>
  Private mPremiereLigne As Integer

  Private mSelectedCell As Cellule


#Region "Couleurs de la colonne ....."
  'Couleur de base
  Private mTitreColor As Color

  'Couleur de titre quand elle est sélectionnée
  Private mTitreColorSel As Color

  'Gradient de couleur 1
  Private mDegrade1 As Color

  'Gradient de couleur 2
  Private mDegrade2 As Color

  'Couleur du bord
  Private mBord As Color

  'Couleur du bord quand c'est sélectionné
  Private mBordSel As Color

#End Region

  ''' <summary>
  ''' Takes its name and format from the variable. When V.Label compares equal to Nothing, which in
  ''' VB string comparison also holds for an empty label, the label falls back to the name.
  ''' </summary>
  Public Sub New(ByVal Cols As Colonnes, ByVal V As MyVariable, ByVal P As PictureBox)
    Me.Cols = Cols
    ' Cells are created owned by this column, so each cell can reach its column.
    mCells = New Cellules(Me)
    mVar = V
    mP = P
    mNom = V.Nom
    mFormat = V.mFormat
    If V.Label = Nothing Then
      mLabel = V.Nom
    Else
      mLabel = V.Label
    End If

  End Sub

  Public Property Nom() As String
    Get
      Return mNom
    End Get
    Set(ByVal Value As String)
      mNom = Value
    End Set
  End Property
  Public Property Forma() As String
    Get
      Return mFormat
    End Get
    Set(ByVal Value As String)
      mFormat = Value
    End Set
  End Property
  Public Property Label() As String
    Get
      Return mLabel
    End Get
    Set(ByVal Value As String)
      mLabel = Value
    End Set
  End Property

  Public Property Rect() As Rectangle
    Get
      Return mRect
    End Get
    Set(ByVal Value As Rectangle)
      mRect = Value
    End Set
  End Property
  Public Property cells() As Cellules
    Get
      Return mCells
    End Get
    Set(ByVal Value As Cellules)
      mCells = Value
    End Set
  End Property
  ''' <summary>
  ''' Indexer that hands the line number straight to the cell collection.
  ''' </summary>
  Default Public ReadOnly Property Item(ByVal NumLigne As Integer) As Cellule
    Get
      Return mCells(NumLigne)
    End Get
  End Property
  Public Property Width() As Integer
    Get
      Return mWidth
    End Get
    Set(ByVal Value As Integer)
      mWidth = Value
    End Set
  End Property
  Public Property MaxWidth() As Integer
    Get
      Return mMaxWidth
    End Get
    Set(ByVal Value As Integer)
      mMaxWidth = Value
    End Set
  End Property
  Public Property OffSet() As Int16
    Get
      Return mOffSet
    End Get
    Set(ByVal Value As Int16)
      mOffSet = Value
    End Set
  End Property
  Public Property Left() As Int16
    Get
      Return mLeft
    End Get
    Set(ByVal Value As Int16)
      mLeft = Value
    End Set
  End Property
  ''' <summary>
  ''' Height of the header. Setting it also moves the cells' top, so the first cell starts right
  ''' below the header.
  ''' </summary>
  Public Property Height() As Int16
    Get
      Return mHeight
    End Get
    Set(ByVal Value As Int16)
      mHeight = Value
      ChangeTopCells()
    End Set
  End Property
  Public Property IsSelected() As Boolean
    Get
      Return mIsSelected
    End Get
    Set(ByVal Value As Boolean)
      mIsSelected = Value
    End Set
  End Property
  Public Property IsLabel() As Boolean
    Get
      Return mIsLabel
    End Get
    Set(ByVal Value As Boolean)
      If Value <> mIsLabel Then
        mIsLabel = Value
      End If
    End Set
  End Property
  Public Property IsID() As Boolean
    Get
      Return mIsID
    End Get
    Set(ByVal Value As Boolean)
      mIsID = Value
    End Set
  End Property
  Public Property IsRayonCercle() As Boolean
    Get
      Return mIsRayonCercle
    End Get
    Set(ByVal Value As Boolean)
      mIsRayonCercle = Value
    End Set
  End Property
  Public Property IsIDORI() As Boolean
    Get
      Return mIsIDORI
    End Get
    Set(ByVal Value As Boolean)
      mIsIDORI = Value
    End Set
  End Property
  Public Property IsIDDEST() As Boolean
    Get
      Return mIsIDDEST
    End Get
    Set(ByVal Value As Boolean)
      mIsIDDEST = Value
    End Set
  End Property
  Public Property IsValeur() As Boolean
    Get
      Return mIsValeur
    End Get
    Set(ByVal Value As Boolean)
      mIsValeur = Value
    End Set
  End Property
  Public Property SelectedCell() As Cellule
    Get
      Return mSelectedCell
    End Get
    Set(ByVal Value As Cellule)
      mSelectedCell = Value
    End Set
  End Property
  ''' <summary>
  ''' Setting the first visible line also tells the cell collection, so the cells show lines from
  ''' that number on.
  ''' </summary>
  Public Property PremiereLigne() As Integer
    Get
      Return mPremiereLigne
    End Get
    Set(ByVal Value As Integer)
      mPremiereLigne = Value
      mCells.ChangeLigne(Value)
    End Set
  End Property

  ''' <summary>
  ''' Setting the font pushes it to every existing cell, so header and cells stay in the same
  ''' typeface.
  ''' </summary>
  Public Property Font() As Font
    Get
      Return mF
    End Get
    Set(ByVal Value As Font)
      mF = Value
      'Rafraichit la police des cellules dans la colonne
      For Each C As Cellule In mCells
        C.Font = mF
      Next
    End Set
  End Property
  Public Property CouleurTitre() As Color
    Get
      Return mTitreColor
    End Get
    Set(ByVal Value As Color)
      mTitreColor = Value
    End Set
  End Property
  Public Property CouleurTitreSel() As Color
    Get
      Return mTitreColorSel
    End Get
    Set(ByVal Value As Color)
      mTitreColorSel = Value
    End Set
  End Property
  Public Property CouleurDegrade1() As Color
    Get
      Return mDegrade1
    End Get
    Set(ByVal Value As Color)
      mDegrade1 = Value
    End Set
  End Property
  Public Property CouleurDegrade2() As Color
    Get
      Return mDegrade2
    End Get
    Set(ByVal Value As Color)
      mDegrade2 = Value
    End Set
  End Property
  Public Property CouleurBord() As Color
    Get
      Return mBord
    End Get
    Set(ByVal Value As Color)
      mBord = Value
    End Set
  End Property
  Public Property CouleurBordSel() As Color
    Get
      Return mBordSel
    End Get
    Set(ByVal Value As Color)
      mBordSel = Value
    End Set
  End Property

  Private mVar As MyVariable

  ''' <summary>
  ''' Keeps the cells' top equal to the header height; called from the Height setter.
  ''' </summary>
  Private Function ChangeTopCells()
    mCells.TopCells = mHeight
  End Function

  ''' <summary>
  ''' Finds one width for the whole column and gives it to every cell. The header text is measured
  ''' in bold plus 10 pixels; only a label is capped at mMaxWidth. Then 16 is added for the icon
  ''' gutter, and the width grows to the widest cell plus 5. Example: a name that measures 83.4
  ''' gives 93, then 109. A cell 120 wide then raises it to 125.
  ''' </summary>
  Public Sub CalculeBoundsCells()
    Dim g As Graphics
    g = mP.CreateGraphics()
    Dim s As SizeF

    If mIsLabel = True Then
      ' The Single result is rounded into the Int16 field when it is assigned.
      mWidth = g.MeasureString(mLabel, New Font(mF.FontFamily, mF.Size, FontStyle.Bold)).Width + 10
      If mWidth > mMaxWidth Then mWidth = mMaxWidth
    Else
      mWidth = g.MeasureString(mNom, New Font(mF.FontFamily, mF.Size, FontStyle.Bold)).Width + 10
    End If
    ' Reserves the 16-pixel strip on the left where DrawIcone draws the 16x16 icon.
    mWidth += 16

    For Each C As Cellule In mCells
      s = C.CalculeSize(g)
      If mWidth < s.Width + 5 Then
        mWidth = s.Width + 5
      End If
    Next
    ' The Graphics must stay alive until every cell has been measured; it is released only
    ' afterwards.
    g.Dispose()

    For Each C As Cellule In mCells
      With C
        .Width = mWidth

        ' Cells with zero height have not been laid out yet, so only laid-out cells are redrawn at
        ' the new width.
        If C.Height <> 0 Then
          C.ReDraw()
        End If
      End With
    Next
  End Sub

  ''' <summary>
  ''' Measures the header text in bold to set and return the header height. A label wraps within
  ''' mMaxWidth, so a long label gives a taller header. A name is measured on a single line. The
  ''' result is never below 24: a text measuring 15.2 gives 24.
  ''' </summary>
  Public Function GetHeightTitre() As Integer
    Dim g As Graphics = mP.CreateGraphics
    Dim s As SizeF
    If mIsLabel = True Then
      s = g.MeasureString(mLabel, New Font(mF.FontFamily, mF.Size, FontStyle.Bold), mMaxWidth)
    Else
      s = g.MeasureString(mNom, New Font(mF.FontFamily, mF.Size, FontStyle.Bold))
    End If
    g.Dispose()
    ' Sets mHeight directly, so the Height setter's update of the cells' top does not run here.
    mHeight = s.Height
    If mHeight < 24 Then mHeight = 24
    Return mHeight
  End Function

  ''' <summary>
  ''' Marks and returns the first cell whose line number matches. If none matches, the function ends
  ''' without a Return and yields Nothing.
  ''' </summary>
  Public Function SelectCell(ByVal NumLigne As Integer) As Cellule
    For Each C As Cellule In mCells
      If C.NumLigne = NumLigne Then
        C.Selected = True
        Return C
      End If
    Next
  End Function

  ''' <summary>
  ''' Finds this column's position among its columns by comparing names. Returns the first match, or
  ''' -1 when no column has this name.
  ''' </summary>
  Public Function GetIndiceColonne() As Integer
    Dim C As Colonne
    For i As Integer = 0 To Cols.Count - 1
      C = Cols(i)
      If C.Nom = Nom Then Return i
    Next
    Return -1
  End Function

  Public Function IsDrawable() As Boolean
    'Ne la dessine pas si elle se trouve complètement hors de la zone de dessin
    If mLeft < mOffSet Or mLeft > mP.Width Then Return False
    Return True
  End Function

  ''' <summary>
  ''' Draws the 16x16 type icon in the header bitmap's own coordinates, with x fixed at 2. It is
  ''' centred vertically: with a height of 24, y = (24 - 16) / 2 = 4. The first flag that is set
  ''' wins. With no flag set, the variable's type picks character or numeric.
  ''' </summary>
  Public Shadows Sub DrawIcone(ByVal g As Graphics)
    Dim Im As Bitmap

    If mIsID Then
      MySymbole.DrawMIS(g, "Identifiants", True, New RectangleF(2, CInt((mHeight - 16) / 2), 16, 16))
    ElseIf mIsIDORI Then
      Dim ImageName As String = "Selrazo.Data.method_protected.gif"
      Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
      ' Embedded images are loaded on each draw, made transparent where white, centred on their
      ' own height and disposed at once.
      Im = New Bitmap(myAssembly.GetManifestResourceStream(ImageName))
      Im.MakeTransparent(Color.White)
      g.DrawImage(Im, 2, (mHeight - Im.Height) \ 2)
      Im.Dispose()
    ElseIf mIsIDDEST Then
      Dim ImageName As String = "Selrazo.Data.method_public.gif"
      Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
      Im = New Bitmap(myAssembly.GetManifestResourceStream(ImageName))
      Im.MakeTransparent(Color.White)
      g.DrawImage(Im, 2, (mHeight - Im.Height) \ 2)
      Im.Dispose()
    ElseIf mIsValeur Then
      MySymbole.DrawMIS(g, "VariableAnalyse", True, New RectangleF(2, CInt((mHeight - 16) / 2), 16, 16))
    ElseIf mIsRayonCercle Then
      MySymbole.DrawMIS(g, "Disques", True, New RectangleF(2, CInt((mHeight - 16) / 2), 16, 16))

    ElseIf mVar.mType = MyVariable.TypeDeVariable.C Then
      MySymbole.DrawMIS(g, "Caractere", True, New RectangleF(2, CInt((mHeight - 16) / 2), 16, 16))
    Else
      MySymbole.DrawMIS(g, "Numerique", True, New RectangleF(2, CInt((mHeight - 16) / 2), 16, 16))
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds the header bitmap (title, gradient, border and icon) at the header's size.
  ''' </summary>
  Public Sub ReDraw()
    If mBMP IsNot Nothing Then mBMP.Dispose()
    mBMP = Nothing
    ' The header sits on top of the grid, at the column's place: its cells start below it.
    mRect = New Rectangle(mLeft, 0, mWidth, mHeight)
    ' A column with no width or height keeps no bitmap, so Draw then paints nothing.
    If mRect.Width <= 0 Or mRect.Height <= 0 Then Exit Sub
    ' One extra pixel of width and two of height hold the right edge of DrawRectangle and the
    ' 2-pixel bottom line drawn at y = height.
    mBMP = New Bitmap(mRect.Width + 1, mRect.Height + 2)
    Using g As Graphics = Graphics.FromImage(mBMP)
      DrawTitre(g)
    End Using
  End Sub

  ''' <summary>
  ''' Builds the header image on first use, then copies it unscaled at the header's grid position.
  ''' </summary>
  Public Sub Draw(ByVal g As Graphics)
    If Not IsDrawable() Then Exit Sub
    If mBMP Is Nothing Then ReDraw()
    If mBMP IsNot Nothing Then g.DrawImageUnscaled(mBMP, mRect.X, mRect.Y)
  End Sub

  ''' <summary>
  ''' The selected header is not cached; it is painted straight onto the grid each time.
  ''' </summary>
  Public Sub DrawSelected(ByVal g As Graphics)
    If Me.IsDrawable Then
      DrawTitreSelected(g)
    End If
  End Sub

  ''' <summary>
  ''' Paints into the header bitmap at its origin, not at mLeft. It draws the background, a vertical
  ''' gradient from mDegrade1 to mDegrade2, the centred bold title, the border and then the icon.
  ''' </summary>
  Private Sub DrawTitre(ByVal g As Graphics)
    'Imprime le titre dans la première ligne de la colonne
    Dim dessinBrush As New SolidBrush(mTitreColor)

    Dim myFormat As New StringFormat()
    myFormat.Alignment = StringAlignment.Center
    myFormat.LineAlignment = StringAlignment.Center

    Dim r As Rectangle
    r = New Rectangle(0, 0, mRect.Width, mRect.Height)

    'Efface le fond du titre
    g.FillRectangle(New SolidBrush(mDegrade1), r)

    'Colorie le titre avec un gradient
    Dim myBrush As New Drawing2D.LinearGradientBrush(r, mDegrade1, mDegrade2, Drawing2D.LinearGradientMode.Vertical)
    Dim MyRdr As New Rectangle(r.Left, r.Height - 1, r.Width, 1)
    g.FillRectangle(myBrush, r)

    'Titre de la colonne
    Dim titre As RectangleF
    ' The title area starts at x = 16, so text centres in the space right of the icon.
    titre = New RectangleF(16, 0, r.Width - 16, r.Height)

    If mIsLabel = True Then
      g.DrawString(mLabel, New Font(mF.FontFamily, mF.Size, FontStyle.Bold), dessinBrush, titre, myFormat)
    Else
      g.DrawString(mNom, New Font(mF.FontFamily, mF.Size, FontStyle.Bold), dessinBrush, titre, myFormat)
    End If
    g.DrawRectangle(New Pen(mBord), r)
    ' Thick bottom line at y = height, just below the header, drawn inside the bitmap's extra
    ' rows.
    g.DrawLine(New Pen(mBord, 2), 0, r.Height, r.Width, r.Height)
    myBrush.Dispose()
    myFormat.Dispose()
    dessinBrush.Dispose()

    DrawIcone(g)
  End Sub

  ''' <summary>
  ''' Same layout as DrawTitre but in grid coordinates, offset by mLeft. The gradient runs from
  ''' mDegrade2 to mDegrade1, reversed so the selected header stands out. It uses the selected title
  ''' and border colours.
  ''' </summary>
  Private Sub DrawTitreSelected(ByVal g As Graphics)
    'Imprime le titre dans la première ligne de la colonne
    Dim dessinBrush As New SolidBrush(mTitreColorSel)

    'Colorie le titre avec un gradient
    Dim myBrush As New Drawing2D.LinearGradientBrush(mRect, mDegrade2, mDegrade1, Drawing2D.LinearGradientMode.Vertical)
    ' Uses mRect as ReDraw last set it, so ReDraw must already have run for the rectangle to match
    ' the column.
    g.FillRectangle(myBrush, mRect)

    'Titre de la colonne
    Dim titre As RectangleF
    Dim myFormat As New StringFormat()
    myFormat.Alignment = StringAlignment.Center
    myFormat.LineAlignment = StringAlignment.Center

    titre = New RectangleF(mLeft + 16, 0, mWidth - 16, mHeight)

    If mIsLabel = True Then
      g.DrawString(mLabel, New Font(mF.FontFamily, mF.Size, FontStyle.Bold), dessinBrush, titre, myFormat)
    Else
      g.DrawString(mNom, New Font(mF.FontFamily, mF.Size, FontStyle.Bold), dessinBrush, titre, myFormat)
    End If

    g.DrawRectangle(New Pen(mBordSel), mRect)
    g.DrawLine(New Pen(mBordSel, 2), mLeft, mHeight, mLeft + mWidth, mHeight)

    myBrush.Dispose()
    myFormat.Dispose()

    dessinBrush.Dispose()
    DrawIconeSelected(g)
  End Sub

  ''' <summary>
  ''' Same icon choice as DrawIcone, but shifted by mLeft because it draws on the grid surface
  ''' rather than the header bitmap.
  ''' </summary>
  Public Shadows Sub DrawIconeSelected(ByVal g As Graphics)
    Dim Im As Bitmap

    If mIsID Then
      MySymbole.DrawMIS(g, "Identifiants", True, New RectangleF(mLeft + 2, CInt((mHeight - 16) / 2), 16, 16))
    ElseIf mIsIDORI Then
      Dim ImageName As String = "Selrazo.Data.method_protected.gif"
      Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
      Im = New Bitmap(myAssembly.GetManifestResourceStream(ImageName))
      Im.MakeTransparent(Color.White)
      g.DrawImage(Im, mLeft + 2, (mHeight - Im.Height) \ 2)
      Im.Dispose()
    ElseIf mIsIDDEST Then
      Dim ImageName As String = "Selrazo.Data.method_public.gif"
      Dim myAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
      Im = New Bitmap(myAssembly.GetManifestResourceStream(ImageName))
      Im.MakeTransparent(Color.White)
      g.DrawImage(Im, mLeft + 2, (mHeight - Im.Height) \ 2)
      Im.Dispose()
    ElseIf mIsValeur Then
      MySymbole.DrawMIS(g, "VariableAnalyse", True, New RectangleF(mLeft + 2, CInt((mHeight - 16) / 2), 16, 16))
    ElseIf mIsRayonCercle Then
      MySymbole.DrawMIS(g, "Disques", True, New RectangleF(mLeft + 2, CInt((mHeight - 16) / 2), 16, 16))
    ElseIf mVar.mType = MyVariable.TypeDeVariable.C Then
      MySymbole.DrawMIS(g, "Caractere", True, New RectangleF(mLeft + 2, CInt((mHeight - 16) / 2), 16, 16))
    Else
      MySymbole.DrawMIS(g, "Numerique", True, New RectangleF(mLeft + 2, CInt((mHeight - 16) / 2), 16, 16))
    End If
  End Sub

  ''' <summary>
  ''' Hit test. mSelectedCell ends up as the last cell, in collection order, that contains the
  ''' point, or Nothing. The return value says only whether the point lies strictly inside the
  ''' header: edge pixels do not count. mIsSelected is reset on every call.
  ''' </summary>
  Public Function IsOnObject(ByVal x As Int16, ByVal y As Int16) As Boolean
    If IsNothing(mRect) = True Then Return False
    mSelectedCell = Nothing
    For Each C As Cellule In mCells
      If C.IsOnObject(x, y) = True Then
        mSelectedCell = C
      End If
    Next

    mIsSelected = False
    If x > mRect.X And x < mRect.X + mRect.Width And y > mRect.Y And y < mRect.Y + mRect.Height Then
      mIsSelected = True
    End If
    Return mIsSelected
  End Function

  ''' <summary>
  ''' Frees the header bitmap and the cells. Any exception during cleanup is caught and ignored.
  ''' </summary>
  Public Sub Dispose() Implements System.IDisposable.Dispose
    Try
      If mBMP IsNot Nothing Then mBMP.Dispose()
      mCells.Dispose()
    Catch ex As Exception

    End Try
  End Sub
End Class


''' <summary>
''' One edit to a table, described by its kind and fields. PhraseMMT writes it as a script
''' statement, PhraseDatabase as a statement against a given table.
''' </summary>
Public Class Modif
  Public Enum ModifTyp
    Aucune = 0
    ChangeValeur = 1
    ChangeFormat = 2
    ChangeLabel = 3
    ChangeLongueur = 4
    RenameVar = 5
    AjouteSyntaxe = 6
    Drop = 7
    SupprimeLigne = 8
    InsertLigne = 9
    DeclareType = 10
  End Enum

  ''' <summary>
  ''' Kind of edit; it decides which fields the two statement builders read.
  ''' </summary>
  Public TypeDeModif As ModifTyp = ModifTyp.ChangeValeur
  Public mNom As String = ""
  Public mSynt As String = ""
  Public mNewNom As String = ""
  Public mFormat As String = ""
  Public mLabel As String = ""
  Public mLongueur As Integer = 1
  Public mDefaut As String = ""
  ''' <summary>
  ''' Line number for line edits, compared with _N_. It is -1 until set.
  ''' </summary>
  Public mNumLigne As Integer = -1
  Public mValue As String = ""
  ''' <summary>
  ''' Variable type that decides whether a value is written as a bare number or as an escaped quoted
  ''' string.
  ''' </summary>
  Public mTyp As MyVariable.TypeDeVariable

  Public Property NomCol() As String
    Get
      Return mNom
    End Get
    Set(ByVal Value As String)
      mNom = Value
    End Set
  End Property

  Public Property NewNom() As String
    Get
      Return mNewNom
    End Get
    Set(ByVal Value As String)
      mNewNom = Value
    End Set
  End Property

  Public Property Longueur() As Integer
    Get
      Return mLongueur
    End Get
    Set(ByVal Value As Integer)
      mLongueur = Value
    End Set
  End Property

  Public Property Format() As String
    Get
      Return mFormat
    End Get
    Set(ByVal Value As String)
      mFormat = Value
    End Set
  End Property

  Public Property Label() As String
    Get
      Return mLabel
    End Get
    Set(ByVal Value As String)
      mLabel = Value
    End Set
  End Property

  Public Property Syntaxe() As String
    Get
      Return mSynt
    End Get
    Set(ByVal Value As String)
      mSynt = Value
    End Set
  End Property

  Public Property NumLigne() As Integer
    Get
      Return mNumLigne
    End Get
    Set(ByVal Value As Integer)
      mNumLigne = Value
    End Set
  End Property

  Public Property Valeur() As String
    Get
      Return mValue
    End Get
    Set(ByVal Value As String)
      mValue = Value
    End Set
  End Property

  Public Property Typ() As MyVariable.TypeDeVariable
    Get
      Return mTyp
    End Get
    Set(ByVal Value As MyVariable.TypeDeVariable)
      mTyp = Value
    End Set
  End Property

  ''' <summary>
  ''' Builds the script statement for this edit, ending with CRLF. For Aucune no case matches, so
  ''' the result is Nothing. Line edits are wrapped in If _N_ = line.
  ''' </summary>
  Public ReadOnly Property PhraseMMT() As String
    Get
      Dim St As String
      Select Case TypeDeModif
        Case ModifTyp.ChangeValeur
          St = "  If _N_ = " & mNumLigne.ToString & " Then ;" & vbCrLf
          St &= "    " & mNom & " = "
          ' Numeric values have commas turned into points: "3,5" gives 3.5. An empty value is
          ' first set to ",", so it comes out as ".". This also changes mValue itself.
          If MyVariable.IsTypeNumeric(mTyp) Then
            If mValue = "" Then mValue = ","
            St &= mValue.Replace(",", ".") & " ;" & vbCrLf
          Else
            ' Text values are escaped by SetEchappement and put in single quotes.
            St &= "'" & Selrazo.Config.MyCodeFonctions.SetEchappement(mValue) & "' ;" & vbCrLf
          End If
          St &= "  EndIf ;" & vbCrLf

        Case ModifTyp.ChangeFormat
          St = "  Format " & mNom & " = " & mFormat & " ;" & vbCrLf

        Case ModifTyp.ChangeLabel
          St = "  Label " & mNom & " = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(mLabel) & "' ;" & vbCrLf

        Case ModifTyp.RenameVar
          ' Renaming copies the old variable into the new name, then drops the old one; the two
          ' lines must stay in this order.
          St = "  " & mNewNom & " = " & mNom & " ;" & vbCrLf
          St &= "  Drop " & mNom & " ;" & vbCrLf

        Case ModifTyp.ChangeLongueur
          St = "  Length " & mNom & " = " & Longueur.ToString & " ;" & vbCrLf

        Case ModifTyp.AjouteSyntaxe
          St = "  " & mNom & " = " & mSynt & " ;" & vbCrLf

        Case ModifTyp.Drop
          St = "  Drop " & mNom & " ;" & vbCrLf

        Case ModifTyp.SupprimeLigne
          St = "  If _N_ = " & mNumLigne.ToString & " Then ; Delete ; EndIf ;" & vbCrLf

        Case ModifTyp.InsertLigne
          St = "  If _N_ = " & mNumLigne.ToString & " Then ; Stock ; EndIf ;" & vbCrLf

        Case ModifTyp.DeclareType
          ' Text types with a positive length get VARCHAR of that length, for example 12 gives
          ' VARCHAR(12). Zero or less gives VARCHAR(64). Numeric types use the enum member's name.
          If MyVariable.IsTypeNumeric(Typ) = False Then
            If Longueur > 0 Then
              St = "  Declare " & mNom & " VARCHAR(" & Longueur.ToString & ") ;" & vbCrLf
            Else
              'Dans le cas où il y a un $, on transforme le type VARCHARE() en VARCHAR(64)
              St = "  Declare " & mNom & " VARCHAR(64) ;" & vbCrLf
            End If
          Else
            St = "  Declare " & mNom & " " & Typ.ToString() & " ;" & vbCrLf
          End If
          ' Label and format lines are added only when they are non-empty. Here the format is
          ' written unquoted.
          If mLabel <> "" Then
            St &= "  Label " & mNom & " = '" & Selrazo.Config.MyCodeFonctions.SetEchappement(mLabel) & "' ;" & vbCrLf
          End If
          If Format <> "" Then
            St &= "  Format " & mNom & " = " & mFormat & " ;" & vbCrLf
          End If

      End Select
      Return St
    End Get

  End Property

  ''' <summary>
  ''' Default property that builds the table statement for this edit against DT. It returns Nothing
  ''' for Aucune and InsertLigne. It also returns Nothing for ChangeLongueur when the column is
  ''' missing or not of type C.
  ''' </summary>
  Default Public ReadOnly Property PhraseDatabase(ByVal DT As Database.MyDatabaseTable) As String
    Get
      Dim St As String
      Select Case TypeDeModif
        Case ModifTyp.ChangeValeur
          St = "  Update " & DT.TableName & " Set "
          St &= "    " & mNom & " = "
          If MyVariable.IsTypeNumeric(mTyp) Then
            ' Same comma-to-point rule as PhraseMMT, and it also changes mValue.
            If mValue = "" Then mValue = ","
            St &= mValue.Replace(",", ".") & " " & vbCrLf
          Else
            St &= "'" & Selrazo.Config.MyCodeFonctions.SetEchappement(mValue) & "' " & vbCrLf
          End If
          St &= "Where  _N_ = " & mNumLigne.ToString & " ;" & vbCrLf

        Case ModifTyp.ChangeFormat
          ' Here the format is escaped and quoted, unlike the script form.
          St = "Alter Table " & DT.TableName & " Alter Column " & mNom & " Format '" & Selrazo.Config.MyCodeFonctions.SetEchappement(mFormat) & "' ;" & vbCrLf

        Case ModifTyp.ChangeLabel
          St = "Alter Table " & DT.TableName & " Alter Column " & mNom & " Label '" & Selrazo.Config.MyCodeFonctions.SetEchappement(mLabel) & "' ;" & vbCrLf

        Case ModifTyp.RenameVar
          St = "Alter Table " & DT.TableName & " Alter Column " & mNom & " Name " & NewNom & " ;" & vbCrLf

        Case ModifTyp.ChangeLongueur
          ' The length is changed only for an existing character column, which becomes VARCHAR of
          ' the new length.
          If DT.Table.mVariables.VariableExiste(mNom) = True Then
            If DT.Table.mVariables.Variable(mNom).mType = MyVariable.TypeDeVariable.C Then
              St = "Alter Table " & DT.TableName & " Alter Column " & mNom & " Type " & "VARCHAR(" & Longueur.ToString & ") ;" & vbCrLf
            End If
          End If

        Case ModifTyp.AjouteSyntaxe
          St = "Update " & DT.TableName & " Set " & mNom & " = " & mSynt & ";" & vbCrLf

        Case ModifTyp.Drop
          St = "Alter Table " & DT.TableName & " Drop Column " & mNom & ";" & vbCrLf

        Case ModifTyp.SupprimeLigne
          St = "Delete From " & DT.TableName & " Where _N_ = " & mNumLigne.ToString & " ;" & vbCrLf

        Case ModifTyp.InsertLigne

        Case ModifTyp.DeclareType
          ' Text types use the type's own name with a length, 64 when the length is not positive.
          ' The format comes before the label, both quoted and escaped.
          St = "Alter Table " & DT.TableName & " Add Column "
          If Not MyVariable.IsTypeNumeric(Typ) Then
            If Longueur > 0 Then
              St &= mNom & " " & Typ.ToString() & "(" & Longueur.ToString & ")"
            Else
              'Dans le cas où il y a un $, on transforme le type VARCHARE() en VARCHAR(64)
              St &= mNom & " " & Typ.ToString() & "(" & "64" & ")"
            End If
          Else
            St &= mNom & " " & Typ.ToString()
          End If
          If Format <> "" Then
            St &= " Format '" & Selrazo.Config.MyCodeFonctions.SetEchappement(Format) & "'"
          End If
          If mLabel <> "" Then
            St &= " Label '" & Selrazo.Config.MyCodeFonctions.SetEchappement(mLabel) & "'"
          End If
          St &= " ;" & vbCrLf

      End Select
      Return St
    End Get
  End Property

  ''' <summary>
  ''' True when this edit targets the given column name and line number.
  ''' </summary>
  Public Function Existe(ByVal NomCol As String, ByVal NumeroLigne As Integer) As Boolean
    If NomCol = Me.NomCol And NumeroLigne = NumLigne Then Return True
    Return False
  End Function

End Class
