' Declares a background combining an interior fill and a border, drawn on a Graphics along one or
' several paths, open or closed.
#Region "Imports"
Imports System.Drawing.Drawing2D
#End Region

Public Interface IBackground

    Property Background() As IInterieur
    Property Bordure() As IBord

    Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
    Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)

End Interface
