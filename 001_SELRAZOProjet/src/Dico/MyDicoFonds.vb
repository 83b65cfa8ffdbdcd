' Keeps an ordered list of string keys naming background tools, with no duplicates, and resolves
' those keys to tool objects through the MyOutils owner held in oO. Keys are added one at a time,
' or by merging a tool's own key with the keys in its DicoFond. ActiveCle marks one key as
' current. ActiveFond turns that key into a tool only when the owner is set, the owner knows the
' key and the key is in this list. GetIOFond searches the listed tools for a matching type and
' layer name pair.
Imports SELRAZO.Config.Serialisation
Namespace Dico
<Serializable()> Public Class MyDicoFonds
    Inherits ArrayList
    Implements Runtime.Serialization.ISerializable

#Region "Declarations"

#Region "Champs"
    <NonSerialized(), Config.Serialisation.NonSerialisable()> Private oO As Outils.MyOutils
    Private mActiveCle As String
#End Region

#Region "Proprietes"
    Friend Property ActiveFond() As Interfaces.IDiscretisable
        Get
            ' All three checks must pass, otherwise Nothing is returned, for example on a fresh
            ' instance whose owner is not set yet.
            If Not oO Is Nothing AndAlso oO.CleExiste(mActiveCle) _
            AndAlso Me.Contains(mActiveCle) Then
                Return DirectCast(oO(ActiveCle), Interfaces.IDiscretisable)
            Else : Return Nothing
            End If
        End Get
        Set(ByVal Value As Interfaces.IDiscretisable)
            If Not Value Is Nothing Then
                ' Only the key is stored, so the getter resolves it again through the owner on
                ' each read.
                mActiveCle = Value.Cle
            Else : mActiveCle = ""
            End If
        End Set
    End Property
    Friend Property ActiveCle() As String
        Get
            Return mActiveCle
        End Get
        Set(ByVal Value As String)
            mActiveCle = Value
        End Set
    End Property
    Friend Property Parent() As Outils.MyOutils
        Get
            Return oO
        End Get
        Set(ByVal Value As Outils.MyOutils)
            oO = Value
        End Set
    End Property
#End Region

#End Region

#Region "Constructeurs"
    Public Sub New()
    End Sub
#End Region

#Region "Fonctionalites"
    Public Overloads Sub Add(ByVal Cle As String)
        If Not Me.Contains(Cle) Then
            MyBase.Add(Cle)
        End If
    End Sub
    Public Overloads Sub Add(ByVal Fond As Interfaces.IOutil)
        Dim IOF As Interfaces.IDiscretisable, Cle As String, i As Integer
        ' The first tool added supplies the owner when none is set, and later tools do not replace
        ' it.
        If oO Is Nothing Then oO = Fond.Parent
        ' The tool's own key is listed only when its group is Discretisable. Its DicoFond keys are
        ' merged for every tool, skipping any already present.
        If Fond.Groupe = Declarations.GroupeOutil.Discretisable Then
            IOF = DirectCast(Fond, Interfaces.IDiscretisable)
            If Not Me.Contains(IOF.Cle) Then
                MyBase.Add(IOF.Cle)
            End If
        End If
        For i = 0 To Fond.DicoFond.Count - 1 Step 1
            Cle = CStr(Fond.DicoFond.Item(i))
            If Not Me.Contains(Cle) Then
                MyBase.Add(Cle)
            End If
        Next
    End Sub
    Public Overloads Sub Remove(ByVal Fond As Interfaces.IOutil, ByVal SaufCle As String)
        If Me.Contains(Fond.Cle) Then MyBase.Remove(Fond.Cle)
    End Sub
    Friend Overloads Function Contains(ByVal Cle As String) As Boolean
        Return MyBase.Contains(Cle)
    End Function
    Friend Function GetIOFond(ByVal TP As String, ByVal NomCouche As String) As Interfaces.IDiscretisable
        Dim i As Integer, IOF As Interfaces.IDiscretisable
        For i = 0 To Me.Count - 1 Step 1
            ' Each key is looked up in the owner, and the first tool whose TP text and NomCouche
            ' both match is returned, else Nothing.
            IOF = DirectCast(oO(CStr(MyBase.Item(i))), Interfaces.IDiscretisable)
            If Not IOF Is Nothing Then
                If IOF.TP.ToString = TP And IOF.NomCouche = NomCouche Then
                    Return IOF
                End If
            End If
        Next
        Return Nothing
    End Function

#End Region

#Region "Serialisation"
    Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(String), True, False)
    End Sub
    Public Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(String), True, False)
    End Sub
    Public Overrides Function Clone() As Object
        Dim D As New MyDicoFonds
        D.mActiveCle = mActiveCle
        ' The owner reference is shared with the copy rather than cloned.
        D.oO = oO
        Dim i As Integer
        For i = 0 To Count - 1 Step 1
            D.Add(Me.Item(i))
        Next
        Return D
    End Function
#End Region

End Class
End Namespace
