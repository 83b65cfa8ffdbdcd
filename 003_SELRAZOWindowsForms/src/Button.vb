' Draws a flat Windows Forms button entirely in OnPaint: a face whose fill and border depend on
' whether the pointer is over it and whether the left mouse button is held, a 16×16 icon on the
' left, and centred text. The icon lives in the base Image property, and whichever setter ran last
' decides it. ImageString renders a symbol or loads an embedded .bmp, IconFile scales a project
' resource through SetImage, and Back, Bord and Texte render a 16×16 preview through
' SetBackground, SetBord and SetTexte. The mouse overrides keep mIsOnMe and mIsDown current and
' invalidate, so the next paint reflects them. IsMis records whether the current image came from a
' symbol.
Imports System.ComponentModel
Imports Selrazo.Config
Imports System.Drawing.Drawing2D
Imports Selrazo.Config.Déclarations
Imports System.Reflection
Imports Selrazo.Config.Symboles
Imports System.Drawing.Design
Imports Selrazo.Windows.Forms.TypeConverters

Public Class Button
	Inherits System.Windows.Forms.Button


	Private mButtonType As ToolStrip.ButtonType = ToolStrip.ButtonType.Normal
	Private mImageString As String = ""
	Private mIconFile As String = ""

	''' <summary>Utilisé par le ToolStrip pour savoir s'il g utilisé un symbole ou une image</summary>
	''' <remarks></remarks>
	Friend IsMis As Boolean = False

	''' <summary>
	''' The DefaultValue attribute stops the designer from writing Normal into the form's code.
	''' </summary>
	<DefaultValue(GetType(ToolStrip.ButtonType), "Normal")> _
	Public Property ButtonType As ToolStrip.ButtonType
		Get
			Return mButtonType
		End Get
		Set(ByVal value As ToolStrip.ButtonType)
			mButtonType = value
			Invalidate()
		End Set
	End Property

	Private mSelected As Boolean = False
	<DefaultValue(GetType(Boolean), "False")> _
	Public Property Selected As Boolean
		Get
			Return mSelected
		End Get
		Set(ByVal value As Boolean)
			mSelected = value
			' For a Normal button the new value is stored, but no repaint is requested.
			If mButtonType = ToolStrip.ButtonType.Normal Then
				Return
			End If
			Invalidate()
		End Set
	End Property

	Private mIsDown As Boolean = False
	Private mIsOnMe As Boolean = False


	''' <summary>
	''' Obtient ou défini le symbole de Selrazo utilisé pour l'icone du bouton
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property ImageString() As String
		Get
			Return mImageString
		End Get
		Set(ByVal value As String)
			mImageString = value
			' An empty name clears IsMis but leaves whatever image is already set.
			If mImageString <> "" Then
				' Symbol names are tried before bitmap resources. A symbol is rasterised once,
				' into the 0..15 square of a 16×16 bitmap, and that bitmap becomes the button
				' image.
				If MySymbole.IsAssemblySymbol(mImageString) = True Then
					Dim Symb As MySymbole = MySymbole.Open(mImageString, True)
					If Symb IsNot Nothing Then
						IsMis = True
						Dim B As New System.Drawing.Bitmap(16, 16)
						Dim G As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(B)
						Symb.Draw(G, New System.Drawing.RectangleF(0, 0, 15, 15))
						G.Dispose()
						MyBase.Image = B
					Else
						IsMis = False
					End If
				Else
					IsMis = False

					' Resource names are matched without regard to case, so with assembly name A,
					' the value "open" matches "A.open.bmp" or "A.OPEN.BMP".
					If Button.IsAssemblyBMP(mImageString) = True Then

						Try
							Dim oAssembly As Assembly = Assembly.GetExecutingAssembly()
							Dim ResName As String = oAssembly.GetName.Name & "." & value & ".bmp"
							' ResName takes the manifest's exact spelling, because
							' GetManifestResourceStream looks names up by exact case.
							For Each ManifestResource As String In oAssembly.GetManifestResourceNames()
								If ManifestResource.ToUpper = ResName.ToUpper Then ResName = ManifestResource
							Next
							' Any failure while loading is swallowed, so the previous image stays.
							MyBase.Image = New Bitmap(oAssembly.GetManifestResourceStream(ResName))
						Catch ex As Exception

						End Try
					End If
				End If
			Else
				IsMis = False
			End If
		End Set
	End Property

	Public Property IconFile As String
		Get
			Return mIconFile
		End Get
		Set(value As String)
			mIconFile = value
			' The symbol name and the current image are cleared first, so a failed resource lookup
			' leaves the button with no icon.
			mImageString = ""
			Me.Image = Nothing
			Try
				' If the lookup or the conversion to Bitmap throws, the exception is swallowed and
				' IsMis is left unchanged.
				Dim Bmp As Bitmap = My.Resources.ResourceManager.GetObject(mIconFile, My.Resources.Culture)
				SetImage(Bmp)
				IsMis = False
			Catch ex As Exception

			End Try

		End Set
	End Property

	''' <summary>
	''' A null bitmap is ignored. Otherwise the bitmap is scaled into the 0..23 area of a new 24×24
	''' bitmap, which OnPaint later shrinks to 16×16.
	''' </summary>
	Public Sub SetImage(ByVal b As Bitmap)
		If b Is Nothing Then Return
		Dim B1 As New Bitmap(24, 24)
		Dim G As Graphics = Drawing.Graphics.FromImage(B1)
		G.DrawImage(b, New Rectangle(0, 0, 23, 23))
		G.Dispose()
		MyBase.Image = B1
	End Sub


	''' <summary>
	''' Détermine si un bmp est integré dans les ressources de l'application
	''' </summary>
	''' <param name="Nom"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function IsAssemblyBMP(ByVal Nom As String) As Boolean

		'Si c'est un bmp integré dans l'application
		Dim oAssembly As Assembly = Assembly.GetExecutingAssembly()

		' The expected resource name is "<assembly name>.<Nom>.BMP", compared in upper case, so
		' the test agrees with the case-insensitive search in ImageString.
		Dim ManifestResources() As String
		ManifestResources = oAssembly.GetManifestResourceNames()
		For Each ManifestResource In ManifestResources
			If ManifestResource.ToUpper = oAssembly.GetName.Name.ToUpper & "." & Nom.ToUpper & ".BMP" Then
				Return True
			End If
		Next
		Return False
	End Function

	''' <summary>
	''' Accède ou défini le texte qui sera affiché sur le bouton
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks>Cette minigate surcharge la propriété text pour qu'il soit
	''' visible dans la fenetre de propriété.
	'''</remarks>
	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	<Browsable(True)> _
	Public Overrides Property Text As String
		Get
			Return MyBase.Text
		End Get
		Set(ByVal value As String)
			' Invalidate is needed because UserPaint is on and OnPaint draws the text itself.
			MyBase.Text = value
			Invalidate()
		End Set
	End Property

	Private mBack As IBackground
	Public Property Back As IBackground
		Get
			Return mBack
		End Get
		Set(ByVal value As IBackground)
			' Back and IsBack both call SetBackground, so the preview appears once both are set,
			' whatever their order.
			mBack = value
			SetBackground()
		End Set
	End Property

	Private mIsBack As Boolean = False
	Public Property IsBack As Boolean
		Get
			Return mIsBack
		End Get
		Set(ByVal value As Boolean)
			mIsBack = value
			SetBackground()
		End Set
	End Property


	Private mBord As IBord
	Public Property Bord As IBord
		Get
			Return mBord
		End Get
		Set(ByVal value As IBord)
			mBord = value
			SetBord()
		End Set
	End Property

	Private mIsBord As Boolean = False
	Public Property IsBord As Boolean
		Get
			Return mIsBord
		End Get
		Set(ByVal value As Boolean)
			mIsBord = value
			SetBord()
		End Set
	End Property


	Private mTexte As ITexte
	Public Property Texte As ITexte
		Get
			Return mTexte
		End Get
		Set(ByVal value As ITexte)
			mTexte = value
			SetTexte()
		End Set
	End Property

	Private mIsTexte As Boolean = False
	Public Property IsTexte As Boolean
		Get
			Return mIsTexte
		End Get
		Set(ByVal value As Boolean)
			mIsTexte = value
			SetTexte()
		End Set
	End Property

	''' <summary>
	''' Does nothing while the flag is off or no background is set, which leaves the current image.
	''' Otherwise the background is drawn into a path covering a 16×16 bitmap, and that bitmap
	''' replaces Image.
	''' </summary>
	Private Sub SetBackground()
		If mIsBack = True And mBack IsNot Nothing Then
			Dim rect As Rectangle = New Rectangle(0, 0, 16, 16)
			Dim gpath As GraphicsPath = New GraphicsPath()
			gpath.AddRectangle(rect)
			Dim B As New Bitmap(16, 16)
			Dim G As Graphics = Drawing.Graphics.FromImage(B)
			mBack.Draw(G, gpath, True)
			G.Dispose()
			gpath.Dispose()
			MyBase.Image = B
		End If
	End Sub

	''' <summary>
	''' Follows the same pattern as SetBackground, but renders the border object into the 16×16
	''' bitmap.
	''' </summary>
	Private Sub SetBord()
		If mIsBord = True And mBord IsNot Nothing Then
			Dim rect As Rectangle = New Rectangle(0, 0, 16, 16)
			Dim gpath As GraphicsPath = New GraphicsPath()
			gpath.AddRectangle(rect)
			Dim B As New Bitmap(16, 16)
			Dim G As Graphics = Drawing.Graphics.FromImage(B)
			mBord.Draw(G, gpath, True)
			G.Dispose()
			gpath.Dispose()
			MyBase.Image = B
		End If
	End Sub

	Private Sub SetTexte()
		If mIsTexte = True And mTexte IsNot Nothing Then
			Dim rect As RectangleF = New RectangleF(0, 0, 16, 16)
			Dim gpath As GraphicsPath = New GraphicsPath()
			gpath.AddRectangle(rect)
			Dim B As New Bitmap(16, 16)
			Dim G As Graphics = Drawing.Graphics.FromImage(B)
			' The ITexte object passed in is changed here: its MacroTexte becomes "T" so that a
			' sample letter is drawn at 8,8, the centre of the 16×16 bitmap.
			mTexte.MacroTexte = "T"
			mTexte.Draw(G, 8, 8)
			G.Dispose()
			gpath.Dispose()
			MyBase.Image = B
		End If
	End Sub

	Protected Overrides Sub OnMouseEnter(ByVal eventargs As System.EventArgs)
		' The hover flag chooses the highlighted branch in OnPaint.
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
		' Only the left button changes the pressed state. Other buttons go straight to the base
		' handler.
		If mevent.Button = System.Windows.Forms.MouseButtons.Left Then
			mIsDown = False
			MyBase.OnMouseUp(mevent)
			Invalidate()
		Else
			MyBase.OnMouseUp(mevent)
		End If
	End Sub

	Protected Overrides Sub OnMouseDown(ByVal mevent As System.Windows.Forms.MouseEventArgs)
		' Only the left button sets the pressed state, which OnPaint shows with a darker hover
		' fill.
		If mevent.Button = System.Windows.Forms.MouseButtons.Left Then
			mIsDown = True
			MyBase.OnMouseDown(mevent)
			Invalidate()
		Else
			MyBase.OnMouseDown(mevent)
		End If
	End Sub

	''' <summary>
	''' MyClass.New runs the parameterless constructor first. The control is then added to the
	''' container, so it is disposed along with it.
	''' </summary>
	Public Sub New(ByVal Container As IContainer)
		MyClass.New()
		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
		Container.Add(Me)
	End Sub

	Public Sub New()
		' UserPaint hands all drawing to OnPaint, ResizeRedraw repaints on every resize, and
		' AllPaintingInWmPaint skips the separate background erase.
		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint, True)
		InitializeComponent()
	End Sub

	Protected Overrides Sub OnPaint(ByVal pevent As System.Windows.Forms.PaintEventArgs)
		Dim lRectangleFrame1 As RectangleF = _
		 New RectangleF(Me.ClientRectangle.X, Me.ClientRectangle.Y, _
						Me.ClientRectangle.Width, Me.ClientRectangle.Height)

		' The whole surface is cleared first, so the later fills only need to cover the clip
		' rectangle.
		pevent.Graphics.Clear(SystemColors.Control)
		pevent.Graphics.SmoothingMode = SmoothingMode.AntiAlias

		Dim dColor1, dColor2 As Color
		dColor1 = Déclarations.CONFIG.GENERAL.ToolWindowsC1
		dColor2 = Déclarations.CONFIG.GENERAL.ToolWindowsC2

		' While hovered, the clip area is filled with GradientActiveCaption if pressed and
		' GradientInactiveCaption if not, and gets a SteelBlue border.
		If mIsOnMe Then

			Dim rectF1 As New RectangleF(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
						pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

			If mIsDown Then
				Using grBrush As SolidBrush = New SolidBrush([SystemColors].GradientActiveCaption)
					pevent.Graphics.FillRectangle(grBrush, pevent.ClipRectangle)
				End Using
			Else
				Using grBrush As SolidBrush = New SolidBrush([SystemColors].GradientInactiveCaption)
					pevent.Graphics.FillRectangle(grBrush, pevent.ClipRectangle)
				End Using
			End If

			' Shrinking by 2 keeps the 1-pixel outline inside the control. For a 75×23 button the
			' rectangle is 0,0,73,21, so its edges fall on columns 0 and 73 and rows 0 and 21.
			Dim rect As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, _
						Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)
			Using p As Pen = New Pen(Color.SteelBlue, 1)
				pevent.Graphics.DrawRectangle(p, rect)
			End Using


		Else
			Dim rectT1 As Rectangle = _
			 New Rectangle(pevent.ClipRectangle.X, pevent.ClipRectangle.Y, _
						 pevent.ClipRectangle.Width, pevent.ClipRectangle.Height)

			' When not hovered, the face uses ButtonFace and the outline uses InactiveCaption.
			Using grBrush As SolidBrush = New SolidBrush([SystemColors].ButtonFace)
				pevent.Graphics.FillRectangle(grBrush, pevent.ClipRectangle)
			End Using

			'Dessine une bonne fois un bord
			Dim rect2 As New Rectangle(Me.ClientRectangle.X, Me.ClientRectangle.Y, _
						Me.ClientRectangle.Width - 2, Me.ClientRectangle.Height - 2)
			Using p As Pen = New Pen([SystemColors].InactiveCaption)
				pevent.Graphics.DrawRectangle(p, rect2)
			End Using
		End If

		'Dessine l'image
		If Image IsNot Nothing Then
			' The image is scaled to 16×16 at x=4 and centred vertically. For a height of 23,
			' CInt(7/2) rounds 3.5 to 4. The text area then starts 24 pixels in, to the right of
			' the icon.
			Using bmpIcon As New Bitmap(Image, 16, 16)
				pevent.Graphics.DrawImage(bmpIcon, 4, CInt((Me.ClientRectangle.Height - 16) / 2))
			End Using
			lRectangleFrame1 = New RectangleF(Me.ClientRectangle.X + 24, Me.ClientRectangle.Y, _
					 Me.ClientRectangle.Width - 24, Me.ClientRectangle.Height)
		End If

		' The text is centred both ways, either in the whole client area or in the area to the
		' right of the icon.
		Dim lFormat As StringFormat = New StringFormat()
		lFormat.Alignment = StringAlignment.Center
		lFormat.LineAlignment = StringAlignment.Center

		' Draw text using supplied font, formatting, clipping and brush.
		Using textBrush As New SolidBrush(ForeColor)
			pevent.Graphics.DrawString(Me.Text, Me.Font, _
				textBrush, lRectangleFrame1, lFormat)
		End Using

		' Tidy up.
		lFormat.Dispose()
	End Sub

	''' <summary>
	''' Returns a new path made of the single rectangle passed in, and the caller must dispose it.
	''' </summary>
	Private Function GetRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath

		Dim grPath As GraphicsPath = New GraphicsPath()
		grPath.AddRectangle(rect)

		Return grPath

	End Function


End Class
