' Puts a Cyotek colour grid inside a tool-strip drop-down and wraps it in a split button that
' shows and edits a MyBackground colour. The drop-down owns the grid, closes on a swatch click or
' on Enter, and then raises ColorChanged. The split button listens to it, copies the colour into
' its own Color and raises its own ColorChanged. Both Color setters ignore equal values, which
' ends the round trip in which the button pushes its colour back into the drop-down.
' ChangeColorPalette replaces the drop-down to switch palettes, and the button's main part opens a
' ColorPickerDialog instead of the grid.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports Cyotek.Windows.Forms

Imports Selrazo.Windows.Forms

Namespace Dessin.Colors.ToolStripControllerHosts

#Region "Classes pour faire apparaitre le sélecteur de couleur dans une Toolstrip"

  <DefaultProperty("Color")> _
  <DefaultEvent("ColorChanged")> _
  Friend Class ToolStripColorPickerDropDown
    Inherits ToolStripDropDown

    ''' <summary>
    ''' The last colour chosen or assigned. Both constructors start it as white.
    ''' </summary>
    Private _color As MyBackground

    ''' <summary>
    ''' Shows the web-safe palette in 16 columns. The button uses this form when it needs a
    ''' drop-down before any palette has been set.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      Host = New ColorGrid(ColorPalettes.WebSafe) With {.AutoSize = True, .Columns = 16}

      AddHandler Host.MouseClick, AddressOf HostMouseClickHandler
      AddHandler Host.KeyDown, AddressOf HostKeyDownHandler

      Color = New MyBackground(System.Drawing.Color.White)

      Me.Items.Add(New ToolStripControlHost(Host))
    End Sub
    Public Sub New(p As MyColorCollection)
      MyBase.New()

      Host = New ColorGrid(p) With {.AutoSize = True, .Columns = 16}

      AddHandler Host.MouseClick, AddressOf HostMouseClickHandler
      AddHandler Host.KeyDown, AddressOf HostKeyDownHandler

      Color = New MyBackground(System.Drawing.Color.White)

      Me.Items.Add(New ToolStripControlHost(Host))
    End Sub
    ''' <summary>
    ''' A new value is applied only when MyBackground's &lt;&gt; operator reports a difference.
    ''' OnColorChanged then copies it into the grid and raises ColorChanged.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Color As MyBackground
      Get
        Return _color
      End Get
      Set(ByVal value As MyBackground)
        If Color <> value Then
          _color = value

          OnColorChanged(EventArgs.Empty)
        End If
      End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Host As ColorGrid
      Get
        Return m_Host
      End Get
      Private Set(ByVal value As ColorGrid)
        m_Host = value
      End Set
    End Property
    Private m_Host As ColorGrid


    ''' <summary>
    ''' Enter closes the drop-down and takes the grid's current colour. Escape closes it and leaves
    ''' Color unchanged.
    ''' </summary>
    Private Sub HostKeyDownHandler(ByVal sender As Object, ByVal e As KeyEventArgs)
      Select Case e.KeyCode
        Case Keys.Enter
          Close(ToolStripDropDownCloseReason.Keyboard)

          Color = Host.Color
        Case Keys.Escape
          Close(ToolStripDropDownCloseReason.Keyboard)
      End Select
    End Sub

    ''' <summary>
    ''' HitTest returns index -1 when the pointer is over no swatch, and such clicks keep the
    ''' drop-down open. A swatch click closes it and assigns that swatch's colour.
    ''' </summary>
    Private Sub HostMouseClickHandler(ByVal sender As Object, ByVal e As MouseEventArgs)
      Dim info As ColorHitTestInfo

      info = Host.HitTest(e.Location)

      If info.Index <> -1 Then
        Close(ToolStripDropDownCloseReason.ItemClicked)

        Color = info.Color
      End If
    End Sub

    ''' <summary>
    ''' Clears Items first so the host is removed, then detaches the grid's handlers before
    ''' disposing the grid.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing Then
        Items.Clear()

        RemoveHandler Host.MouseClick, AddressOf HostMouseClickHandler
        RemoveHandler Host.KeyDown, AddressOf HostKeyDownHandler
        Host.Dispose()
        Host = Nothing
      End If

      MyBase.Dispose(disposing)
    End Sub

    Protected Overridable Sub OnColorChanged(e As EventArgs)
      Host.Color = Color

      RaiseEvent ColorChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Focus goes to the grid so that its KeyDown handler receives Enter and Escape.
    ''' </summary>
    Protected Overrides Sub OnOpened(e As EventArgs)
      MyBase.OnOpened(e)

      Host.Focus()
    End Sub

    ''' <summary>
    ''' Before the drop-down shows, the grid takes the renderer's drop-down background when a
    ''' professional renderer is used, and the grid is set to Color again.
    ''' </summary>
    Protected Overrides Sub OnOpening(e As CancelEventArgs)
      MyBase.OnOpening(e)

      Dim renderer As ToolStripProfessionalRenderer

      renderer = TryCast(Me.Renderer, ToolStripProfessionalRenderer)
      If renderer IsNot Nothing Then
        Host.BackColor = renderer.ColorTable.ToolStripDropDownBackground
      End If

      Host.Color = Color
    End Sub

    <Category("Property Changed")> _
    Public Event ColorChanged As EventHandler

  End Class


  <DefaultProperty("Color")> _
  <DefaultEvent("ColorChanged")> _
  <System.Windows.Forms.Design.ToolStripItemDesignerAvailability((System.Windows.Forms.Design.ToolStripItemDesignerAvailability.ToolStrip Or System.Windows.Forms.Design.ToolStripItemDesignerAvailability.StatusStrip))> _
  Public Class ToolStripColorPickerSplitButton
    Inherits ToolStripSplitButton

    ''' <summary>
    ''' Starts black. No drop-down exists until a palette is set, Host is read, or the base class
    ''' asks for one.
    ''' </summary>
    Public Sub New()
      MyBase.New()

      Color = New MyBackground(System.Drawing.Color.Black)
    End Sub

    ' Methods 

    Public Sub ChangeColorPalette(p As ColorPalette)
      ' The old drop-down is unhooked and disposed before a new one is built from
      ' ColorPalettes.GetPalette(p) and hooked to DropDownColorChangedHandler.
      If _dropDown IsNot Nothing Then

        RemoveHandler _dropDown.ColorChanged, AddressOf DropDownColorChangedHandler
        _dropDown.Dispose()
        _dropDown = Nothing
      End If

      Dim MaPalette As MyColorCollection = ColorPalettes.GetPalette(p)

      _dropDown = New ToolStripColorPickerDropDown(MaPalette)
      AddHandler _dropDown.ColorChanged, AddressOf DropDownColorChangedHandler
      ' The base class keeps the drop-down it first made, so it is handed the new one (Mono
      ' refuses a drop-down of Nothing).
      DropDown = _dropDown

    End Sub


    ' Properties 

    <Category("Data")> _
 <DefaultValue(GetType(System.Drawing.Color), "Black")> _
    Public Overridable Property Color As MyBackground
      Get
        Return _color
      End Get
      Set(ByVal value As MyBackground)
        ' Only a different value triggers OnColorChanged. This check stops the loop in which the
        ' drop-down's change sets this Color, and this Color then sets the drop-down's Color back
        ' to the same value.
        If Color <> value Then
          _color = value

          OnColorChanged(EventArgs.Empty)
        End If
      End Set
    End Property
    Private _color As MyBackground

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows Property DropDown As ToolStripDropDown
      Get
        Return MyBase.DropDown
      End Get
      Set(ByVal value As ToolStripDropDown)
        MyBase.DropDown = value
      End Set
    End Property
    ''' <summary>
    ''' Reading Host creates the default web-safe drop-down if none exists yet.
    ''' </summary>
    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property Host As ColorGrid
      Get
        EnsureDropDownIsCreated()

        Return _dropDown.Host
      End Get
    End Property
    ' Private Methods 

    Private Sub DropDownColorChangedHandler(ByVal sender As Object, ByVal e As EventArgs)
      ' Copies the drop-down's pick into Color, which repaints the button and raises its
      ' ColorChanged.
      Me.Color = _dropDown.Color
    End Sub


    Private Sub EnsureDropDownIsCreated()
      If _dropDown Is Nothing Then
        _dropDown = New ToolStripColorPickerDropDown()
        AddHandler _dropDown.ColorChanged, AddressOf DropDownColorChangedHandler

      End If
    End Sub
    ' Overridden Methods 

    Protected Overrides Function CreateDefaultDropDown() As ToolStripDropDown
      ' The base class calls this when it needs a drop-down. Returning _dropDown makes it use the
      ' instance whose ColorChanged is already handled.
      EnsureDropDownIsCreated()

      Return _dropDown
    End Function

    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing Then
        If _dropDown IsNot Nothing Then
          ' Not detached: Mono refuses a drop-down of Nothing, and disposing it twice is harmless.
          _dropDown.Dispose()
          RemoveHandler _dropDown.ColorChanged, AddressOf DropDownColorChangedHandler
          _dropDown = Nothing
        End If
      End If

      MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' The main button part opens the full dialog, seeded with the interior's first colour. On OK
    ''' that colour is changed inside the existing MyBackground rather than through the Color
    ''' setter, so OnColorChanged is called directly to repaint and raise ColorChanged.
    ''' </summary>
    Protected Overrides Sub OnButtonClick(e As EventArgs)
      MyBase.OnButtonClick(e)
      Using dialog As New ColorPickerDialog
        dialog.Color = Me.Color.Interieur.Col1
        If dialog.ShowDialog(Me.GetCurrentParent()) = DialogResult.OK Then
          Me.Color.Interieur.Col1 = dialog.Color
          Me.OnColorChanged(EventArgs.Empty)
        End If
      End Using
    End Sub
    ''' <summary>
    ''' Invalidate makes OnPaint redraw the colour strip. The drop-down, once created, is given the
    ''' same value.
    ''' </summary>
    Protected Overridable Sub OnColorChanged(e As EventArgs)
      Invalidate()

      If _dropDown IsNot Nothing Then
        _dropDown.Color = Color
      End If

      RaiseEvent ColorChanged(Me, e)
    End Sub

    Protected Overrides Sub OnDropDownShow(e As EventArgs)
      EnsureDropDownIsCreated()

      MyBase.OnDropDownShow(e)
    End Sub

    ''' <summary>
    ''' After the normal button drawing, the interior of Color is painted into the 4-pixel strip
    ''' from GetUnderlineRectangle.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
      Dim bounds As Rectangle

      MyBase.OnPaint(e)

      bounds = GetUnderlineRectangle(e.Graphics)

      Me.Color.Interieur.DrawRectangle(e.Graphics, bounds)

    End Sub

    ''' <summary>
    ''' Places the strip under the image when image and text are both shown, under the image alone,
    ''' under the text, or across the content otherwise. Example: ImageAndText with a 16×16 image
    ''' and ButtonBounds Top 0 and Height 22 gives underlineTop 12, y = 0 + 12 + (22 − 16) / 2 = 15,
    ''' and width 16.
    ''' </summary>
    Private Function GetUnderlineRectangle(g As Graphics) As Rectangle
      Const Height As Integer = 4

      Dim x As Integer
      Dim y As Integer
      Dim width As Integer

      x = Me.ContentRectangle.Left
      ' Default y puts the 4-pixel strip one pixel above the content bottom. The Image, Text and
      ' fallback branches keep this value.
      y = Me.ContentRectangle.Bottom - (Height + 1)

      If Me.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText AndAlso Me.Image IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.Text) Then
        Dim underlineTop As Integer

        underlineTop = Me.Image.Height - Height
        width = Me.Image.Width
        y = CInt((ButtonBounds.Top + underlineTop) + ((ButtonBounds.Height - Me.Image.Height) / 2))

        ' ImageBeforeText and any relation not listed keep x at the content's left edge.
        Select Case Me.TextImageRelation
          Case TextImageRelation.ImageBeforeText
          Case TextImageRelation.TextBeforeImage
            x = ButtonBounds.Right - (width + ButtonBounds.Left + 2)
            Exit Select

          Case TextImageRelation.ImageAboveText
            x = CInt(ButtonBounds.Left + ((ButtonBounds.Width - Me.Image.Width) / 2))
            y = ButtonBounds.Top + underlineTop + 2
            Exit Select

          Case TextImageRelation.TextAboveImage
            x = CInt(ButtonBounds.Left + ((ButtonBounds.Width - Me.Image.Width) / 2))
            y = Me.ContentRectangle.Bottom - Height
            Exit Select

          Case TextImageRelation.Overlay
            x = CInt(ButtonBounds.Left + ((ButtonBounds.Width - Me.Image.Width) / 2))
            y = CInt((ButtonBounds.Top + underlineTop) + ((ButtonBounds.Height - Me.Image.Height) / 2))
            Exit Select
          Case Else
        End Select
      ElseIf Me.DisplayStyle = ToolStripItemDisplayStyle.Image AndAlso Me.Image IsNot Nothing Then
        width = Me.Image.Width
      ElseIf Me.DisplayStyle = ToolStripItemDisplayStyle.Text AndAlso Not String.IsNullOrEmpty(Me.Text) Then
        width = TextRenderer.MeasureText(g, Me.Text, Me.Font).Width
      Else
        ' The fallback width leaves equal margins. Example: a ButtonBounds width of 32 and a
        ' content left of 2 give a width of 28.
        width = ButtonBounds.Width - (Me.ContentRectangle.Left * 2)
      End If

      Return New Rectangle(x, y, width, Height)
    End Function

    ' Events 

    <Category("Property Changed")> _
    Public Event ColorChanged As EventHandler

    Private _dropDown As ToolStripColorPickerDropDown
  End Class

#End Region

End Namespace
