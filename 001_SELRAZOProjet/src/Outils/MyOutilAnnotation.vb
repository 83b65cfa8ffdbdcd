' Defines a note tool drawn as text centred on its position, built on the MyOutilFactory tool base
' and exposing its bounds through IBoundable. Its text and font live in mT. The label follows that
' text whenever properties are copied in from the dialog or from a text tool. Drawing scales the
' font and box by the parent's zoom percentage without altering the stored font. Its syntax is an
' empty string, it always reports valid, and Clone shares the parent rather than copying it.
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports Selrazo.Carte
Imports Selrazo.Carte.Base
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Utilities.Dessin

Namespace Outils
<Serializable()> Public Class MyOutilAnnotation
    Inherits MyOutilFactory
    Implements Interfaces.IBoundable

#Region "Declarations"

#Region "Champs"
    Friend mT As New MyTexte("Titre")
#End Region

#Region "Proprietes"
    Public Shadows Property Bounds() As Rectangle Implements Interfaces.IBoundable.Bounds
        Get
            Return MyBase.Bounds
        End Get
        Set(ByVal Value As Rectangle)
            MyBase.Bounds = Value
        End Set
    End Property
#End Region

#End Region

#Region "Constructeurs"
    Public Sub New()
        MyBase.New()
        Outil = TypeOutil.Annotations
        FichierIcon = ""
        Groupe = GroupeOutil.Aucun
        ' The initial box is 40 by 40, centred on the current Position.
        Bounds = New Rectangle(Position.X - 20, Position.Y - 20, 40, 40)
        mT.MacroTexte = "Note"
        Label = "Note"
    End Sub
#End Region

#Region "Fonctionalites"

    Public Overrides Sub SetProprietes()
        Using Prop As New Formes.Annotations(Me)
            If Prop.ShowDialog() = DialogResult.OK Then
                GetProprietesFrom(Prop.mAnno)
            End If
        End Using
    End Sub
    Friend Sub GetProprietesFrom(ByVal A As MyOutilAnnotation)
        mT = DirectCast(A.mT.Clone, MyTexte)
        Label = A.mT.MacroTexte
    End Sub
    Friend Sub GetProprietesFrom(ByVal A As MyOutilTexte)
        mT = DirectCast(A.mT.Clone, MyTexte)
        Label = A.mT.MacroTexte
    End Sub
    Public Overrides Function GetSyntaxe() As String
        Return ""
    End Function
    Public Overrides Function HasSyntaxe() As Boolean
        Return True
    End Function
    Public Overrides Function IsValide() As Boolean
        Return True
    End Function
    Public Overrides Sub CatchException()
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics)
        Dim FF As Font
        Dim PP As PointF
        Dim P As Rectangle

        ' The box is re-centred on Position at every draw and keeps its size.
        Bounds = New Rectangle(Position.X - Bounds.Width / 2, Position.Y - Bounds.Height / 2, Bounds.Width, Bounds.Height)
        If Not Parent Is Nothing Then
            FF = New Font(mT.F.FontFamily, mT.F.Size * (Parent.mZoom / 100), mT.F.Style, mT.F.Unit)
            PP = Position
            ' Half the zoomed size is subtracted to keep the box centred. A 40 by 40 box at zoom
            ' 150 becomes a 60 by 60 rectangle starting 30 left of and 30 above Position.
            P = New Rectangle(Position.X - Bounds.Width * (Parent.mZoom / 200), Position.Y - Bounds.Height * (Parent.mZoom / 200), Bounds.Width * (Parent.mZoom / 100), Bounds.Height * (Parent.mZoom / 100))
        Else
            FF = mT.F
            PP = Position
            P = Bounds
        End If
        Dim Ancienne As Font = mT.F
        ' The zoomed font is swapped in only for this call and restored in Finally. It is disposed
        ' only when it was created here, so the stored font survives.
        mT.F = FF
        Try
            mT.Draw(g, mT.MacroTexte, P)
        Finally
            mT.F = Ancienne
            If Not FF Is Ancienne Then FF.Dispose()
        End Try
    End Sub

#End Region

#Region "Serialisation"

    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
        Dim al As ArrayList, M As System.Reflection.FieldInfo, Err As Exception
        Dim t As Type = Me.GetType
        al = MySerialiseur.GetMembres(t)
        For Each M In al
            Try
                ' Fields absent from the stream are skipped silently and keep their constructor
                ' values.
                M.SetValue(Me, info.GetValue(M.Name, M.FieldType))
            Catch Err
            End Try
        Next
    End Sub

    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)
        Dim al As ArrayList, M As System.Reflection.FieldInfo
        Dim t As Type = Me.GetType
        al = MySerialiseur.GetMembres(t)
        For Each M In al
            info.AddValue(M.Name, M.GetValue(Me))
        Next
    End Sub
    Public Overrides Function Clone() As Object
        Dim D As New MyOutilAnnotation

        D.mT = DirectCast(mT.Clone, MyTexte)
        D.Oc = Parent 'Pas de clonage sinon Effet de bord
        D.Bounds = Bounds
        D.Cle = Cle
        ' The link lists and the background key list are cloned as containers, so adding or
        ' removing entries on the copy leaves this tool's lists unchanged.
        D.Fils = DirectCast(Fils.Clone, ArrayList)
        D.Peres = DirectCast(Peres.Clone, ArrayList)
        D.Label = Label
        D.DicoFond = DirectCast(DicoFond.Clone, Dico.MyDicoFonds)
        D.Position = Position
        D.TailleIcon = TailleIcon
        D.Opacite = Opacite
        D.Groupe = Groupe
        D.IsCodeAlreadySent = IsCodeAlreadySent

        Return D
    End Function

#End Region

End Class
End Namespace
