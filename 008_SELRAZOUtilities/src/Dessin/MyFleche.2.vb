' Arrowhead drawing for oriented link ends, holding its look in a MyPathBackground whose fill
' (Back) and border (Bord) settings start from the map's flux configuration. SetFleche edits those
' settings, and Draw renders a line between two points with an arrow cap built from Bord. Clone
' and serialization both start from the default constructor, then replace or overwrite the
' settings.
Imports System.Drawing.Drawing2D
Imports SELRAZO.Utilities.Serialisation


Namespace Dessin
''' <summary>
''' Gestion des flèches de fins de liens orientés
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class MyFleche
    Implements ICloneable, Runtime.Serialization.ISerializable

#Region "Variables"
    Public mBack As MyPathBackground
#End Region

#Region "Setup"
    Public Sub New()
        mBack = New MyPathBackground(False)
        ' Both gradient colors are the same flux color, so the default fill is a single color.
        mBack.Back.Col1 = SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXCouleur
        mBack.Back.Col2 = SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXCouleur
        mBack.Bord.DWidth1 = SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMin
        mBack.Bord.DWidth2 = SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMin
        mBack.Bord.Espace1 = 50
        mBack.Bord.Espace2 = 30
        mBack.Bord.EspaceDot = 15
    End Sub

    Public Sub GetProprietesFromFleche(ByVal F As MyFleche)
        ' Takes a clone of F's settings rather than sharing F's object.
        mBack = CType(F.mBack.Clone, MyPathBackground)
    End Sub

    Public Function SetFleche() As Boolean
        ' The fill flag is set from the border flag before editing and copied back only on
        ' success, so the two flags match afterwards.
        mBack.Back.IsBack = mBack.Bord.IsBord
        If mBack.SetFluxBackground Then
            mBack.Bord.IsBord = mBack.Back.IsBack
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub Draw(ByVal g As Graphics, ByVal PtOri As PointF, ByVal PtDest As PointF)
        ' Anti-aliasing stays set on the caller's Graphics after the call.
        g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
        Dim A As AdjustableArrowCap = mBack.Bord.GetAdjustableArrowCap
        Dim ArrPts(1) As PointF
        ArrPts(0) = PtOri
        ArrPts(1) = PtDest
        ' The border width DWidth1 is converted with CInt for the pen. The cap is disposed once
        ' drawing is done.
        mBack.Back.DrawFleche(g, CInt(mBack.Bord.DWidth1), ArrPts, A)
        A.Dispose()
    End Sub
#End Region

#Region "Interfaces"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim F As New MyFleche
        F.mBack = CType(mBack.Clone, MyPathBackground)
        Return F
    End Function

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Defaults are set first, so any value that SetValues does not restore keeps its
        ' configured default.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub
#End Region
End Class
End Namespace
