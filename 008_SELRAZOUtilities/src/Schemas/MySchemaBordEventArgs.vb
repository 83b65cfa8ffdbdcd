' Event data carrying a border and its position in a border scheme. Handlers can read both values,
' but only the constructor or a subclass sets them, through the protected setters.
Imports System.Xml.XPath
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Déclarations

Namespace Schemas
Public Class MySchemaBordEventArgs
    Inherits EventArgs
    Public Sub New(ByVal index As Integer, ByVal Bord As MyBord)
        Me.Index = index
        Me.Bord = Bord
    End Sub
    ''' <summary>
    ''' Leaves Bord as Nothing and Index at zero.
    ''' </summary>
    Protected Sub New()
    End Sub
    Public Property Bord() As MyBord
        Get
            Return m_Bord
        End Get
        Protected Set(ByVal value As MyBord)
            m_Bord = value
        End Set
    End Property
    Private m_Bord As MyBord
    Public Property Index() As Integer
        Get
            Return m_Index
        End Get
        Protected Set(ByVal value As Integer)
            m_Index = value
        End Set
    End Property
    Private m_Index As Integer

End Class
End Namespace
