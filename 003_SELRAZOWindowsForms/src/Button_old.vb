' Draws a button with a diagonal gradient face taken from two configured colours, a border that
' changes on hover and press, an optional 16×16 glyph on the left, and centred text. The property
' setters only store values. OnPaint decides on every paint which glyph to draw, trying Back, then
' Bord, then Texte, then a symbol flagged by IsMis, and finally Image. A 100 ms timer invalidates
' the control continuously, and a Resize handler sets the window region to the control's
' rectangle. ImageString and Symbole share mImageString, with Symbole wrapping the name for the
' designer.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports Selrazo.Config
Imports System.Drawing.Drawing2D
Imports Selrazo.Config.Déclarations
Imports System.Reflection
Imports Selrazo.Config.Symboles
Imports System.Drawing.Design
Imports Selrazo.Windows.Forms.TypeConverters

Public Class Button_old
	Inherits System.Windows.Forms.Button


	''' <summary>
	''' This timer is started in the constructor, repaints the control on every tick, and is
	''' disposed when the control is disposed.
	''' </summary>
	Private WithEvents oTimer As New Timer
	''' <summary>Utilisé par le ToolStrip pour savoir s'il g utilisé un symbole ou une image</summary>
	''' <remarks></remarks>
	Friend IsMis As Boolean = False

	Private mIsDown As Boolean = False
	Private mIsOnMe As Boolean = False
	Private mImageString As String = ""

	''' <summary>
	''' ImageString is the property the designer saves. Symbole is hidden from serialization and
	''' only edits this same value.
	''' </summary>
	<DefaultValue("")> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property ImageString() As String
		Get
			Return mImageString
		End Get
		Set(ByVal value As String)
			mImageString = value
			If mImageString <> "" Then
				' For a symbol, only IsMis is set here. OnPaint reopens the symbol by name on
				' every paint. An empty name changes nothing, not even IsMis.
				If MySymbole.IsAssemblySymbol(mImageString) = True Then
					Dim Symb As MySymbole = MySymbole.Open(mImageString, True)
					If Symb IsNot Nothing Then
						IsMis = True
					Else
						IsMis = False
					End If

					Invalidate()
				Else
					IsMis = False
					Try
						Dim oAssembly As Assembly = Assembly.GetExecutingAssembly()
						' The resource name uses the fixed prefix "Selrazo.Windows.Forms." and
						' must match exactly in case. Any failure is swallowed, so the previous
						' image stays.
						MyBase.Image = New Bitmap(oAssembly.GetManifestResourceStream("Selrazo.Windows.Forms." & mImageString & ".bmp"))
						Invalidate()
					Catch ex As Exception

					End Try
				End If
			End If
		End Set
	End Property


	''' <summary>
	''' Obtient ou défini le symbole à afficher sur le bouton
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks>Ceci est optionnel car le enfaite le symbole
	''' peut être placé dans le texte du bouton, exemple : "Symb(Symb.Nom) Exporter"
	''' </remarks>
	<Editor(GetType(MySymboleUITypeEditor), GetType(System.Drawing.Design.UITypeEditor))> _
	<TypeConverterAttribute(GetType(Selrazo.Windows.Forms.TypeConverters.MySymboleConverter))> _
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
		Public Property Symbole() As Selrazo.Windows.Forms.TypeConverters.MySymboleChoice
		Get
			' Each call returns a new wrapper around the current symbol name.
			Return New Selrazo.Windows.Forms.TypeConverters.MySymboleChoice(mImageString)
		End Get
		Set(ByVal value As Selrazo.Windows.Forms.TypeConverters.MySymboleChoice)
			' A null value goes through ImageString with an empty name, which leaves the image and
			' IsMis as they were.
			If value IsNot Nothing Then
				ImageString = value.Nom
			Else
				ImageString = ""
			End If
		End Set
	End Property

	Private mIsBack As Boolean = False
	Public Property IsBack As Boolean
		Get
			Return mIsBack
		End Get
		Set(ByVal value As Boolean)
			' These setters do not invalidate. The change shows on the next paint, which the timer
			' forces within about 100 ms.
			mIsBack = value
		End Set
	End Property
	Private mIsBord As Boolean = False
	Public Property IsBord As Boolean
		Get
			Return mIsBord
		End Get
		Set(ByVal value As Boolean)
			mIsBord = value
		End Set
	End Property
	Private mIsTexte As Boolean = False
	Public Property IsTexte As Boolean
		Get
			Return mIsTexte
		End Get
		Set(ByVal value As Boolean)
			mIsTexte = value
		End Set
	End Property

	Private mBack As IBackground
	Public Property Back As IBackground
		Get
			' Returns the stored background whether or not it is set.
			If mBack IsNot Nothing Then
				Return mBack
			End If
			Return Nothing
		End Get
		Set(ByVal value As IBackground)
			mBack = value
		End Set
	End Property


	Private mBord As IBord
	Public Property Bord As IBord
		Get
			If mBord IsNot Nothing Then
				Return mBord
			End If
			Return Nothing
		End Get
		Set(ByVal value As IBord)
			mBord = value
		End Set
	End Property


	Private mTexte As ITexte
	Public Property Texte As ITexte
		Get
			If mTexte IsNot Nothing Then
				Return mTexte
			End If
			Return Nothing
		End Get
		Set(ByVal value As ITexte)
			mTexte = value
		End Set
	End Property

	Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
		mIsOnMe = True
		MyBase.OnMouseEnter(eventargs)
		Invalidate()
	End Sub

	Protected Overrides Sub OnMouseLeave(ByVal eventargs As System.EventArgs)
		mIsOnMe = False
		MyBase.OnMouseLeave(eventargs)
		Invalidate()
	End Sub

	Protected Overrides Sub OnMouseUp(ByVal mevent As System.Windows.Forms.MouseEventArgs)
		If mevent.Button = System.Windows.Forms.MouseButtons.Left Then
			mIsDown = False
			MyBase.OnMouseUp(mevent)
			Invalidate()
		Else
			MyBase.OnMouseUp(mevent)
		End If
	End Sub

	Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
		If mevent.Button = System.Windows.Forms.MouseButtons.Left Then
			mIsDown = True
			MyBase.OnMouseDown(mevent)
			Invalidate()
		Else
			MyBase.OnMouseDown(mevent)
		End If
	End Sub


	''' <summary>
	''' MyClass.New runs the parameterless constructor, which also starts the timer, before the
	''' control is added to the container for disposal.
	''' </summary>
	Public Sub New(ByVal Container As IContainer)
		MyClass.New()
		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
		Container.Add(Me)
	End Sub

	Public Sub New()
		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
		InitializeComponent()

		' Starting the timer here means every instance repaints ten times a second for as long as
		' it exists.
		oTimer.Enabled = True
		oTimer.Interval = 100


	End Sub


	''' <summary>
	''' Dessine le bouton nouvelle génération
	''' </summary>
	''' <param name="pevent"></param>
	''' <remarks></remarks>
	Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
		' Layout uses the whole client area; the Graphics keeps its own clip.
		pevent = New PaintEventArgs(pevent.Graphics, Me.ClientRectangle)
		' The text area defaults to the whole client area and is narrowed later if a glyph is
		' drawn.
		Dim lRectangleFrame1 As RectangleF = _
		 New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
						pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

		pevent.Graphics.Clear(SystemColors.Control)
		pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

		Dim dColor1, dColor2 As Color
		dColor1 = Déclarations.CONFIG.GENERAL.ToolWindowsC1
		dColor2 = Déclarations.CONFIG.GENERAL.ToolWindowsC2

		If mIsOnMe Then

			Dim rectF1 As New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
						pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

			' While hovered, the gradient runs from dColor2 to dColor1, the reverse of the
			' direction used when not hovered.
			Dim lineGrBrush2 As New LinearGradientBrush(rectF1, dColor2, dColor1, LinearGradientMode.ForwardDiagonal)


			Using oPath As GraphicsPath = GetRectPath(pevent.ClipRectangle, 5)
				Using oRegion As New Region(oPath)
					pevent.Graphics.FillRegion(lineGrBrush2, oRegion)
				End Using
			End Using
			lineGrBrush2.Dispose()

			Dim Rect1 As Rectangle
			' When pressed, the 2-pixel outline moves one pixel right and down. For 75×23 it is
			' 1,1,74,22 when pressed and 0,0,73,21 when not.
			If mIsDown = True Then
				Rect1 = New Rectangle(pevent.ClipRectangle.X + 1, pevent.ClipRectangle.Y + 1, _
										 pevent.ClipRectangle.Width - 1, _
										 pevent.ClipRectangle.Height - 1)
			Else
				Rect1 = New Rectangle(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
										 pevent.ClipRectangle.Width - 2, _
										 pevent.ClipRectangle.Height - 2)
			End If

			' An opacity of 80 gives an alpha of 255*80/100 = 204 for the SteelBlue outline.
			Using oPen As New Pen(OpacityColor(Color.SteelBlue, 80), 2)
				Using oPath As GraphicsPath = GetRectPath(Rect1, 5)
					pevent.Graphics.DrawPath(oPen, oPath)
				End Using
			End Using
			' A second, 1-pixel outline in dColor2 traces the edge at 0,0,W-1,H-1.
			Rect1 = New Rectangle(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
										pevent.ClipRectangle.Width - 1, _
										pevent.ClipRectangle.Height - 1)
			Using oPen As New Pen(dColor2, 1)
				Using oPath As GraphicsPath = GetRectPath(Rect1, 5)
					pevent.Graphics.DrawPath(oPen, oPath)
				End Using
			End Using


		Else

			Dim rectF1 As RectangleF = _
				 New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
								 pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

			Dim lineGrBrush1 As New LinearGradientBrush(rectF1, dColor1, dColor2, LinearGradientMode.ForwardDiagonal)

			Using oPath As GraphicsPath = GetRectPath(pevent.ClipRectangle, 5)
				Using oRegion As New Region(oPath)
					pevent.Graphics.FillRegion(lineGrBrush1, oRegion)
				End Using
			End Using
			lineGrBrush1.Dispose()

			' This rectangle starts at -2,-2, so its top and left edges fall outside the control.
			' For 75×23 it spans -2..74 horizontally and -2..22 vertically.
			Dim rectT2 As Rectangle = _
			 New Rectangle(pevent.ClipRectangle.X - 2, pevent.ClipRectangle.Y - 2, _
						 pevent.ClipRectangle.Width + 1, pevent.ClipRectangle.Height + 1)

			Dim c As Color = Color.FromArgb(255, Math.Max(0, dColor2.R - 10), Math.Max(0, dColor2.G - 10), Math.Max(0, dColor2.B - 10))

			c = Color.Gray

			' The outline drawn when not hovered is gray.
			Using oPen As New Pen(c, 1)
				Using oPath As GraphicsPath = GetRectPath(rectT2, 5)
					pevent.Graphics.DrawPath(oPen, oPath)
				End Using
			End Using
		End If

		' Only the first matching glyph source is drawn. Each one sits in the 16×16 square at x=4
		' and moves the text area 24 pixels to the right.
		If mIsBack = True And mBack IsNot Nothing Then
			Dim rectBack As RectangleF = New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
			Dim gpath As GraphicsPath = New GraphicsPath()
			gpath.AddRectangle(rectBack)
			mBack.Draw(pevent.Graphics, gpath, True)

			gpath.Dispose()
			lRectangleFrame1 = New RectangleF(pevent.ClipRectangle.X + 24, pevent.ClipRectangle.Y, _
					pevent.ClipRectangle.Width - 24, pevent.ClipRectangle.Height)

		ElseIf mIsBord = True And mBord IsNot Nothing Then
			Dim rectBack As RectangleF = New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
			Dim gpath As GraphicsPath = New GraphicsPath()
			gpath.AddRectangle(rectBack)
			mBord.Draw(pevent.Graphics, gpath, True)

			gpath.Dispose()
			lRectangleFrame1 = New RectangleF(pevent.ClipRectangle.X + 24, pevent.ClipRectangle.Y, _
					pevent.ClipRectangle.Width - 24, pevent.ClipRectangle.Height)

		ElseIf mIsTexte = True And mTexte IsNot Nothing Then

			' The ITexte object is given the button's own text and draws it at the centre, so the
			' ordinary DrawString below is skipped while IsTexte is set.
			mTexte.MacroTexte = Me.Text
			mTexte.Draw(pevent.Graphics, pevent.ClipRectangle.Width / 2, pevent.ClipRectangle.Height / 2)

			lRectangleFrame1 = New RectangleF(pevent.ClipRectangle.X + 24, pevent.ClipRectangle.Y, _
					  pevent.ClipRectangle.Width - 24, pevent.ClipRectangle.Height)

		ElseIf IsMis = True Then
			' The symbol is reopened by name on each paint. If that returns Nothing, no glyph is
			' drawn and the text keeps the full width.
			Dim oSymb As MySymbole = MySymbole.Open(mImageString, True)
			If oSymb IsNot Nothing Then
				Dim rectBack As RectangleF = New RectangleF(4, CInt((pevent.ClipRectangle.Height - 16) / 2), 16, 16)
				oSymb.Draw(pevent.Graphics, rectBack)
				lRectangleFrame1 = New RectangleF(pevent.ClipRectangle.X + 24, pevent.ClipRectangle.Y, _
						pevent.ClipRectangle.Width - 24, pevent.ClipRectangle.Height)
			End If
		ElseIf Image IsNot Nothing Then
			' Image is scaled to 16×16 and centred vertically: for a height of 23, CInt(3.5)
			' rounds to 4.
			Using oBmp As New Bitmap(Image, 16, 16)
				pevent.Graphics.DrawImage(oBmp, 4, CInt((pevent.ClipRectangle.Height - 16) / 2))
			End Using
			lRectangleFrame1 = New RectangleF(pevent.ClipRectangle.X + 24, pevent.ClipRectangle.Y, _
					 pevent.ClipRectangle.Width - 24, pevent.ClipRectangle.Height)
		End If

		' The button text is drawn here only when the Texte object has not already drawn it.
		If mIsTexte = False Then
			Dim lFormat As StringFormat = New StringFormat()
			lFormat.Alignment = StringAlignment.Center
			lFormat.LineAlignment = StringAlignment.Center

			' Draw text using supplied font, formatting, clipping and brush.
			Using oBrush As New SolidBrush(ForeColor)
				pevent.Graphics.DrawString(Me.Text, Me.Font, _
					  oBrush, lRectangleFrame1, lFormat)
			End Using

			' Tidy up.
			lFormat.Dispose()
		End If
	End Sub

	''' <summary>
	''' Converts a percentage into an alpha value, so 80 gives 255*80/100 = 204, keeping the
	''' colour's RGB.
	''' </summary>
	Private Function OpacityColor(ByVal Col As Color, ByVal PctOpacity As Short) As Color
		Dim NewColor As Color
		NewColor = Color.FromArgb(255 * PctOpacity / 100, Col)
		Return NewColor
	End Function

	Private Function GetRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath

		Dim grPath As GraphicsPath = New GraphicsPath()
		grPath.AddRectangle(rect)

		Return grPath

	End Function


	''' <summary>
	''' On every resize the window region is reset to a rectangle covering the whole control, built
	''' by GetRectPath.
	''' </summary>
	Private Sub Button_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
		Dim grPath As GraphicsPath = Me.GetRectPath(New Rectangle(0, 0, Me.Width, Me.Height), 10)

		Me.Region = New Region(grPath)

		grPath.Dispose()

	End Sub

	Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
		' This repaint picks up property changes that the setters did not invalidate.
		Invalidate()
	End Sub

	Private Sub Button_old_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		' The timer is stopped and released together with the control.
		oTimer.Dispose()
	End Sub
End Class
