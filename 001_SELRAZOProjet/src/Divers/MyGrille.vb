' Describes a background grid of horizontal and vertical lines and draws it over a rectangle. Each
' direction has its own color, spacing and width, and both share an opacity and a zoom percentage.
' SetProprietes edits the grid through a dialog and copies the appearance fields back on OK.
' Serialization writes and reads, by name, whichever fields MySerialiseur.GetMembres reports.
Imports System.Xml.Serialization
Imports Selrazo.Carte
Imports SELRAZO.Config.Serialisation

Namespace Divers
<Serializable()> Public Class MyGrille
    Implements Runtime.Serialization.ISerializable, ICloneable

    ''' <summary>
    ''' PasH and PasV are spacings in drawing units at zoom 100, and mZoom is the percentage that
    ''' scales them when drawing.
    ''' </summary>
    Friend CH As Color = Color.LightGray, CV As Color = Color.LightGray, PasH As Integer = 20, PasV As Integer = 20, _
    WH As Integer = 1, WV As Integer = 1, IsAfficheH As Boolean = True, _
    IsAfficheV As Boolean = True, Opacite As Integer = 100, mZoom As Single = 100

#Region "Constructeurs"
    Public Sub New()
    End Sub
#End Region

#Region "Fonctionalites"

    ''' <summary>
    ''' mZoom is not copied, so applying dialog settings keeps the current zoom.
    ''' </summary>
    Friend Sub GetProprieteFrom(ByVal G As MyGrille)
        CH = G.CH
        CV = G.CV
        PasH = G.PasH
        PasV = G.PasV
        WH = G.WH
        WV = G.WV
        IsAfficheH = G.IsAfficheH
        IsAfficheV = G.IsAfficheV
        Opacite = G.Opacite
    End Sub
    Friend Sub SetProprietes()
        Using Prop As New Formes.Proprietes.Grille(Me)
            If Prop.ShowDialog() = DialogResult.OK Then
                GetProprieteFrom(Prop.mGrille)
            End If
        End Using
    End Sub

    Friend Sub Draw(ByVal g As Graphics, ByVal Bounds As Rectangle)
        Dim i As Integer, P As Pen, a As Integer, b As Integer
        If IsAfficheH Then
            P = New Pen(Base.MyColor.OpacityColor(CH, Opacite), CSng(WH))
            ' Lines start one step in, not at zero. With Height 100, PasH 20 and zoom 100 the step
            ' is 20, so five lines are drawn at 20 through 100. At zoom 50 the step is 10 and ten
            ' lines are drawn.
            For i = 1 To CInt(Math.Ceiling(Bounds.Height / (PasH * mZoom / 100)))
                b = CInt(i * PasH * mZoom / 100)
                g.DrawLine(P, 0, b, Bounds.Width, b)
            Next i
            P.Dispose()
        End If
        If IsAfficheV Then
            P = New Pen(Base.MyColor.OpacityColor(CV, Opacite), CSng(WV))
            For i = 1 To CInt(Math.Ceiling(Bounds.Width / (PasV * mZoom / 100)))
                a = CInt(i * PasV * mZoom / 100)
                g.DrawLine(P, a, 0, a, Bounds.Height)
            Next i
            P.Dispose()
        End If

    End Sub
#End Region

#Region "Sérialisation"
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        Dim al As ArrayList, M As System.Reflection.FieldInfo, Err As Exception
        Dim t As Type = Me.GetType
        al = MySerialiseur.GetMembres(t)
        For Each M In al
            Try
                ' A field that is missing from the stream or fails to convert is skipped and keeps
                ' its initializer value.
                M.SetValue(Me, info.GetValue(M.Name, M.FieldType))
            Catch Err
            End Try
        Next
    End Sub
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        Dim al As ArrayList, M As System.Reflection.FieldInfo
        Dim t As Type = Me.GetType
        al = MySerialiseur.GetMembres(t)
        For Each M In al
            info.AddValue(M.Name, M.GetValue(Me))
        Next
    End Sub
    Public Function Clone() As Object Implements ICloneable.Clone
        Dim D As New MyGrille
        D.CH = CH
        D.CV = CV
        D.PasH = PasH
        D.PasV = PasV
        D.WH = WH
        D.WV = WV
        D.IsAfficheH = IsAfficheH
        D.IsAfficheV = IsAfficheV
        D.Opacite = Opacite
        D.mZoom = mZoom
        Return D
    End Function
#End Region

End Class
End Namespace
