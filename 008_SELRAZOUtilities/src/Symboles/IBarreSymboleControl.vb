' Declares a symbol button bar drawn on a PictureBox: band data, context menu, cursor, size and
' font, refresh and change calls, and drawing into PaintEventArgs or a Graphics.
Imports System.Windows.Forms
Imports System.ComponentModel
Namespace Symboles
Public Interface IBarreSymboleControl
    ReadOnly Property mPicture() As System.Windows.Forms.PictureBox
    Property SymbolesButtonBandXml() As MySymboleButtonBandArray
    Property P_ContextMenu() As ContextMenuStrip
    Property P_Cursor() As Cursor
    Property P_Size() As Size
    Property P_Font() As Drawing.Font
    Property IsSymbolBarreHandle() As Boolean
    Sub RefreshBarres()
    Sub BarresChanged()
    ''' <summary>
    ''' The three mouse methods match the MouseEventHandler signature, so they can be attached as
    ''' event handlers.
    ''' </summary>
    Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Sub RemoveHandlers()
    Sub SetHandlers()
    Sub DrawLight(ByVal e As PaintEventArgs)
    Sub DrawButtonBand(ByVal g As Drawing.Graphics)
End Interface
End Namespace
