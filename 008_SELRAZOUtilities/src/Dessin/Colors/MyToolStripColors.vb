' Builds a toolbar with colour buttons for fill, border and text, plus a palette selector, and
' raises each button's colour change again as an event of the strip. Constructing the strip leaves
' it empty. Initialize calls SetPalette, which disposes the previous items, reads the layout
' properties and creates every item again. Picking a palette name in the drop-down goes through
' Palette_changed back into SetPalette, so each choice rebuilds the whole strip. The chosen
' palette and the mouse-button flag are Shared fields, so every instance of the class uses the
' same values.
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin.Colors.ToolStripControllerHosts
Imports Selrazo.Windows.Forms

Namespace Dessin.Colors

  Public Class MyToolStripColors
    Inherits ToolStrip

    ''' <summary>
    ''' Shared by every strip. SetPalette overwrites it, so a palette picked in one strip becomes
    ''' the starting palette of any strip initialized after that.
    ''' </summary>
    Public Shared CurrentColorPalette As ColorPalette = Utilities.Dessin.Colors.ColorPalette.WebSafe

#Region "Overriding double click"

#Region "Windows messages"
    Private Const WM_LBUTTONDOWN As UInt32 = &H201
    Private Const WM_LBUTTONUP As UInt32 = &H202
#End Region

    ''' <summary>
    ''' True while a left-button down has been seen and no up has matched it yet. Because it is
    ''' Shared, all strip instances use the same flag.
    ''' </summary>
    Private Shared down As Boolean = False

    ''' <summary>
    ''' When a left-button up arrives with no recorded down, a made-up down is passed to the base
    ''' class first, so the item under the pointer still gets a down/up pair. Example: an up arrives
    ''' with down = False, so the base sees a down and then the up, and the flag stays False.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
      If m.Msg = WM_LBUTTONUP And down = False Then
        m.Msg = WM_LBUTTONDOWN
        MyBase.WndProc(m)
        m.Msg = WM_LBUTTONUP
      End If

      If m.Msg = WM_LBUTTONDOWN Then
        down = True
      End If

      If m.Msg = WM_LBUTTONUP Then
        down = False
      End If

      MyBase.WndProc(m)
    End Sub
#End Region

    Public Event FondChanged(sender As Object, e As EditColorCancelEventArgs)
    Public Event BordChanged(sender As Object, e As EditColorCancelEventArgs)
    Public Event TextChanged(sender As Object, e As EditColorCancelEventArgs)

    '---- Propriétés --------------------------------------------------------------------------
    Private mButtonHeight As Integer = 24
    ''' <summary>
    ''' Height in pixels given to each item's Size when SetPalette builds it. Changing it later has
    ''' no effect until the strip is rebuilt.
    ''' </summary>
    Public Property ButtonHeight As Integer
      Get
        Return mButtonHeight
      End Get
      Set(value As Integer)
        mButtonHeight = value
      End Set
    End Property

#Region "Propriétés"
    ''' <summary>
    ''' Only SetPalette reads these settings, so set them before Initialize or before the next
    ''' palette change.
    ''' </summary>
    Private mIsText As Boolean = False
    ''' <summary>
    ''' When True, a text-colour button is added. It is off by default, unlike the fill and border
    ''' buttons.
    ''' </summary>
    Public Property IsText As Boolean
      Get

        Return mIsText

      End Get
      Set(value As Boolean)
        mIsText = value
      End Set
    End Property
    ''' <summary>
    ''' Applied to the palette button and to each colour button when they are created.
    ''' </summary>
    Private mDisplayStyle As System.Windows.Forms.ToolStripItemDisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
    Public Property DisplayStyle As System.Windows.Forms.ToolStripItemDisplayStyle
      Get

        Return mDisplayStyle

      End Get
      Set(value As System.Windows.Forms.ToolStripItemDisplayStyle)
        mDisplayStyle = value
      End Set
    End Property

    Private mIsBack As Boolean = True
    Public Property IsBack As Boolean
      Get

        Return mIsBack

      End Get
      Set(value As Boolean)
        mIsBack = value
      End Set
    End Property

    Private mIsBord As Boolean = True
    Public Property IsBord As Boolean
      Get

        Return mIsBord

      End Get
      Set(value As Boolean)
        mIsBord = value
      End Set
    End Property
    Private mIsLabel As Boolean = True
    Public Property IsLabel As Boolean
      Get

        Return mIsLabel

      End Get
      Set(value As Boolean)
        mIsLabel = value
      End Set
    End Property
    Private mLabel As String = ""
    ''' <summary>
    ''' Text of the leading label. An empty string adds no label, because VB treats Nothing as equal
    ''' to an empty string.
    ''' </summary>
    Public Property Label As String
      Get

        Return mLabel

      End Get
      Set(value As String)
        mLabel = value
      End Set
    End Property
#End Region

    ''' <summary>
    ''' Items are built here, not in the constructor; until this is called the toolbar is empty.
    ''' </summary>
    ''' <summary>
    ''' An empty strip; Initialize adds its colour buttons with the current palette.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub
    ''' <summary>
    ''' Call this once the properties are set. It rebuilds the strip with the shared current
    ''' palette.
    ''' </summary>
    Public Sub Initialize()

      SetPalette(CurrentColorPalette)

    End Sub
    ''' <summary>
    ''' Rebuilds every item for palette p between SuspendLayout and ResumeLayout. Old items still in
    ''' Items are disposed with their handlers removed, and then Items is cleared, so repeated calls
    ''' do not stack buttons.
    ''' </summary>
    Private Sub SetPalette(p As ColorPalette)
      Me.SuspendLayout()
      CurrentColorPalette = p

      Me.AutoSize = True
      '---- On enlève les controles
      If toolLabel IsNot Nothing Then
        If Me.Items.Contains(toolLabel) = True Then
          toolLabel.Dispose()
          toolLabel = Nothing

        End If
      End If
      If DDB1 IsNot Nothing Then
        If Me.Items.Contains(DDB1) = True Then
          RemoveHandler DDB1.DropDownItemClicked, AddressOf Palette_changed
          DDB1.Dispose()
          DDB1 = Nothing
        End If
      End If
      If spBack IsNot Nothing Then
        If Me.Items.Contains(spBack) Then
          RemoveHandler spBack.ColorChanged, AddressOf spBack_ColorChanged
          spBack.Dispose()
          spBack = Nothing
        End If
      End If
      If spBord IsNot Nothing Then
        If Me.Items.Contains(spBord) Then
          RemoveHandler spBord.ColorChanged, AddressOf spBord_ColorChanged
          spBord.Dispose()
          spBord = Nothing
        End If
      End If
      If spText IsNot Nothing Then
        If Me.Items.Contains(spText) Then
          RemoveHandler spText.ColorChanged, AddressOf spText_ColorChanged
          spText.Dispose()
          spText = Nothing
        End If
      End If

      Me.Items.Clear()

      ' The label is only created here. It is added to Items further down, once the order of items
      ' is fixed.
      If mIsLabel = True And mLabel <> Nothing Then
        toolLabel = New ToolStripLabel
        toolLabel.Name = "toolLabel"
        toolLabel.Text = mLabel
      End If

      '-----------------------------------------------------------------
      DDB1 = New System.Windows.Forms.ToolStripSplitButton()
      DDB1.DisplayStyle = mDisplayStyle
      DDB1.Image = My.Resources.Resources.palette_load
      DDB1.ImageTransparentColor = System.Drawing.Color.Magenta
      DDB1.Name = "DDB1"
      DDB1.Size = New System.Drawing.Size(29, mButtonHeight)
      DDB1.Text = "Palette"
      DDB1.ToolTipText = "Changer de palette de couleurs"
      ' One menu entry per ColorPalette name. Palette_changed parses the clicked entry's text back
      ' into the enum.
      Dim i As String
      For Each i In System.Enum.GetNames(GetType(ColorPalette))
        DDB1.DropDownItems.Add(New ToolStripMenuItem(i))
      Next

      AddHandler DDB1.DropDownItemClicked, AddressOf Palette_changed

      ' Each colour button gets its own drop-down for palette p and starts from a MyBackground
      ' built with False. Its caption and tooltip come from the LANGTOOLTIPS entry keyed by its
      ' Tag, and keep their defaults when no entry exists.
      If mIsBack = True Then
        '-----------------------------------------------------------------
        spBack = New ToolStripColorPickerSplitButton
        spBack.DisplayStyle = mDisplayStyle
        spBack.ChangeColorPalette(p)
        spBack.Color = New MyBackground(False)
        spBack.Image = My.Resources.Resources.fill
        spBack.ImageTransparentColor = System.Drawing.Color.Magenta
        spBack.Name = "spBack"
        spBack.Size = New System.Drawing.Size(32, mButtonHeight)
        spBack.Tag = "C_BACK_SEL"
        Dim ControleToolTipBack = Déclarations.LANGTOOLTIPS.GetItemByNumber(spBack.Tag)
        If ControleToolTipBack Is Nothing = False Then
          spBack.ToolTipText = ControleToolTipBack.ToString
          spBack.Text = ControleToolTipBack.ToString
        End If
        AddHandler spBack.ColorChanged, AddressOf spBack_ColorChanged
      End If
      If mIsBord = True Then
        '-----------------------------------------------------------------
        spBord = New ToolStripColorPickerSplitButton
        spBord.DisplayStyle = mDisplayStyle
        spBord.ChangeColorPalette(p)
        spBord.Color = New MyBackground(False)
        spBord.Image = My.Resources.Resources.fill
        spBord.ImageTransparentColor = System.Drawing.Color.Magenta
        spBord.Name = "spBord"
        spBord.Size = New System.Drawing.Size(32, mButtonHeight)
        spBord.Tag = "C_BORD_SEL"
        Dim ControleToolTipBord = Déclarations.LANGTOOLTIPS.GetItemByNumber(spBord.Tag)
        If ControleToolTipBord Is Nothing = False Then
          spBord.ToolTipText = ControleToolTipBord.ToString
          spBord.Text = ControleToolTipBord.ToString
        End If
        AddHandler spBord.ColorChanged, AddressOf spBord_ColorChanged
      End If
      If mIsText = True Then
        '-----------------------------------------------------------------
        spText = New ToolStripColorPickerSplitButton
        spText.DisplayStyle = mDisplayStyle
        ' This caption stays only if no tooltip entry is found for the tag below.
        spText.Text = "Text"
        spText.ChangeColorPalette(p)
        spText.Color = New MyBackground(False)
        spText.Image = My.Resources.Resources.text
        spText.ImageTransparentColor = System.Drawing.Color.Magenta
        spText.Name = "spText"
        spText.Size = New System.Drawing.Size(32, mButtonHeight)
        spText.Tag = "C_ETIQUETTES_SEL"
        Dim ControleToolTipText = Déclarations.LANGTOOLTIPS.GetItemByNumber(spText.Tag)
        If ControleToolTipText Is Nothing = False Then
          spText.ToolTipText = ControleToolTipText.ToString
          spText.Text = ControleToolTipText.ToString
        End If
        AddHandler spText.ColorChanged, AddressOf spText_ColorChanged
      End If
      ' Items go in a fixed order: label, fill, border, text, and the palette button last.
      If mIsLabel = True And toolLabel IsNot Nothing Then Me.Items.Add(toolLabel)
      If mIsBack = True Then Me.Items.Add(spBack)
      If mIsBord = True Then Me.Items.Add(spBord)
      If mIsText = True Then Me.Items.Add(spText)
      Me.Items.Add(DDB1)

      Me.Refresh()
      Me.ResumeLayout(True)
    End Sub

    ''' <summary>
    ''' TryParse ignores case. On failure p would hold the enum's default value, but the entries
    ''' come from GetNames, so the text matches a name. The whole strip, this drop-down included, is
    ''' then rebuilt.
    ''' </summary>
    Private Sub Palette_changed(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs)

      Dim choix As String = e.ClickedItem.Text

      Dim p As ColorPalette
      [Enum].TryParse(Of ColorPalette)(choix, True, p)

      SetPalette(p)

    End Sub


#Region "Controles de couleurs"
    Private spBack As ToolStripColorPickerSplitButton
    Private spBord As ToolStripColorPickerSplitButton
    Private spText As ToolStripColorPickerSplitButton
    Private toolLabel As ToolStripLabel
    Private DDB1 As ToolStripSplitButton
    ''' <summary>
    ''' Each handler wraps its button's current colour, with -1 as the second argument, and raises
    ''' the matching strip event. The three handlers differ only in their source and their event.
    ''' </summary>
    Private Sub spBack_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

      Dim ECCEA As EditColorCancelEventArgs = New EditColorCancelEventArgs(spBack.Color, -1)

      onFondChanged(ECCEA)

    End Sub
    Private Sub spBord_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

      Dim ECCEA As EditColorCancelEventArgs = New EditColorCancelEventArgs(spBord.Color, -1)

      onBordChanged(ECCEA)

    End Sub
    Private Sub spText_ColorChanged(ByVal sender As Object, ByVal e As System.EventArgs)

      Dim ECCEA As EditColorCancelEventArgs = New EditColorCancelEventArgs(spText.Color, -1)

      onTextChanged(ECCEA)

    End Sub


    ''' <summary>
    ''' The strip, not the inner button, is passed as sender to the listeners.
    ''' </summary>
    Protected Sub onFondChanged(e As EditColorCancelEventArgs)
      RaiseEvent FondChanged(Me, e)

    End Sub
    Protected Sub onBordChanged(e As EditColorCancelEventArgs)
      RaiseEvent BordChanged(Me, e)

    End Sub
    Protected Sub onTextChanged(e As EditColorCancelEventArgs)
      RaiseEvent TextChanged(Me, e)

    End Sub

#End Region


  End Class


End Namespace
