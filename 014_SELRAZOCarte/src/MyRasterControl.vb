Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Carte.Base.Bases
Imports Selrazo.Carte.Base.Annotations
Imports Selrazo.Carte.Formes
Partial Public Class MyRasterControl

    Private m_MouseButtons As MouseButtons
    Private m_OriginalImage As Bitmap
    Private m_PanStartPoint As Point
    Private m_Origin As Point
    Private m_Coordonnees As Point
    Private g As Graphics
    Private SrcRect As Rectangle
    Private DestRect As Rectangle
    Private m_ZoomOnMouseWheel As Boolean
    Private m_ZoomFactor As Double

    ''' <summary>
    ''' mPts must be set before the first paint, because DrawPoints reads it without a Nothing
    ''' check.
    ''' </summary>
    Friend mPts As ArrayList	'Liste des Points Enregistre (PointF)
    Friend mPtsRef As ArrayList 	'Liste des Points Enregistre (PointF)
	Friend PtEnCours As PointF
	Friend Event ChangeCoordonnees(ByVal Pt As Point)
	Friend Event SetCoordonnees(ByVal Pt As Point)

	Public Property Image() As Image
            Get
                Return Me.m_OriginalImage
            End Get
            Set(ByVal value As Image)
                If value Is Nothing Then
                    Me.m_OriginalImage = Nothing
                    Me.Invalidate()
                    Exit Property
                End If

                Dim SourceRect As New Rectangle(0, 0, value.Width, value.Height)
                ' Only a Bitmap is accepted; any other Image type fails the cast. Assigning
                ' Nothing clears the image and repaints.
                Me.m_OriginalImage = CType(value, Bitmap)
                Me.Invalidate()

            End Set
        End Property

        Public Property initialimage() As Image
            Get
                Return Me.m_OriginalImage
            End Get
            Set(ByVal value As Image)
                Me.Image = value
            End Set
        End Property

        ''' <summary>
        ''' Hides the base property: it always returns Nothing and ignores assignments.
        ''' </summary>
        Public Shadows Property BackgroundImage() As Image
            Get
                Return Nothing
            End Get
            Set(ByVal value As Image)
            End Set
        End Property


        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            e.Graphics.Clear(Me.BackColor)

            ' Points are drawn after the image so the marks stay on top.
            Me.DrawImage(e.Graphics)
            Me.DrawPoints(e.Graphics)

            MyBase.OnPaint(e)
        End Sub
#Region "Propriétés publiques"

        ''' <summary> Bouton bloqué sur lequel se déclenche la fonction déplacement de l'image </summary>
        Public Property PanButton() As MouseButtons
            Get
                Return Me.m_MouseButtons
            End Get
            Set(ByVal value As MouseButtons)
                Me.m_MouseButtons = value
            End Set
        End Property

        ''' <summary> Activation ou désactivation du zoom par molette de la souris sur l'image </summary>
        Public Property ZoomOnMouseWheel() As Boolean

            Get
                Return Me.m_ZoomOnMouseWheel
            End Get
            Set(ByVal value As Boolean)
                Me.m_ZoomOnMouseWheel = value
            End Set
        End Property

        ''' <summary> Facteur de zoom, par défaut=1.0 </summary>
        Public Property ZoomFactor() As Double
            Get
                Return Me.m_ZoomFactor
            End Get
            Set(ByVal value As Double)
                Me.m_ZoomFactor = value
                ' Zoom is kept within 0.05 to 16. Wheel zoom goes through this setter, so it is
                ' clamped too.
                If Me.m_ZoomFactor > 16 Then
                    Me.m_ZoomFactor = 16
                End If

                If Me.m_ZoomFactor < 0.05 Then
                    Me.m_ZoomFactor = 0.05
                End If

                Me.Invalidate()
            End Set
        End Property

        ''' <summary> Origine (en haut à gauche) de l'image source à redimmensioner. </summary>
        Public Property Origin() As System.Drawing.Point
            Get
                Return Me.m_Origin
            End Get
            Set(ByVal value As System.Drawing.Point)
                Me.m_Origin = value
                Me.Invalidate()
            End Set
        End Property

#End Region

#Region "Méthodes publiques"

        ''' <summary>Affichage en taille réelle</summary>
        Public Sub ShowActualSize()
            ' Only the zoom is reset. Unlike ResetImage, the origin stays where it was.
            Me.m_ZoomFactor = 1.0
            Me.Invalidate()
        End Sub

        ''' <summary>Réinitialisation aux valeurs passées au démarrage</summary>
        Public Sub ResetImage()
            Me.m_Origin.X = 0
            Me.m_Origin.Y = 0
            Me.m_ZoomFactor = 1.0
            Me.Invalidate()
        End Sub
#End Region

#Region "Méthodes privées"

		''' <summary>
		''' The control starts at zoom 1, panning with the left button, and takes the moves, the
		''' wheel and the press that starts a pan.
		''' </summary>
		Public Sub New()
			InitializeComponent()
			m_ZoomFactor = 1.0
			m_MouseButtons = MouseButtons.Left
			mPts = New ArrayList
			AddHandler MouseMove, AddressOf ImageViewer_MouseMove
			AddHandler MouseWheel, AddressOf ImageViewer_MouseWheel
			AddHandler MouseDown, AddressOf ImageViewer_MouseDown
		End Sub

		''' <summary>
		''' A press is where a pan starts; it also gives the control the focus the wheel needs.
		''' </summary>
		Private Sub ImageViewer_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
			m_PanStartPoint = e.Location
			Focus()
		End Sub

		''' <summary>
		''' The part of the image from Origin, at the zoom, fills the control.
		''' </summary>
		Private Sub DrawImage(ByVal g As Graphics)
			If m_OriginalImage Is Nothing Then Exit Sub
			SrcRect = New Rectangle(m_Origin.X, m_Origin.Y, CInt(ClientSize.Width / m_ZoomFactor), CInt(ClientSize.Height / m_ZoomFactor))
			DestRect = New Rectangle(0, 0, ClientSize.Width, ClientSize.Height)
			g.DrawImage(m_OriginalImage, DestRect, SrcRect, GraphicsUnit.Pixel)
		End Sub

		'Dessine les Points
		Private Sub DrawPoints(ByVal g As Graphics)
			Dim penR As New Pen(Color.Red)
			Dim penV As Pen
			Dim PtTrans As PointF
			For I As Integer = 0 To mPts.Count - 1
				PtTrans = GetPointTransform(CType(mPts.Item(I), PointF))
				g.DrawLine(penR, PtTrans.X - 4, PtTrans.Y, PtTrans.X + 4, PtTrans.Y)
				g.DrawLine(penR, PtTrans.X, PtTrans.Y - 4, PtTrans.X, PtTrans.Y + 4)
				g.DrawString("Pt " & I.ToString, Font, Brushes.Red, PtTrans.X + 10, PtTrans.Y - 4)
			Next
			penR.Dispose()
			' A current point with X or Y at zero or below is not drawn, so the default PointF
			' counts as none.
			If PtEnCours.X > 0 And PtEnCours.Y > 0 Then
				penV = New Pen(Color.Green)
				PtTrans = GetPointTransform(PtEnCours)
				g.DrawLine(penV, PtTrans.X - 4, PtTrans.Y, PtTrans.X + 4, PtTrans.Y)
				g.DrawLine(penV, PtTrans.X, PtTrans.Y - 4, PtTrans.X, PtTrans.Y + 4)
                penV.Dispose()
            End If
        End Sub

		'Sert à traduire les coordonnées en fonction de l'image Origin et du Zoom
		Private Function GetPointTransform(ByVal Pt As PointF) As PointF
			Dim ptrans As New PointF
			' Image to screen: point (150, 80) with origin (100, 50) and zoom 2 gives (100, 60).
			ptrans.X = (Pt.X - m_Origin.X) * m_ZoomFactor
			ptrans.Y = (Pt.Y - m_Origin.Y) * m_ZoomFactor
			GetPointTransform = ptrans
		End Function

        ''' <summary>Déplacement de l'image en maintenant enfoncé le bouton de la souris (sans zoom)</summary>
        Private Sub ImageViewer_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

			'Limit du déplacement de l'image
			m_Coordonnees.X = CInt(m_Origin.X + e.X / m_ZoomFactor)
			m_Coordonnees.Y = CInt(m_Origin.Y + e.Y / m_ZoomFactor)
			RaiseEvent ChangeCoordonnees(m_Coordonnees)
			' The buttons held must equal PanButton exactly.
			If e.Button = Me.m_MouseButtons AndAlso Me.m_OriginalImage IsNot Nothing Then
				' The drag is in screen pixels, and dividing by zoom turns it into image pixels. A
				' 20 px drag at zoom 2 moves the origin by 10.
				Dim xMove As Integer = m_PanStartPoint.X - e.X
				Dim yMove As Integer = m_PanStartPoint.Y - e.Y

				m_Origin.X = CInt(m_Origin.X + xMove / Me.m_ZoomFactor)
				m_Origin.Y = CInt(m_Origin.Y + yMove / Me.m_ZoomFactor)

				If m_Origin.X < 0 Then
					m_Origin.X = 0
				End If

				If m_Origin.Y < 0 Then
					m_Origin.Y = 0
				End If

				' Keeps the view inside the image: width 1000, client 400 and zoom 2 give a
				' maximum origin X of 800. An image must be set while panning.
				If m_Origin.X > Me.m_OriginalImage.Width - Me.ClientSize.Width / Me.m_ZoomFactor Then
					m_Origin.X = CInt(Me.m_OriginalImage.Width - Me.ClientSize.Width / Me.m_ZoomFactor)
				End If

				If m_Origin.Y > Me.m_OriginalImage.Height - Me.ClientSize.Height / Me.m_ZoomFactor Then
					m_Origin.Y = CInt(Me.m_OriginalImage.Height - Me.ClientSize.Height / Me.m_ZoomFactor)
				End If


				' When the image is smaller than the view at this zoom, the maximum is negative,
				' so this second check puts the origin back to 0. It must come after the upper
				' clamp.
				If m_Origin.X < 0 Then
					m_Origin.X = 0
				End If

				If m_Origin.Y < 0 Then
					m_Origin.Y = 0
				End If

				' The start point moves with each event, so the next delta is incremental.
				m_PanStartPoint.X = e.X
				m_PanStartPoint.Y = e.Y
				Invalidate()

			End If


		End Sub

		Private Sub MyRasterControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
			' Raised on any button release, with the last coordinates computed on mouse move.
			RaiseEvent SetCoordonnees(m_Coordonnees)
		End Sub

        ''' <summary>Zoom par la molette de la souris(positif pour un zoomIn et négatif pour un zoomOut)</summary>
        Private Sub ImageViewer_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If Not Me.ZoomOnMouseWheel Then
                Return
            End If
            If e.Delta > 0 Then
                ' Each wheel event scales by 10% whatever the size of Delta, rounded to two
                ' decimals: 1.0, 1.1, 1.21, 1.33. Origin is unchanged, so the zoom anchors at the
                ' top-left corner.
                Me.ZoomFactor = Math.Round(Me.ZoomFactor * 1.1, 2)
            ElseIf e.Delta < 0 Then
                Me.ZoomFactor = Math.Round(Me.ZoomFactor * 0.9, 2)
            End If
        End Sub

#End Region


    End Class
