' Rebuilds fill and text-header settings from the byte array B, with every field at a fixed offset
' from the start Index. Both readers take the byte at Index+29 through MSH.MyConvert.GetBool and
' use the first returned flag to decide whether the fill fields are read at all. When that flag is
' False the fill keeps the values of a newly constructed object.
Option Explicit On
Option Strict On
Imports System.BitConverter
Imports Selrazo.Config.Symboles

Namespace Formats.MIS

    ''' <summary>
    ''' Reads back the fill and text headers that SetBackHeader and SetHEADERSItemTexte write.
    ''' </summary>
    Partial Public Class MyMIS

        Private Function GetBack(ByVal Index As Integer) As MyBackground.MyInterieur
            Dim Back As New MyBackground.MyInterieur
            Dim TypeR() As Boolean = MSH.MyConvert.GetBool(B(Index + 29))
            If TypeR(0) Then
                Back.IsBack = TypeR(1)
                ' A set flag gives a transparent colour; otherwise the bytes at Index+69 to +71
                ' are red, green and blue, and the colour is fully opaque.
                Back.Col1 = If(TypeR(2), Color.Transparent, Color.FromArgb(B(Index + 69), B(Index + 70), B(Index + 71)))
                Back.Col2 = If(TypeR(3), Color.Transparent, Color.FromArgb(B(Index + 72), B(Index + 73), B(Index + 74)))
                Back.IsHachure = TypeR(4)
                Back.IsDegrade = TypeR(5)
                ' Each centre coordinate comes from a single byte, so it lies between 0 and 255.
                Back.Centre = New Point(B(Index + 67), B(Index + 68))
                Back.BackDegrade = CType(B(Index + 75), MyBackground.MyInterieur.TypeDegrade)
                Back.TypeHachure = CType(B(Index + 76), Drawing2D.HatchStyle)
                Back.Opacite = B(Index + 77)
            End If
            Return Back
        End Function

        Private Function GetTextHeader(ByVal Index As Integer) As MyTitre2
            Dim T As New MyTitre2
            ' The tension takes the four bytes from Index+8. It is read before any flag is tested,
            ' so it is set on every call.
            T.Arc.Tension = ToInt32(B, Index + 8)

            ' The same fill layout as GetBack, but only the visibility, colours, gradient type and
            ' opacity are copied.
            Dim TypeR() As Boolean = MSH.MyConvert.GetBool(B(Index + 29))
            If TypeR(0) Then
                T.Back.Back.IsBack = TypeR(1)
                T.Back.Back.Col1 = If(TypeR(2), Color.Transparent, Color.FromArgb(B(Index + 69), B(Index + 70), B(Index + 71)))
                T.Back.Back.Col2 = If(TypeR(3), Color.Transparent, Color.FromArgb(B(Index + 72), B(Index + 73), B(Index + 74)))
                T.Back.Back.BackDegrade = CType(B(Index + 75), MyBackground.MyInterieur.TypeDegrade)
                T.Back.Back.Opacite = B(Index + 77)
            End If
            ' The border has its own flag byte at Index+30, so it is read whether or not the fill
            ' flag is set.
            TypeR = MSH.MyConvert.GetBool(B(Index + 30))
            If TypeR(0) Then
                T.Back.IsAfficheBord = TypeR(1)
                T.Back.Bord.ColBord = Color.FromArgb(B(Index + 80), B(Index + 81), B(Index + 82))
                ' The width spans the two bytes Index+86 and +87.
                T.Back.Bord.DWidth = ToInt16(B, Index + 86)
                T.Back.Bord.mType = CType(B(Index + 99), MyBordSymbole.TypeBordure)
            End If

            T.Align = CType(B(Index + 16), StringAlignment)
            T.Automatique = CType(B(Index + 17), MyTitre2.TextePosition)
            T.Color3D = Color.FromArgb(B(Index + 18), B(Index + 19), B(Index + 20))
            T.ForeColor = Color.FromArgb(B(Index + 21), B(Index + 22), B(Index + 23))
            T.Epaisseur3D = ToInt16(B, Index + 24)
            TypeR = MSH.MyConvert.GetBool(B(Index + 26))
            T.Is3D = TypeR(0)
            T.IsArc = TypeR(1)
            ' The two bytes at Index+27 are read only when the 3D flag is set; otherwise Signe is
            ' left as constructed.
            If T.Is3D Then T.Arc.Signe = ToInt16(B, Index + 27)
            T.F = GetFont(Index)
            Return T
        End Function

    End Class
End Namespace
