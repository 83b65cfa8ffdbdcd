' Shows an update progress window with a painted title bar. It raises Demarrage on load, passing
' the form itself, then Lancement when the start button is pressed and Interruption from the stop
' button. The stop button stays hidden until start is clicked. Panel1 paints a stretched embedded
' bitmap behind a centered title that shrinks to fit.
Imports System.Drawing.Drawing2D
Imports System.IO
Public Class MiseAJour

    Public Sub New()

        ' Cet appel est requise par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez du code d'initialisation après l'appel InitializeComponent().
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Dim AsmFormMain As Reflection.Assembly
        AsmFormMain = Reflection.Assembly.GetExecutingAssembly

        ' Loads the embedded title-bar bitmap once; each Panel1 paint scales this copy instead of
        ' rereading the resource.
        Dim mStream As New StreamReader(AsmFormMain.GetManifestResourceStream("Selrazo.Config.BarreFenetre.bmp"))
        mBitmap = New Bitmap(mStream.BaseStream)
        mStream.Close()
    End Sub

    ''' <summary>
    ''' The updater (SolbeZo) runs its steps on these events; a download window opened by Config
    ''' handles none of them.
    ''' </summary>
    Public Event Demarrage(ByVal F As MiseAJour)
    Public Event Lancement()
    Public Event Interruption()

    Private Sub MiseAJour_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Button1.Visible = False
        ' Passes Me so subscribers can keep a reference to the window.
        RaiseEvent Demarrage(Me)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Swaps the buttons so start can be clicked only once and stop becomes available.
        Button1.Visible = True
        Button2.Visible = False
        RaiseEvent Lancement()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        RaiseEvent Interruption()
    End Sub

    Private mBitmap As Bitmap

    Private Sub BarreTitre_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
        Dim mGradBitmap As Bitmap
        If Me.Width > 600 Then
            ' The bar is stretched 5 px wider than the form, to at least 605 by 50, and drawn at x
            ' = -5 so its left 5 px fall outside the panel.
            mGradBitmap = New Bitmap(mBitmap, Me.Width + 5, 50)
        Else
            mGradBitmap = New Bitmap(mBitmap, 605, 50)
        End If
        ' White pixels become transparent so the panel background shows through.
        mGradBitmap.MakeTransparent(Color.White)
        e.Graphics.DrawImage(mGradBitmap, -5, 0)
        mGradBitmap.Dispose()

        'Ecriture du texte
        Dim strTitre As String = "Mise à jour de Cynorel"
        Dim monfont As Font
        Dim professionalBrush As SolidBrush
        Dim myRectF As RectangleF
        ' Starting at y = -5 lifts the vertically centered title by 5 px.
        myRectF = New RectangleF(0, -5, Me.Width + 5, Panel1.Height)
        Dim stringSize As SizeF
        Dim stringFormat As New StringFormat
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center
        professionalBrush = New SolidBrush(Color.White)
        monfont = New Font(Me.Font.FontFamily, 20, FontStyle.Bold)
        stringSize = e.Graphics.MeasureString(strTitre, monfont)
        ' Shrinks from 20 pt in 2-pt steps until the title fits within 50 px of height and the
        ' form's width, disposing the replaced font each time.
        While stringSize.Height > 50 Or stringSize.Width > Me.Width
            If monfont.Size - 2 <= 0 Then Exit While
            Dim ancienFont As Font = monfont
            monfont = New Font(Me.Font.FontFamily, ancienFont.Size - 2, FontStyle.Bold)
            ancienFont.Dispose()
            stringSize = e.Graphics.MeasureString(strTitre, monfont)
        End While
        ' If shrinking reached 2 pt (20, 18, … 2), the title is not drawn at all.
        If monfont.Size - 2 > 0 Then
            e.Graphics.DrawString(strTitre, monfont, professionalBrush, myRectF, stringFormat)
        End If
        monfont.Dispose()
        professionalBrush.Dispose()
        stringFormat.Dispose()
    End Sub
End Class
