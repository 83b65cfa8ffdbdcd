' Holds three independently settable values, a MyPuce, an integer index and a ColorSource, with no
' validation between them.
Imports System.Drawing
Imports System.Windows.Forms

Namespace Dessin.Colors
  Public Class PuceHitTestInfo
    Private mColor As MyPuce
    ''' <summary>
    ''' Starts at 0 until assigned, so an unset index reads the same as index 0; any integer is
    ''' accepted.
    ''' </summary>
    Private mIndex As Integer
    Private mSource As ColorSource

    Public Property Color() As MyPuce
      Get
        Return mColor
      End Get
      Set(
        ByVal value As MyPuce)
        mColor = value
      End Set
    End Property

    Public Property Index() As Integer
      Get
        Return mIndex
      End Get
      Set(
        ByVal value As Integer)
        mIndex = value
      End Set
    End Property

    Public Property Source() As ColorSource
      Get
        Return mSource
      End Get
      Set(
        ByVal value As ColorSource)
        mSource = value
      End Set
    End Property
  End Class
End Namespace
