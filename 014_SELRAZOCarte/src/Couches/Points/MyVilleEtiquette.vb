' Defines the label attached to a city layer (MyVilles), extending MyEtiquette with a parent link
' and cloning. The parent is kept both as a direct reference, which is not serialized, and as the
' layer name NomCoucheParent, so the reference can be looked up again from the map's mVilles
' collection after deserialization or cloning.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports SELRAZO.Carte.Base
Imports System.Xml.XPath
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Base.Divers
Imports System.Xml.Serialization

Namespace Couches.Points
    <Serializable()> _
    Public Class MyVilleEtiquette
        Inherits MyEtiquette

#Region "Déclarations variables..."
        ''' <summary>
        ''' Cache of the parent layer, found again through NomCoucheParent when it is Nothing.
        ''' </summary>
        <NonSerialized()> _
        Public oVs As MyVilles
#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The getter looks up the city layer by name only when the cache is empty and a map is
        ''' set; the setter ignores any value that is not a MyVilles, leaving name and cache
        ''' unchanged.
        ''' </summary>
        Public Overrides Property ParentObjet() As IEtiquettable
            Get
                If (oVs Is Nothing) AndAlso (Not oCartes Is Nothing) Then
                    oVs = oCartes.mVilles.Item(NomCoucheParent)
                End If
                Return oVs
            End Get
            Set(ByVal value As IEtiquettable)
                If TypeOf value Is MyVilles Then
                    NomCoucheParent = value.NomCouche
                    oVs = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Copies every setting, cloning mT and the arrow; assigning ParentObjet through its getter
        ''' may resolve the parent layer first.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim Et As New MyVilleEtiquette
            Et.ID = ID
            Et.mT = mT.Clone
            Et.Filtre = Filtre
            Et.Fleche = Fleche.Clone
            Et.NomCoucheParent = NomCoucheParent
            Et.IsChevauchement = IsChevauchement
            Et.TriIndex = TriIndex
            Et.IsTriAscendant = IsTriAscendant
            Et.PositionRelative = PositionRelative
            Et.PositionTemporaire = PositionTemporaire
            Et.REtiquette = REtiquette
            Et.ParentObjet = ParentObjet
            Return Et
        End Function

        ''' <summary>
        ''' Copies settings from this label but takes positions and REtiquette from Ob, which must
        ''' be a MyVilleEtiquette or the cast throws.
        ''' </summary>
        Public Overrides Function CloneSansPositions(ByVal Ob As Object) As Object
            Dim Et As New MyVilleEtiquette
            Et.ID = ID
            Et.mT = mT.Clone
            Et.Filtre = Filtre
            Et.Fleche = Fleche.Clone
            Et.NomCoucheParent = NomCoucheParent
            Et.IsChevauchement = IsChevauchement
            Et.TriIndex = TriIndex
            Et.IsTriAscendant = IsTriAscendant

            Dim E As MyVilleEtiquette = CType(Ob, MyVilleEtiquette)
            Et.PositionRelative = E.PositionRelative
            Et.PositionTemporaire = E.PositionTemporaire
            Et.REtiquette = E.REtiquette

            Et.ParentObjet = ParentObjet
            Return Et
        End Function

        ''' <summary>
        ''' Runs the default constructor first, then MySerialiseur restores the fields from info;
        ''' oVs is rebuilt later by the ParentObjet getter.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            Me.New()
            Dim OBD As Object = Me
            MySerialiseur.SetValues(OBD, info)
        End Sub
        Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MySerialiseur.GetValues(Me, info)
        End Sub
    End Class
End Namespace
