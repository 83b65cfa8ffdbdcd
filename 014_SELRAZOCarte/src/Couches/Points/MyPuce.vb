' Wraps a drawing-utilities bullet marker (held in mPuce) so it can be used as the point symbol of
' a map layer. XML, layer-syntax text and drawing calls are passed on to mPuce. Copy and paste go
' through the IClipBoardable members, which clone whatever they take in so that no instance is
' shared. Serialisation hands the whole object to MySerialiseur in both directions.
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Regroupement
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin

Imports System.Runtime.Serialization
Imports System.Security.Permissions

Namespace Couches.Points
    <Serializable()> _
Public Class MyPuce
        Implements System.Runtime.Serialization.ISerializable
        Implements System.ICloneable
        Implements SELRAZO.Utilities.Dessin.IClipBoardable
        Public mPuce As Utilities.Dessin.MyPuce
        Public Sub New()
            mPuce = New Utilities.Dessin.MyPuce(False)
        End Sub
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
            mPuce.SetXML(It)
        End Sub
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            ' Always passes False as the header flag, whatever IsHeader holds; only niveau is
            ' passed through.
            Return mPuce.GetXML(False, niveau)
        End Function
        Public Function GetSyntaxeCOUCHEMSH() As String
            ' Builds one layer-syntax fragment; for example, a Nom of Rond gives "  Points Puce =
            ' 'Rond'". Nom is inserted between single quotes without any escaping.
            Dim rep As String = ""
            rep &= "  Points"
            rep &= " Puce = '" & mPuce.Nom & "'"
            Return rep
        End Function
        Public Sub GetProprietesFromPuce(ByVal P As SELRAZO.Carte.Couches.Points.MyPuce)
            ' Clones the source's inner marker so that later edits to either object do not affect
            ' the other.
            mPuce = CType(P.mPuce.Clone, SELRAZO.Utilities.Dessin.MyPuce)
        End Sub
        Public Sub GetProprietesFromPuce(ByVal P As SELRAZO.Utilities.Dessin.MyPuce)
            mPuce = CType(P.Clone, SELRAZO.Utilities.Dessin.MyPuce)
        End Sub
        Friend Sub GetProprietesFrom(ByVal Ob As SELRAZO.Utilities.Dessin.IClipBoardable) Implements SELRAZO.Utilities.Dessin.IClipBoardable.GetProprietesFrom
            ' Chooses what to copy by the runtime type of Ob: a whole marker, only the background,
            ' or only the background's border. Any other type is ignored.
            If TypeOf (Ob) Is MyPuce Then
                GetProprietesFromPuce(CType(Ob, MyPuce))
            ElseIf TypeOf (Ob) Is SELRAZO.Utilities.Dessin.MyPuce Then
                GetProprietesFromPuce(CType(Ob, SELRAZO.Utilities.Dessin.MyPuce))
            ElseIf TypeOf (Ob) Is MyPathBackground Then
                mPuce.mBack = CType(CType(Ob, MyPathBackground).Clone, MyPathBackground)
            ElseIf TypeOf (Ob) Is MyBordReseau Then
                ' Replaces only the border and keeps the rest of the existing background.
                mPuce.mBack.Bord = CType(CType(Ob, MyBordReseau).Clone, MyBordReseau)
            End If
        End Sub
        Friend Function Egale(ByVal Ob As SELRAZO.Utilities.Dessin.IClipBoardable) As Boolean Implements SELRAZO.Utilities.Dessin.IClipBoardable.Egale
            ' A bare Utilities.Dessin.MyPuce never counts as equal here; only this wrapper type is
            ' compared, through the inner marker's Egale.
            If TypeOf (Ob) Is MyPuce Then
                Dim P As MyPuce = CType(Ob, MyPuce)
                If Not P.mPuce.Egale(mPuce) Then Return False
                Return True
            End If
            Return False
        End Function
        Private CBounds As RectangleF

#Region "Draw"
        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal x As Double, ByVal y As Double)
            ' Skips all work when the anchor point falls outside the current clip.
            Using R As Region = g.Clip
                If Not R.IsVisible(CSng(x), CSng(y)) Then Exit Sub
            End Using
            Dim SG As Drawing2D.GraphicsState = g.Save
            ' Moves the origin to the anchor so mPuce.Bounds is drawn relative to (x, y). Restore
            ' then undoes the move for later drawing.
            g.TranslateTransform(CSng(x), CSng(y))
            DrawPuce(g, mPuce.Bounds)
            g.Restore(SG)
        End Sub

        Public Sub DrawPuce(ByVal g As System.Drawing.Graphics, ByVal RG As RectangleF)
            Using R As Region = g.Clip
                ' Passing g makes the visibility test use the current transform, which includes
                ' the translation set by Draw.
                If Not R.IsVisible(RG, g) Then Exit Sub
            End Using
            mPuce.DrawPuce(g, RG)
        End Sub
        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P() As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        End Sub
        Public Sub Draw(ByVal g As System.Drawing.Graphics, ByVal P As System.Drawing.Drawing2D.GraphicsPath, ByVal Closed As Boolean)
        End Sub
        Public Function Clone() As Object Implements System.ICloneable.Clone, SELRAZO.Utilities.Dessin.IClipBoardable.Clone
            Dim rep As New MyPuce
            rep.mPuce = CType(mPuce.Clone, Utilities.Dessin.MyPuce)
            rep.oC = oC
            Return rep
        End Function
        Public Function CloneSansPositions(ByVal Ob As Object) As Object
            Return Nothing
        End Function
#End Region
#Region "Serialisation-Deserialisation"
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Runs the parameterless constructor first so mPuce exists before the object is given
            ' to MySerialiseur with info.
            Me.New()
            Dim O As Object = Me
            Serialisation.MySerialiseur.SetValues(O, info)
        End Sub
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            Serialisation.MySerialiseur.GetValues(Me, info)
        End Sub
#End Region
    End Class
End Namespace
