' Shows an editable preview of a symbol button band inside a toolbox-style window. The constructor
' builds a separate band of type Personalisée from the given band by cloning each of its buttons,
' lays them out, copies the band's properties and makes this control the band's drawing host. The
' IBarreSymboleControl members then route to the PApercu picture box, and most calls simply
' invalidate it so the band is repainted. Button1 ends the window with a Cancel result.
Imports Selrazo.Editeur
Imports Selrazo.Windows.Forms
Imports Selrazo.Config

Namespace Symboles
Public Class MySymboleButtonViewer
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Implements IBarreSymboleControl

    ''' <summary>
    ''' True from construction until the Load event clears it.
    ''' </summary>
    Dim IsLock As Boolean = True
    ''' <summary>
    ''' Working band drawn in PApercu; it stays Nothing when the constructor receives no Parent.
    ''' </summary>
    Friend mButtonBand As MySymboleButtonBand

#Region " Code généré par le Concepteur Windows Form "

    Public Sub New(ByVal Parent As MySymboleButtonBand)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If Parent Is Nothing Then Return

        ' The new band shares the source band's own Parent but gets the Personalisée type.
        mButtonBand = New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Personalisée, Parent.Parent)

        ' Buttons are copied in index order; a band with Count 0 yields an empty band.
        For i As Integer = 0 To Parent.Count - 1
            ' Each button goes through CloneSymboleButton and is added with False as the second
            ' argument.
            mButtonBand.Add(Parent(i).CloneSymboleButton, False)
        Next

        ' Layout runs once, after every button is in place, so it sees the full set.
        mButtonBand.ArrangeButton()
        mButtonBand.GetProprieteFrom(Parent)

        mButtonBand.mParent = Me 'dessin des bouton via ce controle
        mButtonBand.SetHandlers() 'dessinement de la barre  
    End Sub

#End Region

    Private Sub MySymboleButtonProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsLock = False
    End Sub
    ''' <summary>
    ''' Any pointer movement over the preview forces a repaint.
    ''' </summary>
    Private Sub PApercu_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseMove
        PApercu.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Reports cancellation to whoever showed this window.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


#Region "Code Controle"

    ''' <summary>
    ''' Gives the band PApercu as its drawing surface.
    ''' </summary>
    Public ReadOnly Property mPicture() As System.Windows.Forms.PictureBox Implements IBarreSymboleControl.mPicture
        Get
            Return PApercu
        End Get
    End Property

    Public Property P_ContextMenu() As System.Windows.Forms.ContextMenuStrip Implements IBarreSymboleControl.P_ContextMenu
        Get
            Return PApercu.ContextMenuStrip
        End Get
        Set(ByVal value As System.Windows.Forms.ContextMenuStrip)
            PApercu.ContextMenuStrip = value
        End Set
    End Property

    Public Property P_Cursor() As System.Windows.Forms.Cursor Implements IBarreSymboleControl.P_Cursor
        Get
            Return PApercu.Cursor
        End Get
        Set(ByVal value As System.Windows.Forms.Cursor)
            PApercu.Cursor = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other properties, this one maps to the control's own Font, not to PApercu.
    ''' </summary>
    Public Property P_Font() As System.Drawing.Font Implements IBarreSymboleControl.P_Font
        Get
            Return Font
        End Get
        Set(ByVal value As System.Drawing.Font)
            Font = value
        End Set
    End Property

    Public Sub P_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseDown
        PApercu.Invalidate()
    End Sub

    Public Sub P_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseMove
        ' Handlers are re-registered only while IsOnToolBar reports the pointer over the band; the
        ' preview is repainted in every case.
        If mButtonBand.IsOnToolBar(e.X, e.Y) Then mButtonBand.SetHandlers()
        PApercu.Invalidate()
    End Sub

    Public Sub P_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseUp
        PApercu.Invalidate()
    End Sub

    Public Property P_Size() As System.Drawing.Size Implements IBarreSymboleControl.P_Size
        Get
            Return PApercu.Size
        End Get
        Set(ByVal value As System.Drawing.Size)
            PApercu.Size = value
        End Set
    End Property

    ''' <summary>
    ''' Refreshing, change notification and handler calls all reduce to repainting the preview.
    ''' </summary>
    Public Sub RefreshBarres() Implements IBarreSymboleControl.RefreshBarres
        PApercu.Invalidate()
    End Sub

    Public Sub BarresChanged() Implements IBarreSymboleControl.BarresChanged
        PApercu.Invalidate()
    End Sub

    Public Property SymbolesButtonBandXml() As Selrazo.Utilities.Symboles.MySymboleButtonBandArray Implements IBarreSymboleControl.SymbolesButtonBandXml
        Get
            Return Nothing
        End Get
        Set(ByVal value As Selrazo.Utilities.Symboles.MySymboleButtonBandArray)

        End Set
    End Property

    Public Property IsSymbolBarreHandle() As Boolean Implements IBarreSymboleControl.IsSymbolBarreHandle
        Get

        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Sub RemoveHandlers() Implements IBarreSymboleControl.RemoveHandlers
        PApercu.Invalidate()
    End Sub

    Public Sub SetHandlers() Implements IBarreSymboleControl.SetHandlers
        PApercu.Invalidate()
    End Sub

    Public Sub DrawButtonBand(ByVal g As System.Drawing.Graphics) Implements IBarreSymboleControl.DrawButtonBand

    End Sub

    Public Sub DrawLight(ByVal e As System.Windows.Forms.PaintEventArgs) Implements IBarreSymboleControl.DrawLight

    End Sub

#End Region

End Class
End Namespace
