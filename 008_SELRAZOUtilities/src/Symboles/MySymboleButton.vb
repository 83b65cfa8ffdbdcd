' Implements a clickable symbol button that lives inside a MySymboleButtonBand. It holds the
' drawable items inherited from MySymbole, hit-tests points given in band coordinates, raises
' events describing what was clicked, and paints itself according to the band's style, type and
' orientation. The band supplies state read by ItemClick and the drawing methods (Style, mType,
' Orientation, Location, mIsOnBarre, backgrounds, font), so a parent must be set before those are
' used. Check buttons carry a second action set and symbol used while mChecked is True, and
' ItemClick toggles or group-assigns that flag after raising its event. Zoom bands instead use
' mValueArray and mCurrentIndex to draw and hit a vertical ladder of bars, and SetXML/SetXMLBouton
' read the element names GetXML writes.
Imports Selrazo.Parseur
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Formats.MIS
Imports Selrazo.Utilities.Dessin
Imports System.IO
Imports Selrazo.Config
Imports System.Windows.Forms

Namespace Symboles
Partial Public Class MySymboleButton
    Inherits MySymbole

    ''' <summary>
    ''' Normal buttons run their main action on each click; Check buttons also hold an unchecked
    ''' action and symbol, chosen by mChecked, and toggle or group-select after the click.
    ''' </summary>
    Public Enum ButtonType
        Normal
        Check
    End Enum

    ''' <summary>
    ''' On zoom bands these carry the selected value from mValueArray; elsewhere ItemClick raises
    ''' them with Nothing, which reaches handlers as 0.
    ''' </summary>
    Public Event Click(ByVal Value As Double)
    Public Event ClickLeft(ByVal Value As Double)
    Public Event ClickRight(ByVal Value As Double)
    Public Event ClickUp(ByVal Value As Double)
    Public Event ClickDown(ByVal Value As Double)

    ''' <summary>
    ''' IndexClick carries IndexAction when it is 0 or more; ActionPersonnalise carries action text,
    ''' either a stored string or the text read from a .mat file.
    ''' </summary>
    Public Event IndexClick(ByVal Index As Integer)
    Public Event ActionPersonnalise(ByVal Code As String)

    ''' <summary>
    ''' Set from the CheckButton XML element, Normal when that element is absent.
    ''' </summary>
    Public mButtonType As MySymboleButton.ButtonType
    Public mChecked As Boolean                      'Is un booléen ne servant que si le bouton est "check"
    ''' <summary>
    ''' Drawn instead of the button's own items while mChecked is True, when set; filled by
    ''' GetProprieteFromSymboleUnchecked from a FichierSymboleUnchecked file.
    ''' </summary>
    Public mSymbolUnchecked As MySymbole
    ''' <summary>
    ''' Name of a .mat file resolved through Config.Fonctions.RenvoiFichier; ItemClick raises its
    ''' text while a Check button is checked.
    ''' </summary>
    Public mPGMActionUnchecked As String
    Public mActionUnchecked As String
    Public mFichierUnchecked As String
    ''' <summary>
    ''' Background handed to the zoom plus, minus and bar symbols and stored as the Background XML
    ''' element; it is cloned before each use so those symbols never hold this instance.
    ''' </summary>
    Public mBackZoom As MyBackground
    ''' <summary>
    ''' Top-left corner in band coordinates; hit tests compare against it directly, while Draw adds
    ''' Parent.Location to reach graphics coordinates.
    ''' </summary>
    Public Location As Point
    Public Size As Size
    Private mParent As MySymboleButtonBand
    Private mSymboleName, mTag, mAction, mPGMAction As String
    Private mIndexAction, mIndex As Integer
    ''' <summary>
    ''' Percent multipliers applied to each item's opacity: Opacite while neither this button is
    ''' hovered nor the band's mIsOnBarre is set, OpaciteOn otherwise.
    ''' </summary>
    Public Opacite, OpaciteOn As Integer
    Public mIsHover As Boolean
    ''' <summary>
    ''' Its Tick handler hides the tooltip after the interval set in the constructor.
    ''' </summary>
    Private WithEvents mTimer As Timer
    Private mToolTipText As String
    ''' <summary>
    ''' Tooltip offset from the band's Location, used by DrawToolTip.
    ''' </summary>
    Private mPosToolTip As Point
    Private mIsToolTip As Boolean
    ''' <summary>
    ''' Index 0 is drawn as the lowest and narrowest bar; each further index sits one step higher
    ''' and wider.
    ''' </summary>
    Public mValueArray As List(Of Double)           'Is une liste decimals dans le cas du zoom
    Public mCurrentIndex As Integer                 'Is An index in the case of zoom

    ''' <summary>
    ''' An empty Normal button: no symbol, action or index (-1), 24 pixels square, faded to 30 %
    ''' until hovered.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mSymboleName = ""
        mTag = ""
        mAction = ""
        mPGMAction = ""
        mActionUnchecked = ""
        mPGMActionUnchecked = ""
        mFichierUnchecked = ""
        mToolTipText = ""
        mIndexAction = -1
        mIndex = -1
        Opacite = 30
        OpaciteOn = 100
        Size = New Size(24, 24)
        mValueArray = New List(Of Double)
        mBackZoom = New MyBackground
        ' A Windows Forms timer ticks only once started; mTimer_Tick then stops it.
        mTimer = New Timer With {.Interval = 3000}
    End Sub

    ''' <summary>
    ''' The point, in band coordinates, lies on this button.
    ''' </summary>
    Friend Function IsOnButton(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return New Rectangle(Location, Size).Contains(x, y)
    End Function

    ''' <summary>
    ''' The default constructor runs first, so Action and mActionUnchecked are empty strings that
    ''' SetXML can append to.
    ''' </summary>
    Public Sub New(ByVal Parent As MySymboleButtonBand, ByVal Node As System.Xml.XPath.XPathNavigator)
        Me.New()
        mParent = Parent
        Me.SetXML(Node)
    End Sub
    ''' <summary>
    ''' Leaves the content empty; it is filled later through the properties, GetProprieteFrom or the
    ''' XML readers.
    ''' </summary>
    Public Sub New(ByVal Parent As MySymboleButtonBand)
        Me.New()
        mParent = Parent
    End Sub

    Public ReadOnly Property Height As Integer
        Get
            Return Size.Height
        End Get
    End Property
    Public ReadOnly Property Width As Integer
        Get
            Return Size.Width
        End Get
    End Property
    Public Property Parent() As MySymboleButtonBand
        Get
            Return Me.mParent
        End Get
        Set(ByVal value As MySymboleButtonBand)
            Me.mParent = value
        End Set
    End Property
    Public Property IsHover As Boolean
        Get
            Return Me.mIsHover
        End Get
        Set(ByVal value As Boolean)
            Me.mIsHover = value
        End Set
    End Property
    Public Property SymboleName() As String
        Get
            Return Me.mSymboleName
        End Get
        Set(ByVal value As String)
            Me.mSymboleName = value
        End Set
    End Property
    ''' <summary>
    ''' Setting a non-empty tag replaces all items with clones taken from the embedded .mis resource
    ''' named after the tag; an empty tag is stored but leaves the items untouched.
    ''' </summary>
    Public Property Tag() As String
        Get
            Return Me.mTag
        End Get
        Set(ByVal value As String)
            Me.mTag = value
            If Me.mTag <> "" Then
                Try
                    Dim asy As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                    Dim mSy As MySymbole = MySymbole.Open(asy.GetManifestResourceStream("Selrazo.Utilities." & Me.mTag & ".mis"))
                    Me.Clear()
                    Dim i As Integer
                    For i = 0 To mSy.Count - 1
                        Me.Add(CType(mSy.ItemByPosition(i).Clone, ISymboleItem))
                    Next
                Catch ex As Exception
                    ' Any failure while opening or copying the tagged symbol, such as a resource
                    ' name with no match, falls back to the MissingFile resource so the button
                    ' still has items to draw.
                    Dim asy As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                    Dim mSy As MySymbole = MySymbole.Open(asy.GetManifestResourceStream("Selrazo.Utilities.MissingFile.mis"))
                    Me.Clear()
                    Dim j As Integer
                    For j = 0 To mSy.Count - 1
                        Me.Add(CType(mSy.ItemByPosition(j).Clone, ISymboleItem))
                    Next
                End Try
                ' Only fills an empty tooltip, so a tooltip set earlier wins over the tag.
                If Me.ToolTipText = "" Then Me.ToolTipText = Me.Tag
            End If
        End Set
    End Property
    Public Property Action() As String
        Get
            Return Me.mAction
        End Get
        Set(ByVal value As String)
            Me.mAction = value
        End Set
    End Property
    Public Property PGMAction() As String
        Get
            Return Me.mPGMAction
        End Get
        Set(ByVal value As String)
            ' A value whose resolved .mat file does not exist is ignored and the earlier value is
            ' kept.
            If File.Exists(Config.Fonctions.RenvoiFichier(value, ".mat", False)) Then
                Me.mPGMAction = value
            End If
        End Set
    End Property
    Public Property IndexAction() As Integer
        Get
            Return Me.mIndexAction
        End Get
        Set(ByVal value As Integer)
            Me.mIndexAction = value
        End Set
    End Property
    Public Property Index() As Integer
        Get
            Return Me.mIndex
        End Get
        Set(ByVal value As Integer)
            Me.mIndex = value
        End Set
    End Property
    Public Property ToolTipText() As String
        Get
            Return mToolTipText
        End Get
        Set(ByVal value As String)
            Me.mToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Records the source's file name, then replaces every item with a clone of the source's item,
    ''' so the button draws that symbol from then on.
    ''' </summary>
    Friend Sub GetProprieteFromSymbole(ByVal mS As MySymbole)
        Me.Fichier = mS.Fichier
        Me.Clear()
        Dim i As Integer
        For i = 0 To mS.Count - 1
            Me.Add(CType(mS.Item(i).Clone, ISymboleItem))
        Next

    End Sub
    ''' <summary>
    ''' Keeps a clone of the whole symbol for the checked state, and its file name so GetXML can
    ''' write it back.
    ''' </summary>
    Friend Sub GetProprieteFromSymboleUnchecked(ByVal mS As MySymbole)
        Me.mFichierUnchecked = mS.Fichier
        Me.mSymbolUnchecked = CType(mS.Clone, MySymbole)
    End Sub
    ''' <summary>
    ''' Copies identity, actions, opacities, check state and items from another button; Location,
    ''' Size, Parent, mBackZoom and the zoom values stay those of this button. The unchecked symbol
    ''' is cloned rather than shared.
    ''' </summary>
    Friend Sub GetProprieteFrom(ByVal mS As MySymboleButton)
        Me.Fichier = mS.Fichier
        Me.mTag = mS.mTag
        Me.mSymboleName = mS.mSymboleName
        Me.mAction = mS.mAction
        Me.mPGMAction = mS.mPGMAction
        Me.mIndexAction = mS.mIndexAction
        Me.mIndex = mS.mIndex
        Me.Opacite = mS.Opacite
        Me.OpaciteOn = mS.OpaciteOn
        Me.mToolTipText = mS.mToolTipText

        Me.Clear()
        Dim i As Integer
        For i = 0 To mS.Count - 1
            Me.Add(CType(mS(i).Clone, ISymboleItem))
        Next

        Me.mPGMActionUnchecked = mS.mPGMActionUnchecked
        Me.mActionUnchecked = mS.mActionUnchecked
        Me.mButtonType = mS.mButtonType
        Me.mChecked = mS.mChecked
        Me.mFichierUnchecked = mS.mFichierUnchecked
        If mS.mSymbolUnchecked IsNot Nothing Then
            Me.mSymbolUnchecked = mS.mSymbolUnchecked.CloneSymboleButton
        End If
    End Sub

    'METHODE CLIC
    Friend Function ItemClick(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Hit-tests a point in band coordinates and returns False on a miss; on a hit it raises at
        ' most one event, then updates the check state and returns True.
        If IsOnButton(x, y) Then
            ' A checked Check button in a GroupOption band ignores further clicks: Nothing
            ' converts to False, so the caller sees an unhandled click and neither an event nor a
            ' state change happens.
            If mButtonType = MySymboleButton.ButtonType.Check AndAlso mParent.Style = MySymboleButtonBand.StyleBarre.GroupOption AndAlso mChecked Then
                Return Nothing
            End If
            ' First match wins: a non-negative IndexAction, then the main PGM or plain action for
            ' Normal or unchecked Check buttons, then the unchecked variants for checked buttons,
            ' then the main actions again for checked buttons, then band-type behaviour.
            If IndexAction > -1 Then
                RaiseEvent IndexClick(mIndexAction)
            ElseIf Not mPGMAction = "" And (mButtonType = MySymboleButton.ButtonType.Normal Or (mButtonType = MySymboleButton.ButtonType.Check And Not mChecked)) Then
                RaiseEvent ActionPersonnalise(GetPGMAction)
            ElseIf Not mAction = "" And (mButtonType = MySymboleButton.ButtonType.Normal Or (mButtonType = MySymboleButton.ButtonType.Check And Not mChecked)) Then
                RaiseEvent ActionPersonnalise(mAction)
            ElseIf Not mPGMActionUnchecked = "" And mButtonType = MySymboleButton.ButtonType.Check And mChecked Then
                RaiseEvent ActionPersonnalise(GetPGMActionUnchecked)
            ElseIf Not mActionUnchecked = "" And mButtonType = MySymboleButton.ButtonType.Check And mChecked Then
                RaiseEvent ActionPersonnalise(mActionUnchecked)
            ElseIf Not mPGMAction = "" And mButtonType = MySymboleButton.ButtonType.Check And mChecked Then
                RaiseEvent ActionPersonnalise(GetPGMAction)
            ElseIf Not mAction = "" And mButtonType = MySymboleButton.ButtonType.Check And mChecked Then
                RaiseEvent ActionPersonnalise(mAction)
            ElseIf mParent.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
                If IsOnButtonCentre(x, y) Then
                    RaiseEvent Click(Nothing)
                ElseIf IsOnButtonLeft(x, y) Then
                    RaiseEvent ClickLeft(Nothing)
                ElseIf IsOnButtonRight(x, y) Then
                    RaiseEvent ClickRight(Nothing)
                ElseIf IsOnButtonUp(x, y) Then
                    RaiseEvent ClickUp(Nothing)
                ElseIf IsOnButtonDown(x, y) Then
                    RaiseEvent ClickDown(Nothing)
                End If
            ElseIf mParent.mType = MySymboleButtonBand.TypeBarres.Zoom Then
                ' The centre area is the button minus 20-pixel strips at the top and bottom, where
                ' the plus and minus symbols are drawn.
                If IsOnButtonCentre(x, y) Then
                    Dim val As Double = Me.GetValueCentre(x, y)
                    Dim i As Integer
                    ' Syncs mCurrentIndex with the bar picked so the arrows step on from there; a
                    ' miss (-1) leaves the index unchanged and raises nothing.
                    For i = 0 To mValueArray.Count - 1
                        If mValueArray(i) = val Then
                            mCurrentIndex = i
                            Exit For
                        End If
                    Next
                    If val > -1 Then RaiseEvent Click(val)
                ElseIf IsOnButtonUp(x, y) Then
                    ' Up and Down clamp mCurrentIndex to 0 through Count - 1 and then raise the
                    ' value at the new index, so Up at the top raises the top value again; an
                    ' empty list raises nothing.
                    If mCurrentIndex < mValueArray.Count - 1 Then
                        mCurrentIndex += 1
                    End If
                    If mValueArray.Count > 0 Then
                        RaiseEvent ClickUp(mValueArray(mCurrentIndex))
                    End If

                ElseIf IsOnButtonDown(x, y) Then
                    If mCurrentIndex > 0 Then
                        mCurrentIndex -= 1
                    End If
                    If mValueArray.Count > 0 Then
                        RaiseEvent ClickDown(mValueArray(mCurrentIndex))
                    End If
                End If
            Else
                ' Any other band type raises Click for every point on the button.
                RaiseEvent Click(Nothing)
            End If
            ' Runs after the event, so handlers still see the previous mChecked.
            If mButtonType = MySymboleButton.ButtonType.Check Then
                'GROUPE OPTION OK
                If mParent.Style = MySymboleButtonBand.StyleBarre.GroupOption Then
                    ' In a GroupOption band exactly one button is checked after a click, this one,
                    ' with every sibling cleared; other styles simply toggle.
                    mChecked = True
                    Dim mS As MySymboleButton
                    For Each mS In mParent
                        If Not mS Is Me Then
                            mS.mChecked = False
                        End If
                    Next
                Else
                    Me.mChecked = Not Me.mChecked
                End If
            End If
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True when mPGMAction resolves to an existing .mat file.
    ''' </summary>
    Friend Function IsPGMAction() As Boolean
        If File.Exists(Config.Fonctions.RenvoiFichier(mPGMAction, ".mat", False)) Then
            Return True
        End If
        Return False
    End Function
    Friend Function IsPGMActionUnchecked() As Boolean
        If File.Exists(Config.Fonctions.RenvoiFichier(mPGMActionUnchecked, ".mat", False)) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Loads the .mat file as RTF into a temporary RichTextBox and returns its plain text,
    ''' stripping formatting; content that is not valid RTF makes LoadFile throw and is then read as
    ''' raw text. Returns Nothing when the file does not exist.
    ''' </summary>
    Friend Function GetPGMAction() As String
        Dim Objet As New System.Windows.Forms.RichTextBox
        Dim Fichier As String = Config.Fonctions.RenvoiFichier(mPGMAction, ".mat", False)
        Try
            Objet.LoadFile(Fichier)
        Catch ex As Exception
            If File.Exists(Fichier) Then
                Dim St As New StreamReader(Fichier)
                Dim Code As String = St.ReadToEnd
                St.Close()
                Objet.SelectAll()
                Objet.SelectedText = Code
            Else
                Return Nothing
            End If
        End Try
        Dim Text As String = Objet.Text
        Objet.Dispose()
        Return Text
    End Function
    ''' <summary>
    ''' Same steps as GetPGMAction, applied to mPGMActionUnchecked.
    ''' </summary>
    Friend Function GetPGMActionUnchecked() As String
        Dim Objet As New System.Windows.Forms.RichTextBox
        Dim Fichier As String = Config.Fonctions.RenvoiFichier(mPGMActionUnchecked, ".mat", False)
        Try
            Objet.LoadFile(Fichier)
        Catch ex As Exception
            If File.Exists(Fichier) Then
                Dim St As New StreamReader(Fichier)
                Dim Code As String = St.ReadToEnd
                St.Close()
                Objet.SelectAll()
                Objet.SelectedText = Code
            Else
                Return Nothing
            End If
        End Try
        Dim Text As String = Objet.Text
        Objet.Dispose()
        Return Text
    End Function
    ''' <summary>
    ''' Returns the .mat file's content when that file exists, otherwise the plain mAction string.
    ''' </summary>
    Public Function GetAction() As String
        If Me.IsPGMAction Then
            Return Me.GetPGMAction
        End If
        Return mAction
    End Function
    ''' <summary>
    ''' Same choice for the unchecked side.
    ''' </summary>
    Public Function GetActionUnchecked() As String
        If Me.IsPGMActionUnchecked Then
            Return Me.GetPGMActionUnchecked
        End If
        Return mActionUnchecked
    End Function
    ''' <summary>
    ''' Maps a point to the value of the bar under it, with the layout DrawZoomButton paints and bar
    ''' rectangles measured from (0, 0), or returns -1. Example: height 140, width 40 and 4 values
    ''' give Hauteur 100, StepVal 25 and a first centre at CInt(107.5) = 108; bar 0 spans x 15 to 25
    ''' and y 103 to 113, and bar 1 is 20 wide, one step up at 83.
    ''' </summary>
    Friend Function GetValueCentre(ByVal x As Integer, ByVal y As Integer) As Double
        Dim rect As New Rectangle(0, 0, Me.Size.Width, Me.Size.Height)
        Dim MargeV As Integer = 20
        Dim Hauteur As Integer = rect.Height - 2 * MargeV
        Dim StepVal As Integer = CInt(Hauteur / mValueArray.Count)
        Dim YY As Integer = CInt(Hauteur + MargeV - StepVal / 2)
        Dim i As Integer
        For i = 0 To mValueArray.Count - 1
            Dim largeur As Integer = CInt((i + 1) * rect.Width / mValueArray.Count)
            Dim rect2 As New Rectangle(CInt(rect.X + (rect.Width - largeur) / 2), rect.Y + YY - 5, largeur, 10)
            If rect2.Contains(x, y) Then
                Return mValueArray(i)
            End If
            YY -= StepVal
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Zoom bands use the full width between the 20-pixel margins; Deplacement bands use the middle
    ''' third in each direction (for 24 by 24 at the origin, x and y from 8 to 15). Other band types
    ''' have no centre.
    ''' </summary>
    Friend Function IsOnButtonCentre(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mParent.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim MargeV As Integer = 20
            Dim rect As New Rectangle(Me.Location.X, Me.Location.Y + MargeV, Me.Size.Width, Me.Size.Height - 2 * MargeV)
            If rect.Contains(x, y) Then
                Return True
            End If

        ElseIf mParent.mType = MySymboleButtonBand.TypeBarres.Deplacement Then

            Dim rect As New Rectangle(Me.Location.X + CInt(Me.Size.Width / 3), Me.Location.Y + CInt(Me.Size.Height / 3), CInt(Me.Size.Width / 3), CInt(Me.Size.Height / 3))
            If rect.Contains(x, y) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' The left quarter of the width across the middle third of the height; for 24 by 24 at the
    ''' origin, x 0 to 5 and y 8 to 15. It ignores band type, but ItemClick calls it only on
    ''' Deplacement bands.
    ''' </summary>
    Friend Function IsOnButtonLeft(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim rect As New Rectangle(Me.Location.X, CInt(Me.Location.Y + Me.Size.Height / 3), CInt(Me.Size.Width / 4), CInt(Me.Size.Height / 3))
        If rect.Contains(x, y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Mirror of the left zone starting at three quarters of the width; for 24 by 24, x 18 to 23.
    ''' </summary>
    Friend Function IsOnButtonRight(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim rect As New Rectangle(CInt(Me.Location.X + 3 * Me.Size.Width / 4), CInt(Me.Location.Y + Me.Size.Height / 3), CInt(Me.Size.Width / 4), CInt(Me.Size.Height / 3))
        If rect.Contains(x, y) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' A strip over the middle third of the width: a tenth of the height on zoom bands, a quarter
    ''' on Deplacement bands (y 0 to 5 for height 24). On zoom bands below 200 pixels high it stays
    ''' inside the top margin, so it does not overlap the centre zone.
    ''' </summary>
    Friend Function IsOnButtonUp(ByVal x As Integer, ByVal y As Integer) As Boolean


        If mParent.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim rect As New Rectangle(CInt(Me.Location.X + CInt(Me.Size.Width / 3)), Me.Location.Y, CInt(Me.Size.Width / 3), CInt(Me.Size.Height / 10))
            If rect.Contains(x, y) Then
                Return True
            End If
        ElseIf mParent.mType = MySymboleButtonBand.TypeBarres.Deplacement Then

            Dim rect As New Rectangle(CInt(Me.Location.X + CInt(Me.Size.Width / 3)), Me.Location.Y, CInt(Me.Size.Width / 3), CInt(Me.Size.Height / 4))
            If rect.Contains(x, y) Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Mirrors IsOnButtonUp at the bottom, starting at nine tenths of the height on zoom bands and
    ''' three quarters on Deplacement bands.
    ''' </summary>
    Friend Function IsOnButtonDown(ByVal x As Integer, ByVal y As Integer) As Boolean
        If mParent.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Dim rect As New Rectangle(CInt(Me.Location.X + CInt(Me.Size.Width / 3)), CInt(Me.Location.Y + 9 * Me.Size.Height / 10), CInt(Me.Size.Width / 3), CInt(Me.Size.Height / 10))
            If rect.Contains(x, y) Then
                Return True
            End If
        ElseIf mParent.mType = MySymboleButtonBand.TypeBarres.Deplacement Then
            Dim rect As New Rectangle(CInt(Me.Location.X + CInt(Me.Size.Width / 3)), CInt(Me.Location.Y + 3 * Me.Size.Height / 4), CInt(Me.Size.Width / 3), CInt(Me.Size.Height / 4))
            If rect.Contains(x, y) Then
                Return True
            End If
        End If
        Return False
    End Function

    'METHODE DRAW
    Friend Sub Draw(ByVal g As Graphics)
        ' Offsets Location by Parent.Location to get the drawing rectangle; zoom bands get the
        ' ladder, every other type the symbol.
        If mParent.mType = MySymboleButtonBand.TypeBarres.Zoom Then
            Me.DrawZoomButton(g, New RectangleF(Me.Parent.Location.X + Me.Location.X, Me.Parent.Location.Y + Me.Location.Y, Me.Size.Width, Me.Size.Height))
        Else
            Me.DrawButton(g, New RectangleF(Me.Parent.Location.X + Me.Location.X, Me.Parent.Location.Y + Me.Location.Y, Me.Size.Width, Me.Size.Height))
        End If
    End Sub

    ''' <summary>
    ''' Draws nothing in list orientation; otherwise it needs both mIsToolTip and hover, and sizes
    ''' the box from the text measured in the band owner's P_Font.
    ''' </summary>
    Friend Sub DrawToolTip(ByVal g As Graphics)
        If mParent.Orientation = MySymboleButtonBand.OrientationBarre.Liste Then
            Exit Sub
        End If
        If mIsToolTip And mIsHover Then
            Dim TailleText As SizeF = g.MeasureString(Me.ToolTipText, Parent.mParent.P_Font)
            Dim R As New RectangleF(Parent.Location.X + Me.mPosToolTip.X, Parent.Location.Y + Me.mPosToolTip.Y, TailleText.Width, TailleText.Height)
            Dim Br As New SolidBrush(SystemColors.Info)
            Dim Br2 As New SolidBrush(SystemColors.InfoText)

            g.FillRectangle(Br, R)
            g.DrawRectangle(New Pen(Color.Black), Rectangle.Round(R))
            g.DrawString(Me.mToolTipText, Parent.mParent.P_Font, Br2, Parent.Location.X + Me.mPosToolTip.X, Parent.Location.Y + Me.mPosToolTip.Y)
            Br.Dispose()
            Br2.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Hides the tooltip once the interval has elapsed, except in list orientation, where
    ''' DrawToolTip never shows it.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mTimer.Tick
        If Me.mParent.Orientation <> MySymboleButtonBand.OrientationBarre.Liste Then
            Me.mIsToolTip = False
            Me.mTimer.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Paints the backing from the band's background: a rectangle on the button's own bounds in
    ''' list orientation, otherwise a disc around it. When not hovered, a clone set to 40 opacity is
    ''' drawn, so the band's background keeps its values.
    ''' </summary>
    Friend Sub DrawBackground(ByVal g As Graphics, ByVal R As RectangleF)
        If mParent Is Nothing Then
            Exit Sub
        End If
        ' Grows the square so the disc circumscribes it: width 24 gives VarW = CInt(9.94) = 10, a
        ' 34-pixel disc starting 5 pixels up and left, close to the square's 33.9-pixel diagonal.
        Dim VarW As Integer = CInt((Math.Sqrt(2) - 1) * R.Width)
        Dim RE As New Rectangle(CInt(R.X - VarW / 2), CInt(R.Y - VarW / 2), CInt(R.Width + VarW), CInt(R.Height + VarW))
        Dim B As MyBackground = Me.mParent.mBack
        ' List orientation takes mT.Back from the band instead of mBack and drops the enlargement.
        If Me.Parent.Orientation = MySymboleButtonBand.OrientationBarre.Liste Then
            B = Me.mParent.mT.Back
            RE = Rectangle.Round(R)
            If Me.IsHover Then
                B.Interieur.DrawRectangle(g, RE)
                B.Bord.DrawRectangle(g, RE)
            Else
                Dim Bt As MyBackground = CType(B.Clone, MyBackground)
                Bt.Interieur.Opacite = 40
                Bt.Bord.Opacite = 40
                Bt.Interieur.DrawRectangle(g, RE)
                Bt.Bord.DrawRectangle(g, RE)
            End If
        Else
            If mIsHover Then
                B.Interieur.DrawDisque(g, RE)
                B.Bord.DrawDisque(g, RE)
            Else
                Dim Bt As MyBackground = CType(B.Clone, MyBackground)
                Bt.Interieur.Opacite = 40
                Bt.Bord.Opacite = 40
                Bt.Interieur.DrawDisque(g, RE)
                Bt.Bord.DrawDisque(g, RE)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws the symbol scaled to fit R, keeping its aspect ratio, and centred, after the optional
    ''' backing and before the Windows-style hover frame.
    ''' </summary>
    Friend Sub DrawButton(ByVal g As Graphics, ByVal R As RectangleF)
        Dim mS As MySymbole
        ' A checked Check button shows mSymbolUnchecked when one is set; otherwise, and for Normal
        ' buttons, the button's own items are drawn.
        Select Case Me.mButtonType
            Case MySymboleButton.ButtonType.Normal
                mS = Me
            Case MySymboleButton.ButtonType.Check
                If mChecked And Not mSymbolUnchecked Is Nothing Then
                    mS = mSymbolUnchecked
                Else
                    mS = Me
                End If
        End Select
        If mS Is Nothing Then
            Exit Sub
        End If
        'DESSIN DU BACKGROUND SI BOUTON
        If mParent.Style = MySymboleButtonBand.StyleBarre.Boutons Or mParent.Orientation = MySymboleButtonBand.OrientationBarre.Liste Then
            ' Backing is drawn only for the Boutons style or list orientation.
            Me.DrawBackground(g, R)
        End If
        'DESSIN DIRECTEMENT POUR LA CLASSE DE BOUTON
        Dim pointTriangle As Parseur.GeoProjections.MyTriPointArray
        pointTriangle = mS.GetAllPoints()
        Dim RSymbole As RectangleF = pointTriangle.Bounds.ToRectangleF
        ' A symbol with zero width or height can still be drawn if it is a single text item, sized
        ' by measuring its text; anything else draws nothing.
        If (RSymbole.Width <= 0 Or RSymbole.Height <= 0) Then
            If (pointTriangle.Count = 1 And Me.Count = 1) AndAlso (mS.Item(0).TypeItem = Formats.MIS.MyMIS.ShapesEnum.Texte) Then
                RSymbole = CType(mS.Item(0), MySymboleItemTexte).Bounds(g).ToRectangleF()

                If (RSymbole.Width <= 0 Or RSymbole.Height <= 0) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        ' Guards the divisions by R's size below.
        If (R.Width <= 0 Or R.Height <= 0) Then
            Exit Sub
        End If
        Dim Pt As PointF = New PointF(R.X + CInt(R.Width / 2), R.Y + CInt(R.Height / 2))
        Dim rDest As RectangleF
        Dim TopX, TopY, BottomX, BottomY As Single
        ' Fits the symbol's longer side to the smaller side of R. Example: R 24 by 24 and bounds
        ' 100 wide by 50 high give a ratio of 0.5, below 1, so the else branch makes rDest 24 wide
        ' and 24 / 2 = 12 high, placed 12 left of and 6 above R's centre.
        If (RSymbole.Height / RSymbole.Width) >= (R.Height / R.Width) Then
            TopY = Math.Min(CInt(R.Height), CInt(R.Width))
            BottomY = CInt(Math.Min(CInt(R.Height), CInt(R.Width))) / (RSymbole.Height / RSymbole.Width)
            rDest = New RectangleF(CInt(Pt.X - CInt(BottomY / 2)), CInt(Pt.Y - CInt(TopY / 2)), CInt(BottomY), CInt(TopY))
        Else
            TopX = CInt(Math.Min(CInt(R.Height), CInt(R.Width))) / (RSymbole.Width / RSymbole.Height)
            BottomX = CInt(Math.Min(CInt(R.Height), CInt(R.Width)))
            rDest = New RectangleF(CInt(Pt.X - BottomX / 2), CInt(Pt.Y - CInt(TopX / 2)), BottomX, TopX)
        End If
        ' Saves the graphics state before any item is drawn so the state left by mask items can be
        ' undone.
        Dim Clip As GraphicsState = g.Save()
        Dim FoundMasque As Boolean = False
        Dim i As Integer
        For i = 0 To mS.Count - 1
            Dim ISy As ISymboleItem = mS.ItemByPosition(i)
            ' Each item's opacity is scaled before drawing and scaled back by SetOpaciteBack right
            ' after, so stored values are restored for the next paint.
            Me.SetOpacite(ISy)
            ISy.Draw(g, RSymbole, rDest)

            'Gestion des masques
            Me.SetOpaciteBack(ISy)
            ' Once a mask item has been seen, a later non-mask item is drawn under the state the
            ' masks left, and the saved state is restored after it.
            If ISy.TypeItem = MyMIS.ShapesEnum.MasqueEllipse Or ISy.TypeItem = MyMIS.ShapesEnum.MasqueRectangle Or ISy.TypeItem = MyMIS.ShapesEnum.MasquePolygon Then
                FoundMasque = True
            ElseIf FoundMasque Then
                g.Restore(Clip)
            End If
        Next
        ' Windows style marks hover with a gray outline: in circle orientation, a circle enlarged
        ' like DrawBackground's disc; otherwise, a rectangle grown by one pixel.
        If mParent.Style = MySymboleButtonBand.StyleBarre.Windows Then
            If Me.mIsHover And mParent.Orientation = MySymboleButtonBand.OrientationBarre.Cercle Then
                Dim VarW As Integer = CInt((Math.Sqrt(2) - 1) * R.Width)
                Dim RE As New Rectangle(CInt(R.X - VarW / 2), CInt(R.Y - VarW / 2), CInt(R.Width + VarW), CInt(R.Height + VarW))
                g.DrawEllipse(Pens.Gray, RE)
            ElseIf Me.mIsHover Then
                R.Inflate(1, 1)
                g.DrawRectangle(Pens.Gray, Rectangle.Round(R))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Draws mSymbolUnchecked with the same backing, scaling, opacity and mask steps as DrawButton,
    ''' whatever mChecked holds, and draws nothing when it is not set; its circular hover outline
    ''' uses R grown by one pixel instead of the enlarged disc.
    ''' </summary>
    Friend Sub DrawButtonUnChecked(ByVal g As Graphics, ByVal R As RectangleF)
        If mSymbolUnchecked Is Nothing Then Exit Sub
        Dim mS As MySymbole = Me.mSymbolUnchecked
        'DESSIN DU BACKGROUND SI BOUTON
        If mParent.Style = MySymboleButtonBand.StyleBarre.Boutons Or mParent.Orientation = MySymboleButtonBand.OrientationBarre.Liste Then
            Me.DrawBackground(g, R)
        End If
        'DESSIN DIRECTEMENT POUR LA CLASSE DE BOUTON
        Dim pointTriangle As Parseur.GeoProjections.MyTriPointArray
        pointTriangle = mS.GetAllPoints()
        Dim RSymbole As RectangleF = pointTriangle.Bounds.ToRectangleF
        If (RSymbole.Width <= 0 Or RSymbole.Height <= 0) Then
            If (pointTriangle.Count = 1 And Me.Count = 1) AndAlso (mS.Item(0).TypeItem = Formats.MIS.MyMIS.ShapesEnum.Texte) Then
                RSymbole = CType(mS.Item(0), MySymboleItemTexte).Bounds(g).ToRectangleF()

                If (RSymbole.Width <= 0 Or RSymbole.Height <= 0) Then
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        If (R.Width <= 0 Or R.Height <= 0) Then
            Exit Sub
        End If
        Dim Pt As PointF = New PointF(R.X + CInt(R.Width / 2), R.Y + CInt(R.Height / 2))
        Dim rDest As RectangleF
        Dim TopX, TopY, BottomX, BottomY As Single
        If (RSymbole.Height / RSymbole.Width) >= (R.Height / R.Width) Then
            TopY = Math.Min(CInt(R.Height), CInt(R.Width))
            BottomY = CInt(Math.Min(CInt(R.Height), CInt(R.Width))) / (RSymbole.Height / RSymbole.Width)
            rDest = New RectangleF(CInt(Pt.X - CInt(BottomY / 2)), CInt(Pt.Y - CInt(TopY / 2)), CInt(BottomY), CInt(TopY))
        Else
            TopX = CInt(Math.Min(CInt(R.Height), CInt(R.Width))) / (RSymbole.Width / RSymbole.Height)
            BottomX = CInt(Math.Min(CInt(R.Height), CInt(R.Width)))
            rDest = New RectangleF(CInt(Pt.X - BottomX / 2), CInt(Pt.Y - CInt(TopX / 2)), BottomX, TopX)
        End If
        Dim Clip As GraphicsState = g.Save()
        Dim FoundMasque As Boolean = False
        Dim i As Integer
        For i = 0 To mS.Count - 1
            Dim ISy As ISymboleItem = mS.ItemByPosition(i)
            Me.SetOpacite(ISy)
            ISy.Draw(g, RSymbole, rDest)

            'Gestion des masques
            Me.SetOpaciteBack(ISy)
            If ISy.TypeItem = MyMIS.ShapesEnum.MasqueEllipse Or ISy.TypeItem = MyMIS.ShapesEnum.MasqueRectangle Or ISy.TypeItem = MyMIS.ShapesEnum.MasquePolygon Then
                FoundMasque = True
            ElseIf FoundMasque Then
                g.Restore(Clip)
            End If
        Next
        If mParent.Style = MySymboleButtonBand.StyleBarre.Windows Then
            If Me.mIsHover And mParent.Orientation = MySymboleButtonBand.OrientationBarre.Cercle Then
                R.Inflate(1, 1)
                g.DrawEllipse(Pens.Gray, Rectangle.Round(R))
            ElseIf Me.mIsHover Then
                R.Inflate(1, 1)
                g.DrawRectangle(Pens.Gray, Rectangle.Round(R))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the plus symbol in a 20-pixel square at the top centre, the minus at the bottom
    ''' centre, and one bar per value between them, using the margin and step of GetValueCentre so
    ''' clicks land on the drawn bars.
    ''' </summary>
    Friend Sub DrawZoomButton(ByVal g As Graphics, ByVal R As RectangleF)
        If mParent.Style = MySymboleButtonBand.StyleBarre.Boutons Then
            Me.DrawBackground(g, R)
        End If
        If Me.mValueArray.Count = 0 Then
            Exit Sub
        End If
        Dim Margin As Integer = 20
        Dim rectTop As New Rectangle(CInt(R.X + CInt((R.Width - Margin) / 2)), CInt(R.Y), Margin, Margin)
        Dim rectBottom As New Rectangle(CInt(R.X + CInt((R.Width - Margin) / 2)), CInt(R.Y + R.Height - Margin), Margin, Margin)
        ' The four symbols are opened by name on every paint.
        Dim mSymboleTop As MySymbole = MySymbole.Open("ZoomPotarPlus", True)
        Dim mSymboleBottom As MySymbole = MySymbole.Open("ZoomPotarMoins", True)
        Dim mSymboleBarre As MySymbole = MySymbole.Open("ZoomPotarBarre", True)
        Dim mSymboleBallon As MySymbole = MySymbole.Open("BouleRouge", True)
        ' Each symbol gets its own clone of mBackZoom.
        mSymboleTop.Item(0).Back = CType(mBackZoom.Clone, MyBackground)
        mSymboleTop.Draw(g, rectTop, SmoothingMode.AntiAlias)
        mSymboleBottom.Item(0).Back = CType(mBackZoom.Clone, MyBackground)
        mSymboleBottom.Draw(g, rectBottom, SmoothingMode.AntiAlias)
        mSymboleBarre.Item(0).Back = CType(mBackZoom.Clone, MyBackground)

        Dim Largeur As Integer
        ' Height 140 and 4 values give a step of 25 and a first bar centre 108 pixels below R's
        ' top, as in GetValueCentre.
        Dim Hauteur As Integer = CInt(R.Height - 2 * Margin)
        Dim StepVal As Integer = CInt(Hauteur / mValueArray.Count)
        Dim YY As Integer = CInt(Hauteur + Margin - StepVal / 2)
        Dim i As Integer
        For i = 0 To mValueArray.Count - 1
            Largeur = CInt((i + 1) * R.Width / mValueArray.Count)
            Dim rect As New Rectangle(CInt(R.X + CInt((R.Width - Largeur) / 2)), CInt(R.Y + YY - 5), Largeur, 10)
            ' The bar at mCurrentIndex comes from a freshly opened bar symbol with the BouleVerte
            ' background at opacity 60 and no border, plus a 16-pixel ball centred on that bar.
            If i = Me.mCurrentIndex Then
                Dim mSymboleCurrent As MySymbole = MySymbole.Open("ZoomPotarBarre", True)
                mSymboleCurrent.Item(0).Back = New MyBackground("BouleVerte")
                mSymboleCurrent.Item(0).Back.Interieur.Opacite = 60
                mSymboleCurrent.Item(0).Back.Bord.IsBord = False
                Dim rect2 As MySymboleItemRectangle = CType(mSymboleCurrent.Item(0), MySymboleItemRectangle)
                ' Sets the rectangle item's two corners to the bar rectangle so its points match
                ' rect exactly.
                rect2.Points.mOp(0) = New GeoProjections.MyTriPoint(rect.Left, rect.Top)
                rect2.Points.mOp(1) = New GeoProjections.MyTriPoint(rect.Right, rect.Bottom)
                mSymboleCurrent.Draw(g, rect, SmoothingMode.AntiAlias)
                Dim rectBallon As New Rectangle(CInt(R.X + (R.Width - 16) / 2), CInt(R.Y + YY - 8), 16, 16)
                mSymboleBallon.Draw(g, rectBallon, SmoothingMode.AntiAlias)
            Else
                Dim rect2 As MySymboleItemRectangle = CType(mSymboleBarre.Item(0), MySymboleItemRectangle)
                rect2.Points.mOp(0) = New GeoProjections.MyTriPoint(rect.Left, rect.Top)
                rect2.Points.mOp(1) = New GeoProjections.MyTriPoint(rect.Right, rect.Bottom)
                mSymboleBarre.Draw(g, rect, SmoothingMode.AntiAlias)
            End If
            YY -= StepVal
        Next


        ' Windows style frames the whole ladder in gray while hovered.
        If mParent.Style = MySymboleButtonBand.StyleBarre.Windows AndAlso Me.mIsHover Then
            R.Inflate(1, 1)
            g.DrawRectangle(Pens.Gray, Rectangle.Round(R))
        End If
    End Sub

    ''' <summary>
    ''' Scales interior, border and, for text items, text opacity by Opacite percent while neither
    ''' this button is hovered nor mIsOnBarre is set, and by OpaciteOn otherwise. With the defaults
    ''' 30 and 100, an interior at 80 drops to 24 until hover.
    ''' </summary>
    Friend Sub SetOpacite(ByRef ISy As ISymboleItem)
        If Not mIsHover And Not Me.Parent.mIsOnBarre Then
            'TRANSPARENCE FORÇÉE
            Dim MI As MyInterieur = ISy.Back.Interieur
            MI.Opacite = CInt(MI.Opacite * (Me.Opacite / 100))
            Dim MB As MyBord = ISy.Back.Bord
            MB.Opacite = CInt(MB.Opacite * (Me.Opacite / 100))
            If TypeOf ISy Is MySymboleItemTexte Then
                Dim MT As Titres.MyTitre = CType(ISy, MySymboleItemTexte).Texte
                MT.Opacite = CInt(MT.Opacite * (Me.Opacite / 100))
            End If
        Else
            'TRANSPARENCE FORÇÉE
            Dim MI As MyInterieur = ISy.Back.Interieur
            MI.Opacite = CInt(MI.Opacite * (Me.OpaciteOn / 100))
            Dim MB As MyBord = ISy.Back.Bord
            MB.Opacite = CInt(MB.Opacite * (Me.OpaciteOn / 100))
            If TypeOf ISy Is MySymboleItemTexte Then
                Dim MT As Titres.MyTitre = CType(ISy, MySymboleItemTexte).Texte
                MT.Opacite = CInt(MT.Opacite * (Me.OpaciteOn / 100))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Undoes SetOpacite by multiplying by 100 over the same percent: 24 times 100 / 30 gives 80
    ''' again. Hover and mIsOnBarre must not change between the two calls, or a different factor is
    ''' undone.
    ''' </summary>
    Friend Sub SetOpaciteBack(ByRef ISy As ISymboleItem)
        If Not mIsHover And Not Me.Parent.mIsOnBarre Then
            'TRANSPARENCE FORÇÉE
            Dim MI As MyInterieur = ISy.Back.Interieur
            MI.Opacite = CInt(MI.Opacite * (100 / Me.Opacite))
            Dim MB As MyBord = ISy.Back.Bord
            MB.Opacite = CInt(MB.Opacite * (100 / Me.Opacite))
            If TypeOf ISy Is MySymboleItemTexte Then
                Dim MT As Titres.MyTitre = CType(ISy, MySymboleItemTexte).Texte
                MT.Opacite = CInt(MT.Opacite * (100 / Me.Opacite))
            End If
        Else
            'TRANSPARENCE FORÇÉE
            Dim MI As MyInterieur = ISy.Back.Interieur
            MI.Opacite = CInt(MI.Opacite * (100 / Me.OpaciteOn))
            Dim MB As MyBord = ISy.Back.Bord
            MB.Opacite = CInt(MB.Opacite * (100 / Me.OpaciteOn))
            If TypeOf ISy Is MySymboleItemTexte Then
                Dim MT As Titres.MyTitre = CType(ISy, MySymboleItemTexte).Texte
                MT.Opacite = CInt(MT.Opacite * (100 / Me.OpaciteOn))
            End If
        End If
    End Sub


#Region " XML "
    ''' <summary>
    ''' Loads settings from the child elements of N; Index and IndexAction must hold integer text,
    ''' since Integer.Parse throws otherwise.
    ''' </summary>
    Public Sub SetXML(ByVal N As System.Xml.XPath.XPathNavigator)
        Dim mT As System.Xml.XPath.XPathNodeIterator
        mT = N.Select("Action")
        ' Each non-empty Action element becomes one line ending in CRLF, matching how GetXML
        ' splits the text.
        Do While mT.MoveNext
            Dim Val As String = mT.Current.Value
            If Val <> "" Then
                Me.Action += Val
                Me.Action += vbCrLf
            End If
        Loop
        If Me.Action.Length > 1 Then Me.Action.Remove(Me.Action.Length - 2, 1)
        mT = N.Select("PGMAction")
        mT.MoveNext()
        ' Goes through the PGMAction setter, so a name whose .mat file is missing is ignored.
        Me.PGMAction = mT.Current.Value

        mT = N.Select("Symbole")
        mT.MoveNext()
        ' The Tag setter loads the resource symbol and may set the tooltip; the TooltipText
        ' element read next then overwrites it.
        Me.Tag = mT.Current.Value

        mT = N.Select("TooltipText")
        mT.MoveNext()
        Me.ToolTipText = mT.Current.Value

        mT = N.Select("Index")
        mT.MoveNext()
        Me.Index = Integer.Parse(mT.Current.Value)

        mT = N.Select("IndexAction")
        mT.MoveNext()
        Me.IndexAction = Integer.Parse(mT.Current.Value)

        mT = N.Select("Background")
        If mT.MoveNext Then
            ' mBackZoom reads the Background element itself.
            Me.mBackZoom.SetXMLAll(mT)
        End If

        mT = N.Select("FichierSymbole")
        ' A symbol file that exists replaces the items loaded from the tag, so it takes
        ' precedence.
        If mT.MoveNext AndAlso File.Exists(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)) Then
            Me.GetProprieteFromSymbole(MySymbole.Open(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)))
        End If

        '*****************************************************************************
        '* COTE UNCHECK
        '*****************************************************************************
        mButtonType = MySymboleButton.ButtonType.Normal
        mT = N.Select("CheckButton")
        If mT.MoveNext Then
            ' Parsed case-insensitively; text naming no member of ButtonType makes Enum.Parse
            ' throw.
            mButtonType = CType(System.Enum.Parse(GetType(MySymboleButton.ButtonType), mT.Current.Value, True), MySymboleButton.ButtonType)
        End If
        ' Unchecked settings are read only for Check buttons, mirroring GetXML, which writes them
        ' only in that case.
        If mButtonType = MySymboleButton.ButtonType.Check Then
            mT = N.Select("ActionUnchecked")
            Do While mT.MoveNext
                Dim Val As String = mT.Current.Value
                If Val <> "" Then
                    Me.mActionUnchecked += Val
                    Me.mActionUnchecked += vbCrLf
                End If
            Loop
            If Me.mActionUnchecked.Length > 1 Then Me.mActionUnchecked.Remove(Me.mActionUnchecked.Length - 2, 1)
            mT = N.Select("PGMActionUnchecked")
            If mT.MoveNext Then
                Me.mPGMActionUnchecked = mT.Current.Value
            End If

            mT = N.Select("FichierSymboleUnchecked")
            If mT.MoveNext AndAlso File.Exists(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)) Then
                Me.GetProprieteFromSymboleUnchecked(MySymbole.Open(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)))
            End If

        End If


    End Sub
    ''' <summary>
    ''' Reads as SetXML does, with two differences: the Symbole value is also kept in mSymboleName,
    ''' and an empty FichierSymbole value is skipped before the file check.
    ''' </summary>
    Public Sub SetXMLBouton(ByVal N As System.Xml.XPath.XPathNavigator)
        Dim mT As System.Xml.XPath.XPathNodeIterator
        mT = N.Select("Action")
        Do While mT.MoveNext
            Dim Val As String = mT.Current.Value
            If Val <> "" Then
                Me.Action += Val
                Me.Action += vbCrLf
            End If
        Loop
        If Me.Action.Length > 1 Then Me.Action.Remove(Me.Action.Length - 2, 1)
        mT = N.Select("PGMAction")
        mT.MoveNext()
        Me.PGMAction = mT.Current.Value

        mT = N.Select("Symbole")
        mT.MoveNext()
        mSymboleName = mT.Current.Value
        Me.Tag = mSymboleName

        mT = N.Select("TooltipText")
        mT.MoveNext()
        Me.ToolTipText = mT.Current.Value

        mT = N.Select("Index")
        mT.MoveNext()
        Me.Index = Integer.Parse(mT.Current.Value)

        mT = N.Select("IndexAction")
        mT.MoveNext()
        Me.IndexAction = Integer.Parse(mT.Current.Value)

        mT = N.Select("Background")
        If mT.MoveNext Then
            Me.mBackZoom.SetXMLAll(mT)
        End If

        mT = N.Select("FichierSymbole")
        mT.MoveNext()
        If mT.Current.Value <> "" AndAlso File.Exists(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)) Then
            Me.GetProprieteFromSymbole(MySymbole.Open(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)))
        End If

        '*****************************************************************************
        '* COTE UNCHECK
        '*****************************************************************************
        mButtonType = MySymboleButton.ButtonType.Normal
        mT = N.Select("CheckButton")
        If mT.MoveNext Then
            mButtonType = CType(System.Enum.Parse(GetType(MySymboleButton.ButtonType), mT.Current.Value, True), MySymboleButton.ButtonType)
        End If
        If mButtonType = MySymboleButton.ButtonType.Check Then
            mT = N.Select("ActionUnchecked")
            Do While mT.MoveNext
                Dim Val As String = mT.Current.Value
                If Val <> "" Then
                    Me.mActionUnchecked += Val
                    Me.mActionUnchecked += vbCrLf
                End If
            Loop
            If Me.mActionUnchecked.Length > 1 Then Me.mActionUnchecked.Remove(Me.mActionUnchecked.Length - 2, 1)
            mT = N.Select("PGMActionUnchecked")
            If mT.MoveNext Then
                Me.mPGMActionUnchecked = mT.Current.Value
            End If

            mT = N.Select("FichierSymboleUnchecked")
            If mT.MoveNext AndAlso File.Exists(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)) Then
                Me.GetProprieteFromSymboleUnchecked(MySymbole.Open(Config.Fonctions.RenvoiFichier(mT.Current.Value, ".selrazo", False)))
            End If

        End If

    End Sub
    ''' <summary>
    ''' Returns the button's elements without an enclosing element, each indented with Niveau tabs
    ''' and ended by CRLF; the element names must stay in step with SetXML and SetXMLBouton.
    ''' </summary>
    Public Function GetXML(ByVal Niveau As Integer) As String

        'Fonction récursive de création de fichier XML de nos données (NE PAS MODIFIER TANT QUE VOUS NE MODIFIEZ PAS LE SCHEMA XML CORRESPONDANT)
        Dim St As String = ""
        Dim Espace As String
        Dim i As Integer

        For i = 1 To Niveau
            'ESPACEMENT
            Espace += vbTab
        Next

        ' Multi-line action text becomes one Action element per non-empty line, which SetXML
        ' rejoins, so blank lines are lost on a round trip; an empty action still writes one empty
        ' element.
        If Me.Action <> "" Then
            'GESTION DU TEXTE AVANCE
            Dim Tableau() As String = Split(Me.Action, vbCrLf)

            'LECTURE DE TOUT LE TABLEAU
            For i = 0 To Tableau.Length - 1
                If Tableau(i) <> "" Then
                    'ECRITURE DU TEXTE
                    St += Espace + "<Action>" + Me.RemoveXMLSpecials(Tableau(i)) + "</Action>" + vbCrLf
                End If
            Next
        Else
            St += Espace + "<Action></Action>" + vbCrLf
        End If

        'ECRITURE DU TEXTE
        St += Espace + "<PGMAction>" + Me.PGMAction + "</PGMAction>" + vbCrLf
        ' Written as integers so Integer.Parse can read them back.
        St += Espace + "<Index>" + Me.Index.ToString + "</Index>" + vbCrLf
        St += Espace + "<IndexAction>" + Me.IndexAction.ToString + "</IndexAction>" + vbCrLf
        St += Espace + "<Symbole>" + Me.Tag + "</Symbole>" + vbCrLf

        'ECRITURE DU BACKGROUND
        St += Me.mBackZoom.GetXML(False, Niveau + 1)

        ' FichierSymbole is written only when it resolves to an existing .selrazo file, so a
        ' symbol that comes only from the tag is stored as Symbole alone.
        If File.Exists(Config.Fonctions.RenvoiFichier(Me.Fichier, ".selrazo", False)) Then
            St += Espace + "<FichierSymbole>" + Me.Fichier + "</FichierSymbole>" + vbCrLf
        End If

        'ECRITURE DES BOUTONS CHECK
        St += Espace + "<CheckButton>" + Me.mButtonType.ToString + "</CheckButton>" + vbCrLf
        ' Unchecked elements follow the same rules as the main ones and are written only for Check
        ' buttons.
        If mButtonType = MySymboleButton.ButtonType.Check Then
            'ACTION UNCHECKED
            If Me.mActionUnchecked <> "" Then
                'GESTION DU TEXTE AVANCE
                Dim Tableau() As String = Split(Me.mActionUnchecked, vbCrLf)

                'LECTURE DE TOUT LE TABLEAU
                For i = 0 To Tableau.Length - 1
                    If Tableau(i) <> "" Then
                        'ECRITURE DU TEXTE
                        St += Espace + "<ActionUnchecked>" + Me.RemoveXMLSpecials(Tableau(i)) + "</ActionUnchecked>" + vbCrLf
                    End If
                Next
            Else
                St += Espace + "<ActionUnchecked></ActionUnchecked>" + vbCrLf
            End If

            'ECRITURE DU TEXTE
            St += Espace + "<PGMActionUnchecked>" + Me.mPGMActionUnchecked + "</PGMActionUnchecked>" + vbCrLf

            If File.Exists(Config.Fonctions.RenvoiFichier(Me.mFichierUnchecked, ".selrazo", False)) Then
                St += Espace + "<FichierSymboleUnchecked>" + Me.mFichierUnchecked + "</FichierSymboleUnchecked>" + vbCrLf
            End If

        End If

        ' The tooltip is escaped; for example, "a<b" is stored as "a&lt;b".
        St += Espace + "<TooltipText>" + Me.RemoveXMLSpecials(Me.ToolTipText) + "</TooltipText>" + vbCrLf

        Return St
    End Function
    ''' <summary>
    ''' Escapes &amp; first so that the ampersands of the entities added next are not escaped again:
    ''' "&lt;" becomes "&amp;lt;", not "&amp;amp;lt;".
    ''' </summary>
    Private Function RemoveXMLSpecials(ByVal St As String) As String
        'Suppression des chaînes (&, <,>)
        St = St.Replace("&", "&amp;")
        St = St.Replace(">", "&gt;")
        St = St.Replace("<", "&lt;")
        Return St
    End Function
#End Region

#Region " OVERRIDES "
    ''' <summary>
    ''' Joins the tag, action and IndexAction with ", ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim St As String = Me.mTag + ", " + Me.mAction + ", " + Me.mIndexAction.ToString
        Return St
    End Function
#End Region

    ''' <summary>
    ''' Hides MySymbole.Clone so that it returns a button: CloneSymboleButton supplies the copy,
    ''' then the button fields are copied over. The unchecked symbol is assigned, so both buttons
    ''' refer to the same instance, unlike GetProprieteFrom, which clones it.
    ''' </summary>
    Public Shadows Function Clone() As MySymboleButton
        Dim mS As New MySymboleButton
        mS = Me.CloneSymboleButton
        mS.mTag = Me.mTag
        mS.mAction = Me.mAction
        mS.mPGMAction = Me.mPGMAction
        mS.mIndexAction = Me.mIndexAction
        mS.mIndex = Me.mIndex
        mS.Opacite = Me.Opacite
        mS.OpaciteOn = Me.OpaciteOn
        mS.mToolTipText = Me.mToolTipText
        mS.Location = Me.Location
        mS.Size = Me.Size
        mS.mParent = Me.mParent
        mS.mActionUnchecked = Me.mActionUnchecked
        mS.mPGMActionUnchecked = Me.mPGMActionUnchecked
        mS.mButtonType = Me.mButtonType
        mS.mFichierUnchecked = Me.mFichierUnchecked
        If Me.mSymbolUnchecked IsNot Nothing Then
            mS.mSymbolUnchecked = Me.mSymbolUnchecked
        End If
        Return mS
    End Function
End Class
End Namespace
