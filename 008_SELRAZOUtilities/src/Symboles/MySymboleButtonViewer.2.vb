' Shows a preview of a symbol button band on the PApercu picture box, inside a toolbox-style form.
' The constructor copies the buttons of a parent band into a new custom band, arranges them,
' copies the parent's properties and points the new band back at this viewer. The
' IBarreSymboleControl members map size, cursor and context menu onto PApercu and the font onto
' the form. The mouse, refresh and handler calls repaint the preview by invalidating PApercu.
Namespace Symboles
Partial Public Class MySymboleButtonViewer
  Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
  Implements IBarreSymboleControl

  ''' <summary>
  ''' The new band is built from the parent band's own parent, so it sits in the same context as the
  ''' band it copies.
  ''' </summary>
  Sub New(ByVal Parent As MySymboleButtonBand)

    ' Cet appel est requis par le concepteur.
    InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    mButtonBand = New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Personalisée, Parent.Parent)
    ' On construit la barre de viwer à partir de la barre parent
    For i As Integer = 0 To Parent.count - 1
      ' Buttons are added in index order, so the preview keeps the parent's button order. An empty
      ' parent gives an empty band.
      mButtonBand.Add(Parent.Item(i).CloneSymboleButton, False)
    Next
    ' Layout runs once, after every button has been added, and before the parent's properties are
    ' copied.
    mButtonBand.ArrangeButton()
    mButtonBand.GetProprieteFrom(Parent)
    ' From here on the band refers back to this viewer as its control.
    mButtonBand.mParent = Me

    ' Runs only after mParent is assigned, so the band's handlers are set up with this viewer
    ' already in place.
    mButtonBand.SetHandlers()

    ' The paint routine is attached by hand here rather than with a Handles clause.
    AddHandler PApercu.Paint, AddressOf PApercu_Paint
  End Sub

  Private Sub MySymboleButtonProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    IsLock = False
  End Sub

  ''' <summary>
  ''' Every pointer move over the preview forces a repaint.
  ''' </summary>
  Private Sub PApercu_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseMove
    PApercu.Invalidate()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    ' Setting DialogResult closes the form when it is shown modally.
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub

  Public ReadOnly Property mPicture() As System.Windows.Forms.PictureBox Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.mPicture
    Get
      Return PApercu
    End Get
  End Property

  Public Property P_ContextMenu() As System.Windows.Forms.ContextMenu Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_ContextMenu
    Get
      Return PApercu.ContextMenu
    End Get
    Set(ByVal Value As System.Windows.Forms.ContextMenu)
      PApercu.ContextMenu = Value
    End Set
  End Property

  Public Property P_Cursor() As System.Windows.Forms.Cursor Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Cursor
    Get
      Return PApercu.Cursor
    End Get
    Set(ByVal Value As System.Windows.Forms.Cursor)
      PApercu.Cursor = Value
    End Set
  End Property

  ''' <summary>
  ''' Uses the form's Font, not PApercu's.
  ''' </summary>
  Public Property P_Font() As System.Drawing.Font Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Font
    Get
      Return Me.Font
    End Get
    Set(ByVal Value As System.Drawing.Font)
      Me.Font = Value
    End Set
  End Property

  Public Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseDown
    PApercu.Invalidate()
  End Sub

  Public Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseMove
    ' The band's handlers are reinstalled only while IsOnToolBar reports the pointer over the
    ' band. The preview is repainted in either case.
    If mButtonBand.IsOnToolBar(e.X, e.Y) Then
      mButtonBand.SetHandlers()
    End If
    PApercu.Invalidate()
  End Sub

  Public Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseUp
    PApercu.Invalidate()
  End Sub

  Public Property P_Size() As System.Drawing.Size Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Size
    Get
      Return PApercu.Size
    End Get
    Set(ByVal Value As System.Drawing.Size)
      PApercu.Size = Value
    End Set
  End Property

  Public Sub RefreshBarres() Implements Utilities.Symboles.IBarreSymboleControl.RefreshBarres
    PApercu.Invalidate()
  End Sub
  Public Property SymbolesButtonBandXml() As Utilities.Symboles.MySymboleButtonBandArray Implements Utilities.Symboles.IBarreSymboleControl.SymbolesButtonBandXml
    Get
      Return Nothing
    End Get
    Set(ByVal Value As Utilities.Symboles.MySymboleButtonBandArray)

    End Set
  End Property

  Public Property IsSymbolBarreHandle() As Boolean Implements Utilities.Symboles.IBarreSymboleControl.IsSymbolBarreHandle
    Get

    End Get
    Set(ByVal Value As Boolean)

    End Set
  End Property

  ''' <summary>
  ''' Here this call only repaints the preview.
  ''' </summary>
  Public Sub RemoveHandlers() Implements Utilities.Symboles.IBarreSymboleControl.RemoveHandlers
    PApercu.Invalidate()
  End Sub

  Public Sub SetHandlers() Implements Utilities.Symboles.IBarreSymboleControl.SetHandlers
    PApercu.Invalidate()
  End Sub



  Public Sub DrawButtonBand(ByVal g As System.Drawing.Graphics) Implements Utilities.Symboles.IBarreSymboleControl.DrawButtonBand

  End Sub

  Public Sub DrawLight(ByVal g As System.Drawing.Graphics) Implements Utilities.Symboles.IBarreSymboleControl.DrawLight

  End Sub
End Class
End Namespace
