' Holds a symbol's outline style (width, dash style, color, opacity and optional rounded corners)
' and draws it around a rectangle. Draw strokes either a plain rectangle or the rounded path built
' by GetRoundedRectPath. The GetProprietesFromBord overloads copy settings from another
' MyBordSymbole or from the first line of a MyBordReseau, Egale compares them and Clone duplicates
' them.
Imports Selrazo.Config.Serialisation.MySerialiseur
Imports Selrazo.Config.Symboles.TypeConverters
Imports System.Drawing.Drawing2D
Imports System.ComponentModel.Design
Imports System.Drawing.Design
Imports System.Windows.Forms.Design
Imports System.Security.Permissions

Namespace Symboles

    Public Class MyBordSymbole
        Implements ICloneable

        ''' <summary>
        ''' In this class mType only changes the constructor's default for IsArrondi; Egale and
        ''' GetProprietesFromBord ignore it.
        ''' </summary>
        Enum TypeBordure As Integer
            Rectangle
            Polygone
        End Enum

        Public DWidth As Short = 1
        Public StyleTrait As Drawing2D.DashStyle = Drawing2D.DashStyle.Solid
        Public ColBord As Color = Color.Black
        ''' <summary>
        ''' Corner radius, used only when IsArrondi is True; 0 gives square corners.
        ''' </summary>
        Public Rayon As Integer = 5
        Public IsArrondi As Boolean = True
        Public Opacite As Integer = 100
        Public mType As TypeBordure = TypeBordure.Rectangle


#Region "Constructor"

        Sub New()
        End Sub
        ''' <summary>
        ''' A Polygone frame starts with square corners.
        ''' </summary>
        Sub New(ByVal Style As TypeBordure)
            Me.mType = Style
            Select Case mType
                Case TypeBordure.Polygone
                    IsArrondi = False
            End Select
        End Sub
#End Region

#Region "Functions/Sub"

        'Pour la compatibilité avec les anciennes versions
        Friend Sub GetProprietesFromBord(ByVal B As MyBordSymbole)
            Me.IsArrondi = B.IsArrondi
            Me.Rayon = B.Rayon
            Me.ColBord = B.ColBord
            Me.StyleTrait = B.StyleTrait
            Me.DWidth = B.DWidth
            Me.Opacite = B.Opacite
        End Sub

        ''' <summary>
        ''' Only the color, width and opacity of the first line are taken; when that border is
        ''' hidden, the width becomes 0 and the other fields keep their values.
        ''' </summary>
        Friend Sub GetProprietesFromBord(ByVal B As MyBordReseau)
            Me.ColBord = B.Color1
            Me.DWidth = B.DWidth1
            If Not B.IsBord Then Me.DWidth = 0
            Me.Opacite = B.Opacite
        End Sub

        Friend Function Egale(ByVal Ob As MyBordSymbole) As Boolean
            ' Ob is already typed as MyBordSymbole, so this check fails only when Ob is Nothing,
            ' which then counts as not equal.
            If TypeOf (Ob) Is MyBordSymbole Then
                Dim b As MyBordSymbole = CType(Ob, MyBordSymbole)
                If Me.IsArrondi <> b.IsArrondi Then Return False
                If Me.Rayon <> b.Rayon Then Return False
                If Me.StyleTrait <> b.StyleTrait Then Return False
                If Me.DWidth <> b.DWidth Then Return False
                If Not Me.ColBord.Equals(b.ColBord) Then Return False
                If Me.Opacite <> b.Opacite Then Return False
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Places one arc of diameter 2*radius at each corner, clockwise from the top left, and
        ''' GDI+ joins consecutive arcs with straight edges. Example: rect (0,0,100,50) with radius
        ''' 5 puts 10x10 arcs at (0,0), (90,0), (90,40) and (0,40).
        ''' </summary>
        Friend Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As Drawing2D.GraphicsPath
            Dim diameter As Integer = 2 * radius
            Dim path As New GraphicsPath()
            If radius = 0 Then
                path.AddRectangle(rect)
                Return path
            End If

            ' The same arc rectangle is moved corner to corner by changing X or Y between arcs.
            Dim arcRect As New Rectangle(rect.Location, New Size(diameter, diameter))
            ' top left arc 
            path.StartFigure()
            path.AddArc(arcRect, 180, 90)
            ' top right arc 
            arcRect.X = rect.Right - diameter
            path.AddArc(arcRect, 270, 90)

            ' bottom right arc 
            arcRect.Y = rect.Bottom - diameter
            path.AddArc(arcRect, 0, 90)

            ' bottom left arc
            arcRect.X = rect.Left
            path.AddArc(arcRect, 90, 90)
            path.CloseFigure()
            Return path
        End Function

#End Region

#Region "Drawing"

        ''' <summary>
        ''' The pen is built from the opacity-adjusted color, DWidth and StyleTrait, and it is
        ''' disposed after use.
        ''' </summary>
        Sub Draw(ByVal g As Graphics, ByVal R As Rectangle)
            Dim c As Color = MyColor.OpacityColor(ColBord, Opacite)
            Dim p As New Pen(c, DWidth)
            p.DashStyle = Me.StyleTrait
            If Me.IsArrondi Then
                Dim PC As GraphicsPath = Me.GetRoundedRectPath(R, Me.Rayon)
                ' AntiAlias is set only for the rounded path and stays on the caller's Graphics.
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                g.DrawPath(p, PC)
                PC.Dispose()
            Else
                g.DrawRectangle(p, R)
            End If
            p.Dispose()
        End Sub
#End Region

#Region "ICloneable"

        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' The constructor may set IsArrondi to False for Polygone, but the copy below
            ' overwrites it with this instance's value.
            Dim b As New MyBordSymbole(mType)
            b.DWidth = Me.DWidth
            b.StyleTrait = Me.StyleTrait
            b.ColBord = Me.ColBord
            b.Rayon = Me.Rayon
            b.IsArrondi = Me.IsArrondi
            b.Opacite = Opacite
            Return b
        End Function

#End Region

    End Class

End Namespace
