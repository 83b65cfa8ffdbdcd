' Holds one grid cell: its raw text, the type, format and length taken from a Parseur.MyVariable,
' and the display text that FormatText derives from them. FormatText runs again each time Text or
' Forma is set. Placement comes from Rect, which also fills Top, Left, Width and Height, from the
' Width and Left values pushed by the owning Cellules, and from CalculeSize, which sizes the cell
' to its text. Draw builds a cached bitmap on demand through ReDraw and Dessine and copies it into
' Rect, but only while IsDrawable finds the cell inside the PictureBox given at construction.
' Colour setters only store values, so a cached bitmap keeps the old colours until ReDraw or
' Dispose.
Partial Public Class Cellule
    Implements IDisposable
    Public mCol As Colonne
    Private mTextAvantModif, mText, mTextF, mFormat As String
    Private mTyp As Parseur.MyVariable.TypeDeVariable
    Private mLength As Integer
    Private mAlign As System.Drawing.StringAlignment
    Private mNumLigne As Integer
    Private mIndex As Integer
    Private mRect As Rectangle
    Private mHeight As Integer
    Private mWidth As Integer
    Private mLeft As Integer
    Private mTop As Integer
    Private mIsSelected As Boolean
    Private mIsModified As Boolean

    Private mBMP As Bitmap
    ''' <summary>
    ''' Left limit read by IsDrawable: a cell whose rectangle starts left of this value is not drawn
    ''' or hit.
    ''' </summary>
    Private mOffSet As Short
    ''' <summary>
    ''' PictureBox whose Width and Height bound IsDrawable; it must be set before any draw or hit
    ''' test.
    ''' </summary>
    Private mP As PictureBox
    Private mF As Font

    ''' <summary>
    ''' Gradient pair for even row numbers; mDegrade21 and mDegrade22 serve odd rows, chosen in
    ''' Dessine.
    ''' </summary>
    Private mDegrade11 As Color
    Private mDegrade12 As Color

    Private mDegrade21 As Color
    Private mDegrade22 As Color
    Private mTextColor As Color
    Private mTextColorSel As Color
    Private mBordSel As Color
    Private mBord As Color

    ''' <summary>
    ''' The raw text is formatted at once, so TextF is ready before CalculeSize measures it.
    ''' </summary>
    Public Sub New(ByVal Col As Colonne, ByVal Text As String, ByVal V As Selrazo.Parseur.MyVariable, ByVal NumLigne As Integer, ByVal P As PictureBox)
        mCol = Col
        mText = Text
        mTextF = mText
        mFormat = V.mFormat
        mTyp = V.mType
        mLength = V.Longueur
        mP = P
        Call FormatText()
        mNumLigne = NumLigne
    End Sub
    ''' <summary>
    ''' Sets mAlign and mTextF from mText, mTyp and mFormat: dates are left-aligned, numbers
    ''' right-aligned, any other type left-aligned and shown as typed. A text of "," becomes an
    ''' empty date text but stays "," for numbers.
    ''' </summary>
    Private Function FormatText()
        If Parseur.MyVariable.IsTypeDate(mTyp) Then
            mAlign = StringAlignment.Near
            If mText <> "," Then
                ' An empty or "''" format gets this default, with the 24-hour clock.
                If mFormat = "" Or mFormat = "''" Then
                    mFormat = "dd-MMM-yyyy HH:mm:ss"
                End If
                ' Numeric text is read as an OLE Automation date serial, whose fraction is the
                ' time of day: 0.5 gives 12:00:00.
                If IsNumeric(mText) And mFormat <> "" Then
                    Try
                        mTextF = Format(Date.FromOADate(mText), mFormat).ToString
                    Catch ex As Exception
                        mTextF = Format(CDbl(mText), mFormat).ToString
                    End Try
                Else
                    ' Non-numeric date text is shown unchanged.
                    mTextF = mText
                End If
            Else
                mTextF = ""
            End If
        ElseIf Parseur.MyVariable.IsTypeNumeric(mTyp) Then

            mAlign = StringAlignment.Far
            ' Comparing with Nothing in Visual Basic also rejects an empty string, so Substring(0,
            ' 1) below always has a character to read.
            If mFormat <> Nothing And mFormat <> "''" Then
                ' A format starting with M, Y, D, S or H, in either case, is treated as a date
                ' pattern, so the number is shown as a date.
                If mFormat.Substring(0, 1).ToUpper = "M" Or mFormat.Substring(0, 1).ToUpper = "Y" Or mFormat.Substring(0, 1).ToUpper = "D" Or mFormat.Substring(0, 1).ToUpper = "S" Or mFormat.Substring(0, 1).ToUpper = "H" Then
                    If mText <> "," Then
                        ' If conversion fails, mTextF keeps whatever it held before this call.
                        Try
                            mTextF = Format(Date.FromOADate(mText), mFormat).ToString
                        Catch ex As Exception

                        End Try

                    Else
                        mTextF = ","
                    End If

                ElseIf mFormat <> "" Then
                    If mText <> "," And mText <> "" Then
                        ' Example: text 42 with format 000000 gives 000042.
                        mTextF = Format(CDbl(mText), mFormat)
                    Else
                        mTextF = ","
                    End If
                End If
            ElseIf IsNumeric(mText) Then
                ' With no format, N gives thousands grouping and two decimals in the current
                ' culture.
                mTextF = Format(CDbl(mText), "N")
            Else
                ' Non-numeric text with no format is shown as ",".
                mTextF = ","
            End If
        Else
            mAlign = StringAlignment.Near
            mTextF = mText
        End If

    End Function

    Public Property BMP() As Bitmap
        Get
            Return mBMP
        End Get
        Set(ByVal Value As Bitmap)
            mBMP = Value
        End Set
    End Property
    Public Property OffSet() As Short
        Get
            Return mOffSet
        End Get
        Set(ByVal Value As Short)
            mOffSet = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting the raw text reformats it, which replaces any value written through TextF.
    ''' </summary>
    Public Property Text() As String
        Get
            Return mText
        End Get
        Set(ByVal Value As String)
            mText = Value
            Call FormatText()
        End Set
    End Property
    Public Property TextAvantModif() As String
        Get
            Return mTextAvantModif
        End Get
        Set(ByVal Value As String)
            mTextAvantModif = Value
        End Set
    End Property
    ''' <summary>
    ''' A direct set skips FormatText; the next set of Text or Forma overwrites it.
    ''' </summary>
    Public Property TextF() As String
        Get
            Return mTextF
        End Get
        Set(ByVal Value As String)
            mTextF = Value
        End Set
    End Property
    ''' <summary>
    ''' Changing the type does not reformat; set Text or Forma afterwards to refresh TextF and the
    ''' alignment.
    ''' </summary>
    Public Property Typ() As Parseur.MyVariable.TypeDeVariable
        Get
            Return mTyp
        End Get
        Set(ByVal Value As Parseur.MyVariable.TypeDeVariable)
            mTyp = Value
        End Set
    End Property
    Public Property Longueur() As Integer
        Get
            Return mLength
        End Get
        Set(ByVal Value As Integer)
            mLength = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting the format reformats the current text at once.
    ''' </summary>
    Public Property Forma() As String
        Get
            Return mFormat
        End Get
        Set(ByVal Value As String)
            mFormat = Value
            Call FormatText()
        End Set
    End Property
    Public Property Height() As Integer
        Get
            Return mHeight
        End Get
        Set(ByVal Value As Integer)
            mHeight = Value
        End Set
    End Property
    Public Property Width() As Integer
        Get
            Return mWidth
        End Get
        Set(ByVal Value As Integer)
            mWidth = Value
        End Set
    End Property
    Public Property Left() As Integer
        Get
            Return mLeft
        End Get
        Set(ByVal Value As Integer)
            mLeft = Value
        End Set
    End Property
    Public Property Top() As Integer
        Get
            Return mTop
        End Get
        Set(ByVal Value As Integer)
            mTop = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the rectangle, the setter copies its position and size into Top, Left,
    ''' Height and Width, which ReDraw reads.
    ''' </summary>
    Public Property Rect() As Rectangle
        Get
            Return mRect
        End Get
        Set(ByVal Value As Rectangle)
            mRect = Value
            mTop = mRect.Top
            mLeft = mRect.Left
            mHeight = mRect.Height
            mWidth = mRect.Width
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
    Public Property Font() As Font
        Get
            Return mF
        End Get
        Set(ByVal Value As Font)
            mF = Value
        End Set
    End Property

    ''' <summary>
    ''' Also written by IsOnObject on each hit test.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return mIsSelected
        End Get
        Set(ByVal Value As Boolean)
            mIsSelected = Value
        End Set
    End Property
    Public Property Modified() As Boolean
        Get
            Return mIsModified
        End Get
        Set(ByVal Value As Boolean)
            mIsModified = Value
        End Set
    End Property

    Public Property CouleurPairDegrade1() As Color
        Get
            Return mDegrade11
        End Get

        Set(ByVal Value As Color)
            mDegrade11 = Value
        End Set
    End Property
    Public Property CouleurPairDegrade2() As Color
        Get
            Return mDegrade12
        End Get

        Set(ByVal Value As Color)
            mDegrade12 = Value
        End Set
    End Property

    Public Property CouleurImpairDegrade1() As Color
        Get
            Return mDegrade21
        End Get

        Set(ByVal Value As Color)
            mDegrade21 = Value
        End Set
    End Property
    Public Property CouleurImpairDegrade2() As Color
        Get
            Return mDegrade22
        End Get

        Set(ByVal Value As Color)
            mDegrade22 = Value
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

    Public Property CouleurText() As Color
        Get
            Return mTextColor
        End Get

        Set(ByVal Value As Color)
            mTextColor = Value
        End Set
    End Property
    Public Property CouleurTextSel() As Color
        Get
            Return mTextColorSel
        End Get

        Set(ByVal Value As Color)
            mTextColorSel = Value
        End Set
    End Property

    ''' <summary>
    ''' Sizes the cell from its display text in mF, adding 10 pixels to the width and 5 to the
    ''' height. An empty text is measured as "a", so an empty cell keeps one line's height. Example:
    ''' a measure of 42.3 by 15.2 gives Width 52 and Height 20. The returned size is the raw
    ''' measure, without margins. The font must be set first.
    ''' </summary>
    Public Function CalculeSize(ByVal g As Graphics) As SizeF
        Dim T As SizeF

        If mTextF <> "" Then
            T = g.MeasureString(mTextF, mF)
            Width = CInt(T.Width + 10)
            Height = CInt(T.Height + 5)

        Else
            T = g.MeasureString("a", mF)
            Width = CInt(T.Width + 10)
            Height = CInt(T.Height + 5)
        End If

        Return T

    End Function
    ''' <summary>
    ''' A cell outside the view drops its bitmap reference and draws nothing. Otherwise the bitmap
    ''' is built on first use and copied into mRect. A cell with zero width or height never gets a
    ''' bitmap, so the second Nothing check ends the call.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)

        If Not IsDrawable() Then

            Try
                mBMP = Nothing
            Catch ex As Exception
            End Try
            Exit Sub

        End If

        If mBMP Is Nothing Then
            Call ReDraw()
        End If

        If mBMP Is Nothing Then Exit Sub

        Try


            g.DrawImage(mBMP, mRect)
        Catch ex As Exception

        End Try


    End Sub
    
    ''' <summary>
    ''' Hit test with strict bounds, so a point exactly on an edge misses. Selected is cleared first
    ''' and set again only on a hit. An undrawable cell returns False and keeps its previous
    ''' Selected value. A miss returns the default False.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Short, ByVal y As Short) As Boolean

        If IsNothing(mRect) Then Return False

        If Not IsDrawable() Then Return False


        mIsSelected = False

        If x > mRect.X And x < mRect.X + mRect.Width And y > mRect.Y And y < mRect.Y + mRect.Height Then
            mIsSelected = True
            Return True
        End If

    End Function
    ''' <summary>
    ''' True when the rectangle starts at or right of OffSet, starts before the PictureBox's right
    ''' and bottom edges, and its bottom lies below mHeight; any other case returns the default
    ''' False. Example: Rect (50, 30, 80, 20), OffSet 40, a 300 by 200 box and mHeight 20 give True,
    ''' since 50 ≥ 40, 50 &lt; 300, 30 &lt; 200 and 50 &gt; 20.
    ''' </summary>
    Public Function IsDrawable() As Boolean
        If mRect.Left >= mOffSet And mRect.Left < mP.Width And mRect.Top < mP.Height And mRect.Top + mRect.Height > mHeight Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the cached bitmap: the row gradient (even and odd rows differ), the border and the
    ''' formatted text, aligned as FormatText decided. A cell with no size keeps no bitmap.
    ''' </summary>
    Public Sub ReDraw()
        ' The old bitmap is disposed before it is replaced, so repeated calls do not keep several
        ' images alive.
        If mBMP IsNot Nothing Then mBMP.Dispose()
        mBMP = Nothing
        If mWidth <= 0 Or mHeight <= 0 Then Exit Sub
        mBMP = New Bitmap(mWidth, mHeight)
        Using g As Graphics = Graphics.FromImage(mBMP)
            ' Painted at the bitmap's origin; Draw later places it at mRect.
            Dessine(g, New Rectangle(0, 0, mWidth, mHeight), False)
        End Using
    End Sub

    ''' <summary>
    ''' The selected cell itself: reversed gradient, selection border and text colour.
    ''' </summary>
    Public Sub DrawSelected(ByVal g As Graphics)
        If IsDrawable() Then Dessine(g, mRect, True)
    End Sub

    ''' <summary>
    ''' A cell of the selected row or column: veiled with the selection border colour.
    ''' </summary>
    Public Sub DrawSelectedLigne(ByVal g As Graphics)
        If Not IsDrawable() Then Exit Sub
        ' Alpha 60 out of 255 leaves the cell's own drawing visible under the tint.
        Using B As New SolidBrush(Color.FromArgb(60, mBordSel))
            g.FillRectangle(B, mRect)
        End Using
    End Sub

    ''' <summary>
    ''' Columns use the same translucent tint as rows.
    ''' </summary>
    Public Sub DrawSelectedColonne(ByVal g As Graphics)
        DrawSelectedLigne(g)
    End Sub

    ''' <summary>
    ''' Paints, in this order, a vertical gradient, the border and the text into R. It serves both
    ''' the cached bitmap, with R at the origin, and the selected cell drawn straight onto the
    ''' screen. Row 4 runs from mDegrade11 to mDegrade12 and row 5 from mDegrade21 to mDegrade22;
    ''' selection swaps the two ends.
    ''' </summary>
    Private Sub Dessine(ByVal g As Graphics, ByVal R As Rectangle, ByVal Sel As Boolean)
        Dim C1 As Color = If(mNumLigne Mod 2 = 0, mDegrade11, mDegrade21)
        Dim C2 As Color = If(mNumLigne Mod 2 = 0, mDegrade12, mDegrade22)
        If Sel Then
            Dim C As Color = C1 : C1 = C2 : C2 = C
        End If
        Using B As New Drawing2D.LinearGradientBrush(R, C1, C2, Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(B, R)
        End Using
        Using P As New Pen(If(Sel, mBordSel, mBord), If(Sel, 2, 1))
            ' Width and height less one keep the right and bottom border lines inside R.
            g.DrawRectangle(P, R.X, R.Y, R.Width - 1, R.Height - 1)
        End Using
        ' Without a font, only the background and border are drawn.
        If mF Is Nothing Then Exit Sub
        Using F As New StringFormat With {.Alignment = mAlign, .LineAlignment = StringAlignment.Center}, T As New SolidBrush(If(Sel, mTextColorSel, mTextColor))
            ' Text is inset 3 pixels on each side and centred vertically.
            g.DrawString(mTextF, mF, T, New RectangleF(R.X + 3, R.Y, R.Width - 6, R.Height), F)
        End Using
    End Sub

#Region "IDisposable Support"

    ''' <summary>
    ''' Only the cached bitmap is released; text, colours and font stay, and errors while disposing
    ''' are swallowed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            If Not mBMP Is Nothing Then
                mBMP.Dispose()
                ' The cell stays in its column: Draw makes its bitmap again.
                mBMP = Nothing
            End If
        Catch ex As Exception

        End Try

    End Sub
#End Region

End Class
