Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Flat button of the tool bands: a BackColor1 to BackColor2 gradient, swapped while the pointer
''' is on it or while it is Selected, with an optional border in each state, its icon (Image,
''' ImageString or ImageIndex in the band's ImageList) and its tooltip. ButtonType makes it a check
''' button, an option button of its OptionGroup, a separator or a drop-down list.
''' </summary>
<DefaultEvent("Click")> _
Public Class HoverGradientButton
    Inherits Button

    Public Enum HoverButtonType
        Normal
        TypeCheck
        TypeCheck1
        TypeSeparateur
        TypeComboBoxFormat
        OptionButton
    End Enum

    Protected mImageIndex As Integer = -1
    ''' <summary>
    ''' False while a click only opens something (the list of a drop-down button), so OnClick
    ''' raises no Click.
    ''' </summary>
    Protected mDoClick As Boolean = True
    Private mIsHover As Boolean = False
    Private mType As HoverButtonType = HoverButtonType.Normal
    Private mToolTipText As String = ""
    Private WithEvents mListe As ComboBox
    Private ReadOnly mTip As New ToolTip

    Public Property BackColor1 As Color = Color.White
    Public Property BackColor2 As Color = SystemColors.Control
    Public Property SelectedColor1 As Color = Color.LightBlue
    Public Property SelectedColor2 As Color = Color.RoyalBlue
    Public Property BorderHover As Boolean = True
    Public Property BorderNormal As Boolean = False
    Public Property BorderHoverColor As Color = Color.SteelBlue
    Public Property HoverForeColor As Color = Color.Empty
    Public Property OptionGroup As Integer = 0
    Public Property ListeFormat As String = ""

    Public Event SelectedIndexChanged(ByVal Value As String)

    Public Shadows Property ButtonType As HoverButtonType
        Get
            Return mType
        End Get
        Set(ByVal value As HoverButtonType)
            mType = value
            Invalidate()
        End Set
    End Property

    Public Property ToolTipText As String
        Get
            Return mToolTipText
        End Get
        Set(ByVal value As String)
            mToolTipText = value
            mTip.SetToolTip(Me, value)
        End Set
    End Property
    Public Property ToolTipActive As Boolean
        Get
            Return mTip.Active
        End Get
        Set(ByVal value As Boolean)
            mTip.Active = value
        End Set
    End Property

    ''' <summary>
    ''' An index into the ImageList of the band that holds the button; -1 keeps the current image.
    ''' </summary>
    <DefaultValue(GetType(Integer), "-1")> _
    Public Overridable Shadows Property ImageIndex As Integer
        Get
            Return mImageIndex
        End Get
        Set(ByVal value As Integer)
            mImageIndex = value
            Dim Band As HoverButtonBand = TryCast(Parent, HoverButtonBand)
            If value > -1 AndAlso Band IsNot Nothing AndAlso Band.ImageList IsNot Nothing AndAlso value < Band.ImageList.Images.Count Then Image = Band.ImageList.Images(value)
            Invalidate()
        End Set
    End Property

#Region "Liste (TypeComboBoxFormat)"
    Public Sub AddListeItem(ByVal Item As String)
        Liste.Items.Add(Item)
    End Sub
    Public Sub ClearListeItem()
        Liste.Items.Clear()
    End Sub
    Public Property ListeText As String
        Get
            Return Liste.Text
        End Get
        Set(ByVal value As String)
            Liste.Text = value
        End Set
    End Property
    ''' <summary>
    ''' The list is made on first use and fills the button.
    ''' </summary>
    Private ReadOnly Property Liste As ComboBox
        Get
            If mListe Is Nothing Then
                mListe = New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
                Controls.Add(mListe)
            End If
            Return mListe
        End Get
    End Property
    Private Sub mListe_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mListe.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(mListe.Text)
    End Sub
#End Region

    Protected Overrides Sub OnMouseEnter(ByVal e As EventArgs)
        mIsHover = True
        MyBase.OnMouseEnter(e)
    End Sub
    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        mIsHover = False
        MyBase.OnMouseLeave(e)
    End Sub

    ''' <summary>
    ''' A check button toggles Selected; an option button is selected and the other option buttons
    ''' of its OptionGroup in the same parent are unselected.
    ''' </summary>
    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        If Not mDoClick Then Return
        Select Case mType
            Case HoverButtonType.TypeCheck, HoverButtonType.TypeCheck1
                Selected = Not Selected
            Case HoverButtonType.OptionButton
                If Parent IsNot Nothing Then
                    For Each C As Control In Parent.Controls
                        Dim B As HoverGradientButton = TryCast(C, HoverGradientButton)
                        If B IsNot Nothing AndAlso B IsNot Me AndAlso B.mType = HoverButtonType.OptionButton AndAlso B.OptionGroup = OptionGroup Then B.Selected = False : B.Invalidate()
                    Next
                End If
                Selected = True
        End Select
        Invalidate()
        MyBase.OnClick(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal pevent As PaintEventArgs)
        Dim g As Graphics = pevent.Graphics
        Dim R As New Rectangle(0, 0, Width - 1, Height - 1)
        g.Clear(If(Parent Is Nothing, SystemColors.Control, Parent.BackColor))
        If mType = HoverButtonType.TypeSeparateur Then
            g.DrawLine(SystemPens.ControlDark, Width \ 2, 2, Width \ 2, Height - 3)
            Return
        End If
        If R.Width < 1 OrElse R.Height < 1 Then Return
        g.SmoothingMode = SmoothingMode.AntiAlias
        Dim C1 As Color = BackColor1, C2 As Color = BackColor2
        If Selected AndAlso mType <> HoverButtonType.Normal Then
            C1 = SelectedColor1 : C2 = SelectedColor2
        ElseIf mIsHover Then
            C1 = BackColor2 : C2 = BackColor1
        End If
        Using B As New LinearGradientBrush(R, C1, C2, LinearGradientMode.Vertical)
            g.FillRectangle(B, R)
        End Using
        If mIsHover And BorderHover Then
            Using P As New Pen(BorderHoverColor)
                g.DrawRectangle(P, R)
            End Using
        ElseIf BorderNormal Then
            g.DrawRectangle(SystemPens.ControlDark, R)
        End If
        Dim RText As New RectangleF(0, 0, Width, Height)
        If Image IsNot Nothing Then
            Dim S As Integer = Math.Min(16, Height - 4)
            If String.IsNullOrEmpty(Text) Then
                g.DrawImage(Image, (Width - S) \ 2, (Height - S) \ 2, S, S)
            Else
                g.DrawImage(Image, 4, (Height - S) \ 2, S, S)
                RText = New RectangleF(S + 6, 0, Width - S - 6, Height)
            End If
        End If
        If Not String.IsNullOrEmpty(Text) Then
            Dim Col As Color = If(mIsHover AndAlso Not HoverForeColor.IsEmpty, HoverForeColor, ForeColor)
            Using SF As New StringFormat With {.LineAlignment = StringAlignment.Center, .Alignment = If(Image Is Nothing, StringAlignment.Center, StringAlignment.Near), .Trimming = StringTrimming.EllipsisCharacter}, Br As New SolidBrush(Col)
                g.DrawString(Text, Font, Br, RText, SF)
            End Using
        End If
    End Sub
End Class
