' Shows a help entry in a rich-text tip: a navy title, the description, then the "En entrée" and
' "En sortie" lines, each with a bold label. ItemAdd clears the text and appends each part at the
' end using one of three fonts kept for the tooltip's lifetime. It then sizes the tip from the
' line count and the character counts of the lines. Dispose releases those fonts together with
' mFont.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Microsoft.Win32
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Text
Imports System.Drawing.Imaging

Public Class MyHelpProjetToolTip
    Inherits Selrazo.Windows.Forms.MyRichProjetToolTip

#Region "Membres"
    Private mText As RichTextBox
    Private mFont As Font
    ' The text box keeps the fonts it is given, so they live as long as the tooltip.
    Private FontTitre As Font = New Font("Times New Roman", 10, FontStyle.Bold)
    Private FontText As Font = New Font("Times New Roman", 9, FontStyle.Regular)
    Private FontInfo As Font = New Font("Times New Roman", 9, FontStyle.Bold)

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
            If mFont IsNot Nothing Then
                mFont.Dispose()
            End If
            FontTitre.Dispose()
            FontText.Dispose()
            FontInfo.Dispose()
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

#Region "Affiche"

    '----------------------------------------------
    Public Sub ItemAdd(ByVal Titre As String _
                       , ByVal Description As String _
                       , ByVal LienIn As String _
                       , ByVal LienOut As String)
        '----------------------------------------------

        'Affiche le Titre
        Me.Text = Nothing
        Me.SelectionStart = 0

        Me.SelectionColor = Drawing.Color.Navy
        Me.SelectionFont = FontTitre
        ' The title ends with CR LF, so the description starts on its own line.
        Me.SelectedText = Titre & Chr(13) & Chr(10)

        If mFont IsNot Nothing Then mFont.Dispose()
        mFont = New Font("Times New Roman", 9, FontStyle.Regular)
        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        Me.SelectionFont = FontText
        Me.SelectedText = Description & Chr(13) & Chr(10)

        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        Me.SelectionFont = FontInfo
        Me.SelectedText = "En entrée : "

        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        Me.SelectionFont = FontText
        ' Each value is appended directly after its bold label, on the same line.
        Me.SelectedText = LienIn & Chr(13) & Chr(10)

        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        Me.SelectionFont = FontInfo
        Me.SelectedText = "En sortie : "

        Me.SelectionStart = Text.Length
        Me.SelectionColor = Drawing.Color.Black
        Me.SelectionFont = FontText
        Me.SelectedText = LienOut

        ' Allows eighteen pixels per line. A one-line title and one-line description give four
        ' lines and a height of 72.
        Me.Height = 18 * Lines.Length
        Me.Width = MesureLength()

        Invalidate()       'force le Dessin
        WordWrap = False

    End Sub

    ''' <summary>
    ''' The first line, the title in the larger bold font, counts 7 pixels per character and the
    ''' other lines count 5. A 20-character title (140) and a 40-character longest other line (200)
    ''' give a width of 200. Lines always has an entry here because ItemAdd has just written text.
    ''' </summary>
    Private Function MesureLength() As Single
        Dim Value As Single = Lines(0).Length * 7
        For i As Short = 1 To Me.Lines.Length - 1
            If Value < Lines(i).Length * 5 Then
                Value = Lines(i).Length * 5
            End If
        Next
        Return Value
    End Function

#End Region

End Class
