' Represents a directed link between two tools and handles its drawing, hit testing, validity and
' copying. Draw picks an anchor on each tool's bounds with GetPointOri and GetPointDest and draws
' through F between them. It then places the text at the midpoint through DrawTexte, which records
' BoundsTexte for later IsOnTexte checks. DrawSelected and the invalid state change F's colour and
' width around that same drawing and restore them afterwards. Serialisation reads and writes the
' member list returned by MySerialiseur, keyed by field name.
Imports System.Runtime.Serialization
Imports SELRAZO.Config.Serialisation
Imports System.Reflection

Namespace Outils
''' <summary>
''' Défini un lien entre deux outils
''' </summary>
<Serializable()> Partial Public Class MyLien
    Implements ISerializable
    Implements System.ICloneable

    Public ID As Integer
    Public Texte As String
    Public Origine As Interfaces.IOutil
    Public Destination As Interfaces.IOutil
    ''' <summary>
    ''' Recomputed on every draw. It stays empty before the first draw or when Texte is empty, so
    ''' IsOnTexte is then False.
    ''' </summary>
    Public BoundsTexte As Rectangle
    Public PositionRelative As PointF
    Public F As New Utilities.Dessin.MyFleche
    ''' <summary>
    ''' A new link starts valid. SetValide changes this, and Draw then shows the link in OrangeRed
    ''' at double width.
    ''' </summary>
    Public IsValide As Boolean = True
    Public MessageInvalide As String = ""

    Public Sub New()
    End Sub

    Public Sub Draw(ByVal g As Graphics)
        Dim PtO As PointF = GetPointOri()
        Dim PtD As PointF = GetPointDest()
        ' Colour and width are saved first so the invalid styling below can be undone after
        ' drawing. IsBack is set and left set.
        Dim c As Color = F.Interieur.Col1
        Dim epais As Integer = CInt(F.Width)
        F.Interieur.IsBack = True
        If Not Me.IsValide Then
            F.Interieur.Col1 = System.Drawing.Color.OrangeRed
            F.Width = 2 * F.Width
        End If
        F.Draw(g, PtO, PtD)
        If Not Me.IsValide Then
            F.Interieur.Col1 = c
            F.Width = epais
        End If
        Dim PtTexte As PointF = GetMiddlePoint(PtO, PtD)
        DrawTexte(g, PtTexte)
    End Sub

    ''' <summary>
    ''' The link's text centred on Pt over a white box, in the origin tool's font; BoundsTexte keeps
    ''' the box for IsOnTexte. An empty text draws nothing and leaves an empty box.
    ''' </summary>
    Private Sub DrawTexte(ByVal g As Graphics, ByVal Pt As PointF)
        BoundsTexte = Rectangle.Empty
        If Texte = "" Then Exit Sub
        Dim Taille As SizeF = g.MeasureString(Texte, Origine.Police)
        BoundsTexte = New Rectangle(CInt(Pt.X - Taille.Width / 2), CInt(Pt.Y - Taille.Height / 2), CInt(Taille.Width), CInt(Taille.Height))
        g.FillRectangle(Brushes.White, BoundsTexte)
        g.DrawString(Texte, Origine.Police, Brushes.Black, BoundsTexte.X, BoundsTexte.Y)
    End Sub

    Private Function GetMiddlePoint(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As PointF
        Dim x As Double = (Pt1.X + Pt2.X) / 2
        Dim y As Double = (Pt1.Y + Pt2.Y) / 2
        Dim Pt As New PointF(CSng(x), CSng(y))
        Return Pt
    End Function

    ''' <summary>
    ''' Picks the side of the origin's bounds that faces the destination by comparing the two tools'
    ''' positions. If the horizontal gap is larger than the vertical one, it uses the left or right
    ''' middle; otherwise it uses the top or bottom middle. Example: with the origin at (0,0) and
    ''' the destination at (100,30), 100 &gt; 30 gives the right middle. With the destination at
    ''' (20,100), 20 is not &gt; 100 and Y grows, giving the bottom middle.
    ''' </summary>
    Public Function GetPointOri() As PointF
        Dim Pt1 As PointF = Me.Origine.Position
        Dim Pt2 As PointF = Me.Destination.Position
        If Pt1.X < Pt2.X Then
            If Pt2.X - Pt1.X > Math.Abs(Pt2.Y - Pt1.Y) Then
                Return New PointF(Me.Origine.Bounds.Right, Me.Origine.Bounds.Top + Me.Origine.Bounds.Height / 2)
            Else
                If Pt2.Y > Pt1.Y Then
                    Return New PointF(Me.Origine.Bounds.Left + Me.Origine.Bounds.Width / 2, Me.Origine.Bounds.Bottom)
                Else
                    Return New PointF(Me.Origine.Bounds.Left + Me.Origine.Bounds.Width / 2, Me.Origine.Bounds.Top)
                End If
            End If
        Else
            ' Also reached when both X values are equal. Then 0 > |dy| fails, so a top or bottom
            ' anchor is used, and identical positions give the top middle.
            If Pt1.X - Pt2.X > Math.Abs(Pt2.Y - Pt1.Y) Then
                Return New PointF(Me.Origine.Bounds.Left, Me.Origine.Bounds.Top + Me.Origine.Bounds.Height / 2)
            Else
                If Pt2.Y > Pt1.Y Then
                    Return New PointF(Me.Origine.Bounds.Left + Me.Origine.Bounds.Width / 2, Me.Origine.Bounds.Bottom)
                Else
                    Return New PointF(Me.Origine.Bounds.Left + Me.Origine.Bounds.Width / 2, Me.Origine.Bounds.Top)
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Same rule seen from the destination, whose position is compared with the origin's, so the
    ''' two anchors usually face each other.
    ''' </summary>
    Public Function GetPointDest() As PointF
        Dim Pt1 As PointF = Me.Destination.Position
        Dim Pt2 As PointF = Me.Origine.Position
        If Pt1.X < Pt2.X Then
            If Pt2.X - Pt1.X > Math.Abs(Pt2.Y - Pt1.Y) Then
                Return New PointF(Me.Destination.Bounds.Right, Me.Destination.Bounds.Top + Me.Destination.Bounds.Height / 2)
            Else
                If Pt2.Y > Pt1.Y Then
                    Return New PointF(Me.Destination.Bounds.Left + Me.Destination.Bounds.Width / 2, Me.Destination.Bounds.Bottom)
                Else
                    Return New PointF(Me.Destination.Bounds.Left + Me.Destination.Bounds.Width / 2, Me.Destination.Bounds.Top)
                End If
            End If
        Else
            If Pt1.X - Pt2.X > Math.Abs(Pt2.Y - Pt1.Y) Then
                Return New PointF(Me.Destination.Bounds.Left, Me.Destination.Bounds.Top + Me.Destination.Bounds.Height / 2)
            Else
                If Pt2.Y > Pt1.Y Then
                    Return New PointF(Me.Destination.Bounds.Left + Me.Destination.Bounds.Width / 2, Me.Destination.Bounds.Bottom)
                Else
                    Return New PointF(Me.Destination.Bounds.Left + Me.Destination.Bounds.Width / 2, Me.Destination.Bounds.Top)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Draws in ForestGreen at double width, then restores both. An invalid link still comes out
    ''' OrangeRed, because Draw overrides the colour and doubles the width again, giving four times
    ''' the normal width.
    ''' </summary>
    Public Sub DrawSelected(ByVal g As Graphics)
        Dim c As Color = F.Interieur.Col1
        Dim epais As Integer = CInt(F.Width)
        F.Interieur.Col1 = Color.ForestGreen
        F.Width = 2 * F.Width
        Draw(g)
        F.Interieur.Col1 = c
        F.Width = epais
    End Sub

    ''' <summary>
    ''' Uses the triangle inequality on the tools' positions: for a point on the segment between
    ''' them, a + b equals c. A detour under 20 counts as a hit. Example: with tools at (0,0) and
    ''' (100,0), the point (50,10) gives a = b ≈ 50.99 and a detour of about 1.98.
    ''' </summary>
    Public Function IsOnLien(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim a, b, c As Single
        a = CType(Math.Sqrt((x - Me.Origine.Position.X) ^ 2 + (y - Me.Origine.Position.Y) ^ 2), Single)
        b = CType(Math.Sqrt((x - Me.Destination.Position.X) ^ 2 + (y - Me.Destination.Position.Y) ^ 2), Single)
        c = CType(Math.Sqrt((Me.Origine.Position.X - Me.Destination.Position.X) ^ 2 + (Me.Origine.Position.Y - Me.Destination.Position.Y) ^ 2), Single)
        If Math.Abs(a + b - c) < 20 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsOnTexte(ByVal x As Integer, ByVal y As Integer) As Boolean
        If BoundsTexte.Contains(x, y) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub SetProprietes()
        Dim frm As New Formes.Proprietes.Lien(Me)
        ' Only an OK result copies Texte and F.Interieur back from the dialog's mLien.
        If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Me.Texte = frm.mLien.Texte
            Me.F.Interieur = frm.mLien.F.Interieur
        End If
    End Sub

    ''' <summary>
    ''' MessageInvalide is kept only for an invalid link and cleared otherwise, so it is empty
    ''' whenever IsValide is True.
    ''' </summary>
    Friend Sub SetValide(ByVal Valid As Boolean, ByVal Message As String)
        Me.IsValide = Valid
        If Not Valid Then
            Me.MessageInvalide = Message
        Else
            Me.MessageInvalide = ""
        End If
    End Sub

#Region "Serialisation"
    '''' <summary>
    '''' Utilisée par la Serialisation: permet de redéfinir le Constructeur à la déserialisation
    '''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Calling the default constructor first runs the field initialisers, so F exists and
        ' IsValide is True before stored values are applied.
        Me.New()
        Dim Membres As ArrayList
        Dim t As Type = Me.GetType()
        Membres = MySerialiseur.GetMembres(t)
        ' Finally, get the serialized object data and fill the objects fields with it.
        Dim memb As FieldInfo
        For Each memb In Membres
            ' A member that is missing from the stream or cannot be converted throws. The
            ' exception is dropped and the field keeps its initial value.
            Try
                memb.SetValue(Me, (info.GetValue(memb.Name, memb.FieldType)))
            Catch ex As Exception
            End Try
        Next
    End Sub
    '''' <summary>
    '''' Utilisée par la Serialisation
    '''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        Dim Membres As ArrayList
        Dim t As Type = Me.GetType()
        Membres = MySerialiseur.GetMembres(t)
        Dim memb As FieldInfo
        For Each memb In Membres
            info.AddValue(memb.Name, (memb.GetValue(Me)))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' IsValide and MessageInvalide are not copied, so the clone starts valid with an empty
    ''' message.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim O As New MyLien
        O.ID = Me.ID
        O.Texte = Me.Texte
        O.Origine = Me.Origine
        O.Destination = Me.Destination
        O.BoundsTexte = Me.BoundsTexte
        O.PositionRelative = Me.PositionRelative
        O.F = Me.F
        Return O
    End Function
End Class
End Namespace
