' Shows the signature of a table function in a rich-text tip, with the parameter being entered in
' bold. ItemAdd clears the text and releases the previous display's fonts. It then appends each
' piece at the end with its own colour and font: name, parameter list, return type, definition,
' function type and optional parameter comments. SetSelFont creates each font from mFont and
' records it in mFonts, so LibereFonts can dispose of them on the next ItemAdd or in Dispose. The
' size is estimated from character counts rather than measured.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Public Class MyEditorFoncToolTip
    Inherits MyRichToolTip

#Region "Membres"

    Private mText As RichTextBox
    Private mFont As Font
    ' The text box keeps the fonts it is given, so they are released once its text is cleared.
    Private mFonts As New List(Of Font)

    Private mWhereAreWe As String
    Private mIsTabFonc As Boolean
    Private mIsMatFonc As Boolean
    Private mIsClasseFonc As Boolean

    Sub New()
        Me.InitializeComponent()
        mFont = New Font("Times New Roman", 10, FontStyle.Regular)
    End Sub

#End Region

    '----------------------------------------------
#Region "Dispose"
    '----------------------------------------------
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Me.components Is Nothing) Then
                Me.components.Dispose()
            End If
            ' Releases mFont and every font still recorded for the text.
            If mFont IsNot Nothing Then mFont.Dispose()
            LibereFonts()
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region
    Private components As System.ComponentModel.IContainer

#Region "InitializeComponent"

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
    End Sub
#End Region

#Region "Properties"

    Public WriteOnly Property WhereAreWe() As String
        Set(value As String)
            mWhereAreWe = value
        End Set
    End Property

    Public WriteOnly Property IsTabFonc() As Boolean
        Set(value As Boolean)
            mIsTabFonc = value
        End Set
    End Property

    Public WriteOnly Property IsMatFonc() As Boolean
        Set(value As Boolean)
            mIsMatFonc = value
        End Set
    End Property

    Public WriteOnly Property IsClasseFonc() As Boolean
        Set(value As Boolean)
            mIsClasseFonc = value
        End Set
    End Property

#End Region

#Region "Affiche"

    '----------------------------------------------
    Public Sub ItemAdd(ByVal F As MyTabFonc _
                       , ByVal ActiveParm As Integer)
        '----------------------------------------------

        If mFont IsNot Nothing Then mFont.Dispose()
        ' Each call gets a fresh 9-point base font and disposes of the previous one. Fonts made
        ' from the old base stay in mFonts until LibereFonts runs.
        mFont = New Font("Times New Roman", 9, FontStyle.Regular)

        'Affiche la fonction
        Me.Text = Nothing
        LibereFonts()
        Me.SelectionStart = 0

        Me.SelectionColor = Drawing.Color.Navy
        SetSelFont(FontStyle.Bold)
        Me.SelectedText = F.NomDeLaFonction

        ' Each piece is appended by moving the caret to the end and assigning SelectedText, which
        ' inserts the text with the colour and font set just before.
        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        SetSelFont(FontStyle.Regular)
        Me.SelectedText = " ("
        Dim l As Short
        For i As Short = 0 To F.Parametres.Count - 1
            Dim p As MyTabFoncParam = F.Parametres.Item(i)
            Me.SelectionStart = Text.Length
            l = Text.Length
            ' ActiveParm is a zero-based parameter index. A value that matches no index leaves
            ' every parameter regular.
            If ActiveParm = i Then
                SetSelFont(FontStyle.Bold)
            Else
                SetSelFont(FontStyle.Regular)
            End If
            Me.SelectedText = p.GetShortDescription
            SetSelFont(FontStyle.Regular)
            Me.SelectionStart = Text.Length
            ' A separator goes only between parameters, never after the last one.
            If i < F.Parametres.Count - 1 Then Me.SelectedText = ", "
        Next

        l = Text.Length
        Me.SelectionStart = Text.Length
        Me.SelectedText = ") as "

        Me.Select(l, True)
        Me.SelectionStart = Text.Length
        Me.SelectedText = F.ReturnTypeDeLaFonction

        Me.SelectionStart = Text.Length
        SetSelFont(FontStyle.Italic)

        Me.SelectionColor = Drawing.Color.Green
        Me.SelectedText = Chr(13) & Chr(10) & F.DefinitionDeLaFonction

        ' Width is six pixels per character of the longest line so far; 40 characters give 240. It
        ' is taken before the type and comment lines are added, so those lines do not widen it.
        Me.Width = MesureLength() * 6
        Me.Height = 50

        Me.SelectionStart = Text.Length
        SetSelFont(FontStyle.Bold)
        Me.SelectionColor = Drawing.Color.Gray
        Me.SelectedText = Chr(13) & Chr(10) & "Fonction de type " & F.TypeDeLaFonction.ToString

        If F.HasParamsComments = True Then
            ' Adds ten pixels for the comment block plus ten per comment, so three comments give a
            ' height of 50 + 40 = 90.
            Me.Height = Me.Height + (10 + (F.NbParamsComments * 10))
            Me.SelectionStart = Text.Length
            SetSelFont(FontStyle.Italic)
            Me.SelectionColor = Drawing.Color.Gray
            Me.SelectedText = Chr(13) & Chr(10) & F.CommentairesDesParametres
        End If

        Invalidate()       'force le Dessin
        ' Turning off wrapping keeps each line on a single row within the estimated width.
        WordWrap = False

    End Sub

    ''' <summary>
    ''' A new font is created on each call because the text keeps the font object applied to the
    ''' selection. The font just made is always the last entry in mFonts.
    ''' </summary>
    Private Sub SetSelFont(ByVal style As FontStyle)
        mFonts.Add(New Font(mFont, style))
        Me.SelectionFont = mFonts(mFonts.Count - 1)
    End Sub

    Private Sub LibereFonts()
        For Each f As Font In mFonts
            f.Dispose()
        Next
        mFonts.Clear()
    End Sub

    ''' <summary>
    ''' Returns the longest line length in characters, counted over Lines as they stand when called.
    ''' </summary>
    Private Function MesureLength() As Single
        Dim Value As Single
        For i As Short = 0 To Me.Lines.Length - 1
            If Value < Me.Lines(i).Length Then
                Value = Lines(i).Length
            End If
        Next
        Return Value
    End Function

#End Region

End Class
